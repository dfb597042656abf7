' Converts coordinates between decimal degrees and degrees-minutes-seconds. The form has two
' halves, and each fills its own result boxes and then formats them for the clipboard or the
' active editor. Each half's output pattern, chosen in a combo box, has its Lat and Lon words
' replaced by the results and each (CR) replaced by a line break. The chosen patterns are written
' to the registry under ObjKey when they change and are read back on load. Copy and paste read
' whatever the result boxes hold, so a conversion must run first for them to carry fresh values.
Imports DotNetSupp

Public Class GenDmsConv
    ''' <summary>
    ''' Serves as both the registry subkey for the saved patterns and the help topic passed to
    ''' ShowHelp, so changing it loses the saved choices.
    ''' </summary>
    Dim ObjKey As String = "GenDmsDec"

#Region " DECIMAL ACTIONS "
    Private Sub DecCnv_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DecCnv.Click
        ' Both inputs must be numeric or nothing changes, which leaves the previous results in the
        ' boxes.
        If IsNumeric(DecLad.Text) AndAlso IsNumeric(DecLod.Text) Then
            DecLat.Text = GenConvert.Dd2Dms(CDbl(DecLad.Text), 4)
            DecLon.Text = GenConvert.Dd2Dms(CDbl(DecLod.Text), 4)
        End If
    End Sub

    Private Sub DecCpy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DecCpy.Click
        ' Lat is replaced before Lon, so the pattern "Lat(CR)Lon" with results A and B becomes A,
        ' a line break, then B.
        Dim STM As String = DecOpt.Text.Replace("Lat", DecLat.Text).Replace("Lon", DecLon.Text)
        Clipboard.SetText(STM.Replace("(CR)", vbCrLf))
    End Sub

    Private Sub DecLad_GotFocus(sender As Object, e As System.EventArgs) Handles DecLad.GotFocus
        ' Selecting the whole text on focus lets a new value be typed straight over the old one.
        DecLad.Select(0, DecLad.Text.Length)
    End Sub

    Private Sub DecLod_GotFocus(sender As Object, e As System.EventArgs) Handles DecLod.GotFocus
        DecLod.Select(0, DecLod.Text.Length)
    End Sub

    Private Sub DecOpt_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DecOpt.SelectedIndexChanged
        ' Saves the pattern every time the selection changes, and MainForm_Load restores it on the
        ' next open.
        GenRegistry.RegPutValue("C3DTools", ObjKey, "DecOpt", DecOpt.Text)
    End Sub

    Private Sub DecPst_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DecPst.Click
        Dim STM As String = DecOpt.Text.Replace("Lat", DecLat.Text).Replace("Lon", DecLon.Text)
        ' Builds the same text as DecCpy_Click but sends it to the active editor instead of the
        ' clipboard.
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), STM.Replace("(CR)", vbCrLf), False, True, True)
    End Sub

    Private Sub DecHlp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DecHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
    End Sub
#End Region

#Region " DMS CONVERSION ACTIONS "
    Private Sub DmsCnv_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DmsCnv.Click
        ' Magnitudes are summed and the sign is applied afterwards, so minutes and seconds always
        ' push away from zero. For example, -33° 30' 36" gives 33 + 0.5 + 0.01 = 33.51, then
        ' -33.51. A zero degree value carries no sign, so a point south or west within one degree
        ' takes it on the minutes or seconds: 0° -30' 36" gives -0.51.
        Dim TDeg As Double = Math.Abs(CDbl(DmsLad.Value)) + Math.Abs(CDbl(DmsLam.Text)) / 60 + Math.Abs(CDbl(DmsLas.Text)) / 3600
        Dim TLon As Double = Math.Abs(CDbl(DmsLod.Value)) + Math.Abs(CDbl(DmsLom.Text)) / 60 + Math.Abs(CDbl(DmsLos.Text)) / 3600
        ' Any negative part makes the whole value negative, so a sign on the minutes counts even
        ' when degrees are nonzero: 33° -30' gives -33.5, just as -33° 30' does.
        If (CDbl(DmsLad.Value) < 0) OrElse (CDbl(DmsLam.Value) < 0) OrElse (CDbl(DmsLas.Value) < 0) Then TDeg = -TDeg
        If (CDbl(DmsLod.Value) < 0) OrElse (CDbl(DmsLom.Value) < 0) OrElse (CDbl(DmsLos.Value) < 0) Then TLon = -TLon
        ' "n8" uses the invariant culture, so the decimal separator is always a point and never
        ' the comma the "Lat,Lon" format uses between values.
        DmsLat.Text = TDeg.ToString("n8", System.Globalization.CultureInfo.InvariantCulture)
        DmsLon.Text = TLon.ToString("n8", System.Globalization.CultureInfo.InvariantCulture)
    End Sub
#End Region

#Region " DMS RESULTS ACTIONS "
    Private Sub DmsCpy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DmsCpy.Click
        ' Uses the same substitution as the decimal half, but with the decimal results of the DMS
        ' conversion.
        Dim STM As String = DmsOpt.Text.Replace("Lat", DmsLat.Text).Replace("Lon", DmsLon.Text)
        Clipboard.SetText(STM.Replace("(CR)", vbCrLf))
    End Sub

    Private Sub DmsLad_GotFocus(sender As Object, e As System.EventArgs) Handles DmsLad.GotFocus
        DmsLad.Select(0, DmsLad.Text.Length)
    End Sub

    Private Sub DmsLam_GotFocus(sender As Object, e As System.EventArgs) Handles DmsLam.GotFocus
        DmsLam.Select(0, DmsLam.Text.Length)
    End Sub

    Private Sub DmsLas_GotFocus(sender As Object, e As System.EventArgs) Handles DmsLas.GotFocus
        DmsLas.Select(0, DmsLas.Text.Length)
    End Sub

    Private Sub DmsLod_GotFocus(sender As Object, e As System.EventArgs) Handles DmsLod.GotFocus
        DmsLod.Select(0, DmsLod.Text.Length)
    End Sub

    Private Sub DmsLom_GotFocus(sender As Object, e As System.EventArgs) Handles DmsLom.GotFocus
        DmsLom.Select(0, DmsLom.Text.Length)
    End Sub

    Private Sub DmsLos_GotFocus(sender As Object, e As System.EventArgs) Handles DmsLos.GotFocus
        DmsLos.Select(0, DmsLos.Text.Length)
    End Sub

    Private Sub DmsOpt_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DmsOpt.SelectedIndexChanged
        GenRegistry.RegPutValue("C3DTools", ObjKey, "DmsOpt", DmsOpt.Text)
    End Sub

    Private Sub DmsPst_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DmsPst.Click
        Dim STM As String = DmsOpt.Text.Replace("Lat", DmsLat.Text).Replace("Lon", DmsLon.Text)
        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), STM.Replace("(CR)", vbCrLf), False, True, True)
    End Sub

    Private Sub DmsHlp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DmsHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
    End Sub
#End Region

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The dark theme is applied only when the active editor reports one.
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt()) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)
        ' Restores the last saved pattern, or falls back to "Lon,Lat", which puts longitude first.
        DecOpt.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "DecOpt", "Lon,Lat")
        DmsOpt.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "DmsOpt", "Lon,Lat")
    End Sub
End Class
