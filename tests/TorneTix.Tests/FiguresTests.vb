Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports TorneTix

''' <summary>Figures and feature lines: one test a job (what the command calls, behind the licence check), then the rules they rest on.</summary>
Public Class FiguresTests

    ''' <summary>Appends a lightweight polyline through the given X,Y pairs to model space; returns it.</summary>
    Friend Shared Function AddPoly(ByVal Doc As Document, ByVal Closed As Boolean, ParamArray XY As Double()) As ObjectId
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Spc As BlockTableRecord = CType(T.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database), OpenMode.ForWrite), BlockTableRecord)
            Dim Pln As New Polyline()
            For I As Integer = 0 To XY.Length - 1 Step 2
                Pln.AddVertexAt(I \ 2, New Point2d(XY(I), XY(I + 1)), 0, 0, 0)
            Next
            Pln.Closed = Closed
            Dim Oid As ObjectId = Spc.AppendEntity(Pln)
            T.AddNewlyCreatedDBObject(Pln, True)
            T.Commit()
            Return Oid
        End Using
    End Function

    ''' <summary>The vertices of a polyline as X,Y pairs.</summary>
    Friend Shared Function Verts(ByVal Doc As Document, ByVal Oid As ObjectId) As Point2d()
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Pln As Polyline = CType(T.GetObject(Oid, OpenMode.ForRead), Polyline)
            Dim Lst As New List(Of Point2d)
            For I As Integer = 0 To Pln.NumberOfVertices - 1
                Lst.Add(Pln.GetPoint2dAt(I))
            Next
            T.Commit()
            Return Lst.ToArray()
        End Using
    End Function

    Friend Shared Function H(ByVal Oid As ObjectId) As String
        Return Oid.Handle.ToString()
    End Function

    ' FigSegRev: an open polyline 0,0 → 10,0 → 10,5 comes back reversed.
    <Fact>
    Public Sub ReverseFigure()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly(Doc, False, 0, 0, 10, 0, 10, 5)
        HostIOFeed(H(Oid))
        FigCmdUtils.Reverse()
        Assert.Equal({New Point2d(10, 5), New Point2d(10, 0), New Point2d(0, 0)}, Verts(Doc, Oid))
    End Sub


    ''' <summary>The entities of model space of one .NET type.</summary>
    Friend Shared Function AllOf(Of T As Entity)(ByVal Doc As Document) As List(Of T)
        Dim Lst As New List(Of T)
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Spc As BlockTableRecord = CType(Tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database), OpenMode.ForRead), BlockTableRecord)
            For Each Oid As ObjectId In Spc
                Dim Ent As DBObject = Tr.GetObject(Oid, OpenMode.ForRead)
                If TypeOf Ent Is T Then Lst.Add(CType(Ent, T))
            Next
            Tr.Commit()
        End Using
        Return Lst
    End Function

    ''' <summary>The text the command wrote so far.</summary>
    Friend Shared Function Out() As String
        Return TestHost.Output.ToString()
    End Function

    ' FigAreSld: a closed 100 x 100 square, the right side picked, target area 12000: the side slides out until the area is 12000.
    <Fact>
    Public Sub AreaSlideReachesTarget()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly(Doc, True, 0, 0, 100, 0, 100, 100, 0, 100)
        HostIOFeed(H(Oid) & " 100,50", "12000")
        FigCmdUtils.AreaSlide()
        Assert.Equal(12000.0, Math.Round(AllOf(Of Polyline)(Doc)(0).Area, 2))
        Assert.Contains("(0.00% Variance)", Out())
    End Sub

    ' FigGeoAud: a bow-tie polyline audited for Intersects is flagged; a plain L is not.
    <Fact>
    Public Sub AuditFindsSelfIntersection()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Bow As ObjectId = AddPoly(Doc, False, 0, 0, 10, 10, 10, 0, 0, 10)
        HostIOFeed(H(Bow), "Intersects")
        FigCmdUtils.Audit()
        Assert.Contains("Use the GMCLEAR command", Out())
        Dim Ell As ObjectId = AddPoly(Doc, False, 20, 0, 30, 0, 30, 10)
        HostIOFeed(H(Ell), "Intersects")
        FigCmdUtils.Audit()
        Assert.Contains("No errors detected", Out())
    End Sub

    ' FigBrkOpt Distance: a 250 long polyline broken every 100 gives pieces of 100, 100 and 50.
    <Fact>
    Public Sub BreakByDistance()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly(Doc, False, 0, 0, 250, 0)
        HostIOFeed(H(Oid), "Distance", "100")
        FigCmdUtils.Break()
        Dim Lens As Double() = AllOf(Of Curve)(Doc).Select(Function(C) Math.Round(C.GetDistanceAtParameter(C.EndParam), 6)).OrderBy(Function(L) L).ToArray()
        Assert.Equal({50.0, 100.0, 100.0}, Lens)
    End Sub

    ' FigClsOpt Standard: an open polyline becomes closed.
    <Fact>
    Public Sub CloseStandard()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly(Doc, False, 0, 0, 10, 0, 10, 10)
        HostIOFeed(H(Oid), "Standard")
        FigCmdUtils.Close()
        Assert.True(AllOf(Of Polyline)(Doc)(0).Closed)
    End Sub


    ''' <summary>Appends a 3D polyline through the given X,Y,Z triples; returns it.</summary>
    Friend Shared Function AddPoly3d(ByVal Doc As Document, ByVal Closed As Boolean, ParamArray XYZ As Double()) As ObjectId
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Spc As BlockTableRecord = CType(T.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database), OpenMode.ForWrite), BlockTableRecord)
            Dim Col As New Point3dCollection()
            For I As Integer = 0 To XYZ.Length - 1 Step 3
                Col.Add(New Point3d(XYZ(I), XYZ(I + 1), XYZ(I + 2)))
            Next
            Dim Pln As New Polyline3d(Poly3dType.SimplePoly, Col, Closed)
            Dim Oid As ObjectId = Spc.AppendEntity(Pln)
            T.AddNewlyCreatedDBObject(Pln, True)
            T.Commit()
            Return Oid
        End Using
    End Function

    ''' <summary>The vertices of a 3D polyline.</summary>
    Friend Shared Function Verts3d(ByVal Doc As Document, ByVal Oid As ObjectId) As Point3d()
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Lst As New List(Of Point3d)
            For Each Vid As ObjectId In CType(T.GetObject(Oid, OpenMode.ForRead), Polyline3d)
                Lst.Add(CType(T.GetObject(Vid, OpenMode.ForRead), PolylineVertex3d).Position)
            Next
            T.Commit()
            Return Lst.ToArray()
        End Using
    End Function

    Private Shared SurCnt As Integer
    ''' <summary>A TIN surface on a plane z = Z0 + Gx*x + Gy*y over -100..300 x -100..300, each under a name of its own (Surfaces keeps the last surface it intersected by name).</summary>
    Friend Shared Function AddPlaneTin(ByVal Doc As Document, ByVal Z0 As Double, ByVal Gx As Double, ByVal Gy As Double) As ObjectId
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Oid As ObjectId = Autodesk.Civil.DatabaseServices.TinSurface.Create(Doc.Database, "Ground" & Threading.Interlocked.Increment(SurCnt))
            Dim Sur As Autodesk.Civil.DatabaseServices.TinSurface = CType(T.GetObject(Oid, OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.TinSurface)
            Dim Col As New Point3dCollection()
            For X As Double = -100 To 300 Step 100
                For Y As Double = -100 To 300 Step 100
                    Col.Add(New Point3d(X, Y, Z0 + Gx * X + Gy * Y))
                Next
            Next
            Sur.AddVertices(Col)
            T.Commit()
            Return Oid
        End Using
    End Function

    Friend Shared Function R(ByVal P As Point3d, Optional ByVal D As Integer = 4) As Point3d
        Return New Point3d(Math.Round(P.X, D), Math.Round(P.Y, D), Math.Round(P.Z, D))
    End Function

    ' FigVtxCom: a cubic-spline 3D polyline is rebuilt as a simple one in its place (same id); a cubic-spline 2D polyline
    ' with fit vertices 0,0 / 5,3 / 10,0 and frame vertices 0,0 / 5,6 / 10,0 becomes a plain polyline through the fit vertices only.
    <Fact>
    Public Sub CommitFittedPolyline()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid, Oid2 As ObjectId
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Spc As BlockTableRecord = CType(T.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database), OpenMode.ForWrite), BlockTableRecord)
            Dim Col As New Point3dCollection({New Point3d(0, 0, 1), New Point3d(10, 5, 2), New Point3d(20, 0, 3)})
            Dim Pln As New Polyline3d(Poly3dType.CubicSplinePoly, Col, False)
            Oid = Spc.AppendEntity(Pln)
            T.AddNewlyCreatedDBObject(Pln, True)
            Dim Pl2 As New Polyline2d() With {.PolyType = Poly2dType.CubicSplinePoly}
            For Each V As Double() In {New Double() {0, 0, 8}, New Double() {5, 3, 8}, New Double() {10, 0, 8}, New Double() {0, 0, 9}, New Double() {5, 6, 9}, New Double() {10, 0, 9}}
                Pl2.AppendVertex(New Vertex2d(New Point3d(V(0), V(1), 0), 0, 0, 0, 0) With {.VertexType = CType(V(2), Vertex2dType)})
            Next
            Oid2 = Spc.AppendEntity(Pl2)
            T.AddNewlyCreatedDBObject(Pl2, True)
            T.Commit()
        End Using
        HostIOFeed(H(Oid))
        FigCmdUtils.Commit()
        Dim Lst As List(Of Polyline3d) = AllOf(Of Polyline3d)(Doc)
        Assert.Single(Lst)
        Assert.Equal(Oid, Lst(0).ObjectId)
        Assert.Equal(Poly3dType.SimplePoly, Lst(0).PolyType)
        Assert.Equal({New Point3d(0, 0, 1), New Point3d(10, 5, 2), New Point3d(20, 0, 3)}, Verts3d(Doc, Oid))
        HostIOFeed(H(Oid2))
        FigCmdUtils.Commit()
        Dim Lwp As List(Of Polyline) = AllOf(Of Polyline)(Doc)
        Assert.Single(Lwp)
        Assert.Equal({New Point2d(0, 0), New Point2d(5, 3), New Point2d(10, 0)}, Enumerable.Range(0, Lwp(0).NumberOfVertices).Select(Function(K) Lwp(0).GetPoint2dAt(K)))
    End Sub

    ' FigVtxCom on a feature line 0,0,10 → 100,0,20 with elevation points 30,0,14 and 60,0,16: both become PI points.
    <Fact>
    Public Sub CommitFeatureLineElevationPoints()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Fid As ObjectId
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Fid = Autodesk.Civil.DatabaseServices.FeatureLine.Create("Edge", AddPoly3d(Doc, False, 0, 0, 10, 100, 0, 20))
            Dim Fl As Autodesk.Civil.DatabaseServices.FeatureLine = CType(T.GetObject(Fid, OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.FeatureLine)
            Fl.InsertElevationPoint(New Point3d(30, 0, 14)) : Fl.InsertElevationPoint(New Point3d(60, 0, 16))
            T.Commit()
        End Using
        HostIOFeed(H(Fid))
        FigCmdUtils.Commit()
        Dim Pis As Point3dCollection = AllOf(Of Autodesk.Civil.DatabaseServices.FeatureLine)(Doc).Single().GetPoints(Autodesk.Civil.FeatureLinePointType.PIPoint)
        Assert.Equal({New Point3d(0, 0, 10), New Point3d(30, 0, 14), New Point3d(60, 0, 16), New Point3d(100, 0, 20)}, Pis.Cast(Of Point3d)().Select(Function(P) R(P)))
    End Sub

    ' FigAutCon: COGO points EP at 0,0 / 20,0 / 10,0 and a TC point, picked near 0,0 with match EP: one feature line 0 → 10 → 20.
    <Fact>
    Public Sub ConnectPointsByDescription()
        Dim Doc As Document = TestHost.NewDrawing()
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Cogo = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument.CogoPoints
            Cogo.Add(New Point3d(0, 0, 1), "EP", False)
            Cogo.Add(New Point3d(20, 0, 3), "EP", False)
            Cogo.Add(New Point3d(10, 0, 2), "EP", False)
            Cogo.Add(New Point3d(10, 10, 9), "TC", False)
            T.Commit()
        End Using
        HostIOFeed("All", "-1,0", "EP")
        FigCmdUtils.Connect()
        Dim Fls = AllOf(Of Autodesk.Civil.DatabaseServices.FeatureLine)(Doc)
        Assert.Single(Fls)
        Dim Pts As Point3dCollection = Fls(0).GetPoints(Autodesk.Civil.FeatureLinePointType.AllPoints)
        Assert.Equal({New Point3d(0, 0, 1), New Point3d(10, 0, 2), New Point3d(20, 0, 3)}, Pts.Cast(Of Point3d).ToArray())
    End Sub

    ' FigCnvTyp 3dPoly: a polyline becomes a 3D polyline through the same vertices, the original erased (DELOBJ 1).
    <Fact>
    Public Sub ConvertTo3dPoly()
        Dim Doc As Document = TestHost.NewDrawing()
        AddPoly(Doc, False, 0, 0, 10, 0, 10, 10)
        Application.SetSystemVariable("DELOBJ", 1)
        HostIOFeed("ALL", "3dPoly")
        FigCmdUtils.Convert()
        Assert.Empty(AllOf(Of Polyline)(Doc))
        Dim P3 As List(Of Polyline3d) = AllOf(Of Polyline3d)(Doc)
        Assert.Single(P3)
        Assert.Equal({New Point3d(0, 0, 0), New Point3d(10, 0, 0), New Point3d(10, 10, 0)}, Verts3d(Doc, P3(0).ObjectId))
    End Sub

    ' FigVtxDen: a 30 long polyline densified to 10 gets vertices every 10.
    <Fact>
    Public Sub DensifyVertices()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly(Doc, False, 0, 0, 30, 0)
        HostIOFeed(H(Oid), "10")
        FigCmdUtils.Densify()
        Assert.Equal({New Point2d(0, 0), New Point2d(10, 0), New Point2d(20, 0), New Point2d(30, 0)}, Verts(Doc, Oid))
    End Sub

    ' FigVtxDen on a multiline and a 30 long polyline, to 10: the multiline is no curve and is passed over; the polyline
    ' gets vertices every 10.
    <Fact>
    Public Sub DensifyPassesOverMultiline()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Mln As New Mline()
        Mln.AppendSegment(New Point3d(0, 50, 0)) : Mln.AppendSegment(New Point3d(30, 50, 0))
        Dim Mid As ObjectId = CurvesTests.AddEnt(Doc, Mln)
        Dim Oid As ObjectId = AddPoly(Doc, False, 0, 0, 30, 0)
        HostIOFeed(H(Mid) & " " & H(Oid), "10")
        FigCmdUtils.Densify()
        Assert.Equal({New Point2d(0, 0), New Point2d(10, 0), New Point2d(20, 0), New Point2d(30, 0)}, Verts(Doc, Oid))
    End Sub

    ' FigVtxDel: the vertex picked near 10,0 goes from 0,0 → 10,0 → 10,10 → 20,10.
    <Fact>
    Public Sub DeleteVertex()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly(Doc, False, 0, 0, 10, 0, 10, 10, 20, 10)
        HostIOFeed(H(Oid) & " 10,0", "10.1,0.1", "")
        FigCmdUtils.Delete()
        Assert.Equal({New Point2d(0, 0), New Point2d(10, 10), New Point2d(20, 10)}, Verts(Doc, Oid))
    End Sub

    ' FigElvOpt Raise: a 3D polyline at 10/12 raised by 2.5 ends at 12.5/14.5.
    <Fact>
    Public Sub ElevationsRaise()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly3d(Doc, False, 0, 0, 10, 10, 0, 12)
        HostIOFeed(H(Oid), "Raise", "2.5")
        FigCmdUtils.Elevations()
        Assert.Equal({12.5, 14.5}, Verts3d(Doc, Oid).Select(Function(P) Math.Round(P.Z, 6)).ToArray())
    End Sub

    ' FigElvOpt Points: COGO points on all 4 vertices of a 3D polyline 0,0 → 50,0 → 50,50 → 100,50 at z 0 set them to 12, 15, 18, 21 (the ends too).
    <Fact>
    Public Sub ElevationsFromPoints()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly3d(Doc, False, 0, 0, 0, 50, 0, 0, 50, 50, 0, 100, 50, 0)
        AddCogo(0, 0, 12, "A") : AddCogo(50, 0, 15, "A") : AddCogo(50, 50, 18, "A") : AddCogo(100, 50, 21, "A")
        HostIOFeed(H(Oid), "Points")
        FigCmdUtils.Elevations()
        Assert.Equal({12.0, 15.0, 18.0, 21.0}, Verts3d(Doc, Oid).Select(Function(P) P.Z))
    End Sub

    ' FigElvOpt Surface/Vertices: the figure is levelled at the mean of the surface elevations below its vertices (z = 100 + 0.1x: 100, 105, 105).
    <Fact>
    Public Sub ElevationsFromSurface()
        Dim Doc As Document = TestHost.NewDrawing()
        AddPlaneTin(Doc, 100, 0.1, 0)
        Dim Oid As ObjectId = AddPoly3d(Doc, False, 0, 0, 0, 50, 0, 0, 50, 50, 0)
        HostIOFeed(H(Oid), "Surface", "Vertices")
        FigCmdUtils.Elevations()
        Assert.Equal({103.333333, 103.333333, 103.333333}, Verts3d(Doc, Oid).Select(Function(P) Math.Round(P.Z, 6)).ToArray())
    End Sub

    ' FigDifCmd Figure: two parallel 3D polylines 2 apart in elevation: the report tells the vertical difference.
    <Fact>
    Public Sub DifferenceOfFigures()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim A As ObjectId = AddPoly3d(Doc, False, 0, 0, 10, 100, 0, 10)
        Dim B As ObjectId = AddPoly3d(Doc, False, 0, 0, 12, 100, 0, 12)
        HostIOFeed(H(A) & " 50,0", "Figure", H(B) & " 50,0")
        FigCmdUtils.Difference()
        Assert.Contains("2.0", Out())
        ' A 3D polyline at 25 through (5000,5020), 45 degrees along FB's arc and (5060,5065) against FB graded (20, 22, 27, 30),
        ' which is 21, 24.5 and 29.1 there.
        Doc = TestHost.NewDrawing()
        A = AddPoly3d(Doc, False, 5000, 5020, 25, 5007.3223, 5057.6777, 25, 5060, 5065, 25)
        B = GradedFeature(Doc, False, {5000, 5000, 5000, 5040, 5025, 5065, 5075, 5065}, 1, -Math.Tan(Math.PI / 8), {20, 22, 27, 30})
        HostIOFeed(H(A) & " 5000,5020", "Figure", H(B) & " 5000,5020")
        FigCmdUtils.Difference()
        Assert.Contains("Deviation 0.000 Minimum, 0.000 Maximum, 0.000 Average, 0.000 Median", Out())
        Assert.Contains("Elevation 21.000 Minimum, 29.100 Maximum, 24.933 Average, 25.000 Median", Out())
        Assert.Contains("VertDiffs 0.500 Minimum, 4.100 Maximum, 2.867 Average, 4.000 Median", Out())
    End Sub


    Friend Shared Sub AddCogo(ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal Desc As String)
        Using T As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
            Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument.CogoPoints.Add(New Point3d(X, Y, Z), Desc, False)
            T.Commit()
        End Using
    End Sub

    ' FFV: a 3D polyline followed from its first to its third vertex finds three points to hand to the running command.
    <Fact>
    Public Sub FollowFindsVertices()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly3d(Doc, False, 0, 0, 1, 10, 0, 2, 10, 10, 3, 20, 10, 4)
        HostIOFeed(H(Oid), "0,0", "10,10")
        FigCmdUtils.Follow()
        Assert.Contains("Object (3) Total Points.", Out())
    End Sub

    ' FigGrdElv Elevations: a 3D polyline graded from 100 at its start to 110 at its end gets 105 at its midpoint vertex (off the origin, which the picks take for no point).
    <Fact>
    Public Sub GradeByElevations()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly3d(Doc, False, 10, 0, 0, 60, 0, 0, 110, 0, 0)
        HostIOFeed(H(Oid), "Elevations", "", "", "100", "110")
        FigCmdUtils.Grade()
        Assert.Equal({100.0, 105.0, 110.0}, Verts3d(Doc, Oid).Select(Function(P) Math.Round(P.Z, 6)).ToArray())
    End Sub

    ' FigGrdElv proJect: 10,0 -> 0,5 -> 20,0 projected on the line from 10,0 at 100 to 20,0 at 110: the middle vertex's foot, 0,0,
    ' lies 10 before the start, so it takes 100 - 10 * 10 / 10 = 90.
    <Fact>
    Public Sub GradeByProjection()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly3d(Doc, False, 10, 0, 0, 0, 5, 0, 20, 0, 0)
        HostIOFeed(H(Oid), "proJect", "", "", "100", "110")
        FigCmdUtils.Grade()
        Assert.Equal({100.0, 90.0, 110.0}, Verts3d(Doc, Oid).Select(Function(P) Math.Round(P.Z, 6)).ToArray())
    End Sub

    ' FigGrdElv Elevations on a feature line 100,100 → 130,100 → 130,140 → 180,140 at 0, from its beginning at 100 to its end at 112: legs 30, 40, 50 of 120 give 100, 103, 107, 112.
    <Fact>
    Public Sub GradeFeatureLineByElevations()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Fid As ObjectId
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Fid = Autodesk.Civil.DatabaseServices.FeatureLine.Create("Edge", AddPoly3d(Doc, False, 100, 100, 0, 130, 100, 0, 130, 140, 0, 180, 140, 0))
            T.Commit()
        End Using
        HostIOFeed(H(Fid), "Elevations", "", "", "100", "112")
        FigCmdUtils.Grade()
        Dim Pts As Point3dCollection = AllOf(Of Autodesk.Civil.DatabaseServices.FeatureLine)(Doc).Single().GetPoints(Autodesk.Civil.FeatureLinePointType.AllPoints)
        Assert.Equal({100.0, 103.0, 107.0, 112.0}, Pts.Cast(Of Point3d)().Select(Function(P) Math.Round(P.Z, 6)))
        ' An arc whose ends differ in elevation counts its plan length: 0,0 → 20,0 → (quarter arc of radius 20, bulge tan(pi/8), 10pi long) → 40,20 → 40,50
        ' at 10, 10, 14, 16, from 100 to 120: of 20 + 10pi + 30 = 81.4159, 20 give 100 + 20 * 20 / 81.4159 = 104.9130 and 51.4159 give 112.6304.
        Doc = TestHost.NewDrawing()
        Fid = GradedFeature(Doc, False, {0, 0, 20, 0, 40, 20, 40, 50}, 1, Math.Tan(Math.PI / 8), {10, 10, 14, 16})
        HostIOFeed(H(Fid), "Elevations", "", "", "100", "120")
        FigCmdUtils.Grade()
        Pts = AllOf(Of Autodesk.Civil.DatabaseServices.FeatureLine)(Doc).Single().GetPoints(Autodesk.Civil.FeatureLinePointType.AllPoints)
        Assert.Equal({100.0, 104.913, 112.6304, 120.0}, Pts.Cast(Of Point3d)().Select(Function(P) Math.Round(P.Z, 4)))
    End Sub

    ' FigVtxIns Picked: a vertex is inserted at 5,0 after the first vertex.
    <Fact>
    Public Sub InsertPickedVertex()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly(Doc, False, 0, 0, 10, 0, 10, 10)
        HostIOFeed(H(Oid), "Picked", "5,0", "0,0", "")
        FigCmdUtils.Insert()
        Assert.Equal({New Point2d(0, 0), New Point2d(5, 0), New Point2d(10, 0), New Point2d(10, 10)}, Verts(Doc, Oid))
    End Sub

    ' FigVtxIns on 3D polylines: Relative 20 after the start of 0,0,0 → 80,0,40 inserts 20,0,10 (the slope's z, as Distance gives);
    ' Surfaces on 0,10,0 → 80,10,40 over a surface at z 30 inserts where the leg meets it, 60,10,30.
    ' On the feature line FB (north 40, a right quarter arc of radius 25 about 5025,5040, east 50) at 20, 22, 27, 30, distances run
    ' along its base curve, whose arc is 18 chords of 5 degrees, 50 sin 2.5° each, 39.2574 in all: Distance 30 gives 5000,5030 at
    ' 20 + 2 * 30 / 40 = 21.5; 100 gives 20.7426 past 5025,5065, 5045.7426,5065 at 27 + 3 * 20.7426 / 50 = 28.2446; Relative 20 after
    ' 5025,5065 gives 5045,5065 at 27 + 3 * 20 / 50 = 28.2.
    <Fact>
    Public Sub Insert3dPolylineAndFeatureLine()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Sur As ObjectId = AddPlaneTin(Doc, 30, 0, 0)
        Dim A As ObjectId = AddPoly3d(Doc, False, 0, 0, 0, 80, 0, 40), B As ObjectId = AddPoly3d(Doc, False, 0, 10, 0, 80, 10, 40)
        HostIOFeed(H(A), "Relative", "0,0,0", "20", "")
        FigCmdUtils.Insert()
        HostIOFeed(H(B), "Surfaces", H(Sur))
        FigCmdUtils.Insert()
        Assert.Equal({New Point3d(0, 0, 0), New Point3d(20, 0, 10), New Point3d(80, 0, 40)}, Verts3d(Doc, A).Select(Function(P) R(P)))
        Assert.Equal({New Point3d(0, 10, 0), New Point3d(60, 10, 30), New Point3d(80, 10, 40)}, Verts3d(Doc, B).Select(Function(P) R(P)))
        Dim Fb As ObjectId = GradedFeature(Doc, False, {5000, 5000, 5000, 5040, 5025, 5065, 5075, 5065}, 1, -Math.Tan(Math.PI / 8), {20, 22, 27, 30})
        HostIOFeed(H(Fb), "Distance", "30", "100", "")
        FigCmdUtils.Insert()
        HostIOFeed(H(Fb), "Relative", "5025,5065", "20", "")
        FigCmdUtils.Insert()
        Assert.Equal({New Point3d(5000, 5000, 20), New Point3d(5000, 5030, 21.5), New Point3d(5000, 5040, 22), New Point3d(5025, 5065, 27), New Point3d(5045, 5065, 28.2),
                      New Point3d(5045.7426, 5065, 28.2446), New Point3d(5075, 5065, 30)},
                     AllOf(Of Autodesk.Civil.DatabaseServices.FeatureLine)(Doc).Single().GetPoints(Autodesk.Civil.FeatureLinePointType.AllPoints).Cast(Of Point3d)().Select(Function(P) R(P)))
    End Sub

    ' FigVtxLin: the collinear middle vertex of 0,0 → 5,0 → 10,0 → 10,10 is removed.
    <Fact>
    Public Sub LinearRemovesCollinear()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly(Doc, False, 0, 0, 5, 0, 10, 0, 10, 10)
        HostIOFeed(H(Oid), "0.05")
        FigCmdUtils.Linear()
        Assert.Equal({New Point2d(0, 0), New Point2d(10, 0), New Point2d(10, 10)}, Verts(Doc, Oid))
    End Sub

    ' FigDrwOfs: a 3D polyline offset 5 horizontally and 1 down on the Normal side gives one new curve 5 away, 1 lower.
    <Fact>
    Public Sub OffsetsDrawn()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly3d(Doc, False, 0, 0, 10, 100, 0, 10)
        HostIOFeed(H(Oid), "5", "-1", "Normal")
        FigCmdUtils.Offsets()
        Dim News = AllOf(Of Curve)(Doc).Where(Function(C) C.ObjectId <> Oid).ToList()
        Assert.Single(News)
        Assert.Equal(5.0, Math.Abs(Math.Round(News(0).StartPoint.Y, 6)))
        Assert.Equal(9.0, Math.Round(News(0).StartPoint.Z, 6))
    End Sub

    ' FigDrwOfs on feature lines, 5 across and 1 up. (a) 0,0,10 → 100,0,12 → 100,60,15, Normal (right side): 0,-5 → 105,-5 →
    ' 105,60; each vertex takes the source vertex whose plan distance is nearest 5, plus 1: 0,0 (5) 11, 100,0 (√50) 13, 100,60 (5)
    ' 16. (b) From a polyline at 10, 0,0 → 20,0, arc bulge tan 22.5° (centre 20,20 R 20) → 40,20 → 40,50, Both: R 25 gives
    ' 0,-5 → 20,-5 → 45,20 → 45,50, R 15 gives 0,5 → 20,5 → 35,20 → 35,50, both keeping the quarter arc (0.4142), all at 11,
    ' the tangent joins exact. (c) Closed 700,100,40 → 760,100,41 → 760,140,42, quarter arc (centre 740,140 R 20) → 740,160,43
    ' → 700,160,44, 3 across and 0.5 up, Both: outer 697,97 → 763,97 → 763,140, arc R 23 → 740,163 → 697,163, inner 703,103 →
    ' 757,103 → 757,140, arc R 17 → 740,157 → 703,157; nearest source vertex at 3 (or 3√2 at the corners) gives 40.5 … 44.5;
    ' each closes on its start at 40.5 (the start repeated last), so it reads closed.
    <Fact>
    Public Sub OffsetsDrawnFromFeatureLines()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Fid As ObjectId = AddFeature(AddPoly3d(Doc, False, 0, 0, 10, 100, 0, 12, 100, 60, 15))
        HostIOFeed(H(Fid), "5", "1", "Normal")
        FigCmdUtils.Offsets()
        Dim Fl = AllOf(Of Autodesk.Civil.DatabaseServices.FeatureLine)(Doc).Single(Function(F) F.ObjectId <> Fid)
        Assert.Equal({New Point3d(0, -5, 11), New Point3d(105, -5, 13), New Point3d(105, 60, 16)}, Fl.GetPoints(Autodesk.Civil.FeatureLinePointType.AllPoints).Cast(Of Point3d)().Select(Function(P) R(P)))
        Fid = GradedFeature(Doc, False, {0, 0, 20, 0, 40, 20, 40, 50}, 1, Math.Tan(Math.PI / 8), {10, 10, 10, 10})
        Dim Old = AllOf(Of Autodesk.Civil.DatabaseServices.FeatureLine)(Doc).Select(Function(F) F.ObjectId).ToList()
        HostIOFeed(H(Fid), "5", "1", "Both")
        FigCmdUtils.Offsets()
        Dim News = AllOf(Of Autodesk.Civil.DatabaseServices.FeatureLine)(Doc).Where(Function(F) Not Old.Contains(F.ObjectId)).ToList()
        Assert.Equal({New Point3d(0, -5, 11), New Point3d(20, -5, 11), New Point3d(45, 20, 11), New Point3d(45, 50, 11)}, News(0).GetPoints(Autodesk.Civil.FeatureLinePointType.AllPoints).Cast(Of Point3d)().Select(Function(P) R(P, 9)))
        Assert.Equal({New Point3d(0, 5, 11), New Point3d(20, 5, 11), New Point3d(35, 20, 11), New Point3d(35, 50, 11)}, News(1).GetPoints(Autodesk.Civil.FeatureLinePointType.AllPoints).Cast(Of Point3d)().Select(Function(P) R(P, 9)))
        Assert.All(News, Sub(F) Assert.Equal({0, Math.Round(Math.Tan(Math.PI / 8), 9), 0}, {0, 1, 2}.Select(Function(I) Math.Round(F.GetBulge(I), 9))))
        Fid = GradedFeature(Doc, True, {700, 100, 760, 100, 760, 140, 740, 160, 700, 160}, 2, Math.Tan(Math.PI / 8), {40, 41, 42, 43, 44, 40})
        Old = AllOf(Of Autodesk.Civil.DatabaseServices.FeatureLine)(Doc).Select(Function(F) F.ObjectId).ToList()
        HostIOFeed(H(Fid), "3", "0.5", "Both")
        FigCmdUtils.Offsets()
        News = AllOf(Of Autodesk.Civil.DatabaseServices.FeatureLine)(Doc).Where(Function(F) Not Old.Contains(F.ObjectId)).ToList()
        Assert.Equal({New Point3d(697, 97, 40.5), New Point3d(763, 97, 41.5), New Point3d(763, 140, 42.5), New Point3d(740, 163, 43.5), New Point3d(697, 163, 44.5), New Point3d(697, 97, 40.5)}, News(0).GetPoints(Autodesk.Civil.FeatureLinePointType.AllPoints).Cast(Of Point3d)().Select(Function(P) R(P, 9)))
        Assert.Equal({New Point3d(703, 103, 40.5), New Point3d(757, 103, 41.5), New Point3d(757, 140, 42.5), New Point3d(740, 157, 43.5), New Point3d(703, 157, 44.5), New Point3d(703, 103, 40.5)}, News(1).GetPoints(Autodesk.Civil.FeatureLinePointType.AllPoints).Cast(Of Point3d)().Select(Function(P) R(P, 9)))
        Assert.All(News, Sub(F) Assert.Equal({0, 0, Math.Round(Math.Tan(Math.PI / 8), 9), 0, 0}, {0, 1, 2, 3, 4}.Select(Function(I) Math.Round(F.GetBulge(I), 9))))
        Assert.All(News, Sub(F) Assert.True(F.Closed))
    End Sub

    ' A feature line "FA" along the polyline through the X,Y pairs, the segment from vertex BlgIdx an arc of the bulge given, its
    ' points (a closed line's start repeated last) at the elevations given, in the site given, if any.
    Friend Shared Function GradedFeature(ByVal Doc As Document, ByVal Closed As Boolean, ByVal XY As Double(), ByVal BlgIdx As Integer, ByVal Bulge As Double, ByVal Elv As Double(), Optional ByVal SitOid As ObjectId = Nothing) As ObjectId
        Dim PlyOid As ObjectId = AddPoly(Doc, Closed, XY)
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
            CType(Tr.GetObject(PlyOid, OpenMode.ForWrite), Polyline).SetBulgeAt(BlgIdx, Bulge)
            GradedFeature = Autodesk.Civil.DatabaseServices.FeatureLine.Create("FA", PlyOid, SitOid)
            Dim FeaObj As Autodesk.Civil.DatabaseServices.FeatureLine = Tr.GetObject(GradedFeature, OpenMode.ForWrite)
            For Idx As Integer = 0 To Elv.Length - 1
                FeaObj.SetPointElevation(Idx, Elv(Idx))
            Next
            Tr.Commit()
        End Using
    End Function

    Private Shared Function AddFeature(ByVal Oid As ObjectId) As ObjectId
        Using T As Transaction = Oid.Database.TransactionManager.StartTransaction()
            AddFeature = Autodesk.Civil.DatabaseServices.FeatureLine.Create("Edge", Oid)
            T.Commit()
        End Using
    End Function

    ' FigChgOrg: a closed square re-origined at 10,10 starts there.
    <Fact>
    Public Sub OriginMoved()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly(Doc, True, 0, 0, 10, 0, 10, 10, 0, 10)
        HostIOFeed(H(Oid) & " 5,0", "10,10")
        FigCmdUtils.Origin()
        Assert.Equal(New Point2d(10, 10), Verts(Doc, Oid)(0))
        Assert.Equal(4, Verts(Doc, Oid).Length)
    End Sub

    ' FigChgOrg on a closed 3D polyline 0,0,2 → 20,0,4 → 20,10,6 → 0,10,8, origin at 20,10,6: the same 4 vertices from there.
    <Fact>
    Public Sub OriginMoved3dPolyline()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly3d(Doc, True, 0, 0, 2, 20, 0, 4, 20, 10, 6, 0, 10, 8)
        HostIOFeed(H(Oid) & " 10,0", "20,10,6")
        FigCmdUtils.Origin()
        Assert.Equal({New Point3d(20, 10, 6), New Point3d(0, 10, 8), New Point3d(0, 0, 2), New Point3d(20, 0, 4)}, Verts3d(Doc, Oid))
    End Sub

    ' FigDatOut List: the vertex rows (station, northing, easting, elevation) of a 3D polyline are listed; the end vertex is read as it is (z 8.25), its station is the 3D length (50.0056).
    ' Each column is its header or its longest value (station 50.0056246836293, 16), whichever is longer, plus 2: no header is cut.
    <Fact>
    Public Sub OutputListsVertices()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly3d(Doc, False, 0, 0, 7.5, 30, 40, 8.25)
        HostIOFeed(H(Oid), "List")
        FigCmdUtils.Output()
        Assert.Matches("\s50\.0056\d* +40 +30 +8\.25 ", Out())
        Assert.Contains("Name  Station           Northing  Easting  Elevation  Radius  " & vbLf, Out())
    End Sub

    ' FigPntRep: L 0,0 80,0 80,60, offsets 0..5: 40,2 and 40,-2.5 and 83,30 (the last two outside the figure's extents) are
    ' reported and joined to 40,0 / 40,0 / 80,30; 40,30 (40 off) is not. A multiline selected with it is no curve and is
    ' passed over.
    <Fact>
    Public Sub PointReportNearFigure()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Mln As New Mline()
        Mln.AppendSegment(New Point3d(0, 1, 0)) : Mln.AppendSegment(New Point3d(80, 1, 0))
        Dim Mid As ObjectId = CurvesTests.AddEnt(Doc, Mln)
        Dim Oid As ObjectId = AddPoly(Doc, False, 0, 0, 80, 0, 80, 60)
        AddCogo(40, 2, 0, "X") : AddCogo(40, -2.5, 0, "X") : AddCogo(83, 30, 0, "X") : AddCogo(40, 30, 0, "Y")
        HostIOFeed(H(Mid) & " " & H(Oid), "All", "0", "5", "Yes")
        FigCmdUtils.PointReport()
        Assert.Equal({New Point3d(40, 0, 0), New Point3d(40, 0, 0), New Point3d(80, 30, 0)}, AllOf(Of Line)(Doc).Select(Function(L) R(L.EndPoint)))
    End Sub

    ' FigRemArc: the quarter arc 0,0 (bulge 0.4142) → 20,20 (centre 0,20, R 20) at middle ordinate 0.2 becomes 6 chords of 15° (middle ordinate 20·(1 − cos 7.5°) = 0.17; 5 would give 0.25): 7 vertices, the second at 20·sin 15°, 20 − 20·cos 15°.
    <Fact>
    Public Sub RemoveArcsToChords()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Spc As BlockTableRecord = CType(T.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database), OpenMode.ForWrite), BlockTableRecord)
            Dim Pln As New Polyline()
            Pln.AddVertexAt(0, New Point2d(0, 0), 0.4142, 0, 0)
            Pln.AddVertexAt(1, New Point2d(20, 20), 0, 0, 0)
            Oid = Spc.AppendEntity(Pln) : T.AddNewlyCreatedDBObject(Pln, True) : T.Commit()
        End Using
        HostIOFeed(H(Oid), "0.2")
        FigCmdUtils.RemoveArcs()
        Dim V As Point2d() = Verts(Doc, Oid)
        Assert.Equal(7, V.Length)
        Assert.Equal(New Point2d(5.18, 0.68), New Point2d(Math.Round(V(1).X, 2), Math.Round(V(1).Y, 2)))
        Assert.All(Enumerable.Range(0, V.Length), Sub(I) Assert.Equal(0.0, AllOf(Of Polyline)(Doc)(0).GetBulgeAt(I)))
    End Sub

    ' FigRemArc: the half circle 0,1000 (bulge 1, counterclockwise) → 10,1000 (centre on the chord's middle 5,1000, R 5) at
    ' middle ordinate 0.2 becomes 6 chords of 30° (5·(1 − cos 15°) = 0.17; 5 of 36° would give 0.24), bowing south of the chord:
    ' 7 vertices, the middle one at 5,995.
    <Fact>
    Public Sub RemoveArcsHalfCircle()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Pln As New Polyline()
        Pln.AddVertexAt(0, New Point2d(0, 1000), 1, 0, 0)
        Pln.AddVertexAt(1, New Point2d(10, 1000), 0, 0, 0)
        Dim Oid As ObjectId = CurvesTests.AddEnt(Doc, Pln)
        HostIOFeed(H(Oid), "0.2")
        FigCmdUtils.RemoveArcs()
        Dim V As Point2d() = Verts(Doc, Oid)
        Assert.Equal(7, V.Length)
        Assert.Equal(New Point2d(5, 995), New Point2d(Math.Round(V(3).X, 6), Math.Round(V(3).Y, 6)))
    End Sub

    ' FigSclOpt Length: a 10 long polyline scaled from 0,0 to length 25 ends at 25,0.
    <Fact>
    Public Sub ScaleToLength()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly(Doc, False, 0, 0, 10, 0)
        HostIOFeed(H(Oid) & " 5,0", "0,0", "Length", "25")
        FigCmdUtils.Scale()
        Assert.Equal(New Point2d(25, 0), Verts(Doc, Oid)(1))
    End Sub

    ' FigSetClk clockWise: a counterclockwise square comes back clockwise.
    <Fact>
    Public Sub SetClockwise()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly(Doc, True, 0, 0, 10, 0, 10, 10, 0, 10)
        HostIOFeed(H(Oid), "clockWise")
        FigCmdUtils.SetClkWise()
        Dim V As Point2d() = Verts(Doc, Oid)
        Dim Sum As Double = 0
        For I As Integer = 0 To V.Length - 1
            Dim J As Integer = (I + 1) Mod V.Length
            Sum += V(I).X * V(J).Y - V(J).X * V(I).Y
        Next
        Assert.True(Sum < 0)
    End Sub

    ' FigSegAdj Distance picked on the first vertex of 0,0,0 → 4,0,3 → 10,0,3: the first vertex moves; the segment (4 in plan,
    ' 3 up, 5 long) keeps its bearing and grade at 3D length 10, so from 4,0,3 it runs 8 back in plan and 6 down: -4,0,-3.
    <Fact>
    Public Sub SegmentDistanceAtFirstVertex()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly3d(Doc, False, 0, 0, 0, 4, 0, 3, 10, 0, 3)
        HostIOFeed(H(Oid) & " 0,0", "Distance", "10")
        FigCmdUtils.Segment()
        Assert.Equal({New Point3d(-4, 0, -3), New Point3d(4, 0, 3), New Point3d(10, 0, 3)}, Verts3d(Doc, Oid).Select(Function(P) R(P)))
    End Sub

    ' FigSegAdj Elevation: the last segment 10,0,10 → 20,0,12 (grade 0.2) extended along its grade to elevation 14 ends at 30,0,14.
    <Fact>
    Public Sub SegmentEndElevation()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly3d(Doc, False, 0, 0, 10, 10, 0, 10, 20, 0, 12)
        HostIOFeed(H(Oid) & " 18,0", "Elevation", "14")
        FigCmdUtils.Segment()
        Assert.Equal(New Point3d(30, 0, 14), R(Verts3d(Doc, Oid).Last))
    End Sub

    ' FigSelCmd Length: of a 5 and a 50 long polyline, limits 10..100 keep only the long one.
    <Fact>
    Public Sub SelectByLength()
        Dim Doc As Document = TestHost.NewDrawing()
        AddPoly(Doc, False, 0, 0, 5, 0)
        Dim Lng As ObjectId = AddPoly(Doc, False, 0, 10, 50, 10)
        HostIOFeed("ALL", "Length", "10", "100")
        FigCmdUtils.SelectBy()
        Assert.Equal({Lng}, Doc.Editor.SelectImplied().Value.GetObjectIds())
    End Sub

    ' FigSnpPts Grade Yes: 0,0 20,0 40,0 60,0 at z 0, points 0.2,0.1,10 and 59.9,-0.2,16, tolerance 0.5: the ends snap onto
    ' them, the middles are graded by distance along the figure (19.8003 and 39.8003 of 59.7013): z 11.9899 and 13.9999.
    <Fact>
    Public Sub SnapToPoints()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly3d(Doc, False, 0, 0, 0, 20, 0, 0, 40, 0, 0, 60, 0, 0)
        AddCogo(0.2, 0.1, 10, "P") : AddCogo(59.9, -0.2, 16, "P")
        HostIOFeed(H(Oid), "0.5", "Yes")
        FigCmdUtils.Snap()
        Assert.Equal({New Point3d(0.2, 0.1, 10), New Point3d(20, 0, 11.9899), New Point3d(40, 0, 13.9999), New Point3d(59.9, -0.2, 16)}, Verts3d(Doc, Oid).Select(Function(P) R(P)))
    End Sub

    ' FigExtInf Report: the longest segment of a 3-4-5 polyline is reported.
    <Fact>
    Public Sub StatisticsReport()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly(Doc, False, 0, 0, 3, 0, 3, 4, 10, 4)
        HostIOFeed(H(Oid), "Report", "List")
        FigCmdUtils.Statistics()
        Assert.Contains("7", Out())
    End Sub

    ' FigSegStr: the vertices between 0,0 and 20,0 are put on the straight line between them.
    <Fact>
    Public Sub StraightenBetween()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly(Doc, False, 0, 0, 10, 3, 20, 0, 20, 10)
        HostIOFeed(H(Oid), "0,0", "20,0")
        FigCmdUtils.Straighten()
        Assert.Equal(0.0, Math.Round(Verts(Doc, Oid)(1).Y, 6))
    End Sub

    ' FigDrwTrv: from 0,0, North 100, East 50: a figure 0,0 → 0,100 → 50,100.
    <Fact>
    Public Sub TraverseDraws()
        Dim Doc As Document = TestHost.NewDrawing()
        HostIOFeed("0,0", "North", "100", "East", "50", "")
        FigCmdUtils.Traverse()
        Dim C As Curve = AllOf(Of Curve)(Doc).Single()
        Assert.Equal(New Point3d(50, 100, 0), R(C.EndPoint))
    End Sub

    ' FigVtxEdt: the vertex at 10,0 moved to 12,1 with elevation 7.
    <Fact>
    Public Sub VertexEditMovesVertex()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly3d(Doc, False, 0, 0, 0, 10, 0, 0, 20, 0, 0)
        HostIOFeed(H(Oid) & " 10,0", "10,0", "12,1", "7", "")
        FigCmdUtils.VertexEdit()
        Assert.Equal(New Point3d(12, 1, 7), Verts3d(Doc, Oid)(1))
    End Sub

    ' FigDrwMir: a polyline mirrored about the Y axis, source kept: a copy at -10,0.
    <Fact>
    Public Sub MirrorCopy()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly(Doc, False, 0, 0, 10, 0)
        HostIOFeed(H(Oid), "0,0", "0,10", "No")
        FigCmdUtils.Mirror()
        Dim Cs As List(Of Polyline) = AllOf(Of Polyline)(Doc)
        Assert.Equal(2, Cs.Count)
        Assert.Contains(Cs, Function(P) R(P.EndPoint) = New Point3d(-10, 0, 0))
    End Sub

    ' FigMrkOpt Ends: the two ends of a polyline are marked.
    <Fact>
    Public Sub MarkEnds()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly(Doc, False, 0, 0, 10, 0, 20, 5)
        HostIOFeed(H(Oid), "Ends")
        FigCmdUtils.Mark()
        Assert.Contains("2", Out())
    End Sub

    ' FigVtxWed: vertices closer than 1 to the last kept one are weeded.
    <Fact>
    Public Sub WeedClose()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly(Doc, False, 0, 0, 0.5, 0, 10, 0, 10.2, 0.1, 20, 0)
        HostIOFeed(H(Oid), "1")
        FigCmdUtils.Weed()
        Assert.Equal(3, Verts(Doc, Oid).Length)
    End Sub


    ' FigResArc: 30,-30, then 11 points 9° apart on the arc centre 50,0 R 20 from 180° to 90°, then 90,20: the run becomes one
    ' clockwise quarter arc, 30,-30 → 30,0 (bulge -tan 22.5°) → 50,20 → 90,20.
    <Fact>
    Public Sub RestoreArcsFromDenseVertices()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim XY As New List(Of Double)({30, -30})
        For A As Integer = 180 To 90 Step -9
            XY.Add(50 + 20 * Math.Cos(A * Math.PI / 180)) : XY.Add(20 * Math.Sin(A * Math.PI / 180))
        Next
        XY.Add(90) : XY.Add(20)
        Dim Oid As ObjectId = AddPoly(Doc, False, XY.ToArray())
        HostIOFeed(H(Oid))
        FigCmdUtils.RestoreArcs()
        Dim Pl As Polyline = AllOf(Of Polyline)(Doc)(0)
        Assert.Equal({New Point2d(30, -30), New Point2d(30, 0), New Point2d(50, 20), New Point2d(90, 20)}, Verts(Doc, Oid).Select(Function(P) New Point2d(Math.Round(P.X, 6), Math.Round(P.Y, 6))))
        Assert.Equal({0, -0.4142, 0, 0}, Enumerable.Range(0, 4).Select(Function(I) Math.Round(Pl.GetBulgeAt(I), 4)))
    End Sub

    ' FigResArc on a closed 3D polyline: 0,0 → 40,0, then 9 points 10° apart on the arc centre 40,10 R 10 from -80° to 0°
    ' (ending at 50,10), then 50,40 → 0,40: the run becomes one counter-clockwise quarter arc (bulge tan 22.5°), and the figure
    ' stays closed on five vertices, 0,0 → 40,0 → 50,10 → 50,40 → 0,40, with no repeated start.
    <Fact>
    Public Sub RestoreArcsOnClosedFigure()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim XYZ As New List(Of Double)({0, 0, 0, 40, 0, 0})
        For A As Integer = -80 To 0 Step 10
            XYZ.AddRange({40 + 10 * Math.Cos(A * Math.PI / 180), 10 + 10 * Math.Sin(A * Math.PI / 180), 0})
        Next
        XYZ.AddRange({50, 40, 0, 0, 40, 0})
        Dim Oid As ObjectId = AddPoly3d(Doc, True, XYZ.ToArray())
        HostIOFeed(H(Oid))
        FigCmdUtils.RestoreArcs()
        Assert.Equal({New Point3d(0, 0, 0), New Point3d(40, 0, 0), New Point3d(50, 10, 0), New Point3d(50, 40, 0), New Point3d(0, 40, 0)}, Verts3d(Doc, Oid).Select(Function(P) R(P)))
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Pl As Polyline3d = CType(T.GetObject(Oid, OpenMode.ForRead), Polyline3d)
            Assert.True(Pl.Closed)
            Assert.Equal(0.4142, Math.Round(GenFigures.GetData(Pl)(1).Bulge, 4))
            T.Commit()
        End Using
    End Sub

    ' FigResArc then FigClsOpt Building on an open 3D polyline: 0,0 → 40,0, 9 points 10° apart on the arc centre 40,10 R 10 from
    ' -80° to 0°, then 50,40. The arc becomes one bulge on 40,0 (tan 22.5°); the corner closing the building is where the
    ' perpendiculars at 0,0 (x = 0) and at 50,40 (y = 40) meet, 0,40, a vertex without bulge data. Reading it back gives five
    ' vertices, bulges 0, 0.4142, 0, 0, 0.
    <Fact>
    Public Sub CloseBuildingKeepsRestoredArcReadable()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim XYZ As New List(Of Double)({0, 0, 0, 40, 0, 0})
        For A As Integer = -80 To 0 Step 10
            XYZ.AddRange({40 + 10 * Math.Cos(A * Math.PI / 180), 10 + 10 * Math.Sin(A * Math.PI / 180), 0})
        Next
        XYZ.AddRange({50, 40, 0})
        Dim Oid As ObjectId = AddPoly3d(Doc, False, XYZ.ToArray())
        HostIOFeed(H(Oid))
        FigCmdUtils.RestoreArcs()
        HostIOFeed(H(Oid), "Building")
        FigCmdUtils.Close()
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Vs As List(Of Vertex3d) = GenFigures.GetData(CType(T.GetObject(Oid, OpenMode.ForRead), Polyline3d))
            Assert.Equal({New Point3d(0, 0, 0), New Point3d(40, 0, 0), New Point3d(50, 10, 0), New Point3d(50, 40, 0), New Point3d(0, 40, 0)}, Vs.Select(Function(V) R(V.Point)))
            Assert.Equal({0, 0.4142, 0, 0, 0}, Vs.Select(Function(V) Math.Round(V.Bulge, 4)))
            T.Commit()
        End Using
    End Sub

    ' FigResArc then FigVtxDen 20 on an open 3D polyline: 0,0 → 40,0, 9 points 10° apart on the arc centre 40,10 R 10 from
    ' -80° to 0°, then 50,30. The arc becomes one bulge on 40,0; densifying rebuilds the figure from points, straight chords
    ' (40, √200 = 14.14, 20 long: 2, 1 and 1 steps of 20), so 0,0 → 20,0 → 40,0 → 50,10 → 50,30, every bulge 0.
    <Fact>
    Public Sub DensifyDropsRestoredArcs()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim XYZ As New List(Of Double)({0, 0, 0, 40, 0, 0})
        For A As Integer = -80 To 0 Step 10
            XYZ.AddRange({40 + 10 * Math.Cos(A * Math.PI / 180), 10 + 10 * Math.Sin(A * Math.PI / 180), 0})
        Next
        XYZ.AddRange({50, 30, 0})
        Dim Oid As ObjectId = AddPoly3d(Doc, False, XYZ.ToArray())
        HostIOFeed(H(Oid))
        FigCmdUtils.RestoreArcs()
        HostIOFeed(H(Oid), "20")
        FigCmdUtils.Densify()
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Vs As List(Of Vertex3d) = GenFigures.GetData(CType(T.GetObject(Oid, OpenMode.ForRead), Polyline3d))
            Assert.Equal({New Point3d(0, 0, 0), New Point3d(20, 0, 0), New Point3d(40, 0, 0), New Point3d(50, 10, 0), New Point3d(50, 30, 0)}, Vs.Select(Function(V) R(V.Point)))
            Assert.All(Vs, Sub(V) Assert.Equal(0.0, V.Bulge))
            T.Commit()
        End Using
    End Sub

    ' FigResArc on closed polylines whose start lies inside a dense run. (a) 0,0 → 60,0, 9 points 11.25° apart on the arc centre
    ' 50,30 R 10 from 60,30 to 50,40, then 0,40, begun at the arc's 45° point: the run becomes one quarter arc (bulge tan 22.5°)
    ' on five vertices, area 60·40 − 50 (corner) + 50(π/2 − 1) (segment) = 2378.540. (b) 24 points R 10 about 100,100: two
    ' half circles (bulge 1), closed, area 100π = 314.159.
    <Fact>
    Public Sub RestoreArcsThroughStartOfClosedFigure()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Arc As New List(Of Double), Cir As New List(Of Double)
        For A As Integer = 0 To 8
            Arc.AddRange({50 + 10 * Math.Cos(A * Math.PI / 16), 30 + 10 * Math.Sin(A * Math.PI / 16)})
        Next
        For A As Integer = 0 To 23
            Cir.AddRange({100 + 10 * Math.Cos(A * Math.PI / 12), 100 + 10 * Math.Sin(A * Math.PI / 12)})
        Next
        Dim Oid As ObjectId = AddPoly(Doc, True, Arc.Skip(8).Concat({0, 40, 0, 0, 60, 0}).Concat(Arc.Take(8)).ToArray())
        Dim CirId As ObjectId = AddPoly(Doc, True, Cir.ToArray())
        HostIOFeed(H(Oid) & "," & H(CirId))
        FigCmdUtils.RestoreArcs()
        Dim Pl As Polyline = AllOf(Of Polyline)(Doc)(0), Ci As Polyline = AllOf(Of Polyline)(Doc)(1)
        Assert.Equal({New Point2d(0, 40), New Point2d(0, 0), New Point2d(60, 0), New Point2d(60, 30), New Point2d(50, 40)}, Verts(Doc, Oid).Select(Function(P) New Point2d(Math.Round(P.X, 6), Math.Round(P.Y, 6))))
        Assert.Equal({0, 0, 0, 0.4142, 0}, Enumerable.Range(0, 5).Select(Function(I) Math.Round(Pl.GetBulgeAt(I), 4)))
        Assert.Equal(2378.54, Math.Round(Pl.Area, 3))
        Assert.Equal({New Point2d(110, 100), New Point2d(90, 100)}, Verts(Doc, CirId).Select(Function(P) New Point2d(Math.Round(P.X, 6), Math.Round(P.Y, 6))))
        Assert.Equal({1.0, 1.0}, {Ci.GetBulgeAt(0), Ci.GetBulgeAt(1)}.Select(Function(B) Math.Round(B, 4)))
        Assert.True(Ci.Closed)
        Assert.Equal(314.159, Math.Round(Ci.Area, 3))
    End Sub

    ' FigPrjSur: from a base at elevation 100 along X over a flat surface at 90, the side picked at 50,20 with 10% slope projects down to the surface 100 away: 50,0,100 → 50,100,90.
    <Fact>
    Public Sub ProjectSlopeToSurface()
        Dim Doc As Document = TestHost.NewDrawing()
        AddPlaneTin(Doc, 90, 0, 0)
        Dim Oid As ObjectId = AddPoly3d(Doc, False, 0, 0, 100, 100, 0, 100)
        HostIOFeed(H(Oid), "10", "50,20", "*Cancel*")
        FigCmdUtils.Project()
        Dim Prj As Curve = AllOf(Of Autodesk.Civil.DatabaseServices.FeatureLine)(Doc).Single()
        Assert.Equal(New Point3d(50, 0, 100), R(Prj.StartPoint))
        Assert.Equal(New Point3d(50, 100, 90), R(Prj.EndPoint))
    End Sub

    ' FigDrwDay: a figure at 110 over a flat surface at 100, fill slope 25%: the daylight line lies 40 off the figure on the picked side, at 100, with a projection line from each vertex.
    ' Densify 5, FC graded (100, 102, 108, 110) over 90, side 0,60: the bisectors are 60 long (the pick's distance from the start), falling 15, so each
    ' point at Z meets 90 at 4 × (Z − 90) off the line: 33 points (0..40 by 5, the arc's chord ends every 5°, 70,30..70,60 by 5), e.g. 20,0,101 → 20,44;
    ' 61.2132,8.7868,105 (45°) → 60 towards 40,30; 70,45,109 → −6,45; a projection line from each of the 4 vertices, along its half-angle.
    <Fact>
    Public Sub DaylightToSurface()
        Dim Doc As Document = TestHost.NewDrawing()
        AddPlaneTin(Doc, 100, 0, 0)
        Dim Oid As ObjectId = AddPoly3d(Doc, False, 0, 50, 110, 100, 50, 110)
        HostIOFeed("Fill", "25", "Override", "None", H(Oid), "50,60")
        FigCmdUtils.Daylight()
        Dim Day As Curve = AllOf(Of Autodesk.Civil.DatabaseServices.FeatureLine)(Doc).Single()
        Assert.Equal(90.0, Math.Round(Day.StartPoint.Y, 4))
        Assert.Equal(100.0, Math.Round(Day.StartPoint.Z, 4))
        Assert.Equal(2, AllOf(Of Line)(Doc).Count)

        Doc = TestHost.NewDrawing()
        AddPlaneTin(Doc, 90, 0, 0)
        Oid = GradedFeature(Doc, False, {0, 0, 40, 0, 70, 30, 70, 60}, 1, Math.Tan(Math.PI / 8), {100, 102, 108, 110})
        Dim OldDen As Object = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "FigDrwDay", "DenVal", 0.0)
        Try
            HostIOFeed("Densify", "5", H(Oid), "0,60")
            FigCmdUtils.Daylight()
        Finally
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "FigDrwDay", "DenVal", OldDen)
        End Try
        Dim DayPts As Point3d() = AllOf(Of Autodesk.Civil.DatabaseServices.FeatureLine)(Doc).Single(Function(F) F.ObjectId <> Oid).GetPoints(Autodesk.Civil.FeatureLinePointType.AllPoints).Cast(Of Point3d)().Select(Function(P) R(P)).ToArray()
        Assert.Equal(33, DayPts.Length)
        For Each P As Point3d In {New Point3d(0, 40, 90), New Point3d(20, 44, 90), New Point3d(18.7868, 51.2132, 90), New Point3d(-6, 45, 90), New Point3d(-10, 60, 90)}
            Assert.Contains(P, DayPts)
        Next
        Assert.Equal({({New Point3d(0, 0, 100), New Point3d(0, 40, 90)}), ({New Point3d(40, 0, 102), New Point3d(38.9529, 47.9886, 90)}), ({New Point3d(70, 30, 108), New Point3d(-1.9829, 31.5707, 90)}), ({New Point3d(70, 60, 110), New Point3d(-10, 60, 90)})},
                     AllOf(Of Line)(Doc).OrderBy(Function(L) L.StartPoint.X).ThenBy(Function(L) L.StartPoint.Y).Select(Function(L) {R(L.StartPoint), R(L.EndPoint)}))

        ' A 20 % leg then a level one, Densify 1, fill 25 %, side 0,0: a point at Z casts 4 × (Z − 90) out, so the middle vertex 120 casts 120 along its bisector and the daylight runs in X from 0,60 to 212,34.
        Doc = TestHost.NewDrawing()
        AddPlaneTin(Doc, 90, 0, 0)
        Oid = AddPoly3d(Doc, False, 0, 100, 100, 100, 100, 120, 140, 130, 120)
        Try
            HostIOFeed("Fill", "25", "Densify", "1", H(Oid), "0,0")
            FigCmdUtils.Daylight()
        Finally
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "FigDrwDay", "DenVal", OldDen)
        End Try
        Assert.Equal(New Point3d(137.9473, -13.842, 90), R(AllOf(Of Line)(Doc).Single(Function(L) L.StartPoint = New Point3d(100, 100, 120)).EndPoint))
        DayPts = AllOf(Of Autodesk.Civil.DatabaseServices.FeatureLine)(Doc).Single().GetPoints(Autodesk.Civil.FeatureLinePointType.AllPoints).Cast(Of Point3d)().Select(Function(P) R(P)).ToArray()
        Assert.Equal({New Point3d(0, 60, 90), New Point3d(212, 34, 90)}, {DayPts.First(), DayPts.Last()})
        Assert.Equal(DayPts.OrderBy(Function(P) P.X), DayPts)

        ' A horseshoe 0,0 → 100,0 → 100,50 → 0,50 at 110, fill 25 %, side 0,-40: the daylight runs round it in figure order, not by distance from its start.
        Doc = TestHost.NewDrawing()
        AddPlaneTin(Doc, 100, 0, 0)
        Oid = AddPoly3d(Doc, False, 0, 0, 110, 100, 0, 110, 100, 50, 110, 0, 50, 110)
        HostIOFeed("Fill", "25", "Densify", "0", H(Oid), "0,-40")
        FigCmdUtils.Daylight()
        DayPts = AllOf(Of Autodesk.Civil.DatabaseServices.FeatureLine)(Doc).Single().GetPoints(Autodesk.Civil.FeatureLinePointType.AllPoints).Cast(Of Point3d)().Select(Function(P) R(P)).ToArray()
        Assert.Equal({New Point3d(0, -40, 100), New Point3d(128.2843, -28.2843, 100), New Point3d(128.2843, 78.2843, 100), New Point3d(0, 90, 100)}, DayPts)
    End Sub


    ''' <summary>Input whose lines are worked out when asked for, as a user reads the screen before typing (e.g. picks a tag the command just drew).</summary>
    Private Class LiveInput
        Inherits IO.TextReader
        Private ReadOnly Lines As Queue(Of Func(Of String))
        Public Sub New(ParamArray Lines As Func(Of String)())
            Me.Lines = New Queue(Of Func(Of String))(Lines)
        End Sub
        Public Overrides Function ReadLine() As String
            Return If(Lines.Count > 0, Lines.Dequeue()(), Nothing)
        End Function
    End Class

    ' FigVtxTag: the tag drawn at the second vertex (elevation 12) picked and set to 15: the vertex rises to 15 and the temporary tags are gone afterwards.
    <Fact>
    Public Sub TagEditSetsElevation()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly3d(Doc, False, 0, 0, 10, 10, 0, 12)
        Autodesk.StandIn.HostIO.Input = New LiveInput(Function() H(Oid),
                                                      Function() AllOf(Of MText)(Doc).Single(Function(M) Math.Round(M.Location.X, 3) = 10).Handle.ToString(),
                                                      Function() "15",
                                                      Function() "eXit")
        FigCmdUtils.TagEdit()
        Assert.Equal({10.0, 15.0}, Verts3d(Doc, Oid).Select(Function(P) Math.Round(P.Z, 6)).ToArray())
        Assert.Empty(AllOf(Of MText)(Doc))
    End Sub


    ' FigVtxFil polyline: the corner of 0,0 → 10,0 → 10,10 filleted with radius 2 becomes 8,0 → (quarter arc, bulge tan 22.5°) → 10,2.
    <Fact>
    Public Sub FilletPolylineCorner()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly(Doc, False, 0, 0, 10, 0, 10, 10)
        HostIOFeed(H(Oid), "2", "0.1")
        FigCmdUtils.Fillet()
        Dim V As Point2d() = Verts(Doc, Oid).Select(Function(P) New Point2d(Math.Round(P.X, 6), Math.Round(P.Y, 6))).ToArray()
        Assert.Equal({New Point2d(0, 0), New Point2d(8, 0), New Point2d(10, 2), New Point2d(10, 10)}, V)
        Assert.Equal(Math.Round(Math.Tan(Math.PI / 8), 6), Math.Round(AllOf(Of Polyline)(Doc)(0).GetBulgeAt(1), 6))
    End Sub

    ' FigVtxFil 3D polyline: the corner of 0,0 → 10,0 → 10,10 at elevation 5 is replaced by points on a radius-5 arc, middle ordinate 0.05: 6 chords of 15° (0.04; 5 of 18° would give 0.06), so 9 vertices; no helper lines or arcs are left.
    <Fact>
    Public Sub Fillet3dPolylineCorner()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly3d(Doc, False, 0, 0, 5, 10, 0, 5, 10, 10, 5)
        HostIOFeed(H(Oid), "5", "0.05")
        FigCmdUtils.Fillet()
        Dim V As Point3d() = Verts3d(Doc, Oid)
        Assert.Equal(9, V.Length)
        Assert.DoesNotContain(V, Function(P) R(P) = New Point3d(10, 0, 5))
        Assert.Contains(V, Function(P) R(P) = New Point3d(5, 0, 5))
        Assert.Contains(V, Function(P) R(P) = New Point3d(10, 5, 5))
        Dim Ctr As New Point3d(5, 5, 5)
        Assert.All(V.Where(Function(P) P.X > 5.0001 AndAlso P.Y < 4.9999), Sub(P) Assert.Equal(5.0, Math.Round(P.DistanceTo(Ctr), 6)))
        Assert.Empty(AllOf(Of Line)(Doc))
        Assert.Empty(AllOf(Of Arc)(Doc))
    End Sub


    ' FigDelLbl: of two general segment labels (from a drawing file, as the host's labelling made them), the one on the selected figure goes, the other stays.
    <Fact>
    Public Sub DeleteLabelsOfSelectedFigures()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim A As ObjectId = AddPoly(Doc, False, 0, 0, 10, 0)
        Dim B As ObjectId = AddPoly(Doc, False, 0, 5, 10, 5)
        Dim Fil As String = IO.Path.Combine(IO.Path.GetTempPath(), "fig_" & Guid.NewGuid().ToString("N") & ".dwg")
        Doc.Database.SaveAs(Fil, DwgVersion.Current)
        ' Two labels written into model space of the file: handle 100 on A, 101 on B.
        Dim Txt As String = IO.File.ReadAllText(Fil)
        Txt = Txt.Replace("  Entities[] = " & B.Handle.ToString() & vbLf, "  Entities[] = " & B.Handle.ToString() & vbLf & "  Entities[] = 100" & vbLf & "  Entities[] = 101" & vbLf)
        Dim Spc As String = SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database).Handle.ToString()
        Txt &= "OBJECT 100 Autodesk.Civil.DatabaseServices.GeneralSegmentLabel " & Spc & vbLf & "  FeatureId = " & A.Handle.ToString() & vbLf
        Txt &= "OBJECT 101 Autodesk.Civil.DatabaseServices.GeneralSegmentLabel " & Spc & vbLf & "  FeatureId = " & B.Handle.ToString() & vbLf
        IO.File.WriteAllText(Fil, Txt)
        Dim Db As New Database(False, True)
        Db.ReadDwgFile(Fil, IO.FileShare.Read, True, "")
        Dim Doc2 As Document = Application.DocumentManager.AddDocument(Db, "Labels.dwg")
        Autodesk.StandIn.HostIO.Feed(A.Handle.ToString())
        FigCmdUtils.DeleteLabels()
        Dim Lbls = AllOf(Of Autodesk.Civil.DatabaseServices.GeneralSegmentLabel)(Doc2)
        Assert.Equal({B.Handle.ToString()}, Lbls.Select(Function(L) L.FeatureId.Handle.ToString()).ToArray())
        IO.File.Delete(Fil)
    End Sub

    Friend Shared Sub HostIOFeed(ParamArray Lines As String())
        Autodesk.StandIn.HostIO.Feed(Lines)
    End Sub

End Class
