' Dialog whose Accept and Cancel buttons close it with an OK or Cancel result; it takes a dark
' style when the active editor's theme is dark, and derives spacing and vertical offset from the
' entered height.
Imports DotNetSupp.GenForms
Imports DotNetSupp.GenSystem

Public Class DrwTxtAlongForm
  Private Sub Accept_Click(sender As Object, e As System.EventArgs) _
          Handles Accept.Click
    Me.DialogResult = DialogResult.OK
    Me.Close()
  End Sub

  Private Sub Cancel_Click(sender As Object, e As System.EventArgs) _
          Handles Cancel.Click
    Me.DialogResult = DialogResult.Cancel
    Me.Close()
  End Sub

  Private Sub MainForm_Load(sender As Object, e As System.EventArgs) _
          Handles Me.Load
    If SupExtEditor.DarkTheme(SupExtEditor.ActEdt()) = True Then
      SetDark(Me, AppSupport.AppUseBlu)
    End If
  End Sub

  Private IsInit As Boolean = True

  Private Sub MainForm_Shown(sender As Object, e As System.EventArgs) _
          Handles Me.Shown
    DoEvents()
  End Sub

  Private Sub TxtHgt_Validated(sender As Object, e As System.EventArgs) _
          Handles TxtHgt.Validated
    ' Both fields are overwritten on each height change, so a height of 40 gives spacing 1 and
    ' vertical offset 10.
    SpcFac.Value = CDec(CDbl(TxtHgt.Value) * 0.025)
    VerOfs.Value = CDec(CDbl(TxtHgt.Value) * 0.25)
  End Sub
End Class
