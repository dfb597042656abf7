Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports TorneTix

''' <summary>The rules the support modules hold that the jobs rest on, one test a rule group.</summary>
Public Class SupportRuleTests

    Private Shared Function Near(ByVal Want As Point3d, ByVal Got As Point3d, Optional ByVal Tol As Double = 0.000001) As Boolean
        Return Want.DistanceTo(Got) <= Tol
    End Function

    Private Shared Function Pline(ByVal Closed As Boolean, ParamArray Xy As Double()) As Polyline
        Dim Pln As New Polyline()
        For I As Integer = 0 To Xy.Length - 1 Step 2
            Pln.AddVertexAt(I \ 2, New Point2d(Xy(I), Xy(I + 1)), 0, 0, 0)
        Next
        Pln.Closed = Closed
        Return Pln
    End Function

    ' SupExtMath / SupExtCurve / ExtCircularArc: azimuths clockwise from north, plan and 3D distances, arc length
    ' from a bulge, grade, point equality with and without Z, direction along a curve, plan length of a 3D
    ' polyline, point at a distance, closest points of two curves, degree of curve, and the foot of 3,4 on a
    ' segment 0,0,10 - 10,0,20 at 3,0 with Z 13 (3 of 10 along it).
    <Fact>
    Public Sub CurveAndPointMaths()
        TestHost.NewDrawing()
        Assert.Equal(315.0, SupExtMath.Azimuth(New Point3d(0, 0, 0), New Point3d(-1, 1, 0)), 9)
        Assert.Equal(180.0, New Point3d(2, 2, 0).Azimuth(New Point3d(2, -5, 0)), 9)
        Assert.Equal(5.0, SupExtMath.Distance(New Point3d(0, 0, 0), New Point3d(3, 4, 12)), 9)
        Assert.Equal(13.0, SupExtMath.Distance(New Point3d(0, 0, 0), New Point3d(3, 4, 12), True), 9)
        Assert.Equal(Math.PI, SupExtMath.Distance(New Point3d(0, 0, 0), New Point3d(2, 0, 0), 1.0), 9)
        Assert.Equal(4.0, SupExtMath.GradePerc(New Point3d(0, 0, 10), New Point3d(30, 40, 12)), 9)
        Assert.True(SupExtMath.PntEqual(New Point3d(1, 1, 0), New Point3d(1, 1, 5), False))
        Assert.False(SupExtMath.PntEqual(New Point3d(1, 1, 0), New Point3d(1, 1, 5), True))
        Assert.True(Near(New Point3d(3, 0, 13), SupExtMath.PntPerpendicular(New Point3d(0, 0, 10), New Point3d(10, 0, 20), New Point3d(3, 4, 0))))

        Using Pln As Polyline = Pline(False, 0, 0, 10, 0, 10, 10)
            Assert.Equal(90.0, Pln.DirectionAtPoint(New Point3d(5, 0, 0)), 6)
            Assert.Equal(0.0, Pln.DirectionAtPoint(New Point3d(10, 5, 0)), 6)
            Assert.True(Near(New Point3d(10, 2.5, 0), Pln.PointAtDist(12.5)))
        End Using
        Using P3d As New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection({New Point3d(0, 0, 0), New Point3d(3, 4, 10), New Point3d(3, 10, 10), New Point3d(0, 10, 5)}), False)
            Assert.Equal(14.0, P3d.Length2D, 6)
        End Using
        Using LinA As New Line(New Point3d(0, 0, 0), New Point3d(10, 0, 0)), LinB As New Line(New Point3d(5, 3, 0), New Point3d(5, 10, 0))
            Dim Pair As SupExtPoint3d.Point3dPair = SupExtCurve.ClosestPoints(LinA, LinB)
            Assert.True(Near(New Point3d(5, 0, 0), Pair.Item1, 0.0001))
            Assert.True(Near(New Point3d(5, 3, 0), Pair.Item2, 0.0001))
        End Using
        Using Arc As New CircularArc3d(New Point3d(0, 0, 0), Vector3d.ZAxis, 200.0)
            Assert.Equal(0.5 * 180.0 / Math.PI, Arc.DegreeOfCurve, 9)
        End Using
    End Sub

    ' SupExtPolyline: clockwise test, collinear vertices removed, a reversed copy keeps its start vertex,
    ' and Audit closes a polyline whose ends meet (dropping the repeated last vertex); Weed (20 degrees) drops the vertex
    ' 11,10 whose legs (5.7 and 354.3 degrees) turn by 11.4 across north, and keeps the end vertex 10,20.
    <Fact>
    Public Sub PolylineHelpers()
        TestHost.NewDrawing()
        Using Ccw As Polyline = Pline(True, 0, 0, 10, 0, 10, 10, 0, 10)
            Assert.False(Ccw.Clockwise)
            Dim Rev As Polyline = Ccw
            SupExtPolyline.Reverse(Rev)
            Assert.True(Rev.Clockwise)
            Assert.Equal(New Point2d(0, 0), Rev.GetPoint2dAt(0))
            Assert.Equal(New Point2d(0, 10), Rev.GetPoint2dAt(1))
            Assert.Equal(New Point2d(10, 0), Rev.GetPoint2dAt(3))
            Assert.Equal(New Point2d(10, 0), Ccw.GetPoint2dAt(1))
        End Using
        Using Inl As Polyline = Pline(False, 0, 0, 5, 0, 10, 0, 10, 5, 10, 10)
            Inl.RemoveInline()
            Assert.Equal(3, Inl.NumberOfVertices)
            Assert.Equal(New Point2d(10, 0), Inl.GetPoint2dAt(1))
        End Using
        Using Opn As Polyline = Pline(False, 0, 0, 10, 0, 10, 10, 0.01, 0.02)
            SupExtPolyline.Audit(Opn)
            Assert.True(Opn.Closed)
            Assert.Equal(3, Opn.NumberOfVertices)
        End Using
        Using Far As Polyline = Pline(False, 0, 0, 10, 0, 10, 10, 0.5, 0)
            SupExtPolyline.Audit(Far)
            Assert.False(Far.Closed)
            Assert.Equal(4, Far.NumberOfVertices)
        End Using
        Using Wed As Polyline = Pline(False, 0, 0, 10, 0, 11, 10, 10, 20)
            SupExtPolyline.Weed(Wed, 20, 1, 100)
            Assert.Equal({New Point2d(0, 0), New Point2d(10, 0), New Point2d(10, 20)}, Enumerable.Range(0, Wed.NumberOfVertices).Select(Function(I) Wed.GetPoint2dAt(I)).ToArray())
        End Using
    End Sub

    ' SupExtExtents3d / SupExtExtents2d: edges count as inside, Use2d ignores Z, an empty box is not valid, growth
    ' and corners, and the 2D box grows to hold a point.
    <Fact>
    Public Sub ExtentsHelpers()
        Dim Box As New Extents3d(New Point3d(0, 0, 0), New Point3d(10, 20, 5))
        Assert.True(Box.Encloses(New Point3d(10, 20, 5), False))
        Assert.False(Box.Encloses(New Point3d(5, 5, 9), False))
        Assert.True(Box.Encloses(New Point3d(5, 5, 9), True))
        Assert.True(Box.Encloses(New Extents3d(New Point3d(1, 1, 1), New Point3d(2, 2, 2)), False))
        Assert.False(Box.Encloses(New Extents3d(New Point3d(1, 1, 1), New Point3d(12, 2, 2)), True))
        Assert.True(SupExtExtents3d.Overlaps(Box, New Extents3d(New Point3d(9, 19, 100), New Point3d(30, 30, 200)), True))
        Assert.False(SupExtExtents3d.Overlaps(Box, New Extents3d(New Point3d(9, 19, 100), New Point3d(30, 30, 200)), False))
        Assert.True(Box.IsValid)
        Dim Empty As New Extents3d()
        Empty.AddPoint(New Point3d(4, 4, 4))
        Assert.True(Empty.IsValid)
        Assert.Equal(New Point3d(10, 0, 0), Box.LowerRight)
        Assert.Equal(New Point3d(5, 10, 2.5), SupExtExtents3d.Center(Box))
        Dim Big As Extents3d = Box.ExpandBy(1)
        Assert.Equal(New Point3d(-1, -1, -1), Big.MinPoint)
        Assert.Equal(12.0, SupExtExtents3d.Width(Big), 9)
        Assert.Equal(8, SupExtExtents3d.Points3D(Box).Count)
        Dim Box2 As New Extents2d(0, 0, 1, 1)
        SupExtExtents2d.AddPoint(Box2, New Point2d(-3, 4))
        Assert.Equal(New Point2d(-3, 0), Box2.MinPoint)
        Assert.Equal(4.0, SupExtExtents2d.Width(Box2), 9)
        Assert.Equal(4.0, SupExtExtents2d.Height(Box2), 9)
    End Sub

    ' SupExtDatabase.LayerEmpty selects by layer through a filter (wildcards match several layers) and erases
    ' what it selects; SupExtEditor.FencePoints gives each crossing of a fence, at the crossed entity's elevation.
    <Fact>
    Public Sub SelectionHelpers()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Db As Database = Doc.Database
        Dim Ids As New List(Of ObjectId)
        Using Tr As Transaction = Db.TransactionManager.StartTransaction()
            Dim Lt As LayerTable = CType(Tr.GetObject(Db.LayerTableId, OpenMode.ForWrite), LayerTable)
            For Each Nam As String In {"A1", "A2", "B"}
                Dim Ltr As New LayerTableRecord With {.Name = Nam}
                Lt.Add(Ltr) : Tr.AddNewlyCreatedDBObject(Ltr, True)
            Next
            Dim Ms As BlockTableRecord = CType(Tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Db), OpenMode.ForWrite), BlockTableRecord)
            For Each Spec As Object() In {New Object() {"A1", 0.0, 4.0}, New Object() {"A2", 5.0, 7.0}, New Object() {"B", 8.0, 9.0}}
                Dim X As Double = CDbl(Spec(1))
                Dim Lin As New Line(New Point3d(X, -10, CDbl(Spec(2))), New Point3d(X, 10, CDbl(Spec(2)))) With {.Layer = CStr(Spec(0))}
                Ids.Add(Ms.AppendEntity(Lin)) : Tr.AddNewlyCreatedDBObject(Lin, True)
            Next
            Tr.Commit()
        End Using

        Dim Fen As Dictionary(Of Point3d, ObjectId) = SupExtEditor.FencePoints(Doc.Editor, New Point3d(-1, 0, 0), New Point3d(20, 0, 0), "LINE")
        Assert.Equal(3, Fen.Count)
        Assert.Equal(Ids(1), Fen(New Point3d(5, 0, 7)))
        Assert.Equal(Ids(2), Fen(New Point3d(8, 0, 9)))

        Using Tr As Transaction = Db.TransactionManager.StartTransaction()
            SupExtDatabase.LayerEmpty(Db, "A*")
            Tr.Commit()
        End Using
        Assert.True(Ids(0).IsErased)
        Assert.True(Ids(1).IsErased)
        Assert.False(Ids(2).IsErased)
    End Sub

    ' SupExtDatabase.BlockList, BlockDictionary and BlockCommentDict list the blocks of the database passed, not the
    ' active drawing's.
    <Fact>
    Public Sub BlockListsReadPassedDatabase()
        Dim Doc As Document = TestHost.NewDrawing()
        AlignmentTests.AddBlockDef(Doc.Database, "ACTBLK")
        Dim Side As New Database(True, True)
        AlignmentTests.AddBlockDef(Side, "SIDEBLK")
        Using Tr As Transaction = Side.TransactionManager.StartTransaction()
            Assert.Equal({"SIDEBLK"}, SupExtDatabase.BlockList(Side, False).ToArray)
            Assert.Equal({"SIDEBLK"}, SupExtDatabase.BlockDictionary(Side, False).Keys.ToArray)
            Assert.Equal({"SIDEBLK"}, SupExtDatabase.BlockCommentDict(Side, False).Keys.ToArray)
        End Using
    End Sub

    ' ComWebElev: the Google, Bing and USGS answers are parsed into one elevation a point, in order; Bing's whole
    ' metres stay whole; an unanswered provider gives an empty list, not a short one. The elevation responder (started
    ' as the README says) answers from a terrain file of nodes every 0.25 degrees over -106..-104, 39..41 at
    ' 1000 + 2 lon + 10 lat; the points lie on nodes.
    <Fact>
    Public Sub WebElevationParse()
        TestHost.NewDrawing()
        Dim Pts As New List(Of Point3d) From {New Point3d(-105.5, 40.25, 0), New Point3d(-105.0, 40.0, 0), New Point3d(-104.75, 39.5, 0)}
        Using Rsp As New Responder("WebElev", "TORNETIX_WEBELEV", Responder.Terrain(-106, 39, 0.25, 9, 9, Function(Lon As Double, Lat As Double) 1000.0 + Lon * 2.0 + Lat * 10.0))
            Dim Ggl As List(Of Double) = New ComWebElev(ComWebElev.WebProvider.Google).ElevAtPoints(Pts)
            Assert.Equal(3, Ggl.Count)
            Assert.Equal(1000.0 - 211.0 + 402.5, Ggl(0), 9)
            Assert.Equal(1000.0 - 209.5 + 395.0, Ggl(2), 9)
            Dim Bng As List(Of Double) = New ComWebElev(ComWebElev.WebProvider.Bing, "key").ElevAtPoints(Pts)
            Assert.Equal({1192.0, 1190.0, 1186.0}, Bng.ToArray)
            Assert.Empty(New ComWebElev(ComWebElev.WebProvider.Bing).ElevAtPoints(Pts))
            Assert.Equal(1000.0 - 210.0 + 400.0, New ComWebElev(ComWebElev.WebProvider.USGS).ElevAtPoint(Pts(1)), 9)
        End Using
    End Sub

    ' TorneTix.vb Segment: straight segments cross only within both; a line against an arc (bulge) and an arc
    ' against an arc meet where the circles do; a miss gives no crossing.
    <Fact>
    Public Sub SegmentIntersections()
        Dim SegA As New Segment(New Point3d(0, 0, 0), New Point3d(10, 10, 0))
        Dim SegB As New Segment(New Point3d(0, 10, 0), New Point3d(10, 0, 0))
        Assert.True(SegA.Intersects(SegB))
        Assert.Equal(New Point2d(5, 5), SegA.IntersectPoint(SegB))
        Dim SegC As New Segment(New Point3d(20, 0, 0), New Point3d(20, 10, 0))
        Assert.False(SegA.Intersects(SegC))
        ' A half circle of radius 5 about (5,0), bulging to +Y (bulge -1 runs clockwise from (0,0) to (10,0)),
        ' cut by the line X = 5.
        Dim Half As New Segment(New Point3d(0, 0, 0), New Point3d(10, 0, 0), -1.0)
        Dim Vert As New Segment(New Point3d(5, -10, 0), New Point3d(5, 10, 0))
        Assert.True(Vert.Intersects(Half))
        Dim Hit As Point2d = Vert.IntersectPoint(Half)
        Assert.Equal(5.0, Hit.X, 6)
        Assert.Equal(5.0, Math.Abs(Hit.Y), 6)
        Assert.Equal(Hit, Half.IntersectPoint(Vert))
        Dim Miss As New Segment(New Point3d(30, -10, 0), New Point3d(30, 10, 0))
        Assert.False(Miss.Intersects(Half))
        ' Arcs meet in plan whatever their elevations: a half circle of radius 5 about (10,0) at Z 3 cuts Half at
        ' X 7.5, Y Sqrt(25 - 2.5 ^ 2) = 4.330127.
        Dim Raised As New Segment(New Point3d(5, 0, 3), New Point3d(15, 0, 3), -1.0)
        Assert.True(Raised.Intersects(Half))
        Dim Cut As Point2d = Raised.IntersectPoint(Half)
        Assert.Equal(7.5, Cut.X, 6)
        Assert.Equal(4.330127, Math.Abs(Cut.Y), 6)
    End Sub

    ' TorneTix.vb Segment: an arc's length runs from its start to its end, whatever its radius: a half circle of
    ' radius 5 is 5 Pi long, in plan and (lying flat) in space.
    <Fact>
    Public Sub SegmentArcLength()
        Dim Half As New Segment(New Point3d(0, 0, 0), New Point3d(10, 0, 0), -1.0)
        Assert.Equal(5 * Math.PI, Half.Length2D, 6)
        Assert.Equal(5 * Math.PI, Half.Length3D, 6)
    End Sub

    ' Triangulation.Triangulate: every point is used, the triangles tile the hull (areas add up) and none holds
    ' another point inside its circumcircle; used as a boundary, the triangles outside a concave outline go.
    <Fact>
    Public Sub TriangulationRules()
        Dim Pts As New List(Of Point3d) From {New Point3d(0, 0, 1), New Point3d(10, 0, 2), New Point3d(10, 8, 3), New Point3d(0, 8, 4), New Point3d(4, 3, 5)}
        Dim Tris As List(Of TorneTix.Triangle) = Triangulation.Triangulate(Pts, False)
        Assert.Equal(4, Tris.Count)
        Assert.Equal(80.0, Tris.Sum(Function(T) T.Area2D), 6)
        For Each Tri As TorneTix.Triangle In Tris
            Dim Xc As Double, Yc As Double, R2 As Double
            Assert.True(Triangulation.CircumCircle(Tri.PointA, Tri.PointB, Tri.PointC, Xc, Yc, R2))
            For Each P As Point3d In Pts
                Assert.True((P.X - Xc) ^ 2 + (P.Y - Yc) ^ 2 >= R2 - 0.000001)
            Next
        Next
        Dim Ell As New List(Of Point3d) From {New Point3d(0, 0, 0), New Point3d(2, 0, 0), New Point3d(2, 1, 0), New Point3d(1, 1, 0), New Point3d(1, 2, 0), New Point3d(0, 2, 0)}
        Assert.Equal(3.5, Triangulation.Triangulate(Ell, False).Sum(Function(T) T.Area2D), 6)
        Assert.Equal(3.0, Triangulation.Triangulate(Ell, True).Sum(Function(T) T.Area2D), 6)
        ' A repeated point is dropped: the same 4 triangles over the 10 by 8 rectangle, none reaching the outer vertices.
        Dim Dup As New List(Of Point3d)(Pts) From {New Point3d(4, 3, 5)}
        Dim DupTris As List(Of TorneTix.Triangle) = Triangulation.Triangulate(Dup, False)
        Assert.Equal(4, DupTris.Count)
        Assert.Equal(80.0, DupTris.Sum(Function(T) T.Area2D), 6)
    End Sub

    ' SurfaceModel.TinSurface.Contours: a contour through a corner that lies on its level runs from that corner to
    ' the opposite side. A(0,0,10) on level 10, B(10,0,20) above, C(0,10,0) below: BC is at 10 halfway, at (5,5).
    <Fact>
    Public Sub TinContourThroughCorner()
        TestHost.NewDrawing()
        Dim Tin As New SurfaceModel.TinSurface
        Tin.ShowProgress = False
        Tin.ShowPrompt(False)
        Tin.SetPoints(New List(Of Point3d) From {New Point3d(0, 0, 10), New Point3d(10, 0, 20), New Point3d(0, 10, 0)})
        Tin.SetTriangleIds(New List(Of TinTriangle) From {New TinTriangle With {.Id1 = 0, .Id2 = 1, .Id3 = 2}})
        Dim Con As List(Of Point3d) = Assert.Single(Tin.Contours(New List(Of Double) From {10.0})).OrderBy(Function(P) P.X).ToList
        Assert.Equal(2, Con.Count)
        Assert.True(Near(New Point3d(0, 0, 10), Con(0)))
        Assert.True(Near(New Point3d(5, 5, 10), Con(1)))
    End Sub

    ' SupExtEditor.TransPaperToModel through the managed acedTrans: paper display coordinates to the world, through
    ' the current view's target and twist (the host here has no paper space viewports, so PSDCS is the DCS).
    <Fact>
    Public Sub PaperToModelTranslation()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Ed As Editor = Doc.Editor
        Assert.Equal(New Point3d(3, 4, 0), Ed.TransPaperToModel(New Point3d(3, 4, 0)))
        Dim Viw As ViewTableRecord = Ed.GetCurrentView()
        Viw.Target = New Point3d(100, 200, 0)
        Viw.ViewTwist = Math.PI / 2
        Ed.SetCurrentView(Viw)
        Try
            ' Twisted a quarter turn, the display's X runs along the world's -Y: (3,4) lands at (104,197).
            Assert.True(Near(New Point3d(104, 197, 0), Ed.TransPaperToModel(New Point3d(3, 4, 0))))
        Finally
            Viw.Target = Point3d.Origin : Viw.ViewTwist = 0 : Ed.SetCurrentView(Viw)
        End Try
    End Sub

End Class
