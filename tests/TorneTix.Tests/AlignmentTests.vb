Imports WF = System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.StandIn

' Alignments and sections: each job through the program's own code behind the licence check, on a drawing built in the
' stand-in. The alignment "Main" runs 100 east from (0,0) and then turns left on a quarter circle of radius 50 to (150,50).
Public Class AlignmentTests

    Private Shared Function NewAlignment(ParamArray Lines As String()) As ObjectId
        Dim Doc As Document = TestHost.NewDrawing(Lines)
        FormDriver.Clear()
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
            Dim AliOid As ObjectId = Autodesk.Civil.DatabaseServices.Alignment.Create(CivilApplication.ActiveDocument, "Main", "", "0", "Standard", "Standard")
            Dim AliObj As Alignment = Tr.GetObject(AliOid, OpenMode.ForWrite)
            AliObj.Entities.AddFixedLine(New Point3d(0, 0, 0), New Point3d(100, 0, 0))
            AliObj.Entities.AddFixedCurve(New Point3d(100, 0, 0), New Point3d(150, 50, 0), 50, False)
            Tr.Commit()
            Return AliOid
        End Using
    End Function

    Private Shared Function Ctl(Of T As WF.Control)(ByVal Frm As WF.Control, ByVal Name As String) As T
        Return CType(Frm.Controls.Find(Name, True)(0), T)
    End Function

    Private Shared Function AllOf(Of T As DBObject)() As List(Of T)
        Dim Db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim RetLst As New List(Of T)
        Using Tr As Transaction = Db.TransactionManager.StartTransaction
            Dim Bt As BlockTable = Tr.GetObject(Db.BlockTableId, OpenMode.ForRead)
            Dim Ms As BlockTableRecord = Tr.GetObject(Bt(BlockTableRecord.ModelSpace), OpenMode.ForRead)
            For Each Oid As ObjectId In Ms
                Dim Obj As DBObject = Tr.GetObject(Oid, OpenMode.ForRead)
                If TypeOf Obj Is T Then RetLst.Add(CType(Obj, T))
            Next
        End Using
        Return RetLst
    End Function

    Private Shared Function TempName(ByVal Ext As String) As String
        Dim Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "tt-ali-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(Dir)
        Return IO.Path.Combine(Dir, "data" & Ext)
    End Function

    ' AliDetRep: the details of the alignment, one row per vertex and one per segment.
    <Fact>
    Public Sub AliDetRepListsVerticesAndSegments()
        NewAlignment()
        Dim CsvNam As String = TempName(".csv")
        FormDriver.OnNextDialog(Sub(F As WF.Form)
                                    Ctl(Of WF.TextBox)(F, "ExpFil").Text = CsvNam
                                    Ctl(Of WF.Button)(F, "LstExp").PerformClick()
                                End Sub)
        Application.ShowModalDialog(New TorneTix.AliDetReport())
        Dim CsvLns As String() = IO.File.ReadAllLines(CsvNam)
        Assert.Contains("Alignment: Main", CsvLns)
        Assert.Contains(CsvLns, Function(L) L.StartsWith(",,,Line,") AndAlso L.Contains("100.000"))
        ' the quarter circle: length 50·π/2, radius 50
        Assert.Contains(CsvLns, Function(L) L.StartsWith(",,,Curve,") AndAlso L.EndsWith(",78.540,50.000"))
    End Sub

    ' AliPntAdd: a point at station 50, offset 10 (right of an eastward line is south), elevation 12.5.
    <Fact>
    Public Sub AliPntAddPutsAPointAtStationAndOffset()
        NewAlignment()
        FormDriver.OnNextDialog(Sub(F As WF.Form)
                                    Ctl(Of WF.TextBox)(F, "StaVal").Text = "50"
                                    Ctl(Of WF.TextBox)(F, "OfsVal").Text = "10"
                                    Ctl(Of WF.TextBox)(F, "ElvVal").Text = "12.5"
                                    Ctl(Of WF.TextBox)(F, "PntNum").Text = "7"
                                    Ctl(Of WF.Button)(F, "PntAdd").PerformClick()
                                    Assert.Equal(1, Ctl(Of WF.DataGridView)(F, "PntGrd").Rows.Count)
                                End Sub)
        Application.ShowModalDialog(New TorneTix.AliPntAdd())
        Dim PntLst As List(Of CogoPoint) = AllOf(Of CogoPoint)()
        Assert.Single(PntLst)
        Assert.Equal(7UI, PntLst(0).PointNumber)
        Assert.Equal(50.0, PntLst(0).Easting, 6)
        Assert.Equal(-10.0, PntLst(0).Northing, 6)
        Assert.Equal(12.5, PntLst(0).Elevation, 6)
    End Sub

    ' AliPntImp: a station/offset file; the line off the alignment and the line that does not parse are skipped.
    <Fact>
    Public Sub AliPntImpAddsThePointsOfAFile()
        NewAlignment()
        Dim FilNam As String = TempName(".csv")
        IO.File.WriteAllLines(FilNam, {"Pnt,Sta,Ofs,Elv,Des", "1,0,5,10,EP", "2,100,-5,11,EP", "3,999,0,0,OFF", "4,abc,0,0,BAD"})
        FormDriver.OnNextDialog(Sub(F As WF.Form)
                                    Ctl(Of WF.ComboBox)(F, "FmtLst").SelectedIndex = 0
                                    Ctl(Of WF.CheckBox)(F, "SkpHdr").Checked = True
                                    Ctl(Of WF.TextBox)(F, "FilNam").Text = FilNam
                                    Ctl(Of WF.Button)(F, "PntImp").PerformClick()
                                    Assert.Equal("2 points added, 2 lines skipped.", Ctl(Of WF.Label)(F, "StaLbl").Text)
                                End Sub)
        Application.ShowModalDialog(New TorneTix.AliPntImport())
        Dim PntLst As List(Of CogoPoint) = AllOf(Of CogoPoint)().OrderBy(Function(P) P.PointNumber).ToList
        Assert.Equal(2, PntLst.Count)
        Assert.Equal(New Point3d(0, -5, 10), New Point3d(PntLst(0).Easting, PntLst(0).Northing, PntLst(0).Elevation))
        Assert.Equal(100.0, PntLst(1).Easting, 6)
        Assert.Equal(5.0, PntLst(1).Northing, 6)
        Assert.Equal("EP", PntLst(1).RawDescription)
    End Sub

    ' AliLabEdg: one text per edge, the line's bearing and distance and the curve's radius and length, on the layer given.
    <Fact>
    Public Sub AliLabEdgLabelsEachEdge()
        NewAlignment()
        FormDriver.OnNextDialog(Sub(F As WF.Form)
                                    Ctl(Of WF.TextBox)(F, "LayNam").Text = "ALI-LAB"
                                    Ctl(Of WF.TextBox)(F, "TxtHgt").Text = "2.5"
                                    Ctl(Of WF.TextBox)(F, "TxtOfs").Text = "1.0"
                                    Ctl(Of WF.Button)(F, "LabAdd").PerformClick()
                                End Sub)
        Application.ShowModalDialog(New TorneTix.AliLabEdges())
        Dim TxtLst As List(Of DBText) = AllOf(Of DBText)()
        Assert.Equal(2, TxtLst.Count)
        Assert.All(TxtLst, Sub(T) Assert.Equal("ALI-LAB", T.Layer))
        Assert.Contains(TxtLst, Function(T) T.TextString.EndsWith(" 100.00"))
        Assert.Contains(TxtLst, Function(T) T.TextString = "R=50.00 L=78.54")
    End Sub

    ' SecSmpLid: lidar points within the band of a sample line become a 3D polyline along it, at their elevations.
    <Fact>
    Public Sub SecSmpLidSamplesLidarAlongSampleLines()
        Dim AliOid As ObjectId = NewAlignment()
        Using Tr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            Dim GrpOid As ObjectId = SampleLineGroup.Create("SLG", AliOid)
            SampleLine.Create("SL-50", GrpOid, New Point2dCollection({New Point2d(50, 20), New Point2d(50, -20)}))
            Tr.Commit()
        End Using
        Dim LasNam As String = TempName(".las")
        Using LidWrt As New TorneTix.LidarWriter
            LidWrt.SetPoint(50.2, 10, 101) : LidWrt.AddPoint()
            LidWrt.SetPoint(49.9, -10, 99) : LidWrt.AddPoint()
            LidWrt.SetPoint(53, 0, 500) : LidWrt.AddPoint()
            Assert.True(LidWrt.SaveAs(LasNam))
        End Using
        FormDriver.OnNextDialog(Sub(F As WF.Form)
                                    Ctl(Of WF.TextBox)(F, "FilNam").Text = LasNam
                                    Ctl(Of WF.TextBox)(F, "WidVal").Text = "1.0"
                                    Ctl(Of WF.Button)(F, "SmpPrc").PerformClick()
                                End Sub)
        Application.ShowModalDialog(New TorneTix.SecSampleLidar())
        Dim PlyLst As List(Of Polyline3d) = AllOf(Of Polyline3d)()
        Assert.Single(PlyLst)
    End Sub

    ' A sample line group "SLG" on the alignment with sample lines across it at stations 60 and 20 (made in that order).
    Private Shared Function NewSampleLines(ByVal AliOid As ObjectId) As ObjectId
        Using Tr As Transaction = AliOid.Database.TransactionManager.StartTransaction
            Dim GrpOid As ObjectId = SampleLineGroup.Create("SLG", AliOid)
            SampleLine.Create("B", GrpOid, New Point2dCollection({New Point2d(60, 20), New Point2d(60, 0), New Point2d(60, -20)}))
            SampleLine.Create("A", GrpOid, New Point2dCollection({New Point2d(20, 20), New Point2d(20, 0), New Point2d(20, -20)}))
            Tr.Commit()
            Return GrpOid
        End Using
    End Function

    Private Shared Function SampleNames(ByVal GrpOid As ObjectId) As List(Of String)
        Dim RetLst As New List(Of String)
        Using Tr As Transaction = GrpOid.Database.TransactionManager.StartTransaction
            Dim GrpObj As SampleLineGroup = Tr.GetObject(GrpOid, OpenMode.ForRead)
            For Each SmpOid As ObjectId In GrpObj.GetSampleLineIds
                Dim SmpObj As SampleLine = Tr.GetObject(SmpOid, OpenMode.ForRead)
                RetLst.Add(SmpObj.Station.ToString("0") & ":" & SmpObj.Name)
            Next
        End Using
        RetLst.Sort()
        Return RetLst
    End Function

    ' AliSetPrp: the picked alignment gets the name, description and begin station typed in the dialog.
    <Fact>
    Public Sub AliSetPrpSetsNameDescriptionAndBeginStation()
        Dim AliOid As ObjectId = NewAlignment()
        HostIO.Feed({AliOid.Handle.ToString()})
        FormDriver.OnNextDialog(Sub(F As WF.Form)
                                    Assert.Equal("Main", Ctl(Of WF.TextBox)(F, "AliNam").Text)
                                    Ctl(Of WF.TextBox)(F, "AliNam").Text = "Road A"
                                    Ctl(Of WF.TextBox)(F, "AliDes").Text = "Access road"
                                    Ctl(Of WF.TextBox)(F, "AliBeg").Text = "1000"
                                    Ctl(Of WF.Button)(F, "Accept").PerformClick()
                                End Sub)
        Application.ShowModalDialog(New TorneTix.AliProperties())
        Using Tr As Transaction = AliOid.Database.TransactionManager.StartTransaction
            Dim AliObj As Alignment = Tr.GetObject(AliOid, OpenMode.ForRead)
            Assert.Equal("Road A", AliObj.Name)
            Assert.Equal("Access road", AliObj.Description)
            Assert.Equal(1000.0, AliObj.StartingStation, 6)
            Assert.Equal(1178.54, AliObj.EndingStation, 2)
        End Using
    End Sub

    ' SecSmpRen: numbered names in station order, with the prefix and suffix typed.
    <Fact>
    Public Sub SecSmpRenNumbersSampleLinesByStation()
        Dim AliOid As ObjectId = NewAlignment()
        Dim GrpOid As ObjectId = NewSampleLines(AliOid)
        HostIO.Feed({AliOid.Handle.ToString(), "Number", "XS-", "/R", "10"})
        TorneTix.SecCmdUtils.SampleRename()
        Assert.Equal({"20:XS-10/R", "60:XS-11/R"}, SampleNames(GrpOid).ToArray)
    End Sub

    ' SecSmpRen: Station names each line by its station.
    <Fact>
    Public Sub SecSmpRenNamesSampleLinesByStation()
        Dim AliOid As ObjectId = NewAlignment()
        Dim GrpOid As ObjectId = NewSampleLines(AliOid)
        HostIO.Feed({AliOid.Handle.ToString(), "Station", "S ", "E", "Normal"})
        TorneTix.SecCmdUtils.SampleRename()
        Assert.Equal({"20:S 0+20.00E", "60:S 0+60.00E"}, SampleNames(GrpOid).ToArray)
    End Sub

    Private Shared Function NewPoint(ByVal X As Double, ByVal Y As Double) As ObjectId
        Using Tr As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            Dim PntOid As ObjectId = CivilApplication.ActiveDocument.CogoPoints.Add(New Point3d(X, Y, 0), False)
            Tr.Commit()
            Return PntOid
        End Using
    End Function

    Private Shared Function PointAt(ByVal PntOid As ObjectId) As CogoPoint
        Using Tr As Transaction = PntOid.Database.TransactionManager.StartTransaction
            Return Tr.GetObject(PntOid, OpenMode.ForRead)
        End Using
    End Function

    ' AliMakPol: a polyline copy of the alignment in model space (three vertices, the curve as a bulge).
    <Fact>
    Public Sub AliMakPolAddsAPolylineCopy()
        Dim AliOid As ObjectId = NewAlignment()
        HostIO.Feed({AliOid.Handle.ToString()})
        TorneTix.AliCmdUtils.CreatePolys()
        Dim PlyLst As List(Of Polyline) = AllOf(Of Polyline)()
        Assert.Single(PlyLst)
        Assert.Equal(3, PlyLst(0).NumberOfVertices)
        Assert.Equal(New Point2d(150, 50), PlyLst(0).GetPoint2dAt(2))
        Assert.Equal(178.54, PlyLst(0).Length, 2)
        Assert.Contains("Total of (1) Polylines added", TestHost.Output.ToString())
    End Sub

    ' AliZomSta: a station on the alignment is zoomed to; one past its end is reported; Enter ends.
    <Fact>
    Public Sub AliZomStaReportsStationsOutOfRange()
        Dim AliOid As ObjectId = NewAlignment()
        HostIO.Feed({AliOid.Handle.ToString(), "50", "500", ""})
        TorneTix.AliCmdUtils.ZoomSta()
        Dim OutTxt As String = TestHost.Output.ToString()
        Assert.Contains("Alignment: Main (0.00 > 178.54)", OutTxt)
        Assert.Single(OutTxt.Split({vbLf}, StringSplitOptions.None).Where(Function(L) L.Contains("Station Outside Range (0.00 > 178.54)")))
    End Sub

    ' AliPntInv: two picked points, their stations and offsets and the station difference.
    <Fact>
    Public Sub AliPntInvReportsStationsAndDifference()
        Dim AliOid As ObjectId = NewAlignment()
        HostIO.Feed({AliOid.Handle.ToString(), "10,5", "60,-5", ""})
        TorneTix.AliCmdUtils.PointInverse()
        Dim OutTxt As String = TestHost.Output.ToString()
        Assert.Contains("S:10.0000  O:-5.0000", OutTxt)
        Assert.Contains("Station Difference: 50.0000", OutTxt)
        Assert.Contains("S:60.0000  O:5.0000", OutTxt)
    End Sub

    ' AliSnpPts: the selected points move onto the alignment at the offset typed, keeping their station.
    <Fact>
    Public Sub AliSnpPtsMovesPointsToTheOffset()
        Dim AliOid As ObjectId = NewAlignment()
        Dim OneOid As ObjectId = NewPoint(30, 2)
        Dim TwoOid As ObjectId = NewPoint(70, -8)
        HostIO.Feed({AliOid.Handle.ToString(), "Drawing", OneOid.Handle.ToString() & " " & TwoOid.Handle.ToString(), "5"})
        TorneTix.AliCmdUtils.SnapPoints()
        Assert.Equal(New Point2d(30, -5), New Point2d(PointAt(OneOid).Easting, PointAt(OneOid).Northing))
        Assert.Equal(New Point2d(70, -5), New Point2d(PointAt(TwoOid).Easting, PointAt(TwoOid).Northing))
    End Sub

    ' AliPntRot: each point's marker turns to the alignment's direction at its station (east on the line, 45° half way round the curve).
    <Fact>
    Public Sub AliPntRotTurnsPointsAlongTheAlignment()
        Dim AliOid As ObjectId = NewAlignment()
        Dim OneOid As ObjectId = NewPoint(40, 3)
        Dim TwoOid As ObjectId = NewPoint(100 + 50 * Math.Sin(Math.PI / 4), 50 - 50 * Math.Cos(Math.PI / 4))
        HostIO.Feed({"Drawing", OneOid.Handle.ToString() & " " & TwoOid.Handle.ToString(), AliOid.Handle.ToString()})
        TorneTix.AliCmdUtils.RotatePts()
        Assert.Equal(0.0, PointAt(OneOid).MarkerRotation, 3)
        Assert.Equal(Math.PI / 4, PointAt(TwoOid).MarkerRotation, 3)
    End Sub

    ' SO2: the point at station 50, offset 10 goes to the pending prompt as "x,y".
    <Fact>
    Public Sub SO2SendsThePointAtStationAndOffset()
        Dim AliOid As ObjectId = NewAlignment()
        HostIO.Feed({AliOid.Handle.ToString(), "50", "10"})
        TorneTix.AliCmdUtils.StaOffTrans(2)
        CommandRunner.RunPending()
        Assert.Contains("Command: 50,-10", TestHost.Output.ToString())
    End Sub

    ' AliGenCmd: a polyline becomes an alignment of the same lines and arcs, named ALI<handle>, and the polyline goes.
    <Fact>
    Public Sub AliGenCmdReplacesAPolylineByAnAlignment()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim PlyOid As ObjectId
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
            Dim Ply As New Polyline()
            Ply.AddVertexAt(0, New Point2d(0, 0), 0, 0, 0)
            Ply.AddVertexAt(1, New Point2d(100, 0), Math.Tan(Math.PI / 8), 0, 0)
            Ply.AddVertexAt(2, New Point2d(150, 50), 0, 0, 0)
            Ply.Layer = "0"
            Dim Bt As BlockTable = Tr.GetObject(Doc.Database.BlockTableId, OpenMode.ForRead)
            Dim Ms As BlockTableRecord = Tr.GetObject(Bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            PlyOid = Ms.AppendEntity(Ply)
            Tr.AddNewlyCreatedDBObject(Ply, True)
            Tr.Commit()
        End Using
        HostIO.Feed({PlyOid.Handle.ToString(), "1", "1"})
        TorneTix.AliCmdUtils.GenCommand()
        Assert.Empty(AllOf(Of Polyline)())
        Dim AliLst As List(Of Alignment) = AllOf(Of Alignment)()
        Assert.Single(AliLst)
        Assert.Equal("ALI" & PlyOid.Handle.ToString(), AliLst(0).Name)
        Assert.Equal(2, AliLst(0).Entities.Count)
        Assert.Equal(178.54, AliLst(0).Length, 2)
        ' Feature lines whose arc ends differ in elevation give the plan arc: FA graded, line 40 + quarter arc R 30 (15π) +
        ' line 30 = 117.1239; (200,0)(200,50) bulge -tan(π/8) to (220,70), (260,70) at 5, 6, 2, 1: 50 + 10π (R 20) + 40 = 121.4159.
        Dim FeaOid As ObjectId() = {FiguresTests.GradedFeature(Doc, False, {0, 0, 40, 0, 70, 30, 70, 60}, 1, Math.Tan(Math.PI / 8), {10, 12, 18, 20}),
                                    FiguresTests.GradedFeature(Doc, False, {200, 0, 200, 50, 220, 70, 260, 70}, 1, -Math.Tan(Math.PI / 8), {5, 6, 2, 1})}
        HostIO.Feed({FeaOid(0).Handle.ToString() & " " & FeaOid(1).Handle.ToString(), "1", "1"})
        TorneTix.AliCmdUtils.GenCommand()
        Dim FeaAli As Alignment() = FeaOid.Select(Function(F) AllOf(Of Alignment)().Single(Function(A) A.Name = "ALI" & F.Handle.ToString())).ToArray
        Assert.Equal({30.0, 117.1239, 20.0, 121.4159}, FeaAli.SelectMany(Function(A) {Math.Round(CType(A.Entities(1), AlignmentArc).Radius, 4), Math.Round(A.Length, 4)}))
    End Sub

    ' CreateFromPoly (the alignment import of MapShpMan) in a drawing with no entity yet, under a comma culture (de-DE): the
    ' alignment (0,0)-(100.5,0) is returned and is 100.5 long; before, nothing was returned and "100,5" was read as 1005.
    <Fact>
    Public Sub CreateFromPolyInAnEmptyDrawingUnderACommaCulture()
        Dim Db As Database = TestHost.NewDrawing().Database
        Dim OldCul As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Dim Inf As TorneTix.Alignments.AlignInfo
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Inf = TorneTix.Alignments.CreateFromPoly(New List(Of Vertex3d) From {New Vertex3d(Point3d.Origin), New Vertex3d(New Point3d(100.5, 0, 0))}, "A1", 0.0)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = OldCul
        End Try
        Using Tr As Transaction = Db.TransactionManager.StartTransaction
            Assert.Equal(100.5, CType(Tr.GetObject(Inf.HorOid, OpenMode.ForRead), Alignment).Length, 6)
        End Using
    End Sub

    ' AliPntUdp and the SO1 update: the points are linked to the alignment and get their station and offset as UDPs of
    ' "C3DTools.Alignment"; moved later, the update of linked points rewrites them.
    <Fact>
    Public Sub AliPntUdpLinksPointsAndSO1UpdatesThem()
        Dim AliOid As ObjectId = NewAlignment()
        Dim PntOid As ObjectId = NewPoint(30, 2)
        ' the station and offset templates of the Options
        TorneTix.MapDefault.AliStaFmt = "0+00.00"
        TorneTix.MapDefault.AliStaTpl = "[ST]"
        TorneTix.MapDefault.AliOfsTpl = "[OF]L/R"
        HostIO.Feed({AliOid.Handle.ToString(), "Yes", "Yes", "Drawing", PntOid.Handle.ToString()})
        TorneTix.AliCmdUtils.PointStaOfs()
        Dim ExtDic As Dictionary(Of String, String)
        Using Tr As Transaction = PntOid.Database.TransactionManager.StartTransaction
            Dim PntObj As CogoPoint = Tr.GetObject(PntOid, OpenMode.ForRead)
            Assert.Equal("DSCT_UPDATE", CStr(PntObj.XData.AsArray()(0).Value))
            Assert.Equal("SO1", CStr(PntObj.XData.AsArray()(1).Value))
            ExtDic = TorneTix.Points.Extended(PntObj)
        End Using
        Assert.Equal(30.0, CDbl(ExtDic("C3DTools.Alignment|StaDbl")), 6)
        Assert.Equal(-2.0, CDbl(ExtDic("C3DTools.Alignment|OfsDbl")), 6)
        Assert.Equal("0+30.00", ExtDic("C3DTools.Alignment|Station"))
        Assert.EndsWith("L", ExtDic("C3DTools.Alignment|Offset"))

        Using Tr As Transaction = PntOid.Database.TransactionManager.StartTransaction
            Dim PntObj As CogoPoint = Tr.GetObject(PntOid, OpenMode.ForWrite)
            PntObj.Easting = 80 : PntObj.Northing = -6
            Tr.Commit()
        End Using
        Using Tr As Transaction = PntOid.Database.TransactionManager.StartTransaction
            TorneTix.AppCommand.ObjectUpdate(New List(Of ObjectId) From {PntOid})
            Tr.Commit()
        End Using
        Using Tr As Transaction = PntOid.Database.TransactionManager.StartTransaction
            ExtDic = TorneTix.Points.Extended(Tr.GetObject(PntOid, OpenMode.ForRead))
        End Using
        Assert.Equal(80.0, CDbl(ExtDic("C3DTools.Alignment|StaDbl")), 6)
        Assert.Equal(6.0, CDbl(ExtDic("C3DTools.Alignment|OfsDbl")), 6)
    End Sub

    ' SO3: the same point sent in 3D mode.
    <Fact>
    Public Sub SO3SendsThePointAtStationAndOffset()
        Dim AliOid As ObjectId = NewAlignment()
        HostIO.Feed({AliOid.Handle.ToString(), "100", "-5"})
        TorneTix.AliCmdUtils.StaOffTrans(3)
        CommandRunner.RunPending()
        Assert.Contains("Command: 100,5", TestHost.Output.ToString())
    End Sub

    ' SecSmpExt: Absolute puts both ends of every sample line at that distance from its middle vertex; Increment adds to it.
    <Fact>
    Public Sub SecSmpExtSetsSampleLineEnds()
        Dim AliOid As ObjectId = NewAlignment()
        Dim GrpOid As ObjectId
        Using Tr As Transaction = AliOid.Database.TransactionManager.StartTransaction
            GrpOid = SampleLineGroup.Create("SLG", AliOid)
            SampleLine.Create("A", GrpOid, New Point2dCollection({New Point2d(20, 12), New Point2d(20, 0), New Point2d(20, -8)}))
            Tr.Commit()
        End Using
        HostIO.Feed({AliOid.Handle.ToString(), "Absolute", "30"})
        TorneTix.SecCmdUtils.SampleExtend()
        Using Tr As Transaction = AliOid.Database.TransactionManager.StartTransaction
            Dim GrpObj As SampleLineGroup = Tr.GetObject(GrpOid, OpenMode.ForRead)
            Dim SmpObj As SampleLine = Tr.GetObject(GrpObj.GetSampleLineIds()(0), OpenMode.ForRead)
            Assert.Equal("A", SmpObj.Name)
            Assert.Equal(3, SmpObj.Vertices.Count)
            Assert.Equal(30.0, SmpObj.Vertices(0).Location.Y, 6)
            Assert.Equal(-30.0, SmpObj.Vertices(2).Location.Y, 6)
        End Using
        ' Increment lengthens both sides by the value typed.
        HostIO.Feed({AliOid.Handle.ToString(), "Increment", "5"})
        TorneTix.SecCmdUtils.SampleExtend()
        Using Tr As Transaction = AliOid.Database.TransactionManager.StartTransaction
            Dim GrpObj As SampleLineGroup = Tr.GetObject(GrpOid, OpenMode.ForRead)
            Dim SmpObj As SampleLine = Tr.GetObject(GrpObj.GetSampleLineIds()(0), OpenMode.ForRead)
            Assert.Equal(35.0, SmpObj.Vertices(0).Location.Y, 6)
            Assert.Equal(-35.0, SmpObj.Vertices(2).Location.Y, 6)
        End Using
    End Sub

    ''' <summary>An empty block definition of that name (its id returned).</summary>
    Friend Shared Function AddBlockDef(ByVal Db As Database, ByVal Name As String) As ObjectId
        Using Tr As Transaction = Db.TransactionManager.StartTransaction
            Dim Bt As BlockTable = Tr.GetObject(Db.BlockTableId, OpenMode.ForWrite)
            Dim BlkDef As New BlockTableRecord() With {.Name = Name}
            Dim BlkId As ObjectId = Bt.Add(BlkDef)
            Tr.AddNewlyCreatedDBObject(BlkDef, True)
            Tr.Commit()
            Return BlkId
        End Using
    End Function

    ' AliBlkPlc: a block from the table goes in at its station and offset, with its scale, rotation and layer, tagged
    ' with the alignment; placing again with "delete earlier" on replaces it.
    <Fact>
    Public Sub AliBlkPlcInsertsBlocksAlongTheAlignment()
        Dim AliOid As ObjectId = NewAlignment()
        AddBlockDef(AliOid.Database, "MK")
        For Run As Integer = 1 To 2
            FormDriver.OnNextDialog(Sub(F As WF.Form)
                                        Dim Grd As WF.DataGridView = Ctl(Of WF.DataGridView)(F, "WrkGrd")
                                        Grd.Rows.Add("MK", "50", "10", "2", "30", "SIGNS", "")
                                        ToolItem(Of WF.ToolStripButton)(F, "DelOld").Checked = True
                                        Ctl(Of WF.Button)(F, "Accept").PerformClick()
                                    End Sub)
            Application.ShowModalDialog(New TorneTix.AliBlkPlace())
        Next
        Dim BlkLst As List(Of BlockReference) = AllOf(Of BlockReference)()
        Assert.Single(BlkLst)
        Assert.Equal(New Point3d(50, -10, 0), BlkLst(0).Position)
        Assert.Equal(2.0, BlkLst(0).ScaleFactors.X, 6)
        Assert.Equal(Math.PI / 6, BlkLst(0).Rotation, 6)
        Assert.Equal("SIGNS", BlkLst(0).Layer)
    End Sub

    ' AliBlkPlc: a row whose offset is left at its default empty text puts the block on the centreline, (50,0).
    <Fact>
    Public Sub AliBlkPlcEmptyOffsetIsOnTheCentreline()
        Dim AliOid As ObjectId = NewAlignment()
        AddBlockDef(AliOid.Database, "MK")
        FormDriver.OnNextDialog(Sub(F As WF.Form)
                                    Ctl(Of WF.DataGridView)(F, "WrkGrd").Rows.Add("MK", "50", "", "1", "0", "SIGNS", "")
                                    Ctl(Of WF.Button)(F, "Accept").PerformClick()
                                End Sub)
        Application.ShowModalDialog(New TorneTix.AliBlkPlace())
        Assert.Equal(New Point3d(50, 0, 0), Assert.Single(AllOf(Of BlockReference)()).Position)
    End Sub

    Private Shared Function Labels() As List(Of StationOffsetLabel)
        Return AllOf(Of StationOffsetLabel)()
    End Function

    ' AliLabOfs in Leader mode: the label's text goes to the picked leader second point (40,15), not 45 degrees off the point.
    <Fact>
    Public Sub AliLabOfsLeaderTextAtTheSecondPoint()
        Dim AliOid As ObjectId = NewAlignment()
        HostIO.Feed({AliOid.Handle.ToString(), "Leader", "20,5", "40,15", "1", "1", "Block", ""})
        TorneTix.AliCmdUtils.LabelStaOfs()
        Assert.Equal(New Point3d(40, 15, 0), Assert.Single(Labels()).LabelLocation)
    End Sub

    ' AliLabOfs: a station/offset label at each picked point on the alignment (Block mode), in a loop that Enter ends.
    <Fact>
    Public Sub AliLabOfsLabelsPickedPoints()
        Dim AliOid As ObjectId = NewAlignment()
        HostIO.Feed({AliOid.Handle.ToString(), "20,5", "1", "1", "70,-3", "1", "1", ""})
        TorneTix.AliCmdUtils.LabelStaOfs()
        Dim LabLst As List(Of StationOffsetLabel) = Labels()
        Assert.Equal(2, LabLst.Count)
        Assert.All(LabLst, Sub(L) Assert.Equal(AliOid, L.FeatureId))
        Assert.Contains(LabLst, Function(L) L.Location = New Point2d(20, 5))
        Assert.Contains(LabLst, Function(L) L.Location = New Point2d(70, -3))
    End Sub

    ' AliLabOfs, Vertices: one label at each vertex of the alignment.
    <Fact>
    Public Sub AliLabOfsLabelsTheVertices()
        Dim AliOid As ObjectId = NewAlignment()
        HostIO.Feed({AliOid.Handle.ToString(), "Vertices", "1", "1", ""})
        TorneTix.AliCmdUtils.LabelStaOfs()
        Assert.Equal(3, Labels().Count)
    End Sub

    ' AliLabMov, Offset: the selected labels move to the offset typed at their station.
    <Fact>
    Public Sub AliLabMovMovesLabelsToAnOffset()
        Dim AliOid As ObjectId = NewAlignment()
        HostIO.Feed({AliOid.Handle.ToString(), "30,4", "1", "1", ""})
        TorneTix.AliCmdUtils.LabelStaOfs()
        Dim LabOid As ObjectId = Labels()(0).ObjectId
        HostIO.Feed({AliOid.Handle.ToString(), LabOid.Handle.ToString(), "Offset", "12"})
        TorneTix.AliCmdUtils.LabelMove()
        Assert.Equal(New Point3d(30, -12, 0), Labels()(0).LabelLocation)
    End Sub

    ' AliSmpFig: at each station of the grid, the offset and elevation where each figure of the alignment's site
    ' crosses the perpendicular (elevation from the figure itself).
    <Fact>
    Public Sub AliSmpFigSamplesFiguresAtStations()
        Dim Doc As Document = TestHost.NewDrawing()
        FormDriver.Clear()
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
            Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument
            Dim SitOid As ObjectId = Autodesk.Civil.DatabaseServices.Site.Create(CivDoc, "S1")
            Dim AliOid As ObjectId = Autodesk.Civil.DatabaseServices.Alignment.Create(CivDoc, "Main", "S1", "0", "Standard", "Standard")
            Dim AliObj As Alignment = Tr.GetObject(AliOid, OpenMode.ForWrite)
            AliObj.Entities.AddFixedLine(New Point3d(0, 0, 0), New Point3d(100, 0, 0))
            Dim Bt As BlockTable = Tr.GetObject(Doc.Database.BlockTableId, OpenMode.ForRead)
            Dim Ms As BlockTableRecord = Tr.GetObject(Bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim Ply As New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection({New Point3d(0, 10, 5), New Point3d(100, 10, 7)}), False)
            Dim PlyOid As ObjectId = Ms.AppendEntity(Ply)
            Tr.AddNewlyCreatedDBObject(Ply, True)
            FeatureLine.Create("EP", PlyOid, SitOid)
            Tr.Commit()
            ' FA: (20,-80) to (20,-40), a quarter arc of radius 30 about (50,-40) turning right to (50,-10), then to (80,-10), at
            ' 10, 12, 18, 20; the arc climbs evenly along its plan length. Station 35 (x = 35): y = -40 + sqrt(900 - 15²) = -14.019,
            ' 60° past (20,-40) of 90°, 12 + 6 * 60/90 = 16; station 45: y = -40 + sqrt(875) = -10.420, 90 - asin(5/30) = 80.406°
            ' of 90°, 17.360; station 65 on the last line, 18 + 2 * 15/30 = 19.
            FiguresTests.GradedFeature(Doc, False, {20, -80, 20, -40, 50, -10, 80, -10}, 1, -Math.Tan(Math.PI / 8), {10, 12, 18, 20}, SitOid)
        End Using
        Dim FaOfsElv As String = ""
        FormDriver.OnNextDialog(Sub(F As WF.Form)
                                    ToolItem(Of WF.ToolStripTextBox)(F, "SrcDis").Text = "50"
                                    Dim Grd As WF.DataGridView = Ctl(Of WF.DataGridView)(F, "StaGrd")
                                    For Each StaTxt As String In {"50", "35", "45", "65"} : Grd.Rows.Add(StaTxt) : Next
                                    ToolItem(Of WF.ToolStripButton)(F, "StaPrc").PerformClick()
                                    Assert.Equal("10.000", CStr(Grd("_EP_Ofs", 0).Value))
                                    Assert.Equal("6.000", CStr(Grd("_EP_Elv", 0).Value))
                                    For RowNbr As Integer = 1 To 3 : FaOfsElv &= CStr(Grd("_FA_Ofs", RowNbr).Value) & "|" & CStr(Grd("_FA_Elv", RowNbr).Value) & " " : Next
                                End Sub)
        Application.ShowModalDialog(New TorneTix.AliSample())
        Assert.Equal("14.019|16.000 10.420|17.360 10.000|19.000 ", FaOfsElv)
    End Sub

    ' AliSmpFig, Export Data to File on the Station Sample Data bar: alignment Spur2 (0,0)-(80,0), figure EDGE at y = -6
    ' with z = 50 + 0.05x, stations 20 and 60: the .csv holds the sample grid (offset 6, elevations 51 and 53).
    <Fact>
    Public Sub AliSmpFigExportsTheSampleGrid()
        Dim Doc As Document = TestHost.NewDrawing()
        FormDriver.Clear()
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
            Dim SitOid As ObjectId = Autodesk.Civil.DatabaseServices.Site.Create(CivilApplication.ActiveDocument, "S1")
            Dim AliOid As ObjectId = Autodesk.Civil.DatabaseServices.Alignment.Create(CivilApplication.ActiveDocument, "Spur2", "S1", "0", "Standard", "Standard")
            CType(Tr.GetObject(AliOid, OpenMode.ForWrite), Alignment).Entities.AddFixedLine(New Point3d(0, 0, 0), New Point3d(80, 0, 0))
            Dim Ms As BlockTableRecord = Tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database), OpenMode.ForWrite)
            Dim Ply As New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection({New Point3d(0, -6, 50), New Point3d(80, -6, 54)}), False)
            FeatureLine.Create("EDGE", Ms.AppendEntity(Ply), SitOid)
            Tr.AddNewlyCreatedDBObject(Ply, True)
            Tr.Commit()
        End Using
        Dim Fil As String = IO.Path.Combine(IO.Path.GetTempPath(), "i45c-" & Guid.NewGuid().ToString("N") & ".csv")
        Dim Boxes As New Dictionary(Of String, String) From {{"SrcDis", "50"}, {"AddBeg", "20"}, {"AddEnd", "60"}, {"AddInc", "40"}}
        FormDriver.OnNextDialog(Sub(F As WF.Form)
                                    For Each Box As KeyValuePair(Of String, String) In Boxes : ToolItem(Of WF.ToolStripTextBox)(F, Box.Key).Text = Box.Value : Next
                                    ToolItem(Of WF.ToolStripButton)(F, "AddPrc").PerformClick()
                                    ToolItem(Of WF.ToolStripButton)(F, "StaPrc").PerformClick()
                                    FormDriver.AnswerNextFileDialog(Fil)
                                    ToolItem(Of WF.ToolStripButton)(F, "StaExp").PerformClick()
                                End Sub)
        Application.ShowModalDialog(New TorneTix.AliSample())
        Assert.Equal({"Station,EDGE Offset,EDGE Elevation", "20,6.000,51.000", "60,6.000,53.000"}, IO.File.ReadAllLines(Fil))
        IO.File.Delete(Fil)
    End Sub

    ' AliJoiMul: the other alignment's segments move onto the primary one, its linked points are relinked to it and
    ' restationed, and the other is erased.
    <Fact>
    Public Sub AliJoiMulJoinsAlignments()
        Dim AliOid As ObjectId = NewAlignment()
        Dim ExtOid As ObjectId
        Using Tr As Transaction = AliOid.Database.TransactionManager.StartTransaction
            ExtOid = Autodesk.Civil.DatabaseServices.Alignment.Create(CivilApplication.ActiveDocument, "Ext", "", "0", "Standard", "Standard")
            Dim ExtObj As Alignment = Tr.GetObject(ExtOid, OpenMode.ForWrite)
            ExtObj.Entities.AddFixedLine(New Point3d(150, 50, 0), New Point3d(150, 150, 0))
            Tr.Commit()
        End Using
        ' a point 2 left of "Ext" at its station 50, linked to it (AliPntUdp), and one linked to "Main" at station 30
        Dim PntOid As ObjectId = NewPoint(148, 100)
        Dim PriPnt As ObjectId = NewPoint(30, 2)
        TorneTix.MapDefault.AliStaFmt = "0+00.00"
        TorneTix.MapDefault.AliStaTpl = "[ST]"
        TorneTix.MapDefault.AliOfsTpl = "[OF]L/R"
        HostIO.Feed({ExtOid.Handle.ToString(), "Yes", "Yes", "Drawing", PntOid.Handle.ToString()})
        TorneTix.AliCmdUtils.PointStaOfs()
        HostIO.Feed({AliOid.Handle.ToString(), "Yes", "Yes", "Drawing", PriPnt.Handle.ToString()})
        TorneTix.AliCmdUtils.PointStaOfs()
        Using Tr As Transaction = PntOid.Database.TransactionManager.StartTransaction
            Assert.Equal(50.0, CDbl(TorneTix.Points.Extended(Tr.GetObject(PntOid, OpenMode.ForRead))("C3DTools.Alignment|StaDbl")), 6)
        End Using
        HostIO.Feed({AliOid.Handle.ToString(), ExtOid.Handle.ToString()})
        TorneTix.AliCmdUtils.JoinMulti()
        Assert.Contains("1 Segments, 0 Labels, 1 Points Moved To Primary", TestHost.Output.ToString())
        Dim AliLst As List(Of Alignment) = AllOf(Of Alignment)()
        Assert.Single(AliLst)
        Assert.Equal("Main", AliLst(0).Name)
        Assert.Equal(3, AliLst(0).Entities.Count)
        Assert.Equal(278.54, AliLst(0).Length, 2)
        ' the point of "Ext" is now linked to "Main" (its handle as text, as the host gives xdata 1005) and restationed on it
        Using Tr As Transaction = PntOid.Database.TransactionManager.StartTransaction
            Dim PntObj As CogoPoint = Tr.GetObject(PntOid, OpenMode.ForRead)
            Assert.Equal(AliOid.Handle.ToString(), PntObj.GetXDataForApplication("DSCT_UPDATE").AsArray()(2).Value)
            Dim ExtDic As Dictionary(Of String, String) = TorneTix.Points.Extended(PntObj)
            Assert.Equal(228.54, CDbl(ExtDic("C3DTools.Alignment|StaDbl")), 2)
            Assert.Equal(-2.0, CDbl(ExtDic("C3DTools.Alignment|OfsDbl")), 6)
            Assert.Equal(30.0, CDbl(TorneTix.Points.Extended(Tr.GetObject(PriPnt, OpenMode.ForRead))("C3DTools.Alignment|StaDbl")), 6)
        End Using
    End Sub

    Private Shared Function ToolItem(Of T As WF.ToolStripItem)(ByVal Frm As WF.Control, ByVal Name As String) As T
        For Each Bar As WF.ToolStrip In AllControls(Frm).OfType(Of WF.ToolStrip)()
            If Bar.Items.ContainsKey(Name) Then Return CType(Bar.Items(Name), T)
        Next
        Return Nothing
    End Function

    Private Shared Function AllControls(ByVal Frm As WF.Control) As List(Of WF.Control)
        Dim RetLst As New List(Of WF.Control)
        For Each Sub1 As WF.Control In Frm.Controls
            RetLst.Add(Sub1)
            RetLst.AddRange(AllControls(Sub1))
        Next
        Return RetLst
    End Function

    ' ProStaElv: from a picked 3D figure, an alignment along it, a design profile of its distances and elevations, and a
    ' profile view at the point given.
    <Fact>
    Public Sub ProStaElvBuildsAlignmentProfileAndView()
        Dim Doc As Document = TestHost.NewDrawing()
        FormDriver.Clear()
        Dim PlyOid As ObjectId
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
            Dim Bt As BlockTable = Tr.GetObject(Doc.Database.BlockTableId, OpenMode.ForRead)
            Dim Ms As BlockTableRecord = Tr.GetObject(Bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim Ply As New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection({New Point3d(0, 0, 10), New Point3d(60, 0, 11), New Point3d(100, 0, 13)}), False)
            PlyOid = Ms.AppendEntity(Ply)
            Tr.AddNewlyCreatedDBObject(Ply, True)
            Tr.Commit()
        End Using
        HostIO.Feed({PlyOid.Handle.ToString(), "500,0"})
        Dim RowCnt As Integer = 4
        Dim StaTxt As String = ""
        Dim Drive As Action(Of WF.Form) = Sub(F As WF.Form)
            ToolItem(Of WF.ToolStripButton)(F, "DesPik").PerformClick()
            Dim Grd As WF.DataGridView = Ctl(Of WF.DataGridView)(F, "ProGrd")
            Assert.Equal(RowCnt, Grd.RowCount)
            StaTxt = String.Join(" ", Enumerable.Range(0, RowCnt - 1).Select(Function(R) CDbl(Grd(0, R).Value).ToString("0.0000")))
            Ctl(Of WF.TextBox)(F, "AliNam").Text = "CL"
            Ctl(Of WF.TextBox)(F, "ProNam").Text = "FG"
            For Each StyNam As String In {"AliSty", "AliSet", "ProSty", "ProSet", "VueSty", "VueSet"}
                Ctl(Of WF.ComboBox)(F, StyNam).Text = "Standard"
            Next
            Ctl(Of WF.Button)(F, "Accept").PerformClick()
        End Sub
        FormDriver.OnNextDialog(Drive)
        Application.ShowModalDialog(New TorneTix.ProStaElevData())
        Dim AliLst As List(Of Alignment) = AllOf(Of Alignment)()
        Assert.Single(AliLst)
        Assert.Equal("CL", AliLst(0).Name)
        Assert.Equal(100.0, AliLst(0).Length, 4)
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
            Dim PrfOid As ObjectId = AliLst(0).GetProfileIds()(0)
            Dim PrfObj As Profile = Tr.GetObject(PrfOid, OpenMode.ForRead)
            Assert.Equal("FG", PrfObj.Name)
            Assert.Equal({10.0, 11.0, 13.0}, PrfObj.PVIs.Select(Function(P) Math.Round(P.Elevation, 3)).ToArray)
            ' the stations are the distances along the figure in plan, as the alignment is built from its plan
            Assert.Equal({0.0, 60.0, 100.0}, PrfObj.PVIs.Select(Function(P) Math.Round(P.Station, 3)).ToArray)
            Assert.Equal(1, AliLst(0).GetProfileViewIds().Count)
        End Using
        ' FA, (0,0) to (40,0), a quarter arc of radius 30 about (40,30) to (70,30), then to (70,60), flat at 15 and graded 10, 12,
        ' 18, 20 (the arc climbs from 12 to 18). DesPik's stations are plan distances: flat (a polyline keeping the arc) 0, 40,
        ' 40 + 15pi = 87.1239, 117.1239; graded (a 3D polyline, the arc as 18 chords of 5°, 18 * 60 sin 2.5° = 47.1089) 0, 40,
        ' 87.1089, 117.1089. Accept gives the plan alignment either way: arc R 30, 40 + 15pi + 30 = 117.1239.
        RowCnt = 5
        For Each Zs As Double() In {New Double() {15, 15, 15, 15}, New Double() {10, 12, 18, 20}}
            Doc = TestHost.NewDrawing()
            HostIO.Feed({FiguresTests.GradedFeature(Doc, False, {0, 0, 40, 0, 70, 30, 70, 60}, 1, Math.Tan(Math.PI / 8), Zs).Handle.ToString(), "500,0"})
            FormDriver.OnNextDialog(Drive)
            Application.ShowModalDialog(New TorneTix.ProStaElevData())
            Assert.Equal(If(Zs(0) = 15, "0.0000 40.0000 87.1239 117.1239", "0.0000 40.0000 87.1089 117.1089"), StaTxt)
            Dim FeaAli As Alignment = AllOf(Of Alignment)().Single()
            Assert.Equal({30.0, 117.1239}, {Math.Round(CType(FeaAli.Entities(1), AlignmentArc).Radius, 4), Math.Round(FeaAli.Length, 4)})
        Next
        ' the picked rows saved (TbrSav) and loaded back (TbrLod) into the emptied grid: all three, the station 0 row too
        Doc = TestHost.NewDrawing()
        HostIO.Feed({FiguresTests.GradedFeature(Doc, False, {0, 0, 60, 0, 100, 0}, 1, 0, {10, 11, 13}).Handle.ToString()})
        Dim ProFil As String = IO.Path.Combine(IO.Path.GetTempPath(), "pro-" & Guid.NewGuid().ToString("N") & ".pro")
        FormDriver.OnNextDialog(Sub(F As WF.Form)
                                    ToolItem(Of WF.ToolStripButton)(F, "DesPik").PerformClick()
                                    FormDriver.AnswerNextFileDialog(ProFil)
                                    ToolItem(Of WF.ToolStripButton)(F, "TbrSav").PerformClick()
                                    Dim Grd As WF.DataGridView = Ctl(Of WF.DataGridView)(F, "ProGrd")
                                    Grd.Rows.Clear()
                                    FormDriver.AnswerNextFileDialog(ProFil)
                                    ToolItem(Of WF.ToolStripButton)(F, "TbrLod").PerformClick()
                                    StaTxt = String.Join(" ", Enumerable.Range(0, Grd.RowCount - 1).Select(Function(R) CDbl(Grd(0, R).Value) & "/" & CDbl(Grd(1, R).Value)))
                                    Ctl(Of WF.Button)(F, "Cancel").PerformClick()
                                End Sub)
        Application.ShowModalDialog(New TorneTix.ProStaElevData())
        IO.File.Delete(ProFil)
        Assert.Equal("0/10 60/11 100/13", StaTxt)
    End Sub

    ' SecAutLbl: a section polyline tagged with the alignment is listed with its station with their surface, offset range
    ' and elevation range.
    <Fact>
    Public Sub SecAutLblListsTheAlignmentsSections()
        Dim AliOid As ObjectId = NewAlignment()
        Dim Db As Database = AliOid.Database
        Using Tr As Transaction = Db.TransactionManager.StartTransaction
            Dim Rat As RegAppTable = Tr.GetObject(Db.RegAppTableId, OpenMode.ForWrite)
            Dim Rar As New RegAppTableRecord() With {.Name = "DSMW_SECSRC"}
            Rat.Add(Rar)
            Tr.AddNewlyCreatedDBObject(Rar, True)
            Dim Bt As BlockTable = Tr.GetObject(Db.BlockTableId, OpenMode.ForRead)
            Dim Ms As BlockTableRecord = Tr.GetObject(Bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            For Each StaVal As Double In {20}
                Dim Ply As New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection({New Point3d(StaVal, 10, 101), New Point3d(StaVal, 0, 100), New Point3d(StaVal, -12, 99)}), False)
                Ms.AppendEntity(Ply)
                Tr.AddNewlyCreatedDBObject(Ply, True)
                Ply.XData = New ResultBuffer(New TypedValue(1001, "DSMW_SECSRC"), New TypedValue(1000, "SEC"), New TypedValue(1005, AliOid.Handle),
                                             New TypedValue(1000, "EG"), New TypedValue(1000, "0+" & StaVal.ToString("00.00")))
            Next
            Tr.Commit()
        End Using
        FormDriver.OnNextDialog(Sub(F As WF.Form)
                                    Dim Grd As WF.DataGridView = Ctl(Of WF.DataGridView)(F, "SecGrd")
                                    Assert.Equal(1, Grd.RowCount)
                                    Assert.Equal(20.0, CDbl(Grd(1, 0).Value))
                                    Assert.Equal("EG", CStr(Grd(2, 0).Value))
                                    Assert.Equal(-10.0, CDbl(Grd(3, 0).Value), 6)
                                    Assert.Equal(12.0, CDbl(Grd(4, 0).Value), 6)
                                    Assert.Equal(99.0, CDbl(Grd(5, 0).Value), 6)
                                    Assert.Equal(101.0, CDbl(Grd(6, 0).Value), 6)
                                    Ctl(Of WF.Button)(F, "Accept").PerformClick()
                                End Sub)
        Application.ShowModalDialog(New TorneTix.SecAutoLabel())
    End Sub

    ' Rules these jobs rest on: stations are read along the alignment and a point beyond its ends has none; the dialogs
    ' refuse what they cannot place (a station off the alignment, a value that is no number, a missing lidar file, a text
    ' height of zero) and add nothing; the licence keeps the area's commands from running from the host.
    <Fact>
    Public Sub RulesAndErrorPaths()
        Dim AliOid As ObjectId = NewAlignment()
        Dim StaVal As Double, OfsVal As Double, NorVal As Double, EasVal As Double
        Using Tr As Transaction = AliOid.Database.TransactionManager.StartTransaction
            Assert.True(TorneTix.Alignments.StationOffset(AliOid, 7, 40, StaVal, OfsVal))
            Assert.Equal(40.0, StaVal, 6)
            Assert.Equal(-7.0, OfsVal, 6)
            Assert.False(TorneTix.Alignments.StationOffset(AliOid, 0, -30, StaVal, OfsVal))
            Assert.Equal(0.0, StaVal)
            Assert.True(TorneTix.Alignments.PointLocation(AliOid, 100 + 25 * Math.PI, 0, NorVal, EasVal))
            Assert.Equal(150.0, EasVal, 6)
            Assert.Equal(50.0, NorVal, 6)
            Assert.False(TorneTix.Alignments.PointLocation(AliOid, 500, 0, NorVal, EasVal))
            Assert.Equal({"<None> | Main"}, TorneTix.Alignments.GetList().ToArray)
        End Using

        For Each BadSta As String In {"500", "abc"}
            FormDriver.OnNextDialog(Sub(F As WF.Form)
                                        Ctl(Of WF.TextBox)(F, "StaVal").Text = BadSta
                                        Ctl(Of WF.Button)(F, "PntAdd").PerformClick()
                                    End Sub)
            Application.ShowModalDialog(New TorneTix.AliPntAdd())
        Next
        Assert.Empty(AllOf(Of CogoPoint)())

        FormDriver.OnNextDialog(Sub(F As WF.Form)
                                    Ctl(Of WF.TextBox)(F, "TxtHgt").Text = "0"
                                    Ctl(Of WF.Button)(F, "LabAdd").PerformClick()
                                End Sub)
        Application.ShowModalDialog(New TorneTix.AliLabEdges())
        Assert.Empty(AllOf(Of DBText)())

        NewSampleLines(AliOid)
        FormDriver.OnNextDialog(Sub(F As WF.Form)
                                    Ctl(Of WF.TextBox)(F, "FilNam").Text = TempName(".las")
                                    Ctl(Of WF.Button)(F, "SmpPrc").PerformClick()
                                End Sub)
        Application.ShowModalDialog(New TorneTix.SecSampleLidar())
        Assert.Empty(AllOf(Of Polyline3d)())
        Assert.Contains("Lidar file not readable", TestHost.Output.ToString())

        For Each CmdNam As String In {"AliPntAdd", "AliDetRep", "SecSmpRen", "SecVueSel"}
            TestHost.Output.GetStringBuilder().Clear()
            CommandRunner.Execute(CmdNam)
            Assert.Contains("not licensed", TestHost.Output.ToString())
        Next
        Assert.Empty(AllOf(Of CogoPoint)())
    End Sub

    ' A TIN surface "EG": a plane rising 0.1 a unit east and 0.2 a unit north.
    Private Shared Sub NewPlane(ByVal Db As Database)
        Using Tr As Transaction = Db.TransactionManager.StartTransaction
            Dim SurOid As ObjectId = Autodesk.Civil.DatabaseServices.TinSurface.Create(Db, "EG")
            Dim SurObj As Autodesk.Civil.DatabaseServices.TinSurface = Tr.GetObject(SurOid, OpenMode.ForWrite)
            Dim Pts As New Point3dCollection
            For Each XY As Point2d In {New Point2d(-50, -50), New Point2d(200, -50), New Point2d(200, 200), New Point2d(-50, 200), New Point2d(75, 75)}
                Pts.Add(New Point3d(XY.X, XY.Y, 100 + 0.1 * XY.X + 0.2 * XY.Y))
            Next
            SurObj.AddVertices(Pts)
            Tr.Commit()
        End Using
    End Sub

    ' SecSmpExp: COGO points at the offsets typed on each sample line, at the surface's elevation there.
    <Fact>
    Public Sub SecSmpExpMakesPointsAtOffsetsOnTheSurface()
        Dim AliOid As ObjectId = NewAlignment()
        NewPlane(AliOid.Database)
        NewSampleLines(AliOid)
        HostIO.Feed({AliOid.Handle.ToString(), "-10,10", "Yes", "List"})
        TorneTix.SecCmdUtils.SampleExport()
        Dim PntLst As List(Of CogoPoint) = AllOf(Of CogoPoint)()
        Assert.Equal(4, PntLst.Count)
        Assert.All(PntLst, Sub(P) Assert.Equal(100 + 0.1 * P.Easting + 0.2 * P.Northing, P.Elevation, 6))
        Assert.Equal({"20,-10", "20,10", "60,-10", "60,10"}, PntLst.Select(Function(P) P.Easting.ToString("0") & "," & P.Northing.ToString("0")).OrderBy(Function(T) T, StringComparer.Ordinal).ToArray)
        ' on the curve: the sample line's middle vertex lies on the arc (centre 100,50, radius 50) 10 degrees from its start,
        ' where its computed offset is a tiny nonzero value; the points still lie 10 along the line to each side of it
        AliOid = NewAlignment()
        NewPlane(AliOid.Database)
        Dim Sin As Double = Math.Sin(Math.PI / 18), Cos As Double = Math.Cos(Math.PI / 18)
        Using Tr As Transaction = AliOid.Database.TransactionManager.StartTransaction
            Dim GrpOid As ObjectId = SampleLineGroup.Create("SLG", AliOid)
            SampleLine.Create("C", GrpOid, New Point2dCollection({New Point2d(100 + 30 * Sin, 50 - 30 * Cos), New Point2d(100 + 50 * Sin, 50 - 50 * Cos), New Point2d(100 + 70 * Sin, 50 - 70 * Cos)}))
            Tr.Commit()
        End Using
        HostIO.Feed({AliOid.Handle.ToString(), "-10,10", "Yes", "List"})
        TorneTix.SecCmdUtils.SampleExport()
        PntLst = AllOf(Of CogoPoint)()
        Assert.Equal({(100 + 40 * Sin).ToString("0.000") & "," & (50 - 40 * Cos).ToString("0.000"), (100 + 60 * Sin).ToString("0.000") & "," & (50 - 60 * Cos).ToString("0.000")},
                     PntLst.Select(Function(P) P.Easting.ToString("0.000") & "," & P.Northing.ToString("0.000")).OrderBy(Function(T) T, StringComparer.Ordinal).ToArray)
    End Sub

    ' SecLabVue: figure EP at y = -6 crosses both sample lines; style number 0 is not in the list, so it is asked again.
    <Fact>
    Public Sub SecLabVueAsksAgainForAStyleNumberOutOfTheList()
        Dim AliOid As ObjectId = NewAlignment()
        NewPlane(AliOid.Database)
        NewSampleLines(AliOid)
        Dim FigOid As ObjectId
        Using Tr As Transaction = AliOid.Database.TransactionManager.StartTransaction
            Dim Ms As BlockTableRecord = Tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(AliOid.Database), OpenMode.ForWrite)
            Dim Ply As New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection({New Point3d(0, -6, 5), New Point3d(100, -6, 7)}), False)
            Dim PlyOid As ObjectId = Ms.AppendEntity(Ply)
            Tr.AddNewlyCreatedDBObject(Ply, True)
            FigOid = FeatureLine.Create("EP", PlyOid)
            Tr.Commit()
        End Using
        HostIO.Feed({AliOid.Handle.ToString(), FigOid.Handle.ToString(), "0", "1"})
        TorneTix.SecCmdUtils.SampleLabelViews()
        Assert.Contains("Requires an integer between 1 and", TestHost.Output.ToString())
    End Sub

    ' SecLabVue on a plain line at y = -6 (the selection takes lines too): where it crosses the sample line at station 60
    ' (offset 6, surface elevation 104.8) a note label in that line's section view, named by the line's handle.
    <Fact>
    Public Sub SecLabVueLabelsAPlainLine()
        OpenWithSectionView()
        Dim Db As Database = Application.DocumentManager.MdiActiveDocument.Database
        NewPlane(Db)
        Dim LinOid As ObjectId
        Using Tr As Transaction = Db.TransactionManager.StartTransaction
            Dim Ms As BlockTableRecord = Tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Db), OpenMode.ForWrite)
            Dim Lin As New Line(New Point3d(0, -6, 0), New Point3d(100, -6, 0))
            LinOid = Ms.AppendEntity(Lin)
            Tr.AddNewlyCreatedDBObject(Lin, True)
            Tr.Commit()
        End Using
        HostIO.Feed({CivilApplication.ActiveDocument.GetAlignmentIds()(0).Handle.ToString(), LinOid.Handle.ToString(), "1"})
        TorneTix.SecCmdUtils.SampleLabelViews()
        Dim Lbl As NoteLabel = AllOf(Of NoteLabel)().Single()
        Assert.Equal(LinOid.Handle.Value.ToString("X"), Lbl.GetTextComponentOverride(Lbl.GetTextComponentIds()(0)))
    End Sub

    ' SecSmpRen, Retain: the names are kept between the prefix and suffix.
    <Fact>
    Public Sub SecSmpRenRetainsNamesWithPrefixAndSuffix()
        Dim AliOid As ObjectId = NewAlignment()
        Dim GrpOid As ObjectId = NewSampleLines(AliOid)
        HostIO.Feed({AliOid.Handle.ToString(), "Retain", "P-", "-S"})
        TorneTix.SecCmdUtils.SampleRename()
        Assert.Equal({"20:P-A-S", "60:P-B-S"}, SampleNames(GrpOid).ToArray)
    End Sub

    ' SecHecExp: a HEC-RAS geometry file of the alignment as the reach and one cross-section a sample line, cut from the
    ' surface, written where the file dialog says.
    <Fact>
    Public Sub SecHecExpWritesAGeometryFile()
        Dim AliOid As ObjectId = NewAlignment()
        NewPlane(AliOid.Database)
        NewSampleLines(AliOid)
        Dim FilNam As String = TempName(".geo")
        HostIO.Feed({AliOid.Handle.ToString(), ""})
        FormDriver.AnswerNextFileDialog(FilNam)
        TorneTix.SecCmdUtils.HecRasExport()
        Dim GeoTxt As String = IO.File.ReadAllText(FilNam)
        Assert.Contains("NUMBER OF CROSS-SECTIONS: 2", GeoTxt)
        Assert.Contains("BEGIN STREAM NETWORK:", GeoTxt)
        Assert.Contains("REACH ID: Main", GeoTxt)
        Assert.Contains("150.00, 50.00, 125.00, 178.54", GeoTxt)
        Assert.Contains("STATION: 60.00", GeoTxt)
        Assert.Contains("STATION: 20.00", GeoTxt)
        ' the surface line of the section at station 60, elevations from the plane
        Assert.Contains("60.00, 0.00, 106.00", GeoTxt)
    End Sub

    ' SecHecImp: a HEC-RAS GIS export read through the file dialog; its centerline and cut lines are drawn on layers named
    ' by the project and the line kind, each cut line labelled with its station.
    <Fact>
    Public Sub SecHecImpDrawsCenterlineAndCutLines()
        TestHost.NewDrawing()
        FormDriver.Clear()
        Dim FilNam As String = IO.Path.Combine(IO.Path.GetDirectoryName(TempName(".sdf")), "river.RASexport.sdf")
        IO.File.WriteAllLines(FilNam, {"BEGIN STREAM NETWORK:", "REACH:", "  STREAM ID: R1", "  REACH ID: Main", "  CENTERLINE:",
                                       "    0, 0, 0", "    100, 0, 0", "END:", "END STREAM NETWORK:", "", "BEGIN CROSS-SECTIONS:",
                                       "  CROSS-SECTION:", "    STREAM ID: R1", "    REACH ID: Main", "    STATION: 60", "    CUT LINE:",
                                       "      60, 20", "      60, -20", "  END:", "END CROSS-SECTIONS:"})
        FormDriver.AnswerNextFileDialog(FilNam)
        TorneTix.SecCmdUtils.HecRasImport()
        Dim EntLst As List(Of Entity) = AllOf(Of Entity)()
        Dim CenLin As Entity = EntLst.Single(Function(E) E.Layer = "river (CENTERLINE)" AndAlso TypeOf E Is Curve)
        Assert.Equal(100.0, CType(CenLin, Curve).GetDistanceAtParameter(CType(CenLin, Curve).EndParam), 6)
        Assert.Single(EntLst.Where(Function(E) E.Layer = "river (CUT LINE)" AndAlso TypeOf E Is Curve))
        Assert.Contains(EntLst.OfType(Of MText)(), Function(M) M.Layer = "river (CUT LINE)" AndAlso M.Contents = "0+60.00")
    End Sub

    ' A design profile "FG" on the alignment (PVIs at 0/100, 60/103, 178.54/101) and a profile view of it (unless WithView is False).
    Private Shared Function NewProfile(ByVal AliOid As ObjectId, Optional ByVal WithView As Boolean = True) As ObjectId
        Using Tr As Transaction = AliOid.Database.TransactionManager.StartTransaction
            Dim PrfOid As ObjectId = Profile.CreateByLayout("FG", CivilApplication.ActiveDocument, "Main", "0", "Standard", "Standard")
            Dim PrfObj As Profile = Tr.GetObject(PrfOid, OpenMode.ForWrite)
            PrfObj.PVIs.AddPVI(0, 100)
            PrfObj.PVIs.AddPVI(60, 103)
            PrfObj.PVIs.AddPVI(178.54, 101)
            If WithView Then ProfileView.Create(AliOid, New Point3d(0, -200, 0), "PV", ObjectId.Null, ObjectId.Null)
            Tr.Commit()
            Return PrfOid
        End Using
    End Function

    ' ProExpFil, Csv: the selected profile's PVIs as station,elevation lines in the file the dialog names.
    <Fact>
    Public Sub ProExpFilWritesProfileCsv()
        Dim AliOid As ObjectId = NewAlignment()
        Dim PrfOid As ObjectId = NewProfile(AliOid)
        Dim CsvNam As String = TempName(".csv")
        HostIO.Feed({"Type", "Csv", "Proceed", PrfOid.Handle.ToString()})
        FormDriver.AnswerNextFileDialog(CsvNam)
        TorneTix.ProCmdUtils.ExportFile()
        Assert.Equal({"Station,Elevation", "0,100", "60,103", "178.54,101"}, IO.File.ReadAllLines(CsvNam))
        ' a polyline drawn in a second view PV2 at (0,-300) (stations 0 to 178.54, elevations 100 to 103), not in the first
        ' one: read through PV2, station = X, elevation = 100 + (Y + 300); then a profile of two PVIs: both PVIs written
        Dim PlyOid, TwoOid As ObjectId
        Using Tr As Transaction = AliOid.Database.TransactionManager.StartTransaction
            ProfileView.Create(AliOid, New Point3d(0, -300, 0), "PV2", ObjectId.Null, ObjectId.Null)
            Dim Ply As New Polyline()
            For Each XY As Double() In {New Double() {10, -299.5}, New Double() {60, -297.5}, New Double() {100, -298}}
                Ply.AddVertexAt(Ply.NumberOfVertices, New Point2d(XY(0), XY(1)), 0, 0, 0)
            Next
            PlyOid = CType(Tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(AliOid.Database), OpenMode.ForWrite), BlockTableRecord).AppendEntity(Ply)
            Tr.AddNewlyCreatedDBObject(Ply, True)
            TwoOid = Profile.CreateByLayout("FG2", CivilApplication.ActiveDocument, "Main", "0", "Standard", "Standard")
            CType(Tr.GetObject(TwoOid, OpenMode.ForWrite), Profile).PVIs.AddPVI(0, 100)
            CType(Tr.GetObject(TwoOid, OpenMode.ForWrite), Profile).PVIs.AddPVI(178.54, 101)
            Tr.Commit()
        End Using
        For Each Cas As Object() In {New Object() {PlyOid, New String() {"Station,Elevation", "10,100.5", "60,102.5", "100,102"}},
                                     New Object() {TwoOid, New String() {"Station,Elevation", "0,100", "178.54,101"}}}
            CsvNam = TempName(".csv")
            HostIO.Feed({"Type", "Csv", "Proceed", CType(Cas(0), ObjectId).Handle.ToString()})
            FormDriver.AnswerNextFileDialog(CsvNam)
            TorneTix.ProCmdUtils.ExportFile()
            Assert.True(IO.File.Exists(CsvNam), CType(Cas(0), ObjectId).Handle.ToString() & " not exported")
            Assert.Equal(CType(Cas(1), String()), IO.File.ReadAllLines(CsvNam))
        Next
    End Sub

    ' ProExpFil, Csv, of a profile whose alignment has no profile view: its PVIs are written all the same.
    <Fact>
    Public Sub ProExpFilWithoutProfileView()
        Dim AliOid As ObjectId = NewAlignment()
        Dim PrfOid As ObjectId = NewProfile(AliOid, False)
        Dim CsvNam As String = TempName(".csv")
        HostIO.Feed({"Type", "Csv", "Proceed", PrfOid.Handle.ToString()})
        FormDriver.AnswerNextFileDialog(CsvNam)
        TorneTix.ProCmdUtils.ExportFile()
        Assert.Equal({"Station,Elevation", "0,100", "60,103", "178.54,101"}, IO.File.ReadAllLines(CsvNam))
    End Sub

    ' ProExpFil: with Csv saved as the type, opening Type again and pressing Enter keeps Csv, so the file is still the CSV.
    <Fact>
    Public Sub ProExpFilTypeEnterKeepsSavedType()
        Dim AliOid As ObjectId = NewAlignment()
        Dim PrfOid As ObjectId = NewProfile(AliOid)
        Dim CsvNam As String = TempName(".csv")
        HostIO.Feed({"Type", "Csv", "Type", "", "Proceed", PrfOid.Handle.ToString()})
        FormDriver.AnswerNextFileDialog(CsvNam)
        TorneTix.ProCmdUtils.ExportFile()
        Assert.Equal({"Station,Elevation", "0,100", "60,103", "178.54,101"}, IO.File.ReadAllLines(CsvNam))
    End Sub

    ' A drawing with the alignment, its sample lines and a section view of the line at station 60, written as the
    ' stand-in's drawing file (the view is added in the file, as a drawing made elsewhere would bring it) and opened.
    Private Shared Sub OpenWithSectionView()
        Dim AliOid As ObjectId = NewAlignment()
        Dim GrpOid As ObjectId = NewSampleLines(AliOid)
        Dim SmpHnd As String = ""
        Using Tr As Transaction = AliOid.Database.TransactionManager.StartTransaction
            Dim GrpObj As SampleLineGroup = Tr.GetObject(GrpOid, OpenMode.ForRead)
            For Each SmpOid As ObjectId In GrpObj.GetSampleLineIds
                If CType(Tr.GetObject(SmpOid, OpenMode.ForRead), SampleLine).Name = "B" Then SmpHnd = SmpOid.Handle.ToString()
            Next
        End Using
        Dim DwgNam As String = TempName(".dwg")
        AliOid.Database.SaveAs(DwgNam, DwgVersion.Current)
        Dim DwgLns As List(Of String) = IO.File.ReadAllLines(DwgNam).ToList
        Dim NxtIdx As Integer = DwgLns.FindIndex(Function(L) L.Trim.StartsWith("NextHandle = "))
        Dim VueHnd As Long = System.Convert.ToInt64(DwgLns(NxtIdx).Split("="c)(1).Trim, 16)
        DwgLns(NxtIdx) = "  NextHandle = " & (VueHnd + 1).ToString("X")
        Dim MsIdx As Integer = DwgLns.FindIndex(Function(L) L.StartsWith("OBJECT ") AndAlso L.EndsWith(" Autodesk.AutoCAD.DatabaseServices.BlockTableRecord 1"))
        DwgLns.Insert(MsIdx + 1, "  Entities[] = " & VueHnd.ToString("X"))
        DwgLns.AddRange({"OBJECT " & VueHnd.ToString("X") & " Autodesk.Civil.DatabaseServices.SectionView " & DwgLns(MsIdx).Split(" "c)(1),
                         "  SampleLineId = " & SmpHnd, "  Location = 200,100,0", "  ElevationMin = 90", "  ElevationMax = 110",
                         "  OffsetLeft = 20", "  OffsetRight = 20", "  Name = ""SV-60""", "  Layer = ""0"""})
        IO.File.WriteAllLines(DwgNam, DwgLns)
        Application.DocumentManager.Open(DwgNam)
    End Sub

    ' SecVueSiz, Specified: the selected section views take the offsets and elevations typed.
    <Fact>
    Public Sub SecVueSizSetsViewLimits()
        OpenWithSectionView()
        Dim VueLst As List(Of SectionView) = AllOf(Of SectionView)()
        Assert.Single(VueLst)
        HostIO.Feed({VueLst(0).ObjectId.Handle.ToString(), "Specified", "30", "35", "80", "120"})
        TorneTix.SecCmdUtils.ViewResize()
        VueLst = AllOf(Of SectionView)()
        Assert.Equal(30.0, VueLst(0).OffsetLeft)
        Assert.Equal(35.0, VueLst(0).OffsetRight)
        Assert.Equal(80.0, VueLst(0).ElevationMin)
        Assert.Equal(120.0, VueLst(0).ElevationMax)
        Assert.False(VueLst(0).IsOffsetRangeAutomatic)
    End Sub

    ' SecVueSel: the palette lists the drawing's section views; picking one shows its offset and elevation range.
    <Fact>
    Public Sub SecVueSelListsSectionViews()
        OpenWithSectionView()
        Using Pal As New TorneTix.SecViewSelect()
            Pal.LoadViews()
            Dim VueLst As WF.ListBox = Ctl(Of WF.ListBox)(Pal, "VueLst")
            Assert.Equal({"SV-60"}, VueLst.Items.Cast(Of String).ToArray)
            VueLst.SelectedIndex = 0
            Assert.Equal("Offsets 20.00 > 20.00, Elevations 90.00 > 110.00", Ctl(Of WF.Label)(Pal, "VueDat").Text)
        End Using
    End Sub

    ' AliCnvEnt: a polyline on layer "Roads" becomes the alignment "RD-001" (through the LandXML file the program writes
    ' and -LANDXMLIN reads), stationed from 10, of the same line and arc, on the polyline's layer; the polyline goes (DELOBJ).
    <Fact>
    Public Sub AliCnvEntConvertsAPolylineToAnAlignment()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim OldSta As Object = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "AliCnvEnt", "StaVal", 0.0)
        Dim PlyOid As ObjectId
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
            Dim Lt As LayerTable = Tr.GetObject(Doc.Database.LayerTableId, OpenMode.ForWrite)
            Dim LayRec As New LayerTableRecord() With {.Name = "Roads"}
            Lt.Add(LayRec)
            Tr.AddNewlyCreatedDBObject(LayRec, True)
            Dim Ply As New Polyline()
            Ply.AddVertexAt(0, New Point2d(0, 0), 0, 0, 0)
            Ply.AddVertexAt(1, New Point2d(100, 0), Math.Tan(Math.PI / 8), 0, 0)
            Ply.AddVertexAt(2, New Point2d(150, 50), 0, 0, 0)
            Ply.Layer = "Roads"
            Dim Bt As BlockTable = Tr.GetObject(Doc.Database.BlockTableId, OpenMode.ForRead)
            Dim Ms As BlockTableRecord = Tr.GetObject(Bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            PlyOid = Ms.AppendEntity(Ply)
            Tr.AddNewlyCreatedDBObject(Ply, True)
            Tr.Commit()
        End Using
        Try
            HostIO.Feed({"RD", "10", PlyOid.Handle.ToString()})
            TorneTix.AliCmdUtils.ConvertEnts()
        Finally
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "AliCnvEnt", "StaVal", OldSta)
        End Try
        Assert.Empty(AllOf(Of Polyline)())
        Dim AliLst As List(Of Alignment) = AllOf(Of Alignment)()
        Assert.Single(AliLst)
        Assert.Equal("RD-001", AliLst(0).Name)
        Assert.Equal("Roads", AliLst(0).Layer)
        Assert.Equal(10.0, AliLst(0).StartingStation, 6)
        Assert.Equal(188.54, AliLst(0).EndingStation, 2)
        Assert.Equal({AlignmentEntityType.Line, AlignmentEntityType.Arc}, AliLst(0).Entities.Select(Function(E) E.EntityType).ToArray())
        Dim ArcEnt As AlignmentArc = CType(AliLst(0).Entities(1), AlignmentArc)
        Assert.Equal(50.0, ArcEnt.Radius, 6)
        Assert.False(ArcEnt.Clockwise)
        Assert.Equal(150.0, ArcEnt.EndPoint.X, 6)
        Assert.Equal(50.0, ArcEnt.EndPoint.Y, 6)
    End Sub

    ' AliCnvEnt and AliGenCmd on closed sources keep the closing side: the rectangle (100,0)(140,0)(140,30)(100,30), as a
    ' 3D and as a LW polyline, gives 4 lines, 40+30+40+30 = 140; the triangle (0,0)(50,0)(50,20) gives 3 sides,
    ' 50+20+√(50²+20²) = 123.8516.
    <Fact>
    Public Sub AliCnvEntAndAliGenCmdKeepTheClosingSideOfClosedSources()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Box As Point3d() = {New Point3d(100, 0, 0), New Point3d(140, 0, 0), New Point3d(140, 30, 0), New Point3d(100, 30, 0)}
        Dim Lwp As New Polyline() With {.Closed = True}
        For Idx As Integer = 0 To 3
            Lwp.AddVertexAt(Idx, New Point2d(Box(Idx).X, Box(Idx).Y), 0, 0, 0)
        Next
        Dim P3dOid As ObjectId = ImagesTests.AddEntity(Doc.Database, New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection(Box), True))
        Dim LwpOid As ObjectId = ImagesTests.AddEntity(Doc.Database, Lwp)
        Dim OldSta As Object = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "AliCnvEnt", "StaVal", 0.0)
        Try
            HostIO.Feed({"RD", "0", P3dOid.Handle.ToString() & " " & LwpOid.Handle.ToString()})
            TorneTix.AliCmdUtils.ConvertEnts()
        Finally
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "AliCnvEnt", "StaVal", OldSta)
        End Try
        Dim AliLst As List(Of Alignment) = AllOf(Of Alignment)()
        Assert.Equal(2, AliLst.Count)
        Assert.All(AliLst, Sub(A) Assert.Equal({4, 140.0}, {A.Entities.Count, Math.Round(A.Length, 4)}))
        Dim TriOid As ObjectId = ImagesTests.AddEntity(Doc.Database, New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection({New Point3d(0, 0, 0), New Point3d(50, 0, 0), New Point3d(50, 20, 0)}), True))
        HostIO.Feed({TriOid.Handle.ToString(), "1", "1"})
        TorneTix.AliCmdUtils.GenCommand()
        Dim TriAli As Alignment = AllOf(Of Alignment)().Single(Function(A) A.Name = "ALI" & TriOid.Handle.ToString())
        Assert.Equal(3, TriAli.Entities.Count)
        Assert.Equal(123.8516, TriAli.Length, 4)
    End Sub

    ' ProGenCmd: the picked profile, as drawn in its profile view (stations east from x 0, elevations up from y -200 at
    ' 100), becomes a polyline through its PVIs.
    <Fact>
    Public Sub ProGenCmdDrawsTheProfileAsAPolyline()
        Dim AliOid As ObjectId = NewAlignment()
        Dim PrfOid As ObjectId = NewProfile(AliOid)
        HostIO.Feed({PrfOid.Handle.ToString()})
        TorneTix.ProCmdUtils.GenCommands()
        Dim PlyLst As List(Of Polyline) = AllOf(Of Polyline)()
        Assert.Single(PlyLst)
        Dim VtxLst As New List(Of Point2d)
        For Idx As Integer = 0 To PlyLst(0).NumberOfVertices - 1
            VtxLst.Add(PlyLst(0).GetPoint2dAt(Idx))
        Next
        Assert.Equal(3, VtxLst.Count)
        Assert.Equal(New Point2d(0, -200), VtxLst(0))
        Assert.Equal(New Point2d(60, -197), VtxLst(1))
        Assert.Equal(178.54, VtxLst(2).X, 6)
        Assert.Equal(-199.0, VtxLst(2).Y, 6)
    End Sub

End Class
