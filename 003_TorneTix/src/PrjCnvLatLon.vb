Imports DotNetSupp
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

''' <summary>
''' Converts between latitude/longitude (decimal degrees) and the drawing's system.
''' </summary>
Public Class PrjCnvLatLon

    ''' <summary>
    ''' Key passed to ShowHelp to pick this form's help topic.
    ''' </summary>
    Private ObjKey As String = "PrjCnvLlc"

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' A dark theme is applied only when the editor reports one, and the title gains its prefix
    ''' only outside the debugger.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text

    End Sub

    Private Sub PntSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PntSel.Click

        ' The form is hidden so the user can pick in the drawing, and it is shown again whether or
        ' not the pick succeeds.
        Me.Hide()
        Dim PntRes As PromptPointResult = ActEdt.GetPoint(vbLf & "Point: ")
        Me.Show()
        If PntRes.Status = PromptStatus.OK Then
            CrdX.Text = PntRes.Value.X.ToString
            CrdY.Text = PntRes.Value.Y.ToString
            ' The geographic fields update at once for the picked point; the handler ignores its
            ' arguments, so Nothing is passed.
            ToGeo_Click(Nothing, Nothing)
        End If

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        ShowHelp(ActEdt, ObjKey)

    End Sub

    Private Sub ToDwg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToDwg.Click

        ' Longitude goes in X and latitude in Y with Z zero, the same order ToGeo_Click reads back
        ' from the result.
        Dim DwgPnt As Point3d = Project.FromLatLon(New Point3d(GenStrings.ToDouble(LonVal.Text), GenStrings.ToDouble(LatVal.Text), 0.0), AppAltDec)
        CrdX.Text = DwgPnt.X.ToString
        CrdY.Text = DwgPnt.Y.ToString

    End Sub

    Private Sub ToGeo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToGeo.Click

        Dim GeoPnt As Point3d = Project.ToLatLon(New Point3d(GenStrings.ToDouble(CrdX.Text), GenStrings.ToDouble(CrdY.Text), 0.0))
        ' Rounded to 8 decimals, so 12.3456789012 shows as 12.3456789; Y holds latitude and X
        ' holds longitude.
        LatVal.Text = Math.Round(GeoPnt.Y, 8).ToString
        LonVal.Text = Math.Round(GeoPnt.X, 8).ToString

    End Sub

End Class
