Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.StandIn
Imports DotNetSupp
Imports TorneTix

''' <summary>Jobs that rest on the host's part at run time: transparent commands, the pick-first set, modal windows, the host's window.</summary>
Public Class HostRuntimeTests

    ''' <summary>What SO2 calls behind its licence check (Alignment module), registered as the host registers SO2.</summary>
    Public Shared Sub StaOfs2D()
        AliCmdUtils.StaOffTrans(2)
    End Sub

    ' PntLeaCmd, Radial, with 'SO2 at the Center Point prompt: on the alignment north from 10,20 station 30 offset -5 (left) is
    ' 5,50, and that answers the prompt; radius 10 then puts the label of the point at 8,54 (3,4 from the centre) at 11,58.
    <Fact>
    Public Sub TransparentStationOffsetAnswersThePrompt()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim AliOid As ObjectId
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            AliOid = Autodesk.Civil.DatabaseServices.Alignment.Create(CivilApplication.ActiveDocument, "Main", "", "0", "Standard", "Standard")
            CType(Tr.GetObject(AliOid, OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Alignment).Entities.AddFixedLine(New Point3d(10, 20, 0), New Point3d(10, 120, 0))
            CivilApplication.ActiveDocument.CogoPoints.Add(New Point3d(8, 54, 0), "A", False)
            Tr.Commit()
        End Using
        HostIO.Feed("All", "Radial", "'TTXSO2", AliOid.Handle.ToString(), "30", "-5", "10")
        CommandRunner.Commands("TTXSO2") = New CommandRunner.CommandEntry With {.Name = "TTXSO2", .Method = GetType(HostRuntimeTests).GetMethod("StaOfs2D"), .Flags = CommandFlags.Session Or CommandFlags.Transparent}
        Try
            CommandRunner.Execute("PntLeaCmd")
        Finally
            CommandRunner.Commands.Remove("TTXSO2")
            GenRegistry.RegPutValue("C3DTools", "PntLeaCmd", "UseMth", "Radial")
        End Try
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Pnt As CogoPoint = CType(Tr.GetObject(CivilApplication.ActiveDocument.CogoPoints.Cast(Of ObjectId)().Single(), OpenMode.ForRead), CogoPoint)
            Assert.Equal("11,58", String.Format("{0:0.###},{1:0.###}", Pnt.LabelLocation.X, Pnt.LabelLocation.Y))
        End Using
        Assert.Contains("Center Point: 5,50", TestHost.Output.ToString())
    End Sub

    ' ParSelMul then ParDelMul: Area 50 to 150 selects A and C (100 each, not B of 400) as the pick-first set; ParDelMul, which
    ' does not ask for the pick-first set, takes the handle typed, B, and deletes it alone.
    <Fact>
    Public Sub DeleteAfterSelectTakesTheParcelsTyped()
        Dim Doc As Document = TestHost.NewDrawing()
        ParcelsTests.AddParcel(Doc, "S1|A", 0, 0, 10, 0, 10, 10, 0, 10)
        Dim B As ObjectId = ParcelsTests.AddParcel(Doc, "S1|B", 20, 0, 40, 0, 40, 20, 20, 20)
        ParcelsTests.AddParcel(Doc, "S1|C", 50, 0, 60, 0, 60, 10, 50, 10)
        HostIO.Feed("Area", "50", "150", ParcelsTests.H(B))
        ParCmdUtils.SelectMulti()
        ParCmdUtils.DeleteMulti()
        Assert.Contains("Total of (2) Parcels Selected", TestHost.Output.ToString())
        Assert.Contains("Total of (1) Parcels Deleted", TestHost.Output.ToString())
        Assert.Equal({"S1|A", "S1|C"}, ParcelsTests.ParcelAreas(Doc).Keys.ToArray())
    End Sub

    ' PntGrpMgr (one point in the drawing): its New asks the group's name in an InputBox: the answer queued, POLES, names the new group; a second New with
    ' nothing queued is cancelled (InputBox answers "") and adds none. Accept keeps the change.
    <Fact>
    Public Sub InputBoxTakesTheQueuedAnswer()
        Dim Doc As Document = TestHost.NewDrawing()
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            CivilApplication.ActiveDocument.CogoPoints.Add(New Point3d(1, 2, 3), "POLE", False)
            Tr.Commit()
        End Using
        Dim Listed As String() = Nothing
        FormDriver.OnNextDialog(Sub(F As Form)
                                    Dim Mgr As PntGroupMgr = CType(F, PntGroupMgr)
                                    FormDriver.OnNextDialog(Sub(Box As Form)
                                                                Box.Controls.OfType(Of TextBox)().Single().Text = "POLES"
                                                                Box.DialogResult = DialogResult.OK
                                                            End Sub)
                                    Mgr.GrpNew.PerformClick()
                                    Mgr.GrpNew.PerformClick()
                                    Listed = Mgr.GrpLst.Items.Cast(Of Object)().Select(Function(I) I.ToString()).ToArray()
                                    Mgr.Accept.PerformClick()
                                End Sub)
        Using Dlg As New PntGroupMgr()
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(Dlg)
        End Using
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Assert.Contains("POLES", Points.GroupNames())
        End Using
        Assert.Equal(1, Listed.Count(Function(N) N = "POLES"))
        Dim Out As String = TestHost.Output.ToString()
        Assert.Contains("[Dialog] Group New -> OK", Out)
        Assert.Contains("[Dialog] Group New: nothing scripted, closed", Out)
    End Sub

    ' GenSymMan: the symbol folder chosen in its folder browser holds Trees/oak.dwg (a circle of radius 2 about 0,0); a
    ' double-click on oak's preview brings the host's window up and sends -INSERT with the drawing, then the point 5,6 and
    ' Enter for scale and rotation: block oak is made from the drawing and inserted at 5,6.
    <Fact>
    Public Sub SymbolDoubleClickInserts()
        Dim Doc As Document = TestHost.NewDrawing("5,6", "", "", "")
        Dim Sym As String = IO.Path.Combine(IO.Path.GetTempPath(), "sym-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(IO.Path.Combine(Sym, "Trees"))
        Using Db As New Database(True, True)
            Using Tr As Transaction = Db.TransactionManager.StartTransaction()
                Dim Ms As BlockTableRecord = CType(Tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Db), OpenMode.ForWrite), BlockTableRecord)
                Dim Cir As New Circle(Point3d.Origin, Vector3d.ZAxis, 2)
                Ms.AppendEntity(Cir) : Tr.AddNewlyCreatedDBObject(Cir, True)
                Tr.Commit()
            End Using
            Db.SaveAs(IO.Path.Combine(Sym, "Trees", "oak.dwg"), DwgVersion.Current)
        End Using
        Dim Old As Object = GenRegistry.RegGetValue("C3DTools", "GenSymMan", "SymFol", "")
        Try
            Using Frm As New Form, Pal As New GenSymMan
                Frm.Controls.Add(Pal) : Frm.Show()
                FormDriver.AnswerNextFileDialog(Sym)
                Pal.FolSel.PerformClick()
                Assert.Equal("oak", CStr(Pal.FilGrd(1, 0).Value))
                ' The grid raises CellContentDoubleClick for a double-click on a cell's content, here the preview of row 0.
                GetType(DataGridView).GetMethod("OnCellContentDoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Pal.FilGrd, {New DataGridViewCellEventArgs(0, 0)})
                Frm.Close()
            End Using
            CommandRunner.RunPending()
        Finally
            GenRegistry.RegPutValue("C3DTools", "GenSymMan", "SymFol", Old)
        End Try
        Assert.DoesNotContain("Unable To Set Focus", TestHost.Output.ToString())
        Dim Ref As BlockReference = ParcelsTests.Ents(Of BlockReference)(Doc).Single()
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Assert.Equal("oak", Ref.Name)
            Assert.Equal(New Point3d(5, 6, 0), Ref.Position)
            Dim Def As BlockTableRecord = CType(Tr.GetObject(Ref.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
            Dim Cir As Circle = Def.Cast(Of ObjectId)().Select(Function(I) Tr.GetObject(I, OpenMode.ForRead)).OfType(Of Circle)().Single()
            Assert.Equal(2.0, Cir.Radius)
        End Using
    End Sub

End Class
