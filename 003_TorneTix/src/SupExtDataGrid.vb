' Moves data between WinForms DataGridView controls and the AutoCAD drawing, the clipboard, files
' and office applications, and edits grid rows and columns in place. Fillers rebuild a grid's
' columns and rows from a DataTable, a dictionary, MText entities, an AutoCAD Table, a delimited
' file or clipboard text. The SendTo methods export the grid, and PromptOutput picks one of them
' from a command-line keyword. ActualRows is the shared count of data rows that leaves out the
' new-row placeholder, and most exporters do nothing when it is zero. The grid's Tag carries a
' title between methods: FillFromData and FillFromTable set it, and the browser, list, MText and
' Table exports print it.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Imports System.DBNull
Imports System.Windows.Forms

''' <summary>
''' The module has no fields, so all state lives in the grids passed in. The row-moving methods and
''' PromptOutput are marked as extensions and can also be called as WrkGrd.MoveRowsUp() and so on.
''' </summary>
Public Module SupExtDataGrid

    ''' <summary>
    ''' Counts data rows only. When AllowUserToAddRows is on, RowCount includes the empty new-row
    ''' placeholder at the bottom, so one is taken off. Five data rows plus the placeholder give
    ''' RowCount 6 and a result of 5. With the option off, the result is RowCount itself. Many
    ''' methods here test this value before they touch CurrentCell or the clipboard.
    ''' </summary>
    Public Function ActualRows(ByVal WrkGrd As DataGridView) As Integer
        Return IIf(WrkGrd.AllowUserToAddRows, WrkGrd.RowCount - 1, WrkGrd.RowCount)
    End Function

    ''' <summary>
    ''' Builds a detached copy of a grid's columns, values and cell colours. Columns are cloned, so
    ''' their type, name, header and default style carry over. All data rows are added in one call,
    ''' then each cell's value, fore colour and back colour are copied. Per-cell style parts other
    ''' than those two colours, and grid settings other than AllowUserToAddRows, keep their
    ''' defaults. The returned grid has no parent, so the caller must place it on a form to show it.
    ''' </summary>
    Public Function Clone(ByVal OrgGrd As DataGridView) As DataGridView

        Dim NewGrd As New DataGridView
        ' Set before any rows are added, so the copy follows the same placeholder rule that
        ' ActualRows applies to the source.
        NewGrd.AllowUserToAddRows = OrgGrd.AllowUserToAddRows
        For Each OrgCol As DataGridViewColumn In OrgGrd.Columns
            NewGrd.Columns.Add(OrgCol.Clone)
        Next
        ' Guarded because Rows.Add with a count below one raises an exception. A source with no
        ' data rows yields a copy that has only the columns.
        If ActualRows(OrgGrd) > 0 Then : NewGrd.Rows.Add(ActualRows(OrgGrd)) : End If
        ' The loop runs to the source's RowCount, so it also visits the placeholder row when the
        ' source has one.
        For Row As Integer = 0 To OrgGrd.RowCount - 1
            For Col As Integer = 0 To OrgGrd.ColumnCount - 1
                NewGrd(Col, Row).Value = OrgGrd(Col, Row).Value
                NewGrd(Col, Row).Style.ForeColor = OrgGrd(Col, Row).Style.ForeColor
                NewGrd(Col, Row).Style.BackColor = OrgGrd(Col, Row).Style.BackColor
            Next
        Next
        Return NewGrd

    End Function

    ''' <summary>
    ''' Appends a generic text column named by position. With three existing columns the header
    ''' becomes "C04" and the name "_CC04". The Fill auto-size mode makes the new column share
    ''' leftover width with the other Fill columns.
    ''' </summary>
    Public Sub ColumnAdd(ByVal WrkGrd As DataGridView)

        Dim ColNam As String = "C" & Format(WrkGrd.ColumnCount + 1, "00")
        WrkGrd.Columns.Add("_C" & ColNam, ColNam)
        WrkGrd.Columns(WrkGrd.ColumnCount - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

    End Sub

    ''' <summary>
    ''' Adds a typed column and returns its index. ColAli uses the same numbers as the CellAlignment
    ''' values listed in Data2Acad: 4 gives middle-left, 5 middle-centre and 6 middle-right. Any
    ''' other number leaves the default alignment. ColFmt becomes the column's display format only
    ''' when GenStrings.IsValid accepts it.
    ''' </summary>
    Public Function ColumnAdd(ByVal WrkGrd As DataGridView, ByVal ColNam As String, ByVal ColTyp As System.Type, ByVal ColAli As Integer, Optional ByVal ColFmt As String = "") As Integer

        Dim Column As DataGridViewColumn
        Dim ColIdx As Integer

        ' Columns.Add returns the position of the new column, and that index is used to fetch the
        ' column back for typing and styling.
        ColIdx = WrkGrd.Columns.Add(ColNam, ColNam)
        Column = WrkGrd.Columns.Item(ColIdx)
        Column.ValueType = ColTyp
        Select Case ColAli
            Case 4
                Column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            Case 5
                Column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            Case 6
                Column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        End Select
        If GenStrings.IsValid(ColFmt) Then : Column.DefaultCellStyle.Format = ColFmt : End If
        Return ColIdx

    End Function

    ''' <summary>
    ''' Removes the column that holds the current cell. The ColumnCount test only covers an empty
    ''' grid, so the caller must also make sure a cell is current, because its ColumnIndex is read.
    ''' </summary>
    Public Sub ColumnDelete(ByVal WrkGrd As DataGridView)

        If WrkGrd.ColumnCount > 0 Then : WrkGrd.Columns.RemoveAt(WrkGrd.CurrentCell.ColumnIndex) : End If

    End Sub

    ''' <summary>
    ''' Inserts a blank, header-less text column to the left of the current cell's column, shifting
    ''' that column and the ones after it to the right. The name comes from GenDateTime.DateTimeKey,
    ''' the same source Paste and CSVToGrid use for the columns they create. Nothing happens on a
    ''' grid without columns; otherwise a current cell is needed.
    ''' </summary>
    Public Sub ColumnInsert(WrkGrd As DataGridView)

        If WrkGrd.ColumnCount > 0 Then
            Dim Column As New DataGridViewTextBoxColumn
            Column.Name = GenDateTime.DateTimeKey(Nothing)
            WrkGrd.Columns.Insert(WrkGrd.CurrentCell.ColumnIndex, Column)
        End If

    End Sub

    ''' <summary>
    ''' Copies the whole grid, header row included, to the clipboard. Three display settings are
    ''' saved, changed and put back around the copy, because GetClipboardContent reads them when it
    ''' runs. Hiding row headers keeps the row-header column out of the copied text,
    ''' EnableAlwaysIncludeHeaderText adds the column headers, and MultiSelect must be on for
    ''' SelectAll to take every cell.
    ''' </summary>
    Public Sub Copy(ByRef WrkGrd As DataGridView)

        If ActualRows(WrkGrd) > 0 Then
            Dim MultiSelect As Boolean = WrkGrd.MultiSelect
            Dim RowHeadersVisible As Boolean = WrkGrd.RowHeadersVisible
            Dim ClipboardCopyMode As DataGridViewClipboardCopyMode = WrkGrd.ClipboardCopyMode
            WrkGrd.RowHeadersVisible = False
            WrkGrd.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
            WrkGrd.MultiSelect = True
            WrkGrd.SelectAll()
            Clipboard.Clear()
            Clipboard.SetDataObject(WrkGrd.GetClipboardContent)
            WrkGrd.ClipboardCopyMode = ClipboardCopyMode
            WrkGrd.RowHeadersVisible = RowHeadersVisible
            WrkGrd.MultiSelect = MultiSelect
            ' Leaves the grid with no current cell. ColumnDelete, ColumnInsert and RowInsert read
            ' CurrentCell, so a cell has to be made current again before they are used.
            WrkGrd.CurrentCell = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Copies only the current selection, in whatever ClipboardCopyMode the grid has, then blanks
    ''' those cells. Passing True to SetDataObject keeps the data on the clipboard after the
    ''' application exits.
    ''' </summary>
    Public Sub Cut(ByRef WrkGrd As DataGridView)

        If ActualRows(WrkGrd) > 0 Then
            Clipboard.Clear()
            Clipboard.SetDataObject(WrkGrd.GetClipboardContent, True)
            For Each Cell As DataGridViewCell In WrkGrd.SelectedCells
                ' Cells are set to an empty string rather than Nothing, so exports that test Value
                ' Is Nothing, such as SendToList and SendToTable, still treat them as filled.
                Cell.Value = ""
            Next
        End If

    End Sub

    ''' <summary>
    ''' Reads the text format that FileSave writes: the first line holds the data row count, the
    ''' second the column names joined by "¦", then one "¦"-joined line per row. Cells are located
    ''' by column name, so the grid must already have columns with those names. No columns are
    ''' created here, and an unknown name makes the indexer raise an exception. If no file name is
    ''' passed, a dialog asks for one. The method returns the name it used, or an empty string when
    ''' the dialog is cancelled, so the caller can reuse it.
    ''' </summary>
    Public Function FileLoad(ByVal WrkGrd As DataGridView, ByVal FltStr As String, Optional FilNam As String = "") As String

        If FilNam.Length = 0 Then
            Dim OpfDlg As New OpenFileDialog

            ' The extension pattern is taken from the last parenthesised part of the filter text.
            ' For "Data Files (*.dat)", 1-based InStrRev gives 12 for "(" and InStr gives 18 for
            ' ")". Substring(12, 5) on the 0-based string then returns "*.dat", so the dialog
            ' filter becomes "Data Files (*.dat)|*.dat". The filter text needs a "(" followed
            ' later by a ")".
            Dim Ptr1 As Integer = InStrRev(FltStr, "(")
            Dim Ptr2 As Integer = InStr(Ptr1, FltStr, ")")
            Dim Lng As String = FltStr.Substring(Ptr1, Ptr2 - Ptr1 - 1)
            OpfDlg.Filter = FltStr & "|" & Lng
            OpfDlg.Title = "Load Data File"

            If OpfDlg.ShowDialog = DialogResult.OK Then : FilNam = OpfDlg.FileName : End If
        End If

        If GenStrings.IsValid(FilNam) Then
            If System.IO.File.Exists(FilNam) Then
                ' Encoding.Default matches the writer in FileSave, so non-ASCII characters such as
                ' the "¦" separator read back as written on the same machine.
                Using SR As New System.IO.StreamReader(FilNam, System.Text.Encoding.Default)
                    ' Existing rows are cleared but columns are kept. The count on the first line
                    ' decides how many data lines are read, and a non-numeric first line makes
                    ' CInt throw.
                    Dim GrdCnt As Integer = CInt(SR.ReadLine)
                    WrkGrd.Rows.Clear()
                    If GrdCnt > 0 Then : WrkGrd.Rows.Add(GrdCnt) : End If
                    Dim TmpStr As String = SR.ReadLine
                    Dim HdrStr() As String = TmpStr.Split(New Char() {"¦"c})
                    For Row As Integer = 0 To GrdCnt - 1
                        TmpStr = SR.ReadLine
                        Dim DtaStr() As String = TmpStr.Split(New Char() {"¦"c})
                        ' Only as many columns as the line holds are visited. Empty fields are
                        ' skipped, so those cells stay Nothing instead of holding an empty string.
                        For Col As Integer = 0 To DtaStr.Length - 1
                            If GenStrings.IsValid(DtaStr(Col)) Then
                                Dim TmpVal As String = DtaStr(Col)
                                ' The stored type depends on the text. A number without a dot
                                ' becomes a Long and one with a dot becomes a Double, so "12"
                                ' loads as 12L and "12.5" as 12.5, while "12 ft" stays a string.
                                If IsNumeric(TmpVal) Then
                                    If Not TmpVal.Contains(".") Then
                                        WrkGrd(HdrStr(Col), Row).Value = CLng(TmpVal)
                                    Else
                                        WrkGrd(HdrStr(Col), Row).Value = CDbl(TmpVal)
                                    End If
                                Else
                                    WrkGrd(HdrStr(Col), Row).Value = TmpVal
                                End If
                            End If
                        Next
                    Next
                    SR.Close()
                End Using
            End If
        End If

        Return FilNam

    End Function

    ''' <summary>
    ''' Writes the grid in the format FileLoad reads back. OverwritePrompt is off and the
    ''' StreamWriter opens with append False, so choosing an existing file replaces it without
    ''' asking. Columns are identified by Name, not HeaderText, because FileLoad finds them by Name.
    ''' </summary>
    Public Sub FileSave(ByVal WrkGrd As DataGridView, ByVal FltStr As String)

        Dim SvfDlg As New SaveFileDialog

        Dim Ptr1 As Integer = InStrRev(FltStr, "(")
        Dim Ptr2 As Integer = InStr(Ptr1, FltStr, ")")
        Dim Lng As String = FltStr.Substring(Ptr1, Ptr2 - Ptr1 - 1)
        SvfDlg.Filter = FltStr & "|" & Lng
        SvfDlg.Title = "Create Data File"
        SvfDlg.OverwritePrompt = False

        If SvfDlg.ShowDialog = DialogResult.OK Then

            ' The same count as ActualRows, so the placeholder row is not written and the first
            ' line matches the number of data lines that follow.
            Dim GrdCnt As Integer = IIf(WrkGrd.AllowUserToAddRows, WrkGrd.RowCount - 1, WrkGrd.RowCount)

            Using SW As New System.IO.StreamWriter(SvfDlg.FileName, False, System.Text.Encoding.Default)

                Dim TmpStr As String = ""
                SW.WriteLine(GrdCnt.ToString)
                For Col As Integer = 0 To WrkGrd.ColumnCount - 1
                    ' A "¦" separator is added only when the line built so far already holds text,
                    ' so no separator starts a line.
                    TmpStr &= IIf(GenStrings.IsValid(TmpStr), "¦", "")
                    TmpStr &= WrkGrd.Columns(Col).Name
                Next
                SW.WriteLine(TmpStr)

                For Row As Integer = 0 To GrdCnt - 1
                    TmpStr = ""
                    For Col As Integer = 0 To WrkGrd.ColumnCount - 1
                        TmpStr &= IIf(GenStrings.IsValid(TmpStr), "¦", "")
                        ' Values are joined as text. A cell holding Nothing adds an empty string,
                        ' and numbers are written in their current-culture text form, which
                        ' IsNumeric in FileLoad then reads back.
                        TmpStr &= WrkGrd(Col, Row).Value
                    Next
                    SW.WriteLine(TmpStr)
                Next
                SW.Close()
            End Using

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the grid from a DataTable as text. Every column takes the DataColumn name as both
    ''' Name and header. Every value is stored as its trimmed string, so DBNull becomes "" and
    ''' numbers lose their type; GridFromTable is the variant that keeps the original objects. The
    ''' table name goes into Tag for the exports that print a title.
    ''' </summary>
    Public Sub FillFromData(ByRef TarGrd As DataGridView, ByVal SrcDat As System.Data.DataTable)

        TarGrd.SuspendLayout()
        TarGrd.Tag = SrcDat.TableName
        ' Auto-sizing is switched off during the fill and restored afterwards, so the grid does
        ' not re-measure its columns on each cell assignment. SuspendLayout and ResumeLayout
        ' bracket the same work.
        Dim AutoSizeColumnsMode As System.Windows.Forms.DataGridViewAutoSizeColumnMode = CType(TarGrd.AutoSizeColumnsMode, System.Windows.Forms.DataGridViewAutoSizeColumnMode)
        TarGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        TarGrd.Rows.Clear()
        TarGrd.Columns.Clear()

        ' LOAD COLUMN HEADERS
        For Each Col As System.Data.DataColumn In SrcDat.Columns
            TarGrd.Columns.Add(Col.ColumnName, Col.ColumnName)
        Next

        ' FILL GRID WITH DATA IF ANY
        If SrcDat.Rows.Count > 0 Then
            ' One Rows.Add call creates all rows at once. Cells are then filled by index, which
            ' relies on the grid's columns being in the DataTable's column order, as they were
            ' just added.
            TarGrd.Rows.Add(SrcDat.Rows.Count)
            For Row As Integer = 0 To SrcDat.Rows.Count - 1
                For Col As Integer = 0 To SrcDat.Columns.Count - 1
                    TarGrd.Item(Col, Row).Value = SrcDat.Rows(Row).Item(Col).ToString.Trim
                Next
            Next
        End If
        TarGrd.AutoSizeColumnsMode = AutoSizeColumnsMode
        TarGrd.ResumeLayout()

    End Sub

    ''' <summary>
    ''' Shows a dictionary as a two-column Field/Value list, with one row per pair in the
    ''' dictionary's enumeration order. Turning off the placeholder makes ActualRows equal the
    ''' number of pairs. Resetting Tag means exports print no title.
    ''' </summary>
    Public Sub FillFromDictionary(ByRef TarGrd As DataGridView, ByVal SrcDic As Dictionary(Of String, String))

        TarGrd.SuspendLayout()
        TarGrd.Tag = ""
        TarGrd.Rows.Clear()
        TarGrd.Columns.Clear()
        TarGrd.AllowUserToAddRows = False
        TarGrd.RowHeadersVisible = False
        TarGrd.Columns.Add("COL001", "Field")
        TarGrd.Columns.Add("COL002", "Value")
        Dim AutoSizeColumnsMode As System.Windows.Forms.DataGridViewAutoSizeColumnMode = CType(TarGrd.AutoSizeColumnsMode, Windows.Forms.DataGridViewAutoSizeColumnMode)
        TarGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        For Each KVP As KeyValuePair(Of String, String) In SrcDic
            TarGrd.Rows.Add(KVP.Key, KVP.Value)
        Next
        TarGrd.AutoSizeColumnsMode = AutoSizeColumnsMode
        ' After the auto-size mode is restored, AutoResizeColumns sizes each column once to fit
        ' its contents.
        TarGrd.AutoResizeColumns()
        TarGrd.ResumeLayout()

    End Sub

    ''' <summary>
    ''' Takes the selection of an already running spreadsheet application through the clipboard.
    ''' GetObject attaches to the running instance, Selection.Copy puts the cells on the clipboard,
    ''' and Paste writes the tab-separated text into the grid from its current cell. Any exception,
    ''' including the one raised when no instance is running, is caught and ignored without a
    ''' message.
    ''' </summary>
    Public Sub FillFromExcel(ByRef TarGrd As DataGridView)

        Dim ExtApp As Object
        Try
            ExtApp = GetObject(, "Excel.Application")
            ExtApp.Selection.Copy()
            Paste(TarGrd)
            ExtApp = Nothing
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds a grid from loose MText entities laid out as a table. Texts are grouped into rows
    ''' by their Y coordinate rounded to one decimal. Rows run from the highest Y down, and within a
    ''' row the texts are ordered by X. The column count is the largest number of texts on any one
    ''' row. With HasHdr, the topmost row becomes the column headers instead of a data row.
    ''' </summary>
    Public Sub FillFromMtext(ByRef TarGrd As DataGridView, ByVal MtxLst As List(Of MText), ByVal HasHdr As Boolean)

        ' Tag is kept as it was, or set to an empty string when it was Nothing, so later exports
        ' can read it as text.
        TarGrd.Tag = IIf(TarGrd.Tag Is Nothing, "", TarGrd.Tag)
        Dim YrdLst As New List(Of Double)
        For Each Mtx As MText In MtxLst
            ' Rounding lets texts whose Y values are close share a row: 10.04 and 10.01 both give
            ' 10.0, while 10.06 gives 10.1. A rounded Y of exactly zero is left out, so texts at
            ' that height form no row.
            Dim Rowdat As Double = Math.Round(Mtx.Location.Y, 1)
            If Not Rowdat.Equals(0) Then
                If Not YrdLst.Contains(Rowdat) Then : YrdLst.Add(Rowdat) : End If
            End If
        Next
        ' Sorting ascending and then reversing puts the highest Y first, which is the top row in
        ' drawing space.
        YrdLst.Sort()
        YrdLst.Reverse()

        Dim MxColCnt As Integer = 0
        For Each IdxY As Double In YrdLst
            Dim ColCnt As Integer = 0
            For Each Mtx As MText In MtxLst
                ' For example, rows at 10.0 with three texts and at 5.0 with two texts give
                ' MxColCnt 3. Columns COL001 to COL003 are then created, and the shorter row
                ' leaves its last cell empty.
                If Math.Round(Mtx.Location.Y, 1).Equals(IdxY) Then : ColCnt += 1
                End If
            Next
            MxColCnt = Math.Max(MxColCnt, ColCnt)
        Next

        TarGrd.SuspendLayout()
        Dim AutoSizeColumnsMode As DataGridViewAutoSizeColumnMode = TarGrd.AutoSizeColumnsMode
        TarGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        TarGrd.Rows.Clear()
        TarGrd.Columns.Clear()
        For IdxX As Integer = 1 To MxColCnt
            Dim ColHdr As String = "COL" & IdxX.ToString("000")
            TarGrd.Columns.Add(ColHdr, ColHdr)
        Next

        For Each IdxY As Double In YrdLst
            ' The dictionary is keyed by the exact X position, so each row's texts come out left
            ' to right. Two texts with the same X on one row make SortedDictionary.Add throw an
            ' ArgumentException.
            Dim SrtTbl As New SortedDictionary(Of Double, String)
            For Each Mtx As MText In MtxLst
                If Math.Round(Mtx.Location.Y, 1) = IdxY Then : SrtTbl.Add(Mtx.Location.X, Mtx.Text) : End If
            Next
            If SrtTbl.Count > 0 Then
                ' RowCount is zero only before the first data row is added, so the header is taken
                ' from the first row of texts when HasHdr is set. Clearing HasHdr afterwards keeps
                ' any later row from being treated as a header.
                If HasHdr And TarGrd.RowCount = 0 Then
                    ' CREATE COLUMN HEADERS
                    Dim Col As Integer = 0
                    For Each KVP As KeyValuePair(Of Double, String) In SrtTbl
                        TarGrd.Columns(Col).HeaderText = KVP.Value
                        Col += 1
                    Next
                    HasHdr = False
                Else
                    ' CREATE NEW ROW
                    Dim Row As Integer = TarGrd.Rows.Add
                    Dim Col As Integer = 0
                    For Each KVP As KeyValuePair(Of Double, String) In SrtTbl
                        ' Values fill columns from the left, so a row with fewer texts than
                        ' MxColCnt leaves its rightmost cells empty, whatever the X positions of
                        ' its texts.
                        TarGrd(Col, Row).Value = KVP.Value
                        Col += 1
                    Next
                End If
            End If
        Next

        TarGrd.AutoSizeColumnsMode = AutoSizeColumnsMode
        TarGrd.ResumeLayout()

    End Sub

    Public Sub FillFromTable(ByRef TarGrd As DataGridView, ByVal SrcTbl As Table)

        ' This command takes an existing DataGridView and populates it with data from a table entity.
        ' The format of the grid is set to match the styling of the table entity to the extent it can.

        Dim TblStl As TableStyle = DirectCast(SrcTbl.TableStyle.GetObject(OpenMode.ForRead), TableStyle)

        ' The table style and any cell block records are opened through ObjectId.GetObject, which
        ' works inside the database's top transaction, so the caller must have one started.
        ' Auto-sizing is turned off while columns and rows are rebuilt, and restored at the end.
        Dim AutoSizeColumnsMode As DataGridViewAutoSizeColumnMode = TarGrd.AutoSizeColumnsMode
        TarGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        TarGrd.SuspendLayout()
        TarGrd.Rows.Clear()
        TarGrd.Columns.Clear()
        Dim RowCnt As Integer = SrcTbl.Rows.Count
        Dim ColCnt As Integer = SrcTbl.Columns.Count

        Dim Rwoffs As Integer = 0
        TarGrd.Tag = ""     ' Reset the Tag property of the Grid to receive the table Title
        ' If the table works only with column headers the Title of the table is also the
        ' label of the first column and is not returned here.
        If Not TblStl.IsTitleSuppressed Then
            ' The title is read from cell (0,0) without MText formatting codes and stored in Tag.
            ' Rwoffs then counts the table rows that come before the data.
            TarGrd.Tag = SrcTbl.Cells(0, 0).GetTextString(FormatOption.IgnoreMtextFormat)
            Rwoffs = 1
        End If
        If Not TblStl.IsHeaderSuppressed Then
            For Col As Integer = 0 To ColCnt - 1
                Dim Str As String = SrcTbl.Cells(Rwoffs, Col).GetTextString(FormatOption.IgnoreMtextFormat)
                ' Header text is reduced to single line breaks. "A" & vbCrLf & "B" becomes "A||B",
                ' then "A|B", then "A" & vbLf & "B", which the grid shows on two lines. A literal
                ' "|" in a header is also turned into a line break by the last replace.
                Str = GenStrings.ReplaceAll(GenStrings.ReplaceAll(Str, vbLf, "|"), vbCr, "|")
                Str = GenStrings.ReplaceAll(GenStrings.ReplaceAll(Str, "||", "|"), "|", vbLf)
                ' Columns are named "COL000", "COL001" and so on, counting from zero, while the
                ' displayed header is the table's own text.
                TarGrd.Columns.Add("COL" & Col.ToString("000"), Str)
            Next
            Rwoffs += 1
        Else
            For Col As Integer = 0 To ColCnt - 1
                ' With headers suppressed, columns get positional headers "C00", "C01" and names
                ' "_C00", "_C01", counting from zero; ColumnAdd counts from one instead.
                TarGrd.Columns.Add("_C" & Format(Col, "00"), "C" & Format(Col, "00"))
            Next
        End If

        ' For example, a table of 10 rows with title and header shown has Rwoffs 2, so 8 grid rows
        ' are added and table row 2 fills grid row 0. When the table has no rows beyond the title
        ' and header, no rows are added and the fill loop does not run.
        If RowCnt > Rwoffs Then : TarGrd.Rows.Add(RowCnt - Rwoffs) : End If ' Add the rest of the rows

        ' FILL GRID WITH DATA IF ANY
        ' -----------------------------------------------------------------------------------------------------------
        For Row As Integer = Rwoffs To RowCnt - 1
            For Col As Integer = 0 To ColCnt - 1
                TarGrd(Col, Row - Rwoffs).Value = SrcTbl.Cells(Row, Col).GetTextString(FormatOption.IgnoreMtextFormat)
                ' Empty text cells are checked for a block. If the cell references a block whose
                ' record has a preview icon, the icon bitmap replaces the empty text. This is why
                ' bitmaps can appear in ordinary text columns, which SendToExcel handles by
                ' checking the value's type name as well as the column type.
                If GenStrings.IsInvalid(TarGrd(Col, Row - Rwoffs).Value.ToString) Then
                    If SrcTbl.Cells(Row, Col).BlockTableRecordId.IsValid Then
                        Dim BtrTblRec As BlockTableRecord = DirectCast(SrcTbl.Cells(Row, Col).BlockTableRecordId.GetObject(OpenMode.ForRead), BlockTableRecord)
                        If BtrTblRec.HasPreviewIcon Then : TarGrd.Item(Col, Row - Rwoffs).Value = BtrTblRec.PreviewIcon : End If
                    End If
                End If
                ' Each cell's alignment is copied to the grid cell's style. The nine CellAlignment
                ' cases map one to one, and any other value leaves the grid cell's alignment
                ' unset.
                If CType(SrcTbl.Cells(Row, Col), CellRange).Alignment = CellAlignment.BottomCenter Then
                    TarGrd(Col, Row - Rwoffs).Style.Alignment = DataGridViewContentAlignment.BottomCenter
                ElseIf CType(SrcTbl.Cells(Row, Col), CellRange).Alignment = CellAlignment.BottomLeft Then
                    TarGrd(Col, Row - Rwoffs).Style.Alignment = DataGridViewContentAlignment.BottomLeft
                ElseIf CType(SrcTbl.Cells(Row, Col), CellRange).Alignment = CellAlignment.BottomRight Then
                    TarGrd(Col, Row - Rwoffs).Style.Alignment = DataGridViewContentAlignment.BottomRight
                ElseIf CType(SrcTbl.Cells(Row, Col), CellRange).Alignment = CellAlignment.MiddleLeft Then
                    TarGrd(Col, Row - Rwoffs).Style.Alignment = DataGridViewContentAlignment.MiddleLeft
                ElseIf CType(SrcTbl.Cells(Row, Col), CellRange).Alignment = CellAlignment.MiddleCenter Then
                    TarGrd(Col, Row - Rwoffs).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                ElseIf CType(SrcTbl.Cells(Row, Col), CellRange).Alignment = CellAlignment.MiddleRight Then
                    TarGrd(Col, Row - Rwoffs).Style.Alignment = DataGridViewContentAlignment.MiddleRight
                ElseIf CType(SrcTbl.Cells(Row, Col), CellRange).Alignment = CellAlignment.TopLeft Then
                    TarGrd(Col, Row - Rwoffs).Style.Alignment = DataGridViewContentAlignment.TopLeft
                ElseIf CType(SrcTbl.Cells(Row, Col), CellRange).Alignment = CellAlignment.TopCenter Then
                    TarGrd(Col, Row - Rwoffs).Style.Alignment = DataGridViewContentAlignment.TopCenter
                ElseIf CType(SrcTbl.Cells(Row, Col), CellRange).Alignment = CellAlignment.TopRight Then
                    TarGrd(Col, Row - Rwoffs).Style.Alignment = DataGridViewContentAlignment.TopRight
                End If
            Next
        Next

        ' The auto-size mode is restored after layout resumes, and AutoResizeColumns then fits
        ' every column once.
        TarGrd.ResumeLayout()
        TarGrd.AutoSizeColumnsMode = AutoSizeColumnsMode
        TarGrd.AutoResizeColumns()

    End Sub

    ''' <summary>
    ''' Same rebuild as FillFromData, but the DataTable's objects are stored as they are. Numeric
    ''' and date types are kept for sorting and formatting, and DBNull stays DBNull. Tag is not
    ''' touched, so any previous title remains.
    ''' </summary>
    Public Sub GridFromTable(ByRef TarGrd As DataGridView, ByVal SrcDat As System.Data.DataTable)

        TarGrd.SuspendLayout()
        Dim AutoSizeColumnsMode As System.Windows.Forms.DataGridViewAutoSizeColumnMode = CType(TarGrd.AutoSizeColumnsMode, System.Windows.Forms.DataGridViewAutoSizeColumnMode)
        TarGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        TarGrd.Rows.Clear()
        TarGrd.Columns.Clear()

        ' LOAD COLUMN HEADERS
        For Each Col As System.Data.DataColumn In SrcDat.Columns
            TarGrd.Columns.Add(Col.ColumnName, Col.ColumnName)
        Next

        ' FILL GRID WITH DATA IF ANY
        If SrcDat.Rows.Count > 0 Then
            TarGrd.Rows.Add(SrcDat.Rows.Count)
            For Row As Integer = 0 To SrcDat.Rows.Count - 1
                For Col As Integer = 0 To SrcDat.Columns.Count - 1
                    TarGrd.Item(Col, Row).Value = SrcDat.Rows(Row).Item(Col)
                Next
            Next
        End If
        TarGrd.AutoSizeColumnsMode = AutoSizeColumnsMode
        TarGrd.ResumeLayout()

    End Sub

    ''' <summary>
    ''' Binds the grid to the first table of a DataSet read from the XML file, so the grid's columns
    ''' and rows then come from that DataTable. Existing columns are cleared first so no unbound
    ''' columns remain next to the generated ones. The file must produce at least one table for
    ''' Tables(0) to exist. While DataSource is set, the grid's rows cannot be added or cleared
    ''' directly, which other methods here do.
    ''' </summary>
    Public Sub GridFromXML(ByVal WrkGrd As DataGridView, ByVal FilNam As String)

        WrkGrd.Columns.Clear()
        Using XmlRdr As System.Xml.XmlReader = System.Xml.XmlReader.Create(FilNam, New System.Xml.XmlReaderSettings)
            Using DsXml As New System.Data.DataSet
                DsXml.ReadXml(XmlRdr)
                WrkGrd.DataSource = DsXml.Tables(0)
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Moves rows one position down. With no whole rows selected, it moves the current cell's row.
    ''' Otherwise it moves every selected data row, but only when the lowest one is not already the
    ''' last data row, so the block moves as a unit or not at all.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub MoveRowsDown(ByRef WrkGrd As DataGridView)

        If Not WrkGrd.CurrentCell Is Nothing Then

            If WrkGrd.SelectedRows.Count = 0 Then
                ' No rows selected but we have a cell selected
                If WrkGrd.CurrentCell.RowIndex < WrkGrd.RowCount - 1 Then
                    ' The row object is removed and re-inserted one index lower, so it keeps its
                    ' values and style. The current cell is then set one row further on.
                    Dim CurInd As Integer = WrkGrd.CurrentCell.RowIndex
                    Dim CurRow As DataGridViewRow = WrkGrd.Rows(CurInd)
                    WrkGrd.Rows.Remove(CurRow)
                    WrkGrd.Rows.Insert(CurInd + 1, CurRow)
                    WrkGrd.CurrentCell = WrkGrd(WrkGrd.CurrentCell.ColumnIndex, WrkGrd.CurrentCell.RowIndex + 1)
                End If
            Else
                ' The same count as ActualRows. Selected indexes at or beyond it, which means the
                ' placeholder, are dropped below.
                Dim GrdCnt As Integer = IIf(WrkGrd.AllowUserToAddRows, WrkGrd.RowCount - 1, WrkGrd.RowCount)
                Dim SelInd As New List(Of Integer)
                Dim NewInd As New List(Of Integer)
                '
                For Each Row As DataGridViewRow In WrkGrd.SelectedRows
                    If Row.Index < GrdCnt Then : SelInd.Add(Row.Index) : End If
                Next
                '
                If SelInd.Count > 0 Then
                    ' Sorted in descending order so the lowest row moves first. For selected rows
                    ' 2 and 4 among six data rows, row 4 goes to 5 and then row 2 goes to 3, and
                    ' neither move shifts the other's index. NewInd collects 5 and 3, those rows
                    ' are reselected, and the current cell goes to column 0 of row 5.
                    SelInd.Sort()
                    SelInd.Reverse()
                    '
                    If SelInd.Item(0) < GrdCnt - 1 Then
                        For Each rInd As Integer In SelInd
                            Dim CurRow As DataGridViewRow = WrkGrd.Rows(rInd)
                            WrkGrd.Rows.Remove(WrkGrd.Rows(rInd))
                            WrkGrd.Rows.Insert(rInd + 1, CurRow)
                            NewInd.Add(CurRow.Index)
                        Next
                        WrkGrd.CurrentCell = Nothing
                        For Each rInd As Integer In NewInd
                            WrkGrd.Rows(rInd).Selected = True
                        Next
                        WrkGrd.CurrentCell = WrkGrd(0, NewInd.Item(0))
                    End If
                    '
                    If SelInd(0) + 1 > WrkGrd.FirstDisplayedScrollingRowIndex + WrkGrd.DisplayedRowCount(False) - 1 Then
                        ' Scrolls one row when the moved bottom row's new index passes the last
                        ' fully shown row. If the first shown row is 10 and 5 rows are displayed,
                        ' 14 is the last; a row moved from 14 to 15 scrolls the view by one.
                        WrkGrd.FirstDisplayedScrollingRowIndex += 1
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Moves the first entry of SelectedRows to the end of the data, just above the placeholder.
    ''' The CurrentCell test does not ensure a row is selected, and SelectedRows must hold at least
    ''' one row for Item(0) to exist. With several rows selected, only that first entry moves.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub MoveRowsToBottom(ByRef WrkGrd As DataGridView)

        If Not WrkGrd.CurrentCell Is Nothing Then
            ' A row must be selected
            If WrkGrd.SelectedRows.Item(0).Index < WrkGrd.RowCount - 1 Then
                ' and not the last entry
                Dim Ind As Integer = WrkGrd.SelectedRows.Item(0).Index
                Dim Row As DataGridViewRow = WrkGrd.SelectedRows.Item(0)
                WrkGrd.Rows.Remove(Row)
                GenSystem.DoEvents()
                ' After the Remove, ActualRows is one smaller, so inserting at that index makes
                ' the row the last data row. With six data rows, moving row 2 leaves five, inserts
                ' at 5, and then selects row 5. DoEvents between the steps lets the grid handle
                ' pending messages before the next change.
                WrkGrd.Rows.Insert(ActualRows(WrkGrd), Row)
                GenSystem.DoEvents()
                WrkGrd.Rows(ActualRows(WrkGrd) - 1).Selected = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Moves the first entry of SelectedRows to index 0 and selects it. As with MoveRowsToBottom,
    ''' at least one row must be selected, and only that one moves.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub MoveRowsToTop(ByRef WrkGrd As DataGridView)

        If Not WrkGrd.CurrentCell Is Nothing Then
            ' A row must be selected
            If WrkGrd.SelectedRows.Item(0).Index > 0 Then
                ' and not the first entry
                Dim Ind As Integer = WrkGrd.SelectedRows.Item(0).Index
                Dim Row As DataGridViewRow = WrkGrd.SelectedRows.Item(0)
                WrkGrd.Rows.Remove(Row)
                WrkGrd.Rows.Insert(0, Row)
                WrkGrd.Rows(0).Selected = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Mirror of MoveRowsDown. It moves the current cell's row up one when no whole rows are
    ''' selected. Otherwise it moves all selected rows up one, as long as the topmost is not already
    ''' row 0.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub MoveRowsUp(ByRef WrkGrd As DataGridView)

        If Not WrkGrd.CurrentCell Is Nothing Then

            If WrkGrd.SelectedRows.Count = 0 Then
                ' No rows selected but we have a cell selected
                If WrkGrd.CurrentCell.RowIndex > 0 Then
                    Dim CurInd As Integer = WrkGrd.CurrentCell.RowIndex
                    Dim CurRow As DataGridViewRow = WrkGrd.Rows(CurInd)
                    WrkGrd.Rows.Remove(CurRow)
                    WrkGrd.Rows.Insert(CurInd - 1, CurRow)
                    WrkGrd.CurrentCell = WrkGrd(WrkGrd.CurrentCell.ColumnIndex, WrkGrd.CurrentCell.RowIndex - 2)
                End If
            Else
                ' One or more rows selected
                Dim SelInd As New List(Of Integer)
                Dim NewInd As New List(Of Integer)
                '
                For Each Row As DataGridViewRow In WrkGrd.SelectedRows
                    ' Rows whose Index is -1 are not in the grid's row list, so they are skipped.
                    If Row.Index > -1 Then : SelInd.Add(Row.Index) : End If
                Next
                '
                If SelInd.Count > 0 Then
                    ' Ascending order, so the top row moves first. Selected rows 3 and 5 become 2
                    ' and 4, with each move leaving the other's index intact, and the current cell
                    ' goes to column 0 of row 2.
                    SelInd.Sort()
                    '
                    If SelInd.Item(0) > 0 Then
                        For Each rInd As Integer In SelInd
                            Dim CurRow As DataGridViewRow = WrkGrd.Rows(rInd)
                            WrkGrd.Rows.Remove(WrkGrd.Rows(rInd))
                            WrkGrd.Rows.Insert(rInd - 1, CurRow)
                            NewInd.Add(CurRow.Index)
                        Next
                        WrkGrd.CurrentCell = Nothing
                        For Each rInd As Integer In NewInd
                            WrkGrd.Rows(rInd).Selected = True
                        Next
                        WrkGrd.CurrentCell = WrkGrd(0, NewInd.Item(0))
                    End If
                    '
                    If SelInd.Item(0) - 1 < WrkGrd.FirstDisplayedScrollingRowIndex Then
                        If WrkGrd.FirstDisplayedScrollingRowIndex > 0 Then
                            WrkGrd.FirstDisplayedScrollingRowIndex -= 1
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes clipboard text into the grid starting at the current cell and returns the number of
    ''' cells written. Rows are split on CR and cells on TAB, the layout that spreadsheet selections
    ''' and Copy above produce. Columns and rows are appended when the text reaches past the grid's
    ''' edges, and each written cell is coloured red. Without text on the clipboard nothing changes
    ''' and 0 is returned.
    ''' </summary>
    Public Function Paste(ByRef WrkGrd As DataGridView) As Integer

        Dim CelCnt As Integer = 0
        If My.Computer.Clipboard.ContainsText Then
            ' With no current cell, pasting starts at the top-left cell. And evaluates both sides
            ' here, which does no harm because both are plain property reads.
            If WrkGrd.CurrentCell Is Nothing And WrkGrd.RowCount > 0 Then
                WrkGrd.CurrentCell = WrkGrd.Rows(0).Cells(0)
            End If
            Dim ColCnt As Integer = 0
            Dim ClpTxt As String = My.Computer.Clipboard.GetText
            ' Dropping the final CRLF stops the split from producing an extra empty row at the
            ' end. Splitting on CR alone leaves each following row starting with LF, which is
            ' removed cell by cell below.
            If ClpTxt.EndsWith(vbCrLf) Then : ClpTxt = ClpTxt.Substring(0, ClpTxt.Length - 2) : End If
            Dim RowStr() As String = ClpTxt.Split(New Char() {vbCr})
            Dim GrdRws As Integer = 0, InsRws As Integer
            Dim GrdCls As Integer = 0, InsCls As Integer
            Dim StrRow As Integer = RowStr.Length

            ' Determine maximum column count
            For Row As Integer = 0 To StrRow - 1
                ' The widest line sets ColCnt, so a block whose rows have different cell counts
                ' still fits.
                Dim ClnArr() As String = RowStr(Row).Split(New Char() {vbTab})
                ColCnt = Math.Max(ColCnt, ClnArr.Length)
            Next

            ' InsRws and InsCls are how far the clipboard block overhangs the grid. With RowCount
            ' 5, current row 3 and 4 clipboard lines, 4 - (5 - 3) = 2 rows are added. With 4
            ' columns, current column 1 and 3 cells per line, 3 - (4 - 1) = 0 columns are added.
            ' Zero or negative values add nothing.
            If WrkGrd.RowCount > 0 Then
                GrdRws = WrkGrd.CurrentCell.RowIndex
                InsRws = StrRow - (WrkGrd.RowCount - WrkGrd.CurrentCell.RowIndex)
            Else
                InsRws = StrRow
            End If
            If WrkGrd.ColumnCount > 0 Then
                InsCls = ColCnt - (WrkGrd.ColumnCount - WrkGrd.CurrentCell.ColumnIndex)
                GrdCls = WrkGrd.CurrentCell.ColumnIndex
            Else
                InsCls = ColCnt
            End If

            WrkGrd.EndEdit()                    ' Stop editing before inserting rows or columns
            WrkGrd.SuspendLayout()

            ' Insert row(s) if needed before inserting contents of clipboard
            If InsCls > 0 Then
                For Col As Integer = 1 To InsCls
                    ' New columns get a DateTimeKey name and a blank header, as in ColumnInsert.
                    WrkGrd.Columns.Add(GenDateTime.DateTimeKey(Nothing), "")
                Next
            End If
            If InsRws > 0 Then
                WrkGrd.Rows.Add(InsRws)
                ' When the placeholder is enabled, one more row is added after the InsRws rows.
                If WrkGrd.AllowUserToAddRows Then : WrkGrd.Rows.Add() : End If
            End If

            ' Now we can inject the clipboard into the grid.
            ' ===================================================================================================

            For Row As Integer = 0 To StrRow - 1
                Dim ClnArr() As String = RowStr(Row).Split(New Char() {vbTab})
                For Col As Integer = 0 To ClnArr.Length - 1
                    ' Strips the LF left at the start of a line by the CR split.
                    If ClnArr(Col).StartsWith(vbLf) Then : ClnArr(Col) = ClnArr(Col).Substring(1) : End If
                    ' A cell wrapped in double quotes loses the outer pair. Quotes inside the text
                    ' are left as they are.
                    If ClnArr(Col).StartsWith(Chr(34)) And ClnArr(Col).EndsWith(Chr(34)) Then
                        ClnArr(Col) = ClnArr(Col).Substring(1, ClnArr(Col).Length - 2)
                    End If
                    WrkGrd(GrdCls + Col, GrdRws + Row).Value = ClnArr(Col)
                    ' Red marks the pasted cells, and RowHasRed tests for exactly this colour.
                    WrkGrd(GrdCls + Col, GrdRws + Row).Style.ForeColor = System.Drawing.Color.Red
                    CelCnt += 1
                Next
            Next
            WrkGrd.ResumeLayout()
            WrkGrd.Refresh()
        End If

        Return CelCnt

    End Function

    ''' <summary>
    ''' Asks on the AutoCAD command line how to output the grid, then calls the matching SendTo
    ''' method. The default keyword is the last choice, read from the registry value TblOut and
    ''' written back after each answer, with "List" when nothing is stored. The spreadsheet and
    ''' word-processor outputs are always called in their cell-by-cell mode. "None" is stored like
    ''' any other keyword but matches no case, so nothing is output.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub PromptOutput(ByVal PrcGrd As System.Windows.Forms.DataGridView)

        Dim PrcPKO As New PromptKeywordOptions(vbCrLf & "DS> Output")
        PrcPKO.Keywords.Add("Browser")
        PrcPKO.Keywords.Add("Copy")
        PrcPKO.Keywords.Add("Excel")
        PrcPKO.Keywords.Add("List")
        PrcPKO.Keywords.Add("Mtext")
        PrcPKO.Keywords.Add("Save")
        PrcPKO.Keywords.Add("Table")
        PrcPKO.Keywords.Add("Word")
        PrcPKO.Keywords.Add("None")
        PrcPKO.Keywords.Default = GenRegistry.RegGetValue("C3DTools", "AppGenSet", "TblOut", "List")
        ' AllowNone lets the user just press Enter. The status is then checked for OK as well as
        ' Keyword, so either one leads to the dispatch below.
        PrcPKO.AllowNone = True
        Dim PrcPRS As PromptResult = ActEdt.GetKeywords(PrcPKO)
        If PrcPRS.Status = PromptStatus.OK Or PrcPRS.Status = PromptStatus.Keyword Then
            GenRegistry.RegPutValue("C3DTools", "AppGenSet", "TblOut", PrcPRS.StringResult)
            Select Case PrcPRS.StringResult.ToUpper
                Case "BROWSER" : SendToBrowser(PrcGrd)
                Case "COPY" : SendToClipboard(PrcGrd)
                Case "EXCEL" : SendToExcel(PrcGrd, True)
                Case "LIST" : SendToList(PrcGrd)
                Case "MTEXT" : SendToMtext(PrcGrd)
                Case "SAVE" : SendToFile(PrcGrd)
                Case "TABLE" : SendToTable(PrcGrd)
                Case "WORD" : SendToWord(PrcGrd, True)
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Reverses the row order by sorting descending on a temporary key column that holds each row's
    ''' original index. The index is zero-padded to eight digits because the sort compares text:
    ''' "00000009" sorts before "00000010", whereas "9" would sort after "10". The key column is the
    ''' last one added, so removing the last column takes it away again.
    ''' </summary>
    Public Sub Reverse(ByRef WrkGrd As DataGridView)

        WrkGrd.Columns.Add("_TEMPSORT", "")
        For Row As Integer = 0 To WrkGrd.RowCount - 1
            WrkGrd("_TEMPSORT", Row).Value = Format(Row, "00000000")
        Next
        WrkGrd.Sort(WrkGrd.Columns("_TEMPSORT"), System.ComponentModel.ListSortDirection.Descending)
        WrkGrd.Columns.RemoveAt(WrkGrd.ColumnCount - 1)

    End Sub

    ''' <summary>
    ''' Appends an empty row, scrolls so the last row is shown, and starts editing the current cell.
    ''' Passing False to BeginEdit places the caret without selecting the cell's text.
    ''' </summary>
    Public Sub RowAdd(ByRef WrkGrd As DataGridView)

        WrkGrd.Rows.Add()
        WrkGrd.FirstDisplayedScrollingRowIndex = WrkGrd.RowCount - 1
        WrkGrd.BeginEdit(False)

    End Sub

    ''' <summary>
    ''' Deletes rows. All rows go when the selected row count equals Rows.Count. The current cell's
    ''' row goes when no whole row is selected. Otherwise each selected row is removed. Nothing
    ''' happens when the grid has no data rows.
    ''' </summary>
    Public Sub RowDelete(ByRef WrkGrd As DataGridView)

        If ActualRows(WrkGrd) > 0 Then
            If WrkGrd.SelectedRows.Count = WrkGrd.Rows.Count Then
                WrkGrd.Rows.Clear()
            Else
                If WrkGrd.SelectedRows.Count = 0 Then
                    WrkGrd.Rows.RemoveAt(WrkGrd.CurrentCell.RowIndex)
                Else
                    For Each Row As DataGridViewRow In WrkGrd.SelectedRows
                        WrkGrd.Rows.Remove(Row)
                    Next
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns True as soon as one cell in the row has a fore colour equal to Color.Red, the colour
    ''' Paste gives to the cells it writes. Color equality also compares how the colour was created,
    ''' so a red made with FromArgb(255, 0, 0) is not equal to the named Color.Red and is not
    ''' detected.
    ''' </summary>
    Public Function RowHasRed(ByVal WrkGrd As DataGridView, ByVal RowInd As Integer) As Boolean

        Dim RtnVal As Boolean = False
        For Col = 0 To WrkGrd.ColumnCount - 1
            If WrkGrd(Col, RowInd).Style.ForeColor = System.Drawing.Color.Red Then : RtnVal = True : Exit For
            End If
        Next
        Return RtnVal

    End Function

    Public Sub RowInsert(ByRef WrkGrd As DataGridView)

        If ActualRows(WrkGrd) > 0 Then : WrkGrd.Rows.Insert(WrkGrd.CurrentCell.RowIndex)
        End If

    End Sub

    ''' <summary>
    ''' Returns the distinct row indexes of all selected cells, unsorted, in the order SelectedCells
    ''' lists them. A row counts even when only one of its cells is selected. An empty list is
    ''' returned when nothing is selected.
    ''' </summary>
    Public Function Selected(ByVal WrkGrd As DataGridView) As Collections.Generic.List(Of Integer)

        Dim RowInd As New List(Of Integer)
        ' GetCellCount with the Selected state gives the number of selected cells, which then
        ' bounds the index into SelectedCells.
        Dim CelCnt As Integer = WrkGrd.GetCellCount(DataGridViewElementStates.Selected)
        If CelCnt > 0 Then
            For Idx = 0 To CelCnt - 1
                If Not RowInd.Contains(WrkGrd.SelectedCells(Idx).RowIndex) Then
                    RowInd.Add(WrkGrd.SelectedCells(Idx).RowIndex)
                End If
            Next
        End If
        Return RowInd

    End Function

    ''' <summary>
    ''' Builds an HTML page of the grid and writes it to "default.htm" in the temp folder, replacing
    ''' any earlier one. The page is then opened through the shell, so the system's handler for .htm
    ''' files shows it. The page holds the Tag as title and bold heading, DwgFull(ActEdt) in bold,
    ''' the current date and time in long formats, then the table from GridToHtml.
    ''' </summary>
    Public Sub SendToBrowser(ByVal WrkGrd As DataGridView)

        If ActualRows(WrkGrd) > 0 Then

            ' Save the grid column headers visiblity and selection mode for later
            Dim ColHdrVis As Boolean = WrkGrd.RowHeadersVisible : WrkGrd.RowHeadersVisible = False

            ' Save Grid to Browser
            WrkGrd.Tag = IIf(WrkGrd.Tag Is Nothing, "", WrkGrd.Tag)
            ' Row headers were hidden just above because GridToHtml adds a header cell to every
            ' row when they are visible. The saved setting is put back once the file is written.
            Dim ClpStr As String = "<html>"
            ' CRLF is removed from the Tag for the page title and turned into <br> for the
            ' heading.
            ClpStr &= "<head><title>" & WrkGrd.Tag.ToString.Replace(vbCrLf, "") & "</title></head>"
            ' The body font family and point size come from the grid's default cell style, and
            ' GridToHtml puts the same font on its table.
            ClpStr &= "<body 'align='center' style='font-family: " & WrkGrd.DefaultCellStyle.Font.Name & "; font-size: " & WrkGrd.DefaultCellStyle.Font.Size.ToString & "pt;'>"
            ClpStr &= "<div align='center'>"
            If GenStrings.IsValid(WrkGrd.Tag.ToString) Then : ClpStr &= "<b>" & WrkGrd.Tag.ToString.Replace(vbCrLf, "<br>") & "</b><br>"
            End If
            ClpStr &= "<b>" & DwgFull(ActEdt) & "</b><br>"
            ClpStr &= Format(Now, "Long Date") & "  " & Format(Now, "Long Time") & "<br>"
            ClpStr &= "<br>"
            ClpStr &= GridToHtml(WrkGrd)
            ClpStr &= "</div></body></html>"

            Dim TmpFil As String = IO.Path.GetTempPath & "default.htm"
            Using SW As New IO.StreamWriter(TmpFil, False, System.Text.Encoding.Default)
                SW.Write(ClpStr)
                SW.Close()
            End Using

            ' Restore the grid column headers visiblity and selection mode.
            WrkGrd.RowHeadersVisible = ColHdrVis

            ' Start explorer control to launch the browser if so configured
            Process.Start(TmpFil)
        End If

    End Sub

    ''' <summary>
    ''' Puts all data rows, with column headers, on the clipboard. Full-row selection with
    ''' MultiSelect is forced, so selecting each row selects every cell in it, and the row range
    ''' leaves out the placeholder. MultiSelect, row-header visibility and selection mode are
    ''' restored afterwards and the selection is cleared; the copy mode set here stays on the grid.
    ''' </summary>
    Public Sub SendToClipboard(ByVal WrkGrd As DataGridView)

        If ActualRows(WrkGrd) > 0 Then

            WrkGrd.Tag = IIf(WrkGrd.Tag Is Nothing, "", WrkGrd.Tag)
            ' Save the grid column headers and selection visiblity and mode for later
            Dim MltSel As Boolean = WrkGrd.MultiSelect
            Dim ColHdrVis As Boolean = WrkGrd.RowHeadersVisible
            Dim SelMod As Object = WrkGrd.SelectionMode
            WrkGrd.RowHeadersVisible = False
            WrkGrd.MultiSelect = True
            WrkGrd.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            WrkGrd.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
            ' The highest row index to select. With the placeholder on and RowCount 6 this is 4,
            ' so rows 0 to 4 are copied; without the placeholder, RowCount 5 also gives 4.
            Dim GrdRws As Integer = IIf(WrkGrd.AllowUserToAddRows, WrkGrd.RowCount - 2, WrkGrd.RowCount - 1)
            For Row As Integer = 0 To GrdRws
                WrkGrd.Rows(Row).Selected = True
            Next
            Dim DatObj As DataObject = WrkGrd.GetClipboardContent
            ' True keeps the data on the clipboard after the application exits. SendToExcel and
            ' SendToWord paste from here in their quick mode.
            Clipboard.SetDataObject(DatObj, True)

            ' Restore the grid column headers and selection visiblity and mode.
            WrkGrd.RowHeadersVisible = ColHdrVis
            WrkGrd.MultiSelect = MltSel
            WrkGrd.SelectionMode = SelMod
            WrkGrd.ClearSelection()
        End If

    End Sub

    ''' <summary>
    ''' Exports to a spreadsheet application through late-bound COM. It attaches to a running
    ''' instance or starts a visible one with a new workbook. With HiQual it writes cell by cell
    ''' from the active cell, copying fonts, colours, alignment, check boxes and images while
    ''' reporting progress. Otherwise it copies through SendToClipboard and pastes. On Error Resume
    ''' Next stays in force for the rest of the method, so any failing statement is skipped and the
    ''' next one runs.
    ''' </summary>
    Public Sub SendToExcel(ByVal WrkGrd As DataGridView, Optional HiQual As Boolean = False)

        If ActualRows(WrkGrd) > 0 Then

            WrkGrd.Tag = IIf(WrkGrd.Tag Is Nothing, "", WrkGrd.Tag)
            Dim BlnBosCre As Boolean = False

            ' ASSUMES THAT IF EXCEL IS OPEN, THERE'S A WORKBOOK
            On Error Resume Next              ' Late Binding
            Dim ExtAPP As Object = GetObject(, "Excel.Application")
            ' Err.Number is zero only when GetObject found a running instance. Otherwise a new
            ' instance is created, made visible and given a workbook. BlnBosCre ends up True in
            ' both branches.
            If Err.Number = 0 Then
                BlnBosCre = True
            Else
                ExtAPP = CreateObject("Excel.Application")
                ExtAPP.Application.Visible = True
                ExtAPP.Workbooks.Add()
                BlnBosCre = True
            End If
            '
            Err.Clear()
            '
            If BlnBosCre Then
                If HiQual Then
                    ' SPEED OPTIMIZATION
                    ExtAPP.Calculation = -4135
                    ' Screen updating, user input and alerts are switched off during the
                    ' cell-by-cell write. They are switched back on at the end, together with the
                    ' calculation mode.
                    ExtAPP.ScreenUpdating = False
                    ExtAPP.Interactive = False
                    ExtAPP.DisplayAlerts = False

                    Dim FntNam As String = WrkGrd.DefaultCellStyle.Font.Name
                    ' CInt rounds the point size to a whole number, so 9.75 becomes 10.
                    Dim FntSiz As Integer = CInt(WrkGrd.DefaultCellStyle.Font.Size)

                    ' LOAD COLUMN HEADERS
                    Dim RowOffSet As Integer = ExtAPP.Selection.Row
                    ' Output starts at the row and column of the sheet's current selection, so the
                    ' caller picks the place by selecting a cell before exporting. Headers go on
                    ' that row and data on the rows below.
                    Dim ColOffSet As Integer = ExtAPP.Selection.Column
                    Dim RowIdx As Integer = 0
                    Dim ColIdx As Integer = 0
                    For Col As Integer = 0 To WrkGrd.ColumnCount - 1
                        If WrkGrd.Columns(Col).Visible Then
                            ExtAPP.Cells(RowOffSet, ColOffSet + ColIdx).Activate()
                            ExtAPP.ActiveCell.WrapText = False
                            ExtAPP.ActiveCell.HorizontalAlignment = -4108
                            ExtAPP.ActiveCell.NumberFormat = "@"        ' Sets field force to text
                            ExtAPP.ActiveCell.Value = WrkGrd.Columns(Col).HeaderText.Trim
                            ' The column width is the grid column's pixel width times 0.15, so a
                            ' 100-pixel column gets 15. The AutoFit at the end resizes the columns
                            ' again.
                            ExtAPP.ActiveCell.ColumnWidth = WrkGrd.Columns(Col).Width * 0.15
                            ExtAPP.ActiveCell.Font.Name = FntNam
                            ExtAPP.ActiveCell.Font.Size = FntSiz
                            ExtAPP.ActiveCell.Font.Bold = True
                            ColIdx += 1
                        End If
                    Next

                    ' LOAD COLUMN DATA
                    ' =========================================================================================================================================
                    RowIdx += 1                                 ' Start loading data after column header
                    Dim RowCnt As Integer
                    ' Data rows only. Hidden grid rows are skipped without leaving empty sheet
                    ' rows, because RowIdx advances only after a visible row is written. The
                    ' progress count still covers every data row, visible or not.
                    RowCnt = IIf(WrkGrd.AllowUserToAddRows, WrkGrd.RowCount - 1, WrkGrd.RowCount)
                    SupExtEditor.ProgressInit(ActEdt, "Processing: ", RowCnt)
                    For Row As Integer = 0 To RowCnt - 1
                        If WrkGrd.Rows(Row).Visible Then
                            ColIdx = 0
                            For Col As Integer = 0 To WrkGrd.ColumnCount - 1
                                If WrkGrd.Columns(Col).Visible Then
                                    ExtAPP.Cells(RowOffSet + RowIdx, ColOffSet + ColIdx).Activate()
                                    ExtAPP.ActiveCell.Font.Name = FntNam
                                    ExtAPP.ActiveCell.Font.Size = FntSiz

                                    ' Image columns skip colour and font settings because their
                                    ' cells hold bitmaps, not text.
                                    If Not WrkGrd.Columns(Col).CellType Is GetType(DataGridViewImageCell) Then
                                        ' TEXT COLOR
                                        With WrkGrd(Col, Row).Style
                                            ' Pure black is skipped, so those cells keep the
                                            ' sheet's default text colour. RGB packs the three
                                            ' components into the single integer colour value the
                                            ' cell's font takes.
                                            If Not (.ForeColor.R = 0 AndAlso .ForeColor.G = 0 AndAlso .ForeColor.B = 0) Then
                                                ExtAPP.ActiveCell.Font.Color = RGB(.ForeColor.R, .ForeColor.G, .ForeColor.B)
                                            End If
                                        End With

                                        If Not WrkGrd.Columns(Col).DefaultCellStyle.Font Is Nothing Then
                                            If Not WrkGrd.Columns(Col).DefaultCellStyle.Font.Name = FntNam Then
                                                ExtAPP.ActiveCell.Font.Name = WrkGrd.Columns(Col).DefaultCellStyle.Font.Name
                                            End If
                                        End If
                                    End If
                                    ' Only the three middle alignments of the column's default
                                    ' style are carried over. Other alignments leave the sheet
                                    ' cell's own setting.
                                    Select Case WrkGrd.Columns(Col).DefaultCellStyle.Alignment
                                        Case DataGridViewContentAlignment.MiddleCenter
                                            ExtAPP.ActiveCell.HorizontalAlignment = -4108
                                        Case DataGridViewContentAlignment.MiddleLeft
                                            ExtAPP.ActiveCell.HorizontalAlignment = -4131
                                        Case DataGridViewContentAlignment.MiddleRight
                                            ExtAPP.ActiveCell.HorizontalAlignment = -4152
                                    End Select
                                    ' Check-box values are written as one of two characters in the
                                    ' Wingdings font: one for True and the other for anything
                                    ' else.
                                    If WrkGrd.Columns(Col).CellType Is GetType(DataGridViewCheckBoxCell) Then
                                        ExtAPP.ActiveCell.Font.Name = "Wingdings"
                                        If WrkGrd(Col, Row).Value = True Then
                                            ExtAPP.ActiveCell.Value = "ý"
                                        Else
                                            ExtAPP.ActiveCell.Value = "¨"
                                        End If
                                    ElseIf WrkGrd.Columns(Col).CellType Is GetType(DataGridViewImageCell) _
                                    Or WrkGrd(Col, Row).Value.GetType.Name = "Bitmap" Then

                                        ' Used for image columns and for any cell whose value is a
                                        ' Bitmap, such as block preview icons placed by
                                        ' FillFromTable. The image goes through a temporary file
                                        ' because AddPicture takes a file path.
                                        Dim TmpBmp As Bitmap = DirectCast(WrkGrd(Col, Row).Value, Bitmap)
                                        Dim TmpFil As String = IO.Path.GetTempPath & "tempfile.bmp"
                                        TmpBmp.Save(TmpFil)
                                        ' The size is 75% of the bitmap's pixel size, which turns
                                        ' pixels into points at 96 dpi, so a 64 by 32 image
                                        ' becomes 48 by 24 points. Centred in a cell with Left 100
                                        ' and Width 60, it starts at 100 + 30 - 24 = 106 and sits
                                        ' 2 points below the cell top.
                                        Dim DocWid As Single = CType(TmpBmp.Width * 0.75, Single)
                                        Dim DocHei As Single = CType(TmpBmp.Height * 0.75, Single)

                                        ' Compute the centered location in the document.
                                        Dim DocLft As Single = ExtAPP.ActiveCell.Left + (ExtAPP.ActiveCell.Width / 2) - (DocWid / 2)
                                        Dim DocTop As Single = ExtAPP.ActiveCell.Top + 2

                                        ' Place the image in the document at the cell's upper left corner.
                                        ExtAPP.ActiveSheet.Shapes.AddPicture(TmpFil, False, True, DocLft, DocTop, DocWid, DocHei)

                                        ' Delete the temporary file.
                                        IO.File.Delete(TmpFil)
                                    Else
                                        ' Other values use the grid's formatted text, trimmed. LF
                                        ' and then CR are replaced by CRLF before the text is
                                        ' written.
                                        Dim TmpStr As String = WrkGrd(Col, Row).FormattedValue.ToString.Trim
                                        TmpStr = TmpStr.Replace(vbLf, vbCrLf).Replace(vbCr, vbCrLf)
                                        ExtAPP.ActiveCell.Value = TmpStr
                                    End If

                                    ColIdx += 1
                                End If

                            Next
                            RowIdx += 1
                        End If
                        ' Progress advances once per data row, including hidden rows, matching the
                        ' count passed to ProgressInit.
                        SupExtEditor.ProgressBump(ActEdt)
                    Next

                    ' SET COLUMN ENHANCEMENTS
                    ' =========================================================================================================================================
                    ExtAPP.ActiveSheet.Columns.AutoFit()
                    ' Activates column 1 of the row after the data, so the next export starting
                    ' from the selection continues below this one.
                    ExtAPP.Cells(RowOffSet + RowIdx, 1).Activate()

                    ' =========================================================================================================================================
                    ExtAPP.DisplayAlerts = True
                    ExtAPP.Interactive = True
                    ExtAPP.Calculation = -4105
                    ExtAPP.ScreenUpdating = True
                    SupExtEditor.ProgressStop(ActEdt)
                Else
                    ' Quick mode: the grid is copied with SendToClipboard and pasted into the
                    ' active sheet at its selection. The pasted range then gets the grid's font
                    ' and fitted columns.
                    SendToClipboard(WrkGrd)
                    ExtAPP.ActiveSheet.Paste()
                    ' Some simple formatting set:
                    ExtAPP.Selection.Font.Name = WrkGrd.Font.Name
                    ExtAPP.Selection.Font.Size = WrkGrd.Font.Size
                    ExtAPP.Selection.Columns.AutoFit()
                End If
            End If
            ' Only the reference is released; no Quit call is made, so the application stays open
            ' for the user.
            ExtAPP = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Saves the data rows in a format chosen by the file extension: CSV, dBase, XLSX, HTML or XML.
    ''' The grid is first copied into a DataTable by GenDataTable.LoadGrid and named with
    ''' DwgName(ActEdt), then the matching GenDataTable writer is called. An extension outside these
    ''' five writes nothing. OverwritePrompt is off, so an existing file is not confirmed before the
    ''' writer runs.
    ''' </summary>
    Public Sub SendToFile(ByVal WrkGrd As DataGridView)

        If ActualRows(WrkGrd) > 0 Then
            WrkGrd.Tag = IIf(WrkGrd.Tag Is Nothing, "", WrkGrd.Tag)
            Dim SvfDlg As New SaveFileDialog
            SvfDlg.Title = "Save Grid Contents"
            SvfDlg.Filter = ("Comma Separated Values (*.csv)|*.csv|" _
                           & "dBase III Data Table (*.dbf)|*.dbf|" _
                           & "Microsoft Excel Spreadsheet (*.xlsx)|*.xlsx|" _
                           & "Hypertext Markup Language (*.htm)|*.htm|" _
                           & "Extensible Markup Language (*.xml)|*.xml")
            SvfDlg.FilterIndex = 1
            SvfDlg.OverwritePrompt = False
            If SvfDlg.ShowDialog() = DialogResult.OK Then
                ' Compared in upper case, so ".Csv" and ".csv" both match.
                Dim FilExt As String = IO.Path.GetExtension(SvfDlg.FileName).ToUpper
                Dim TmpTbl As New System.Data.DataTable
                GenDataTable.LoadGrid(TmpTbl, WrkGrd)
                TmpTbl.TableName = DwgName(ActEdt)
                Select Case FilExt
                    Case ".CSV" : GenDataTable.SaveCSV(TmpTbl, SvfDlg.FileName)
                    Case ".DBF" : GenDataTable.SaveDBF(TmpTbl, SvfDlg.FileName)
                    Case ".HTM" : GenDataTable.SaveHTML(TmpTbl, SvfDlg.FileName)
                    Case ".XML" : GenDataTable.SaveXML(TmpTbl, SvfDlg.FileName)
                    ' The XLSX writer takes a DataSet, so the table is wrapped in one with the
                    ' same drawing-based name. Both are cleared and disposed afterwards.
                    Case ".XLSX"
                        Dim TmpDst As New System.Data.DataSet
                        TmpDst.DataSetName = DwgName(ActEdt)
                        TmpDst.Tables.Add(TmpTbl)
                        GenDataTable.SaveXLSx(TmpDst, SvfDlg.FileName, True, True)
                        TmpDst.Clear() : TmpDst.Dispose()
                End Select
                TmpTbl.Clear() : TmpTbl.Dispose()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Prints the grid as fixed-width text lines through EchoString. It prints a blank line, then
    ''' the Tag underlined with dashes when it is not empty, then the header line and one line per
    ''' row. Each column is padded to its widest header or value plus two spaces, with widths
    ''' measured from each value's ToString.
    ''' </summary>
    Public Sub SendToList(ByVal WrkGrd As DataGridView)

        If ActualRows(WrkGrd) > 0 Then

            WrkGrd.Tag = IIf(WrkGrd.Tag Is Nothing, "", WrkGrd.Tag)
            Dim ColLen As New List(Of Integer)
            For Col As Integer = 0 To WrkGrd.ColumnCount - 1
                ' For example, header "Name" (4 characters) with values "Al" and "Robert" (6)
                ' gives a width of 6 + 2 = 8, so "Al" is printed followed by six spaces.
                Dim MxColLen As Integer = WrkGrd.Columns(Col).HeaderText.Length
                For Row As Integer = 0 To WrkGrd.RowCount - 1
                    If Not WrkGrd(Col, Row).Value Is Nothing Then
                        MxColLen = Math.Max(MxColLen, WrkGrd(Col, Row).Value.ToString.Length)
                    End If
                Next
                ' Each column is as wide as its header or its longest value, whichever is
                ' longer, plus 2 spaces.
                ColLen.Add(MxColLen + 2)
            Next
            EchoString(ActEdt, Nothing, True)
            ' Tag is an Object, so Length is read late-bound, and a non-zero length counts as
            ' True. The dashed line has the same length as the title.
            If WrkGrd.Tag.Length Then
                EchoString(ActEdt, WrkGrd.Tag, True)
                EchoString(ActEdt, StrDup(WrkGrd.Tag.Length, "-"), True)
            End If
            ' Print Headers
            Dim Hdr As String = ""
            For Col As Integer = 0 To WrkGrd.ColumnCount - 1
                Dim Str As String = WrkGrd.Columns(Col).HeaderText
                ' LSet pads on the right to the column width. Because the width comes from the
                ' longest value plus two, no value is cut.
                Dim Cln As String = LSet(Str, ColLen.Item(Col))
                Hdr &= Cln
            Next
            EchoString(ActEdt, Hdr, True)

            ' Print Data
            For Row As Integer = 0 To WrkGrd.RowCount - 1
                Dim Data As String = ""
                For Col As Integer = 0 To WrkGrd.ColumnCount - 1
                    If Not WrkGrd(Col, Row).Value Is Nothing Then
                        Dim Str As String = WrkGrd(Col, Row).Value.ToString
                        Dim Cln As String = LSet(Str, ColLen.Item(Col))
                        Data &= Cln
                    Else
                        ' Empty cells still take up their column's width, so the later columns
                        ' stay aligned.
                        Data &= StrDup(ColLen.Item(Col), " ")
                    End If
                Next
                EchoString(ActEdt, Data, True)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Places the grid as one MText entity in the current space at a picked point. Columns are
    ''' separated by tabs and rows by the MText paragraph code "\P", and the Tag, when set, is the
    ''' first paragraph. The owning form is hidden and disabled while the point is picked, and shown
    ''' again afterwards, also when the pick is cancelled.
    ''' </summary>
    Public Sub SendToMtext(ByVal WrkGrd As DataGridView)

        If ActualRows(WrkGrd) > 0 Then

            Dim PrnFrm As Form = Nothing
            If Not WrkGrd.Parent Is Nothing Then
                PrnFrm = WrkGrd.FindForm
                PrnFrm.Hide()
                PrnFrm.Enabled = False
            End If

            ' Save Grid to MText
            Dim ClpStr As String = ""
            ' For example, Tag "Pipes" and the two rows "A","B" and "C","D" give "Pipes\PA" &
            ' vbTab & "B\PC" & vbTab & "D". No "\P" follows the last row.
            If Not WrkGrd.Tag Is Nothing Then : ClpStr &= WrkGrd.Tag & "\P"
            End If
            For Row As Integer = 0 To ActualRows(WrkGrd) - 1
                Dim TmpStr As String = ""
                For Col As Integer = 0 To WrkGrd.ColumnCount - 1
                    TmpStr &= IIf(Col > 0, vbTab, "")
                    ' Convert.ToString turns Nothing into an empty string, so an empty cell still
                    ' keeps its tab separator.
                    TmpStr &= System.Convert.ToString(WrkGrd(Col, Row).Value)
                Next
                ClpStr &= TmpStr
                ClpStr &= IIf(Row < ActualRows(WrkGrd) - 1, "\P", "")
            Next

            Dim PPO As New PromptPointOptions(vbCrLf & "DS> Upper Left Corner:")
            Dim PPR As PromptPointResult = ActEdt.GetPoint(PPO)
            If PPR.Status = PromptStatus.OK Then
                Dim InsPnt As Point3d = PPR.Value
                Dim ActDwg As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                ' One transaction covers the insertion. The entity is appended to the current
                ' space and registered with the transaction before the commit.
                Using ActTrn As Transaction = ActDwg.TransactionManager.StartTransaction
                    Dim BlkTbl As BlockTable = DirectCast(ActDwg.BlockTableId.GetObject(OpenMode.ForWrite), BlockTable)
                    Dim BtrTbr As BlockTableRecord = DirectCast(ActTrn.GetObject(ActDwg.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    Using Txt As New MText
                        Txt.SetDatabaseDefaults(ActDwg)
                        Txt.Location = InsPnt
                        Txt.Attachment = AttachmentPoint.TopLeft
                        ' A width of 0 lets the text take its natural width. After the entity is
                        ' added, ActualWidth is read and the box is set 5% wider, so text 40 units
                        ' wide gets a 42-unit box.
                        Txt.Width = 0
                        Txt.Contents = ClpStr
                        BtrTbr.AppendEntity(Txt)
                        ActTrn.AddNewlyCreatedDBObject(Txt, True)
                        Txt.Width = Txt.ActualWidth * 1.05
                    End Using
                    ActTrn.Commit()
                End Using
            End If

            If Not WrkGrd.Parent Is Nothing Then
                PrnFrm.Enabled = True
                PrnFrm.Show()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds an AutoCAD Table in the current space from the grid, using the drawing's current
    ''' table style. The table is placed at a picked upper-left point and its ObjectId is returned.
    ''' ObjectId.Null is returned when the grid has no data rows or the pick is cancelled. The
    ''' owning form is hidden while the point is picked and shown again at the end.
    ''' </summary>
    Public Function SendToTable(ByVal WrkGrd As DataGridView) As ObjectId

        Dim RtnVal As ObjectId = ObjectId.Null
        If ActualRows(WrkGrd) > 0 Then
            WrkGrd.Tag = IIf(WrkGrd.Tag Is Nothing, "", WrkGrd.Tag)

            Dim PrnFrm As Form = Nothing
            If Not WrkGrd.Parent Is Nothing Then
                PrnFrm = WrkGrd.FindForm
                If Not PrnFrm Is Nothing Then
                    PrnFrm.Hide()
                    PrnFrm.Enabled = False
                End If
            End If
            Dim PNT As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> Pick Upper Left Corner:")
            Dim PR As PromptPointResult = ActEdt.GetPoint(PNT)
            If PR.Status = PromptStatus.OK Then
                Dim InsPnt As Point3d = PR.Value
                Dim ActDwb As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                Using ActTrn As Transaction = ActDwb.TransactionManager.StartTransaction
                    Dim BlkTbl As BlockTable = DirectCast(ActDwb.BlockTableId.GetObject(OpenMode.ForWrite), BlockTable)
                    Dim BtrTbr As BlockTableRecord = DirectCast(ActTrn.GetObject(ActDwb.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    Dim TblStl As TableStyle = DirectCast(ActTrn.GetObject(ActDwb.Tablestyle, OpenMode.ForRead), TableStyle)
                    Dim RowCnt As Integer = 0
                    ' DxlRow becomes the table's row count and RowCnt the index of its first data
                    ' row. Five data rows with title and headers shown give DxlRow 7 and RowCnt 2,
                    ' so headers go to row 1 and grid row 0 to table row 2. Headers are written
                    ' only when the style shows them and the grid's column headers are visible.
                    Dim DxlRow As Integer = IIf(WrkGrd.AllowUserToAddRows, WrkGrd.RowCount - 1, WrkGrd.RowCount)
                    Dim DxlCol As Integer = WrkGrd.ColumnCount
                    Dim TxtHgt As Double = TblStl.TextHeight(RowType.DataRow)
                    If Not TblStl.IsTitleSuppressed Then
                        DxlRow += 1
                        RowCnt += 1 ' Account for heading row created by ACad
                    End If
                    If Not TblStl.IsHeaderSuppressed And WrkGrd.ColumnHeadersVisible Then
                        DxlRow += 1
                        RowCnt += 1
                    End If
                    ' MxStrLen holds the longest text in each column, counted in characters, and
                    ' is used to size the columns at the end.
                    Dim MxStrLen(DxlCol - 1) As Integer
                    Using ActTbl As New Table
                        ActTbl.SetDatabaseDefaults(ActDwb)
                        ' A new Table starts with its own rows and columns. These calls add the
                        ' difference, so it ends with DxlRow rows and DxlCol columns.
                        ActTbl.InsertRows(1, 1, DxlRow - ActTbl.Rows.Count)
                        ActTbl.InsertColumns(1, 1, DxlCol - ActTbl.Columns.Count)
                        ActTbl.Position = InsPnt
                        If Not TblStl.IsTitleSuppressed Then
                            ActTbl.Cells(0, 0).TextString = WrkGrd.Tag.ToString
                            ActTbl.Rows(0).Height = TblStl.TextHeight(RowType.TitleRow) * 1.5
                        End If
                        If Not TblStl.IsHeaderSuppressed And WrkGrd.ColumnHeadersVisible Then
                            For Col As Integer = 0 To DxlCol - 1
                                Dim Txt As String = WrkGrd.Columns(Col).HeaderText
                                ActTbl.Cells(RowCnt - 1, Col).TextString = Txt
                                MxStrLen(Col) = Txt.Length
                            Next
                        End If
                        ' The loop covers every grid row. Cells whose value is Nothing are left
                        ' empty in the table.
                        For Row As Integer = 0 To WrkGrd.RowCount - 1
                            For Col As Integer = 0 To DxlCol - 1
                                If Not WrkGrd(Col, Row).Value Is Nothing Then
                                    Dim BakClr As System.Drawing.Color = New System.Drawing.Color
                                    Dim Txt As String = WrkGrd(Col, Row).FormattedValue.ToString
                                    ' Text of the form "<<Name>>" places the block Name in the
                                    ' cell instead of text; "<<>>" is excluded because it names no
                                    ' block. If the row's Tag holds text containing "|", its first
                                    ' two "|"-separated parts are passed with the cell to
                                    ' SupExtTable.SetBlockAttr.
                                    If Txt.StartsWith("<<") And Txt.EndsWith(">>") And Txt <> "<<>>" Then                              ' Insert a block in the cell
                                        Dim BlkNam As String = Txt.Substring(2, Txt.Length - 4)
                                        SupExtTable.SetBlock(ActTbl, RowCnt + Row, Col, BlkNam, 0)
                                        If Not WrkGrd.Rows(Row).Tag Is Nothing Then
                                            Dim TagStr As String = WrkGrd.Rows(Row).Tag
                                            If TagStr.Contains("|") Then
                                                Dim TagLst As New List(Of String)(TagStr.Split("|"c))
                                                SupExtTable.SetBlockAttr(ActTbl, RowCnt + Row, Col, TagLst.Item(0), TagLst.Item(1))
                                            End If
                                        End If
                                    Else
                                        ' Line breaks become the MText paragraph code "\P", so
                                        ' multi-line grid text stays multi-line in the cell.
                                        ' Alignment comes from the column's default style through
                                        ' Data2Acad.
                                        Txt = Txt.Replace(vbLf, "\P").Replace(vbCr, "\P")
                                        ActTbl.Cells(RowCnt + Row, Col).TextString = Txt
                                        ActTbl.Cells(RowCnt + Row, Col).Alignment = Data2Acad(WrkGrd.Columns(Col).DefaultCellStyle.Alignment)
                                        ' Black text gets colour index 7, and other colours are
                                        ' converted by SupExtColor.System2Color.
                                        If GenColor.IsBlack(WrkGrd(Col, Row).Style.ForeColor) Then
                                            ActTbl.Cells(RowCnt + Row, Col).ContentColor = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, 7)
                                        Else
                                            ActTbl.Cells(RowCnt + Row, Col).ContentColor = SupExtColor.System2Color(WrkGrd(Col, Row).Style.ForeColor)
                                        End If

                                        ' Only text cells update the column widths; block cells do
                                        ' not.
                                        MxStrLen(Col) = Math.Max(MxStrLen(Col), Txt.Length)
                                        BakClr = WrkGrd.Rows(Row).Cells(Col).Style.BackColor
                                        ' The background is set only for colours other than white
                                        ' and black, so cells with those backgrounds keep the
                                        ' table style's fill.
                                        If (Not GenColor.IsWhite(BakClr) And Not GenColor.IsBlack(BakClr)) Then
                                            ActTbl.Cells(RowCnt + Row, Col).BackgroundColor = Autodesk.AutoCAD.Colors.Color.FromRgb(BakClr.R, BakClr.G, BakClr.B)
                                        End If
                                    End If
                                End If
                            Next
                        Next
                        For Row As Integer = 0 To DxlRow - 1
                            ActTbl.Rows(Row).Height = TxtHgt * 1.2              ' 20% more than regular text
                        Next
                        For Col As Integer = 0 To DxlCol - 1
                            ' Width is the character count times 1.1 text heights, plus one text
                            ' height. With text height 2.5 and 10 characters, that is 10 × 2.75 +
                            ' 2.5 = 30 drawing units.
                            ActTbl.Columns(Col).Width = (MxStrLen(Col) * (TxtHgt * 1.1)) + TxtHgt      ' One extra row for each sort flag
                        Next
                        ' GenerateLayout runs before the table is added to the space and the
                        ' transaction commits. The ObjectId is read after AppendEntity has given
                        ' the table one.
                        ActTbl.GenerateLayout()
                        BtrTbr.AppendEntity(ActTbl)
                        ActTrn.AddNewlyCreatedDBObject(ActTbl, True)
                        RtnVal = ActTbl.ObjectId
                        ActTrn.Commit()
                    End Using
                End Using
                ' Redraw is called after the commit so the new table is shown.
                SupExtEditor.Redraw(ActEdt, Nothing, 1)
            End If
            ' Restore Grid
            If Not WrkGrd.Parent Is Nothing Then
                PrnFrm = WrkGrd.FindForm
                If Not PrnFrm Is Nothing Then
                    PrnFrm.Enabled = True
                    PrnFrm.Show()
                End If
            End If
        End If
        Return RtnVal

    End Function

    ''' <summary>
    ''' Word-processor version of SendToExcel with the same structure. It attaches to a running
    ''' instance or starts a visible one with a new document. Then it either builds a native table
    ''' cell by cell (HiQual) or pastes the SendToClipboard copy at the collapsed selection. On
    ''' Error Resume Next covers the rest of the method, so any failing statement is skipped.
    ''' </summary>
    Public Sub SendToWord(ByVal WrkGrd As DataGridView, Optional HiQual As Boolean = False)

        If ActualRows(WrkGrd) > 0 Then

            WrkGrd.Tag = IIf(WrkGrd.Tag Is Nothing, "", WrkGrd.Tag)
            Dim BlnBosCre As Boolean = False

            On Error Resume Next              ' Late Binding
            Dim ExtAPP As Object = GetObject(, "Word.Application")

            If Err.Number = 0 Then
                BlnBosCre = True
            Else
                ExtAPP = CreateObject("Word.Application")
                ExtAPP.Application.Visible = True
                ExtAPP.Documents.Add()
                BlnBosCre = True
            End If

            Err.Clear()

            If BlnBosCre Then
                If HiQual Then
                    ' Only visible columns get table columns, so ColIdx, not the grid column
                    ' index, picks the target cell.
                    Dim ColCntVis As Integer = 0
                    For Col = 0 To WrkGrd.ColumnCount - 1
                        If WrkGrd.Columns(Col).Visible Then : ColCntVis += 1
                        End If
                    Next

                    ' One table row per grid row plus one for the headers. With the placeholder
                    ' on, RowCount already includes one extra row, so 4 data rows and the
                    ' placeholder give 5. Without it, 4 data rows give 4 + 1 = 5.
                    Dim RowCnt As Integer = IIf(WrkGrd.AllowUserToAddRows, WrkGrd.RowCount, WrkGrd.RowCount + 1)
                    Dim DocSel = ExtAPP.Selection.Range
                    ' The table is created at the current selection. Its cells are addressed from
                    ' 1, so header cells are in row 1 and each written grid row goes to RowIdx +
                    ' 1.
                    Dim DocTbl = ExtAPP.ActiveDocument.Tables.Add(DocSel, RowCnt, ColCntVis, , 1)
                    ' Add the Borders
                    With DocTbl.Borders
                        .InsideLineStyle = 1
                        .OutsideLineStyle = 1
                    End With

                    Dim FntNam As String = WrkGrd.DefaultCellStyle.Font.Name
                    Dim FntSiz As Integer = CInt(WrkGrd.DefaultCellStyle.Font.Size)

                    ' LOAD COLUMN HEADERS
                    Dim RowIdx As Integer = 0
                    Dim ColIdx As Integer = 0
                    For Col As Integer = 0 To WrkGrd.ColumnCount - 1
                        If WrkGrd.Columns(Col).Visible Then
                            DocTbl.Cell(1, ColIdx + 1).Range.Text = WrkGrd.Columns(Col).HeaderText
                            DocTbl.Cell(1, ColIdx + 1).Range.Font.Name = FntNam
                            DocTbl.Cell(1, ColIdx + 1).Range.Font.Size = FntSiz
                            DocTbl.Cell(1, ColIdx + 1).Range.Font.Bold = True
                            ColIdx += 1
                        End If
                    Next
                    RowIdx += 1

                    ' LOAD COLUMN DATA
                    SupExtEditor.ProgressInit(ActEdt, "Processing: ", RowCnt)
                    For Row As Integer = 0 To RowCnt - 1
                        If WrkGrd.Rows(Row).Visible Then
                            ColIdx = 0
                            For Col As Integer = 0 To WrkGrd.ColumnCount - 1
                                If WrkGrd.Columns(Col).Visible Then
                                    DocTbl.Cell(RowIdx + 1, ColIdx + 1).Range.Font.Name = FntNam
                                    DocTbl.Cell(RowIdx + 1, ColIdx + 1).Range.Font.Size = FntSiz

                                    If Not WrkGrd.Columns(Col).CellType Is GetType(DataGridViewImageCell) Then
                                        ' TEXT COLOR
                                        With WrkGrd(Col, Row).Style
                                            ' Pure black is skipped, so those cells keep the
                                            ' document's default text colour.
                                            If Not (.ForeColor.R = 0 AndAlso .ForeColor.G = 0 AndAlso .ForeColor.B = 0) Then
                                                DocTbl.Cell(RowIdx + 1, ColIdx + 1).Range.Font.Color = RGB(.ForeColor.R, .ForeColor.G, .ForeColor.B)
                                            End If
                                        End With

                                        If Not WrkGrd.Columns(Col).DefaultCellStyle.Font Is Nothing Then
                                            If Not WrkGrd.Columns(Col).DefaultCellStyle.Font.Name = FntNam Then
                                                DocTbl.Cell(RowIdx + 1, ColIdx + 1).Range.Font.Name = WrkGrd.Columns(Col).DefaultCellStyle.Font.Name
                                            End If
                                        End If
                                    End If

                                    If WrkGrd.Columns(Col).CellType Is GetType(DataGridViewCheckBoxCell) Then
                                        DocTbl.Cell(RowIdx + 1, ColIdx + 1).Range.Font.Name = "Wingdings"
                                        If WrkGrd(Col, Row).Value = True Then
                                            DocTbl.Cell(RowIdx + 1, ColIdx + 1).Range.Text = "ý"
                                        Else
                                            DocTbl.Cell(RowIdx + 1, ColIdx + 1).Range.Text = "¨"
                                        End If
                                    Else
                                        ' Images are saved to a temporary bitmap file, inserted
                                        ' inline into the cell's range, and the file is then
                                        ' deleted. SendToExcel uses the same temporary file name.
                                        If WrkGrd.Columns(Col).CellType Is GetType(DataGridViewImageCell) Then
                                            Dim TmpBmp As Bitmap = DirectCast(WrkGrd(Col, Row).Value, Bitmap)
                                            Dim TmpFil As String = IO.Path.GetTempPath & "tempfile.bmp"
                                            TmpBmp.Save(TmpFil)
                                            Dim DocRng = DocTbl.Cell(RowIdx + 1, ColIdx + 1).Range
                                            ExtAPP.ActiveDocument.InlineShapes.AddPicture(TmpFil, False, True, DocRng)

                                            ' Delete the temporary file.
                                            IO.File.Delete(TmpFil)
                                        Else
                                            DocTbl.Cell(RowIdx + 1, ColIdx + 1).Range.Text = WrkGrd(Col, Row).FormattedValue.ToString.Trim
                                        End If
                                    End If

                                    ColIdx += 1
                                End If
                            Next
                            RowIdx += 1
                        End If
                        SupExtEditor.ProgressBump(ActEdt)
                        ' DoEvents after each row lets pending messages, such as progress
                        ' repaints, be handled during long exports.
                        GenSystem.DoEvents()
                    Next

                    ' AutoFit sizes the table columns to their contents once all the text is in.
                    DocTbl.Columns.AutoFit()

                    SupExtEditor.ProgressStop(ActEdt)
                Else
                    ' Quick mode: the selection's font is set to the grid's font, and the
                    ' clipboard copy is pasted after the selection is collapsed.
                    SendToClipboard(WrkGrd)
                    ExtAPP.Selection.Font.Name = WrkGrd.Font.Name
                    ExtAPP.Selection.Font.Size = WrkGrd.Font.Size
                    ExtAPP.Selection.Collapse(Direction:=1)
                    ExtAPP.Selection.Paste()
                End If
            End If
            ExtAPP = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Sorts data rows by the column at ColInd using ValueSorter, which compares the cell objects
    ''' rather than their display text. "A" sorts ascending, "D" descending, and any other string
    ''' leaves the order unchanged. A grid with fewer than two data rows is not sorted. Sorting with
    ''' a comparer needs an unbound grid, so it cannot follow GridFromXML.
    ''' </summary>
    Public Sub Sort(ByVal WrkGrd As DataGridView, ByVal ColInd As Integer, Optional ByVal SrtDir As String = "A")

        If ActualRows(WrkGrd) > 1 Then
            If SrtDir = "A" Then
                WrkGrd.Sort(New ValueSorter(ColInd, 1))
            ElseIf SrtDir = "D" Then
                WrkGrd.Sort(New ValueSorter(ColInd, -1))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Orders rows by the values of one column (empty cells last), as the grid's own column sort does on Windows; Mono's
    ''' parses the formatted text of numbers instead and fails on formats such as stations ("0+00.00").
    ''' </summary>
    Private Class ValueSorter
        Implements System.Collections.IComparer
        ''' <summary>
        ''' The column index to compare and the direction sign, 1 for ascending and -1 for
        ''' descending, which multiplies every result.
        ''' </summary>
        Private ReadOnly ColInd As Integer, SrtSgn As Integer
        Public Sub New(ByVal Ind As Integer, ByVal Sgn As Integer)
            ColInd = Ind : SrtSgn = Sgn
        End Sub
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim One As Object = CType(x, DataGridViewRow).Cells(ColInd).Value, Two As Object = CType(y, DataGridViewRow).Cells(ColInd).Value
            ' An empty cell orders after a filled one. With One empty and Two holding 5,
            ' True.CompareTo(False) is 1, so One sorts later when ascending, and the sign -1 puts
            ' it first when descending. Two empty cells compare equal.
            If One Is Nothing OrElse Two Is Nothing Then Return SrtSgn * ((One Is Nothing).CompareTo(Two Is Nothing))
            ' Comparer.Default uses the values' IComparable, so numbers compare numerically and
            ' strings by the current culture. Both values must be comparable with each other,
            ' otherwise an ArgumentException is raised.
            Return SrtSgn * System.Collections.Comparer.Default.Compare(One, Two)
        End Function
    End Class

    ''' <summary>
    ''' Sorts by column name with the grid's built-in column sort and the column's own value
    ''' comparison. It follows the same "A"/"D" and two-row rules as the index overload.
    ''' </summary>
    Public Sub Sort(ByVal WrkGrd As DataGridView, ByVal ColNam As String, Optional ByVal SrtDir As String = "A")

        If ActualRows(WrkGrd) > 1 Then
            If SrtDir = "A" Then
                WrkGrd.Sort(WrkGrd.Columns(ColNam), System.ComponentModel.ListSortDirection.Ascending)
            ElseIf SrtDir = "D" Then
                WrkGrd.Sort(WrkGrd.Columns(ColNam), System.ComponentModel.ListSortDirection.Descending)
            End If
        End If

    End Sub

#Region "PRIVATE FUNCTIONS"

    ''' <summary>
    ''' Loads a comma-separated file into the grid, replacing all its columns and rows. Lines are
    ''' split on CR after a final CRLF is removed, and fields are split on every comma without quote
    ''' handling, so a quoted field containing a comma spans two cells. Columns get DateTimeKey
    ''' names and blank headers, and their count is the longest line's field count. Returns True
    ''' when the load completes; read errors are not caught and reach the caller.
    ''' </summary>
    Private Function CSVToGrid(ByVal WrkGrd As DataGridView, ByVal FilNam As String) As Boolean

        Dim Success As Boolean = False
        Using SR As New System.IO.StreamReader(FilNam)
            ' DETERMINE MAXIMUM NUMBER OF COLUMNS
            Dim ColCnt As Integer = 0
            Dim RawFil As String = SR.ReadToEnd
            SR.Close()
            If RawFil.EndsWith(vbCrLf) Then : RawFil = RawFil.Substring(0, RawFil.Length - 2) : End If
            Dim RowArr() As String = RawFil.Split(New Char() {vbCr})
            Dim RowDim As Integer = RowArr.Length
            For Row As Integer = 0 To RowDim - 1
                Dim ColArr() As String = RowArr(Row).Split(New Char() {","c})
                ColCnt = Math.Max(ColCnt, ColArr.Length)
            Next

            WrkGrd.SuspendLayout()
            WrkGrd.Columns.Clear()
            WrkGrd.Rows.Clear()

            For Col = 1 To ColCnt
                WrkGrd.Columns.Add(GenDateTime.DateTimeKey(Nothing), "")
            Next
            ' One row per line. Split always returns at least one element, so the count passed to
            ' Rows.Add is at least one. The Trim below also removes the LF that each line after
            ' the first starts with after the CR split.
            WrkGrd.Rows.Add(RowDim)
            For Row As Integer = 0 To RowDim - 1
                Dim ColArr() As String = RowArr(Row).Split(New Char() {","c})
                For Col As Integer = 0 To ColArr.Length - 1
                    WrkGrd(Col, Row).Value = ColArr(Col).Trim
                Next
            Next
            WrkGrd.ResumeLayout()
            WrkGrd.Refresh()

            Success = True
        End Using

        Return Success

    End Function

    ''' <summary>
    ''' Maps a grid alignment to the matching AutoCAD cell alignment for SendToTable. NotSet and any
    ''' other value fall back to MiddleLeft, the initial value of TarAli.
    ''' </summary>
    Private Function Data2Acad(ByVal CelAli As DataGridViewContentAlignment) As CellAlignment
        ' Alignment Constants:
        ' CellAlignment.BottomCenter    8       Column Aligned; Text fit centered horizontally at the bottom of the cell
        ' CellAlignment.BottomLeft      7       Column Aligned; Text fit left-justified horizontally at the bottom of the cell
        ' CellAlignment.BottomRight     9       Column Aligned; Text fit right-justified horizontally at the bottom of the cell
        ' CellAlignment.MiddleCenter    5       Column Aligned; Text centered horizontally and vertically
        ' CellAlignment.MiddleLeft      4       Column Aligned (default); Text fit left-justified horizontally, centered vertically
        ' CellAlignment.MiddleRight     6       Column Aligned; Text fit right-justified horizontally, centered vertically
        ' CellAlignment.TopCenter       2       Column Aligned; Text fit centered horizontally at the top of the cell
        ' CellAlignment.TopLeft         1       Column Aligned; Text fit left-justified horizontally at the top of the cell
        ' CellAlignment.TopRight        3       Column Aligned; Text fit right-justified horizontally at the top of the cell
        Dim TarAli As CellAlignment = CellAlignment.MiddleLeft
        Select Case CelAli
            Case DataGridViewContentAlignment.BottomCenter : TarAli = CellAlignment.BottomCenter       ' = 8
            Case DataGridViewContentAlignment.BottomLeft : TarAli = CellAlignment.BottomLeft           ' = 7
            Case DataGridViewContentAlignment.BottomRight : TarAli = CellAlignment.BottomRight         ' = 9
            Case DataGridViewContentAlignment.MiddleCenter : TarAli = CellAlignment.MiddleCenter       ' = 5
            Case DataGridViewContentAlignment.MiddleLeft : TarAli = CellAlignment.MiddleLeft           ' = 4
            Case DataGridViewContentAlignment.MiddleRight : TarAli = CellAlignment.MiddleRight         ' = 6
            Case DataGridViewContentAlignment.TopCenter : TarAli = CellAlignment.TopCenter             ' = 2
            Case DataGridViewContentAlignment.TopLeft : TarAli = CellAlignment.TopLeft                 ' = 1
            Case DataGridViewContentAlignment.TopRight : TarAli = CellAlignment.TopRight               ' = 3
        End Select
        Return TarAli
    End Function

    ''' <summary>
    ''' Returns an HTML table for the grid's visible columns and visible data rows. Font name and
    ''' size default to the grid's default cell style. GrdLin, when not given, turns on borders
    ''' unless the grid's cell border style is None. Column headers form a grey first row when
    ''' visible, and a row-header column is added when row headers are visible.
    ''' </summary>
    Public Function GridToHtml(ByVal WrkGrd As DataGridView, Optional ByVal FntNam As String = "",
        Optional ByVal FntSiz As Integer = 0, Optional ByVal GrdLin As Object = Nothing) As String

        If FntNam = "" Then : FntNam = WrkGrd.DefaultCellStyle.Font.Name
        End If
        ' CInt rounds a fractional point size to a whole number, so 8.25 is written as 8pt.
        If FntSiz = 0 Then : FntSiz = CInt(WrkGrd.DefaultCellStyle.Font.Size)
        End If
        ' GrdLin is an Object so that Nothing can mean "not given". The later comparison GrdLin =
        ' True is evaluated late-bound.
        If GrdLin Is Nothing Then : GrdLin = IIf(WrkGrd.CellBorderStyle = DataGridViewCellBorderStyle.None, False, True)
        End If

        Dim SB As New System.Text.StringBuilder
        SB.AppendLine("<table style='font-family: " & FntNam & "; font-size: " & FntSiz.ToString _
                      & "pt; border-collapse: collapse' border='" & IIf(GrdLin = True, "1", "0") _
                      & "' bordercolor='#000000' cellpadding='2'>")

        If WrkGrd.ColumnHeadersVisible Then
            SB.AppendLine("<tr>")
            ' Save column headers
            If WrkGrd.RowHeadersVisible Then : SB.AppendLine("<td>&nbsp;</td>")
            End If
            For Col = 0 To WrkGrd.ColumnCount - 1
                If WrkGrd.Columns(Col).Visible Then
                    SB.AppendLine("<td bgcolor='#E0E0E0' align='center' valign='middle'><b>" _
                                  & "&nbsp;" & WrkGrd.Columns(Col).HeaderText & "&nbsp;</b></td>")
                End If
            Next
            SB.AppendLine("</tr>")
        End If

        For Row As Integer = 0 To ActualRows(WrkGrd) - 1
            If WrkGrd.Rows(Row).Visible Then
                SB.AppendLine("<tr>")
                If WrkGrd.RowHeadersVisible Then
                    Dim Txt As String = WrkGrd.Rows(Row).HeaderCell.FormattedValue
                    ' An empty row header is written as a non-breaking space instead of an empty
                    ' cell.
                    Txt = IIf(Txt.Length = 0, "&nbsp;", Txt)
                    SB.AppendLine("<td align='right' valign='middle'>" & Txt & "</td>")
                End If
                For Col As Integer = 0 To WrkGrd.ColumnCount - 1
                    If WrkGrd.Columns(Col).Visible Then
                        Dim ColAli As String = ""
                        Dim ColFrc As String = ""
                        Dim ColSta As String = ""
                        Dim ColEnd As String = ""
                        If Not WrkGrd.Columns(Col).CellType Is GetType(DataGridViewImageCell) Then
                            Dim ColCol As String = ""
                            Dim ColFnt As String = ""
                            '
                            With WrkGrd(Col, Row).Style
                                ' Pure black is left out so the page's default colour applies.
                                ' Other colours become a six-digit hex colour attribute.
                                If Not (.ForeColor.R = 0 AndAlso .ForeColor.G = 0 AndAlso .ForeColor.B = 0) Then
                                    ColCol = "color='#" & GenColor.ToHexSix(.ForeColor) & "'"
                                End If
                            End With
                            If Not WrkGrd.Columns(Col).DefaultCellStyle.Font Is Nothing Then
                                If Not WrkGrd.Columns(Col).DefaultCellStyle.Font.Name = FntNam Then
                                    ColFnt = "face='" & WrkGrd.Columns(Col).DefaultCellStyle.Font.Name & "'"
                                End If
                            End If
                            ' The three branches build a font tag with colour, face or both. When
                            ' neither is set, ColSta and ColEnd stay empty and no font tag is
                            ' written.
                            If GenStrings.IsValid(ColCol) AndAlso GenStrings.IsValid(ColFnt) Then
                                ColSta = "<font " & ColCol & " " & ColFnt & ">"
                                ColEnd = "</font>"
                            ElseIf GenStrings.IsValid(ColCol) AndAlso ColFnt.Length = 0 Then
                                ColSta = "<font " & ColCol & ">"
                                ColEnd = "</font>"
                            ElseIf ColCol.Length = 0 AndAlso GenStrings.IsValid(ColFnt) Then
                                ColSta = "<font " & ColFnt & ">"
                                ColEnd = "</font>"
                            End If
                        End If
                        ' Alignment comes from the column's default style, and NotSet is written
                        ' as left and middle.
                        Select Case WrkGrd.Columns(Col).DefaultCellStyle.Alignment
                            Case DataGridViewContentAlignment.NotSet : ColAli = "align='left' valign='middle'"
                            Case DataGridViewContentAlignment.BottomCenter : ColAli = "align='center' valign='bottom'"
                            Case DataGridViewContentAlignment.BottomLeft : ColAli = "align='left' valign='bottom'"
                            Case DataGridViewContentAlignment.BottomRight : ColAli = "align='right' valign='bottom'"
                            Case DataGridViewContentAlignment.MiddleCenter : ColAli = "align='center' valign='middle'"
                            Case DataGridViewContentAlignment.MiddleLeft : ColAli = "align='left' valign='middle'"
                            Case DataGridViewContentAlignment.MiddleRight : ColAli = "align='right' valign='middle'"
                            Case DataGridViewContentAlignment.TopCenter : ColAli = "align='center' valign='top'"
                            Case DataGridViewContentAlignment.TopLeft : ColAli = "align='left' valign='top'"
                            Case DataGridViewContentAlignment.TopRight : ColAli = "align='right' valign='top'"
                        End Select
                        If WrkGrd.Columns(Col).CellType Is GetType(DataGridViewCheckBoxCell) Then
                            ' Checked boxes are written as a fixed HTML character entity, and
                            ' unchecked ones as a non-breaking space.
                            ColFrc = "<td " & ColAli & ">" & ColSta & IIf(WrkGrd(Col, Row).Value = True, "&#8730;", "&nbsp") & ColEnd & "</td>"
                        ElseIf WrkGrd.Columns(Col).CellType Is GetType(DataGridViewImageCell) Then
                            Dim TmpBmp As Bitmap = DirectCast(WrkGrd(Col, Row).Value, Bitmap)
                            ' Pixels that are exactly ARGB (0,0,0,0) are set to Color.Transparent
                            ' before encoding. The Bitmap object taken from the cell is changed in
                            ' place.
                            For Hgt = 0 To TmpBmp.Height - 1
                                For Wid = 0 To TmpBmp.Width - 1
                                    If TmpBmp.GetPixel(Wid, Hgt) = System.Drawing.Color.FromArgb(0, 0, 0, 0) Then
                                        TmpBmp.SetPixel(Wid, Hgt, System.Drawing.Color.Transparent)
                                    End If
                                Next
                            Next
                            ColFrc = "<td " & ColAli & "><img border='0' src='data:image/bmp;base64," & GenImage.ToBase64(TmpBmp) & "'></td>"
                        Else

                            Dim TmpStr As String = WrkGrd(Col, Row).FormattedValue.ToString.Trim
                            ' HtmlEncode escapes markup characters in the cell text. Line breaks
                            ' are turned into <br> afterwards, so those tags are not escaped.
                            TmpStr = System.Net.WebUtility.HtmlEncode(TmpStr)
                            TmpStr = TmpStr.Replace(vbLf, "<br>").Replace(vbCr, "<br>")
                            ColFrc = "<td " & ColAli & ">" & ColSta & TmpStr & ColEnd & "</td>"
                        End If
                        SB.AppendLine(ColFrc)
                    End If
                Next
                SB.AppendLine("</tr>")
            End If
        Next
        SB.AppendLine("</table>")

        Return SB.ToString

    End Function

#End Region

End Module
