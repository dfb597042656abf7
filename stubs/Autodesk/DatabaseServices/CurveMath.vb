' Stand-in's own helper for the host's API (Autodesk.AutoCAD.DatabaseServices): the pieces (line or circular arc) curves are made of, with their maths.
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.DatabaseServices

    ''' <summary>One straight or circular piece of a curve, run from t = 0 to t = 1.</summary>
    Friend NotInheritable Class Seg
        Friend IsArc As Boolean
        Friend P0 As Point3d, P1 As Point3d
        Friend C As Point3d, R As Double, U As Vector3d, V As Vector3d, Sweep As Double
        ''' <summary>An arc's rise in Z from its start to its end, run evenly along it (a graded feature line arc).</summary>
        Friend Rise As Double

        Friend Shared Function Line(ByVal A As Point3d, ByVal B As Point3d) As Seg
            Return New Seg With {.P0 = A, .P1 = B}
        End Function

        ''' <summary>An arc around Center from direction U (unit) turning towards V (unit, at right angle) by Sweep (> 0).</summary>
        Friend Shared Function Arc(ByVal Center As Point3d, ByVal Radius As Double, ByVal U As Vector3d, ByVal V As Vector3d, ByVal Sweep As Double) As Seg
            Dim S As New Seg With {.IsArc = True, .C = Center, .R = Radius, .U = U, .V = V, .Sweep = Sweep}
            S.P0 = S.PointAt(0) : S.P1 = S.PointAt(1)
            Return S
        End Function

        ''' <summary>The arc of a polyline segment from A to B with the given bulge, in a plane of normal +Z.</summary>
        Friend Shared Function FromBulge(ByVal A As Point3d, ByVal B As Point3d, ByVal Bulge As Double) As Seg
            If Math.Abs(Bulge) < 0.000000000001 OrElse A.DistanceTo(B) < 0.000000000001 Then Return Line(A, B)
            Dim Sw As Double = 4 * Math.Atan(Math.Abs(Bulge))
            Dim Chord As Double = A.DistanceTo(B)
            Dim Rad As Double = Chord / (2 * Math.Sin(Sw / 2))
            Dim Mid As New Point3d((A.X + B.X) / 2, (A.Y + B.Y) / 2, (A.Z + B.Z) / 2)
            Dim Dir As Vector3d = A.GetVectorTo(B).GetNormal()
            Dim Lft As New Vector3d(-Dir.Y, Dir.X, 0)
            ' Distance from the chord's middle to the centre, towards the left for a counter-clockwise arc.
            Dim H As Double = Rad * Math.Cos(Sw / 2)
            Dim Cen As Point3d = Mid + Lft * (If(Bulge > 0, H, -H))
            Dim Uu As Vector3d = Cen.GetVectorTo(A).GetNormal()
            Dim Zz As Vector3d = Vector3d.ZAxis
            Dim Vv As Vector3d = If(Bulge > 0, Zz.CrossProduct(Uu), Uu.CrossProduct(Zz))
            Dim S As Seg = Arc(Cen, Rad, Uu, Vv, Sw)
            S.P0 = A : S.P1 = B
            Return S
        End Function

        ''' <summary>A feature line's segment from A to B with the given bulge: the plan arc, its elevation running evenly from A's to B's.</summary>
        Friend Shared Function Graded(ByVal A As Point3d, ByVal B As Point3d, ByVal Bulge As Double) As Seg
            Dim S As Seg = FromBulge(A, New Point3d(B.X, B.Y, A.Z), Bulge)
            S.Rise = B.Z - A.Z : S.P1 = B
            Return S
        End Function

        Friend ReadOnly Property Length As Double
            Get
                Return If(IsArc, R * Sweep, P0.DistanceTo(P1))
            End Get
        End Property

        Friend ReadOnly Property Normal As Vector3d
            Get
                Return U.CrossProduct(V)
            End Get
        End Property

        Friend Function PointAt(ByVal T As Double) As Point3d
            If Not IsArc Then Return P0 + P0.GetVectorTo(P1) * T
            Dim A As Double = T * Sweep
            Return C + U * (R * Math.Cos(A)) + V * (R * Math.Sin(A)) + Vector3d.ZAxis * (Rise * T)
        End Function

        ''' <summary>The derivative of the point by t.</summary>
        Friend Function DerivAt(ByVal T As Double) As Vector3d
            If Not IsArc Then Return P0.GetVectorTo(P1)
            Dim A As Double = T * Sweep
            Return (U * (-R * Math.Sin(A)) + V * (R * Math.Cos(A))) * Sweep + Vector3d.ZAxis * Rise
        End Function

        ''' <summary>The t of the point nearest to P; beyond 0..1 only where the piece may be extended.</summary>
        Friend Function ClosestT(ByVal P As Point3d, ByVal ExtStart As Boolean, ByVal ExtEnd As Boolean) As Double
            Dim T As Double
            If Not IsArc Then
                Dim D As Vector3d = P0.GetVectorTo(P1)
                Dim L2 As Double = D.DotProduct(D)
                T = If(L2 = 0, 0, P0.GetVectorTo(P).DotProduct(D) / L2)
                If Not ExtStart Then T = Math.Max(0, T)
                If Not ExtEnd Then T = Math.Min(1, T)
                Return T
            End If
            Dim W As Vector3d = C.GetVectorTo(P)
            Dim Ang As Double = Math.Atan2(W.DotProduct(V), W.DotProduct(U))
            If Ang < 0 Then Ang += 2 * Math.PI
            If ExtStart OrElse ExtEnd OrElse Ang <= Sweep Then Return Ang / Sweep
            ' Outside the arc: the nearer end.
            Return If(P.DistanceTo(P0) <= P.DistanceTo(P1), 0, 1)
        End Function

        Friend Function Transformed(ByVal M As Matrix3d) As Seg
            If Not IsArc Then Return Line(P0.TransformBy(M), P1.TransformBy(M))
            Dim Mu As Vector3d = U.TransformBy(M), Mv As Vector3d = V.TransformBy(M)
            Return Arc(C.TransformBy(M), R * Mu.Length, Mu.GetNormal(), Mv.GetNormal(), Sweep)
        End Function

        ''' <summary>Points where the extremes of the piece lie (for extents).</summary>
        Friend Function ExtremePoints() As List(Of Point3d)
            Dim Lst As New List(Of Point3d) From {P0, P1}
            If IsArc Then
                For K As Integer = 0 To 2
                    Dim Th As Double = Math.Atan2(V.ToArray()(K), U.ToArray()(K))
                    For Each A As Double In {Th, Th + Math.PI, Th - Math.PI, Th + 2 * Math.PI}
                        If A >= 0 AndAlso A <= Sweep Then Lst.Add(PointAt(A / Sweep))
                    Next
                Next
            End If
            Return Lst
        End Function

        ''' <summary>Twice the signed area swept in the XY plane from the origin (Green's theorem), exact for lines and arcs of normal +-Z.</summary>
        Friend Function TwiceArea() As Double
            If Not IsArc Then Return P0.X * P1.Y - P1.X * P0.Y
            Dim N As Vector3d = Normal
            If Math.Abs(N.Z) > 0.999999 Then
                Dim SignedSweep As Double = If(N.Z > 0, Sweep, -Sweep)
                Return C.X * (P1.Y - P0.Y) - C.Y * (P1.X - P0.X) + R * R * SignedSweep
            End If
            Dim Sum As Double = 0
            Dim Prev As Point3d = P0
            For I As Integer = 1 To 256
                Dim Q As Point3d = PointAt(I / 256.0)
                Sum += Prev.X * Q.Y - Q.X * Prev.Y
                Prev = Q
            Next
            Return Sum
        End Function

        ''' <summary>The t values on this piece and on Other where they cross in the XY plane; beyond 0..1 where extension is allowed.</summary>
        Friend Function CrossXY(ByVal Other As Seg, ByVal ExtA As Boolean(), ByVal ExtB As Boolean()) As List(Of Double())
            Dim Res As New List(Of Double())
            Dim Cand As New List(Of Double())
            If Not IsArc AndAlso Not Other.IsArc Then
                Dim Dx1 As Double = P1.X - P0.X, Dy1 As Double = P1.Y - P0.Y
                Dim Dx2 As Double = Other.P1.X - Other.P0.X, Dy2 As Double = Other.P1.Y - Other.P0.Y
                Dim Den As Double = Dx1 * Dy2 - Dy1 * Dx2
                If Math.Abs(Den) < 0.000000000001 * (Math.Abs(Dx1) + Math.Abs(Dy1)) * (Math.Abs(Dx2) + Math.Abs(Dy2)) OrElse Den = 0 Then Return Res
                Dim Ex As Double = Other.P0.X - P0.X, Ey As Double = Other.P0.Y - P0.Y
                Cand.Add({(Ex * Dy2 - Ey * Dx2) / Den, (Ex * Dy1 - Ey * Dx1) / Den})
            ElseIf Not IsArc Then
                For Each P In LineCircle(Other)
                    Cand.Add({P(0), P(1)})
                Next
            ElseIf Not Other.IsArc Then
                For Each P In Other.LineCircle(Me)
                    Cand.Add({P(1), P(0)})
                Next
            Else
                Dim D As Double = Math.Sqrt((Other.C.X - C.X) ^ 2 + (Other.C.Y - C.Y) ^ 2)
                If D < 0.000000000001 OrElse D > R + Other.R + 0.0000000001 OrElse D < Math.Abs(R - Other.R) - 0.0000000001 Then Return Res
                Dim A As Double = (R * R - Other.R * Other.R + D * D) / (2 * D)
                Dim H As Double = Math.Sqrt(Math.Max(0, R * R - A * A))
                Dim Mx As Double = C.X + A * (Other.C.X - C.X) / D, My As Double = C.Y + A * (Other.C.Y - C.Y) / D
                For Each Sg As Double In If(H < 0.000000001, {0.0}, {1.0, -1.0})
                    Dim Px As Double = Mx + Sg * H * (Other.C.Y - C.Y) / D, Py As Double = My - Sg * H * (Other.C.X - C.X) / D
                    Cand.Add({AngleT(Px, Py), Other.AngleT(Px, Py)})
                Next
            End If
            For Each Cd In Cand
                If InRange(Cd(0), IsArc, ExtA) AndAlso Other.InRange(Cd(1), Other.IsArc, ExtB) Then Res.Add(Cd)
            Next
            Return Res
        End Function

        Private Function InRange(ByVal T As Double, ByVal Arc As Boolean, ByVal Ext As Boolean()) As Boolean
            Const Eps As Double = 0.000000001
            If Arc AndAlso (Ext(0) OrElse Ext(1)) Then Return True
            Return (Ext(0) OrElse T >= -Eps) AndAlso (Ext(1) OrElse T <= 1 + Eps)
        End Function

        ''' <summary>The t of a point of this arc's circle (0..2pi/Sweep), seen in the XY plane.</summary>
        Private Function AngleT(ByVal Px As Double, ByVal Py As Double) As Double
            Dim W As New Vector3d(Px - C.X, Py - C.Y, 0)
            Dim Ang As Double = Math.Atan2(W.DotProduct(V), W.DotProduct(U))
            If Ang < -0.000000001 Then Ang += 2 * Math.PI
            Return Ang / Sweep
        End Function

        Private Function LineCircle(ByVal Circ As Seg) As List(Of Double())
            Dim Res As New List(Of Double())
            Dim Dx As Double = P1.X - P0.X, Dy As Double = P1.Y - P0.Y
            Dim Fx As Double = P0.X - Circ.C.X, Fy As Double = P0.Y - Circ.C.Y
            Dim A As Double = Dx * Dx + Dy * Dy
            If A = 0 Then Return Res
            Dim B As Double = 2 * (Fx * Dx + Fy * Dy), Cc As Double = Fx * Fx + Fy * Fy - Circ.R * Circ.R
            Dim Disc As Double = B * B - 4 * A * Cc
            If Disc < -0.000000001 * A * Circ.R * Circ.R Then Return Res
            Disc = Math.Sqrt(Math.Max(0, Disc))
            For Each T As Double In If(Disc < 0.000000000001, {-B / (2 * A)}, {(-B - Disc) / (2 * A), (-B + Disc) / (2 * A)})
                Res.Add({T, Circ.AngleT(P0.X + T * Dx, P0.Y + T * Dy)})
            Next
            Return Res
        End Function

    End Class

    ''' <summary>Stand-in's own: the object coordinate system of a normal (the host's arbitrary axis rule).</summary>
    Friend NotInheritable Class Ocs
        Friend Shared Sub Axes(ByVal Normal As Vector3d, ByRef Ax As Vector3d, ByRef Ay As Vector3d)
            Dim N As Vector3d = Normal.GetNormal()
            If Math.Abs(N.X) < 1 / 64.0 AndAlso Math.Abs(N.Y) < 1 / 64.0 Then
                Ax = Vector3d.YAxis.CrossProduct(N).GetNormal()
            Else
                Ax = Vector3d.ZAxis.CrossProduct(N).GetNormal()
            End If
            Ay = N.CrossProduct(Ax).GetNormal()
        End Sub
        Friend Shared Function AngleOf(ByVal V As Vector3d, ByVal Normal As Vector3d) As Double
            Dim Ax As Vector3d, Ay As Vector3d
            Axes(Normal, Ax, Ay)
            Dim A As Double = Math.Atan2(V.DotProduct(Ay), V.DotProduct(Ax))
            Return If(A < 0, A + 2 * Math.PI, A)
        End Function
        Friend Shared Function Direction(ByVal Angle As Double, ByVal Normal As Vector3d) As Vector3d
            Dim Ax As Vector3d, Ay As Vector3d
            Axes(Normal, Ax, Ay)
            Return Ax * Math.Cos(Angle) + Ay * Math.Sin(Angle)
        End Function
        ''' <summary>The angle in the XY plane of the X axis turned by Rotation and then transformed.</summary>
        Friend Shared Function TransformedAngle(ByVal Rotation As Double, ByVal M As Matrix3d, ByRef Scale As Double) As Double
            Dim D As Vector3d = New Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0).TransformBy(M)
            Scale = D.Length
            Dim A As Double = Math.Atan2(D.Y, D.X)
            Return If(A < 0, A + 2 * Math.PI, A)
        End Function
    End Class

End Namespace
