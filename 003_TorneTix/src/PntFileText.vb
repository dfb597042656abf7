Imports System.IO
Imports DotNetSupp

''' <summary>
''' Sets the column order PointFile reads text point files (.asc, .csv, .txt) in: the letters P,
''' N, E, Z and optionally D, stored as MapDefault.PntTxtFmt. A sample file shows what the order
''' gives before it is kept.
''' </summary>
Public Class PntFileText

    ''' <summary>
    ''' Help key passed to ShowHelp; it is the command name.
    ''' </summary>
    Private ObjKey As String = "PntFilTxt"

    ''' <summary>
    ''' The order stored when the dialog opened; it is put back unless OK closes the dialog,
    ''' because the preview reads the sample through the stored setting.
    ''' </summary>
    Private FmtOld As String = ""
    Private FmtAcc As Boolean = False

    'Constructor
    Sub New()
        'Instantiate Windows Form Designer
        '-----------------------------------
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The order as the reader needs it: upper case, comma-separated, no spaces. Empty when the
    ''' text is not four or five letters holding each of P, N, E and Z once and at most one D.
    ''' </summary>
    Public Shared Function ColumnOrder(ByVal FmtTxt As String) As String
        If GenStrings.IsValid(FmtTxt) = False Then Return ""
        Dim FmtLst As New List(Of String)
        For Each Col As String In FmtTxt.ToUpper.Split(GenStrings.SplitChar(FmtTxt))
            If Col.Trim.Length > 0 Then FmtLst.Add(Col.Trim)
        Next
        If FmtLst.Count < 4 OrElse FmtLst.Count > 5 Then Return ""
        For Each Col As String In FmtLst
            If "PNEZD".Contains(Col) = False OrElse Col.Length <> 1 Then Return ""
            If FmtLst.IndexOf(Col) <> FmtLst.LastIndexOf(Col) Then Return ""
        Next
        For Each Col As String In {"P", "N", "E", "Z"}
            If FmtLst.Contains(Col) = False Then Return ""
        Next
        Return String.Join(",", FmtLst)
    End Function

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        If FmtAcc = False Then MapDefault.PntTxtFmt = FmtOld

    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown

        'Close form if escape key
        If e.KeyCode = Keys.Escape Then Me.Close()

    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)

        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text

        FmtOld = MapDefault.PntTxtFmt

        TxtFmt.Items.AddRange({"P,N,E,Z,D", "P,E,N,Z,D", "P,N,E,Z", "P,E,N,Z", "N,E,Z,P,D", "E,N,Z,P,D", "N,E,Z,D,P", "E,N,Z,D,P"})
        TxtFmt.Text = FmtOld

        Me.KeyPreview = True

    End Sub

    Private Sub TxtFmt_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TxtFmt.TextChanged

        Dim FmtNew As String = ColumnOrder(TxtFmt.Text)

        Accept.Enabled = FmtNew.Length > 0

        If FmtNew.Length = 0 Then
            StaLbl.Text = "Invalid Column Order [" & TxtFmt.Text & "]"
            PntGrd.Rows.Clear()
        Else
            ' Stored now so the preview reads the sample in this order; FormClosing puts the
            ' old order back unless OK was pressed.
            MapDefault.PntTxtFmt = FmtNew
            ShowSample()
        End If

    End Sub

    Private Sub InpSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InpSel.Click

        Using DlgSelect As New OpenFileDialog
            DlgSelect.Filter = "Text Point Files (*.asc;*.csv;*.txt)|*.asc;*.csv;*.txt"
            DlgSelect.Title = "Select Sample File"
            If DlgSelect.ShowDialog = DialogResult.OK Then InpFil.Text = DlgSelect.FileName
        End Using

    End Sub

    Private Sub InpFil_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InpFil.TextChanged

        If ColumnOrder(TxtFmt.Text).Length > 0 Then ShowSample()

    End Sub

    ''' <summary>
    ''' Reads the sample through PointFile with the stored order and shows what it gives.
    ''' </summary>
    Private Sub ShowSample()

        PntGrd.Rows.Clear()
        StaLbl.Text = ""

        If Not File.Exists(InpFil.Text) Then Exit Sub

        Try
            Dim PntLst As List(Of SurveyPoint) = PntFileRead(InpFil.Text)
            If PntLst.Count > 0 Then
                Points.FillGrid(PntGrd, PntLst)
                StaLbl.Text = "Points: " & PntLst.Count.ToString
            Else
                StaLbl.Text = "No Points Read [" & InpFil.Text & "]"
            End If
        Catch ex As Exception
            ' The reader raises on a line with fewer fields than the order names.
            StaLbl.Text = "Error Reading [" & InpFil.Text & "]: " & ex.Message
        End Try

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

        Dim FmtNew As String = ColumnOrder(TxtFmt.Text)
        If FmtNew.Length = 0 Then Exit Sub

        MapDefault.PntTxtFmt = FmtNew
        FmtAcc = True

        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Text Point File Columns [" & FmtNew & "]", True)

        Me.Close()

    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

End Class
