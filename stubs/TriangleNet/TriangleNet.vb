' Stand-in for the Triangle.NET library (not served): the members 003/TinSurface.vb calls (Vertex, GenericMesher.Triangulate, IMesh.Triangles, Triangle.GetVertex), on a plain Bowyer-Watson Delaunay triangulation of the plan points.

Namespace TriangleNet.Geometry

    ''' <summary>A plan point. ID is its index in the list handed to the mesher; Label keeps the third constructor argument.</summary>
    Public Class Vertex
        Public Property X As Double
        Public Property Y As Double
        Public Property ID As Integer
        Public Property Label As Integer

        Public Sub New()
        End Sub

        Public Sub New(ByVal x As Double, ByVal y As Double)
            Me.X = x : Me.Y = y
        End Sub

        Public Sub New(ByVal x As Double, ByVal y As Double, ByVal mark As Integer)
            Me.X = x : Me.Y = y : Me.Label = mark
        End Sub
    End Class

End Namespace

Namespace TriangleNet.Topology

    ''' <summary>A triangle of the mesh; its vertices run counter-clockwise.</summary>
    Public Class Triangle
        Private ReadOnly _Vtx(2) As TriangleNet.Geometry.Vertex
        Public Property ID As Integer

        Public Sub New(ByVal a As TriangleNet.Geometry.Vertex, ByVal b As TriangleNet.Geometry.Vertex, ByVal c As TriangleNet.Geometry.Vertex)
            _Vtx(0) = a : _Vtx(1) = b : _Vtx(2) = c
        End Sub

        Public Function GetVertex(ByVal index As Integer) As TriangleNet.Geometry.Vertex
            Return _Vtx(index)
        End Function
    End Class

End Namespace

