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
        ''' area, as a new (not database-resident) polyline. Boundaries made up of several open curves are not traced.
        ''' An empty collection where no closed curve holds the point.
        ''' </summary>
        Public Function TraceBoundary(ByVal SeedPoint As Point3d, ByVal DetectIslands As Boolean) As DBObjectCollection
            Dim Res As New DBObjectCollection()
            Dim Best As List(Of Seg) = Nothing
            Dim BestArea As Double = Double.MaxValue
            For Each Ent As Entity In Candidates(Nothing)
                Dim Crv As Curve = TryCast(Ent, Curve)
                If Crv Is Nothing OrElse Not Crv.Closed Then Continue For
                Dim Pieces As List(Of Seg)
                Try
                    Pieces = Crv.Segs()
                Catch Ex As System.Exception
                    Continue For
                End Try
                If Pieces Is Nothing OrElse Pieces.Count = 0 Then Continue For
                If Not InPolygon(SeedPoint, Outline(Pieces)) Then Continue For
                Dim A As Double = Crv.Area
                If A < BestArea Then BestArea = A : Best = Pieces
            Next
            If Best IsNot Nothing Then Res.Add(ToPolyline(Best))
            Return Res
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
