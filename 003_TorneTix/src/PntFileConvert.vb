Imports System.IO
Imports DotNetSupp

''' <summary>
''' Reads one point file and writes its points to another file. PointFile picks the reader and the
''' writer from each file's extension, so the conversion is the pair of extensions.
''' </summary>
Public Class PntFileConvert

    ''' <summary>
    ''' Help key passed to ShowHelp; it is the command name.
    ''' </summary>
    Private ObjKey As String = "PntFilCnv"

    'Constructor
    Sub New()
        'Instantiate Windows Form Designer
        '-----------------------------------
        InitializeComponent()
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

        Me.KeyPreview = True

    End Sub

    Private Sub InpSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InpSel.Click

        Using DlgSelect As New OpenFileDialog
            DlgSelect.Filter = GenSystem.ExtFilters(PntImportFilters)
            DlgSelect.Title = "Select Input File"
            If DlgSelect.ShowDialog = DialogResult.OK Then InpFil.Text = DlgSelect.FileName
        End Using

    End Sub

    ''' <summary>
    ''' The grid previews the points the conversion will write.
    ''' </summary>
    Private Sub InpFil_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InpFil.TextChanged

        PntGrd.Rows.Clear()
        StaLbl.Text = ""

        If Not File.Exists(InpFil.Text) Then Exit Sub

        Dim PntLst As List(Of SurveyPoint) = PntFileRead(InpFil.Text)

        If PntLst.Count > 0 Then
            Points.FillGrid(PntGrd, PntLst)
            StaLbl.Text = "Points: " & PntLst.Count.ToString
        Else
            StaLbl.Text = "No Points Read [" & InpFil.Text & "]"
        End If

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

        ' Without both paths the click does nothing.
        If GenStrings.IsValid(InpFil.Text) = False OrElse GenStrings.IsValid(OutFil.Text) = False Then Exit Sub

        'Read input file
        '---------------
        Dim PntLst As List(Of SurveyPoint) = PntFileRead(InpFil.Text)

        If PntLst.Count = 0 Then
            StaLbl.Text = "No Points Read [" & InpFil.Text & "]"
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Reading [" & InpFil.Text & "]", True)
            Exit Sub
        End If

        'Write output file
        '-----------------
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
