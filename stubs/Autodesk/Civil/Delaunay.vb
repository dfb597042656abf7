' Stand-in's own helper for the host's API (Autodesk.Civil.DatabaseServices): a plain Delaunay triangulation (Bowyer-Watson) and triangle maths.
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.Civil.DatabaseServices

    Friend NotInheritable Class Delaunay
        Private Structure Tri
            Public A As Integer, B As Integer, C As Integer
            Public Cx As Double, Cy As Double, R2 As Double, Rx As Double
        End Structure

        ''' <summary>Triangles (counter-clockwise index triples) of the points, by their XY.</summary>
        Friend Shared Function Triangulate(ByVal Pts As IList(Of Point3d)) As List(Of Integer())
            Dim Res As New List(Of Integer())
            Dim N As Integer = Pts.Count
            If N < 3 Then Return Res
            Dim MinX As Double = Double.MaxValue, MinY As Double = Double.MaxValue, MaxX As Double = Double.MinValue, MaxY As Double = Double.MinValue
            For Each P As Point3d In Pts
                MinX = Math.Min(MinX, P.X) : MinY = Math.Min(MinY, P.Y) : MaxX = Math.Max(MaxX, P.X) : MaxY = Math.Max(MaxY, P.Y)
            Next
            Dim Ox As Double = (MinX + MaxX) / 2, Oy As Double = (MinY + MaxY) / 2
            Dim Sz As Double = Math.Max(Math.Max(MaxX - MinX, MaxY - MinY), 1)
            Dim X(N + 2) As Double, Y(N + 2) As Double
            For I As Integer = 0 To N - 1
                X(I) = Pts(I).X - Ox : Y(I) = Pts(I).Y - Oy
            Next
            ' A far super triangle, so the hull's triangles all form before it is taken away.
            X(N) = -100000 * Sz : Y(N) = -100000 * Sz
            X(N + 1) = 100000 * Sz : Y(N + 1) = -100000 * Sz
            X(N + 2) = 0 : Y(N + 2) = 100000 * Sz
            Dim Tris As New List(Of Tri) From {Make(N, N + 1, N + 2, X, Y)}
            Dim Seen As New HashSet(Of String)
            Dim Eps As Double = Sz * 0.000000001
            ' Points in order of X: a triangle whose circle ends left of the point can take no later point, and is done.
            Dim Done As New List(Of Tri)
            Dim Order As Integer() = Enumerable.Range(0, N).OrderBy(Function(K) X(K)).ToArray()
            For Each I As Integer In Order
                If Not Seen.Add(Math.Round(X(I) / Eps).ToString() & "," & Math.Round(Y(I) / Eps).ToString()) Then Continue For
                Dim Edges As New Dictionary(Of Long, Integer())
                Dim Keep As New List(Of Tri)(Tris.Count + 2)
                For Each T As Tri In Tris
                    If T.Rx < X(I) Then Done.Add(T) : Continue For
                    Dim Dx As Double = X(I) - T.Cx, Dy As Double = Y(I) - T.Cy
                    If Dx * Dx + Dy * Dy < T.R2 Then
                        AddEdge(Edges, T.A, T.B) : AddEdge(Edges, T.B, T.C) : AddEdge(Edges, T.C, T.A)
                    Else
                        Keep.Add(T)
                    End If
                Next
                For Each E As Integer() In Edges.Values
                    If E(2) = 1 Then Keep.Add(Make(E(0), E(1), I, X, Y))
                Next
                Tris = Keep
            Next
            Done.AddRange(Tris)
            For Each T As Tri In Done
                If T.A >= N OrElse T.B >= N OrElse T.C >= N Then Continue For
                Dim Ar As Double = (X(T.B) - X(T.A)) * (Y(T.C) - Y(T.A)) - (X(T.C) - X(T.A)) * (Y(T.B) - Y(T.A))
                If Math.Abs(Ar) <= Eps * Eps Then Continue For
                Res.Add(If(Ar > 0, New Integer() {T.A, T.B, T.C}, New Integer() {T.A, T.C, T.B}))
            Next
            Return Res
        End Function

        ''' <summary>
        ''' Makes each breakline segment (consecutive points of each line, both among Pts) an edge of the triangles: an edge that
        ''' crosses the segment is flipped to the other diagonal of its two triangles while any such edge can be flipped.
        ''' </summary>
        Friend Shared Function Constrain(ByVal Pts As IList(Of Point3d), ByVal Tris As List(Of Integer()), ByVal Lines As IEnumerable(Of Point3d())) As List(Of Integer())
            Dim Idx As New Dictionary(Of String, Integer)
            For I As Integer = Pts.Count - 1 To 0 Step -1
                Idx(Math.Round(Pts(I).X, 6).ToString() & "," & Math.Round(Pts(I).Y, 6).ToString()) = I
            Next
            Dim Ori = Function(A As Integer, B As Integer, C As Integer) (Pts(B).X - Pts(A).X) * (Pts(C).Y - Pts(A).Y) - (Pts(B).Y - Pts(A).Y) * (Pts(C).X - Pts(A).X)
            Dim Cross = Function(A As Integer, B As Integer, P As Integer, Q As Integer) Ori(A, B, P) * Ori(A, B, Q) < -1.0E-18 AndAlso Ori(P, Q, A) * Ori(P, Q, B) < -1.0E-18
            For Each Ln As Point3d() In Lines
                For K As Integer = 0 To Ln.Length - 2
                    Dim A As Integer, B As Integer
                    If Not Idx.TryGetValue(Math.Round(Ln(K).X, 6).ToString() & "," & Math.Round(Ln(K).Y, 6).ToString(), A) OrElse
                       Not Idx.TryGetValue(Math.Round(Ln(K + 1).X, 6).ToString() & "," & Math.Round(Ln(K + 1).Y, 6).ToString(), B) OrElse A = B Then Continue For
                    Dim Flipped As Boolean = True
                    While Flipped
                        Flipped = False
                        For I As Integer = 0 To Tris.Count - 1
                            For E As Integer = 0 To 2
                                Dim P As Integer = Tris(I)(E), Q As Integer = Tris(I)((E + 1) Mod 3), R As Integer = Tris(I)((E + 2) Mod 3)
                                If Not Cross(A, B, P, Q) Then Continue For
                                Dim J As Integer = Tris.FindIndex(Function(T) T.Contains(P) AndAlso T.Contains(Q) AndAlso Not T.Contains(R))
                                If J < 0 Then Continue For
                                Dim S As Integer = Tris(J).First(Function(V) V <> P AndAlso V <> Q)
                                If Not Cross(R, S, P, Q) Then Continue For
                                ' The two triangles p q r and q p s become p s r and s q r (still counter-clockwise).
                                Tris(I) = New Integer() {P, S, R} : Tris(J) = New Integer() {S, Q, R}
                                Flipped = True
                                Exit For
                            Next
                            If Flipped Then Exit For
                        Next
                    End While
                Next
            Next
            Return Tris
        End Function

        Private Shared Sub AddEdge(ByVal Edges As Dictionary(Of Long, Integer()), ByVal A As Integer, ByVal B As Integer)
            Dim K As Long = CLng(Math.Min(A, B)) * 4294967296L + Math.Max(A, B)
            Dim E As Integer() = Nothing
            If Edges.TryGetValue(K, E) Then E(2) += 1 Else Edges(K) = New Integer() {A, B, 1}
        End Sub

        Private Shared Function Make(ByVal A As Integer, ByVal B As Integer, ByVal C As Integer, ByVal X As Double(), ByVal Y As Double()) As Tri
            Dim T As New Tri With {.A = A, .B = B, .C = C}
            Dim Ax As Double = X(A), Ay As Double = Y(A), Bx As Double = X(B), By As Double = Y(B), Cx As Double = X(C), Cy As Double = Y(C)
            Dim D As Double = 2 * (Ax * (By - Cy) + Bx * (Cy - Ay) + Cx * (Ay - By))
            If Math.Abs(D) < 1.0E-300 Then
                T.Cx = 0 : T.Cy = 0 : T.R2 = Double.MaxValue : T.Rx = Double.MaxValue
                Return T
            End If
            Dim A2 As Double = Ax * Ax + Ay * Ay, B2 As Double = Bx * Bx + By * By, C2 As Double = Cx * Cx + Cy * Cy
            T.Cx = (A2 * (By - Cy) + B2 * (Cy - Ay) + C2 * (Ay - By)) / D
            T.Cy = (A2 * (Cx - Bx) + B2 * (Ax - Cx) + C2 * (Bx - Ax)) / D
            T.R2 = (Ax - T.Cx) * (Ax - T.Cx) + (Ay - T.Cy) * (Ay - T.Cy)
            T.Rx = T.Cx + Math.Sqrt(T.R2) * (1 + 0.000000001)
            Return T
        End Function

        ''' <summary>Barycentric weights of (X, Y) in triangle ABC; Nothing when the triangle is flat.</summary>
        Friend Shared Function Weights(ByVal A As Point3d, ByVal B As Point3d, ByVal C As Point3d, ByVal X As Double, ByVal Y As Double) As Double()
            Dim D As Double = (B.Y - C.Y) * (A.X - C.X) + (C.X - B.X) * (A.Y - C.Y)
            If Math.Abs(D) < 1.0E-300 Then Return Nothing
            Dim W1 As Double = ((B.Y - C.Y) * (X - C.X) + (C.X - B.X) * (Y - C.Y)) / D
            Dim W2 As Double = ((C.Y - A.Y) * (X - C.X) + (A.X - C.X) * (Y - C.Y)) / D
            Return New Double() {W1, W2, 1 - W1 - W2}
        End Function

        Friend Shared Function Area2d(ByVal A As Point3d, ByVal B As Point3d, ByVal C As Point3d) As Double
            Return Math.Abs((B.X - A.X) * (C.Y - A.Y) - (C.X - A.X) * (B.Y - A.Y)) / 2
        End Function

        Friend Shared Function Area3d(ByVal A As Point3d, ByVal B As Point3d, ByVal C As Point3d) As Double
            Return A.GetVectorTo(B).CrossProduct(A.GetVectorTo(C)).Length / 2
        End Function

        ''' <summary>The slope (rise over run) of the plane through ABC.</summary>
        Friend Shared Function Slope(ByVal A As Point3d, ByVal B As Point3d, ByVal C As Point3d) As Double
            Dim Nv As Vector3d = A.GetVectorTo(B).CrossProduct(A.GetVectorTo(C))
            If Math.Abs(Nv.Z) < 1.0E-300 Then Return Double.PositiveInfinity
            Return Math.Sqrt(Nv.X * Nv.X + Nv.Y * Nv.Y) / Math.Abs(Nv.Z)
        End Function

        ''' <summary>Whether (X, Y) lies inside the closed polygon.</summary>
        Friend Shared Function Inside(ByVal Poly As IList(Of Point3d), ByVal X As Double, ByVal Y As Double) As Boolean
            Dim Res As Boolean = False
            Dim J As Integer = Poly.Count - 1
            For I As Integer = 0 To Poly.Count - 1
                If (Poly(I).Y > Y) <> (Poly(J).Y > Y) AndAlso X < (Poly(J).X - Poly(I).X) * (Y - Poly(I).Y) / (Poly(J).Y - Poly(I).Y) + Poly(I).X Then Res = Not Res
                J = I
            Next
            Return Res
        End Function
    End Class

End Namespace
