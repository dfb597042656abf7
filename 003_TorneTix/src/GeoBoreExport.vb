' Exports borehole data from the drawing's borehole block references, either into a running Excel
' instance or as paired header and borehole files. On load the form fills the borehole list from a
' name-to-ObjectId map. Each change to that selection gathers the header field names and hole-data
' column names of the selected boreholes, and the user picks and orders those fields. Accept then
' builds a "Header" table with one row per borehole and a "Boreholes" table with one row per data
' row. Output options are read from the registry on load and saved on close.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports DotNetSupp

Public Class GeoBoreExport
    ''' <summary>
    ''' Stays True until MainForm_Load finishes, so the SelectedIndexChanged events raised by
    ''' SelAll_Click during loading are ignored; the handler is then run once explicitly.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Upper-cased union of header field names seen across evaluations; it is never cleared, so
    ''' fields stay listed after their boreholes are deselected.
    ''' </summary>
    Private HdrFld As New List(Of String)
    ''' <summary>
    ''' Upper-cased union of hole-data column names, kept the same way as HdrFld.
    ''' </summary>
    Private HolFld As New List(Of String)
    ''' <summary>
    ''' Registry subkey and help topic key shared by load, close and help.
    ''' </summary>
    Private ObjKey As String = "GeoBorExp"
    ''' <summary>
    ''' Maps each listed borehole name to its block reference; CorLst entries are looked up here by
    ''' their text, so list order and sorting do not matter.
    ''' </summary>
    Private WrkDic As Dictionary(Of String, ObjectId)

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        ' With no borehole selected, nothing is built and a warning is shown instead.
        If CorLst.SelectedItems.Count > 0 Then
            ' The four fixed columns come first, then the chosen header fields in list order, so
            ' the up and down buttons set the output column order.
            Dim BorHdr As New System.Data.DataTable
            With BorHdr
                .TableName = "Header"
                .Columns.Add("BorNam", GetType(String)) ' Hole Name
                .Columns.Add("BorNor", GetType(String)) ' Northing
                .Columns.Add("BorEas", GetType(String)) ' Easting
                .Columns.Add("BorElv", GetType(String)) ' Elevation
                For Each ColNam As String In HdrLst.SelectedItems
                    .Columns.Add(ColNam, GetType(String))
                Next
            End With
            ' Hole data rows carry the borehole name as their first column so rows from several
            ' boreholes can be told apart in one table.
            Dim BorDat As New System.Data.DataTable
            With BorDat
                .TableName = "Boreholes"
                .Columns.Add("BorNam", GetType(String)) ' Hole Name
                For Each ColNam As String In HolLst.SelectedItems
                    .Columns.Add(ColNam, GetType(String))
                Next
            End With
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Processing: ", CorLst.SelectedItems.Count)
            ' The transaction is needed because the block references and their data are opened
            ' through ObjectId.GetObject inside the loop; nothing is written, and it is committed
            ' once at the end.
            Using WrkTrns As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            For Idx As Integer = 0 To CorLst.Items.Count - 1
                If CorLst.GetSelected(Idx) Then
                    Dim WrkStr As String = CorLst.Items(Idx)
                    Dim WrkBor As ObjectId = WrkDic.Item(WrkStr)
                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Processing Borehole [" & WrkStr & "]" & StrDup(10, " "), False)
                    Dim DbBlkRef As BlockReference = WrkBor.GetObject(OpenMode.ForRead)
                    Dim Holdat As ResultBuffer = DbBlkRef.GetXDataForApplication(GeoBoreSupport.GeoDatNam)
                    Dim HdrTyp As Dictionary(Of String, String) = GeoBoreSupport.GetBoreHead(WrkDic.Item(WrkStr))
                    Dim HolTbl As System.Data.DataTable = GeoBoreSupport.GetBoreData(WrkDic.Item(WrkStr))
                    Dim BorElv As Double = DbBlkRef.Position.Z
                    ' The position maps Y to northing and X to easting; a block at (1000.5,
                    ' 2000.25, 12) gives BorNor "2000.25", BorEas "1000.5" and BorElv "12".
                    Dim WrkRow As DataRow = BorHdr.Rows.Add
                    WrkRow.Item("BorNam") = WrkStr
                    WrkRow.Item("BorNor") = DbBlkRef.Position.Y.ToString
                    WrkRow.Item("BorEas") = DbBlkRef.Position.X.ToString
                    WrkRow.Item("BorElv") = DbBlkRef.Position.Z.ToString
                    Dim BorTbl As Dictionary(Of String, String) = GeoBoreSupport.GetBoreHead(WrkDic.Item(WrkStr))
                    ' Only header values whose key matches a chosen column, ignoring case, are
                    ' copied. The row indexer finds the column by the original-cased key because
                    ' DataTable column lookup falls back to a case-insensitive match.
                    For Each SrcFld As KeyValuePair(Of String, String) In BorTbl
                        Dim AddFld As Boolean = False
                        For Each DstFld As System.Data.DataColumn In BorHdr.Columns
                            If DstFld.ColumnName.ToUpper = SrcFld.Key.ToUpper Then
                                AddFld = True
                                Exit For
                            End If
                        Next
                        If AddFld Then
                            WrkRow.Item(SrcFld.Key) = BorTbl.Item(SrcFld.Key)
                        End If
                    Next
                    ' Each hole-data row becomes one output row. A borehole with three data rows
                    ' adds three rows, each starting with its name, and unchosen columns are
                    ' skipped through the case-insensitive Contains check.
                    For Idy As Integer = 0 To HolTbl.Rows.Count - 1
                        Dim NewRow As DataRow = BorDat.Rows.Add
                        NewRow.Item("BorNam") = WrkStr
                        For Each SrcFld As System.Data.DataColumn In HolTbl.Columns
                            If BorDat.Columns.Contains(SrcFld.ColumnName) Then
                                NewRow.Item(SrcFld.ColumnName) = HolTbl.Rows(Idy).Item(SrcFld.ColumnName).ToString
                            End If
                        Next
                    Next
                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
                End If
            Next
                WrkTrns.Commit()
            End Using
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt())
            ' Excel output attaches to an already running Excel through GetObject. If none is
            ' running, or any sheet step throws, the error is echoed and the form still closes.
            If OptExl.Checked Then
                Dim XlsApp As Object
                Try
                    XlsApp = GetObject(, "Excel.Application")
                    ' Each table gets a new named sheet, is copied to the clipboard by SaveClip,
                    ' then pasted into the active sheet, and its columns are autofitted.
                    XlsApp.Worksheets.Add.Name = BorHdr.TableName
                    XlsApp.Worksheets(BorHdr.TableName).Activate()
                    GenDataTable.SaveClip(BorHdr)
                    XlsApp.ActiveSheet.Paste
                    XlsApp.Selection.Columns.AutoFit()
                    XlsApp.Worksheets.Add.Name = BorDat.TableName
                    XlsApp.Worksheets(BorDat.TableName).Activate()
                    GenDataTable.SaveClip(BorDat)
                    XlsApp.ActiveSheet.Paste
                    XlsApp.Selection.Columns.AutoFit()
                Catch exErr As Exception
                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Error Creating or Populating Sheets", True)
                Finally
                    XlsApp = Nothing
                End Try
            Else
                ' FolVal.Text is used as a prefix and should end with a separator, which
                ' FolSel_Click ensures. Index 0 writes CSV, 1 HTML and 2 XML, and any other index
                ' writes nothing.
                Select Case FmtLst.SelectedIndex
                    Case Is = 0
                        Call GenDataTable.SaveCSV(BorHdr, FolVal.Text + "header.csv")
                        Call GenDataTable.SaveCSV(BorDat, FolVal.Text + "borehole.csv")
                    Case Is = 1
                        Call GenDataTable.SaveHTML(BorHdr, FolVal.Text + "header.htm")
                        Call GenDataTable.SaveHTML(BorDat, FolVal.Text + "borehole.htm")
                    Case Is = 2
                        Call GenDataTable.SaveXML(BorHdr, FolVal.Text + "header.xml")
                        Call GenDataTable.SaveXML(BorDat, FolVal.Text + "borehole.xml")
                End Select
            End If
            Me.Close()
        Else
            MsgBox("Nothing to Do!", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    Private Sub CorLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CorLst.SelectedIndexChanged
        ' Rebuilds the header and hole field lists from every selected borehole. Each SetSelected
        ' call on CorLst raises this event, so the scan repeats once per selection change.
        If Not IsInit Then
            SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Evaluating: ", CorLst.SelectedItems.Count)
            Using WrkTrns As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            For Idx As Integer = 0 To CorLst.Items.Count - 1
                If CorLst.GetSelected(Idx) Then
                    Dim WrkStr As String = CorLst.Items(Idx)
                    Dim HdrDct As Dictionary(Of String, String) = GeoBoreSupport.GetBoreHead(WrkDic.Item(WrkStr))
                    For Each HdrKey As KeyValuePair(Of String, String) In HdrDct
                        Dim FldNam As String = HdrKey.Key.ToUpper
                        If Not HdrFld.Contains(FldNam) Then
                            HdrFld.Add(FldNam)
                        End If
                    Next
                    Dim HolTbl As System.Data.DataTable = GeoBoreSupport.GetBoreData(WrkDic.Item(WrkStr))
                    For Each BorCol As System.Data.DataColumn In HolTbl.Columns
                        Dim FldNam As String = BorCol.ColumnName.ToUpper
                        If Not HolFld.Contains(FldNam) Then
                            HolFld.Add(FldNam)
                        End If
                    Next
                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
                End If
            Next
                WrkTrns.Commit()
            End Using
            SupExtEditor.ProgressStop(SupExtEditor.ActEdt())
            ' Both field lists are refilled from the accumulated names and fully selected, which
            ' drops any earlier ordering or deselection the user made.
            HdrLst.Items.Clear()
            HdrLst.Items.AddRange(HdrFld.ToArray)
            Call HdrAll_Click(Nothing, Nothing)
            HolLst.Items.Clear()
            HolLst.Items.AddRange(HolFld.ToArray)
            Call HolAll_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub FolSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolSel.Click
        Using FbdExp As New FolderBrowserDialog With {.Description = "Select Folder", .ShowNewFolderButton = False}
            If FolVal.Text.Length > 0 Then
                FbdExp.SelectedPath = FolVal.Text
            End If
            Dim FbdRes As DialogResult = FbdExp.ShowDialog
            If FbdRes = Windows.Forms.DialogResult.OK Then
                ' The trailing separator is trimmed and added back, so the path ends in exactly
                ' one separator and the Accept file names can be appended directly.
                FolVal.Text = FbdExp.SelectedPath.TrimEnd(System.IO.Path.DirectorySeparatorChar) & System.IO.Path.DirectorySeparatorChar
            End If
        End Using
    End Sub
    Private Sub HdrAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HdrAll.Click
        For Idx As Integer = 0 To HdrLst.Items.Count - 1
            HdrLst.SetSelected(Idx, True)
        Next
    End Sub
    Private Sub HdrDnn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HdrDnn.Click
        ' Moves the first selected item down one place by relying on the selection moving with the
        ' item. With [A,B,C] and B selected, C is inserted at index 1 to give [A,C,B,C], B's index
        ' becomes 2, and the trailing C at 3 is removed, leaving [A,C,B].
        If HdrLst.SelectedIndex >= 0 AndAlso HdrLst.SelectedIndex < HdrLst.Items.Count - 1 Then
            HdrLst.Items.Insert(HdrLst.SelectedIndex, HdrLst.Items(HdrLst.SelectedIndex + 1))
            HdrLst.Items.RemoveAt(HdrLst.SelectedIndex + 1)
        End If
    End Sub
    Private Sub HdrNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HdrNon.Click
        For Idx As Integer = 0 To HdrLst.Items.Count - 1
            HdrLst.SetSelected(Idx, False)
        Next
    End Sub
    Private Sub HdrUpp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HdrUpp.Click
        ' Moves the first selected item up one place. With [A,B,C] and B selected, A is inserted
        ' at index 2 to give [A,B,A,C], then index 0 is removed, leaving [B,A,C].
        If HdrLst.SelectedIndex > 0 Then
            HdrLst.Items.Insert(HdrLst.SelectedIndex + 1, HdrLst.Items(HdrLst.SelectedIndex - 1))
            HdrLst.Items.RemoveAt(HdrLst.SelectedIndex - 1)
        End If
    End Sub
    Private Sub HolAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HolAll.Click
        For Idx As Integer = 0 To HolLst.Items.Count - 1
            HolLst.SetSelected(Idx, True)
        Next
    End Sub
    Private Sub HolDnn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HolDnn.Click
        ' Same swap as HdrDnn_Click, applied to the hole-data field list.
        If HolLst.SelectedIndex >= 0 AndAlso HolLst.SelectedIndex < HolLst.Items.Count - 1 Then
            HolLst.Items.Insert(HolLst.SelectedIndex, HolLst.Items(HolLst.SelectedIndex + 1))
            HolLst.Items.RemoveAt(HolLst.SelectedIndex + 1)
        End If
    End Sub
    Private Sub HolNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HolNon.Click
        For Idx As Integer = 0 To HolLst.Items.Count - 1
            HolLst.SetSelected(Idx, False)
        Next
    End Sub
    Private Sub HolUpp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HolUpp.Click
        ' Same swap as HdrUpp_Click, applied to the hole-data field list.
        If HolLst.SelectedIndex > 0 Then
            HolLst.Items.Insert(HolLst.SelectedIndex + 1, HolLst.Items(HolLst.SelectedIndex - 1))
            HolLst.Items.RemoveAt(HolLst.SelectedIndex - 1)
        End If
    End Sub
    ''' <summary>
    ''' Saves the output choice and file format so the next load restores them.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "OptExl", OptExl.Checked)
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "OptFil", OptFil.Checked)
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "FmtLst", FmtLst.SelectedIndex)
    End Sub
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then
            GenForms.SetDark(Me, AppSupport.AppUseBlu)
        End If
        If System.Diagnostics.Debugger.IsAttached = False Then
            Me.Text = "C3DTools " + Me.Text
        End If
        ' Defaults on first use are Excel output and format index 0.
        OptExl.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "OptExl", True)
        OptFil.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "OptFil", False)
        FmtLst.SelectedIndex = GenRegistry.RegGetValue("C3DTools", ObjKey, "FmtLst", 0)
        Using WrkTrns As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' CoresInDrawing is called inside a transaction, and the names are sorted in the list
            ' after they are added.
            WrkDic = GeoBoreSupport.CoresInDrawing()
            If WrkDic.Count > 0 Then
                For Each WrkCor As KeyValuePair(Of String, ObjectId) In WrkDic
                    CorLst.Items.Add(WrkCor.Key)
                Next
                CorLst.Sorted = True
            End If
            WrkTrns.Commit()
        End Using
        ' Selects every borehole while IsInit is still True, so no evaluation runs until the
        ' single explicit call after IsInit is cleared.
        Call SelAll_Click(Nothing, Nothing)
        FolVal.Text = SupExtEditor.Prefix(SupExtEditor.ActEdt)
        IsInit = False
        Call CorLst_SelectedIndexChanged(Nothing, Nothing)
    End Sub
    Private Sub OptFil_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptFil.CheckedChanged
        ' Folder and format controls apply only to file output, so they follow the OptFil state.
        FolLbl.Enabled = OptFil.Checked
        FolSel.Enabled = OptFil.Checked
        FmtLbl.Enabled = OptFil.Checked
        FmtLst.Enabled = OptFil.Checked
    End Sub
    Private Sub SelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelAll.Click
        For Idx As Integer = 0 To CorLst.Items.Count - 1
            CorLst.SetSelected(Idx, True)
        Next
    End Sub
    Private Sub SelNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelNon.Click
        For Idx As Integer = 0 To CorLst.Items.Count - 1
            CorLst.SetSelected(Idx, False)
        Next
    End Sub
    Private Sub SelDwg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelDwg.Click
        ' The form is hidden while the user picks in the drawing and is shown again whatever the
        ' prompt result.
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        Dim FltLst As New List(Of TypedValue)
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Select Boreholes Process ...", True)
        ' The filter accepts only block inserts that carry extended data registered under
        ' GeoBoreSupport.GeoDatNam.
        FltLst.Add(New TypedValue(DxfCode.Start, "INSERT"))
        FltLst.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, GeoBoreSupport.GeoDatNam))
        Dim SelFlt As SelectionFilter = New SelectionFilter(FltLst.ToArray)
        Dim SelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SelFlt)
        If SelRes.Status = PromptStatus.OK Then
            Dim BorLst As New List(Of ObjectId)(SelRes.Value.GetObjectIds)
            Using WrkTrns As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                For Each BorId As ObjectId In BorLst
                    Dim DbBlkRef As BlockReference = BorId.GetObject(OpenMode.ForRead)
                    ' Element 0 of the extended data is the application name, so element 1 is the
                    ' first value. GenStrings.SplitLast with "¦" takes the borehole name from it.
                    Dim FldDta As Array = DbBlkRef.GetXDataForApplication(GeoBoreSupport.GeoDatNam).AsArray
                    Dim WrkStr As String = GenStrings.SplitLast(CType(FldDta(1), TypedValue).Value.ToString, "¦")
                    For Idx As Integer = 0 To CorLst.Items.Count - 1
                        ' A list entry matches only if it equals the upper-cased name. Matches are
                        ' added to the current selection, and earlier selections are kept.
                        If CorLst.Items(Idx) = WrkStr.ToUpper Then
                            CorLst.SetSelected(Idx, True)
                        End If
                    Next
                Next
                WrkTrns.Commit()
            End Using
        End If
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
    End Sub
End Class
