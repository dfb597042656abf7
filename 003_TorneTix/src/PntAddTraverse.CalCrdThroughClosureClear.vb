' A partial Windows Forms dialog for entering a survey traverse in the WrkGrd grid, calculating
' its coordinates, saving or exporting it, and checking its closure with a second grid, CloGrd. On
' load it reads twenty option values from the registry under ObjKey, and on close it writes the
' same twenty keys back, so the two handlers must list matching names. Most toolbar and row
' buttons hand the grid to SupExtDataGrid helpers. The closure workflow runs in order: CloLup
' builds the CloGrd point list from traverse rows, then CloCal looks each point up in TrvPts and
' reports misclosure, precision ratio and an angular check.
Imports Autodesk.AutoCAD.Geometry

Imports DotNetSupp

Partial Public Class PntAddTraverse
    Inherits System.Windows.Forms.Form

    Private Sub CalCrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalCrd.Click
        'Calculate Coordinates and Clear Balance Values
        WrkGrd.Enabled = False
        ' The grid is disabled first because WrkGrd_RowValidating only recalculates while the grid
        ' is enabled, so the bulk edits below cannot trigger another CoordCalc. Here 0 is passed,
        ' where RowValidating passes the validated row index plus one.
        CoordCalc(0)
        ' This loop runs to Count - 1 and so also blanks the trailing new-row placeholder, unlike
        ' the Count - 2 loops elsewhere.
        For Rec As Integer = 0 To WrkGrd.Rows.Count - 1
            WrkGrd.Item("BalNor", Rec).Value = ""
            WrkGrd.Item("BalEas", Rec).Value = ""
            WrkGrd.Item("BalElv", Rec).Value = ""
        Next
        ' Once the balance values are cleared, their columns are hidden until something fills them
        ' again.
        WrkGrd.Columns.Item("BalNor").Visible = False
        WrkGrd.Columns.Item("BalEas").Visible = False
        WrkGrd.Columns.Item("BalElv").Visible = False
        WrkGrd.Enabled = True
        WrkGrd.Focus()
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        'Store/Retrieve Values to/from Registry
        GenRegistry.RegPutValue("C3DTools", ObjKey, "ColBsp", ColBsp.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "ColVer", ColVer.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "ColIns", ColIns.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "ColRod", ColRod.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "ColNor", ColNor.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "ColEas", ColEas.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "ColElv", ColElv.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "ColDes", ColDes.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "PrcEnt", PrcEnt.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "AutRow", AutRow.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "ImpCom", ShoCom.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "PltTrp", PltTrp.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "PltTp1", PltTp1.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "PltTrl", PltTrl.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "PltTl1", PltTl1.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "PltSsp", PltSsp.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "PltSp1", PltSp1.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "PltSsl", PltSsl.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "PltSl1", PltSl1.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "DisScl", DisScl.Text)
    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        'Close Screen on ESC
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Apply Dark Theme if Needed
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then GenForms.SetDark(Me, AppUseBlu)

        'Append Debug
        If Not System.Diagnostics.Debugger.IsAttached Then
            ' Me.Text is replaced by FrmCap a few lines below, so the caption ends up as FrmCap in
            ' both cases.
            Me.Text = "C3DTools " & Me.Text
        End If

        'Form Caption
        Me.Text = FrmCap

        'Screen Setup
        ColBsp.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "ColBsp", True)
        ColVer.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "ColVer", True)
        ColIns.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "ColIns", True)
        ColRod.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "ColRod", True)
        ColNor.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "ColNor", True)
        ColEas.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "ColEas", True)
        ColElv.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "ColElv", True)
        ColDes.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "ColDes", True)
        PrcEnt.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "PrcEnt", False)
        AutRow.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "AutRow", False)
        ShoCom.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "ImpCom", False)
        PltTrp.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "PltTrp", True)
        PltTp1.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "PltTp1", "Traverse")
        PltTrl.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "PltTrl", True)
        PltTl1.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "PltTl1", "Traverse")
        PltSsp.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "PltSsp", True)
        PltSp1.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "PltSp1", "Traverse")
        PltSsl.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "PltSsl", False)
        PltSl1.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "PltSl1", "Traverse")
        DisScl.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "DisScl", "1.00")

        'Fill Combo Box
        Using tr = ActDbs.TransactionManager.StartTransaction
            'Model Space
            Dim ms = ModelSpace(ActDbs, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

            'Alphabetize and Load Layer List
            Dim LayLst() As String = LayerList(ActDbs, False).ToArray
            ' One layer array feeds all four layer combo boxes, and one linetype array feeds both
            ' linetype boxes.
            Dim LtyLst() As String = LtypeList(ActDbs, False).ToArray
            PltTp1.Items.AddRange(LayLst)
            PltTl1.Items.AddRange(LayLst)
            PltTl2.Items.AddRange(LtyLst)
            PltTl2.Text = "Continuous"
            PltSp1.Items.AddRange(LayLst)
            PltSl1.Items.AddRange(LayLst)
            PltSl2.Items.AddRange(LtyLst)
            PltSl2.Text = "Continuous"

            'Dispose Transaction
            tr.Commit()
        End Using

        'Initialize Workspace
        For Fld As Integer = 0 To WrkGrd.Columns.Count - 1
            ' Header-click sorting is turned off so rows stay in entry order, which CloLup depends
            ' on when it collects traverse points from top to bottom.
            WrkGrd.Columns(Fld).SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        ' This applies the column checkbox states just loaded from the registry to the grid before
        ' the user sees it.
        Call MenuReact(Nothing, Nothing)

        'Initialize Workspace
        Me.KeyPreview = True

    End Sub

    ''' <summary>
    ''' Each of the eight column toggles runs this full refresh, so one handler keeps every listed
    ''' column in step with its checkbox. Note that ColBsp controls the "BakPnt" column.
    ''' </summary>
    Private Sub MenuReact(sender As Object, e As EventArgs) Handles ColBsp.Click,
                                                                     ColVer.Click,
                                                                     ColIns.Click,
                                                                     ColRod.Click,
                                                                     ColDes.Click,
                                                                     ColNor.Click,
                                                                     ColEas.Click,
                                                                     ColElv.Click
        'Toggle Visibility of Menu Item
        WrkGrd.Columns.Item("BakPnt").Visible = ColBsp.Checked
        WrkGrd.Columns.Item("VerAng").Visible = ColVer.Checked
        WrkGrd.Columns.Item("InsHgt").Visible = ColIns.Checked
        WrkGrd.Columns.Item("RodHgt").Visible = ColRod.Checked
        WrkGrd.Columns.Item("RawNor").Visible = ColNor.Checked
        WrkGrd.Columns.Item("RawEas").Visible = ColEas.Checked
        WrkGrd.Columns.Item("RawElv").Visible = ColElv.Checked
        WrkGrd.Columns.Item("PntDes").Visible = ColDes.Checked

    End Sub

    Private Sub RowAdd_Click(sender As Object, e As EventArgs) Handles RowAdd.Click
        Call SupExtDataGrid.RowAdd(WrkGrd)
    End Sub
    Private Sub RowDel_Click(sender As Object, e As EventArgs) Handles RowDel.Click
        Call SupExtDataGrid.RowDelete(WrkGrd)
    End Sub
    Private Sub RowIns_Click(sender As Object, e As EventArgs) Handles RowIns.Click
        Call SupExtDataGrid.RowInsert(WrkGrd)
    End Sub
    Private Sub RowMdn_Click(sender As Object, e As EventArgs) Handles RowMdn.Click
        Call SupExtDataGrid.MoveRowsDown(WrkGrd)
    End Sub
    Private Sub RowMup_Click(sender As Object, e As EventArgs) Handles RowMup.Click
        Call SupExtDataGrid.MoveRowsUp(WrkGrd)
    End Sub

    Private Sub ShoCom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoCom.Click
        'Show/Hide Comments
        WrkGrd.SuspendLayout()
        ProgressInit(ActEdt, "Evaluating:", WrkGrd.Rows.Count - 2)
        ' The loop stops at Count - 2 to skip the grid's new-row placeholder. Only rows whose
        ' ShtCod is "--" are affected; other rows keep their visibility.
        For Rec As Integer = 0 To WrkGrd.Rows.Count - 2
            If WrkGrd.Item("ShtCod", Rec).Value = "--" Then
                WrkGrd.Rows.Item(Rec).Visible = ShoCom.Checked
            End If
            ProgressBump(ActEdt)
        Next
        ProgressStop(ActEdt)
        WrkGrd.ResumeLayout()
    End Sub

    Private Sub TbrOpn_Click(sender As Object, e As EventArgs) Handles TbrOpn.Click
        'Open Data File
        Dim dlg As New OpenFileDialog

        'Configure Dialog Box
        dlg.Filter = "All Supported Formats|*.drd;*.lup;*.prj;*.fbk;*.gsi;*.gts7;*.rw5;*.sdr|" &
                     "AASHTO SDMS Project (*.prj)|*.prj|" &
                     "Autodesk Fieldbook (*.fbk)|*.fbk|" &
                     "AlreMex Raw Data (*.drd)|*.drd|" &
                     "Leica GSI Raw File (*.gsi)|*.gsi|" &
                     "MinePro Loop File (*.lup)|*.lup|" &
                     "Sokkia SDR File (*.sdr)|*.sdr|" &
                     "Topcon FC-6/GTS-7 File (*.gts7)|*.gts7|" &
                     "Tripod Data Systems (*.rw5)|*.rw5"
        dlg.Title = "Select Data Source"

        'Show Dialog and Fill Grid
        If dlg.ShowDialog = DialogResult.OK Then
            'Scroll Through Files
            GenSystem.DoEvents()

            'Display File
            Call FileLoad(dlg.FileName)
            ' CurFil and the caption are set only after FileLoad returns, and only when the user
            ' confirmed the dialog.
            CurFil = dlg.FileName
            Me.Text = FrmCap & " - [" & CurFil & "]"

        End If
        WrkGrd.Focus()
        ' Clearing the current cell leaves no cell selected or in edit mode after loading.
        WrkGrd.CurrentCell = Nothing


    End Sub
    Private Sub TbrNew_Click(sender As Object, e As EventArgs) Handles TbrNew.Click
        'New File
        WrkGrd.Enabled = False
        ' Rows are cleared while the grid is disabled, so RowValidating does not run CoordCalc
        ' during the clear.
        WrkGrd.Rows.Clear()
        ' Column visibility is reapplied from the checkboxes, and CurFil is emptied so the caption
        ' matches the unsaved grid.
        Call MenuReact(Nothing, Nothing)
        Me.Text = FrmCap
        WrkGrd.Enabled = True
        WrkGrd.Focus()
        CurFil = ""
    End Sub
    Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click
        'Save File
        If WrkGrd.Rows.Count > 0 Then
            Dim dlg As New SaveFileDialog

            'Configure Dialog Box
            dlg.Filter = "AlreMex Raw Data (*.drd)|*.drd|" &
                         "Autodesk Uploadable File (COORDS ONLY)|*.auf|" &
                         "Carlson Survey/SurvCADD CRD (COORDS ONLY)|*.crd|" &
                         "Tripod Data Systems CR5 (COORDS ONLY)|*.cr5"
            dlg.Title = "Create Data File"
            dlg.FilterIndex = 0
            ' With the prompt off, an existing file of the chosen name is replaced without asking;
            ' for DRD the StreamWriter is opened with append set to False.
            dlg.OverwritePrompt = False

            'Get Filename and Resave Raw Data
            If dlg.ShowDialog = DialogResult.OK Then
                Dim doc As String = dlg.FileName
                ' The extension is uppercased and its dot removed, so "site.drd" becomes "DRD".
                ' Any other extension falls to the coordinate-only writer.
                Select Case IO.Path.GetExtension(doc).ToUpper.Replace(".", "")
                    Case "DRD"
                        'Resave RAW data
                        Using sw As New IO.StreamWriter(doc, False, System.Text.Encoding.Default)
                            sw.WriteLine("AlreMex RawData 1.0")
                            ' The count line is Rows.Count - 1, the data rows without the
                            ' placeholder: six grid rows write "5", followed by five record lines.
                            sw.WriteLine(Format(WrkGrd.Rows.Count - 1, ""))
                            For Rec As Integer = 0 To WrkGrd.Rows.Count - 2
                                Dim Wrk As String = ""
                                For Fld As Integer = 0 To WrkGrd.Columns.Count - 1
                                    ' Fields are joined with a broken-bar separator and no leading
                                    ' separator, so trimmed values "1", "TR", "100" give
                                    ' "1¦TR¦100". Every column is written in grid order, including
                                    ' hidden ones.
                                    Wrk &= IIf(Fld = 0, "", "¦")
                                    Wrk &= Trim(WrkGrd(Fld, Rec).Value)
                                Next
                                sw.WriteLine(Wrk)
                            Next
                            sw.Close()
                        End Using
                        CurFil = doc
                        Me.Text = FrmCap & " - [" & CurFil & "]"

                    ' Coordinate-only formats keep just the point number, raw coordinates and
                    ' description. PntDes fills both the raw and the full description.
                    Case Else
                        'Fill List of Points
                        Dim Pts As New List(Of SurveyPoint)
                        For Rec As Integer = 0 To WrkGrd.Rows.Count - 2
                            Dim SurPnt As New SurveyPoint
                            SurPnt.Point = WrkGrd.Item("StoPnt", Rec).Value
                            SurPnt.Northing = WrkGrd.Item("RawNor", Rec).Value
                            SurPnt.Easting = WrkGrd.Item("RawEas", Rec).Value
                            SurPnt.Elevation = WrkGrd.Item("RawElv", Rec).Value
                            SurPnt.RawDescription = WrkGrd.Item("PntDes", Rec).Value
                            SurPnt.FullDescription = WrkGrd.Item("PntDes", Rec).Value
                            Pts.Add(SurPnt)
                        Next

                        'Write File
                        If Not PointSupport.PntFileWrite(doc, Pts) Then
                            MsgBox("Error Writing File", MsgBoxStyle.Exclamation, FrmCap)
                        End If

                End Select
            End If
        End If
        WrkGrd.Focus()
    End Sub

    Private Sub TbrCut_Click(sender As Object, e As EventArgs) Handles TbrCut.Click
        'Cut Rows
        Call SupExtDataGrid.Cut(WrkGrd)
    End Sub
    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
        'Copy Rows
        Call SupExtDataGrid.Copy(WrkGrd)
    End Sub
    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
        'Load Data Grid into Excel without Header
        Call SupExtDataGrid.SendToExcel(WrkGrd, False)
    End Sub
    Private Sub TbrHlp_Click(sender As Object, e As EventArgs) Handles TbrHlp.Click
        'Show Quick Reference Card in Browser
        Call SupExtEditor.ShowHelp(ActEdt, ObjKey)
    End Sub
    Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrPrt.Click
        'Load Data Grid into HTML and Show in Web Browser Control
        Call SupExtDataGrid.SendToBrowser(WrkGrd)
    End Sub
    Private Sub TbrPst_Click(sender As Object, e As EventArgs) Handles TbrPst.Click
        'Paste Rows
        Call SupExtDataGrid.Paste(WrkGrd)
    End Sub
    Private Sub TbrTbl_Click(sender As Object, e As EventArgs) Handles TbrTbl.Click
        'Draw Table in AutoCAD
        Call SupExtDataGrid.SendToTable(WrkGrd)
    End Sub
    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
        'Load Data Grid into Word without Header
        Call SupExtDataGrid.SendToWord(WrkGrd, False)
    End Sub

    ''' <summary>
    ''' Committing as soon as a cell turns dirty makes edits such as checkbox clicks take effect at
    ''' once instead of waiting for the cell to lose focus.
    ''' </summary>
    Private Sub WrkGrd_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles WrkGrd.CurrentCellDirtyStateChanged
        'Instantly Update when Changing a Value
        If WrkGrd.IsCurrentCellDirty Then WrkGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub
    ''' <summary>
    ''' Each new row starts with RecTog checked.
    ''' </summary>
    Private Sub WrkGrd_DefaultValuesNeeded(sender As Object, e As DataGridViewRowEventArgs) Handles WrkGrd.DefaultValuesNeeded
        'Set Default Value
        e.Row.Cells("RecTog").Value = True
    End Sub
    Private Sub WrkGrd_RowValidating(sender As Object, e As DataGridViewCellCancelEventArgs) Handles WrkGrd.RowValidating
        'Calculate Coordinates If Auto Recalculate is Checked
        If PrcEnt.Checked Then
            If WrkGrd.Enabled Then
                Call CoordCalc(e.RowIndex + 1)
            End If
        End If
    End Sub

    Private Sub CloAdd_Click(sender As Object, e As EventArgs) Handles CloAdd.Click
        Call SupExtDataGrid.RowAdd(CloGrd)
    End Sub
    Private Sub CloCal_Click(sender As Object, e As EventArgs) Handles CloCal.Click
        'Calculate Closure'
        Dim NorCom As Double
        Dim EasCom As Double
        Dim ElvCom As Double
        Dim ActBeg As Point3d
        ' The three nested checks run in order Begin, End, Compare, and only the first missing
        ' field is reported.
        If BegNum.Text.Length > 0 Then
            If EndNum.Text.Length > 0 Then
                If CmpNum.Text.Length > 0 Then
                    'Calculate Actual Distance Traversed and Balances
                    Dim ActEnd As Point3d
                    Dim ActCmp As Point3d
                    Dim BegEndDis As Double
                    ' Each CloGrd row holds a point number in column 0 that is looked up in
                    ' TrvPts. From the second row on, the leg from the previous point is added, so
                    ' points A, B, C with legs of 100 and 150 give NorCom = 250. The loop stops at
                    ' RowCount - 2 to skip the placeholder row.
                    For Rec As Integer = 0 To CloGrd.RowCount - 2
                        ActEnd = PointList.LocationOf(TrvPts, CloGrd.Item(0, Rec).Value)
                        If Rec > 0 Then
                            NorCom += SupExtMath.Distance(ActBeg, ActEnd, False)
                            EasCom += Math.Abs(ActEnd.Y - ActBeg.Y)
                            ElvCom += Math.Abs(ActEnd.X - ActBeg.X)
                        End If
                        ActBeg = ActEnd
                    Next

                    'Initialize
                    ActBeg = PointList.LocationOf(TrvPts, BegNum.Text)
                    ActEnd = PointList.LocationOf(TrvPts, EndNum.Text)
                    ActCmp = PointList.LocationOf(TrvPts, CmpNum.Text)

                    'Calculate Closure
                    CloNor.Text = Format(ActEnd.Y - ActBeg.Y, GenFormat.FormatStr(6, False))
                    CloEas.Text = Format(ActEnd.X - ActBeg.X, GenFormat.FormatStr(6, False))
                    CloElv.Text = Format(ActEnd.Z - ActBeg.Z, GenFormat.FormatStr(6, False))
                    ' The error direction is the azimuth from the end point back to the begin
                    ' point.
                    CloAzi.Text = GenFormat.FmtDmsAng(SupExtMath.Azimuth(ActEnd, ActBeg), 0)
                    CloErr.Text = Format(SupExtMath.Distance(ActEnd, ActBeg, False), GenFormat.FormatStr(6, False))
                    CloDis.Text = Format(NorCom, GenFormat.FormatStr(3, False))
                    BegEndDis = SupExtMath.Distance(ActEnd, ActBeg, False)
                    ' The ratio is distance traversed over the linear misclosure, so 250 / 0.05 =
                    ' 5000 shows "1/5,000". Values above one million show a fixed cap, and a zero
                    ' misclosure shows "1/Infinity" instead of dividing by zero.
                    If BegEndDis > 0 Then
                        Dim Ratio As Double = NorCom / BegEndDis
                        If Ratio > 1000000 Then
                            CloRat.Text = "1/1,000,000+"
                        Else
                            CloRat.Text = "1/" & Format(Ratio, "#,###,###")
                        End If
                    Else
                        CloRat.Text = "1/Infinity"
                    End If

                    'Calculate Angular Check
                    If GenStrings.IsValid(EndFor.Text) And GenStrings.IsValid(CmpFor.Text) Then
                        Dim End1 As Point3d = PointList.LocationOf(TrvPts, EndNum.Text)
                        Dim End2 As Point3d = PointList.LocationOf(TrvPts, EndFor.Text)
                        Dim EndAzm As Double = SupExtMath.Azimuth(End1, End2)
                        Dim Com1 As Point3d = PointList.LocationOf(TrvPts, CmpNum.Text)
                        Dim Com2 As Point3d = PointList.LocationOf(TrvPts, CmpFor.Text)
                        Dim ComAzm As Double = SupExtMath.Azimuth(Com1, Com2)
                        ' The check is the compare point's azimuth to its foresight minus the end
                        ' point's azimuth to its foresight, and it is shown in DMS.
                        Dim AngChk As Double = ComAzm - EndAzm
                        CloAng.Text = GenFormat.FmtDmsAng(AngChk, 0)
                    End If
                Else
                    MsgBox("Compare Number not Specified", MsgBoxStyle.Exclamation, FrmCap)
                End If
            Else
                MsgBox("Ending Number not Specified", MsgBoxStyle.Exclamation, FrmCap)
            End If
        Else
            MsgBox("Begin Number not Specified", MsgBoxStyle.Exclamation, FrmCap)
        End If
    End Sub
    Private Sub CloClr_Click(sender As Object, e As EventArgs) Handles CloClr.Click
        'Clear Closure Grid
        CloGrd.Rows.Clear()
        ' Emptying the grid and the result fields together keeps old results from appearing next
        ' to a new point list.
        Call ClosureClear()
    End Sub
    Private Sub CloDel_Click(sender As Object, e As EventArgs) Handles CloDel.Click
        Call SupExtDataGrid.RowDelete(CloGrd)
    End Sub
    Private Sub CloIns_Click(sender As Object, e As EventArgs) Handles CloIns.Click
        Call SupExtDataGrid.RowInsert(CloGrd)
    End Sub
    Private Sub CloLup_Click(sender As Object, e As EventArgs) Handles CloLup.Click
        'Error Message
        Dim ErrMsg As String = ""

        'Clear Closure Data
        Call CloClr_Click(Nothing, Nothing)

        'Check that Begin, End, and Compare Points are Valid
        Dim BegRow As Integer = PointList.IndexOf(TrvPts, BegNum.Text)
        Dim EndRow As Integer = PointList.IndexOf(TrvPts, EndNum.Text)
        Dim CmpRow As Integer = PointList.IndexOf(TrvPts, CmpNum.Text)
        If BegRow = -1 Then ErrMsg &= "Beginning Point Not Found!" & vbNewLine
        If EndRow = -1 Then ErrMsg &= "Ending Point Not Found!" & vbNewLine
        If CmpRow = -1 Then ErrMsg &= "Compare Point Not Found!" & vbNewLine

        'Fill if All Values were Found
        If ErrMsg = "" Then
            ' The begin point always goes in the first row, because CloCal measures legs in row
            ' order starting from that row.
            CloGrd.Rows.Add(New Object() {BegNum.Text})
            For Rec As Integer = 0 To WrkGrd.RowCount - 2
                ' Convert.ToString turns an empty cell into "", so the string comparisons below
                ' work on blank rows too.
                Dim Cod As String = System.Convert.ToString(WrkGrd.Item("ShtCod", Rec).Value)
                Dim Pnt As String = System.Convert.ToString(WrkGrd.Item("StoPnt", Rec).Value)
                ' Only rows coded "TR" are added, in grid order, and the begin point and the end
                ' foresight are skipped. For rows 100(TR), 101(TR), 102(SS), 103(TR) with begin
                ' 100 and foresight 103, the list is 100, 101.
                If Cod = "TR" Then
                    If Pnt <> BegNum.Text Then
                        If Pnt <> EndFor.Text Then
                            CloGrd.Rows.Add(New Object() {Pnt})
                        End If
                    End If
                End If
            Next
        Else
            ErrMsg &= vbNewLine
            ' The hint is shown because the lookups search TrvPts, which holds no points until
            ' coordinates have been calculated.
            ErrMsg &= "Confirm Coordinates are Calculated!"
            MsgBox(ErrMsg, MsgBoxStyle.Exclamation, FrmCap)
        End If

    End Sub

    ''' <summary>
    ''' ClosureClear resets all eight result boxes that CloCal can fill, including CloAng, which
    ''' CloCal sets only when its angular check runs.
    ''' </summary>
    Private Sub ClosureClear()
        CloNor.Text = ""
        CloEas.Text = ""
        CloElv.Text = ""
        CloAzi.Text = ""
        CloRat.Text = ""
        CloErr.Text = ""
        CloDis.Text = ""
        CloAng.Text = ""
    End Sub
End Class
