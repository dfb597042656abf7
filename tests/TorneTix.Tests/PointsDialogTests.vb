Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.StandIn
Imports DotNetSupp
Imports System.Windows.Forms
Imports TorneTix

''' <summary>The dialogs of the Points area, opened as their commands open them and driven through their controls.</summary>
Public Class PointsDialogTests

    ''' <summary>Shows the dialog the way the command does (Application.ShowModalDialog) with the handler run once it is up, then disposes it.</summary>
    Private Shared Sub Drive(Of T As Form)(ByVal Dlg As T, ByVal Handler As Action(Of T))
        FormDriver.OnNextDialog(Sub(F As Form) Handler(CType(F, T)))
        Using Dlg
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(Dlg)
        End Using
    End Sub

    ''' <summary>The drawing's COGO points, by number.</summary>
    Private Shared Function Cogos(ByVal Doc As Document) As List(Of CogoPoint)
        Dim Lst As New List(Of CogoPoint)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            For Each Oid As ObjectId In CivilApplication.ActiveDocument.CogoPoints
                Lst.Add(CType(T.GetObject(Oid, OpenMode.ForRead), CogoPoint))
            Next
            T.Commit()
        End Using
        Return Lst.OrderBy(Function(P) P.PointNumber).ToList()
    End Function

    ''' <summary>Adds COGO points (x, y, z, description).</summary>
    Private Shared Function AddCogos(ByVal Doc As Document, ParamArray Pts As Object()()) As List(Of ObjectId)
        Dim Ids As New List(Of ObjectId)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            For Each P As Object() In Pts
                Ids.Add(CivilApplication.ActiveDocument.CogoPoints.Add(New Point3d(CDbl(P(0)), CDbl(P(1)), CDbl(P(2))), CStr(P(3)), False))
            Next
            T.Commit()
        End Using
        Return Ids
    End Function

    ''' <summary>Appends entities to model space.</summary>
    Private Shared Function AddEnts(ByVal Doc As Document, ParamArray Ents As Entity()) As List(Of ObjectId)
        Dim Ids As New List(Of ObjectId)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Ms As BlockTableRecord = CType(T.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database), OpenMode.ForWrite), BlockTableRecord)
            For Each E As Entity In Ents
                Ids.Add(Ms.AppendEntity(E)) : T.AddNewlyCreatedDBObject(E, True)
            Next
            T.Commit()
        End Using
        Return Ids
    End Function

    ''' <summary>A control of the form by name (for those the designer keeps private).</summary>
    Private Shared Function Ctl(Of T As Control)(ByVal Frm As Form, ByVal Name As String) As T
        Return CType(Frm.Controls.Find(Name, True).Single(), T)
    End Function

    Private Shared Function XY(ByVal Pts As List(Of CogoPoint)) As String()
        Return Pts.Select(Function(P) String.Format("{0:0.###},{1:0.###},{2:0.###}", P.Easting, P.Northing, P.Elevation)).ToArray()
    End Function

    ' PntAddSng: number 25 at N 100 E 200 Z 10 described MH is placed; the number then moves on to 26 and the cleared fields stay empty.
    <Fact>
    Public Sub AddSinglePoint()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim NxtNum As String = "", NxtNor As String = "x"
        Drive(New PntAddDialog(), Sub(F)
                                      F.PntNum.Text = "25"
                                      F.PntNor.Text = "100" : F.PntEas.Text = "200"
                                      F.PntElv.Text = "10" : F.PntDes.Text = "MH"
                                      F.Process.PerformClick()
                                      NxtNum = F.PntNum.Text : NxtNor = F.PntNor.Text
                                  End Sub)
        Dim Pts As List(Of CogoPoint) = Cogos(Doc)
        Assert.Equal({"200,100,10"}, XY(Pts))
        Assert.Equal(25UI, Pts(0).PointNumber)
        Assert.Equal("MH", Pts(0).RawDescription)
        Assert.Equal("26", NxtNum)
        Assert.Equal("", NxtNor)
    End Sub

    ' PntAddGrd: northings 0 to 10 every 5 and eastings 0 to 10 every 10 at elevation 7 give six points.
    <Fact>
    Public Sub AddGridPoints()
        Dim Doc As Document = TestHost.NewDrawing()
        Drive(New PntAddGrid(), Sub(F)
                                    F.LowNor.Text = "0" : F.HghNor.Text = "10" : F.IntVer.Text = "5"
                                    F.LowEas.Text = "0" : F.HghEas.Text = "10" : F.IntHor.Text = "10"
                                    F.PntElv.Text = "7" : F.PntDes.Text = "G"
                                    F.Accept.PerformClick()
                                End Sub)
        Assert.Equal({"0,0,7", "0,10,7", "0,5,7", "10,0,7", "10,10,7", "10,5,7"}, XY(Cogos(Doc)).OrderBy(Function(S) S).ToArray())
    End Sub

    ' PntAddGrd: a blank corner is refused with a message and nothing is made.
    <Fact>
    Public Sub AddGridNeedsCorners()
        Dim Doc As Document = TestHost.NewDrawing()
        Drive(New PntAddGrid(), Sub(F)
                                    F.LowNor.Text = "" : F.HghNor.Text = "10"
                                    F.Accept.PerformClick()
                                End Sub)
        Assert.Empty(Cogos(Doc))
        Assert.Contains("One or more fields are blank", TestHost.Output.ToString())
    End Sub

    ' PntAddRad: about the hub 0,0 at 10, azimuths 0 to 90 every 90 give points due north and due east at elevation 5.
    <Fact>
    Public Sub AddRadialPoints()
        Dim Doc As Document = TestHost.NewDrawing("0,0")
        Try
            Drive(New PntAddRadial(), Sub(F)
                                          F.HubPik.PerformClick()
                                          F.HorDis.Text = "10" : F.BegAzi.Text = "0" : F.EndAzi.Text = "90" : F.IncAng.Text = "90"
                                          F.OptFix.Checked = True : F.PntElv.Text = "5"
                                          F.Accept.PerformClick()
                                      End Sub)
            Assert.Equal({"0,10,5", "10,0,5"}, XY(Cogos(Doc)).OrderBy(Function(S) S).ToArray())
        Finally
            GenRegistry.RegPutValue("C3DTools", "PntAddRad", "IncAng", "2.0")
            GenRegistry.RegPutValue("C3DTools", "PntAddRad", "HorDis", "10.0")
        End Try
    End Sub

    ' PntAddRad: without a hub point nothing is made and the user is told.
    <Fact>
    Public Sub AddRadialNeedsHub()
        Dim Doc As Document = TestHost.NewDrawing()
        Try
            Drive(New PntAddRadial(), Sub(F) F.Accept.PerformClick())
            Assert.Empty(Cogos(Doc))
            Assert.Contains("Hub Point Not Defined", TestHost.Output.ToString())
        Finally
            GenRegistry.RegPutValue("C3DTools", "PntAddRad", "IncAng", "2.0")
            GenRegistry.RegPutValue("C3DTools", "PntAddRad", "HorDis", "10.0")
        End Try
    End Sub

    ''' <summary>A point file in the temporary folder with the given lines.</summary>
    Private Shared Function TmpFile(ByVal Name As String, ParamArray Lines As String()) As String
        Dim Fil As String = IO.Path.Combine(IO.Path.GetTempPath(), "pts3-" & Name)
        IO.File.WriteAllLines(Fil, Lines)
        Return Fil
    End Function

    ' PntFilCmb: two .auf files added through the file dialog combine in order; the later file's point 2 wins.
    <Fact>
    Public Sub CombinePointFiles()
        TestHost.NewDrawing()
        Dim FilA As String = TmpFile("cmb-a.auf", "1,10,20,5,A", "2,11,21,6,B")
        Dim FilB As String = TmpFile("cmb-b.auf", "2,12,22,7,BB", "3,13,23,8,C")
        Dim OutFil As String = IO.Path.Combine(IO.Path.GetTempPath(), "pts3-cmb-out.auf")
        If IO.File.Exists(OutFil) Then IO.File.Delete(OutFil)
        Drive(New PntFileCombine(), Sub(F)
                                        FormDriver.AnswerNextFileDialog(FilA, FilB)
                                        F.PrcAdd.PerformClick()
                                        F.OutFil.Text = OutFil
                                        F.Accept.PerformClick()
                                    End Sub)
        Assert.Equal({"1,10,20,5,A", "2,12,22,7,BB", "3,13,23,8,C"}, IO.File.ReadAllLines(OutFil))
    End Sub

    ' PntFilCmp: against the primary file, point 2 has moved, point 1 is missing and point 3 was added.
    <Fact>
    Public Sub ComparePointFiles()
        TestHost.NewDrawing()
        Dim Pri As String = TmpFile("cmp-a.auf", "1,10,20,5,A", "2,11,21,6,B")
        Dim Sec As String = TmpFile("cmp-b.auf", "2,14,25,6,B", "3,13,23,8,C")
        Dim Sta As String = "", Rows As New List(Of String)
        Drive(New PntFileCompare(), Sub(F)
                                        F.PriFil.Text = Pri : F.SecFil.Text = Sec
                                        F.GenRep.PerformClick()
                                        Sta = F.StaLbl.Text
                                        For Each R As DataGridViewRow In F.WrkGrd.Rows
                                            If Not R.IsNewRow Then Rows.Add(CStr(R.Cells(0).Value) & ":" & CStr(R.Cells(1).Value) & ":" & CStr(R.Cells(5).Value))
                                        Next
                                    End Sub)
        Assert.Equal("Matching: 0  Moved: 1  Missing: 1  Added: 1", Sta)
        Assert.Equal({"1:Missing:", "2:Moved:5.000", "3:Added:"}, Rows.OrderBy(Function(R) R).ToArray())
    End Sub

    ' PntFilCmp: a primary file that gives no points stops the comparison and says so.
    <Fact>
    Public Sub ComparePointFilesNeedsPoints()
        TestHost.NewDrawing()
        Dim Pri As String = TmpFile("cmp-empty.auf")
        Dim Sta As String = ""
        Drive(New PntFileCompare(), Sub(F)
                                        F.PriFil.Text = Pri : F.SecFil.Text = Pri
                                        F.GenRep.PerformClick()
                                        Sta = F.StaLbl.Text
                                    End Sub)
        Assert.Equal("No Points Read [" & Pri & "]", Sta)
    End Sub

    ' PntFilCnv: an .auf file read and written again as .csv keeps number, northing, easting, elevation and description.
    <Fact>
    Public Sub ConvertPointFile()
        TestHost.NewDrawing()
        Dim Inp As String = TmpFile("cnv-in.auf", "7,100,200,10,MH", "8,110,210,11,CB")
        Dim OutFil As String = IO.Path.Combine(IO.Path.GetTempPath(), "pts3-cnv-out.csv")
        If IO.File.Exists(OutFil) Then IO.File.Delete(OutFil)
        Dim Shown As Integer
        Drive(New PntFileConvert(), Sub(F)
                                        F.InpFil.Text = Inp
                                        Shown = F.PntGrd.Rows.Cast(Of DataGridViewRow).Count(Function(R) Not R.IsNewRow)
                                        F.OutFil.Text = OutFil
                                        F.Accept.PerformClick()
                                    End Sub)
        Assert.Equal(2, Shown)
        Assert.Equal({"7,100,200,10,MH", "8,110,210,11,CB"}, IO.File.ReadAllLines(OutFil))
        Assert.Contains("DS> Total of (2) Points Written to [" & OutFil & "]", TestHost.Output.ToString())
    End Sub

    ' PntFilTxt: the order P,E,N,Z,D read from the sample shows the sample's second column as easting, and is kept on Accept.
    <Fact>
    Public Sub TextFileColumnOrder()
        TestHost.NewDrawing()
        Dim Old As String = MapDefault.PntTxtFmt
        Dim Sample As String = TmpFile("txt-sample.csv", "1,200,100,5,X")
        Dim Enabled As Boolean
        Try
            Drive(New PntFileText(), Sub(F)
                                         F.InpFil.Text = Sample
                                         F.TxtFmt.Text = "P,E,N,Z,D"
                                         Enabled = F.Accept.Enabled
                                         F.Accept.PerformClick()
                                     End Sub)
            Assert.True(Enabled)
            Assert.Equal("P,E,N,Z,D", MapDefault.PntTxtFmt)
            Dim Pts As List(Of SurveyPoint) = PntFileRead(Sample)
            Assert.Equal(200.0, Pts(0).Easting)
            Assert.Equal(100.0, Pts(0).Northing)
        Finally
            MapDefault.PntTxtFmt = Old
        End Try
    End Sub

    ' PntFilTxt: a column order without an easting is refused (Accept off), and closing without Accept keeps the old order.
    <Fact>
    Public Sub TextFileColumnOrderRules()
        TestHost.NewDrawing()
        Dim Old As String = MapDefault.PntTxtFmt
        Dim Enabled As Boolean = True
        Try
            Assert.Equal("", PntFileText.ColumnOrder("P,N,Z,D"))
            Assert.Equal("", PntFileText.ColumnOrder("P,N,N,E,Z"))
            Assert.Equal("N,E,Z,P", PntFileText.ColumnOrder("n e z p"))
            Drive(New PntFileText(), Sub(F)
                                         F.TxtFmt.Text = "E,N,Z,D,P"
                                         F.TxtFmt.Text = "P,N,Z,D"
                                         Enabled = F.Accept.Enabled
                                         F.Cancel.PerformClick()
                                     End Sub)
            Assert.False(Enabled)
            Assert.Equal(Old, MapDefault.PntTxtFmt)
        Finally
            MapDefault.PntTxtFmt = Old
        End Try
    End Sub

    ' PntFilVue: an .auf file is listed with its count and the ranges of northing, easting and elevation.
    <Fact>
    Public Sub ViewPointFile()
        TestHost.NewDrawing()
        Dim Inp As String = TmpFile("vue.auf", "7,100,200,10,MH", "8,110,210,11,CB")
        Dim Sta As String = ""
        Drive(New PntFileView(), Sub(F)
                                     F.InpFil.Text = Inp
                                     Sta = F.StaLbl.Text
                                 End Sub)
        Assert.Equal("Points: 2  Northing: 100.000 - 110.000  Easting: 200.000 - 210.000  Elevation: 10.000 - 11.000", Sta)
    End Sub

    ' PntEdtTrn: translated by reference point 1 (0,0,0) onto target point 2 (10,5,2), every point moves by 10,5 and rises 2.
    <Fact>
    Public Sub TransformTranslate()
        Dim Doc As Document = TestHost.NewDrawing()
        AddCogos(Doc, {0, 0, 0, "A"}, {10, 5, 2, "B"}, {3, 4, 1, "C"})
        Try
            Drive(New PntEditTransform(), Sub(F)
                                              F.TrnOpt.Checked = True
                                              F.TrnRef.Text = "1" : F.TrnTar.Text = "2"
                                              F.TrnPrc.PerformClick()
                                              F.Accept.PerformClick()
                                          End Sub)
            Assert.Equal({"10,5,2", "20,10,4", "13,9,3"}, XY(Cogos(Doc)))
        Finally
            GenRegistry.RegPutValue("C3DTools", "PntTrnFrm", "MatOpt", True)
            GenRegistry.RegPutValue("C3DTools", "PntTrnFrm", "TrnOpt", False)
        End Try
    End Sub

    ' PntEdtTrn: scaled by 2 about point 1 at 1,1,0, the point at 3,2 goes to 5,3 (elevations kept).
    <Fact>
    Public Sub TransformScale()
        Dim Doc As Document = TestHost.NewDrawing()
        AddCogos(Doc, {1, 1, 0, "A"}, {3, 2, 4, "B"})
        Try
            Drive(New PntEditTransform(), Sub(F)
                                              F.SclOpt.Checked = True
                                              F.SclPnt.Text = "1" : F.SclFac.Text = "2"
                                              F.SclPrc.PerformClick()
                                              F.Accept.PerformClick()
                                          End Sub)
            Assert.Equal({"1,1,0", "5,3,4"}, XY(Cogos(Doc)))
        Finally
            GenRegistry.RegPutValue("C3DTools", "PntTrnFrm", "MatOpt", True)
            GenRegistry.RegPutValue("C3DTools", "PntTrnFrm", "SclOpt", False)
        End Try
    End Sub

    ' PntEdtTrn: with no points in the drawing the dialog says so and closes.
    <Fact>
    Public Sub TransformNeedsPoints()
        TestHost.NewDrawing()
        Drive(New PntEditTransform(), Sub(F) F.Accept.PerformClick())
        Assert.Contains("No Points Found", TestHost.Output.ToString())
    End Sub

    ' PntEdtClu: points 1 and 2 lie 0.5 apart (radius 1): by default a new point 4 is made at their average 0.25,0,2.
    <Fact>
    Public Sub ClusterToNewPoint()
        Dim Doc As Document = TestHost.NewDrawing()
        AddCogos(Doc, {0, 0, 1, "A"}, {0.5, 0, 3, "A"}, {10, 10, 0, "B"})
        Drive(New PntEditClusters(), Sub(F)
                                         F.FndRad.Text = "1"
                                         F.Accept.PerformClick()
                                     End Sub)
        Dim Pts As List(Of CogoPoint) = Cogos(Doc)
        Assert.Equal({1UI, 2UI, 3UI, 4UI}, Pts.Select(Function(P) P.PointNumber).ToArray())
        Assert.Equal("0.25,0,2", XY(Pts)(3))
        Assert.Equal("A", Pts(3).RawDescription)
    End Sub

    ' PntEdtClu: keeping the lowest number, point 1 moves to the average and point 2 is erased; point 3 (alone) stays.
    <Fact>
    Public Sub ClusterKeepLowest()
        Dim Doc As Document = TestHost.NewDrawing()
        AddCogos(Doc, {0, 0, 1, "A"}, {0.5, 0, 3, "A"}, {10, 10, 0, "B"})
        Drive(New PntEditClusters(), Sub(F)
                                         F.PntLow.Checked = True
                                         Dim DesMat As CheckBox = Ctl(Of CheckBox)(F, "DesMat")
                                         DesMat.Checked = Not DesMat.Checked
                                         DesMat.Checked = Not DesMat.Checked
                                         F.Accept.PerformClick()
                                     End Sub)
        Dim Pts As List(Of CogoPoint) = Cogos(Doc)
        Assert.Equal({1UI, 3UI}, Pts.Select(Function(P) P.PointNumber).ToArray())
        Assert.Equal({"0.25,0,2", "10,10,0"}, XY(Pts))
    End Sub

    ' PntEdtClu: with descriptions made to match, the points A and B 0.5 apart are no cluster.
    <Fact>
    Public Sub ClusterDescriptionsMustMatch()
        Dim Doc As Document = TestHost.NewDrawing()
        AddCogos(Doc, {0, 0, 1, "A"}, {0.5, 0, 3, "B"})
        Dim Rows As Integer = -1
        Drive(New PntEditClusters(), Sub(F)
                                         Ctl(Of CheckBox)(F, "DesMat").Checked = True
                                         Rows = F.WrkGrd.Rows.Cast(Of DataGridViewRow).Count(Function(R) Not R.IsNewRow)
                                     End Sub)
        Assert.Equal(0, Rows)
    End Sub

End Class
