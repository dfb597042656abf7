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
            SampleLine.Create("B", GrpOid, New Point2dCollection({New Point2d(60, 20), New Point2d(60, -20)}))
            SampleLine.Create("A", GrpOid, New Point2dCollection({New Point2d(20, 20), New Point2d(20, -20)}))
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
    End Sub

End Class
