''' <summary>
''' A dialog that lets the user choose a drawing file and passes the point grid PntGrd to
''' SupExtDataGrid routines, one per toolbar button, for copying or sending elsewhere. On load it
''' follows the active editor's theme and enables key preview so Escape closes the form.
''' </summary>
Public Class PntDwgImport
    ''' <summary>
    ''' Key that identifies this form when requesting help.
    ''' </summary>
    Private ObjKey As String = "PntDwgImp"

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then DotNetSupp.GenForms.SetDark(Me, AppSupport.AppUseBlu)
        ' The title gets the prefix only outside a debugger session.
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " + Me.Text

        If Debugger.IsAttached Then Me.DwgFil.Text = "E:\MapData\PointFiles\PntFilCmp-Pri.auf"
        ' Without key preview the focused control would consume Escape before MainForm_KeyDown
        ' sees it.
        Me.KeyPreview = True
    End Sub

    Private Sub DwgSel_Click(sender As Object, e As EventArgs) Handles DwgSel.Click
        Using Fd As New OpenFileDialog

            Fd.Filter = "Drawing Files (*.dwg)|*.dwg"
            Fd.Title = "Select Drawing File"
            ' Cancelling leaves any earlier path in DwgFil unchanged.
            If Fd.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Me.DwgFil.Text = Fd.FileName
            End If
        End Using
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, Me.ObjKey)
    End Sub

    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
        SupExtDataGrid.Copy(Me.PntGrd)
    End Sub

    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
        SupExtDataGrid.SendToExcel(Me.PntGrd, False)
    End Sub

    ''' <summary>
    ''' Despite its name, this handler is wired to the TbrBro button.
    ''' </summary>
    Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrBro.Click
        SupExtDataGrid.SendToBrowser(Me.PntGrd)
    End Sub

    Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click
        SupExtDataGrid.SendToFile(Me.PntGrd)
    End Sub

    Private Sub TbrTbl_Click(sender As Object, e As EventArgs) Handles TbrTbl.Click
        SupExtDataGrid.SendToTable(Me.PntGrd)
    End Sub

    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(Me.PntGrd, False)
    End Sub

End Class