Namespace TriangleNet.Meshing

    Public Interface IMesh
        ReadOnly Property Vertices As ICollection(Of TriangleNet.Geometry.Vertex)
        ReadOnly Property Triangles As ICollection(Of TriangleNet.Topology.Triangle)
    End Interface

    ''' <summary>The result of a triangulation: the vertices used (duplicates left out) and the triangles.</summary>
    Public Class Mesh
        Implements IMesh
        Private ReadOnly _Vertices As New List(Of TriangleNet.Geometry.Vertex)
        Private ReadOnly _Triangles As New List(Of TriangleNet.Topology.Triangle)

        Public ReadOnly Property Vertices As ICollection(Of TriangleNet.Geometry.Vertex) Implements IMesh.Vertices
            Get
                Return _Vertices
            End Get
        End Property

        Public ReadOnly Property Triangles As ICollection(Of TriangleNet.Topology.Triangle) Implements IMesh.Triangles
            Get
                Return _Triangles
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Delaunay triangulation by incremental insertion (Bowyer-Watson): each point is located by walking
    ''' across neighbours, the triangles whose circumcircle holds it are removed and the hole is fanned
    ''' from the point. Points equal in plan to one already inserted are skipped.
    ''' </summary>
    Public Class GenericMesher

        ' triangle store: vertex indexes (counter-clockwise) and the neighbour opposite each vertex (-1 none)
        Private _TV As New List(Of Integer())
        Private _TN As New List(Of Integer())
        Private _Dead As New List(Of Boolean)
        Private _X() As Double
        Private _Y() As Double

        Public Function Triangulate(ByVal points As IList(Of TriangleNet.Geometry.Vertex)) As IMesh
            Dim Res As New Mesh
            Dim Cnt As Integer = If(points Is Nothing, 0, points.Count)
            For Idx As Integer = 0 To Cnt - 1
                points(Idx).ID = Idx
            Next
            If Cnt < 3 Then Return Res

            ' coordinates relative to the centre of the box, three super-triangle corners at the end
            Dim MinX As Double = Double.MaxValue, MinY As Double = Double.MaxValue
            Dim MaxX As Double = Double.MinValue, MaxY As Double = Double.MinValue
            For Each P In points
                MinX = Math.Min(MinX, P.X) : MaxX = Math.Max(MaxX, P.X)
                MinY = Math.Min(MinY, P.Y) : MaxY = Math.Max(MaxY, P.Y)
            Next
            Dim CenX As Double = (MinX + MaxX) / 2, CenY As Double = (MinY + MaxY) / 2
            Dim Span As Double = Math.Max(MaxX - MinX, MaxY - MinY)
            If Span <= 0 Then Return Res
            ReDim _X(Cnt + 2) : ReDim _Y(Cnt + 2)
            For Idx As Integer = 0 To Cnt - 1
                _X(Idx) = points(Idx).X - CenX : _Y(Idx) = points(Idx).Y - CenY
            Next
            Dim Big As Double = Span * 1000.0
            _X(Cnt) = -Big : _Y(Cnt) = -Big
            _X(Cnt + 1) = Big : _Y(Cnt + 1) = -Big
            _X(Cnt + 2) = 0 : _Y(Cnt + 2) = Big
            _TV.Clear() : _TN.Clear() : _Dead.Clear()
            AddTri(Cnt, Cnt + 1, Cnt + 2, -1, -1, -1)

            ' insertion order: strips across the box, alternating direction, so each walk is short
            Dim Strips As Integer = Math.Max(1, CInt(Math.Sqrt(Cnt / 4.0)))
            Dim Order As List(Of Integer) = Enumerable.Range(0, Cnt).ToList()
            Dim StripOf = Function(i As Integer) Math.Min(Strips - 1, CInt(Math.Floor((_Y(i) + Span / 2) / Span * Strips)))
            Order.Sort(Function(a As Integer, b As Integer)
                           Dim Sa As Integer = StripOf(a), Sb As Integer = StripOf(b)
                           If Sa <> Sb Then Return Sa.CompareTo(Sb)
                           Return If(Sa Mod 2 = 0, _X(a).CompareTo(_X(b)), _X(b).CompareTo(_X(a)))
                       End Function)

            Dim Used(Cnt - 1) As Boolean
            Dim LastTri As Integer = 0
            For Each Idx As Integer In Order
                Dim Found As Integer = Locate(Idx, LastTri)
                If Found < 0 Then Continue For
                Dim Dup As Boolean = False
                For Each V As Integer In _TV(Found)
                    If _X(V) = _X(Idx) AndAlso _Y(V) = _Y(Idx) Then Dup = True
                Next
                If Dup Then Continue For
                LastTri = Insert(Idx, Found)
                Used(Idx) = True
            Next

            For Idx As Integer = 0 To Cnt - 1
                If Used(Idx) Then Res.Vertices.Add(points(Idx))
            Next
            Dim TriId As Integer = 0
            For T As Integer = 0 To _TV.Count - 1
                If _Dead(T) Then Continue For
                Dim V() As Integer = _TV(T)
                If V(0) >= Cnt OrElse V(1) >= Cnt OrElse V(2) >= Cnt Then Continue For
                Dim NewTri As New TriangleNet.Topology.Triangle(points(V(0)), points(V(1)), points(V(2)))
                NewTri.ID = TriId : TriId += 1
                Res.Triangles.Add(NewTri)
            Next
            Return Res
        End Function

        Private Function AddTri(ByVal a As Integer, ByVal b As Integer, ByVal c As Integer, ByVal na As Integer, ByVal nb As Integer, ByVal nc As Integer) As Integer
            _TV.Add(New Integer() {a, b, c})
            _TN.Add(New Integer() {na, nb, nc})
            _Dead.Add(False)
            Return _TV.Count - 1
        End Function

        ' > 0 when c lies left of a->b
        Private Function Orient(ByVal a As Integer, ByVal b As Integer, ByVal c As Integer) As Double
            Return (_X(b) - _X(a)) * (_Y(c) - _Y(a)) - (_Y(b) - _Y(a)) * (_X(c) - _X(a))
        End Function

        ' True when p lies inside the circumcircle of the counter-clockwise triangle t
        Private Function InCircle(ByVal t As Integer, ByVal p As Integer) As Boolean
            Dim V() As Integer = _TV(t)
            Dim Adx As Double = _X(V(0)) - _X(p), Ady As Double = _Y(V(0)) - _Y(p)
            Dim Bdx As Double = _X(V(1)) - _X(p), Bdy As Double = _Y(V(1)) - _Y(p)
            Dim Cdx As Double = _X(V(2)) - _X(p), Cdy As Double = _Y(V(2)) - _Y(p)
            Dim Det As Double = (Adx * Adx + Ady * Ady) * (Bdx * Cdy - Cdx * Bdy) -
                                (Bdx * Bdx + Bdy * Bdy) * (Adx * Cdy - Cdx * Ady) +
                                (Cdx * Cdx + Cdy * Cdy) * (Adx * Bdy - Bdx * Ady)
            Return Det > 0
        End Function

        ' the live triangle holding point p (on its boundary counts), by walking from start
        Private Function Locate(ByVal p As Integer, ByVal start As Integer) As Integer
            Dim T As Integer = start
            If T < 0 OrElse T >= _TV.Count OrElse _Dead(T) Then T = FirstLive()
            Dim Steps As Integer = 0
            Do While T >= 0 AndAlso Steps < _TV.Count + 10
                Dim V() As Integer = _TV(T)
                Dim Moved As Boolean = False
                For K As Integer = 0 To 2
                    Dim E As Integer = (K + Steps) Mod 3
                    If Orient(V((E + 1) Mod 3), V((E + 2) Mod 3), p) < 0 Then
                        If _TN(T)(E) < 0 Then Return -1
                        T = _TN(T)(E) : Moved = True
                        Exit For
                    End If
                Next
                If Not Moved Then Return T
                Steps += 1
            Loop
            ' walk did not settle: search every live triangle
            For Idx As Integer = 0 To _TV.Count - 1
                If _Dead(Idx) Then Continue For
                Dim V() As Integer = _TV(Idx)
                If Orient(V(0), V(1), p) >= 0 AndAlso Orient(V(1), V(2), p) >= 0 AndAlso Orient(V(2), V(0), p) >= 0 Then Return Idx
            Next
            Return -1
        End Function

        Private Function FirstLive() As Integer
            For Idx As Integer = _TV.Count - 1 To 0 Step -1
                If Not _Dead(Idx) Then Return Idx
            Next
            Return -1
        End Function

        ' removes the cavity of triangles whose circumcircle holds p and fans it from p; returns one new triangle
        Private Function Insert(ByVal p As Integer, ByVal seed As Integer) As Integer
            Dim Cavity As New HashSet(Of Integer) From {seed}
            Dim Stack As New Stack(Of Integer)
            Stack.Push(seed)
            Do While Stack.Count > 0
                Dim T As Integer = Stack.Pop()
                For Each Nb As Integer In _TN(T)
                    If Nb >= 0 AndAlso Not Cavity.Contains(Nb) AndAlso InCircle(Nb, p) Then
                        Cavity.Add(Nb) : Stack.Push(Nb)
                    End If
                Next
            Loop

            ' boundary edges a->b (counter-clockwise as seen from inside the cavity) with the triangle beyond
            Dim ByStart As New Dictionary(Of Integer, Integer)
            Dim ByEnd As New Dictionary(Of Integer, Integer)
            Dim NewTris As New List(Of Integer)
            For Each T As Integer In Cavity
                For K As Integer = 0 To 2
                    Dim Nb As Integer = _TN(T)(K)
                    If Nb >= 0 AndAlso Cavity.Contains(Nb) Then Continue For
                    Dim A As Integer = _TV(T)((K + 1) Mod 3), B As Integer = _TV(T)((K + 2) Mod 3)
                    Dim NewT As Integer = AddTri(A, B, p, -1, -1, Nb)
                    If Nb >= 0 Then
                        For J As Integer = 0 To 2
                            If _TN(Nb)(J) = T Then _TN(Nb)(J) = NewT
                        Next
                    End If
                    ByStart(A) = NewT : ByEnd(B) = NewT
                    NewTris.Add(NewT)
                Next
            Next
            For Each T As Integer In Cavity
                _Dead(T) = True
            Next
            For Each NewT As Integer In NewTris
                Dim V() As Integer = _TV(NewT)
                ' opposite a: edge b-p, shared with the triangle whose boundary edge starts at b
                _TN(NewT)(0) = ByStart(V(1))
                ' opposite b: edge p-a, shared with the triangle whose boundary edge ends at a
                _TN(NewT)(1) = ByEnd(V(0))
            Next
            Return NewTris(0)
        End Function

    End Class

End Namespace
