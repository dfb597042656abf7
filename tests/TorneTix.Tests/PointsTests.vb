Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.StandIn
Imports DotNetSupp
Imports TorneTix

''' <summary>The Points area: one test a job (commands called behind the licence check), then the rules they rest on.</summary>
Public Class PointsTests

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

    ''' <summary>Adds COGO points (x, y, z, description) to the drawing as a user would have them.</summary>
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

    ' PntAddInt: from 0,0,100 to 10,0,105 starting at elevation 101 with increment 1, a point is made at each whole elevation up to 105.
    <Fact>
    Public Sub AddInterpolatedPoints()
        Dim Doc As Document = TestHost.NewDrawing("0,0,100", "10,0,105", "101", "1")
        PntCmdUtils.Interp()
        Dim Pts As List(Of CogoPoint) = Cogos(Doc)
        Assert.Equal({101.0, 102.0, 103.0, 104.0, 105.0}, Pts.Select(Function(P) Math.Round(P.Elevation, 6)).ToArray())
        Assert.Equal({2.0, 4.0, 6.0, 8.0, 10.0}, Pts.Select(Function(P) Math.Round(P.Easting, 6)).ToArray())
    End Sub

    Private Shared Function XY(ByVal Pts As List(Of CogoPoint)) As String()
        Return Pts.Select(Function(P) String.Format("{0:0.###},{1:0.###},{2:0.###}", P.Easting, P.Northing, P.Elevation)).ToArray()
    End Function

    ' PntAddLin: along 0,0,100 -> 0,10,110, distances 5 and 10 then Enter give points on the line with graded elevations.
    <Fact>
    Public Sub AddPointsOnLine()
        Dim Doc As Document = TestHost.NewDrawing("0,0,100", "0,10,110", "5", "10", "")
        PntCmdUtils.OnLine()
        Assert.Equal({"0,5,105", "0,10,110"}, XY(Cogos(Doc)))
    End Sub

    ' PntAddOfs: on the line 0,0 -> 0,10 at distance 5, left offset 2 and right offset 3 give a point each side.
    <Fact>
    Public Sub AddOffsetPoints()
        Dim Doc As Document = TestHost.NewDrawing("0,0,50", "0,10,50", "5", "2", "3", "")
        PntCmdUtils.Offset()
        Assert.Equal({"-2,5,50", "3,5,50"}, XY(Cogos(Doc)))
    End Sub

    ' PntAddSlp: from 0,0,100 to 30,40 (50 away) at 2 percent, one point at the end point 1.0 higher.
    <Fact>
    Public Sub AddPointOnSlope()
        Dim Doc As Document = TestHost.NewDrawing("0,0,100", "30,40,0", "2")
        PntCmdUtils.OnSlope()
        Assert.Equal({"30,40,101"}, XY(Cogos(Doc)))
    End Sub

    ' PntEdtAvg: three points averaged; point 1 (typed as its number) is kept and moved to the average, the others are erased.
    <Fact>
    Public Sub AveragePoints()
        Dim Doc As Document = TestHost.NewDrawing("All", "1")
        AddCogos(Doc, {0, 0, 0, "A"}, {2, 0, 0, "B"}, {4, 3, 3, "C"})
        PntCmdUtils.Average()
        Dim Pts As List(Of CogoPoint) = Cogos(Doc)
        Assert.Equal({"2,1,1"}, XY(Pts))
        Assert.Equal(1UI, Pts(0).PointNumber)
        ' Points 1 and 2 selected by number, point 3 (not among them) picked to retain: nothing moves and no point is erased.
        Doc = TestHost.NewDrawing("Numbers", "1", "2", "3")
        AddCogos(Doc, {0, 0, 0, "A"}, {2, 0, 0, "B"}, {4, 3, 3, "C"})
        PntCmdUtils.Average()
        Assert.Equal({"0,0,0", "2,0,0", "4,3,3"}, XY(Cogos(Doc)))
    End Sub

    ' PntAddCen: the Average centre of a closed square polyline becomes a point.
    <Fact>
    Public Sub AddCentroidPoints()
        Dim Doc As Document = TestHost.NewDrawing("ALL", "Average")
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Ms As BlockTableRecord = CType(T.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database), OpenMode.ForWrite), BlockTableRecord)
            Dim Pl As New Polyline()
            Pl.AddVertexAt(0, New Point2d(0, 0), 0, 0, 0) : Pl.AddVertexAt(1, New Point2d(4, 0), 0, 0, 0)
            Pl.AddVertexAt(2, New Point2d(4, 4), 0, 0, 0) : Pl.AddVertexAt(3, New Point2d(0, 4), 0, 0, 0)
            Pl.Closed = True
            Ms.AppendEntity(Pl) : T.AddNewlyCreatedDBObject(Pl, True)
            T.Commit()
        End Using
        PntCmdUtils.Centroids()
        Assert.Equal({"2,2,0"}, XY(Cogos(Doc)))
    End Sub

    ' PntAddCen Inside on a comb (0,0)(50,0)(50,30)(45,30)(45,5)(40,5)(40,30)(35,30)(35,5)(15,5)(15,30)(10,30)(10,5)(5,5)(5,30)(0,30):
    ' its box centre (25,15) is in the middle gap; the ray west crosses x = 15, 10, 5 and 0, and the point is halfway between the
    ' first two (into and out of the tooth 10..15), (12.5,15). A U (300,0)(330,0)(330,30)(320,30)(320,10)(310,10)(310,30)(300,30)
    ' keeps (305,15). A vertex the outline only touches on the ray is no crossing: in (1600,2000)(1640,2000)(1640,2020)(1630,2020)
    ' (1630,2005)(1617,2005)(1615,2010)(1613,2005)(1610,2005)(1610,2020)(1600,2020) the centre (1620,2010) is in the gap, the ray
    ' west passes the tip (1615,2010) and crosses x = 1610 and 1600: (1605,2010). In (1800,2000)(1840,2000)(1840,2020)(1830,2020)
    ' (1830,2005)(1810,2005)(1810,2010)(1806,2010)(1806,2020)(1800,2020) the ray west runs along the step 1810..1806, entering at
    ' 1806, and leaves at 1800: (1803,2010). In the same gap shape at 2000 with the tip (2025,2010) east of the centre (2020,2010),
    ' the ray east crosses only x = 2030 and 2040, so the centre is outside, and the ray west gives (2005,2010). At survey
    ' coordinates the gap shape (503111.222,4023456.791)(503119.347,4023456.791)(503119.347,4023479.041)(503123.347,4023479.041)
    ' (503125.472,4023472.042)(503127.597,4023479.041)(503143.597,4023479.041)(503143.597,4023456.791)(503151.722,4023456.791)
    ' (503151.722,4023487.293)(503111.222,4023487.293) has its tip on the centre's line, y (4023456.791 + 4023487.293) / 2 =
    ' 4023472.042 up to rounding; the ray west from (503131.472,4023472.042) only touches the tip and crosses x = 503119.347 and
    ' 503111.222: (503115.2845,4023472.042). The slot-and-notch outline at 506511.317.. with its floor corner (506530.192,4031116.243)
    ' typed twice has its floor (inside below) on the centre's line 4031116.243; the ray west from 506535.567 crosses x = 506533.942,
    ' then meets the slot's walls at the floor's ends 506530.192 and 506517.442, and x = 506511.317: (506532.067,4031116.243).
    ' The outline (506011.317,4031100.176)(506017.442,4031100.176)(506017.442,4031116.303)
    ' (506030.192,4031116.303)(506030.192,4031100.176)(506059.817,4031100.176)(506059.817,4031110.053)(506033.942,4031110.053)
    ' (506033.942,4031122.553)(506059.817,4031122.553)(506059.817,4031132.430)(506011.317,4031132.430) has its box centre
    ' (506035.567,4031116.303) in the east notch, on the line of the roof 506017.442..506030.192 (inside above it); the inside
    ' run along that line west of the centre is 506030.192..506033.942: (506032.067,4031116.303).
    <Fact>
    Public Sub AddInsideCentroidOfComb()
        Dim Doc As Document = TestHost.NewDrawing("ALL", "Inside")
        FiguresTests.AddPoly(Doc, True, 0, 0, 50, 0, 50, 30, 45, 30, 45, 5, 40, 5, 40, 30, 35, 30, 35, 5, 15, 5, 15, 30, 10, 30, 10, 5, 5, 5, 5, 30, 0, 30)
        FiguresTests.AddPoly(Doc, True, 300, 0, 330, 0, 330, 30, 320, 30, 320, 10, 310, 10, 310, 30, 300, 30)
        FiguresTests.AddPoly(Doc, True, 1600, 2000, 1640, 2000, 1640, 2020, 1630, 2020, 1630, 2005, 1617, 2005, 1615, 2010, 1613, 2005, 1610, 2005, 1610, 2020, 1600, 2020)
        FiguresTests.AddPoly(Doc, True, 1800, 2000, 1840, 2000, 1840, 2020, 1830, 2020, 1830, 2005, 1810, 2005, 1810, 2010, 1806, 2010, 1806, 2020, 1800, 2020)
        FiguresTests.AddPoly(Doc, True, 2000, 2000, 2040, 2000, 2040, 2020, 2030, 2020, 2030, 2005, 2027, 2005, 2025, 2010, 2023, 2005, 2010, 2005, 2010, 2020, 2000, 2020)
        FiguresTests.AddPoly(Doc, True, 503111.222, 4023456.791, 503119.347, 4023456.791, 503119.347, 4023479.041, 503123.347, 4023479.041, 503125.472, 4023472.042,
                             503127.597, 4023479.041, 503143.597, 4023479.041, 503143.597, 4023456.791, 503151.722, 4023456.791, 503151.722, 4023487.293, 503111.222, 4023487.293)
        FiguresTests.AddPoly(Doc, True, 506511.317, 4031132.37, 506517.442, 4031132.37, 506517.442, 4031116.243, 506530.192, 4031116.243, 506530.192, 4031116.243, 506530.192, 4031132.37,
                             506559.817, 4031132.37, 506559.817, 4031122.493, 506533.942, 4031122.493, 506533.942, 4031109.993, 506559.817, 4031109.993, 506559.817, 4031100.116, 506511.317, 4031100.116)
        FiguresTests.AddPoly(Doc, True, 506011.317, 4031100.176, 506017.442, 4031100.176, 506017.442, 4031116.303, 506030.192, 4031116.303, 506030.192, 4031100.176, 506059.817,
                             4031100.176, 506059.817, 4031110.053, 506033.942, 4031110.053, 506033.942, 4031122.553, 506059.817, 4031122.553, 506059.817, 4031132.43, 506011.317, 4031132.43)
        PntCmdUtils.Centroids()
        Dim Pts As List(Of CogoPoint) = Cogos(Doc)
        Assert.Equal({"12.5,15,0", "305,15,0", "1605,2010,0", "1803,2010,0", "2005,2010,0"}, XY(Pts.Take(5).ToList()))
        Assert.Equal({503115.2845, 4023472.042}, {Math.Round(Pts(5).Easting, 4), Math.Round(Pts(5).Northing, 4)})
        Assert.Equal({506032.067, 4031116.303}, {Math.Round(Pts(6).Easting, 4), Math.Round(Pts(6).Northing, 4)})
        Assert.Equal({506532.067, 4031116.243}, {Math.Round(Pts(7).Easting, 4), Math.Round(Pts(7).Northing, 4)})
    End Sub

    ' PntEdtDup: of two points at the same place with the same description, the second is erased; the third stays.
    <Fact>
    Public Sub RemoveDuplicatePoints()
        Dim Doc As Document = TestHost.NewDrawing("All", "Yes", "Yes")
        AddCogos(Doc, {1, 1, 5, "MH"}, {1, 1, 5, "MH"}, {2, 2, 5, "MH"})
        PntCmdUtils.Duplicates()
        Dim Pts As List(Of CogoPoint) = Cogos(Doc)
        Assert.Equal({1UI, 3UI}, Pts.Select(Function(P) P.PointNumber).ToArray())
    End Sub

    ' PntCnvNod: a circle and a drawing point become survey points at their centre and position.
    <Fact>
    Public Sub ConvertNodesToPoints()
        Dim Doc As Document = TestHost.NewDrawing("ALL")
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Ms As BlockTableRecord = CType(T.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database), OpenMode.ForWrite), BlockTableRecord)
            Dim Cir As New Circle(New Point3d(5, 6, 7), Vector3d.ZAxis, 1)
            Ms.AppendEntity(Cir) : T.AddNewlyCreatedDBObject(Cir, True)
            Dim Pnt As New DBPoint(New Point3d(1, 2, 3))
            Ms.AppendEntity(Pnt) : T.AddNewlyCreatedDBObject(Pnt, True)
            T.Commit()
        End Using
        PntCmdUtils.ConvertNodes()
        Assert.Equal({"1,2,3", "5,6,7"}, XY(Cogos(Doc)).OrderBy(Function(S) S).ToArray())
    End Sub

    ' PntNamNum: numbers copied to names.
    <Fact>
    Public Sub NumbersToNames()
        Dim Doc As Document = TestHost.NewDrawing("All", "nAmes")
        AddCogos(Doc, {1, 1, 1, "A"}, {2, 2, 2, "B"})
        PntCmdUtils.NameNumber()
        Assert.Equal({"1", "2"}, Cogos(Doc).Select(Function(P) P.PointName).ToArray())
    End Sub

    ' PntIntPts: the lines 0,0-10,10 and 0,10-10,0 cross at 5,5; elevation 12 and description IP are asked for. Then
    ' 0,0-4,0 ends on the middle of 4,-5-4,5: they meet at 4,0 (elevation 3).
    <Fact>
    Public Sub IntersectFourPoints()
        MapDefault.PntPmtElv = True : MapDefault.PntPmtDes = True
        Dim Doc As Document = TestHost.NewDrawing("0,0", "10,10", "0,10", "10,0", "12", "IP", "0,0", "4,0", "4,-5", "4,5", "3", "T")
        PntCmdUtils.Isect4Points() : PntCmdUtils.Isect4Points()
        Dim Pts As List(Of CogoPoint) = Cogos(Doc)
        Assert.Equal({"5,5,12", "4,0,3"}, XY(Pts))
        Assert.Equal("IP", Pts(0).RawDescription)
    End Sub

    ' PntIntDis: circles of radius 5 about 0,0 and 8,0 meet at 4,3 and 4,-3; the pick near 4,2 takes 4,3.
    <Fact>
    Public Sub IntersectDistanceDistance()
        MapDefault.PntPmtElv = True : MapDefault.PntPmtDes = True
        Dim Doc As Document = TestHost.NewDrawing("0,0", "5", "8,0", "5", "4,2", "7", "DD")
        PntCmdUtils.IsectDisDis()
        Assert.Equal({"4,3,7"}, XY(Cogos(Doc)))
    End Sub

    ' PntEdtRen: All from 100 renumbers the points 100, 101, 102.
    <Fact>
    Public Sub RenumberAll()
        Dim Doc As Document = TestHost.NewDrawing("All", "100", "No")
        AddCogos(Doc, {0, 0, 0, "A"}, {1, 0, 0, "B"}, {2, 0, 0, "C"})
        PntCmdUtils.Renumber()
        Assert.Equal({100UI, 101UI, 102UI}, Cogos(Doc).Select(Function(P) P.PointNumber).ToArray())
    End Sub

    ' PntEdtRen: Increment +5 on 200, 201, 202 gives 205, 206, 207, none refused.
    <Fact>
    Public Sub RenumberIncrement()
        Dim Doc As Document = TestHost.NewDrawing("All", "200", "No", "Increment", "All", "5", "No")
        AddCogos(Doc, {0, 0, 0, "A"}, {1, 0, 0, "B"}, {2, 0, 0, "C"})
        PntCmdUtils.Renumber() : PntCmdUtils.Renumber()
        Assert.Equal({205UI, 206UI, 207UI}, Cogos(Doc).Select(Function(P) P.PointNumber).ToArray())
        Assert.DoesNotContain("Cannot Renumber", TestHost.Output.ToString())
    End Sub

    ' PntEdtRen: Increment +2 on #1 and #2 of 1-4 is refused (3 and 4 are held by others); both go back to 1 and 2, not 5 and 6.
    <Fact>
    Public Sub RenumberRefused()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Ids As List(Of ObjectId) = AddCogos(Doc, {0, 0, 0, "A"}, {1, 0, 0, "B"}, {2, 0, 0, "C"}, {3, 0, 0, "D"})
        HostIO.Feed({"Increment", Ids(0).Handle.ToString() & " " & Ids(1).Handle.ToString(), "2", "No"})
        PntCmdUtils.Renumber()
        Assert.Equal({1UI, 2UI, 3UI, 4UI}, Cogos(Doc).Select(Function(P) P.PointNumber).ToArray())
        Assert.Contains("Cannot Renumber (1) To (3)", TestHost.Output.ToString())
        Assert.Contains("Cannot Renumber (2) To (4)", TestHost.Output.ToString())
    End Sub

    ' PntEdtRen: All from 10 gives 10, 11, 12; Increment -11 would take them to -1, 0 and 1: the first two are refused and kept,
    ' 12 becomes 1.
    <Fact>
    Public Sub RenumberIncrementBelowOne()
        Dim Doc As Document = TestHost.NewDrawing("All", "10", "No", "Increment", "All", "-11", "No")
        AddCogos(Doc, {0, 0, 0, "A"}, {1, 0, 0, "B"}, {2, 0, 0, "C"})
        PntCmdUtils.Renumber() : PntCmdUtils.Renumber()
        Assert.Equal({1UI, 10UI, 11UI}, Cogos(Doc).Select(Function(P) P.PointNumber).ToArray())
        Assert.Contains("Cannot Renumber (10) To (-1)", TestHost.Output.ToString())
        Assert.Contains("Cannot Renumber (11) To (0)", TestHost.Output.ToString())
    End Sub

    ' PntEdtScl: scaled by 2 about 0,0 with elevations, 1,2,3 goes to 2,4,6.
    <Fact>
    Public Sub ScalePoints()
        Dim Doc As Document = TestHost.NewDrawing("All", "0,0,0", "2", "Yes")
        AddCogos(Doc, {1, 2, 3, "A"})
        PntCmdUtils.Scale()
        Assert.Equal({"2,4,6"}, XY(Cogos(Doc)))
    End Sub

    ' PntInqLst: each selected point is listed with number, northing, easting, elevation and description.
    <Fact>
    Public Sub ListPoints()
        Dim Doc As Document = TestHost.NewDrawing("All")
        AddCogos(Doc, {10, 20, 30, "TREE"})
        PntCmdUtils.List()
        Dim Out As String = TestHost.Output.ToString()
        Assert.Contains("20", Out) : Assert.Contains("TREE", Out)
        Assert.Matches("1\s+20\.?0*\s+10\.?0*\s+30\.?0*\s+TREE", Out)
    End Sub

    ' PntSetNxt: the next point number set to 50 is the number the next new point takes.
    <Fact>
    Public Sub SetNextNumber()
        Dim Doc As Document = TestHost.NewDrawing("50", "0,0,1", "0,10,11", "5", "")
        PntCmdUtils.SetNext()
        PntCmdUtils.OnLine()
        Assert.Equal({50UI}, Cogos(Doc).Select(Function(P) P.PointNumber).ToArray())
    End Sub

    ' PntDrwWrp: the Graham hull of a square's corners and its centre is a closed 3D polyline through the four corners.
    <Fact>
    Public Sub DrawConvexHull()
        Dim Doc As Document = TestHost.NewDrawing("All", "Graham")
        AddCogos(Doc, {0, 0, 0, ""}, {4, 0, 0, ""}, {4, 4, 0, ""}, {0, 4, 0, ""}, {2, 2, 0, ""})
        PntCmdUtils.Shrink()
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Ms As BlockTableRecord = CType(T.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database), OpenMode.ForRead), BlockTableRecord)
            Dim Pl As Polyline3d = Ms.Cast(Of ObjectId).Select(Function(I) T.GetObject(I, OpenMode.ForRead)).OfType(Of Polyline3d).Single()
            Assert.True(Pl.Closed)
            Dim Vts As New List(Of String)
            For Each Vid As ObjectId In Pl
                Dim V As PolylineVertex3d = CType(T.GetObject(Vid, OpenMode.ForRead), PolylineVertex3d)
                Vts.Add(String.Format("{0:0},{1:0}", V.Position.X, V.Position.Y))
            Next
            Assert.Equal({"0,0", "0,4", "4,0", "4,4"}, Vts.OrderBy(Function(V) V).ToArray())
        End Using
    End Sub

    Private Shared Function Ctl(Of T As System.Windows.Forms.Control)(ByVal Frm As System.Windows.Forms.Form, ByVal Name As String) As T
        Return CType(Frm.Controls.Find(Name, True).Single(), T)
    End Function

    ' PntEdtElv: Absolute sets every selected point to elevation 42.5.
    <Fact>
    Public Sub SetAbsoluteElevation()
        Dim Doc As Document = TestHost.NewDrawing("All", "Absolute", "42.5")
        AddCogos(Doc, {0, 0, 1, "A"}, {5, 5, 9, "B"})
        PntCmdUtils.Elevation()
        Assert.Equal({"0,0,42.5", "5,5,42.5"}, XY(Cogos(Doc)))
    End Sub

    ' PntInqSta: with points 1, 2 and 5 used, 3-4 and 6 up are echoed as free.
    <Fact>
    Public Sub EchoUsedAndFreeNumbers()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Ids As List(Of ObjectId) = AddCogos(Doc, {0, 0, 0, ""}, {1, 0, 0, ""}, {2, 0, 0, ""})
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            CivilApplication.ActiveDocument.CogoPoints.SetPointNumber(Ids(2), 5UI)
            T.Commit()
        End Using
        PntCmdUtils.Status()
        Dim Out As String = TestHost.Output.ToString()
        Assert.Contains("DS> Used: 1-2,5", Out)
        Assert.Contains("DS> Free: 3-4,6-2147483647", Out)
    End Sub

    ' PntFilExp: the dialog writes the points of group "_All Points" to an .auf file, one "number,northing,easting,elevation,description" line each.
    <Fact>
    Public Sub ExportPointFile()
        Dim Doc As Document = TestHost.NewDrawing()
        AddCogos(Doc, {10, 20, 30, "TREE"}, {11, 21, 31, "POLE"})
        Dim OutFil As String = IO.Path.Combine(IO.Path.GetTempPath(), "pts-export.auf")
        If IO.File.Exists(OutFil) Then IO.File.Delete(OutFil)
        FormDriver.Drive(New PntFileExport(), Sub(F)
                                                  Ctl(Of System.Windows.Forms.ComboBox)(F, "GrpLst").Text = "_All Points"
                                                  Ctl(Of System.Windows.Forms.TextBox)(F, "OutFil").Text = OutFil
                                                  Ctl(Of System.Windows.Forms.Button)(F, "Accept").PerformClick()
                                              End Sub)
        Assert.Equal({"1,20,10,30,TREE", "2,21,11,31,POLE"}, IO.File.ReadAllLines(OutFil))
    End Sub

    ' PntFilImp: an .auf file read through the dialog becomes COGO points in the drawing.
    <Fact>
    Public Sub ImportPointFile()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim InpFil As String = IO.Path.Combine(IO.Path.GetTempPath(), "pts-import.auf")
        IO.File.WriteAllLines(InpFil, {"7,100,200,10,MH", "8,110,210,11,CB"})
        FormDriver.Drive(New PntFileImport(), Sub(F)
                                                  Ctl(Of System.Windows.Forms.TextBox)(F, "InpFil").Text = InpFil
                                                  Ctl(Of System.Windows.Forms.Button)(F, "Accept").PerformClick()
                                              End Sub)
        Dim Pts As List(Of CogoPoint) = Cogos(Doc)
        Assert.Equal({"200,100,10", "210,110,11"}, XY(Pts))
        Assert.Equal({"MH", "CB"}, Pts.Select(Function(P) P.RawDescription).ToArray())
    End Sub

    ' PntFilImp of files PntFilExp wrote: point 7 (N 100, E 200, Z 10, MH) comes back named "7" from the .PRO file (whose names
    ' are right-aligned after STORE), and from the .CAL file without the "AC:PD" header line as the point's AC value.
    <Fact>
    Public Sub PointFileReadsBackItsOwnExport()
        For Each Ext As String In {".pro", ".cal"}
            Dim FilNam As String = IO.Path.Combine(IO.Path.GetTempPath(), "pts-round" & Ext)
            Dim Spt As New SurveyPoint() With {.Point = "7", .Northing = 100, .Easting = 200, .Elevation = 10, .RawDescription = "MH"}
            Dim OutFil As New PointFile() With {.SurveyPoints = New List(Of SurveyPoint)({Spt})}
            Assert.True(OutFil.Export(FilNam))
            Dim InpFil As New PointFile()
            InpFil.Import(FilNam)
            Assert.Equal("7", InpFil.SurveyPoints.Single().Point)
            Assert.Equal(200.0, InpFil.SurveyPoints.Single().Easting, 6)
            If Ext = ".cal" Then Assert.Equal("", InpFil.SurveyPoints.Single().Extended("AC"))
        Next
    End Sub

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

    ''' <summary>The model-space entities of one type.</summary>
    Private Shared Function Ents(Of E As Entity)(ByVal Doc As Document) As List(Of E)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Ms As BlockTableRecord = CType(T.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database), OpenMode.ForRead), BlockTableRecord)
            Return Ms.Cast(Of ObjectId).Select(Function(I) T.GetObject(I, OpenMode.ForRead)).OfType(Of E).ToList()
        End Using
    End Function

    ' PntIntBrg: from 0,0 at 45 degrees and from 10,0 at 135 degrees the bearings meet at 5,5; elevation 7 and description BB.
    <Fact>
    Public Sub IntersectBearingBearing()
        MapDefault.PntPmtElv = True : MapDefault.PntPmtDes = True
        Dim Doc As Document = TestHost.NewDrawing("0,0", "45", "10,0", "135", "7", "BB")
        PntCmdUtils.IsectBrgBrg()
        Dim Pts As List(Of CogoPoint) = Cogos(Doc)
        Assert.Equal({"5,5,7"}, XY(Pts))
        Assert.Equal("BB", Pts(0).RawDescription)
    End Sub

    ' PntIntBrd: the ray east from 0,0 cuts the circle of radius 5 about 10,3 at 6,0 and 14,0; the pick near 14,1 takes 14,0.
    <Fact>
    Public Sub IntersectBearingDistance()
        MapDefault.PntPmtElv = True : MapDefault.PntPmtDes = True
        Dim Doc As Document = TestHost.NewDrawing("0,0", "0", "10,3", "5", "14,1", "8", "BD")
        PntCmdUtils.IsectBrgDis()
        Assert.Equal({"14,0,8"}, XY(Cogos(Doc)))
    End Sub

    ' PntLeaCmd: Radial about 0,0 at radius 10 puts the label of the point at 3,4 at 6,8.
    <Fact>
    Public Sub LeadersRadial()
        Dim Doc As Document = TestHost.NewDrawing("All", "Radial", "0,0", "10")
        AddCogos(Doc, {3, 4, 0, "A"})
        Try
            PntCmdUtils.Leaders()
            Dim Lab As Point3d = Cogos(Doc)(0).LabelLocation
            Assert.Equal("6,8", String.Format("{0:0.###},{1:0.###}", Lab.X, Lab.Y))
        Finally
            GenRegistry.RegPutValue("C3DTools", "PntLeaCmd", "UseMth", "Radial")
        End Try
    End Sub

    ' PntLeaCmd: Displacement from 0,0 to 5,0 moves the label of the point at 100,200 to 105,200.
    <Fact>
    Public Sub LeadersDisplacement()
        Dim Doc As Document = TestHost.NewDrawing("All", "Displacement", "0,0", "5,0")
        AddCogos(Doc, {100, 200, 0, "A"})
        Try
            PntCmdUtils.Leaders()
            Dim Lab As Point3d = Cogos(Doc)(0).LabelLocation
            Assert.Equal("105,200", String.Format("{0:0.###},{1:0.###}", Lab.X, Lab.Y))
        Finally
            GenRegistry.RegPutValue("C3DTools", "PntLeaCmd", "UseMth", "Radial")
        End Try
    End Sub

    ' PntLabNea: from a pick at 0,0 the chain runs 0,0 -> 3,0 -> 10,0, one aligned dimension per pair.
    <Fact>
    Public Sub LabelNearestChain()
        Dim Doc As Document = TestHost.NewDrawing("All", "0,0")
        AddCogos(Doc, {0, 0, 0, "A"}, {10, 0, 0, "B"}, {3, 0, 0, "C"})
        PntCmdUtils.LabelNear()
        Dim Dims As List(Of String) = Ents(Of AlignedDimension)(Doc).Select(Function(D) String.Format("{0:0}-{1:0}", D.XLine1Point.X, D.XLine2Point.X)).ToList()
        Assert.Equal({"0-3", "3-10"}, Dims.OrderBy(Function(D) D).ToArray())
    End Sub

    ' PntEdtRot: snapped to the line 0,0-10,10 the point at 3,3 takes the direction towards the line's near end (225 degrees) plus the relative 10.
    <Fact>
    Public Sub RotateToGeometry()
        Dim Doc As Document = TestHost.NewDrawing("All", "Yes", "10")
        AddEnts(Doc, New Line(New Point3d(0, 0, 0), New Point3d(10, 10, 0)))
        AddCogos(Doc, {3, 3, 0, "A"})
        Try
            PntCmdUtils.Rotate()
            Assert.Equal(235.0, Math.Round(Cogos(Doc)(0).MarkerRotation * 180 / Math.PI, 6))
        Finally
            GenRegistry.RegPutValue("C3DTools", "PntEdtRot", "SnpGeo", "No")
        End Try
    End Sub

    ' PntEdtSnp: Line moves the point at 2,3,7 onto the line along the x axis, keeping its elevation.
    <Fact>
    Public Sub SnapToLine()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Lid As ObjectId = AddEnts(Doc, New Line(New Point3d(0, 0, 0), New Point3d(10, 0, 0)))(0)
        AddCogos(Doc, {2, 3, 7, "A"})
        HostIO.Feed({"All", "Line", Lid.Handle.ToString()})
        Try
            PntCmdUtils.Snap()
            Assert.Equal({"2,0,7"}, XY(Cogos(Doc)))
        Finally
            GenRegistry.RegPutValue("C3DTools", "PntEdtSnp", "SnpMth", "Line")
        End Try
    End Sub

    ' PntInqSel: Number 2 to 3 selects points 2 and 3 (the pick-first set).
    <Fact>
    Public Sub SelectByNumberRange()
        Dim Doc As Document = TestHost.NewDrawing("Number", "2", "3")
        Dim Ids As List(Of ObjectId) = AddCogos(Doc, {0, 0, 0, "A"}, {1, 0, 0, "B"}, {2, 0, 0, "C"}, {3, 0, 0, "D"})
        PntCmdUtils.Selects()
        Assert.Contains("DS> Total of [2] Points Found/Selected.", TestHost.Output.ToString())
        Assert.Equal({Ids(1), Ids(2)}, Doc.Editor.SelectImplied().Value.GetObjectIds())
    End Sub

    ' PntInqSel: Rawdesc TREE* picks the two trees; Elevation 5 to 10 picks the points within (limits inclusive).
    <Fact>
    Public Sub SelectByDescriptionAndElevation()
        Dim Doc As Document = TestHost.NewDrawing("Rawdesc", "TREE*")
        Dim Ids As List(Of ObjectId) = AddCogos(Doc, {0, 0, 5, "TREE 1"}, {1, 0, 11, "POLE"}, {2, 0, 10, "TREE 2"})
        Try
            PntCmdUtils.Selects()
            Assert.Equal({Ids(0), Ids(2)}, Doc.Editor.SelectImplied().Value.GetObjectIds())
            HostIO.Feed({"Elevation", "5", "10"})
            PntCmdUtils.Selects()
            Assert.Equal({Ids(0), Ids(2)}, Doc.Editor.SelectImplied().Value.GetObjectIds())
        Finally
            GenRegistry.RegPutValue("C3DTools", "PntInqSel", "DefMth", "Number")
        End Try
    End Sub

    ' PntInqInv: Normal between 0,0,0 and 3,4,2 reports horizontal distance 5, rise 2 and a 40 percent grade.
    <Fact>
    Public Sub InverseNormal()
        TestHost.NewDrawing("Normal", "0,0,0", "3,4,2", "*Cancel*")
        PntCmdUtils.Inverse()
        Dim Out As String = TestHost.Output.ToString()
        Assert.Contains("HD:5.0000", Out)
        Assert.Contains("DZ:2.0000", Out)
        Assert.Contains("SL:40.0000%", Out)
    End Sub

    ' PntInqHyp: the description PHOTO-123 with the mask [^-]+$ links the point to 123.jpg of the image folder.
    <Fact>
    Public Sub HyperLinkImages()
        Dim Doc As Document = TestHost.NewDrawing("Relative", "No", "", "All")
        Dim Fol As String = IO.Path.Combine(IO.Path.GetTempPath(), "pts-images")
        IO.Directory.CreateDirectory(Fol)
        IO.File.WriteAllBytes(IO.Path.Combine(Fol, "123.jpg"), {0})
        GenRegistry.RegPutValue("C3DTools", "PntHypDes", "ImgFol", Fol)
        Dim Ids As List(Of ObjectId) = AddCogos(Doc, {1, 1, 0, "PHOTO-123"})
        Try
            PntCmdUtils.HyperLink()
            Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
                Dim Ent As Entity = CType(T.GetObject(Ids(0), OpenMode.ForRead), Entity)
                Assert.Equal(1, Ent.Hyperlinks.Count)
                Assert.Equal("123", Ent.Hyperlinks(0).Description)
                Assert.EndsWith("123.jpg", Ent.Hyperlinks(0).Name)
            End Using
        Finally
            GenRegistry.RegPutValue("C3DTools", "PntHypDes", "RelPth", "Yes")
        End Try
    End Sub

    ' PntDrwLin: Polyline through three flat picks makes a lightweight polyline with those vertices.
    <Fact>
    Public Sub DrawPolylineThroughPoints()
        Dim Doc As Document = TestHost.NewDrawing("Polyline", "0,0,0", "10,0,0", "10,10,0", "*Cancel*")
        Try
            PntCmdUtils.DrawLinear()
            Dim Pl As Polyline = Ents(Of Polyline)(Doc).Single()
            Assert.Equal(3, Pl.NumberOfVertices)
            Assert.Equal(New Point2d(10, 10), Pl.GetPoint2dAt(2))
        Finally
            GenRegistry.RegPutValue("C3DTools", "PntDrwLin", "ObjTyp", "Line")
        End Try
    End Sub

    ' PntDrwLin: Line between two typed point numbers draws the line between those COGO points.
    <Fact>
    Public Sub DrawLineBetweenPointNumbers()
        Dim Doc As Document = TestHost.NewDrawing("Line", "1", "2")
        AddCogos(Doc, {1, 2, 3, "A"}, {4, 6, 3, "B"})
        PntCmdUtils.DrawLinear()
        Dim Ln As Line = Ents(Of Line)(Doc).Single()
        Assert.Equal(5.0, Ln.Length, 6)
    End Sub

    ' PntCnvLea: a leader with its arrow at 10,10 and the text TREE next to its tail becomes a point at 10,10 described TREE.
    <Fact>
    Public Sub ConvertLeadersToPoints()
        Dim Doc As Document = TestHost.NewDrawing("ALL", "0.75")
        Dim Lea As New Leader()
        Lea.AppendVertex(New Point3d(10, 10, 0)) : Lea.AppendVertex(New Point3d(15, 15, 0))
        Dim Txt As New MText() With {.Location = New Point3d(16, 15, 0), .Contents = "TREE", .TextHeight = 1}
        AddEnts(Doc, Lea, Txt)
        Try
            PntCmdUtils.ConvertLeaders()
            Dim Pts As List(Of CogoPoint) = Cogos(Doc)
            Assert.Equal({"10,10,0"}, XY(Pts))
            Assert.Equal("TREE", Pts(0).RawDescription)
        Finally
            GenRegistry.RegPutValue("C3DTools", "PntCnvLea", "SclOpt", 0.75)
        End Try
    End Sub

    ''' <summary>An object of an application the host does not know (a proxy): its exploded pieces are two crossing lines and three texts.</summary>
    <Autodesk.AutoCAD.Runtime.DxfName("ACAD_PROXY_ENTITY")>
    Public Class ProxyMarker
        Inherits Entity
        Public Overrides Sub Explode(ByVal EntitySet As DBObjectCollection)
            EntitySet.Add(New Line(New Point3d(0, 0, 0), New Point3d(10, 10, 0)))
            EntitySet.Add(New Line(New Point3d(0, 10, 0), New Point3d(10, 0, 0)))
            EntitySet.Add(New MText() With {.Location = New Point3d(6, 6, 0), .Contents = "12"})
            EntitySet.Add(New MText() With {.Location = New Point3d(6, 5, 0), .Contents = "3.5"})
            EntitySet.Add(New MText() With {.Location = New Point3d(6, 4, 0), .Contents = "MH"})
        End Sub
    End Class

    ' PntCnvExp: a proxy object exploding to two crossing lines and the texts 12, 3.5 and MH becomes point 12 at 5,5,3.5 described MH.
    <Fact>
    Public Sub ConvertExplodedProxies()
        Dim Doc As Document = TestHost.NewDrawing("ALL")
        AddEnts(Doc, New ProxyMarker())
        PntCmdUtils.ConvertExplode()
        Dim Pts As List(Of CogoPoint) = Cogos(Doc)
        Assert.Equal({"5,5,3.5"}, XY(Pts))
        Assert.Equal(12UI, Pts(0).PointNumber)
        Assert.Equal("MH", Pts(0).RawDescription)
    End Sub

    ' PntGrpCmd: Numbers lists each group's point range; Purge deletes the groups matching the pattern.
    <Fact>
    Public Sub GroupNumbersAndPurge()
        Dim Doc As Document = TestHost.NewDrawing("Numbers", "PG*")
        AddCogos(Doc, {0, 0, 0, "A"}, {1, 0, 0, "B"}, {2, 0, 0, "C"})
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Points.GroupAdd("PGA") : Points.GroupPointsAdd("PGA", New List(Of String)({"1", "2"}))
            T.Commit()
        End Using
        Try
            PntCmdUtils.GroupCommands()
            Assert.Contains("DS> PGA: 1-2", TestHost.Output.ToString())
            HostIO.Feed({"Purge", "PG*"})
            PntCmdUtils.GroupCommands()
            Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
                Assert.DoesNotContain("PGA", Points.GroupNames())
            End Using
        Finally
            GenRegistry.RegPutValue("C3DTools", "PntGrpCmd", "PriOpt", "Numbers")
        End Try
    End Sub

    ' PntInqZom: the point ID 1 is echoed with its data; an unknown ID is reported not found; Enter ends.
    <Fact>
    Public Sub ZoomToPoint()
        Dim Doc As Document = TestHost.NewDrawing("1", "99", "")
        AddCogos(Doc, {10, 20, 30, "TREE"})
        PntCmdUtils.ZoomTo()
        Dim Out As String = TestHost.Output.ToString()
        Assert.Contains("Point 1  N:20  E:10  Z:30  D:TREE", Out)
        Assert.Contains("DS> Point (99) Not Found !!!", Out)
    End Sub

    ' HPP: with hover point mode on (as HPP turns it on), the cursor over COGO point 10,20,5 while PLINE runs sends "10,20" to the command line.
    <Fact>
    Public Sub HoverPointPump()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Ids As List(Of ObjectId) = AddCogos(Doc, {10, 20, 5, "TREE"})
        Dim OldCmd As CommandRunner.CommandEntry = Nothing
        CommandRunner.Commands.TryGetValue("PLINE", OldCmd)
        CommandRunner.Commands("PLINE") = New CommandRunner.CommandEntry With {.Name = "PLINE", .Method = GetType(PointsTests).GetMethod("HoverDuringPline")}
        ' The body of AppCommand.PointPump (HPP) past its licence check, switching on.
        AppSupport.AppLstOid = Nothing : SupExtEditor.ActEdt.TurnForcedPickOn() : AppSupport.AppHovPnt = True
        Try
            CommandRunner.Execute("PLINE")
            Assert.Equal(Ids(0), AppSupport.AppLstOid)
        Finally
            If OldCmd Is Nothing Then CommandRunner.Commands.Remove("PLINE") Else CommandRunner.Commands("PLINE") = OldCmd
            AppSupport.AppLstOid = Nothing : SupExtEditor.ActEdt.TurnForcedPickOff() : AppSupport.AppHovPnt = False
        End Try
        Assert.Contains("Command: 10,20", TestHost.Output.ToString())
    End Sub

    ''' <summary>A stand-in PLINE for HoverPointPump: the cursor rests on the point.</summary>
    Public Shared Sub HoverDuringPline()
        Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor.MoveCursor(New Point3d(10, 20, 0))
    End Sub

    ' PntRemSvy: a locked COGO point is unlocked.
    <Fact>
    Public Sub UnlockPoints()
        Dim Doc As Document = TestHost.NewDrawing("ALL")
        Dim Ids As List(Of ObjectId) = AddCogos(Doc, {1, 1, 1, "A"})
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            CType(T.GetObject(Ids(0), OpenMode.ForWrite), CogoPoint).IsLocked = True
            T.Commit()
        End Using
        PntCmdUtils.UnlockSurvey()
        Assert.False(Cogos(Doc)(0).IsLocked)
        Assert.Contains("DS> Converted 0, Unlocked 1 Points", TestHost.Output.ToString())
    End Sub

    ' ---- Rules and error paths of the point commands ----

    ' PntIntDis: circles of radius 1 about 0,0 and 10,0 do not meet: no point, and the user is told.
    <Fact>
    Public Sub IntersectDistanceDistanceNoIntersection()
        Dim Doc As Document = TestHost.NewDrawing("0,0", "1", "10,0", "1")
        PntCmdUtils.IsectDisDis()
        Assert.Empty(Cogos(Doc))
        Assert.Contains("DS> No Intersection Found !!!", TestHost.Output.ToString())
    End Sub

    ' PntIntBrd: the ray east from 0,0 never reaches the circle of radius 1 about 5,5: no point, and the user is told.
    <Fact>
    Public Sub IntersectBearingDistanceNoIntersection()
        Dim Doc As Document = TestHost.NewDrawing("0,0", "0", "5,5", "1")
        PntCmdUtils.IsectBrgDis()
        Assert.Empty(Cogos(Doc))
        Assert.Contains("DS> No Intersection Found !!!", TestHost.Output.ToString())
    End Sub

    ' PntIntBrg: point numbers typed at the base point prompts stand for those points (1 at 0,0 and 2 at 10,0).
    <Fact>
    Public Sub IntersectBearingBearingByNumbers()
        MapDefault.PntPmtElv = False : MapDefault.PntPmtDes = False
        Dim Doc As Document = TestHost.NewDrawing("1", "45", "2", "135")
        AddCogos(Doc, {0, 0, 0, "A"}, {10, 0, 0, "B"})
        Try
            PntCmdUtils.IsectBrgBrg()
            Assert.Equal({"0,0,0", "10,0,0", "5,5,0"}, XY(Cogos(Doc)))
        Finally
            MapDefault.PntPmtElv = True : MapDefault.PntPmtDes = True
        End Try
    End Sub

    ' PntInqSel / PntInqZom: a drawing without points is reported as such.
    <Fact>
    Public Sub SelectAndZoomNeedPoints()
        TestHost.NewDrawing("1")
        PntCmdUtils.Selects()
        PntCmdUtils.ZoomTo()
        Dim Out As String = TestHost.Output.ToString()
        Assert.Contains("DS> No Points Found !!!", Out)
        Assert.Contains("DS> No Points Found in Drawing !!!", Out)
    End Sub

    ' PntInqSel: the number range is inclusive and a begin above the end selects nothing.
    <Fact>
    Public Sub SelectNumberRangeRules()
        Dim Doc As Document = TestHost.NewDrawing("Number", "3", "2")
        AddCogos(Doc, {0, 0, 0, "A"}, {1, 0, 0, "B"}, {2, 0, 0, "C"})
        PntCmdUtils.Selects()
        Assert.Contains("DS> Total of [0] Points Found/Selected.", TestHost.Output.ToString())
    End Sub

    ' PntEdtSnp: a picked object that is not a curve is refused and no point moves.
    <Fact>
    Public Sub SnapNeedsCurve()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Tid As ObjectId = AddEnts(Doc, New DBText() With {.Position = New Point3d(0, 0, 0), .TextString = "X", .Height = 1})(0)
        AddCogos(Doc, {2, 3, 7, "A"})
        HostIO.Feed({"All", "Line", Tid.Handle.ToString()})
        Try
            PntCmdUtils.Snap()
            Assert.Equal({"2,3,7"}, XY(Cogos(Doc)))
            Assert.Contains("DS> Linear Object > Curve Error !!!", TestHost.Output.ToString())
        Finally
            GenRegistry.RegPutValue("C3DTools", "PntEdtSnp", "SnpMth", "Line")
        End Try
    End Sub

    ' PntEdtRot: without snapping to geometry the markers at 5,5 and 7,1 take the relative 45 degrees.
    <Fact>
    Public Sub RotateWithoutSnap()
        Dim Doc As Document = TestHost.NewDrawing("All", "No", "45")
        AddCogos(Doc, {5, 5, 0, "A"}, {7, 1, 0, "B"})
        PntCmdUtils.Rotate()
        Assert.Equal({45.0, 45.0}, Cogos(Doc).Select(Function(P) Math.Round(P.MarkerRotation * 180 / Math.PI, 6)).ToArray())
    End Sub

    ' PntLabNea: one point gives no dimension.
    <Fact>
    Public Sub LabelNearNeedsTwoPoints()
        Dim Doc As Document = TestHost.NewDrawing("All", "0,0")
        AddCogos(Doc, {5, 5, 0, "A"})
        PntCmdUtils.LabelNear()
        Assert.Empty(Ents(Of AlignedDimension)(Doc))
    End Sub

    ' PntLeaCmd: Alignment toggles the stored option and asks again; Radial then turns the label along its ray (53.13 degrees for 3,4).
    <Fact>
    Public Sub LeadersAlignmentToggle()
        Dim Doc As Document = TestHost.NewDrawing("All", "Alignment", "Radial", "0,0", "10")
        AddCogos(Doc, {3, 4, 0, "A"})
        GenRegistry.RegPutValue("C3DTools", "PntLeaCmd", "AliOpt", False)
        Try
            PntCmdUtils.Leaders()
            Assert.True(CBool(GenRegistry.RegGetValue("C3DTools", "PntLeaCmd", "AliOpt", False)))
            Assert.Equal(53.130102, Math.Round(Cogos(Doc)(0).LabelRotation * 180 / Math.PI, 6))
        Finally
            GenRegistry.RegPutValue("C3DTools", "PntLeaCmd", "AliOpt", False)
            GenRegistry.RegPutValue("C3DTools", "PntLeaCmd", "UseMth", "Radial")
        End Try
    End Sub

    ' PntInqHyp: a description whose image file is missing is reported and gets no link.
    <Fact>
    Public Sub HyperLinkMissingImage()
        Dim Doc As Document = TestHost.NewDrawing("Relative", "No", "", "All")
        Dim Fol As String = IO.Path.Combine(IO.Path.GetTempPath(), "pts-images")
        IO.Directory.CreateDirectory(Fol)
        GenRegistry.RegPutValue("C3DTools", "PntHypDes", "ImgFol", Fol)
        Dim Ids As List(Of ObjectId) = AddCogos(Doc, {1, 1, 0, "PHOTO-999"})
        Try
            PntCmdUtils.HyperLink()
            Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
                Assert.Equal(0, CType(T.GetObject(Ids(0), OpenMode.ForRead), Entity).Hyperlinks.Count)
            End Using
            Assert.Contains("999.jpg] Not Found", TestHost.Output.ToString())
        Finally
            GenRegistry.RegPutValue("C3DTools", "PntHypDes", "RelPth", "Yes")
        End Try
    End Sub

    ' PntRemSvy: a point that is neither a survey point nor locked is left as it is.
    <Fact>
    Public Sub UnlockLeavesUnlockedPoints()
        Dim Doc As Document = TestHost.NewDrawing("ALL")
        AddCogos(Doc, {1, 1, 1, "A"})
        PntCmdUtils.UnlockSurvey()
        Assert.Equal({"1,1,1"}, XY(Cogos(Doc)))
        Assert.Contains("DS> Converted 0, Unlocked 0 Points", TestHost.Output.ToString())
    End Sub

    ' PntGrpCmd: a group without points is listed as (No Points).
    <Fact>
    Public Sub GroupNumbersEmptyGroup()
        Dim Doc As Document = TestHost.NewDrawing("Numbers", "EMP*")
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Points.GroupAdd("EMPTY")
            T.Commit()
        End Using
        Try
            PntCmdUtils.GroupCommands()
            Assert.Contains("DS> EMPTY: (No Points)", TestHost.Output.ToString())
        Finally
            GenRegistry.RegPutValue("C3DTools", "PntGrpCmd", "PriOpt", "Numbers")
        End Try
    End Sub

End Class
