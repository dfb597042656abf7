Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports DotNetSupp

''' <summary>
''' Writes the COGO points of one point group of the drawing to a point file; the file's extension
''' picks the format PointFile writes.
''' </summary>
Public Class PntFileExport

    ''' <summary>
    ''' Help key passed to ShowHelp; it is the command name.
    ''' </summary>
    Private ObjKey As String = "PntFilExp"

    ''' <summary>
    ''' The points of the group shown in the grid; Accept writes this list.
    ''' </summary>
    Private PntLst As New List(Of SurveyPoint)

    'Constructor
    Sub New()
        'Instantiate Windows Form Designer
        '-----------------------------------
        InitializeComponent()
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' Restored on the next load.
        GenRegistry.RegPutValue("C3DTools", ObjKey, "GrpLst", GrpLst.Text)

    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown

        'Close form if escape key
        If e.KeyCode = Keys.Escape Then Me.Close()

    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)

        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text

        'Output formats
        '--------------
        Me.ExpFmt.Items.AddRange(PntExportFilters.ToArray)
        Me.ExpFmt.SelectedIndex = 0

        'Point groups
        '------------
        Using ATrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            Dim GrpBts As List(Of String) = Points.GroupNames

            If GrpBts.Count > 0 Then GrpLst.Items.AddRange(GrpBts.ToArray)

            ATrans.Commit()

        End Using

        ' Setting the text selects the group and fills the grid.
        Dim LasGrp As String = GenRegistry.RegGetValue("C3DTools", ObjKey, "GrpLst", "")
        If GrpLst.Items.Contains(LasGrp) Then
            GrpLst.Text = LasGrp
        ElseIf GrpLst.Items.Count > 0 Then
            GrpLst.SelectedIndex = 0
        End If

        Me.KeyPreview = True

    End Sub

    Private Sub GrpLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles GrpLst.SelectedIndexChanged

        PntGrd.Rows.Clear()

        Using ATrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            PntLst = Points.GetGroup(GrpLst.Text)

            ATrans.Commit()

        End Using

        Points.FillGrid(PntGrd, PntLst)

        StaLbl.Text = "Points: " & PntLst.Count.ToString

    End Sub

    Private Sub OutFil_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OutFil.TextChanged

        ' As in PntFileCombine: the first format whose label holds the extension is shown.
        Dim FilExt As String = Path.GetExtension(Me.OutFil.Text).ToUpper

        For I As Int16 = 0 To Me.ExpFmt.Items.Count - 1
            If Me.ExpFmt.Items(I).ToString.ToUpper.Contains(FilExt) = True Then
                Me.ExpFmt.SelectedIndex = I
                Exit For
            End If
        Next

    End Sub

    Private Sub OutSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OutSel.Click

        Using DlgSelect As New SaveFileDialog
            DlgSelect.Filter = GenSystem.ExtFilters(PntExportFilters)
            DlgSelect.Title = "Select Output File"
            If DlgSelect.ShowDialog = DialogResult.OK Then OutFil.Text = DlgSelect.FileName
        End Using

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

        ' Without an output path the click does nothing.
        If GenStrings.IsValid(OutFil.Text) = False Then Exit Sub

        If PntLst.Count = 0 Then
            StaLbl.Text = "No Points To Export"
            Exit Sub
        End If

        If PntFileWrite(OutFil.Text, PntLst) = False Then
            ' An extension no writer knows ends here, and the dialog stays open.
            StaLbl.Text = "Error Writing File [" & OutFil.Text & "]"
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Writing [" & OutFil.Text & "]", True)
            Exit Sub
        End If

        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & PntLst.Count.ToString & ") Points Written to [" & OutFil.Text & "]", True)

        Me.Close()

    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

End Class
