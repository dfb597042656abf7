' Both button handlers let the user pick an existing folder with a standard folder browser and
' write the choice into the matching text box, starting the browser at that box's current text
' when GenStrings.IsValid accepts it.
Imports DotNetSupp.GenStrings

Public Class CivOptions

    Sub New()
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub SymSel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SymSel.Click
        Dim DInfo As DialogResult
        Dim DFolder As New FolderBrowserDialog
        With DFolder
            .Description = "Select Folder"
            ' Hiding the new-folder button means only existing folders can be chosen.
            .ShowNewFolderButton = False
            ' When the check fails, the dialog opens at its own default location.
            If GenStrings.IsValid(SymFol.Text) Then
                .SelectedPath = SymFol.Text
            End If
            DInfo = .ShowDialog
            ' Cancelling leaves the text box unchanged.
            If DInfo = DialogResult.OK Then
                SymFol.Text = .SelectedPath
            End If
        End With
    End Sub

    ''' <summary>
    ''' Same flow as SymSel_Click, applied to WebFol.
    ''' </summary>
    Private Sub WebSel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles WebSel.Click
        Dim DInfo As DialogResult
        Dim DFolder As New FolderBrowserDialog
        With DFolder
            .Description = "Select Folder"
            .ShowNewFolderButton = False
            If GenStrings.IsValid(WebFol.Text) Then
                .SelectedPath = WebFol.Text
            End If
            DInfo = .ShowDialog
            If DInfo = DialogResult.OK Then
                WebFol.Text = .SelectedPath
            End If
        End With
    End Sub

End Class
