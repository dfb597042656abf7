''' <summary>
''' Two handlers let the user pick a folder through a dialog, starting from the path already in the
''' matching text box when the helper accepts it, and write the chosen path back.
''' </summary>
Public Class CivOptions

  Private Sub SymSel_Click(sender As Object, e As System.EventArgs) Handles SymSel.Click

    'Get symbol folder
    Dim Ofd As New FolderBrowserDialog

    Ofd.Description = "Select Folder"
    Ofd.ShowNewFolderButton = False
    If DotNetSupp.GenStrings.IsValid(Me.SymFol.Text) = True Then Ofd.SelectedPath = Me.SymFol.Text
    ' Cancelling leaves the text box unchanged.
    If Ofd.ShowDialog() = Windows.Forms.DialogResult.OK Then Me.SymFol.Text = Ofd.SelectedPath

  End Sub


  Private Sub WebSel_Click(sender As Object, e As System.EventArgs) Handles WebSel.Click

    'Get cache folder
    Dim Ofd As New FolderBrowserDialog

    Ofd.Description = "Select Folder"
    Ofd.ShowNewFolderButton = False
    If DotNetSupp.GenStrings.IsValid(Me.WebFol.Text) = True Then Ofd.SelectedPath = Me.WebFol.Text
    ' The same applies here.
    If Ofd.ShowDialog() = Windows.Forms.DialogResult.OK Then Me.WebFol.Text = Ofd.SelectedPath

  End Sub


End Class
