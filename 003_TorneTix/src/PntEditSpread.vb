' Lets the user review and batch-edit, in a grid, the points returned by Points.GetAll, then
' applies the result to the drawing. Load fills WrkGrd through Points.FillGrid with change
' tracking switched off. After that, CellValueChanged paints each edited cell red, and TbrDel
' toggles a pink background that marks rows for deletion. The action list and CmdBeg change only
' cell values in selected rows. Accept reads the colours back: it erases the Tag object IDs of
' pink rows, rebuilds new or red-marked rows as SurveyPoint objects and hands them to Points.Add,
' all inside one transaction.
Imports System.IO

Imports DotNetSupp
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Class PntEditSpread

    ''' <summary>
    ''' While this is False, CellValueChanged leaves the font colour alone. Load clears it during
    ''' Points.FillGrid so the loaded values are not counted as edits, then sets it back.
    ''' </summary>
    Private PrcChg As Boolean = True            'Process Change in Value'
    ''' <summary>
    ''' Accept treats a row whose first cell has this background as new and saves it even when none
    ''' of its cells are red.
    ''' </summary>
    Private BakNew As Color = Color.WhiteSmoke
    ''' <summary>
    ''' Font colour of any cell edited after load. One such cell in a row is enough for Accept to
    ''' save that row.
    ''' </summary>
    Private ForChg As Color = Color.Red
    ''' <summary>
    ''' Background that TbrDel paints across a whole row. Accept tests only the first cell for it.
    ''' </summary>
    Private BakDel As Color = Color.LightPink
    ''' <summary>
    ''' Column indices used to read and write cells. Accept, TbrSav and the batch actions all depend
    ''' on this column order.
    ''' </summary>
    Private PntCol As Integer = 0
    Private NorCol As Integer = 1
    Private EasCol As Integer = 2
    Private ElvCol As Integer = 3
    Private DesCol As Integer = 4
    ''' <summary>
    ''' Key passed to ShowHelp by the help button.
    ''' </summary>
    Private ObjKey As String = "PntEdtSpr"

    '--------------------------------------------------------------------------------------------
    '   Process User Action
    '--------------------------------------------------------------------------------------------

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        Dim ObjIdsDlt As New List(Of ObjectId)
        Dim NewPnts As New List(Of SurveyPoint)

        Call EchoString(ActEdt, "DS> Applying Additions, Changes and Deletions ... ", False)
        Call DoEvents()

        ' Commit is reached only after both the erasure and the addition calls have returned.
        Using Tran As Transaction = ActDbs.TransactionManager.StartTransaction

            For N = 0 To WrkGrd.RowCount - 1
                Dim CrtPnt As Boolean = False
                '
                '   Add Deletion Point Object IDs To List
                If WrkGrd.Item(0, N).Style.BackColor = BakDel Then
                    ObjIdsDlt.Add(WrkGrd.Rows(N).Tag)
                    '
                    '   Add Rows Not Marked For Deletion
                ElseIf WrkGrd.Item(0, N).Style.BackColor = BakNew Then
                    CrtPnt = True
                Else
                    ' An existing row is saved only if it has an edited cell; the first red font
                    ' found ends the scan.
                    For I = 0 To WrkGrd.ColumnCount - 1
                        If WrkGrd.Item(I, N).Style.ForeColor = ForChg Then
                            CrtPnt = True
                            Exit For
                        End If
                    Next
                    '
                End If
                If CrtPnt Then
                    Dim CrtSvp As New SurveyPoint
                    With CrtSvp
                        ' The whole row is rebuilt from all five columns, not just the edited
                        ' ones. The row's Tag supplies the ObjectId that links the point to its
                        ' drawing object.
                        .Point = WrkGrd.Item(PntCol, N).Value
                        .Northing = WrkGrd.Item(NorCol, N).Value
                        .Easting = WrkGrd.Item(EasCol, N).Value
                        .Elevation = WrkGrd.Item(ElvCol, N).Value
                        .RawDescription = WrkGrd.Item(DesCol, N).Value
                        .ObjectId = WrkGrd.Rows(N).Tag
                    End With
                    NewPnts.Add(CrtSvp)
                End If
            Next

            ' Deletions run before additions, and each runs only when its list is non-empty.
            If ObjIdsDlt.Count > 0 Then
                ObjectErase(ActDbs, ObjIdsDlt)
            End If

            If NewPnts.Count > 0 Then
                Call Points.Add(NewPnts, False, "")
            End If

            Tran.Commit()
        End Using

        Call EchoString(ActEdt, "DS> Applying Additions, Changes and Deletions ... Done.", True)
        Call DoEvents()

        Me.Close()
    End Sub

    ''' <summary>
    ''' Relabels and enables the two input boxes to suit the chosen action; "Select Number Range"
    ''' and "Clear Number Range" both match the EndsWith Range test and get Begin and End. Actions
    ''' that need no input, such as the case changes, Invert Elevations or Swap North/East, fall to
    ''' the Else branch. That branch disables both boxes and clears their text, while the other
    ''' branches keep whatever was typed.
    ''' </summary>
    Private Sub ActLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ActLst.SelectedIndexChanged

        If ActLst.Text.StartsWith("Add to") Then
            LabOne.Enabled = True
            ValOne.Enabled = True
            LabOne.Text = "Value:"
            LabTwo.Enabled = False
            ValTwo.Enabled = False
            LabTwo.Text = "Value:"
        ElseIf ActLst.Text.EndsWith("Set String") Then
            LabOne.Enabled = True
            ValOne.Enabled = True
            LabOne.Text = "Value:"
            LabTwo.Enabled = False
            ValTwo.Enabled = False
            LabTwo.Text = "Value:"
        ElseIf ActLst.Text.EndsWith("Range") Then
            LabOne.Enabled = True
            ValOne.Enabled = True
            LabOne.Text = "Begin:"
            LabTwo.Enabled = True
            ValTwo.Enabled = True
            LabTwo.Text = "End:"
        ElseIf ActLst.Text = "Desc Prefix/Suffix" Then
            LabOne.Enabled = True
            ValOne.Enabled = True
            LabOne.Text = "Prefix:"
            LabTwo.Enabled = True
            ValTwo.Enabled = True
            LabTwo.Text = "Suffix:"
        ElseIf ActLst.Text = "Desc Replace" Then
            LabOne.Enabled = True
            ValOne.Enabled = True
            LabOne.Text = "Find:"
            LabTwo.Enabled = True
            ValTwo.Enabled = True
            LabTwo.Text = "Replace:"
        ElseIf ActLst.Text = "Desc Remove" Then
            LabOne.Enabled = True
            ValOne.Enabled = True
            LabOne.Text = "Begin:"
            LabTwo.Enabled = True
            ValTwo.Enabled = True
            LabTwo.Text = "Count:"
        ElseIf ActLst.Text = "Point Prefix/Suffix" Then
            LabOne.Enabled = True
            ValOne.Enabled = True
            LabOne.Text = "Prefix:"
            LabTwo.Enabled = True
            ValTwo.Enabled = True
            LabTwo.Text = "Suffix:"
        ElseIf ActLst.Text.StartsWith("Scale") Then
            LabOne.Enabled = True
            ValOne.Enabled = True
            LabOne.Text = "Value:"
            LabTwo.Enabled = False
            ValTwo.Enabled = False
            LabTwo.Text = "Value:"
        Else
            LabOne.Enabled = False
            ValOne.Enabled = False
            ValOne.Text = ""
            LabTwo.Enabled = False
            ValTwo.Enabled = False
            ValTwo.Text = ""
        End If

    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    Private Sub CmdBeg_Click(sender As Object, e As EventArgs) Handles CmdBeg.Click

        ' True for Select Number Range and False for Clear Number Range. The rows in range take
        ' this value.
        Dim CtlSel As Boolean = ActLst.Text.StartsWith("Select")

        ' Every action here changes grid cells only, and nothing reaches the drawing until Accept.
        ' Each changed cell fires CellValueChanged and turns red, which is how Accept later finds
        ' these rows.
        Select Case ActLst.Text

            Case "Add to Point"
                ' For each selected row with a numeric point, the input is added to the point
                ' number, so point 100 plus 5 becomes 105. The number is applied only when no
                ' other row already holds it; otherwise a message is echoed and the cell is left
                ' unchanged.
                If GenStrings.IsValid(ValOne.Text) Then
                    If IsNumeric(ValOne.Text) Then
                        For J = 0 To WrkGrd.RowCount - 1
                            If WrkGrd.Rows(J).Selected AndAlso IsNumeric(WrkGrd.Item(PntCol, J).Value) Then
                                Dim PntVal As Integer = CInt(WrkGrd.Item(PntCol, J).Value)
                                Dim AddVal As Integer = PntVal + GenStrings.ToInteger(ValOne.Text)
                                Dim PntUse As Boolean = False
                                ' The clash test reads the current values in row order. For
                                ' example, with rows 1 and 2 selected and an input of 1, row 1
                                ' would become 2 while row 2 still holds 2, so it is skipped; row
                                ' 2 then becomes 3.
                                For I = 0 To WrkGrd.RowCount - 1
                                    If I <> J AndAlso IsNumeric(WrkGrd.Item(PntCol, I).Value) Then
                                        Dim IntVal As Integer = CInt(WrkGrd.Item(PntCol, I).Value)
                                        If AddVal.Equals(IntVal) Then
                                            PntUse = True
                                            Exit For
                                        End If
                                    End If
                                Next
                                If PntUse = False Then
                                    WrkGrd.Item(PntCol, J).Value = AddVal
                                Else
                                    Call EchoString(ActEdt, "DS> Can't Assign Number (" & AddVal & "), Already Exists", True)
                                End If
                            End If
                        Next
                    Else
                        MsgBox("Input Value Error")
                    End If
                End If

            Case "Add to Northing", "Add to Easting", "Add to Elevation"
                If GenStrings.IsValid(ValOne.Text) Then
                    If IsNumeric(ValOne.Text) Then
                        Dim AddCol As Integer = 0
                        ' The string SplitLast returns picks the target column. If none of the
                        ' three cases matches, AddCol stays 0, the point column.
                        Select Case SplitLast(ActLst.Text, "")
                            Case "Northing"
                                AddCol = NorCol
                            Case "Easting"
                                AddCol = EasCol
                            Case "Elevation"
                                AddCol = ElvCol
                        End Select
                        For J = 0 To WrkGrd.RowCount - 1
                            ' Selection here is tested on each row's first cell rather than on the
                            ' row.
                            If WrkGrd.Item(0, J).Selected Then
                                ' The addition is numeric, so 1000.5 with an input of 2.5 becomes
                                ' 1003.
                                WrkGrd.Item(AddCol, J).Value = WrkGrd.Item(AddCol, J).Value + ToDouble(ValOne.Text)
                            End If
                        Next
                    Else
                        MsgBox("Input Value Error")
                    End If
                End If

            Case "Delete Selected"
                ' Reuses the toolbar toggle, so running this on rows already marked pink unmarks
                ' them.
                TbrDel.PerformClick()

            Case "Desc Prefix/Suffix"
                If GenStrings.IsValid(ValOne.Text) Then
                    For N = 0 To WrkGrd.RowCount - 1
                        If WrkGrd.Rows(N).Selected Then
                            Dim CrtVal As String = WrkGrd.Item(DesCol, N).Value
                            ' ValOne is the prefix and ValTwo the suffix. Only ValOne must be
                            ' valid, and an empty suffix adds nothing.
                            WrkGrd.Item(DesCol, N).Value = ValOne.Text & CrtVal & ValTwo.Text
                        End If
                    Next
                End If

            Case "Desc Replace"
                If GenStrings.IsValid(ValOne.Text) Then
                    For N = 0 To WrkGrd.RowCount - 1
                        If WrkGrd.Rows(N).Selected Then
                            ' Both the test and Strings.Replace ignore case through
                            ' CompareMethod.Text. Start 1 with Count -1 replaces every occurrence,
                            ' so "ab" with Find "B" and Replace "x" gives "ax".
                            If WrkGrd.Item(DesCol, N).Value.ToString.ToUpper.Contains(ValOne.Text.ToUpper) Then
                                WrkGrd.Item(DesCol, N).Value = Strings.Replace(WrkGrd.Item(DesCol, N).Value.ToString, ValOne.Text, ValTwo.Text, 1, -1, CompareMethod.Text)
                            End If
                        End If
                    Next
                End If

            Case "Desc Remove"
                If GenStrings.IsValid(ValOne.Text) AndAlso GenStrings.IsValid(ValTwo.Text) Then
                    For N = 0 To WrkGrd.RowCount - 1
                        If WrkGrd.Rows(N).Selected Then
                            ' Begin is 1-based, and the cell keeps the Count characters starting
                            ' there. For example, "ABCDEFG" with Begin 2 and Count 3 passes 7 >= 5
                            ' and becomes "BCD". Descriptions shorter than Begin plus Count are
                            ' left as they are.
                            If WrkGrd.Item(DesCol, N).Value.ToString.Length >= (GenStrings.ToInteger(ValOne.Text) + GenStrings.ToInteger(ValTwo.Text)) Then
                                WrkGrd.Item(DesCol, N).Value = WrkGrd.Item(DesCol, N).Value.ToString.Substring(GenStrings.ToInteger(ValOne.Text) - 1, GenStrings.ToInteger(ValTwo.Text))
                            End If
                        End If
                    Next
                End If

            Case "Desc Set String"
                If GenStrings.IsValid(ValOne.Text) Then
                    For N = 0 To WrkGrd.RowCount - 1
                        If WrkGrd.Rows(N).Selected Then
                            WrkGrd.Item(DesCol, N).Value = ValOne.Text
                        End If
                    Next
                End If

            Case "Desc Upper Case", "Desc Lower Case", "Desc Sentence Case", "Desc Title Case"
                For N = 0 To WrkGrd.RowCount - 1
                    If WrkGrd.Rows(N).Selected Then
                        Dim CrtVal As String = WrkGrd.Item(DesCol, N).Value
                        ' The word SplitIndex returns picks the case method. If no case matches,
                        ' the description is written back unchanged.
                        Select Case SplitIndex(ActLst.Text, 1, "")
                            Case "Upper"
                                CrtVal = CrtVal.ToCase(GenStrings.CaseMethod.CmUpper)
                            Case "Lower"
                                CrtVal = CrtVal.ToCase(GenStrings.CaseMethod.CmLower)
                            Case "Sentence"
                                CrtVal = CrtVal.ToCase(GenStrings.CaseMethod.CmSentence)
                            Case "Title"
                                CrtVal = CrtVal.ToCase(GenStrings.CaseMethod.CmTitle)
                        End Select
                        WrkGrd.Item(DesCol, N).Value = CrtVal
                    End If
                Next

            Case "Invert Elevations"
                For N = 0 To WrkGrd.RowCount - 1
                    If WrkGrd.Rows(N).Selected Then
                        Dim NegVal As Double = WrkGrd.Item(ElvCol, N).Value
                        ' The elevation is read as a Double and replaced by the result of
                        ' GenDouble.Inverted.
                        WrkGrd.Item(ElvCol, N).Value = GenDouble.Inverted(NegVal)
                    End If
                Next

            Case "Point Prefix/Suffix"
                For N = 0 To WrkGrd.RowCount - 1
                    If WrkGrd.Rows(N).Selected Then
                        Dim CrtVal As String = WrkGrd.Item(PntCol, N).Value
                        ' The point name is joined as text, and neither box is validated, so an
                        ' empty prefix or suffix adds nothing. A name that is no longer numeric is
                        ' skipped by Add to Point and the number ranges, and its numeric sort
                        ' falls back to the default.
                        CrtVal = ValOne.Text & CrtVal & ValTwo.Text
                        WrkGrd.Item(PntCol, N).Value = CrtVal
                    End If
                Next

            Case "Scale Northing", "Scale Easting", "Scale Elevation"
                If GenStrings.IsValid(ValOne.Text) Then
                    If IsNumeric(ValOne.Text) Then
                        Dim ScaCol As Integer = 0
                        Select Case SplitLast(ActLst.Text, "")
                            Case "Northing"
                                ScaCol = NorCol
                            Case "Easting"
                                ScaCol = EasCol
                            Case "Elevation"
                                ScaCol = ElvCol
                        End Select
                        For J = 0 To WrkGrd.RowCount - 1
                            If WrkGrd.Item(0, J).Selected Then
                                ' The cell is multiplied in place, so 200 scaled by 0.5 becomes
                                ' 100.
                                WrkGrd.Item(ScaCol, J).Value *= ToDouble(ValOne.Text)
                            End If
                        Next
                    Else
                        MsgBox("Input Value Error")
                    End If
                End If

            Case "Select Number Range", "Clear Number Range"
                If GenStrings.IsValid(ValOne.Text) AndAlso GenStrings.IsValid(ValTwo.Text) Then
                    If IsNumeric(ValOne.Text) AndAlso IsNumeric(ValTwo.Text) Then
                        Dim BegNum As Integer = GenStrings.ToInteger(ValOne.Text)
                        Dim EndNum As Integer = GenStrings.ToInteger(ValTwo.Text)
                        For N = 0 To WrkGrd.RowCount - 1
                            ' Select tests every row and selects those in range; Clear tests only
                            ' rows that are already selected and deselects those in range. Rows
                            ' with a non-numeric point name are skipped in both cases.
                            If (CtlSel OrElse WrkGrd.Rows(N).Selected) AndAlso IsNumeric(WrkGrd.Item(PntCol, N).Value) Then
                                Dim PntNum As Integer = CInt(WrkGrd.Item(PntCol, N).Value)
                                If PntNum.Between(BegNum, EndNum) Then
                                    WrkGrd.Rows(N).Selected = CtlSel
                                End If
                            End If
                        Next
                    End If
                End If

            Case "Swap North/East"
                ' Only an Ok answer swaps; Cancel leaves every row untouched.
                Dim Opt As MsgBoxResult = MsgBox("Continue to Swap North/East Values?", vbOKCancel, Text)
                If Opt = MsgBoxResult.Ok Then
                    For N = 0 To WrkGrd.RowCount - 1
                        If WrkGrd.Rows(N).Selected Then
                            ' Both values are read before either is written, so the second write
                            ' does not pick up the value just overwritten.
                            Dim SwpNorVal As Double = WrkGrd.Item(NorCol, N).Value
                            Dim SwpEasVal As Double = WrkGrd.Item(EasCol, N).Value
                            WrkGrd.Item(EasCol, N).Value = SwpNorVal
                            WrkGrd.Item(NorCol, N).Value = SwpEasVal
                        End If
                    Next
                End If

        End Select

    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
    End Sub

    ''' <summary>
    ''' Escape closes the form without applying anything, the same as Cancel.
    ''' </summary>
    Private Sub MainForm_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        '   Initialize Form
        '
        If DarkTheme(ActEdt) Then
            Call GenForms.SetDark(Me, AppUseBlu)
        End If
        ' The title gets the prefix only when no debugger is attached.
        If Debugger.IsAttached = False Then
            Me.Text = "C3DTools " & Me.Text
        End If
        Using Transaction As Transaction = ActDbs.TransactionManager.StartTransaction
            ' Tracking is off while the grid fills, so no loaded cell is painted red and Accept
            ' sees only later edits.
            PrcChg = False
            Call EchoString(ActEdt, "DS> Obtaining, Sorting & Displaying Points ... ", False)
            Call DoEvents()
            AddHandler WrkGrd.SortCompare, AddressOf WrkGrd_SortCompare
            Call Points.FillGrid(WrkGrd, Points.GetAll)
            Call EchoString(ActEdt, "DS> Obtaining, Sorting & Displaying Points ... Done.", True)
            Call DoEvents()
            PrcChg = True
        End Using
        ' KeyPreview lets MainForm_KeyDown see Escape even while a grid cell or text box has
        ' focus.
        Me.KeyPreview = True
    End Sub

    '--------------------------------------------------------------------------------------------
    '   Manage Row Selection
    '--------------------------------------------------------------------------------------------

    Private Sub SelAll_Click(sender As Object, e As EventArgs) Handles SelAll.Click
        For RI As Integer = 0 To WrkGrd.RowCount - 1
            WrkGrd.Rows(RI).Selected = True
        Next
    End Sub

    Private Sub SelNon_Click(sender As Object, e As EventArgs) Handles SelNon.Click
        For RI As Integer = 0 To WrkGrd.RowCount - 1
            WrkGrd.Rows(RI).Selected = False
        Next
    End Sub

    '--------------------------------------------------------------------------------------------
    '   Help DocGen
    '--------------------------------------------------------------------------------------------

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        Call ShowHelp(ActEdt, ObjKey)
    End Sub

    '--------------------------------------------------------------------------------------------
    '   Define and Manage Data Grid
    '--------------------------------------------------------------------------------------------

    Private Sub WrkGrd_CellFormatting(sender As Object, e As Windows.Forms.DataGridViewCellFormattingEventArgs) Handles WrkGrd.CellFormatting
        ' While a cell is being edited, the raw value's ToString is shown in place of the
        ' formatted text, so the full stored value can be edited.
        If WrkGrd.IsCurrentCellInEditMode Then
            e.Value = WrkGrd.Item(e.ColumnIndex, e.RowIndex).Value.ToString
        End If
    End Sub

    Private Sub WrkGrd_CellValidating(sender As Object, e As Windows.Forms.DataGridViewCellValidatingEventArgs) Handles WrkGrd.CellValidating
        ' Only point cells with uncommitted edits are checked. A case-insensitive match with any
        ' row's point value cancels the edit and keeps focus in the cell.
        If WrkGrd.IsCurrentCellDirty AndAlso e.ColumnIndex = PntCol Then
            Dim VldMsg As String = ""
            Dim ChkStr As String = e.FormattedValue.ToString.ToUpper
            For I = 0 To WrkGrd.RowCount - 1
                Dim ComStr As String = WrkGrd.Item(PntCol, I).Value
                If ComStr.ToUpper.Equals(ChkStr) Then
                    VldMsg = "Point Name Exists"
                    Exit For
                End If
            Next
            If GenStrings.IsValid(VldMsg) Then
                MsgBox(VldMsg, MsgBoxStyle.Exclamation, Me.Text)
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub WrkGrd_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles WrkGrd.CellValueChanged
        If PrcChg Then
            ' Only the changed cell is painted. Whether the row is saved is decided later, in
            ' Accept.
            WrkGrd.Item(e.ColumnIndex, e.RowIndex).Style.ForeColor = ForChg
        End If
    End Sub

    Private Sub WrkGrd_SelectionChanged(sender As Object, e As EventArgs) Handles WrkGrd.SelectionChanged
        ' The action controls and the save button are enabled only while at least one whole row is
        ' selected.
        Dim SelRow = WrkGrd.SelectedRows.Count > 0
        ActLbl.Enabled = SelRow
        ActLst.Enabled = SelRow
        LabOne.Enabled = SelRow
        ValOne.Enabled = SelRow
        LabTwo.Enabled = SelRow
        ValTwo.Enabled = SelRow
        CmdBeg.Enabled = SelRow
        TbrSav.Enabled = SelRow
    End Sub

    Private Sub WrkGrd_SortCompare(sender As Object, e As DataGridViewSortCompareEventArgs) Handles WrkGrd.SortCompare
        If e.Column.Index = 0 Then
            Try
                ' Point numbers compare numerically, so "9" against "10" returns -1 and 9 sorts
                ' before 10, unlike text order. Equal numbers return 1. If either value cannot be
                ' converted by CInt, the exception is swallowed and Handled stays False, so the
                ' grid's default comparison decides that pair.
                e.SortResult = IIf(CInt(e.CellValue1) < (CInt(e.CellValue2)), -1, 1)
                e.Handled = True
            Catch
            End Try
        End If
    End Sub

    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
        Call SupExtDataGrid.SendToClipboard(WrkGrd)
    End Sub

    Private Sub TbrDel_Click(sender As Object, e As EventArgs) Handles TbrDel.Click

        WrkGrd.SuspendLayout()

        For RI As Integer = 0 To WrkGrd.RowCount - 1
            If WrkGrd.Rows(RI).Selected Then
                Dim CrtClr As Color = Color.Transparent
                ' Toggles the mark. Unmarking paints White, not BakNew, so afterwards Accept
                ' judges the row only by its red cells.
                If WrkGrd.Item(0, RI).Style.BackColor = BakDel Then
                    CrtClr = Color.White
                Else
                    CrtClr = BakDel
                End If
                For I = 0 To WrkGrd.ColumnCount - 1
                    WrkGrd.Item(I, RI).Style.BackColor = CrtClr
                Next
            End If
        Next

        WrkGrd.ResumeLayout()

        WrkGrd.CurrentCell = Nothing

    End Sub

    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
        Call SupExtDataGrid.SendToExcel(WrkGrd, True)
    End Sub

    Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrBro.Click
        Call SupExtDataGrid.SendToBrowser(WrkGrd)
    End Sub

    Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click

        Using Sfd As SaveFileDialog = New SaveFileDialog()
            Sfd.Filter = ExtFilters(PointSupport.PntExportFilters)
            Sfd.Title = "Specify Output File"
            If Sfd.ShowDialog = DialogResult.OK Then
                Call DoEvents()
                Dim OutFle As String = Sfd.FileName
                Dim SvpPnts As New List(Of SurveyPoint)
                ' Only selected rows are written, and no ObjectId is set because the points go to
                ' a file, not the drawing.
                For N = 0 To WrkGrd.RowCount - 1
                    If WrkGrd.Rows(N).Selected Then
                        Dim CrtSvp As New SurveyPoint
                        With CrtSvp
                            .Point = WrkGrd.Item(PntCol, N).Value
                            .Northing = WrkGrd.Item(NorCol, N).Value
                            .Easting = WrkGrd.Item(EasCol, N).Value
                            .Elevation = WrkGrd.Item(ElvCol, N).Value
                            .RawDescription = WrkGrd.Item(DesCol, N).Value
                        End With
                        SvpPnts.Add(CrtSvp)
                    End If
                Next
                If PointSupport.PntFileWrite(OutFle, SvpPnts) = True Then
                    ' The echo reports the count and the extension in upper case without its dot,
                    ' so "out.csv" is reported as CSV.
                    Call EchoString(ActEdt, "DS> (" & SvpPnts.Count & ") points written to " & Path.GetExtension(OutFle).ToUpper.Replace(".", "") & " file.", True)
                End If
            End If
        End Using

    End Sub

    Private Sub TbrTbl_Click(sender As Object, e As EventArgs) Handles TbrTbl.Click
        Call SendToTable(WrkGrd)
    End Sub

    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
        Call SupExtDataGrid.SendToWord(WrkGrd, True)
    End Sub

End Class
