' Builds a terrain surface and survey points from EPA SWMM model files inside the drawing.
' ReadInputFile fills the grid with node names and coordinates from the input file's [COORDINATES]
' section and records each node's grid row in KeyDic. ReadReportFile loads the report text, lists
' its recognised node-summary sections and records where each one starts. Choosing a section
' enables CalElv, which copies fixed-width elevation values into the grid for matching nodes.
' Accept then turns the grid rows into a TIN surface and/or a point group in one transaction.
Imports System.IO
Imports System.Text
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Aec.ApplicationServices
Imports Autodesk.Aec.DatabaseServices.UI
Imports Autodesk.Aec.DatabaseServices
Imports Autodesk.Aec.PropertyData.DatabaseServices
Imports Autodesk.Aec.Geometry
Imports Autodesk.Aec.Project
Imports Autodesk.Aec
Imports Autodesk.Aec.Interop
Imports DotNetSupp.GenForms
Imports DotNetSupp.GenRegistry
Imports DotNetSupp.GenSystem
Imports DotNetSupp.GenStrings
Imports CyveTia.DraroVan
Imports SupExtEditor


''' <summary>
''' Column layout of PntGrd is fixed across all methods: 0 name, 1 northing, 2 easting, 3 elevation.
''' </summary>
Public Class EpaSwmmSurface

    Dim DatSet As New DataSet
    ''' <summary>
    ''' Serves both as the registry subkey for saved settings and as the help topic key.
    ''' </summary>
    Dim ObjKey As String = "EpaSwmSur"
    ''' <summary>
    ''' Maps each recognised section title to the index in StrLst of the asterisk line just above
    ''' that title.
    ''' </summary>
    Dim LinDic As New Dictionary(Of String, Integer)
    ''' <summary>
    ''' Maps a node name to its grid row, so report lines can be matched to coordinates regardless
    ''' of order.
    ''' </summary>
    Dim KeyDic As New Dictionary(Of String, Integer)
    ''' <summary>
    ''' Holds the report split into lines; it is replaced on every report read, and CalElv indexes
    ''' into it.
    ''' </summary>
    Dim StrLst As New List(Of String)
    ''' <summary>
    ''' Only titles in this list are offered in SecLst, even if the report has other banner-framed
    ''' sections.
    ''' </summary>
    Dim ValLst As New List(Of String)({"Node Summary", "Node Depth Summary", "Node Inflow Summary", "Node Surcharge Summary"})


    ''' <summary>
    ''' A triangulation needs at least three points, hence the RowCount &gt; 2 guard.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

        'Initialize
        If (PntGrd.RowCount > 2) Then

            'SetPoints
            Dim ptLst As New List(Of Point3d)
            Dim colLst As New List(Of SurveyPoint)
            Dim useNam As Boolean = MapDefault.PntUseNam

            For i As Integer = 0 To PntGrd.RowCount - 1
                Dim pntTxt As String = PntGrd.Item(0, i).Value
                Dim north As Double = PntGrd.Item(1, i).Value
                Dim easta As Double = PntGrd.Item(2, i).Value
                ' A row whose elevation was never filled by CalElv holds no value here, which VB
                ' converts to 0.
                Dim eleva As Double = PntGrd.Item(3, i).Value
                ptLst.Add(New Autodesk.AutoCAD.Geometry.Point3d(easta, north, eleva))

                Dim pnt As New SurveyPoint
                ' The grid's name column becomes the point number when MapDefault.PntUseNam is
                ' set; otherwise the point is auto-numbered and the name is kept as its raw
                ' description.
                If (useNam) Then
                    pnt.Point = pntTxt
                    pnt.RawDescription = ""
                ElseIf (Not useNam) Then
                    pnt.Point = "<Auto>"
                    pnt.RawDescription = pntTxt
                End If
                pnt.Northing = north
                pnt.Easting = easta
                pnt.Elevation = eleva
                pnt.ObjectId = ObjectId.Null
                colLst.Add(pnt)
            Next

            ' Surface creation and point posting share one transaction and are committed together.
            Using dbTrans As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction

                'Generate Surface
                If (GenSur.Checked) Then
                    EchoString(ActEdt, "DS> Generating TinSurface ... ", False)
                    ' DoEvents lets the echoed progress text appear before the possibly slow call
                    ' that follows.
                    DoEvents()
                    Surfaces.QuickMakeTin(ptLst, SurNam.Text)
                    EchoString(ActEdt, "DS> Generating TinSurface ... Done.", True)
                    DoEvents()
                End If

                'Publish Points
                If (GenPts.Checked) Then
                    EchoString(ActEdt, "DS> Posting Points to Drawing ... ", False)
                    DoEvents()
                    Points.Add(colLst, False, StripSpecial(PntGrp.Text, ""))
                    EchoString(ActEdt, "DS> Posting Points to Drawing ... Done.", True)
                    DoEvents()
                End If

                'Finish Off
                dbTrans.Commit()

            End Using

            'Finish Off
            Me.Close()
        Else
            MsgBox("Insuffient Number of Points to Triangulate", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub CalElv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalElv.Click

        'Initialize
        Dim StrBeg As Integer = GenStrings.ToInteger(BegTxt.Text)
        Dim StrLen As Integer = GenStrings.ToInteger(LenTxt.Text)
        ' Adding 3 to the stored asterisk-line index starts the scan three entries further down,
        ' past the title and its closing banner.
        Dim StrCnt As Integer = LinDic(SecLst.Text) + 3

        'Posts
        For i As Integer = StrCnt To StrLst.Count - 1
            Dim TmpStr As String = StrLst(i)
            If (GenStrings.IsValid(TmpStr.Trim)) Then
                If Not (TmpStr.Trim.StartsWith("*****")) Then
                    If (Not TmpStr.Trim.StartsWith("-----")) Then
                        ' Lines whose first ten characters are blank are skipped, so only rows
                        ' that begin with a node name are read.
                        If (GenStrings.IsValid(TmpStr.Substring(0, 10).Trim)) Then
                            Dim SplLin As String = TmpStr.Trim
                            Dim SplFnd As Integer = SplLin.IndexOf(" ")
                            Dim nodNam As String = SplLin.Substring(0, SplFnd)
                            If (KeyDic.ContainsKey(nodNam)) Then
                                ' Fixed-width read: with the defaults 52 and 7, the seven
                                ' characters starting at offset 52 are taken, parsed, and stored
                                ' as text with three decimals.
                                Dim elvTxt As String = TmpStr.Substring(StrBeg, StrLen)
                                PntGrd.Item(3, KeyDic(nodNam)).Value = ToDouble(elvTxt).ToString("0.000")
                            End If
                        End If
                    End If
                End If
            Else
                ' Blank lines within the first ten or so lines after the start are tolerated as
                ' gaps below the headings; any later blank line ends the table.
                If (i > StrCnt + 10) Then
                    Return
                End If
            End If
        Next
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub InpSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InpSel.Click
        Using dlgFilOpn As New OpenFileDialog
            With dlgFilOpn
                .Filter = "EPA SWMM Input File (*.inp)|*.inp"
                .Title = "Select Input File"
                If (.ShowDialog = Windows.Forms.DialogResult.OK) Then
                    ReadInputFile(.FileName)
                    Dim basTxt As String = Me.Text
                    ' Removes an earlier " (n) Points" suffix so counts do not pile up; e.g.
                    ' "Title (12) Points" becomes "Title" and then "Title (40) Points".
                    If (basTxt.EndsWith(") Points")) Then basTxt = basTxt.Substring(0, basTxt.LastIndexOf(" ("))
                    Me.Text = basTxt + " (" + CStr(PntGrd.RowCount) + ") Points"
                    InpFil.Text = .FileName
                End If
            End With
        End Using
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Settings are saved under the same key that MainForm_Load reads, so the column offsets
        ' survive between sessions.
        RegPutValue("C3DTools", ObjKey, "BegTxt", BegTxt.Text)
        RegPutValue("C3DTools", ObjKey, "LenTxt", LenTxt.Text)
        RegPutValue("C3DTools", ObjKey, "GenPts", GenPts.Checked)
        RegPutValue("C3DTools", ObjKey, "GenSur", GenSur.Checked)
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If (DarkTheme(ActEdt)) Then
            SetDark(Me, AppSupport.AppUseBlu)
        End If
        ' 52 and 7 are the default start offset and width used by CalElv when nothing has been
        ' saved yet.
        BegTxt.Text = CStr(RegGetValue("C3DTools", ObjKey, "BegTxt", "52"))
        LenTxt.Text = CStr(RegGetValue("C3DTools", ObjKey, "LenTxt", "7"))
        GenPts.Checked = CBool(RegGetValue("C3DTools", ObjKey, "GenPts", True))
        GenSur.Checked = CBool(RegGetValue("C3DTools", ObjKey, "GenSur", True))
        PntGrd.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
        SurNam.Text = DotNetSupp.GenDateTime.DateTimeKey(Nothing)
        PntGrp.Text = SurNam.Text
        ' Kept disabled until a section is picked, because CalElv looks up SecLst.Text in LinDic.
        CalElv.Enabled = False
    End Sub

    Private Sub RepSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepSel.Click
        Using dlgFilOpn As New OpenFileDialog
            With dlgFilOpn
                .Filter = "EPA SWMM Report File (*.rpt)|*.rpt"
                .Title = "Select Report File"
                If (.ShowDialog = Windows.Forms.DialogResult.OK) Then
                    ReadReportFile(.FileName)
                    RepFil.Text = .FileName
                    ' Both names follow the report's file name with special characters removed,
                    ' replacing the date-time key set on load.
                    SurNam.Text = DotNetSupp.GenStrings.StripSpecial(Path.GetFileNameWithoutExtension(RepFil.Text), "")
                    PntGrp.Text = DotNetSupp.GenStrings.StripSpecial(Path.GetFileNameWithoutExtension(RepFil.Text), "")
                End If
            End With
        End Using
    End Sub

    Private Sub SecLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SecLst.SelectedIndexChanged
        With RawTxt
            ' Selects the chosen title in the raw report text so the section is brought into view;
            ' the Shift+Home keystroke then goes to the focused text box.
            .SelectionStart = RawTxt.Text.IndexOf(SecLst.Text.Trim)
            .SelectionLength = SecLst.Text.Length
            .Focus()
            SendKeys.Send("+{HOME}")
        End With
        CalElv.Enabled = True
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub


#Region " Toolbar "

    Private Sub TbrBro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrBro.Click
        SupExtDataGrid.SendToBrowser(PntGrd)
    End Sub

    Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        SupExtDataGrid.SendToClipboard(PntGrd)
    End Sub

    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        SupExtDataGrid.SendToExcel(PntGrd, False)
    End Sub

    Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click
        SupExtDataGrid.SendToFile(PntGrd)
    End Sub

    Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
        SupExtDataGrid.SendToTable(PntGrd)
    End Sub

    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(PntGrd, False)
    End Sub

#End Region

    Public Sub ReadInputFile(ByVal FilNam As String)

        'Initialize
        KeyDic.Clear()
        ' Every read rebuilds the grid and KeyDic from scratch, so a second input file replaces
        ' the first.
        PntGrd.SuspendLayout()
        PntGrd.Rows.Clear()

        'Extract
        Dim lneStr As String = " "
        Dim nowDat As Date = Now
        Me.Cursor = Cursors.WaitCursor
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Extracting Coordinates from Input File ... ", False)
        DoEvents()
        Using swFstStr As New System.IO.FileStream(FilNam, FileMode.Open, FileAccess.Read, FileShare.Read)
            Using srGmsDat As New System.IO.StreamReader(swFstStr)
                ' Skips lines until the [COORDINATES] header, then discards the two lines after it
                ' before reading data.
                While (srGmsDat.Peek >= 0)
                    lneStr = srGmsDat.ReadLine.Trim.Replace(Chr(9), " ")
                    If (lneStr.StartsWith("[COORDINATES]")) Then
                        lneStr = srGmsDat.ReadLine
                        lneStr = srGmsDat.ReadLine
                        Exit While
                    End If
                End While
                ' Data rows are read until the first blank line, which ends the section.
                While (srGmsDat.Peek >= 0)

                    lneStr = srGmsDat.ReadLine.Trim.Replace(Chr(9), " ").Trim
                    If (GenStrings.IsValid(lneStr)) Then

                        ' Repeated spaces are collapsed before splitting, so tokens are name, X, Y
                        ' in that order.
                        Dim SplAry As New List(Of String)(StripDouble(lneStr).Split(CType(" ", Char)))
                        Dim rowNum As Integer = PntGrd.Rows.Add()
                        PntGrd.Item(0, rowNum).Value = StripSpecial(SplAry(0), "")
                        ' The file's second value (Y) goes to the northing column and the first
                        ' (X) to the easting column.
                        PntGrd.Item(1, rowNum).Value = ToDouble(SplAry(2)).ToString("0.000")
                        PntGrd.Item(2, rowNum).Value = ToDouble(SplAry(1)).ToString("0.000")
                        ' Row headers show a 1-based row number.
                        PntGrd.Rows(rowNum).HeaderCell.Value = DotNetSupp.GenInteger.Add(rowNum, 1).ToString
                        ' Keyed by the raw name token, whereas the grid shows the name with
                        ' special characters removed.
                        KeyDic.Add(SplAry(0), rowNum)

                    Else
                        Exit While
                    End If
                End While
                srGmsDat.Close()
            End Using
            swFstStr.Close()
        End Using

        'Finish Off
        PntGrd.ResumeLayout()
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Extracting Coordinates from Input File ... " + Now.Subtract(nowDat).TotalSeconds.ToString("0.0000 Seconds"), True)
        DoEvents()
        Me.Cursor = Cursors.Default
        ' Accept becomes usable only once coordinates have been loaded.
        Accept.Enabled = True

    End Sub

    Public Sub ReadReportFile(ByVal FilNam As String)

        'Check if File Exists
        If (File.Exists(FilNam)) Then

            'Read Stream
            Dim LneStr As String = ""
            ' The whole report is buffered so it can be shown in RawTxt and split into StrLst for
            ' section lookup.
            Dim GotStr As New StringBuilder
            Me.Cursor = Cursors.WaitCursor
            DoEvents()
            Using SrmRdr As New StreamReader(FilNam, Encoding.Default)
                While SrmRdr.Peek >= 0
                    LneStr = SrmRdr.ReadLine()
                    GotStr.AppendLine(LneStr)
                End While
                SrmRdr.Close()
            End Using

            'Set Raw Text
            RawTxt.SuspendLayout()
            RawTxt.Text = GotStr.ToString
            RawTxt.ResumeLayout()

            'Set ComboBox
            LinDic.Clear()
            SecLst.Items.Clear()
            StrLst = New List(Of String)(GotStr.ToString.Split(Environment.NewLine))
            ' Starts at 1 and stops one short of the end so that the lines before and after each
            ' candidate title can be checked.
            For i As Integer = 1 To StrLst.Count - 2
                If (GenStrings.IsValid(StrLst(i))) Then
                    ' A section title is a non-blank line with asterisk banner lines directly
                    ' above and below it.
                    If (StrLst(i - 1).Trim.Contains("*****")) Then
                        If (StrLst(i + 1).Trim.Contains("*****")) Then
                            If (ValLst.Contains(StrLst(i).Trim)) Then
                                SecLst.Items.Add(StrLst(i).Trim)
                                LinDic.Add(StrLst(i).Trim, (i - 1))
                            End If
                        End If
                    End If
                End If
            Next

            'Finish Off
            Me.Cursor = Cursors.Default
            DoEvents()

        End If

    End Sub

End Class
