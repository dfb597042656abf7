' Stand-in for the host's .NET API (Autodesk.AutoCAD.EditorInput): the Editor's boundary tracing, its default member and user interaction.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.EditorInput

    ''' <summary>
    ''' The code calls an Editor variable with empty brackets (ActEdt()) where it means the editor itself; the host's assembly
    ''' answers that through its default member, which Visual Basic can only declare here by the attribute.
    ''' </summary>
    <Reflection.DefaultMember("Item")>
    Partial Public Class Editor

        ''' <summary>The editor itself (the default member).</summary>
        Public ReadOnly Property Item As Editor
            Get
                Return Me
            End Get
        End Property

        ' The current view: centre and height are the system variables VIEWCTR and VIEWSIZE; the rest is kept here.
        Private ViewDir As Vector3d = Vector3d.ZAxis
        Private ViewTarget As Point3d = Point3d.Origin
        Private ViewTwist As Double

        ''' <summary>The current view as a new (not database-resident) view record.</summary>
        Public Function GetCurrentView() As ViewTableRecord
            Dim Ctr As Point3d = CType(Application.GetSystemVariable("VIEWCTR"), Point3d)
            Dim Hgt As Double = CDbl(Application.GetSystemVariable("VIEWSIZE"))
            Dim Scr As Point2d = CType(Application.GetSystemVariable("SCREENSIZE"), Point2d)
            Return New ViewTableRecord With {.CenterPoint = New Point2d(Ctr.X, Ctr.Y), .Height = Hgt, .Width = Hgt * Scr.X / Scr.Y,
                .Target = ViewTarget, .ViewDirection = ViewDir, .ViewTwist = ViewTwist}
        End Function

        ''' <summary>Makes the view current (VIEWCTR, VIEWSIZE and the view's direction, target and twist); nothing is drawn.</summary>
        Public Sub SetCurrentView(ByVal View As ViewTableRecord)
            ViewDir = View.ViewDirection : ViewTarget = View.Target : ViewTwist = View.ViewTwist
            Application.SetSystemVariable("VIEWCTR", New Point3d(View.CenterPoint.X, View.CenterPoint.Y, 0))
            Application.SetSystemVariable("VIEWSIZE", View.Height)
        End Sub

        ''' <summary>The entities within the pick aperture (APERTURE pixels at the current VIEWSIZE) of a point: curves by their distance, others by their extents.</summary>
        Friend Function PickedAt(ByVal P As Point3d) As FullSubentityPath()
            Dim Tol As Double = CDbl(Application.GetSystemVariable("VIEWSIZE")) / CType(Application.GetSystemVariable("SCREENSIZE"), Point2d).Y * CDbl(Application.GetSystemVariable("APERTURE"))
            Dim Lst As New List(Of FullSubentityPath)
            For Each Ent As Entity In Candidates(Nothing)
                Dim Hit As Boolean
                Dim Crv As Curve = TryCast(Ent, Curve)
                Try
                    ' A curve without a path of its own (a COGO point is a Civil curve) is picked by its extents.
                    Dim Q As Point3d? = Nothing
                    If Crv IsNot Nothing Then Try : Q = Crv.GetClosestPointTo(P, False) : Catch Ex As System.Exception : End Try
                    If Q.HasValue Then
                        Hit = New Point2d(Q.Value.X, Q.Value.Y).GetDistanceTo(New Point2d(P.X, P.Y)) <= Tol
                    Else
                        Dim Box As Point3d() = ExtentsOf(Ent)
                        Hit = Box IsNot Nothing AndAlso P.X >= Box(0).X - Tol AndAlso P.X <= Box(1).X + Tol AndAlso P.Y >= Box(0).Y - Tol AndAlso P.Y <= Box(1).Y + Tol
                    End If
                Catch Ex As System.Exception
                    Hit = False
                End Try
                If Hit Then Lst.Add(New FullSubentityPath(New ObjectId() {Ent.ObjectId}, New SubentityId(SubentityType.Null, IntPtr.Zero)))
            Next
            Return Lst.ToArray()
        End Function

        ''' <summary>
        ''' The boundary around the seed point: of the closed curves in the current space that hold the point, the one of least
        ''' area, as a new (not database-resident) polyline; where the curves together (lines, open and closed curves, cut at
        ''' their crossings) enclose a smaller area around the point, that area, with arcs as chords. Islands are not traced.
        ''' An empty collection where nothing encloses the point.
        ''' </summary>
        Public Function TraceBoundary(ByVal SeedPoint As Point3d, ByVal DetectIslands As Boolean) As DBObjectCollection
            Dim Res As New DBObjectCollection()
            Dim Best As List(Of Seg) = Nothing
            Dim BestArea As Double = Double.MaxValue
            Dim Chords As New List(Of Point3d())
            For Each Ent As Entity In Candidates(Nothing)
                Dim Crv As Curve = TryCast(Ent, Curve)
                If Crv Is Nothing Then Continue For
                Dim Pieces As List(Of Seg)
                Try
                    Pieces = Crv.Segs()
                Catch Ex As System.Exception
                    Continue For
                End Try
                If Pieces Is Nothing OrElse Pieces.Count = 0 Then Continue For
                For Each S As Seg In Pieces
                    Dim Pts As Point3d() = Outline(New List(Of Seg) From {S})
                    For K As Integer = 0 To Pts.Length - 1
                        Chords.Add({Pts(K), If(K < Pts.Length - 1, Pts(K + 1), S.P1)})
                    Next
                Next
                If Not Crv.Closed OrElse Not InPolygon(SeedPoint, Outline(Pieces)) Then Continue For
                Dim A As Double = Crv.Area
                If A < BestArea Then BestArea = A : Best = Pieces
            Next
            Dim Face As Polyline = SmallestFace(SeedPoint, Chords)
            If Face IsNot Nothing AndAlso Face.Area < BestArea - 0.000001 Then
                Res.Add(Face)
            ElseIf Best IsNot Nothing Then
                Res.Add(ToPolyline(Best))
            End If
            Return Res
        End Function

        ''' <summary>
        ''' The face of least area around the point in the plan arrangement of the chords, as a closed polyline: every chord cut
        ''' where another crosses or touches it, loose ends dropped, the faces walked as a region's loops are. Nothing where no
        ''' face holds the point.
        ''' </summary>
        Private Shared Function SmallestFace(ByVal Seed As Point3d, ByVal Chords As List(Of Point3d())) As Polyline
            Dim Tol As Double = 0.000001
            Dim Nodes As New List(Of Point3d)
            Dim NodeAt As New Dictionary(Of String, Integer)
            Dim Links As New List(Of HashSet(Of Integer))
            Dim NodeOf = Function(P As Point3d) As Integer
                             Dim Key As String = Math.Round(P.X / Tol).ToString() & "," & Math.Round(P.Y / Tol).ToString()
                             Dim N As Integer
                             If Not NodeAt.TryGetValue(Key, N) Then N = Nodes.Count : NodeAt(Key) = N : Nodes.Add(P) : Links.Add(New HashSet(Of Integer))
                             Return N
                         End Function
            For I As Integer = 0 To Chords.Count - 1
                Dim A As Point3d = Chords(I)(0), B As Point3d = Chords(I)(1)
                Dim D As New Vector2d(B.X - A.X, B.Y - A.Y)
                If D.Length < Tol Then Continue For
                Dim Cuts As New List(Of Double) From {0, 1}
                For J As Integer = 0 To Chords.Count - 1
                    If J = I Then Continue For
                    Dim C As Point3d = Chords(J)(0)
                    Dim E As New Vector2d(Chords(J)(1).X - C.X, Chords(J)(1).Y - C.Y)
                    Dim W As New Vector2d(C.X - A.X, C.Y - A.Y)
                    Dim Den As Double = D.X * E.Y - D.Y * E.X
                    If Math.Abs(Den) < 0.000000000001 Then
                        ' Overlapping pieces of one line cut each other at their ends.
                        If Math.Abs(W.X * D.Y - W.Y * D.X) / D.Length > Tol Then Continue For
                        For Each Q As Point3d In Chords(J)
                            Dim T As Double = ((Q.X - A.X) * D.X + (Q.Y - A.Y) * D.Y) / D.DotProduct(D)
                            If T > 0 AndAlso T < 1 Then Cuts.Add(T)
                        Next
                        Continue For
                    End If
                    Dim Ti As Double = (W.X * E.Y - W.Y * E.X) / Den
                    Dim Tj As Double = (W.X * D.Y - W.Y * D.X) / Den
                    Dim Ei As Double = Tol / D.Length, Ej As Double = Tol / Math.Max(E.Length, Tol)
                    If Ti >= -Ei AndAlso Ti <= 1 + Ei AndAlso Tj >= -Ej AndAlso Tj <= 1 + Ej Then Cuts.Add(Math.Min(1, Math.Max(0, Ti)))
                Next
                Cuts.Sort()
                For K As Integer = 1 To Cuts.Count - 1
                    Dim N0 As Integer = NodeOf(A + (B - A) * Cuts(K - 1)), N1 As Integer = NodeOf(A + (B - A) * Cuts(K))
                    If N0 <> N1 Then Links(N0).Add(N1) : Links(N1).Add(N0)
                Next
            Next
            ' Loose ends enclose nothing.
            Dim Loose As New Stack(Of Integer)(Enumerable.Range(0, Nodes.Count).Where(Function(N) Links(N).Count = 1))
            While Loose.Count > 0
                Dim N As Integer = Loose.Pop()
                For Each M As Integer In Links(N).ToList()
                    Links(N).Remove(M) : Links(M).Remove(N)
                    If Links(M).Count = 1 Then Loose.Push(M)
                Next
            End While
            ' The pieces left, as lines; of the faces they enclose (RegionMath.Faces), the least that holds the point.
            Dim Pieces As New List(Of Curve)
            For N As Integer = 0 To Nodes.Count - 1
                For Each M As Integer In Links(N).Where(Function(L) L > N)
                    Pieces.Add(New Line(Nodes(N), Nodes(M)))
                Next
            Next
            Dim Best As Polyline = Nothing
            For Each Pl As Polyline In RegionMath.Faces(Pieces)
                Dim Ring As Point3d() = Enumerable.Range(0, Pl.NumberOfVertices).Select(Function(K) Pl.GetPoint3dAt(K)).ToArray()
                If InPolygon(Seed, Ring) AndAlso (Best Is Nothing OrElse Pl.Area < Best.Area) Then Best = Pl
            Next
            Return Best
        End Function

        ''' <summary>The points along the pieces (arcs in steps of at most 5 degrees), as a polygon in XY.</summary>
        Private Shared Function Outline(ByVal Pieces As List(Of Seg)) As Point3d()
            Dim Pts As New List(Of Point3d)
            For Each S As Seg In Pieces
                Dim N As Integer = If(S.IsArc, Math.Max(2, CInt(Math.Ceiling(S.Sweep / (Math.PI / 36)))), 1)
                For K As Integer = 0 To N - 1
                    Pts.Add(S.PointAt(K / N))
                Next
            Next
            Return Pts.ToArray()
        End Function

        ''' <summary>A closed lightweight polyline through the pieces: lines with bulge 0, arcs with the bulge of their sweep and turn.</summary>
        Private Shared Function ToPolyline(ByVal Pieces As List(Of Seg)) As Polyline
            Dim Pl As New Polyline()
            For Each S As Seg In Pieces
                If Not S.IsArc Then
                    Pl.AddVertexAt(Pl.NumberOfVertices, New Point2d(S.P0.X, S.P0.Y), 0, 0, 0)
                    Continue For
                End If
                ' a bulge describes at most a half circle well, so longer arcs (a whole circle) go in equal parts
                Dim Parts As Integer = CInt(Math.Ceiling(S.Sweep / Math.PI - 0.000000001))
                Dim Bulge As Double = Math.Tan(S.Sweep / Parts / 4) * If(S.Normal.Z < 0, -1, 1)
                For K As Integer = 0 To Parts - 1
                    Dim P As Point3d = S.PointAt(K / Parts)
                    Pl.AddVertexAt(Pl.NumberOfVertices, New Point2d(P.X, P.Y), Bulge, 0, 0)
                Next
            Next
            Pl.Elevation = Pieces(0).P0.Z
            Pl.Closed = True
            Return Pl
        End Function

    End Class

    ''' <summary>Hands the input back to the user while a modal dialog is up (Dispose ends it). The stand-in's input is always the command line.</summary>
    Public Class EditorUserInteraction
        Implements IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
