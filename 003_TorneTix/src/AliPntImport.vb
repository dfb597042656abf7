Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports DotNetSupp

''' <summary>
''' Imports points given by station and offset from a text file (comma, tab or space
''' separated, columns in the order the Format list names) and adds them as survey (COGO)
''' points at their place along the alignment picked in the list. Lines that do not parse, or
''' whose station is off the alignment, are skipped and counted.
''' </summary>
Public Class AliPntImport

    ''' <summary>
    ''' Key for ShowHelp and registry subkey for the format index and header option.
    ''' </summary>
    Private ObjKey As String = "AliPntImp"

    ''' <summary>Column orders offered: P point, S station, O offset, E elevation, D description.</summary>
    Private FmtDic As New Dictionary(Of String, String) From {
        {"Point,Station,Offset,Elevation,Description", "PSOED"},
        {"Station,Offset,Elevation,Description", "SOED"},
        {"Point,Station,Offset,Elevation", "PSOE"},
        {"Station,Offset,Elevation", "SOE"},
        {"Station,Offset,Description", "SOD"}}

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub FilBro_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FilBro.Click
        Using FilDia As New OpenFileDialog
            FilDia.Filter = "Point Files (*.csv;*.txt)|*.csv;*.txt|All Files (*.*)|*.*"
            If FilDia.ShowDialog(Me) = DialogResult.OK Then FilNam.Text = FilDia.FileName
        End Using
    End Sub

    ''' <summary>
    ''' One handler for file name, format and header option, so the preview refreshes whenever any
    ''' of them changes.
    ''' </summary>
    Private Sub FilNam_TextChanged(sender As Object, e As EventArgs) Handles FilNam.TextChanged, FmtLst.SelectedIndexChanged, SkpHdr.CheckedChanged
        FillPreview()
    End Sub

    ''' <summary>Splits one line by comma, tab or runs of spaces.</summary>
    Private Function SplitLine(ByVal FilLin As String) As List(Of String)
        ' A line containing a comma or a tab splits on both characters and keeps empty fields, so
        ' "100,,12" still has three fields in place. Otherwise it splits on single spaces.
        Dim SepChr() As Char = IIf(FilLin.Contains(",") OrElse FilLin.Contains(vbTab), {","c, CChar(vbTab)}, {" "c})
        Dim RetLst As New List(Of String)
        For Each FldVal As String In FilLin.Split(SepChr, StringSplitOptions.None)
            ' Only in space mode are empty fields dropped, which turns runs of spaces into one
            ' separator: "100   5  12" gives three fields.
            If SepChr(0) = " "c AndAlso FldVal = "" Then Continue For
            RetLst.Add(FldVal.Trim)
        Next
        Return RetLst
    End Function

    ''' <summary>The file's lines as records (P, S, O, E, D), Nothing for a line that does not parse.</summary>
    Private Function ReadRecords() As List(Of String())
        Dim RetLst As New List(Of String())
        ' Returns an empty list when there is no file or no format, so the preview clears and an
        ' import adds nothing.
        If IsInvalid(FilNam.Text) OrElse Not File.Exists(FilNam.Text) OrElse FmtLst.SelectedIndex < 0 Then Return RetLst
        ' FmtLst is filled from FmtDic's keys in MainForm_Load, so the lookup finds a match.
        Dim FmtKey As String = FmtDic(FmtLst.Text)
        Dim FilLns As List(Of String) = File.ReadAllLines(FilNam.Text).ToList
        If SkpHdr.Checked AndAlso FilLns.Count > 0 Then FilLns.RemoveAt(0)
        For Each FilLin As String In FilLns
            If FilLin.Trim = "" Then Continue For
            Dim FldLst As List(Of String) = SplitLine(FilLin)
            ' Slots are ordered P, S, O, E, D. The defaults are point "<Auto>", elevation "0" and
            ' an empty description. Station and offset must come from the file.
            Dim RecVal() As String = {"<Auto>", "", "", "0", ""}
            ' Description is optional. Under "SOED", three fields suffice: "100,5,12" gives
            ' elevation 12 and an empty description. Fields beyond the format's length are
            ' ignored.
            Dim RecOk As Boolean = FldLst.Count >= FmtKey.Replace("D", "").Length
            For FldCnt As Integer = 0 To Math.Min(FmtKey.Length, FldLst.Count) - 1
                ' Each field goes to the slot named by its letter. Under "SOD", field 0 goes to
                ' slot 1, field 1 to slot 2 and field 2 to slot 4, and elevation keeps "0".
                RecVal("PSOED".IndexOf(FmtKey(FldCnt))) = FldLst(FldCnt)
            Next
            ' Station, offset and elevation must be numeric. Point and description may be any
            ' text.
            If Not (IsNumeric(RecVal(1)) AndAlso IsNumeric(RecVal(2)) AndAlso IsNumeric(RecVal(3))) Then RecOk = False
            ' A failed line stays in the list as Nothing, so PntImp_Click counts it as skipped
            ' while the preview only hides it. Blank lines were dropped earlier and are not
            ' counted.
            RetLst.Add(IIf(RecOk, RecVal, Nothing))
        Next
        Return RetLst
    End Function

    Private Sub FillPreview()
        PrvGrd.Rows.Clear()
        ' Each preview reads the file again from disk.
        For Each RecVal As String() In ReadRecords()
            If RecVal IsNot Nothing Then PrvGrd.Rows.Add(RecVal)
        Next
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text
        PrvGrd.Columns.Clear()
        For Each ColNam As String In {"Point", "Station", "Offset", "Elevation", "Description"}
            PrvGrd.Columns.Add(ColNam, ColNam)
        Next
        Using TmTrs As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim AliNam As List(Of String) = Alignments.GetList()
            If AliNam.Count > 0 Then AliLst.Items.AddRange(AliNam.ToArray)
        End Using
        If AliLst.Items.Count > 0 Then AliLst.SelectedIndex = 0
        FmtLst.Items.AddRange(FmtDic.Keys.ToArray)
        ' The stored index is clamped to the list, so an out-of-range value selects the first or
        ' last format.
        FmtLst.SelectedIndex = Math.Max(0, Math.Min(FmtLst.Items.Count - 1, CInt(GenRegistry.RegGetValue("C3DTools", ObjKey, "FmtIdx", 0))))
        SkpHdr.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "SkpHdr", False)
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        GenRegistry.RegPutValue("C3DTools", ObjKey, "FmtIdx", FmtLst.SelectedIndex)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "SkpHdr", SkpHdr.Checked)
    End Sub

    Private Sub PntImp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PntImp.Click
        If AliLst.SelectedIndex < 0 Then Exit Sub
        ' The file is read again at import time, so edits made after the preview are picked up.
        Dim RecLst As List(Of String()) = ReadRecords()
        Dim PntLst As New List(Of SurveyPoint)
        Dim SkpCnt As Integer = 0
        Dim AddCnt As Integer = 0
        Using CurTrs As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim AliInf As Alignments.AlignInfo = Alignments.GetInfo(AliLst.Text)
            ' Leaves without committing, and without any status message.
            If Not AliInf.ValAli Then Exit Sub
            For Each RecVal As String() In RecLst
                Dim PntNor As Double, PntEas As Double
                If RecVal Is Nothing Then
                    SkpCnt += 1
                    Continue For
                End If
                Dim StaNum As Double = GenStrings.ToDouble(RecVal(1))
                ' Uses the same test as AliPntAdd: the station must lie within BegSta..EndSta, and
                ' PointLocation must then succeed.
                If Not GenDouble.Between(StaNum, AliInf.BegSta, AliInf.EndSta) OrElse
                   Not Alignments.PointLocation(AliInf.HorOid, StaNum, GenStrings.ToDouble(RecVal(2)), PntNor, PntEas) Then
                    SkpCnt += 1
                    Continue For
                End If
                Dim NewPnt As New SurveyPoint With {.Northing = PntNor, .Easting = PntEas, .Elevation = GenStrings.ToDouble(RecVal(3)), .RawDescription = RecVal(4)}
                ' A numeric value is used as the point number. With MapDefault.PntUseNam set, any
                ' text, including "<Auto>", is passed as the point.
                If IsNumeric(RecVal(0)) OrElse MapDefault.PntUseNam Then NewPnt.Point = RecVal(0)
                PntLst.Add(NewPnt)
            Next
            ' All points are added in one call. AddCnt counts the returned ids, not the lines
            ' read.
            If PntLst.Count > 0 Then AddCnt = Points.Add(PntLst, False).Count
            CurTrs.Commit()
        End Using
        ' The skipped count covers lines that did not parse and lines whose station is off the
        ' alignment.
        StaLbl.Text = AddCnt & " points added, " & SkpCnt & " lines skipped."
        EchoString(ActEdt, "DS> " & StaLbl.Text, True)
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

End Class
