' Dialog that lets the user choose a drawing file path and sends the rows of the PntGrd grid to
' the clipboard, Excel, a browser, a file, a table or Word through SupExtDataGrid helpers. Loading
' applies the editor theme and adjusts the title or the preset path depending on whether a
' debugger is attached.
Imports System.IO
Imports Microsoft.VisualBasic.CallType
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.EditorInput
Imports DotNetSupp
Imports Autodesk.AutoCAD.Internal
Imports System.Data.OleDb


Public Class PntDwgImport
    ''' <summary>
    ''' Key passed to SupExtEditor.ShowHelp to select this dialog's help topic.
    ''' </summary>
    Private ObjKey As String = "PntDwgImp"
#Region "Control Handlers"
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
    End Sub
    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' This fires even when a child control has focus, because Load sets KeyPreview to True.
        If e.KeyCode = Keys.Escape Then Close()
    End Sub
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then GenForms.SetDark(Me, AppUseBlu)
        ' Outside the debugger the title gains a prefix; under it, a sample path is preset
        ' instead.
        If Not Debugger.IsAttached Then Text = "C3DTools " & Text
        If Debugger.IsAttached Then DwgFil.Text = "E:\MapData\PointFiles\PntFilCmp-Pri.auf"
        KeyPreview = True
    End Sub
#End Region
    Private Sub DwgSel_Click(sender As Object, e As EventArgs) Handles DwgSel.Click
        Using dlg = New OpenFileDialog
            dlg.Filter = "Drawing Files (*.dwg)|*.dwg"
            dlg.Title = "Select Drawing File"
            ' Cancelling leaves any existing DwgFil text unchanged.
            If dlg.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
            DwgFil.Text = dlg.FileName
        End Using
    End Sub
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
        SupExtDataGrid.Copy(PntGrd)
    End Sub
    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
        SupExtDataGrid.SendToExcel(PntGrd, False)
    End Sub
    ''' <summary>
    ''' Wired to the TbrBro button despite the handler's name.
    ''' </summary>
    Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrBro.Click
        SupExtDataGrid.SendToBrowser(PntGrd)
    End Sub
    Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click
        SupExtDataGrid.SendToFile(PntGrd)
    End Sub
    Private Sub TbrTbl_Click(sender As Object, e As EventArgs) Handles TbrTbl.Click
        SupExtDataGrid.SendToTable(PntGrd)
    End Sub
    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(PntGrd, False)
    End Sub
End Class
