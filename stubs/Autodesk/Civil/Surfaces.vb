' Stand-in for the host's .NET API (Autodesk.Civil.DatabaseServices): surfaces (TIN, grid, volume) keeping their points and triangles.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcDb = Autodesk.AutoCAD.DatabaseServices

Namespace Autodesk.Civil.DatabaseServices

    ''' <summary>A surface: its points, the triangles over them, and its definition (boundaries, breaklines, operations) as data.</summary>
    <Autodesk.AutoCAD.Runtime.DxfName("AECC_SURFACE")>
    Public MustInherit Class Surface
        Inherits CivilEntity

        Friend Pts As New StateList(Of Point3d)
        Friend TriList As New StateList(Of Integer())
        ''' <summary>Stand-in's own: whether the triangles are made (a drawing read from file makes them on first use).</summary>
        <NoFile> Friend Property Built As Boolean
        Friend ReadOnly Property Tris As StateList(Of Integer())
            Get
                If Not Built Then Build()
                Return TriList
            End Get
        End Property
        Friend Boundaries As New StateList(Of SurfaceBoundaryData)
        Friend Breaklines As New StateList(Of Double())
        Friend DeletedEdges As New StateList(Of Double())
        Friend OperationList As New StateList(Of SurfaceOperation)
        Friend Revision As Integer
        Friend Snapshot As Boolean
        Public Property Lock As Boolean

        Public ReadOnly Property IsReferenceObject As Boolean
            Get
                ' Always False in this stub, whereas Civil 3D reports True for a surface that is a
                ' reference to data held in another drawing.
                Return False
            End Get
        End Property
        Public ReadOnly Property IsVolumeSurface As Boolean
            Get
                Return TypeOf Me Is TinVolumeSurface OrElse TypeOf Me Is GridVolumeSurface
            End Get
        End Property
        Public ReadOnly Property HasSnapshot As Boolean
            Get
                Return Snapshot
            End Get
        End Property
        Public Sub CreateSnapshot()
            Snapshot = True
        End Sub
        Public Sub RebuildSnapshot()
            If Not Snapshot Then Throw New InvalidOperationException("the surface has no snapshot")
            Rebuild()
        End Sub
        Public Sub RemoveSnapshot()
            Snapshot = False
        End Sub

        ''' <summary>Stand-in's own: makes the triangles from the points (each kind its own way).</summary>
        Friend Overridable Function MakeTriangles() As List(Of Integer())
            Return Delaunay.Constrain(Pts, Delaunay.Triangulate(Pts), Breaklines.Select(AddressOf Flat.ToPoints))
        End Function

        ''' <summary>Stand-in's own: triangulates and applies the boundaries and deleted lines.</summary>
        Friend Sub Build()
            Dim Lst As List(Of Integer()) = MakeTriangles()
            Dim Outers = Boundaries.Where(Function(B) B.Kind = SurfaceBoundaryType.Outer OrElse B.Kind = SurfaceBoundaryType.DataClip).ToList()
            Dim Hides = Boundaries.Where(Function(B) B.Kind = SurfaceBoundaryType.Hide).ToList()
            Dim Shows = Boundaries.Where(Function(B) B.Kind = SurfaceBoundaryType.Show).ToList()
            TriList.Clear()
            Built = True
            Index = Nothing
            For Each T As Integer() In Lst
                Dim Cx As Double = (Pts(T(0)).X + Pts(T(1)).X + Pts(T(2)).X) / 3
                Dim Cy As Double = (Pts(T(0)).Y + Pts(T(1)).Y + Pts(T(2)).Y) / 3
                If Outers.Count > 0 AndAlso Not Outers.Any(Function(B) Delaunay.Inside(B.Points, Cx, Cy)) Then Continue For
                If Hides.Any(Function(B) Delaunay.Inside(B.Points, Cx, Cy)) AndAlso Not Shows.Any(Function(B) Delaunay.Inside(B.Points, Cx, Cy)) Then Continue For
                If DeletedEdges.Any(Function(E) HasEdge(T, Flat.ToPoints(E))) Then Continue For
                TriList.Add(T)
            Next
        End Sub

        Private Function HasEdge(ByVal T As Integer(), ByVal E As Point3d()) As Boolean
            Dim Hit As Integer = 0
            For Each I As Integer In T
                If SameXY(Pts(I), E(0)) OrElse SameXY(Pts(I), E(1)) Then Hit += 1
            Next
            Return Hit >= 2
        End Function

        Friend Shared Function SameXY(ByVal A As Point3d, ByVal B As Point3d) As Boolean
            Return Math.Abs(A.X - B.X) <= 0.000001 AndAlso Math.Abs(A.Y - B.Y) <= 0.000001
        End Function

        ''' <summary>Stand-in's own: adds a point (a point at the same XY takes the new elevation).</summary>
        Friend Sub AddPointData(ByVal P As Point3d)
            For I As Integer = 0 To Pts.Count - 1
                If SameXY(Pts(I), P) Then Pts(I) = P : Return
            Next
            Pts.Add(P)
        End Sub
        Friend Sub AddPointsData(ByVal Lst As IEnumerable(Of Point3d))
            Dim Index As New Dictionary(Of String, Integer)
            For I As Integer = 0 To Pts.Count - 1
                Index(KeyOf(Pts(I))) = I
            Next
            For Each P As Point3d In Lst
                Dim K As String = KeyOf(P)
                Dim I As Integer
                If Index.TryGetValue(K, I) Then
                    Pts(I) = P
                Else
                    Index(K) = Pts.Count : Pts.Add(P)
                End If
            Next
        End Sub
        Private Shared Function KeyOf(ByVal P As Point3d) As String
            Return Math.Round(P.X, 6).ToString(Globalization.CultureInfo.InvariantCulture) & "," & Math.Round(P.Y, 6).ToString(Globalization.CultureInfo.InvariantCulture)
        End Function

        Public Overridable Sub Rebuild()
            Build()
            Revision += 1
        End Sub

        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return Pts.ToList()
        End Function

        ''' <summary>Stand-in's own: triangles by square cells (origin x, origin y, cell size; cell key to triangle numbers).</summary>
        Friend Index As Tuple(Of Double, Double, Double, Dictionary(Of Long, List(Of Integer)))

        Private Function Cells() As Tuple(Of Double, Double, Double, Dictionary(Of Long, List(Of Integer)))
            If Index IsNot Nothing Then Return Index
            Dim T As StateList(Of Integer()) = Tris
            Dim X0 As Double = Pts.Min(Function(P) P.X), Y0 As Double = Pts.Min(Function(P) P.Y)
            Dim W As Double = Math.Max(Pts.Max(Function(P) P.X) - X0, Pts.Max(Function(P) P.Y) - Y0)
            Dim Sz As Double = Math.Max(W / Math.Max(1, Math.Sqrt(T.Count)), 0.000001)
            Dim D As New Dictionary(Of Long, List(Of Integer))
            For K As Integer = 0 To T.Count - 1
                Dim A As Point3d = Pts(T(K)(0)), B As Point3d = Pts(T(K)(1)), C As Point3d = Pts(T(K)(2))
                For Ix As Long = CLng(Math.Floor((Math.Min(A.X, Math.Min(B.X, C.X)) - X0) / Sz)) To CLng(Math.Floor((Math.Max(A.X, Math.Max(B.X, C.X)) - X0) / Sz))
                    For Iy As Long = CLng(Math.Floor((Math.Min(A.Y, Math.Min(B.Y, C.Y)) - Y0) / Sz)) To CLng(Math.Floor((Math.Max(A.Y, Math.Max(B.Y, C.Y)) - Y0) / Sz))
                        Dim Key As Long = Ix * 1000003L + Iy
                        Dim L As List(Of Integer) = Nothing
                        If Not D.TryGetValue(Key, L) Then L = New List(Of Integer) : D(Key) = L
                        L.Add(K)
                    Next
                Next
            Next
            Index = Tuple.Create(X0, Y0, Sz, D)
            Return Index
        End Function

        ''' <summary>Stand-in's own: the triangle holding (X, Y) and its weights, or -1.</summary>
        Friend Function Locate(ByVal X As Double, ByVal Y As Double, ByRef W As Double()) As Integer
            If Tris.Count > 32 Then
                Dim Ix As Tuple(Of Double, Double, Double, Dictionary(Of Long, List(Of Integer))) = Cells()
                Dim Key As Long = CLng(Math.Floor((X - Ix.Item1) / Ix.Item3)) * 1000003L + CLng(Math.Floor((Y - Ix.Item2) / Ix.Item3))
                Dim L As List(Of Integer) = Nothing
                If Not Ix.Item4.TryGetValue(Key, L) Then Return -1
                For Each K As Integer In L
                    Dim T As Integer() = Tris(K)
                    Dim Ws As Double() = Delaunay.Weights(Pts(T(0)), Pts(T(1)), Pts(T(2)), X, Y)
                    If Ws IsNot Nothing AndAlso Ws(0) >= -0.000000001 AndAlso Ws(1) >= -0.000000001 AndAlso Ws(2) >= -0.000000001 Then W = Ws : Return K
                Next
                Return -1
            End If
            For K As Integer = 0 To Tris.Count - 1
                Dim T As Integer() = Tris(K)
                Dim Ws As Double() = Delaunay.Weights(Pts(T(0)), Pts(T(1)), Pts(T(2)), X, Y)
                If Ws IsNot Nothing AndAlso Ws(0) >= -0.000000001 AndAlso Ws(1) >= -0.000000001 AndAlso Ws(2) >= -0.000000001 Then W = Ws : Return K
            Next
            Return -1
        End Function

        Public Function FindElevationAtXY(ByVal X As Double, ByVal Y As Double) As Double
            Dim W As Double() = Nothing
            Dim K As Integer = Locate(X, Y, W)
            If K < 0 Then Throw New PointNotOnEntityException("the point is outside the surface")
            Dim T As Integer() = Tris(K)
            Return W(0) * Pts(T(0)).Z + W(1) * Pts(T(1)).Z + W(2) * Pts(T(2)).Z
        End Function

        ''' <summary>The slope (rise over run) of the triangle at (X, Y).</summary>
        Public Function FindSlopeAtXY(ByVal X As Double, ByVal Y As Double) As Double
            Dim W As Double() = Nothing
            Dim K As Integer = Locate(X, Y, W)
            If K < 0 Then Throw New PointNotOnEntityException("the point is outside the surface")
            Dim T As Integer() = Tris(K)
            Return Delaunay.Slope(Pts(T(0)), Pts(T(1)), Pts(T(2)))
        End Function

        ''' <summary>Where the ray from Start along Direction first meets the surface.</summary>
        Public Function GetIntersectionPoint(ByVal Start As Point3d, ByVal Direction As Vector3d) As Point3d
            Dim Best As Double = Double.MaxValue
            For Each T As Integer() In Tris
                Dim A As Point3d = Pts(T(0)), B As Point3d = Pts(T(1)), C As Point3d = Pts(T(2))
                Dim Nv As Vector3d = A.GetVectorTo(B).CrossProduct(A.GetVectorTo(C))
                Dim Den As Double = Nv.DotProduct(Direction)
                If Math.Abs(Den) < 1.0E-300 Then Continue For
                Dim Tt As Double = Nv.DotProduct(Start.GetVectorTo(A)) / Den
                If Tt < 0 OrElse Tt >= Best Then Continue For
                Dim P As Point3d = Start + Direction * Tt
                Dim Ws As Double() = Delaunay.Weights(A, B, C, P.X, P.Y)
                If Ws IsNot Nothing AndAlso Ws(0) >= -0.000000001 AndAlso Ws(1) >= -0.000000001 AndAlso Ws(2) >= -0.000000001 Then Best = Tt
            Next
            If Best = Double.MaxValue Then Throw New PointNotOnEntityException("the ray does not meet the surface")
            Return Start + Direction * Best
        End Function

        Public Function GetGeneralProperties() As GeneralSurfaceProperties
            Return New GeneralSurfaceProperties(Pts, Revision)
        End Function
        Public Function GetTerrainProperties() As TerrainSurfaceProperties
            Return New TerrainSurfaceProperties(Me)
        End Function
        Public Function GetTinProperties() As TinSurfaceProperties
            Return New TinSurfaceProperties(Me)
        End Function
        Public Function GetGridProperties() As GridSurfaceProperties
            Dim G As GridSurface = TryCast(Me, GridSurface)
            If G Is Nothing Then Throw New InvalidOperationException("not a grid surface")
            Return New GridSurfaceProperties(G.SpacingX, G.SpacingY, G.Orientation)
        End Function

        Public ReadOnly Property BoundariesDefinition As SurfaceDefinitionBoundaries
            Get
                Return New SurfaceDefinitionBoundaries(Me)
            End Get
        End Property
        Public ReadOnly Property Operations As SurfaceOperationCollection
            Get
                Return New SurfaceOperationCollection(Me)
            End Get
        End Property

        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            For I As Integer = 0 To Pts.Count - 1
                Pts(I) = Pts(I).TransformBy(Transform)
            Next
            For Each B As SurfaceBoundaryData In Boundaries
                B.Points = B.Points.Select(Function(P) P.TransformBy(Transform)).ToArray()
            Next
            OperationList.Add(New SurfaceOperationTransformBy(Transform))
            Build()
        End Sub

        ''' <summary>The points where the curve crosses the triangles' edges (and its ends), with the surface's elevations, in order along it.</summary>
        Public Function SampleElevations(ByVal CurveId As ObjectId) As Point3dCollection
            Dim Crv As AcDb.Curve = CType(CurveId.Target, AcDb.Curve)
            Dim Path As New List(Of Point3d)
            For Each S As Seg In Crv.Segs()
                Dim N As Integer = If(S.IsArc, Math.Max(8, CInt(Math.Ceiling(S.Sweep / (Math.PI / 32)))), 1)
                For I As Integer = If(Path.Count = 0, 0, 1) To N
                    Path.Add(S.PointAt(I / N))
                Next
            Next
            Dim Res As New Point3dCollection()
            Dim Edges As List(Of Integer()) = EdgeList()
            For I As Integer = 0 To Path.Count - 2
                Dim A As Point3d = Path(I), B As Point3d = Path(I + 1)
                Dim Hits As New List(Of Double) From {0.0}
                For Each E As Integer() In Edges
                    Dim Tt As Double = CrossT(A, B, Pts(E(0)), Pts(E(1)))
                    If Tt >= 0 AndAlso Tt <= 1 Then Hits.Add(Tt)
                Next
                If I = Path.Count - 2 Then Hits.Add(1.0)
                For Each Tt As Double In Hits.Distinct().OrderBy(Function(V) V)
                    Dim P As Point3d = A + A.GetVectorTo(B) * Tt
                    Dim W As Double() = Nothing
                    If Locate(P.X, P.Y, W) < 0 Then Continue For
                    Dim Z As Double = FindElevationAtXY(P.X, P.Y)
                    Dim Q As New Point3d(P.X, P.Y, Z)
                    If Res.Count = 0 OrElse Not SameXY(Res(Res.Count - 1), Q) Then Res.Add(Q)
                Next
            Next
            Return Res
        End Function

        ''' <summary>Parameter along AB where it crosses CD in XY, or -1.</summary>
        Private Shared Function CrossT(ByVal A As Point3d, ByVal B As Point3d, ByVal C As Point3d, ByVal D As Point3d) As Double
            Dim Rx As Double = B.X - A.X, Ry As Double = B.Y - A.Y, Sx As Double = D.X - C.X, Sy As Double = D.Y - C.Y
            Dim Den As Double = Rx * Sy - Ry * Sx
            If Math.Abs(Den) < 1.0E-300 Then Return -1
            Dim T As Double = ((C.X - A.X) * Sy - (C.Y - A.Y) * Sx) / Den
            Dim U As Double = ((C.X - A.X) * Ry - (C.Y - A.Y) * Rx) / Den
            If U < -0.000000001 OrElse U > 1.000000001 Then Return -1
            Return T
        End Function

        ''' <summary>Stand-in's own: the distinct edges of the triangles (index pairs) and how many triangles use each.</summary>
        Friend Function EdgeList() As List(Of Integer())
            Dim D As New Dictionary(Of Long, Integer())
            For Each T As Integer() In Tris
                For K As Integer = 0 To 2
                    Dim A As Integer = T(K), B As Integer = T((K + 1) Mod 3)
                    Dim Key As Long = CLng(Math.Min(A, B)) * 4294967296L + Math.Max(A, B)
                    Dim E As Integer() = Nothing
                    If D.TryGetValue(Key, E) Then E(2) += 1 Else D(Key) = New Integer() {A, B, 1}
                Next
            Next
            Return D.Values.ToList()
        End Function

        ''' <summary>Contour polylines at the elevation, appended to model space.</summary>
        Public Function ExtractContoursAt(ByVal Elevation As Double) As ObjectIdCollection
            Dim Ids As New ObjectIdCollection()
            For Each Chain As List(Of Point3d) In ContourChains(Elevation)
                Dim Pl As New AcDb.Polyline()
                For I As Integer = 0 To Chain.Count - 1
                    Pl.AddVertexAt(I, New Point2d(Chain(I).X, Chain(I).Y), 0, 0, 0)
                Next
                Pl.Elevation = Elevation
                If Chain.Count > 2 AndAlso SameXY(Chain(0), Chain(Chain.Count - 1)) Then Pl.Closed = True
                Pl.Layer = Layer
                Ids.Add(AddToModel(Db, Pl))
            Next
            Return Ids
        End Function

        Public Function ExtractMajorContours(ByVal Setting As SurfaceExtractionSettingsType) As ObjectIdCollection
            Return ExtractEvery(ContourIntervals()(1))
        End Function
        Public Function ExtractMinorContours(ByVal Setting As SurfaceExtractionSettingsType) As ObjectIdCollection
            Dim Ivs As Double() = ContourIntervals()
            Dim Ids As New ObjectIdCollection()
            If Pts.Count = 0 Then Return Ids
            Dim Lo As Double = Math.Ceiling(Pts.Min(Function(P) P.Z) / Ivs(0)) * Ivs(0)
            Dim Z As Double = Lo
            While Z <= Pts.Max(Function(P) P.Z)
                Dim OnMajor As Double = Z / Ivs(1)
                If Math.Abs(OnMajor - Math.Round(OnMajor)) > 0.000001 Then Ids.AddRange(ExtractContoursAt(Z))
                Z += Ivs(0)
            End While
            Return Ids
        End Function
        Private Function ExtractEvery(ByVal Iv As Double) As ObjectIdCollection
            Dim Ids As New ObjectIdCollection()
            If Pts.Count = 0 Then Return Ids
            Dim Z As Double = Math.Ceiling(Pts.Min(Function(P) P.Z) / Iv) * Iv
            While Z <= Pts.Max(Function(P) P.Z)
                Ids.AddRange(ExtractContoursAt(Z))
                Z += Iv
            End While
            Return Ids
        End Function
        Private Function ContourIntervals() As Double()
            Dim St As Styles.SurfaceStyle = TryCast(StyleId.Target, Styles.SurfaceStyle)
            If St Is Nothing Then Return New Double() {1, 5}
            Return New Double() {St.ContourStyle.MinorContourInterval, St.ContourStyle.MajorContourInterval}
        End Function

        ''' <summary>Stand-in's own: the contour at Z as chains of points.</summary>
        Friend Function ContourChains(ByVal Z As Double) As List(Of List(Of Point3d))
            Dim Segs As New List(Of Point3d())
            For Each T As Integer() In Tris
                Dim Cut As New List(Of Point3d)
                For K As Integer = 0 To 2
                    Dim A As Point3d = Pts(T(K)), B As Point3d = Pts(T((K + 1) Mod 3))
                    ' A point on the level counts as below it, so a flat at the level is outlined where the ground rises from it.
                    If (A.Z > Z) <> (B.Z > Z) Then
                        Dim F As Double = (Z - A.Z) / (B.Z - A.Z)
                        Cut.Add(New Point3d(A.X + (B.X - A.X) * F, A.Y + (B.Y - A.Y) * F, Z))
                    End If
                Next
                If Cut.Count = 2 AndAlso Not SameXY(Cut(0), Cut(1)) Then Segs.Add(Cut.ToArray())
            Next
            Return ChainUp(Segs)
        End Function

        Friend Shared Function ChainUp(ByVal Segs As List(Of Point3d())) As List(Of List(Of Point3d))
            Dim Chains As New List(Of List(Of Point3d))
            Dim Left As New List(Of Point3d())(Segs)
            While Left.Count > 0
                Dim Ch As New List(Of Point3d) From {Left(0)(0), Left(0)(1)}
                Left.RemoveAt(0)
                Dim Grown As Boolean = True
                While Grown
                    Grown = False
                    For I As Integer = 0 To Left.Count - 1
                        Dim S As Point3d() = Left(I)
                        If SameXY(S(0), Ch(Ch.Count - 1)) Then
                            Ch.Add(S(1))
                        ElseIf SameXY(S(1), Ch(Ch.Count - 1)) Then
                            Ch.Add(S(0))
                        ElseIf SameXY(S(1), Ch(0)) Then
                            Ch.Insert(0, S(0))
                        ElseIf SameXY(S(0), Ch(0)) Then
                            Ch.Insert(0, S(1))
                        Else
                            Continue For
                        End If
                        Left.RemoveAt(I) : Grown = True : Exit For
                    Next
                End While
                Chains.Add(Ch)
            End While
            Return Chains
        End Function

        ''' <summary>The surface's outer border (edges of one triangle) as polylines appended to model space.</summary>
        Public Function ExtractBorder(ByVal Setting As SurfaceExtractionSettingsType) As ObjectIdCollection
            Dim Segs As New List(Of Point3d())
            For Each E As Integer() In EdgeList()
                If E(2) = 1 Then Segs.Add(New Point3d() {Pts(E(0)), Pts(E(1))})
            Next
            Dim Ids As New ObjectIdCollection()
            For Each Chain As List(Of Point3d) In ChainUp(Segs)
                Dim IsClosed As Boolean = Chain.Count > 3 AndAlso SameXY(Chain(0), Chain(Chain.Count - 1))
                If IsClosed Then Chain.RemoveAt(Chain.Count - 1)
                Dim Ent As AcDb.Entity
                If Setting = SurfaceExtractionSettingsType.Model Then
                    Ent = New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection(Chain.ToArray()), IsClosed)
                Else
                    Dim Pl As New AcDb.Polyline()
                    For I As Integer = 0 To Chain.Count - 1
                        Pl.AddVertexAt(I, New Point2d(Chain(I).X, Chain(I).Y), 0, 0, 0)
                    Next
                    Pl.Closed = IsClosed
                    Ent = Pl
                End If
                Ent.Layer = Layer
                Ids.Add(AddToModel(Db, Ent))
            Next
            Return Ids
        End Function

        ''' <summary>A 3D face a triangle.</summary>
        Public Overrides Sub Explode(ByVal EntitySet As DBObjectCollection)
            For Each T As Integer() In Tris
                Dim F As New Face(Pts(T(0)), Pts(T(1)), Pts(T(2)), Pts(T(2)), True, True, True, True)
                F.SetPropertiesFrom(Me)
                EntitySet.Add(F)
            Next
        End Sub
    End Class

    ''' <summary>Stand-in's own: one boundary of a surface definition.</summary>
    Friend Class SurfaceBoundaryData
        Friend Name As String = ""
        Friend Kind As SurfaceBoundaryType
        Friend Coords As Double() = New Double() {}
        Friend NonDestructive As Boolean
        Friend Property Points As Point3d()
            Get
                Return Flat.ToPoints(Coords)
            End Get
            Set(ByVal Value As Point3d())
                Coords = Flat.FromPoints(Value)
            End Set
        End Property
    End Class

    ''' <summary>Stand-in's own: points kept as flat x,y,z coordinates (the form the drawing file keeps).</summary>
    Friend NotInheritable Class Flat
        Friend Shared Function FromPoints(ByVal Pts As IEnumerable(Of Point3d)) As Double()
            Return Pts.SelectMany(Function(P) New Double() {P.X, P.Y, P.Z}).ToArray()
        End Function
        Friend Shared Function ToPoints(ByVal C As Double()) As Point3d()
            If C Is Nothing Then Return New Point3d() {}
            Return Enumerable.Range(0, C.Length \ 3).Select(Function(I) New Point3d(C(3 * I), C(3 * I + 1), C(3 * I + 2))).ToArray()
        End Function
    End Class

    <Autodesk.AutoCAD.Runtime.ClassName("AeccDbSurfaceTin")>
    <Autodesk.AutoCAD.Runtime.DxfName("AECC_TIN_SURFACE")>
    Public Class TinSurface
        Inherits Surface

        Friend Sub New()
        End Sub

        Public Shared Function Create(ByVal Db As Database, ByVal Name As String) As ObjectId
            Return AddToModel(Db, New TinSurface() With {.Name = Name})
        End Function
        Public Shared Function Create(ByVal Name As String, ByVal StyleId As ObjectId) As ObjectId
            Return AddToModel(ActiveDb(), New TinSurface() With {.Name = Name, .StyleId = StyleId})
        End Function
        ''' <summary>A new surface of the source's points inside the polygon (its corners get the source's elevations).</summary>
        Public Shared Function CreateByCropping(ByVal Db As Database, ByVal Name As String, ByVal SurfaceId As ObjectId, ByVal Polygon As Point3dCollection) As ObjectId
            Dim Src As Surface = CType(SurfaceId.Target, Surface)
            Dim Poly As Point3d() = Polygon.Cast(Of Point3d)().ToArray()
            Dim S As New TinSurface() With {.Name = Name, .StyleId = Src.StyleId}
            S.AddPointsData(Src.Pts.Where(Function(P) Delaunay.Inside(Poly, P.X, P.Y)))
            For Each P As Point3d In Poly
                Dim W As Double() = Nothing
                If Src.Locate(P.X, P.Y, W) >= 0 Then S.AddPointData(New Point3d(P.X, P.Y, Src.FindElevationAtXY(P.X, P.Y)))
            Next
            S.Boundaries.Add(New SurfaceBoundaryData() With {.Kind = SurfaceBoundaryType.Outer, .Points = Poly})
            S.Build()
            Return AddToModel(Db, S)
        End Function

        Public ReadOnly Property Triangles As TinSurfaceTriangleCollection
            Get
                Return New TinSurfaceTriangleCollection(Me, Enumerable.Range(0, Tris.Count))
            End Get
        End Property
        ''' <summary>
        ''' The argument is ignored, so this stub gives only the triangles left after boundaries and
        ''' deleted lines are applied; in Civil 3D, passing True also returns the invisible
        ''' triangles.
        ''' </summary>
        Public Function GetTriangles(ByVal IncludeInvisible As Boolean) As TinSurfaceTriangleCollection
            Return Triangles
        End Function
        Public ReadOnly Property Vertices As TinSurfaceVertexCollection
            Get
                Return New TinSurfaceVertexCollection(Me, Enumerable.Range(0, Pts.Count))
            End Get
        End Property
        Public Function GetVerticesInsideBorder(ByVal Border As Point3dCollection) As TinSurfaceVertex()
            Dim Poly As Point3d() = Border.Cast(Of Point3d)().ToArray()
            Return Enumerable.Range(0, Pts.Count).Where(Function(I) Delaunay.Inside(Poly, Pts(I).X, Pts(I).Y)).Select(Function(I) New TinSurfaceVertex(Me, I)).ToArray()
        End Function

        Public Function FindTriangleAtXY(ByVal X As Double, ByVal Y As Double) As TinSurfaceTriangle
            Dim W As Double() = Nothing
            Dim K As Integer = Locate(X, Y, W)
            If K < 0 Then Throw New PointNotOnEntityException("the point is outside the surface")
            Return New TinSurfaceTriangle(Me, Tris(K))
        End Function

        Public Function AddVertex(ByVal Location As Point3d) As TinSurfaceVertex
            AddPointData(Location)
            Build()
            Return FindVertexAtXY(Location.X, Location.Y)
        End Function
        Public Sub AddVertices(ByVal Locations As Point3dCollection)
            AddPointsData(Locations.Cast(Of Point3d)())
            Build()
        End Sub
        Public Sub DeleteVertex(ByVal Vertex As TinSurfaceVertex)
            DeleteVertices(New TinSurfaceVertex() {Vertex})
        End Sub
        Public Sub DeleteVertices(ByVal Vertices As IEnumerable)
            Dim Gone As New List(Of Point3d)
            For Each V As TinSurfaceVertex In Vertices
                Gone.Add(V.Location)
            Next
            Pts.RemoveAll(Function(P) Gone.Any(Function(G) SameXY(G, P)))
            Build()
        End Sub
        Public Function FindVertexAtXY(ByVal X As Double, ByVal Y As Double) As TinSurfaceVertex
            For I As Integer = 0 To Pts.Count - 1
                If Math.Abs(Pts(I).X - X) <= 0.0001 AndAlso Math.Abs(Pts(I).Y - Y) <= 0.0001 Then Return New TinSurfaceVertex(Me, I)
            Next
            Throw New PointNotOnEntityException("no vertex at that location")
        End Function
        Public Sub SetVertexElevation(ByVal Vertex As TinSurfaceVertex, ByVal Elevation As Double)
            Pts(Vertex.Index) = New Point3d(Pts(Vertex.Index).X, Pts(Vertex.Index).Y, Elevation)
        End Sub
        Public Sub SetVerticesElevation(ByVal Vertices As IEnumerable, ByVal Elevation As Double)
            For Each V As TinSurfaceVertex In Vertices
                SetVertexElevation(V, Elevation)
            Next
        End Sub
        Public Sub RaiseVertices(ByVal Vertices As IEnumerable, ByVal Amount As Double)
            For Each V As TinSurfaceVertex In Vertices
                SetVertexElevation(V, Pts(V.Index).Z + Amount)
            Next
        End Sub
        Public Sub RaiseSurface(ByVal Amount As Double)
            For I As Integer = 0 To Pts.Count - 1
                Pts(I) = New Point3d(Pts(I).X, Pts(I).Y, Pts(I).Z + Amount)
            Next
        End Sub
        Public Sub DeleteLine(ByVal Edge As TinSurfaceEdge)
            DeleteLines(New TinSurfaceEdge() {Edge})
        End Sub
        Public Sub DeleteLines(ByVal Edges As IEnumerable)
            For Each E As TinSurfaceEdge In Edges
                DeletedEdges.Add(Flat.FromPoints(New Point3d() {E.Vertex1.Location, E.Vertex2.Location}))
            Next
            Build()
        End Sub
        ''' <summary>The other surface's data replaces this one's inside the other's border.</summary>
        Public Sub PasteSurface(ByVal SurfaceId As ObjectId)
            Dim Other As Surface = CType(SurfaceId.Target, Surface)
            Pts.RemoveAll(Function(P)
                              Dim W As Double() = Nothing
                              Return Other.Locate(P.X, P.Y, W) >= 0
                          End Function)
            AddPointsData(Other.Pts)
            Build()
        End Sub

        Public ReadOnly Property BreaklinesDefinition As SurfaceDefinitionBreaklines
            Get
                Return New SurfaceDefinitionBreaklines(Me)
            End Get
        End Property
        Public ReadOnly Property ContoursDefinition As SurfaceDefinitionContours
            Get
                Return New SurfaceDefinitionContours(Me)
            End Get
        End Property
        Public ReadOnly Property DEMFilesDefinition As SurfaceDefinitionDEMFiles
            Get
                Return New SurfaceDefinitionDEMFiles(Me)
            End Get
        End Property
        Public ReadOnly Property PointsDefinition As SurfaceDefinitionPoints
            Get
                Return New SurfaceDefinitionPoints(Me)
            End Get
        End Property
    End Class

    Public Class TinSurfaceVertex
        Friend ReadOnly Surf As Surface
        Friend ReadOnly Index As Integer
        Friend Sub New(ByVal Surf As Surface, ByVal Index As Integer)
            Me.Surf = Surf : Me.Index = Index
        End Sub
        Public ReadOnly Property Location As Point3d
            Get
                Return Surf.Pts(Index)
            End Get
        End Property
        Public ReadOnly Property IsValid As Boolean
            Get
                Return Index < Surf.Pts.Count
            End Get
        End Property
        Public Overrides Function Equals(ByVal Obj As Object) As Boolean
            Dim O As TinSurfaceVertex = TryCast(Obj, TinSurfaceVertex)
            Return O IsNot Nothing AndAlso O.Surf Is Surf AndAlso O.Index = Index
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return Index
        End Function
    End Class

    Public Class TinSurfaceEdge
        Public ReadOnly Property Vertex1 As TinSurfaceVertex
        Public ReadOnly Property Vertex2 As TinSurfaceVertex
        Friend Sub New(ByVal V1 As TinSurfaceVertex, ByVal V2 As TinSurfaceVertex)
            Vertex1 = V1 : Vertex2 = V2
        End Sub
        Public ReadOnly Property IsValid As Boolean
            Get
                ' Always True in this stub, even after a delete or rebuild has removed the edge;
                ' in Civil 3D this reports whether the edge still exists on the surface.
                Return True
            End Get
        End Property
    End Class

    Public Class TinSurfaceTriangle
        Private ReadOnly Surf As Surface
        Private ReadOnly T As Integer()
        Friend Sub New(ByVal Surf As Surface, ByVal T As Integer())
            Me.Surf = Surf : Me.T = T
        End Sub
        Public ReadOnly Property Vertex1 As TinSurfaceVertex
            Get
                Return New TinSurfaceVertex(Surf, T(0))
            End Get
        End Property
        Public ReadOnly Property Vertex2 As TinSurfaceVertex
            Get
                Return New TinSurfaceVertex(Surf, T(1))
            End Get
        End Property
        Public ReadOnly Property Vertex3 As TinSurfaceVertex
            Get
                Return New TinSurfaceVertex(Surf, T(2))
            End Get
        End Property
        Public ReadOnly Property Edge1 As TinSurfaceEdge
            Get
                Return New TinSurfaceEdge(Vertex1, Vertex2)
            End Get
        End Property
        Public ReadOnly Property Edge2 As TinSurfaceEdge
            Get
                Return New TinSurfaceEdge(Vertex2, Vertex3)
            End Get
        End Property
        Public ReadOnly Property Edge3 As TinSurfaceEdge
            Get
                Return New TinSurfaceEdge(Vertex3, Vertex1)
            End Get
        End Property
        Public ReadOnly Property IsValid As Boolean
            Get
                Return Surf.Tris.Contains(T)
            End Get
        End Property
    End Class

    Public Class TinSurfaceTriangleCollection
        Implements IEnumerable(Of TinSurfaceTriangle)
        Private ReadOnly Items As List(Of TinSurfaceTriangle)
        Friend Sub New(ByVal Surf As Surface, ByVal Indexes As IEnumerable(Of Integer))
            Items = Indexes.Select(Function(I) New TinSurfaceTriangle(Surf, Surf.Tris(I))).ToList()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Integer) As TinSurfaceTriangle
            Get
                Return Items(Index)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator(Of TinSurfaceTriangle) Implements IEnumerable(Of TinSurfaceTriangle).GetEnumerator
            Return Items.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class TinSurfaceVertexCollection
        Implements IEnumerable(Of TinSurfaceVertex)
        Private ReadOnly Items As List(Of TinSurfaceVertex)
        Friend Sub New(ByVal Surf As Surface, ByVal Indexes As IEnumerable(Of Integer))
            Items = Indexes.Select(Function(I) New TinSurfaceVertex(Surf, I)).ToList()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Integer) As TinSurfaceVertex
            Get
                Return Items(Index)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator(Of TinSurfaceVertex) Implements IEnumerable(Of TinSurfaceVertex).GetEnumerator
            Return Items.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class GeneralSurfaceProperties
        Public ReadOnly Property MinimumCoordinateX As Double
        Public ReadOnly Property MinimumCoordinateY As Double
        Public ReadOnly Property MaximumCoordinateX As Double
        Public ReadOnly Property MaximumCoordinateY As Double
        Public ReadOnly Property MinimumElevation As Double
        Public ReadOnly Property MaximumElevation As Double
        Public ReadOnly Property MeanElevation As Double
        Public ReadOnly Property NumberOfPoints As Integer
        Public ReadOnly Property RevisionNumber As Integer
        Friend Sub New(ByVal Pts As IList(Of Point3d), ByVal Revision As Integer)
            NumberOfPoints = Pts.Count
            RevisionNumber = Revision
            If Pts.Count = 0 Then Return
            MinimumCoordinateX = Pts.Min(Function(P) P.X) : MaximumCoordinateX = Pts.Max(Function(P) P.X)
            MinimumCoordinateY = Pts.Min(Function(P) P.Y) : MaximumCoordinateY = Pts.Max(Function(P) P.Y)
            MinimumElevation = Pts.Min(Function(P) P.Z) : MaximumElevation = Pts.Max(Function(P) P.Z)
            MeanElevation = Pts.Average(Function(P) P.Z)
        End Sub
    End Class

    Public Class TerrainSurfaceProperties
        Public ReadOnly Property SurfaceArea2D As Double
        Public ReadOnly Property SurfaceArea3D As Double
        Public ReadOnly Property MinimumGradeOrSlope As Double
        Public ReadOnly Property MaximumGradeOrSlope As Double
        Public ReadOnly Property MeanGradeOrSlope As Double
        Friend Sub New(ByVal S As Surface)
            If S.Tris.Count = 0 Then Return
            Dim Sum As Double = 0
            _MinimumGradeOrSlope = Double.MaxValue
            For Each T As Integer() In S.Tris
                Dim A As Point3d = S.Pts(T(0)), B As Point3d = S.Pts(T(1)), C As Point3d = S.Pts(T(2))
                Dim A2 As Double = Delaunay.Area2d(A, B, C), Sl As Double = Delaunay.Slope(A, B, C)
                _SurfaceArea2D += A2 : _SurfaceArea3D += Delaunay.Area3d(A, B, C)
                _MinimumGradeOrSlope = Math.Min(_MinimumGradeOrSlope, Sl) : _MaximumGradeOrSlope = Math.Max(_MaximumGradeOrSlope, Sl)
                Sum += Sl * A2
            Next
            _MeanGradeOrSlope = If(_SurfaceArea2D > 0, Sum / _SurfaceArea2D, 0)
        End Sub
    End Class

    Public Class TinSurfaceProperties
        Public ReadOnly Property NumberOfTriangles As Integer
        Public ReadOnly Property MinimumTriangleArea As Double
        Public ReadOnly Property MaximumTriangleArea As Double
        Public ReadOnly Property MinimumTriangleLength As Double
        Public ReadOnly Property MaximumTriangleLength As Double
        Friend Sub New(ByVal S As Surface)
            NumberOfTriangles = S.Tris.Count
            If S.Tris.Count = 0 Then Return
            _MinimumTriangleArea = Double.MaxValue : _MinimumTriangleLength = Double.MaxValue
            For Each T As Integer() In S.Tris
                Dim Ar As Double = Delaunay.Area2d(S.Pts(T(0)), S.Pts(T(1)), S.Pts(T(2)))
                _MinimumTriangleArea = Math.Min(_MinimumTriangleArea, Ar) : _MaximumTriangleArea = Math.Max(_MaximumTriangleArea, Ar)
                For K As Integer = 0 To 2
                    Dim A As Point3d = S.Pts(T(K)), B As Point3d = S.Pts(T((K + 1) Mod 3))
                    Dim L As Double = Math.Sqrt((B.X - A.X) ^ 2 + (B.Y - A.Y) ^ 2)
                    _MinimumTriangleLength = Math.Min(_MinimumTriangleLength, L) : _MaximumTriangleLength = Math.Max(_MaximumTriangleLength, L)
                Next
            Next
        End Sub
    End Class

    Public Class GridSurfaceProperties
        Public ReadOnly Property SpacingX As Double
        Public ReadOnly Property SpacingY As Double
        Public ReadOnly Property Orientation As Double
        Friend Sub New(ByVal Sx As Double, ByVal Sy As Double, ByVal Ori As Double)
            SpacingX = Sx : SpacingY = Sy : Orientation = Ori
        End Sub
    End Class

End Namespace
