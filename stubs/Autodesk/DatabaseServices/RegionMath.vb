' Stand-in's own helper for the host's API (Autodesk.AutoCAD.DatabaseServices): the plan work behind regions: loops found
' among open curves that meet end to end, and boolean operations of loops handed on to Clipper2 (arcs as fine polygons).
Imports Autodesk.AutoCAD.Geometry
Imports Clipper2Lib

Namespace Autodesk.AutoCAD.DatabaseServices

    Friend NotInheritable Class RegionMath
        ''' <summary>Arcs are flattened to chords of this angle (2048 to the circle: the area of a circle short by 1.6 parts in a million).</summary>
        Private Const ArcStep As Double = Math.PI / 1024
        Private Const Places As Integer = 6

        ''' <summary>The plan polygon of a closed curve, counter-clockwise when Ccw (else clockwise).</summary>
        Friend Shared Function ToPath(ByVal C As Curve, ByVal Ccw As Boolean) As PathD
            Dim P As New PathD()
            For Each S As Seg In C.Segs()
                Dim N As Integer = If(S.IsArc, Math.Max(1, CInt(Math.Ceiling(S.Sweep / ArcStep))), 1)
                For K As Integer = 0 To N - 1
                    Dim Q As Point3d = S.PointAt(K / N)
                    P.Add(New PointD(Q.X, Q.Y))
                Next
            Next
            If Clipper.IsPositive(P) <> Ccw Then P.Reverse()
            Return P
        End Function

        ''' <summary>The boolean operation of two regions' loops (outer loops and holes); the result's outer loops and holes as closed polylines at elevation Z.</summary>
        Friend Shared Sub Combine(ByVal Op As BooleanOperationType, ByVal Loops As IList(Of Curve), ByVal Holes As IList(Of Curve), ByVal OtherLoops As IList(Of Curve), ByVal OtherHoles As IList(Of Curve), ByVal ResLoops As IList(Of Curve), ByVal ResHoles As IList(Of Curve))
            Dim Z As Double = Loops.Concat(OtherLoops).Select(Function(L) L.StartPoint.Z).FirstOrDefault()
            Dim Typ As ClipType = If(Op = BooleanOperationType.BoolUnite, ClipType.Union, If(Op = BooleanOperationType.BoolIntersect, ClipType.Intersection, ClipType.Difference))
            Dim Res As PathsD = Clipper.BooleanOp(Typ, Paths(Loops, Holes), Paths(OtherLoops, OtherHoles), FillRule.NonZero, Places)
            ResLoops.Clear() : ResHoles.Clear()
            For Each P As PathD In Res
                Dim Pl As New Polyline() With {.Elevation = Z}
                For K As Integer = 0 To P.Count - 1
                    Pl.AddVertexAt(K, New Point2d(P(K).x, P(K).y), 0, 0, 0)
                Next
                Pl.Closed = True
                If Clipper.IsPositive(P) Then ResLoops.Add(Pl) Else ResHoles.Add(Pl)
            Next
        End Sub

        Private Shared Function Paths(ByVal Loops As IList(Of Curve), ByVal Holes As IList(Of Curve)) As PathsD
            Dim Res As New PathsD()
            For Each L As Curve In Loops
                Res.Add(ToPath(L, True))
            Next
            For Each H As Curve In Holes
                Res.Add(ToPath(H, False))
            Next
            Return Res
        End Function

        ''' <summary>
        ''' The smallest loops the open curves form end to end, each as one closed polyline: walking each curve both ways, at
        ''' every meeting point the walk turns onto the next curve clockwise from the one it came along, which traces each
        ''' bounded face counter-clockwise (the outer boundary comes out clockwise and is dropped).
        ''' </summary>
        Friend Shared Function Faces(ByVal Open As IList(Of Curve)) As List(Of Polyline)
            Dim Res As New List(Of Polyline)
            Dim Key = Function(P As Point3d) Math.Round(P.X, Places).ToString() & "," & Math.Round(P.Y, Places).ToString()
            ' Half-edge 2k runs along curve k, 2k + 1 back; each with its start's key and its direction leaving the start.
            Dim Segs As New List(Of List(Of Seg)), Tail As New List(Of String), Ang As New List(Of Double)
            For Each C As Curve In Open
                Dim Ss As List(Of Seg) = C.Segs()
                Segs.Add(Ss)
                Dim D0 As Vector3d = Ss(0).DerivAt(0), D1 As Vector3d = Ss(Ss.Count - 1).DerivAt(1).Negate()
                Tail.Add(Key(Ss(0).P0)) : Ang.Add(Math.Atan2(D0.Y, D0.X))
                Tail.Add(Key(Ss(Ss.Count - 1).P1)) : Ang.Add(Math.Atan2(D1.Y, D1.X))
            Next
            Dim Used(Tail.Count - 1) As Boolean
            For H0 As Integer = 0 To Tail.Count - 1
                If Used(H0) Then Continue For
                Dim Walk As New List(Of Integer)
                Dim H As Integer = H0
                Do
                    Used(H) = True : Walk.Add(H)
                    Dim Back As Integer = H Xor 1, Best As Integer = -1, BestTurn As Double = Double.MaxValue
                    For G As Integer = 0 To Tail.Count - 1
                        If Tail(G) <> Tail(Back) Then Continue For
                        Dim Turn As Double = Ang(Back) - Ang(G)
                        While Turn <= 0.000000001 : Turn += 2 * Math.PI : End While
                        While Turn > 2 * Math.PI + 0.000000001 : Turn -= 2 * Math.PI : End While
                        If Turn < BestTurn Then BestTurn = Turn : Best = G
                    Next
                    H = Best
                Loop Until H = H0 OrElse Used(H) OrElse Walk.Count > Tail.Count
                If H <> H0 Then Continue For
                Dim Pl As New Polyline() With {.Elevation = Segs(0)(0).P0.Z}
                For Each Hw As Integer In Walk
                    Dim Ss As List(Of Seg) = Segs(Hw \ 2)
                    Dim Fwd As Boolean = Hw Mod 2 = 0
                    For K As Integer = 0 To Ss.Count - 1
                        Dim S As Seg = Ss(If(Fwd, K, Ss.Count - 1 - K))
                        Dim Blg As Double = If(S.IsArc, Math.Tan(S.Sweep / 4) * Math.Sign(S.Normal.Z), 0)
                        Dim P As Point3d = If(Fwd, S.P0, S.P1)
                        Pl.AddVertexAt(Pl.NumberOfVertices, New Point2d(P.X, P.Y), If(Fwd, Blg, -Blg), 0, 0)
                    Next
                Next
                Pl.Closed = True
                If Clipper.Area(Outline(Pl)) > 0.000000001 Then Res.Add(Pl)
            Next
            Return Res
        End Function

        ''' <summary>The polygon of a polyline's vertices in their own order.</summary>
        Private Shared Function Outline(ByVal Pl As Polyline) As PathD
            Dim P As New PathD()
            For Each S As Seg In Pl.Segs()
                For K As Integer = 0 To If(S.IsArc, 7, 0)
                    Dim Q As Point3d = S.PointAt(K / If(S.IsArc, 8, 1))
                    P.Add(New PointD(Q.X, Q.Y))
                Next
            Next
            Return P
        End Function
    End Class

End Namespace
