Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports System.Windows.Forms
Imports DotNetSupp

''' <summary>
''' Figure summary report (FigSumRep): one row per chosen figure, with the statistics of
''' GenFigures.GetProperties chosen and ordered in the field grid. Built on the ParSumReport
''' template.
''' </summary>
Public Class FigSumReport

#Region "Private Data"

    ''' <summary>
    ''' True while Load runs and during bulk selection, so selection and decimal events do not
    ''' rebuild the report on each change.
    ''' </summary>
    Private IsInit As Boolean = True
    Private RepTit As String = "Figure Summary"
    ''' <summary>
    ''' Header, table and footer are rebuilt by each GenReport and kept so a change of decimals can
    ''' redraw them without reading the figures again.
    ''' </summary>
    Private RepHdr As Dictionary(Of String, String)
    Private RepTbl As DataTable
    Private RepFtr As Dictionary(Of String, String)
    ''' <summary>
    ''' List text (name and handle) to figure id; loaded once in Load.
    ''' </summary>
    Private FigDic As New Dictionary(Of String, ObjectId)
    Private ObjKey As String = "FigSumRep"
    ''' <summary>
    ''' Fields whose values are text; all others are numbers.
    ''' </summary>
    Private ColExc As New List(Of String) From {"FigNam:", "FigDes:", "FigTyp:", "FigLay:", "FigCls:", "VtxClk:"}

#End Region

#Region "Grid Events"

    ''' <summary>
    ''' The report columns follow the grid order, so every move rebuilds the report when at least
    ''' one figure is selected.
    ''' </summary>
    Private Sub FldBot_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FldBot.Click
        SupExtDataGrid.MoveRowsToBottom(Me.FldGrd)
        If FigLst.SelectedIndex > -1 Then GenReport()
    End Sub

    Private Sub FldDnn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FldDnn.Click
        SupExtDataGrid.MoveRowsDown(Me.FldGrd)
        If FigLst.SelectedIndex > -1 Then GenReport()
    End Sub

    Private Sub FldTop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FldTop.Click
        SupExtDataGrid.MoveRowsToTop(Me.FldGrd)
        If FigLst.SelectedIndex > -1 Then GenReport()
    End Sub

    Private Sub FldUpp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FldUpp.Click
        SupExtDataGrid.MoveRowsUp(Me.FldGrd)
        If FigLst.SelectedIndex > -1 Then GenReport()
    End Sub

    ''' <summary>
    ''' A check box change is committed at once, since otherwise the cell value changes only when
    ''' the edit ends, and the report follows each click.
    ''' </summary>
    Private Sub FldGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FldGrd.CurrentCellDirtyStateChanged
        If FldGrd.IsCurrentCellDirty Then
            FldGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
            If FigLst.SelectedIndex > -1 Then GenReport()
        End If
    End Sub

#End Region

#Region "Report"

    ''' <summary>
    ''' Rebuilds the table: one row per selected figure, one column per checked field.
    ''' </summary>
    Private Sub GenReport()

        RepHdr = New Dictionary(Of String, String)
        RepHdr.Add("Drawing:", SupExtEditor.DwgFull(SupExtEditor.ActEdt))
        RepHdr.Add("Date/Time:", Format(Now, "Long Date") & "  " & Format(Now, "Long Time"))
        RepTbl = New DataTable
        RepFtr = New Dictionary(Of String, String)

        ' One column per checked field, in grid order, named by its caption in column 2; text
        ' fields get String columns and the rest Double.
        For RowCnt As Integer = 0 To FldGrd.RowCount - 1
            If FldGrd.Item(1, RowCnt).Value = True Then
                If ColExc.Contains(FldGrd.Item(0, RowCnt).Value) Then
                    RepTbl.Columns.Add(FldGrd.Item(2, RowCnt).Value, GetType(String))
                Else
                    RepTbl.Columns.Add(FldGrd.Item(2, RowCnt).Value, GetType(Double))
                End If
            End If
        Next

        Dim LenSum As Double = 0.0#
        Using CurTrs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            For Each FigKey As String In FigLst.SelectedItems
                Dim FigEnt As Entity = CurTrs.GetObject(FigDic(FigKey), OpenMode.ForRead)
                Dim PrpDic As Dictionary(Of String, Object) = GenFigures.GetProperties(FigEnt)
                ' Type and layer are set here, replacing any values GetProperties gave for these
                ' keys.
                PrpDic("FigTyp") = FigEnt.GetType.Name
                PrpDic("FigLay") = FigEnt.Layer
                ' The footer total uses the 2D length of every selected figure, whether or not
                ' that column is shown.
                LenSum += CDbl(PrpDic("LenFlt"))
                Dim FigRow As DataRow = RepTbl.Rows.Add
                For FldCnt As Integer = 0 To FldGrd.RowCount - 1
                    If FldGrd.Item(1, FldCnt).Value = True Then
                        ' The key without its colon is the GetProperties key; a field missing from
                        ' PrpDic leaves its cell empty in that row.
                        Dim FldKey As String = CStr(FldGrd.Item(0, FldCnt).Value).Replace(":", "")
                        If PrpDic.ContainsKey(FldKey) Then FigRow.Item(FldGrd.Item(2, FldCnt).Value) = PrpDic(FldKey)
                    End If
                Next
            Next
        End Using

        RepFtr.Add("Figures:", CStr(FigLst.SelectedItems.Count))
        ' The total is formatted with the decimals currently set for the browser.
        RepFtr.Add("Total Length:", LenSum.ToString(GenFormat.FormatStr(SupExtWebBrowser.ReportDecimals(WebWin), False)))
        SupExtWebBrowser.ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)

    End Sub

