Imports DotNetSupp

''' <summary>
''' Options of the figure label overrule (FigLabInf). FigCmdUtils.Overrules fills the controls,
''' shows the dialog and reads them back on OK. The slope colour grid holds one row per slope value
''' (value, red, green, blue); its last row is the empty new-entry row.
''' </summary>
Public Class FigLabelOpt

    Private ObjKey As String = "FigLabInf"

    Private Sub FigLabelOpt_Load(sender As Object, e As EventArgs) Handles Me.Load
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text
    End Sub

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' The two range buttons show their colour as their back colour; a click picks a new one.
    ''' </summary>
    Private Sub RngCol_Click(sender As Object, e As EventArgs) Handles RngMin.Click, RngMax.Click
        Dim ColBtn As Button = CType(sender, Button)
        ColDlg.Color = ColBtn.BackColor
        If ColDlg.ShowDialog(Me) = DialogResult.OK Then ColBtn.BackColor = ColDlg.Color
    End Sub

    ''' <summary>
    ''' Replaces the grid rows with a range from MinVal to MaxVal in IntVal steps; the colours run
    ''' evenly from the RngMin colour to the RngMax colour. For example 0.0 to 1.0 by 0.1 gives 11
    ''' rows.
    ''' </summary>
    Private Sub RngBld_Click(sender As Object, e As EventArgs) Handles RngBld.Click
        Dim MinDbl, MaxDbl, IntDbl As Double
        If Not (Double.TryParse(MinVal.Text, MinDbl) And Double.TryParse(MaxVal.Text, MaxDbl) And Double.TryParse(IntVal.Text, IntDbl)) _
            OrElse IntDbl <= 0.0# OrElse MaxDbl < MinDbl Then
            MsgBox("Invalid Range Values", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If
        Dim StpCnt As Integer = CInt(Math.Floor((MaxDbl - MinDbl) / IntDbl + 0.000001))
        WrkGrd.Rows.Clear()
        For StpInd As Integer = 0 To StpCnt
            Dim StpVal As Double = MinDbl + StpInd * IntDbl
            Dim StpFac As Double = IIf(StpCnt = 0, 0.0#, StpInd / StpCnt)
            Dim ColRed As Integer = CInt(RngMin.BackColor.R + (CInt(RngMax.BackColor.R) - RngMin.BackColor.R) * StpFac)
            Dim ColGre As Integer = CInt(RngMin.BackColor.G + (CInt(RngMax.BackColor.G) - RngMin.BackColor.G) * StpFac)
            Dim ColBlu As Integer = CInt(RngMin.BackColor.B + (CInt(RngMax.BackColor.B) - RngMin.BackColor.B) * StpFac)
            WrkGrd.Rows.Add(Math.Round(StpVal, 6).ToString, ColRed.ToString, ColGre.ToString, ColBlu.ToString)
        Next
        GenSmp.PerformClick()
    End Sub

    ''' <summary>
    ''' Shows each row's colour as the back colour of its value cell; a row whose colour parts are
    ''' not numbers from 0 to 255 is left plain.
    ''' </summary>
    Private Sub GenSmp_Click(sender As Object, e As EventArgs) Handles GenSmp.Click
        For Each GrdRow As DataGridViewRow In WrkGrd.Rows
            If GrdRow.IsNewRow Then Continue For
            Dim ColRed, ColGre, ColBlu As Byte
            If Byte.TryParse(CStr(GrdRow.Cells(1).Value), ColRed) And Byte.TryParse(CStr(GrdRow.Cells(2).Value), ColGre) And Byte.TryParse(CStr(GrdRow.Cells(3).Value), ColBlu) Then
                GrdRow.Cells(0).Style.BackColor = Color.FromArgb(ColRed, ColGre, ColBlu)
            Else
                GrdRow.Cells(0).Style.BackColor = Color.Empty
            End If
        Next
    End Sub

End Class
