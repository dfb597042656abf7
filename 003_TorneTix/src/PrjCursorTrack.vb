Imports DotNetSupp
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

''' <summary>
''' Palette: the cursor position in the drawing's system, in latitude/longitude and in the
''' alternate system, updated as the cursor moves (PointMonitor of the active editor).
''' </summary>
Public Class PrjCursorTrack

    Private CurEdt As Editor = Nothing

    Public Sub Track(DwgPnt As Point3d)
        DwgCrd.Text = DwgPnt.X.ToString("F3") & ", " & DwgPnt.Y.ToString("F3")
        GeoCrd.Text = "" : AltCrd.Text = ""
        ' only a drawing with a system has the other two
        If Project.SystemAssigned Then
            Dim GeoPnt As Point3d = Project.ToLatLon(DwgPnt)
            GeoCrd.Text = FmtLatitude(GeoPnt.Y, AppAltDec) & " " & FmtLongitude(GeoPnt.X, AppAltDec)
            Dim AltPnt As Point3d = Project.TransformPoint(Project.DwgCodeGet, AppAltSys, DwgPnt)
            AltCrd.Text = Project.TemplateUpdate(IIf(Project.IsProjected(AppAltSys), AppAltPln, AppAltSph), AppAltSys, AltPnt, AppAltDec).Replace("\P", "  ")
        End If
    End Sub

    Private Sub CurMon(ByVal sender As Object, ByVal e As PointMonitorEventArgs)
        Try
            Track(e.Context.ComputedPoint)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub PrjCursorTrack_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CurEdt = ActEdt
        If CurEdt IsNot Nothing Then AddHandler CurEdt.PointMonitor, AddressOf CurMon
    End Sub

    Private Sub PrjCursorTrack_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If CurEdt IsNot Nothing Then RemoveHandler CurEdt.PointMonitor, AddressOf CurMon
    End Sub

End Class
