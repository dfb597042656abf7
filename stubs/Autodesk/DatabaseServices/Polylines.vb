' Stand-in for the host's .NET API (Autodesk.AutoCAD.DatabaseServices): lightweight polyline and 3D polyline.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    ''' <summary>Stand-in's own: one vertex of a lightweight polyline.</summary>
    Friend Structure PlVertex
        Friend Point As Point2d
        Friend Bulge As Double
        Friend StartWidth As Double
        Friend EndWidth As Double
    End Structure

    <DxfName("LWPOLYLINE")>
    Partial Public Class Polyline
        Inherits Curve
        Friend Verts As New StateList(Of PlVertex)
        Friend IsClosed As Boolean
        Public Property Elevation As Double
        Public Property Thickness As Double
        Public Property Plinegen As Boolean
        ''' <summary>
        ''' Here the normal is always the Z axis and cannot be set. AutoCAD's Polyline.Normal can be
        ''' set, so there a polyline can lie in any plane.
        ''' </summary>
        Public ReadOnly Property Normal As Vector3d
            Get
                Return Vector3d.ZAxis
            End Get
        End Property

        Public Sub New()
        End Sub
        ''' <summary>
        ''' AutoCAD only uses this vertex count to reserve room. This stub ignores it. Both start
        ''' with no vertices.
        ''' </summary>
        Public Sub New(ByVal Vertices As Integer)
        End Sub

        Public ReadOnly Property NumberOfVertices As Integer
            Get
                Return Verts.Count
            End Get
        End Property
        Public Shadows Property Closed As Boolean
            Get
                Return IsClosed
            End Get
            Set(ByVal Value As Boolean)
                IsClosed = Value
            End Set
        End Property
        Friend Overrides Function ClosedCurve() As Boolean
            Return IsClosed
        End Function
        Public Sub AddVertexAt(ByVal Index As Integer, ByVal Pt As Point2d, ByVal Bulge As Double, ByVal StartWidth As Double, ByVal EndWidth As Double)
            Verts.Insert(Index, New PlVertex With {.Point = Pt, .Bulge = Bulge, .StartWidth = StartWidth, .EndWidth = EndWidth})
        End Sub
        Public Sub RemoveVertexAt(ByVal Index As Integer)
            Verts.RemoveAt(Index)
        End Sub
        Public Function GetPoint2dAt(ByVal Index As Integer) As Point2d
            Return Verts(Index).Point
        End Function
        Public Function GetPoint3dAt(ByVal Index As Integer) As Point3d
            Dim P As Point2d = Verts(Index).Point
            Return New Point3d(P.X, P.Y, Elevation)
        End Function
        Public Sub SetPointAt(ByVal Index As Integer, ByVal Pt As Point2d)
            Dim V As PlVertex = Verts(Index) : V.Point = Pt : Verts(Index) = V
        End Sub
        Public Function GetBulgeAt(ByVal Index As Integer) As Double
            Return Verts(Index).Bulge
        End Function
        Public Sub SetBulgeAt(ByVal Index As Integer, ByVal Bulge As Double)
            Dim V As PlVertex = Verts(Index) : V.Bulge = Bulge : Verts(Index) = V
        End Sub
        Public Function GetStartWidthAt(ByVal Index As Integer) As Double
            Return Verts(Index).StartWidth
        End Function
        Public Function GetEndWidthAt(ByVal Index As Integer) As Double
            Return Verts(Index).EndWidth
        End Function
        Public Sub SetStartWidthAt(ByVal Index As Integer, ByVal Width As Double)
            Dim V As PlVertex = Verts(Index) : V.StartWidth = Width : Verts(Index) = V
        End Sub
        Public Sub SetEndWidthAt(ByVal Index As Integer, ByVal Width As Double)
            Dim V As PlVertex = Verts(Index) : V.EndWidth = Width : Verts(Index) = V
        End Sub
        Public ReadOnly Property HasBulges As Boolean
            Get
                Return Verts.Any(Function(V) V.Bulge <> 0)
            End Get
        End Property
        Public ReadOnly Property HasWidth As Boolean
            Get
                Return Verts.Any(Function(V) V.StartWidth <> 0 OrElse V.EndWidth <> 0)
            End Get
        End Property
        <NoFile>
        Public Property ConstantWidth As Double
            Get
                If Verts.Count = 0 Then Return 0
                Dim W As Double = Verts(0).StartWidth
                If Verts.Any(Function(V) V.StartWidth <> W OrElse V.EndWidth <> W) Then Throw New Runtime.Exception(ErrorStatus.NotApplicable, "not a constant width")
                Return W
            End Get
            Set(ByVal Value As Double)
                For I As Integer = 0 To Verts.Count - 1
                    Dim V As PlVertex = Verts(I) : V.StartWidth = Value : V.EndWidth = Value : Verts(I) = V
                Next
            End Set
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return SegLength()
            End Get
        End Property

        Friend Overrides Function Segs() As List(Of Seg)
            Dim Lst As New List(Of Seg)
            Dim N As Integer = Verts.Count
            If N = 0 Then Throw New Runtime.Exception(ErrorStatus.InvalidInput, "polyline without vertices")
            If N = 1 Then Lst.Add(Seg.Line(GetPoint3dAt(0), GetPoint3dAt(0))) : Return Lst
            For I As Integer = 0 To If(IsClosed, N - 1, N - 2)
                Lst.Add(Seg.FromBulge(GetPoint3dAt(I), GetPoint3dAt((I + 1) Mod N), Verts(I).Bulge))
            Next
            Return Lst
        End Function
        Public Overrides ReadOnly Property EndParam As Double
            Get
                Return If(Verts.Count <= 1, 0, MyBase.EndParam)
            End Get
        End Property

        Friend Overrides Function SubCurve(ByVal P0 As Double, ByVal P1 As Double) As Curve
            Dim Res As New Polyline() With {.Elevation = Elevation, .Thickness = Thickness, .Plinegen = Plinegen}
            Dim S As List(Of Seg) = Segs()
            Dim Wrap As Boolean = P1 <= P0
            Dim Stop1 As Double = If(Wrap, P1 + S.Count, P1)
            Dim Cur As Double = P0
            While Cur < Stop1 - 0.000000001
                Dim K As Integer = CInt(Math.Floor(Cur + 0.000000001))
                Dim Nxt As Double = Math.Min(K + 1, Stop1)
                Dim Pc As Seg = S(K Mod S.Count)
                Dim T0 As Double = Cur - K, T1 As Double = Nxt - K
                Dim A As Point3d = Pc.PointAt(T0)
                Dim Bu As Double = 0
                If Pc.IsArc Then
                    Bu = Math.Tan(Pc.Sweep * (T1 - T0) / 4)
                    If Pc.Normal.Z < 0 Then Bu = -Bu
                End If
                Res.AddVertexAt(Res.NumberOfVertices, New Point2d(A.X, A.Y), Bu, 0, 0)
                Cur = Nxt
            End While
            Dim Pe As Point3d = S(CInt(Math.Min(Math.Floor(Stop1 - 0.000000001), S.Count * 2 - 1)) Mod S.Count).PointAt(Stop1 - Math.Floor(Stop1 - 0.000000001))
            Res.AddVertexAt(Res.NumberOfVertices, New Point2d(Pe.X, Pe.Y), 0, 0, 0)
            Return Res
        End Function

        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            Dim Ex As Vector3d = Vector3d.XAxis.TransformBy(Transform), Ey As Vector3d = Vector3d.YAxis.TransformBy(Transform)
            Dim Mirror As Boolean = Ex.X * Ey.Y - Ex.Y * Ey.X < 0
            Dim Sc As Double = Ex.Length
            For I As Integer = 0 To Verts.Count - 1
                ' Only the X and Y of each transformed vertex are kept, and the normal stays the Z
                ' axis. A transform that tilts the plane therefore flattens the polyline onto XY
                ' in this stub, whereas AutoCAD carries the polyline's normal along with the
                ' transform.
                Dim P As Point3d = GetPoint3dAt(I).TransformBy(Transform)
                Dim V As PlVertex = Verts(I)
                V.Point = New Point2d(P.X, P.Y)
                If Mirror Then V.Bulge = -V.Bulge
                V.StartWidth *= Sc : V.EndWidth *= Sc
                Verts(I) = V
            Next
            If Verts.Count > 0 Then Elevation = New Point3d(0, 0, Elevation).TransformBy(Transform).Z Else Elevation = New Point3d(0, 0, Elevation).TransformBy(Transform).Z
        End Sub

        Friend Overrides Sub Reverse()
            Dim N As Integer = Verts.Count
            Dim Old As List(Of PlVertex) = Verts.ToList()
            For I As Integer = 0 To N - 1
                Dim Src As PlVertex = Old(N - 1 - I)
                ' The segment now leaving vertex I was the one arriving at it.
                Dim SegFrom As Integer = If(IsClosed, (2 * N - 2 - I) Mod N, N - 2 - I)
                Dim V As New PlVertex With {.Point = Src.Point}
                If SegFrom >= 0 Then V.Bulge = -Old(SegFrom).Bulge : V.StartWidth = Old(SegFrom).EndWidth : V.EndWidth = Old(SegFrom).StartWidth
                Verts(I) = V
            Next
        End Sub

        Public Overrides Sub Explode(ByVal EntitySet As DBObjectCollection)
            For Each S As Seg In Segs()
                Dim E As Curve
                If S.IsArc Then
                    Dim A As New Arc()
                    A.SetFromSeg(S, Vector3d.ZAxis)
                    E = A
                Else
                    E = New Line(S.P0, S.P1)
                End If
                E.SetPropertiesFrom(Me)
                EntitySet.Add(E)
            Next
        End Sub

        Public Overrides Function GetOffsetCurves(ByVal OffsetDist As Double) As DBObjectCollection
            Dim Off As List(Of Seg) = OffsetChain.Offset(Segs(), OffsetDist, IsClosed)
            Dim Res As New DBObjectCollection()
            If Off.Count = 0 Then Return Res
            Dim P As New Polyline() With {.Elevation = Elevation, .Thickness = Thickness, .Plinegen = Plinegen, .IsClosed = IsClosed}
            For K As Integer = 0 To Off.Count - 1
                P.AddVertexAt(K, New Point2d(Off(K).P0.X, Off(K).P0.Y), OffsetChain.BulgeOf(Off(K)), 0, 0)
            Next
            If Not IsClosed Then P.AddVertexAt(Off.Count, New Point2d(Off(Off.Count - 1).P1.X, Off(Off.Count - 1).P1.Y), 0, 0, 0)
            P.SetPropertiesFrom(Me)
            Res.Add(P)
            Return Res
        End Function
    End Class

    Public Enum Poly3dType
        SimplePoly = 0
        QuadSplinePoly = 1
        CubicSplinePoly = 2
    End Enum

    Public Enum Vertex3dType
        SimpleVertex = 0
        ControlVertex = 1
        FitVertex = 2
    End Enum

    <DxfName("VERTEX")>
    Public Class PolylineVertex3d
        Inherits Entity
        Public Property Position As Point3d
        Public Property VertexType As Vertex3dType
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

    ''' <summary>Stand-in's own: a polyline whose vertices are child objects.</summary>
    Public MustInherit Class VertexPolyline(Of TVertex As Entity)
        Inherits Curve
        Implements IEnumerable
        Friend Vertices As New StateList(Of TVertex)
        Friend IsClosed As Boolean

        Public Shadows Property Closed As Boolean
            Get
                Return IsClosed
            End Get
            Set(ByVal Value As Boolean)
                IsClosed = Value
            End Set
        End Property
        Friend Overrides Function ClosedCurve() As Boolean
            Return IsClosed
        End Function
        Friend MustOverride Function VertexPoint(ByVal V As TVertex) As Point3d
        Friend Function Live() As List(Of TVertex)
            Return Vertices.Where(Function(V) Not V.IsErased).ToList()
        End Function
        Public Function AppendVertex(ByVal Vertex As TVertex) As ObjectId
            Vertices.Add(Vertex)
            If Db IsNot Nothing Then Db.AddObject(Vertex, Me) Else Vertex.Owner = Me
            Return Vertex.ObjectId
        End Function
        Friend Overrides Sub OnAppended()
            MyBase.OnAppended()
            For Each V As TVertex In Vertices
                If V.Db Is Nothing Then Db.AddObject(V, Me)
                V.Layer = Layer
            Next
        End Sub
        Friend Overrides Sub ForgetChild(ByVal Child As DBObject)
            Vertices.Remove(TryCast(Child, TVertex))
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            ' Resident: the vertices' ids, as the host gives; otherwise the vertex objects themselves.
            If Db Is Nothing Then Return Live().GetEnumerator()
            Return Live().Select(Function(V) V.ObjectId).ToList().GetEnumerator()
        End Function
        Public ReadOnly Property Length As Double
            Get
                Return SegLength()
            End Get
        End Property
        Friend Overrides Function Segs() As List(Of Seg)
            Dim Pts As List(Of Point3d) = Live().Select(Function(V) VertexPoint(V)).ToList()
            If Pts.Count = 0 Then Throw New Runtime.Exception(ErrorStatus.InvalidInput, "polyline without vertices")
            Dim Lst As New List(Of Seg)
            If Pts.Count = 1 Then Lst.Add(Seg.Line(Pts(0), Pts(0))) : Return Lst
            For I As Integer = 0 To If(IsClosed, Pts.Count - 1, Pts.Count - 2)
                Lst.Add(Seg.Line(Pts(I), Pts((I + 1) Mod Pts.Count)))
            Next
            Return Lst
        End Function
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            For Each V As TVertex In Vertices
                V.TransformBy(Transform)
            Next
        End Sub
        Friend Overrides Sub Reverse()
            Vertices.Reverse()
        End Sub
        Friend Function SubPoints(ByVal P0 As Double, ByVal P1 As Double) As List(Of Point3d)
            Dim S As List(Of Seg) = Segs()
            Dim Stop1 As Double = If(P1 <= P0, P1 + S.Count, P1)
            Dim Pts As New List(Of Point3d) From {S(CInt(Math.Floor(P0)) Mod S.Count).PointAt(P0 - Math.Floor(P0))}
            Dim K As Integer = CInt(Math.Floor(P0)) + 1
            While K < Stop1 - 0.000000001
                Pts.Add(S(K Mod S.Count).P0)
                K += 1
            End While
            Dim Ke As Integer = CInt(Math.Floor(Stop1 - 0.000000001))
            Pts.Add(S(Ke Mod S.Count).PointAt(Stop1 - Ke))
            Return Pts
        End Function
    End Class

    <Autodesk.AutoCAD.Runtime.ClassName("AcDb3dPolyline")>
    <DxfName("POLYLINE")>
    Public Class Polyline3d
        Inherits VertexPolyline(Of PolylineVertex3d)
        Public Property PolyType As Poly3dType
        Public Sub New()
        End Sub
        Public Sub New(ByVal PolyType As Poly3dType, ByVal Vertices As Point3dCollection, ByVal Closed As Boolean)
            Me.PolyType = PolyType : IsClosed = Closed
            For Each P As Point3d In Vertices
                AppendVertex(New PolylineVertex3d(P))
            Next
        End Sub
        Friend Overrides Function VertexPoint(ByVal V As PolylineVertex3d) As Point3d
            Return V.Position
        End Function
        Friend Overrides Function SubCurve(ByVal P0 As Double, ByVal P1 As Double) As Curve
            Dim Pc As New Point3dCollection(SubPoints(P0, P1).ToArray())
            Return New Polyline3d(PolyType, Pc, False)
        End Function
        Public Overrides Sub Explode(ByVal EntitySet As DBObjectCollection)
            For Each S As Seg In Segs()
                Dim L As New Line(S.P0, S.P1)
                L.SetPropertiesFrom(Me)
                EntitySet.Add(L)
            Next
        End Sub
        Public Overrides Function GetOffsetCurves(ByVal OffsetDist As Double) As DBObjectCollection
            Dim Off As List(Of Seg) = OffsetChain.Offset(Segs(), OffsetDist, IsClosed)
            Dim Pc As New Point3dCollection()
            For Each S As Seg In Off
                Pc.Add(S.P0)
            Next
            If Not IsClosed AndAlso Off.Count > 0 Then Pc.Add(Off(Off.Count - 1).P1)
            Dim P As New Polyline3d(PolyType, Pc, IsClosed)
            P.SetPropertiesFrom(Me)
            Return New DBObjectCollection() From {P}
        End Function
    End Class

    Public Enum Poly2dType
        SimplePoly = 0
        FitCurvePoly = 1
        QuadSplinePoly = 2
        CubicSplinePoly = 3
    End Enum

    Public Enum Vertex2dType
        SimpleVertex = 0
        CurveFitVertex = 1
        SplineFitVertex = 8
        SplineControlVertex = 9
    End Enum

    <DxfName("VERTEX")>
    Public Class Vertex2d
        Inherits Entity
        Public Property Position As Point3d
        Public Property VertexType As Vertex2dType
        Public Property Bulge As Double
        Public Property StartWidth As Double
        Public Property EndWidth As Double
        Public Property Tangent As Double
        Public Sub New()
        End Sub
        Public Sub New(ByVal Position As Point3d, ByVal Bulge As Double, ByVal StartWidth As Double, ByVal EndWidth As Double, ByVal Tangent As Double)
            Me.Position = Position : Me.Bulge = Bulge : Me.StartWidth = StartWidth : Me.EndWidth = EndWidth : Me.Tangent = Tangent
        End Sub
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            Position = Position.TransformBy(Transform)
        End Sub
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return {Position}
        End Function
    End Class

    ''' <summary>The old-style 2D polyline: vertices at Elevation, positions' Z ignored.</summary>
    <Autodesk.AutoCAD.Runtime.ClassName("AcDb2dPolyline")>
    <DxfName("POLYLINE")>
    Public Class Polyline2d
        Inherits VertexPolyline(Of Vertex2d)
        Public Property PolyType As Poly2dType
        Public Property Elevation As Double
        Public Property Thickness As Double
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Sub New()
        End Sub
        Public Sub New(ByVal PolyType As Poly2dType, ByVal Vertices As Point3dCollection, ByVal Elevation As Double, ByVal Closed As Boolean, ByVal StartWidth As Double, ByVal EndWidth As Double, ByVal Bulges As IEnumerable(Of Double))
            Me.PolyType = PolyType : Me.Elevation = Elevation : IsClosed = Closed
            Dim Bl As List(Of Double) = If(Bulges Is Nothing, New List(Of Double), Bulges.ToList())
            For I As Integer = 0 To Vertices.Count - 1
                AppendVertex(New Vertex2d(Vertices(I), If(I < Bl.Count, Bl(I), 0), StartWidth, EndWidth, 0))
            Next
        End Sub
        <NoFile>
        Public Property ConstantWidth As Double
            Get
                Dim L As List(Of Vertex2d) = Live()
                Return If(L.Count = 0, 0, L(0).StartWidth)
            End Get
            Set(ByVal Value As Double)
                For Each V As Vertex2d In Vertices
                    V.StartWidth = Value : V.EndWidth = Value
                Next
            End Set
        End Property
        Friend Overrides Function VertexPoint(ByVal V As Vertex2d) As Point3d
            Return New Point3d(V.Position.X, V.Position.Y, Elevation)
        End Function
        Friend Overrides Function Segs() As List(Of Seg)
            Dim L As List(Of Vertex2d) = Live()
            If L.Count < 2 Then Return MyBase.Segs()
            Dim Lst As New List(Of Seg)
            For I As Integer = 0 To If(IsClosed, L.Count - 1, L.Count - 2)
                Lst.Add(Seg.FromBulge(VertexPoint(L(I)), VertexPoint(L((I + 1) Mod L.Count)), L(I).Bulge))
            Next
            Return Lst
        End Function
        Public Overrides Sub Explode(ByVal EntitySet As DBObjectCollection)
            For Each S As Seg In Segs()
                Dim E As Curve
                If S.IsArc Then
                    Dim A As New Arc()
                    ' Exploded arcs always get the Z axis as their normal here, and Segs never
                    ' reads Normal. In AutoCAD, the pieces of an exploded 2D polyline lie in the
                    ' polyline's own plane.
                    A.SetFromSeg(S, Vector3d.ZAxis)
                    E = A
                Else
                    E = New Line(S.P0, S.P1)
                End If
                E.SetPropertiesFrom(Me)
                EntitySet.Add(E)
            Next
        End Sub
    End Class

End Namespace
