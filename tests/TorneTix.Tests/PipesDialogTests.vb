Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.StandIn
Imports TorneTix
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>The Pipes/Networks/Structures area, its dialog jobs (PipSetRef, PipNetCnv): one test a job, then the rules they rest on.</summary>
Public Class PipesDialogTests

    ''' <summary>A network "Storm" with one pipe 0,0,100 -> 100,0,98 and one structure at 0,0,100; returns the pipe and the structure.</summary>
    Private Shared Function StormNetwork(ByVal Doc As Document) As ObjectId()
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim NetId As ObjectId = Network.Create(CivilApplication.ActiveDocument, "Storm")
            Dim Net As Network = CType(T.GetObject(NetId, OpenMode.ForWrite), Network)
            Dim Pid As ObjectId = ObjectId.Null
            Net.AddLinePipe(ObjectId.Null, ObjectId.Null, New LineSegment3d(New Point3d(0, 0, 100), New Point3d(100, 0, 98)), Pid, False)
            Dim Sid As ObjectId = ObjectId.Null
            Net.AddStructure(ObjectId.Null, ObjectId.Null, New Point3d(0, 0, 100), 0, Sid, False)
            T.Commit()
            Return {Pid, Sid}
        End Using
    End Function

    Private Shared Function Part(Of T As Entity)(ByVal Doc As Document, ByVal Oid As ObjectId) As T
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Ent As T = CType(Tr.GetObject(Oid, OpenMode.ForRead), T)
            Tr.Commit()
            Return Ent
        End Using
    End Function

    ''' <summary>Alignment "Main" and surface "EG" in the drawing; returns their ids.</summary>
    Private Shared Function AlignmentAndSurface(ByVal Doc As Document) As ObjectId()
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim AliOid As ObjectId = Autodesk.Civil.DatabaseServices.Alignment.Create(CivilApplication.ActiveDocument, "Main", "", "0", "Standard", "Standard")
            Dim SurOid As ObjectId = TinSurface.Create(Doc.Database, "EG")
            T.Commit()
            Return {AliOid, SurOid}
        End Using
    End Function

    ' PipSetRef: network Storm (one pipe, one structure) chosen, alignment Main and surface EG: both parts now refer to
    ' Main and EG, and the count of changed parts is echoed.
    <Fact>
    Public Sub SetReferenceOnNetworkParts()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Ids As ObjectId() = StormNetwork(Doc)
        Dim Refs As ObjectId() = AlignmentAndSurface(Doc)
        FormDriver.OnNextDialog(Sub(F)
                                    Dim Frm As PipSetReference = CType(F, PipSetReference)
                                    Frm.NetLst.SelectedIndex = Frm.NetLst.Items.IndexOf("Storm")
                                    Frm.AliLst.SelectedIndex = Frm.AliLst.Items.IndexOf("Main")
                                    Frm.SurLst.SelectedIndex = Frm.SurLst.Items.IndexOf("EG")
                                    Frm.Accept.PerformClick()
                                End Sub)
        Using Dlg As New PipSetReference()
            AcApp.ShowModalDialog(Dlg)
        End Using
        Dim P As Pipe = Part(Of Pipe)(Doc, Ids(0))
        Dim S As [Structure] = Part(Of [Structure])(Doc, Ids(1))
        Assert.Equal(Refs(0), P.RefAlignmentId)
        Assert.Equal(Refs(1), P.RefSurfaceId)
        Assert.Equal(Refs(0), S.RefAlignmentId)
        Assert.Equal(Refs(1), S.RefSurfaceId)
        Assert.Contains("DS> Total of (1) Pipes and (1) Structures changed.", FiguresTests.Out())
    End Sub

    ' PipSetRef run again with the same alignment and surface: no part changes its alignment, so none is counted.
    <Fact>
    Public Sub SetReferenceSameAlignmentCountsNone()
        Dim Doc As Document = TestHost.NewDrawing()
        StormNetwork(Doc)
        AlignmentAndSurface(Doc)
        For Each Expect As String In {"(1) Pipes and (1) Structures", "(0) Pipes and (0) Structures"}
            FormDriver.OnNextDialog(Sub(F)
                                        Dim Frm As PipSetReference = CType(F, PipSetReference)
                                        Frm.NetLst.SelectedIndex = Frm.NetLst.Items.IndexOf("Storm")
                                        Frm.AliLst.SelectedIndex = Frm.AliLst.Items.IndexOf("Main")
                                        Frm.SurLst.SelectedIndex = Frm.SurLst.Items.IndexOf("EG")
                                        Frm.Accept.PerformClick()
                                    End Sub)
            Using Dlg As New PipSetReference()
                AcApp.ShowModalDialog(Dlg)
            End Using
            Assert.Contains("DS> Total of " & Expect & " changed.", FiguresTests.Out())
        Next
    End Sub

    ''' <summary>Opens NetConvGeom as PipNetCnv does, with the handler run once it is up.</summary>
    Private Shared Sub DriveConvert(ByVal Handler As Action(Of NetConvGeom))
        FormDriver.Clear()
        FormDriver.OnNextDialog(Sub(F As Form) Handler(CType(F, NetConvGeom)))
        Using Dlg As New NetConvGeom()
            AcApp.ShowModalDialog(Dlg)
        End Using
    End Sub

    Private Shared Function PipesOf(ByVal Doc As Document, ByVal NetNam As String) As List(Of Pipe)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Lst As New List(Of Pipe)
            For Each NetOid As ObjectId In CivilApplication.ActiveDocument.GetPipeNetworkIds()
                Dim Net As Network = CType(T.GetObject(NetOid, OpenMode.ForRead), Network)
                If Net.Name <> NetNam Then Continue For
                For Each Pid As ObjectId In Net.GetPipeIds()
                    Lst.Add(CType(T.GetObject(Pid, OpenMode.ForRead), Pipe))
                Next
            Next
            T.Commit()
            Return Lst.OrderBy(Function(P) P.StartPoint.X + P.StartPoint.Y).ToList()
        End Using
    End Function

    ' PipNetCnv: two polylines, 0,0 -> 100,0 -> 100,50 and 200,0 -> 200,100, over a surface z = 100 + 0.01 x, selected (ALL),
    ' network "Sewer", the pipe family of the standard parts list, defaults depth 3 ft and size 4 in: three pipes along the
    ' polylines, each end at the surface less 3 and half of 4 in (100 - 3.1667, 101 - 3.1667, 102 - 3.1667), named by the
    ' polyline and vertex; the source polylines are kept.
    <Fact>
    Public Sub ConvertPolylineToNetwork()
        Dim Doc As Document = TestHost.NewDrawing("ALL")
        FiguresTests.AddPlaneTin(Doc, 100, 0.01, 0)
        Dim Pln As ObjectId = FiguresTests.AddPoly(Doc, False, 0, 0, 100, 0, 100, 50)
        Dim Pl2 As ObjectId = FiguresTests.AddPoly(Doc, False, 200, 0, 200, 100)
        DriveConvert(Sub(F)
                         F.SelObj.PerformClick()
                         Assert.Equal("(2) Objects", F.ResStr.Text)
                         Assert.Equal("ft", F.DepUni.Text)
                         F.DepDef.Text = "3.00"
                         F.SizDef.Text = "4.00"
                         F.DelSrc.Checked = False
                         F.NetLst.Text = "Sewer"
                         F.StyLst.SelectedIndex = F.StyLst.Items.IndexOf("Standard:Circular Pipe")
                         F.Accept.PerformClick()
                     End Sub)
        Dim Pps As List(Of Pipe) = PipesOf(Doc, "Sewer")
        Assert.Equal(3, Pps.Count)
        Dim Drop As Double = 3 + 4 / 12 * 0.5
        Assert.Equal(FiguresTests.R(New Point3d(0, 0, 100 - Drop)), FiguresTests.R(Pps(0).StartPoint))
        Assert.Equal(FiguresTests.R(New Point3d(100, 0, 101 - Drop)), FiguresTests.R(Pps(0).EndPoint))
        Assert.Equal(FiguresTests.R(New Point3d(100, 0, 101 - Drop)), FiguresTests.R(Pps(1).StartPoint))
        Assert.Equal(FiguresTests.R(New Point3d(100, 50, 101 - Drop)), FiguresTests.R(Pps(1).EndPoint))
        Assert.Equal(FiguresTests.R(New Point3d(200, 0, 102 - Drop)), FiguresTests.R(Pps(2).StartPoint))
        Assert.Equal(FiguresTests.R(New Point3d(200, 100, 102 - Drop)), FiguresTests.R(Pps(2).EndPoint))
        ' Each pipe is named by its polyline's id and vertex index, "-" stripped.
        Assert.Equal({Pln.ToString().Trim("("c, ")"c) & "0", Pln.ToString().Trim("("c, ")"c) & "1", Pl2.ToString().Trim("("c, ")"c) & "0"}, Pps.Select(Function(P) P.Name).ToArray())
        Assert.Equal(2, FiguresTests.AllOf(Of Polyline)(Doc).Count)
    End Sub

    ' PipNetCnv rules. No pipe style picked (the standard parts list has no family named "Standard", so none is preset):
    ' Accept tells the user and makes no network; only the LW polyline is taken by the selection, not the line beside it.
    <Fact>
    Public Sub ConvertNeedsPipeStyle()
        Dim Doc As Document = TestHost.NewDrawing("ALL")
        FiguresTests.AddPlaneTin(Doc, 100, 0, 0)
        FiguresTests.AddPoly(Doc, False, 0, 0, 100, 0)
        ParcelsTests.AddEnt(Doc, New Line(New Point3d(0, 10, 0), New Point3d(50, 10, 0)))
        DriveConvert(Sub(F)
                         F.SelObj.PerformClick()
                         Assert.Equal("(1) Objects", F.ResStr.Text)
                         Assert.Equal(-1, F.StyLst.SelectedIndex)
                         F.NetLst.Text = "Sewer"
                         FormDriver.AnswerNextMessageBox(DialogResult.OK)
                         F.Accept.PerformClick()
                         Assert.True(F.Visible)
                         F.Cancel.PerformClick()
                     End Sub)
        Assert.Contains("Pipe Style Not Set", FiguresTests.Out())
        Assert.Empty(PipesOf(Doc, "Sewer"))
        Assert.Empty(FiguresTests.AllOf(Of Network)(Doc).Where(Function(N) N.Name = "Sewer"))
    End Sub

    ' With no surface in the drawing there is nothing to take heights from: Accept starts disabled, and stays so once a
    ' polyline (0,0 -> 100,0) is selected.
    <Fact>
    Public Sub ConvertWithoutSurfaceRefused()
        Dim Doc As Document = TestHost.NewDrawing("ALL")
        FiguresTests.AddPoly(Doc, False, 0, 0, 100, 0)
        DriveConvert(Sub(F)
                         Assert.Equal(0, F.SurLst.Items.Count)
                         Assert.False(F.Accept.Enabled)
                         F.SelObj.PerformClick()
                         Assert.Equal("(1) Objects", F.ResStr.Text)
                         Assert.False(F.Accept.Enabled)
                         F.Cancel.PerformClick()
                     End Sub)
    End Sub

    ' Delete source checked, depth 2 and size 18 in: the pipe is 2.75 below the surface (2 + 18/12 * 0.5), of the family's
    ' nearest size, 0.45 (18 in is 0.457 m; 0.3 and 0.6 lie farther), the polyline is erased, and the defaults typed are
    ' kept for the next opening.
    <Fact>
    Public Sub ConvertErasesSourceAndKeepsDefaults()
        Dim Doc As Document = TestHost.NewDrawing("ALL")
        FiguresTests.AddPlaneTin(Doc, 50, 0, 0)
        FiguresTests.AddPoly(Doc, False, 0, 0, 40, 30)
        Try
            DriveConvert(Sub(F)
                             F.SelObj.PerformClick()
                             F.DepDef.Text = "2"
                             F.SizDef.Text = "18"
                             F.DelSrc.Checked = True
                             F.NetLst.Text = "Drain"
                             F.StyLst.SelectedIndex = F.StyLst.Items.IndexOf("Standard:Circular Pipe")
                             F.Accept.PerformClick()
                         End Sub)
            Dim P As Pipe = PipesOf(Doc, "Drain").Single()
            Assert.Equal(47.25, P.StartPoint.Z, 6)
            Assert.Equal(47.25, P.EndPoint.Z, 6)
            Assert.Equal(0.45, P.InnerDiameterOrWidth, 6)
            Assert.Equal(50.0, P.Length2DCenterToCenter, 6)
            Assert.Empty(FiguresTests.AllOf(Of Polyline)(Doc))
            DriveConvert(Sub(F)
                             Assert.Equal("2", F.DepDef.Text)
                             Assert.Equal("18", F.SizDef.Text)
                             Assert.True(F.DelSrc.Checked)
                             F.Cancel.PerformClick()
                         End Sub)
        Finally
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "NetCnvObj", "DepDef", "3.00")
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "NetCnvObj", "SizDef", "4.00")
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "NetCnvObj", "DelSrc", False)
        End Try
    End Sub

End Class