#End Region

#Region "Form Events"

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        GenRegistry.RegPutValue("C3DTools", ObjKey, "FldCnt", Me.FldGrd.RowCount)
        For RowCnt As Integer = 0 To Me.FldGrd.RowCount - 1
            ' Each row is stored as key, flag and caption joined by "¦": a checked "LenFlt:" row
            ' with caption "2D Length" becomes "LenFlt¦1¦2D Length", since CInt(True) is -1 and
            ' Math.Abs turns it into 1.
            Dim RegVal As String = FldGrd.Item(0, RowCnt).Value.ToString.Replace(":", "") & "¦" & Math.Abs(CInt(FldGrd.Item(1, RowCnt).Value)) & "¦" & FldGrd.Item(2, RowCnt).Value
            GenRegistry.RegPutValue("C3DTools", ObjKey, "Fld" & Format(RowCnt, "000"), RegVal)
        Next
    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text
        VerSpl.SplitterDistance = 240

        'Get the saved fields, then add the defaults not saved
        Dim TmpFld As New Dictionary(Of String, String)
        ' The saved fields are added first and the defaults not yet present after them, so a saved
        ' layout is restored and defaults missing from it are still offered.
        Dim FldCnt As Integer = GenRegistry.RegGetValue("C3DTools", ObjKey, "FldCnt", 0)
        For RowCnt As Integer = 0 To FldCnt - 1
            Dim FldVal() As String = CStr(GenRegistry.RegGetValue("C3DTools", ObjKey, "Fld" & Format(RowCnt, "000"), "")).Split("¦")
            ' Entries that do not split into exactly three parts, such as an empty value, are
            ' skipped, and so is a repeated key.
            If FldVal.Length = 3 AndAlso Not TmpFld.ContainsKey(FldVal(0)) Then TmpFld.Add(FldVal(0), FldVal(1) & "¦" & FldVal(2))
        Next
        Dim DefLst As New List(Of String) From {
            "FigNam¦1¦Name", "FigDes¦0¦Description", "FigTyp¦1¦Type", "FigLay¦0¦Layer", "FigCls¦0¦Closed",
            "VtxCnt¦1¦Vertices", "VtxClk¦0¦Clockwise", "LenFlt¦1¦2D Length", "LenSlp¦1¦3D Length", "AreFlt¦0¦Area",
            "ElvMin¦1¦Min Elev", "ElvMax¦1¦Max Elev", "ElvAvg¦0¦Avg Elev", "ElvMed¦0¦Med Elev",
            "GrdMin¦0¦Min Grade", "GrdMax¦0¦Max Grade", "GrdAvg¦0¦Avg Grade", "GrdWgt¦0¦Wgt Grade", "GrdOvr¦0¦Overall Grade",
            "SlpMin¦0¦Min Slope", "SlpMax¦0¦Max Slope", "SlpAvg¦0¦Avg Slope", "SlpWgt¦0¦Wgt Slope", "SlpOvr¦0¦Overall Slope",
            "RatMin¦0¦Min Ratio", "RatMax¦0¦Max Ratio", "RatAvg¦0¦Avg Ratio", "RatWgt¦0¦Wgt Ratio", "RatOvr¦0¦Overall Ratio"}
        For Each DefFld As String In DefLst
            Dim DefSpl() As String = DefFld.Split("¦")
            If Not TmpFld.ContainsKey(DefSpl(0)) Then TmpFld.Add(DefSpl(0), DefSpl(1) & "¦" & DefSpl(2))
        Next
        For Each KvpRec As KeyValuePair(Of String, String) In TmpFld
            Dim Fields() As String = KvpRec.Value.Split("¦")
            ' The colon goes back on the key to match ColExc and the colon stripping in GenReport;
            ' CBool("1") gives True.
            FldGrd.Rows.Add(KvpRec.Key & ":", CBool(Fields(0)), Fields(1))
        Next

        'Add the figures of model space
        FigDic = FigureList()
        ' The list texts are the dictionary keys, which GenReport uses to look up the figure ids.
        FigLst.Items.AddRange(FigDic.Keys.ToArray)

        ' This fires NumDec_SelectedIndexChanged, but IsInit is still True, so nothing is written
        ' back or regenerated.
        NumDec.SelectedIndex = SupExtWebBrowser.ReportDecimals(WebWin)
        Me.IsInit = False

    End Sub

    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        GenSystem.DoEvents()
        FldGrd.CurrentCell = Nothing
        ' Key preview is switched on here, so the form's KeyDown sees Escape and closes the form.
        Me.KeyPreview = True
    End Sub

    ''' <summary>
    ''' The figures of model space (the types GenFigures handles), keyed by name and handle.
    ''' </summary>
    Friend Shared Function FigureList() As Dictionary(Of String, ObjectId)
        Dim FigDic As New Dictionary(Of String, ObjectId)
        Dim FigSet As PromptSelectionResult = SupExtEditor.ActEdt.SelectAll(New SelectionFilter({New TypedValue(DxfCode.Start, GenFigures.FigSupObj)}))
        ' When nothing matches, the status is not OK and an empty dictionary is returned.
        If FigSet.Status = PromptStatus.OK Then
            Using CurTrs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                For Each FigOid As ObjectId In FigSet.Value.GetObjectIds
                    Dim FigEnt As Entity = CurTrs.GetObject(FigOid, OpenMode.ForRead)
                    Dim NamPar As GenStrings.StringPair = GenFigures.GetNameDesc(FigEnt)
                    Dim FigKey As String = FigOid.Handle.ToString
                    ' The key is the handle alone when the name equals the handle, otherwise "name
                    ' (handle)": a name "EP1" with handle 2A gives "EP1 (2A)".
                    If NamPar.Item1 <> FigKey Then FigKey = NamPar.Item1 & " (" & FigKey & ")"
                    FigDic.Add(FigKey, FigOid)
                Next
            End Using
        End If
        Return FigDic
    End Function

    Private Sub FigLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FigLst.SelectedIndexChanged
        If Not IsInit And FigLst.SelectedIndex > -1 Then GenReport()
    End Sub

    Private Sub FigAllNonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FigAll.Click, FigNon.Click
        ' IsInit holds off one rebuild per SetSelected call. A single rebuild follows only if
        ' anything is left selected, so "none" leaves the last report showing.
        IsInit = True
        For ItmInd As Integer = 0 To FigLst.Items.Count - 1
            FigLst.SetSelected(ItmInd, sender Is FigAll)
        Next
        IsInit = False
        If FigLst.SelectedIndex > -1 Then GenReport()
    End Sub

    Private Sub FigGen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FigGen.Click
        ' Runs even with nothing selected, which gives the columns with no rows and a footer of 0
        ' figures.
        GenReport()
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

#End Region

#Region "Output"

    Private Sub TbrBro_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrBro.Click
        SupExtWebBrowser.SendToBrowser(WebWin)
    End Sub

    Private Sub TbrCpy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        SupExtWebBrowser.SendToClipboard(WebWin)
    End Sub

    Private Sub TbrExl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        SupExtWebBrowser.SendToExcel(WebWin)
    End Sub

    Private Sub TbrMtx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrMtx.Click
        SupExtWebBrowser.SendToMtext(WebWin)
    End Sub

    Private Sub TbrSav_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrSav.Click
        WebWin.ShowSaveAsDialog()
    End Sub

    Private Sub TbrWrd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        SupExtWebBrowser.SendToWord(WebWin)
    End Sub

    Private Sub NumDec_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumDec.SelectedIndexChanged
        If Not IsInit Then
            SupExtWebBrowser.SetReportDecimals(WebWin, CInt(NumDec.Text))
            ' Before the first report RepTbl is Nothing, so only the new decimals are stored;
            ' after it, the stored table is redrawn with them.
            If RepTbl IsNot Nothing Then SupExtWebBrowser.ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)
        End If
    End Sub

#End Region

End Class
