' Stand-in for the host's .NET API (Autodesk.AutoCAD.DatabaseServices): points, faces, solids, meshes and regions (vertices and faces kept plainly).
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    <Autodesk.AutoCAD.Runtime.ClassName("AcDbPoint"), Autodesk.AutoCAD.Runtime.DxfName("POINT")>
    Public Class DBPoint
        Inherits Entity
        Public Property Position As Point3d
        Public Property Thickness As Double
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property EcsRotation As Double
        Public Sub New()
        End Sub
        Public Sub New(ByVal Position As Point3d)
            Me.Position = Position
        End Sub
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            Position = Position.TransformBy(Transform) : Normal = Normal.TransformBy(Transform).GetNormal()
        End Sub
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return {Position}
        End Function
    End Class

    ''' <summary>Stand-in's own: an entity made of corner points (3DFACE, SOLID).</summary>
    Public MustInherit Class CornerEntity
        Inherits Entity
        Friend Corners As New StateList(Of Point3d) From {Point3d.Origin, Point3d.Origin, Point3d.Origin, Point3d.Origin}
        Friend Function Corner(ByVal Index As Short) As Point3d
            If Index < 0 OrElse Index > 3 Then Throw New Runtime.Exception(ErrorStatus.InvalidIndex)
            Return Corners(Index)
        End Function
        Friend Sub SetCorner(ByVal Index As Short, ByVal P As Point3d)
            If Index < 0 OrElse Index > 3 Then Throw New Runtime.Exception(ErrorStatus.InvalidIndex)
            Corners(Index) = P
        End Sub
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            For I As Integer = 0 To 3
                Corners(I) = Corners(I).TransformBy(Transform)
            Next
        End Sub
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return Corners.ToList()
        End Function
        Public ReadOnly Property IsPlanar As Boolean
            Get
                Dim N As Vector3d = Corners(0).GetVectorTo(Corners(1)).CrossProduct(Corners(0).GetVectorTo(Corners(2)))
                If N.Length < 0.000000000001 Then Return True
                Return Math.Abs(Corners(0).GetVectorTo(Corners(3)).DotProduct(N.GetNormal())) < 0.000001 * Math.Max(1, Corners(0).GetAsVector().Length)
            End Get
        End Property
        ''' <summary>The edges as lines (a repeated corner gives none).</summary>
        Public Overrides Sub Explode(ByVal EntitySet As DBObjectCollection)
            Dim Pts As List(Of Point3d) = EdgeOrder()
            For I As Integer = 0 To Pts.Count - 1
                Dim A As Point3d = Pts(I), B As Point3d = Pts((I + 1) Mod Pts.Count)
                If A.IsEqualTo(B) Then Continue For
                Dim L As New Line(A, B)
                L.SetPropertiesFrom(Me)
                EntitySet.Add(L)
            Next
        End Sub
        Friend Overridable Function EdgeOrder() As List(Of Point3d)
            Return Corners.ToList()
        End Function
        Public Sub IntersectWith(ByVal Other As Entity, ByVal Mode As Intersect, ByVal Points As Point3dCollection, ByVal ThisGraphicSystemMarker As IntPtr, ByVal OtherGraphicSystemMarker As IntPtr)
            Curve.IntersectCurves(Outline(), Other, Mode, Points)
        End Sub
        Public Sub IntersectWith(ByVal Other As Entity, ByVal Mode As Intersect, ByVal Points As Point3dCollection, ByVal ThisGraphicSystemMarker As Long, ByVal OtherGraphicSystemMarker As Long)
            Curve.IntersectCurves(Outline(), Other, Mode, Points)
        End Sub
        Private Function Outline() As Polyline3d
            Return New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection(EdgeOrder().ToArray()), True)
        End Function
    End Class

    ''' <summary>A three- or four-sided face (3DFACE) with its edges' visibility.</summary>
    <Autodesk.AutoCAD.Runtime.DxfName("3DFACE")>
    Public Class Face
        Inherits CornerEntity
        Friend EdgeVisible As New StateList(Of Boolean) From {True, True, True, True}
        Public Sub New()
        End Sub
        Public Sub New(ByVal P0 As Point3d, ByVal P1 As Point3d, ByVal P2 As Point3d, ByVal P3 As Point3d, ByVal E0 As Boolean, ByVal E1 As Boolean, ByVal E2 As Boolean, ByVal E3 As Boolean)
            Corners(0) = P0 : Corners(1) = P1 : Corners(2) = P2 : Corners(3) = P3
            EdgeVisible(0) = E0 : EdgeVisible(1) = E1 : EdgeVisible(2) = E2 : EdgeVisible(3) = E3
        End Sub
        Public Sub New(ByVal P0 As Point3d, ByVal P1 As Point3d, ByVal P2 As Point3d, ByVal E0 As Boolean, ByVal E1 As Boolean, ByVal E2 As Boolean, ByVal E3 As Boolean)
            Me.New(P0, P1, P2, P2, E0, E1, E2, E3)
        End Sub
        Public Function GetVertexAt(ByVal Index As Short) As Point3d
            Return Corner(Index)
        End Function
        Public Sub SetVertexAt(ByVal Index As Short, ByVal Pt As Point3d)
            SetCorner(Index, Pt)
        End Sub
        Public Function IsEdgeVisibleAt(ByVal Index As Short) As Boolean
            Return EdgeVisible(Index)
        End Function
        Public Sub MakeEdgeVisibleAt(ByVal Index As Short)
            EdgeVisible(Index) = True
        End Sub
        Public Sub MakeEdgeInvisibleAt(ByVal Index As Short)
            EdgeVisible(Index) = False
        End Sub
    End Class

    ''' <summary>A filled 2D solid (SOLID): corners 0,1,3,2 make its outline.</summary>
    Public Class Solid
        Inherits CornerEntity
        Public Property Thickness As Double
        ''' <summary>
        ''' TransformBy here moves only the corners and leaves this Normal unchanged, unlike
        ''' AutoCAD, where transforming a 2D solid also turns its normal.
        ''' </summary>
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Sub New()
        End Sub
        Public Sub New(ByVal P0 As Point3d, ByVal P1 As Point3d, ByVal P2 As Point3d)
            Me.New(P0, P1, P2, P2)
        End Sub
        Public Sub New(ByVal P0 As Point3d, ByVal P1 As Point3d, ByVal P2 As Point3d, ByVal P3 As Point3d)
            Corners(0) = P0 : Corners(1) = P1 : Corners(2) = P2 : Corners(3) = P3
        End Sub
        Public Function GetPointAt(ByVal Index As Short) As Point3d
            Return Corner(Index)
        End Function
        Public Sub SetPointAt(ByVal Index As Short, ByVal Pt As Point3d)
            SetCorner(Index, Pt)
        End Sub
        Friend Overrides Function EdgeOrder() As List(Of Point3d)
            Return New List(Of Point3d) From {Corners(0), Corners(1), Corners(3), Corners(2)}
        End Function
    End Class

    Public Class PolyFaceMeshVertex
        Inherits Entity
        Public Property Position As Point3d
        Public Sub New()
        End Sub
        Public Sub New(ByVal Position As Point3d)
            Me.Position = Position
        End Sub
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            Position = Position.TransformBy(Transform)
        End Sub
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return {Position}
        End Function
    End Class

    ''' <summary>A face of a polyface mesh: one-based vertex numbers, negative where the edge is hidden, 0 for none.</summary>
    Public Class FaceRecord
        Inherits Entity
        Friend Indices As New StateList(Of Short) From {0, 0, 0, 0}
        Public Sub New()
        End Sub
        Public Sub New(ByVal V0 As Short, ByVal V1 As Short, ByVal V2 As Short, ByVal V3 As Short)
            Indices(0) = V0 : Indices(1) = V1 : Indices(2) = V2 : Indices(3) = V3
        End Sub
        Public Function GetVertexAt(ByVal Index As Short) As Short
            Return Indices(Index)
        End Function
        Public Sub SetVertexAt(ByVal Index As Short, ByVal Value As Short)
            Indices(Index) = Value
        End Sub
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
        End Sub
    End Class

    ''' <summary>A polyface mesh: its vertices, then its face records, as the host enumerates them.</summary>
    Public Class PolyFaceMesh
        Inherits Entity
        Implements IEnumerable
        Friend Items As New StateList(Of Entity)
        Public Sub New()
        End Sub
        Public Function AppendVertex(ByVal Vertex As PolyFaceMeshVertex) As ObjectId
            Return Append(Vertex)
        End Function
        Public Function AppendFaceRecord(ByVal Rec As FaceRecord) As ObjectId
            Return Append(Rec)
        End Function
        Private Function Append(ByVal E As Entity) As ObjectId
            Items.Add(E)
            If Db IsNot Nothing Then Db.AddObject(E, Me) Else E.Owner = Me
            Return E.ObjectId
        End Function
        Friend Overrides Sub OnAppended()
            MyBase.OnAppended()
            For Each E As Entity In Items
                If E.Db Is Nothing Then Db.AddObject(E, Me)
                E.Layer = Layer
            Next
        End Sub
        Friend Overrides Sub ForgetChild(ByVal Child As DBObject)
            Items.Remove(TryCast(Child, Entity))
        End Sub
        Public ReadOnly Property NumVertices As Integer
            Get
                Return Items.OfType(Of PolyFaceMeshVertex).Count()
            End Get
        End Property
        Public ReadOnly Property NumFaces As Integer
            Get
                Return Items.OfType(Of FaceRecord).Count()
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim Live As List(Of Entity) = Items.Where(Function(E) Not E.IsErased).ToList()
            If Db Is Nothing Then Return Live.GetEnumerator()
            Return Live.Select(Function(E) E.ObjectId).ToList().GetEnumerator()
        End Function
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            For Each V As PolyFaceMeshVertex In Items.OfType(Of PolyFaceMeshVertex)()
                V.TransformBy(Transform)
            Next
        End Sub
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return Items.OfType(Of PolyFaceMeshVertex)().Where(Function(V) Not V.IsErased).Select(Function(V) V.Position).ToList()
        End Function
        ''' <summary>One 3D face per face record.</summary>
        Public Overrides Sub Explode(ByVal EntitySet As DBObjectCollection)
            Dim Vs As List(Of Point3d) = Items.OfType(Of PolyFaceMeshVertex)().Select(Function(V) V.Position).ToList()
            For Each F As FaceRecord In Items.OfType(Of FaceRecord)()
                Dim Ix As Short() = F.Indices.ToArray()
                Dim P As Point3d() = Ix.Select(Function(K) If(K = 0, Vs(Math.Abs(Ix(2)) - 1), Vs(Math.Abs(K) - 1))).ToArray()
                Dim Fc As New Face(P(0), P(1), P(2), P(3), Ix(0) >= 0, Ix(1) >= 0, Ix(2) >= 0, Ix(3) >= 0)
                Fc.SetPropertiesFrom(Me)
                EntitySet.Add(Fc)
            Next
        End Sub
    End Class

    Public Enum PolyMeshType
        SimpleMesh = 0
        QuadSurfaceMesh = 5
        CubicSurfaceMesh = 6
        BezierSurfaceMesh = 8
    End Enum

    Public Class PolygonMeshVertex
        Inherits Entity
        Public Property Position As Point3d
        Public Sub New()
        End Sub
        Public Sub New(ByVal Position As Point3d)
            Me.Position = Position
        End Sub
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            Position = Position.TransformBy(Transform)
        End Sub
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return {Position}
        End Function
    End Class

    ''' <summary>An M by N grid of vertices (row by row).</summary>
    Public Class PolygonMesh
        Inherits Entity
        Implements IEnumerable
        Friend Vertices As New StateList(Of PolygonMeshVertex)
        Public Property PolyMeshType As PolyMeshType
        Public Property MSize As Short
        Public Property NSize As Short
        Public Property IsMClosed As Boolean
        Public Property IsNClosed As Boolean
        Public Sub New()
        End Sub
        Public Sub New(ByVal MeshType As PolyMeshType, ByVal MSize As Short, ByVal NSize As Short, ByVal Vertices As Point3dCollection, ByVal IsMClosed As Boolean, ByVal IsNClosed As Boolean)
            PolyMeshType = MeshType : Me.MSize = MSize : Me.NSize = NSize : Me.IsMClosed = IsMClosed : Me.IsNClosed = IsNClosed
            For Each P As Point3d In Vertices
                AppendVertex(New PolygonMeshVertex(P))
            Next
        End Sub
        Public Function AppendVertex(ByVal Vertex As PolygonMeshVertex) As ObjectId
            Vertices.Add(Vertex)
            If Db IsNot Nothing Then Db.AddObject(Vertex, Me) Else Vertex.Owner = Me
            Return Vertex.ObjectId
        End Function
        Friend Overrides Sub OnAppended()
            MyBase.OnAppended()
            For Each V As PolygonMeshVertex In Vertices
                If V.Db Is Nothing Then Db.AddObject(V, Me)
            Next
        End Sub
        Friend Overrides Sub ForgetChild(ByVal Child As DBObject)
            Vertices.Remove(TryCast(Child, PolygonMeshVertex))
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim Live As List(Of PolygonMeshVertex) = Vertices.Where(Function(V) Not V.IsErased).ToList()
            If Db Is Nothing Then Return Live.GetEnumerator()
            Return Live.Select(Function(V) V.ObjectId).ToList().GetEnumerator()
        End Function
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            For Each V As PolygonMeshVertex In Vertices
                V.TransformBy(Transform)
            Next
        End Sub
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return Vertices.Where(Function(V) Not V.IsErased).Select(Function(V) V.Position).ToList()
        End Function
        ''' <summary>One 3D face per grid cell.</summary>
        Public Overrides Sub Explode(ByVal EntitySet As DBObjectCollection)
            Dim P As List(Of Point3d) = Vertices.Select(Function(V) V.Position).ToList()
            Dim M As Integer = MSize, N As Integer = NSize
            For I As Integer = 0 To If(IsMClosed, M - 1, M - 2)
                For J As Integer = 0 To If(IsNClosed, N - 1, N - 2)
                    Dim I1 As Integer = (I + 1) Mod M, J1 As Integer = (J + 1) Mod N
                    Dim F As New Face(P(I * N + J), P(I * N + J1), P(I1 * N + J1), P(I1 * N + J), True, True, True, True)
                    F.SetPropertiesFrom(Me)
                    EntitySet.Add(F)
                Next
            Next
        End Sub
    End Class

    ''' <summary>A subdivision mesh: its vertices and its face list (count, then that many vertex indices, per face).</summary>
    Public Class SubDMesh
        Inherits Entity
        Friend VertexList As New StateList(Of Point3d)
        Friend FaceList As New StateList(Of Integer)
        Public Property SmoothLevel As Integer
        Public Sub New()
        End Sub
        Public Sub SetSubDMesh(ByVal VertexArray As Point3dCollection, ByVal IndexArray As Int32Collection, ByVal SmoothLevel As Integer)
            VertexList.Clear() : VertexList.AddRange(VertexArray.Cast(Of Point3d)())
            FaceList.Clear() : FaceList.AddRange(IndexArray.Cast(Of Integer)())
            Me.SmoothLevel = SmoothLevel
        End Sub
        Public ReadOnly Property Vertices As Point3dCollection
            Get
                Return New Point3dCollection(VertexList.ToArray())
            End Get
        End Property
        Public ReadOnly Property FaceArray As Int32Collection
            Get
                Return New Int32Collection(FaceList.ToArray())
            End Get
        End Property
        Public ReadOnly Property NumberOfVertices As Integer
            Get
                Return VertexList.Count
            End Get
        End Property
        Public ReadOnly Property NumberOfFaces As Integer
            Get
                Dim N As Integer = 0, I As Integer = 0
                While I < FaceList.Count
                    N += 1 : I += FaceList(I) + 1
                End While
                Return N
            End Get
        End Property
        ''' <summary>A face's colour: the mesh's own (the stand-in keeps no per-face colours).</summary>
        Public Function GetSubentColor(ByVal Id As SubentityId) As Colors.Color
            Return Color
        End Function
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            For I As Integer = 0 To VertexList.Count - 1
                VertexList(I) = VertexList(I).TransformBy(Transform)
            Next
        End Sub
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return VertexList.ToList()
        End Function
        ''' <summary>Three- and four-sided faces as 3D faces (longer faces as fans of triangles).</summary>
        Public Overrides Sub Explode(ByVal EntitySet As DBObjectCollection)
            Dim I As Integer = 0
            While I < FaceList.Count
                Dim N As Integer = FaceList(I)
                Dim Ix As Integer() = FaceList.Skip(I + 1).Take(N).ToArray()
                If N = 4 Then
                    EntitySet.Add(New Face(VertexList(Ix(0)), VertexList(Ix(1)), VertexList(Ix(2)), VertexList(Ix(3)), True, True, True, True))
                Else
                    For K As Integer = 1 To N - 2
                        EntitySet.Add(New Face(VertexList(Ix(0)), VertexList(Ix(K)), VertexList(Ix(K + 1)), VertexList(Ix(K + 1)), True, True, True, True))
                    Next
                End If
                I += N + 1
            End While
            For Each E As Entity In EntitySet
                If E.Layer = "" Then E.SetPropertiesFrom(Me)
            Next
        End Sub
    End Class

    Public Enum SubentityType
        Null = 0
        Face = 1
        Edge = 2
        Vertex = 3
    End Enum

    Public Structure SubentityId
        Public ReadOnly Property Type As SubentityType
        Public ReadOnly Property Index As IntPtr
        Public Sub New(ByVal Type As SubentityType, ByVal Index As IntPtr)
            _Type = Type : _Index = Index
        End Sub
    End Structure

    Public Structure FullSubentityPath
        Private ReadOnly Ids As ObjectId()
        Public ReadOnly Property SubentId As SubentityId
        Public Sub New(ByVal Ids As ObjectId(), ByVal SubentId As SubentityId)
            Me.Ids = Ids : _SubentId = SubentId
        End Sub
        Public Function GetObjectIds() As ObjectId()
            Return If(Ids, New ObjectId() {})
        End Function
    End Structure

    Public Enum BooleanOperationType
        BoolUnite = 0
        BoolIntersect = 1
        BoolSubtract = 2
    End Enum

    ''' <summary>A planar region: its boundary loops (closed curves) and holes. Area, explode and boolean operations (RegionMath) are real.</summary>
    Public Class Region
        Inherits Entity
        Friend Loops As New StateList(Of Curve)
        Friend Holes As New StateList(Of Curve)
        Public Sub New()
        End Sub
        ''' <summary>One region per closed curve of the set, and one per smallest loop the open curves form end to end.</summary>
        Public Shared Function CreateFromCurves(ByVal Curves As DBObjectCollection) As DBObjectCollection
            Dim Res As New DBObjectCollection()
            Dim Open As New List(Of Curve)
            For Each O As DBObject In Curves
                Dim C As Curve = TryCast(O, Curve)
                If C Is Nothing Then Continue For
                If Not C.Closed AndAlso Not C.StartPoint.IsEqualTo(C.EndPoint) Then Open.Add(C) : Continue For
                Dim R As New Region()
                R.Loops.Add(CType(C.Clone(), Curve))
                Res.Add(R)
            Next
            For Each L As Polyline In RegionMath.Faces(Open)
                Dim R As New Region()
                R.Loops.Add(L)
                Res.Add(R)
            Next
            If Res.Count = 0 Then Throw New Runtime.Exception(ErrorStatus.InvalidInput, "no closed curves for a region")
            Return Res
        End Function
        Public ReadOnly Property Area As Double
            Get
                Return Loops.Sum(Function(L) L.Area) - Holes.Sum(Function(L) L.Area)
            End Get
        End Property
        Public ReadOnly Property Perimeter As Double
            Get
                Return Loops.Concat(Holes).Sum(Function(L) L.GetDistanceAtParameter(L.EndParam))
            End Get
        End Property
        ''' <summary>This region becomes the union, intersection or difference of the two (its loops and holes as closed polylines); the other is left empty.</summary>
        Public Sub BooleanOperation(ByVal Operation As BooleanOperationType, ByVal Other As Region)
            RegionMath.Combine(Operation, Loops.ToList(), Holes.ToList(), Other.Loops.ToList(), Other.Holes.ToList(), Loops, Holes)
            Other.Loops.Clear() : Other.Holes.Clear()
        End Sub
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            For Each L As Curve In Loops.Concat(Holes)
                L.TransformBy(Transform)
            Next
        End Sub
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return Loops.SelectMany(Function(L) L.ExtentPoints()).ToList()
        End Function
        Public Overrides Sub Explode(ByVal EntitySet As DBObjectCollection)
            For Each L As Curve In Loops.Concat(Holes)
                Dim Parts As New DBObjectCollection()
                Try
                    L.Explode(Parts)
                Catch Ex As Runtime.Exception
                    Parts.Add(L.Clone())
                End Try
                For Each P As Entity In Parts
                    P.SetPropertiesFrom(Me) : EntitySet.Add(P)
                Next
            Next
        End Sub
    End Class

    ''' <summary>A 3D solid: kept as its corner points (a frustum made by CreateFrustum); STL output writes its side faces.</summary>
    Public Class Solid3d
        Inherits Entity
        Friend Bottom As New StateList(Of Point3d)
        Friend Top As New StateList(Of Point3d)
        Public Property RecordHistory As Boolean
        Public Property ShowHistory As Boolean
        Public Sub New()
        End Sub
        ''' <summary>A frustum along Z centred on the origin, its ends as 64-sided polygons.</summary>
        Public Sub CreateFrustum(ByVal Height As Double, ByVal XRadius As Double, ByVal YRadius As Double, ByVal TopXRadius As Double)
            Bottom.Clear() : Top.Clear()
            Dim K As Double = If(XRadius = 0, 1, TopXRadius / XRadius)
            For I As Integer = 0 To 63
                Dim A As Double = 2 * Math.PI * I / 64
                Bottom.Add(New Point3d(XRadius * Math.Cos(A), YRadius * Math.Sin(A), -Height / 2))
                Top.Add(New Point3d(TopXRadius * Math.Cos(A), YRadius * K * Math.Sin(A), Height / 2))
            Next
        End Sub
        Public Sub CreateBox(ByVal XLen As Double, ByVal YLen As Double, ByVal ZLen As Double)
            Bottom.Clear() : Top.Clear()
            For Each Sg As Double() In {New Double() {-1, -1}, New Double() {1, -1}, New Double() {1, 1}, New Double() {-1, 1}}
                Bottom.Add(New Point3d(Sg(0) * XLen / 2, Sg(1) * YLen / 2, -ZLen / 2))
                Top.Add(New Point3d(Sg(0) * XLen / 2, Sg(1) * YLen / 2, ZLen / 2))
            Next
        End Sub
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            For I As Integer = 0 To Bottom.Count - 1
                Bottom(I) = Bottom(I).TransformBy(Transform)
            Next
            For I As Integer = 0 To Top.Count - 1
                Top(I) = Top(I).TransformBy(Transform)
            Next
        End Sub
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return Bottom.Concat(Top).ToList()
        End Function
        ''' <summary>Writes the solid's triangles as ASCII STL.</summary>
        Public Sub StlOut(ByVal FileName As String, ByVal AsciiFormat As Boolean)
            Dim Sb As New Text.StringBuilder()
            Dim Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
            Sb.AppendLine("solid stand-in")
            Dim Facets As New List(Of Point3d())
            Dim Tri = Sub(A As Point3d, B As Point3d, C As Point3d)
                          Dim N As Vector3d = A.GetVectorTo(B).CrossProduct(A.GetVectorTo(C))
                          If N.Length = 0 Then Return
                          N = N.GetNormal()
                          Sb.AppendLine(String.Format(Inv, "facet normal {0} {1} {2}", N.X, N.Y, N.Z)).AppendLine("outer loop")
                          For Each P As Point3d In {A, B, C}
                              Sb.AppendLine(String.Format(Inv, "vertex {0} {1} {2}", P.X, P.Y, P.Z))
                          Next
                          Sb.AppendLine("endloop").AppendLine("endfacet")
                          Facets.Add({New Point3d(N.X, N.Y, N.Z), A, B, C})
                      End Sub
            Dim N2 As Integer = Bottom.Count
            Dim Cb As Point3d = New Point3d(Bottom.Average(Function(P) P.X), Bottom.Average(Function(P) P.Y), Bottom.Average(Function(P) P.Z))
            Dim Ct As Point3d = New Point3d(Top.Average(Function(P) P.X), Top.Average(Function(P) P.Y), Top.Average(Function(P) P.Z))
            For I As Integer = 0 To N2 - 1
                Dim J As Integer = (I + 1) Mod N2
                Tri(Bottom(I), Bottom(J), Top(J)) : Tri(Bottom(I), Top(J), Top(I))
                Tri(Cb, Bottom(J), Bottom(I)) : Tri(Ct, Top(I), Top(J))
            Next
            Sb.AppendLine("endsolid stand-in")
            If AsciiFormat Then IO.File.WriteAllText(FileName, Sb.ToString()) : Return
            ' Binary STL: 80-byte header, facet count, then per facet the normal and three corners as singles and a
            ' 2-byte attribute count.
            Using W As New IO.BinaryWriter(IO.File.Create(FileName))
                W.Write(New Byte(79) {})
                W.Write(CUInt(Facets.Count))
                For Each F As Point3d() In Facets
                    For Each P As Point3d In F
                        W.Write(CSng(P.X)) : W.Write(CSng(P.Y)) : W.Write(CSng(P.Z))
                    Next
                    W.Write(CUShort(0))
                Next
            End Using
        End Sub
    End Class

    ''' <summary>A surface (of the AutoCAD kind): kept as a plain entity.</summary>
    Public Class Surface
        Inherits Entity
        ''' <summary>
        ''' The body is empty, so a surface keeps its place under any transform in this stub, unlike
        ''' AutoCAD, where TransformBy moves the surface's geometry.
        ''' </summary>
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
        End Sub
    End Class

End Namespace
