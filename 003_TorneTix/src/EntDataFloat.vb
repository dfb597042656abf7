' Provides a floating form for viewing and editing the named data tables attached to a single
' selected drawing entity. When the document's implied selection changes, SelChanged lists the
' entity's tables in TblNam; choosing a table runs FillDataGrid, which loads key/value rows into
' WrkGrd. ObjSav_Click writes the grid back through EntityData and can also push matching values
' into block attributes. ActOid holds the entity the grid belongs to and is Null whenever anything
' other than exactly one object is selected. XdaAct records whether the loaded table allows rows
' to be added, inserted or deleted.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports DotNetSupp

Public Class EntDataFloat

    ''' <summary>
    ''' Entity whose data the grid shows; reset to Null when the selection is not exactly one
    ''' object, which makes the save and fill methods do nothing.
    ''' </summary>
    Private ActOid As ObjectId = ObjectId.Null
    ''' <summary>
    ''' Used both as the registry key for the saved SynAtt setting and as the help topic passed to
    ''' ShowHelp.
    ''' </summary>
    Private ObjKey As String = "EntDatEdt"
    ''' <summary>
    ''' True when the loaded table name starts with "XD"; set by FillDataGrid and read by
    ''' ResGrdButtons to enable the row add, insert and delete buttons.
    ''' </summary>
    Private XdaAct As Boolean = False

    Private Sub AddDocEvents(ByRef PrcDoc As Document)
        ' One handler per document; DocCreated attaches it to documents opened later, and
        ' MainForm_Disposed detaches it from every open document.
        AddHandler PrcDoc.ImpliedSelectionChanged, AddressOf SelChanged
    End Sub

    Private Sub ClpCut_Click(sender As Object, e As EventArgs) Handles ClpCut.Click
        SupExtDataGrid.Cut(WrkGrd)
    End Sub

    Private Sub ClpCpy_Click(sender As Object, e As EventArgs) Handles ClpCpy.Click
        SupExtDataGrid.Copy(WrkGrd)
    End Sub

    Private Sub ClpPst_Click(sender As Object, e As EventArgs) Handles ClpPst.Click
        SupExtDataGrid.Paste(WrkGrd)
    End Sub

    Private Sub ExpExl_Click(sender As Object, e As EventArgs) Handles ExpExl.Click
        SupExtDataGrid.SendToExcel(WrkGrd, False)
    End Sub

    Private Sub ExpTbl_Click(sender As Object, e As EventArgs) Handles ExpTbl.Click
        ' The form runs outside a command, so the active document has to be locked before the
        ' table is written into the drawing.
        Using Core.Application.DocumentManager.MdiActiveDocument.LockDocument
            SupExtDataGrid.SendToTable(WrkGrd)
        End Using
    End Sub

    Private Sub ExpWrd_Click(sender As Object, e As EventArgs) Handles ExpWrd.Click
        SupExtDataGrid.SendToWord(WrkGrd, False)
    End Sub

    Private Sub DocCreated(sender As Object, e As DocumentCollectionEventArgs)
        ' Add our handlers to this new document
        AddDocEvents(e.Document)
    End Sub


    Private Sub MainForm_Disposed(sender As Object, e As EventArgs) Handles MyBase.Disposed
        ' Remove our event-handler
        RemoveHandler Core.Application.DocumentManager.DocumentCreated, AddressOf DocCreated
        ' Unhooks the selection handler from each open document so closed forms get no further
        ' selection events.
        For Each OpnDoc As Document In Core.Application.DocumentManager
            RemoveHandler OpnDoc.ImpliedSelectionChanged, AddressOf SelChanged
        Next
        ' Saves the attribute-sync checkbox so MainForm_Load can restore it the next time the form
        ' opens.
        GenRegistry.RegPutValue("C3DTools", ObjKey, "SynAtt", SynAtt.Checked)
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        If ActEdt.DarkTheme Then
            GenForms.SetDark(Me, AppUseBlu)
        End If

        If Not Debugger.IsAttached Then
            Me.Text = "C3DTools " & Me.Text
        End If

        ' Add our handlers to new documents
        AddHandler Core.Application.DocumentManager.DocumentCreated, AddressOf DocCreated
        ' Add our handlers to the active document
        With Core.Application.DocumentManager
            ' Only the active document is hooked here; documents created later are hooked through
            ' DocCreated.
            AddDocEvents(.MdiActiveDocument)
        End With

        SynAtt.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "SynAtt", False)

        ' Loads the grid from whatever is already selected when the form opens.
        SelChanged(Nothing, Nothing)

    End Sub

    Private Sub MainForm_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Stretches the table combo across the grid width, less the label width and a 10-pixel
        ' gap.
        TblNam.Width = WrkGrd.Width - TblLbl.Width - 10
        WrkGrd.AutoResizeColumns()
    End Sub

    Private Sub ObjSav_Click(sender As Object, e As EventArgs) Handles ObjSav.Click
        Dim ActObj As Entity
        Dim NewDic As Dictionary(Of String, String)
        Dim ActBrf As BlockReference
        Dim AttMod As Boolean
        Dim AttDat As Dictionary(Of String, String)
        Dim AttRow As Integer
        Dim FldKey As String
        Dim FldVal As String

        ' Does nothing unless SelChanged found exactly one selected object.
        If ActOid.IsValid Then
            Using ActTrx As Transaction = ActDbs.TransactionManager.StartTransaction
                Using ActDoc.LockDocument
                    ActObj = ActOid.GetObject(OpenMode.ForWrite)
                    If WrkGrd.Rows.Count > 0 Then
                        ' Keys compare without regard to case, so rows named "Tag" and "TAG"
                        ' clash, and Add throws on the second one.
                        NewDic = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                        For AttRow = 0 To WrkGrd.Rows.Count - 1
                            FldKey = WrkGrd.Rows(AttRow).Cells(0).Value.ToString.Trim
                            FldVal = ""
                            ' Empty value cells are stored as "".
                            If WrkGrd.Rows(AttRow).Cells(1).Value <> Nothing Then FldVal = WrkGrd.Rows(AttRow).Cells(1).Value.ToString.Trim
                            If ActEdt.DarkTheme Then
                                ' Returns edited cells from the red set in WrkGrd_CellEndEdit to
                                ' the normal text colour, so any red left behind marks an unsaved
                                ' value.
                                WrkGrd.Item(1, AttRow).Style.ForeColor = Color.FromArgb(240, 240, 240)
                            Else
                                WrkGrd.Item(1, AttRow).Style.ForeColor = SystemColors.WindowText
                            End If
                            NewDic.Add(FldKey, FldVal)
                        Next AttRow
                        ' Writes the whole grid, in row order, as the contents of the table chosen
                        ' in TblNam.
                        EntityData.SetDataDict(ActOid, TblNam.Text, NewDic)
                        If TypeOf ActObj Is BlockReference Then
                            ' selected object is a Block Reference
                            If SynAtt.Checked Then
                                AttMod = False
                                ActBrf = ActObj
                                AttDat = SupExtBlockRef.GetAttributes(ActBrf)
                                For Each Curr As KeyValuePair(Of String, String) In NewDic
                                    ' Only attributes whose tag matches a grid key are changed;
                                    ' other attributes and grid keys with no attribute are left
                                    ' alone.
                                    If AttDat.ContainsKey(Curr.Key) Then
                                        AttDat(Curr.Key) = NewDic(Curr.Key)
                                        AttMod = True
                                    End If
                                Next
                                ' Attributes are written back only if at least one tag matched.
                                If AttMod Then SupExtBlockRef.SetAttributes(ActBrf, AttDat)
                            End If
                        End If
                    Else
                        ' With the grid empty, the object's xdata under this fixed application
                        ' name is removed, whichever table is selected.
                        SupExtEntity.XdataDelete(ActObj, "DSMW_XDATA")
                    End If
                End Using
                ' Commit happens after the document lock is released; without it the changes made
                ' in the transaction are lost.
                ActTrx.Commit()
            End Using
            StaLab.Text = "(1) Object Saved"
        End If
    End Sub

    Private Sub PrtDat_Click(sender As Object, e As EventArgs) Handles PrtDat.Click
        SupExtDataGrid.SendToBrowser(WrkGrd)
    End Sub

    Private Sub RowAdd_Click(sender As Object, e As EventArgs) Handles RowAdd.Click
        Dim NewKey As String
        Dim ChkRow As Integer

        NewKey = InputBox("Field Name", "Extended Data")
        If NewKey.Length > 0 Then

            ChkRow = -1
            For Curr As Integer = 0 To WrkGrd.Rows.Count - 1
                ' The match ignores case: typing "name" when a row "Name" exists gives "NAME" =
                ' "NAME" and reports a duplicate.
                If WrkGrd.Item(0, Curr).Value.ToString.ToUpper = NewKey.ToUpper Then
                    ChkRow = Curr
                    Exit For
                End If
            Next Curr
            If ChkRow = -1 Then
                WrkGrd.Rows.Add(New Object() {NewKey, ""})
                ' Scrolls the new row, now the last one, into view.
                WrkGrd.FirstDisplayedScrollingRowIndex = WrkGrd.RowCount - 1
            Else
                WrkGrd.FirstDisplayedScrollingRowIndex = ChkRow
                MsgBox("Field Already Exists", MsgBoxStyle.Exclamation, Me.Text)
            End If
            ' Opens the current cell for editing without selecting its text.
            WrkGrd.BeginEdit(False)
        End If
        WrkGrd.Focus()
    End Sub

    Private Sub RowDel_Click(sender As Object, e As EventArgs) Handles RowDel.Click
        SupExtDataGrid.RowDelete(WrkGrd)
    End Sub
    Private Sub RowDwn_Click(sender As Object, e As EventArgs) Handles RowDwn.Click
        SupExtDataGrid.MoveRowsDown(WrkGrd)
    End Sub

    Private Sub RowIns_Click(sender As Object, e As EventArgs) Handles RowIns.Click
        Dim NewKey As String
        Dim ChkRow As Integer

        NewKey = InputBox("Field Name", "Extended Data")
        ' Same as RowAdd_Click, except that the new row goes above the current row when there is
        ' one.
        If NewKey.IsValid Then

            ChkRow = -1
            For Curr As Integer = 0 To WrkGrd.Rows.Count - 1
                If WrkGrd.Item(0, Curr).Value.ToString.ToUpper = NewKey.ToUpper Then
                    ChkRow = Curr
                    Exit For
                End If
            Next Curr
            If ChkRow = -1 AndAlso WrkGrd.CurrentRow Is Nothing Then
                WrkGrd.Rows.Add(New Object() {NewKey, ""})
                WrkGrd.FirstDisplayedScrollingRowIndex = WrkGrd.RowCount - 1
            ElseIf ChkRow = -1 Then
                ' Inserting at the current row's index pushes that row down by one, so the new
                ' blank row sits at CurrentRow.Index - 1. For example, with row 2 current, the new
                ' row becomes 2 and the old one becomes 3.
                WrkGrd.Rows.Insert(WrkGrd.CurrentRow.Index, 1)
                WrkGrd.Item(0, WrkGrd.CurrentRow.Index - 1).Value = NewKey
                WrkGrd.Item(1, WrkGrd.CurrentRow.Index - 1).Value = ""
                WrkGrd.FirstDisplayedScrollingRowIndex = WrkGrd.CurrentRow.Index - 1
            Else
                WrkGrd.FirstDisplayedScrollingRowIndex = ChkRow
                MsgBox("Field Already Exists", MsgBoxStyle.Exclamation, Me.Text)
            End If
            WrkGrd.BeginEdit(False)
        End If
        WrkGrd.Focus()
    End Sub

    Private Sub RowUpp_Click(sender As Object, e As EventArgs) Handles RowUpp.Click
        SupExtDataGrid.MoveRowsUp(WrkGrd)
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(ActEdt, ObjKey)
    End Sub

    Private Sub SrtAsc_Click(sender As Object, e As EventArgs) Handles SrtAsc.Click
        SupExtDataGrid.Sort(WrkGrd, 0, "A")
    End Sub

    Private Sub TblNam_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TblNam.SelectedIndexChanged
        FillDataGrid()
    End Sub

    Private Sub WrkGrd_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles WrkGrd.CellEndEdit
        ' Red marks a cell as changed since it was last loaded or saved.
        WrkGrd.Item(e.ColumnIndex, e.RowIndex).Style.ForeColor = Color.Red
    End Sub

    Private Sub WrkGrd_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles WrkGrd.CellEnter
        ' Overwrites the "(1) Object Saved" message once the user returns to the grid.
        StaLab.Text = "(1) Objects Selected"
    End Sub

    Private Sub WrkGrd_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles WrkGrd.RowsAdded
        ResGrdButtons()
    End Sub

    Private Sub WrkGrd_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles WrkGrd.RowsRemoved
        ResGrdButtons()
    End Sub

    Private Sub FillDataGrid()
        Dim DatDic As Dictionary(Of String, String)
        If ActOid.IsValid Then
            ' Clearing and adding rows raises RowsRemoved and RowsAdded, which reset the toolbar
            ' buttons through ResGrdButtons.
            WrkGrd.Rows.Clear()
            WrkGrd.Enabled = True
            DatDic = EntityData.GetDataDict(ActOid, TblNam.Text)
            For Each Curr As KeyValuePair(Of String, String) In DatDic
                WrkGrd.Rows.Add(New Object() {Curr.Key, Curr.Value})
            Next
            ' For example, "XD¦DSMW_XDATA" starts with "XD" and allows adding, inserting and
            ' deleting rows; any other table keeps its existing fields and only allows their
            ' values to be edited.
            XdaAct = IIf(TblNam.Text.StartsWith("XD"), True, False)
            RowAdd.Enabled = XdaAct
            RowDel.Enabled = XdaAct
            RowIns.Enabled = XdaAct
            WrkGrd.Focus()
        End If

    End Sub

    Private Sub ResGrdButtons()
        ' Row-editing buttons follow XdaAct, while every other action needs at least one row in
        ' the grid.
        Dim GrdFilled As Boolean = WrkGrd.RowCount > 0
        ObjSav.Enabled = GrdFilled
        RowAdd.Enabled = XdaAct
        RowIns.Enabled = XdaAct
        RowDel.Enabled = XdaAct
        RowUpp.Enabled = GrdFilled
        RowDwn.Enabled = GrdFilled
        SrtAsc.Enabled = GrdFilled
        PrtDat.Enabled = GrdFilled
        ExpTbl.Enabled = GrdFilled
        ExpWrd.Enabled = GrdFilled
        ExpExl.Enabled = GrdFilled
        ClpCut.Enabled = GrdFilled
        ClpCpy.Enabled = GrdFilled
        ClpPst.Enabled = GrdFilled
    End Sub

    Private Sub SelChanged(sender As Object, e As EventArgs)
        Dim SelObj As PromptSelectionResult
        Dim SelSet As SelectionSet
        Dim SelOid As ObjectIdCollection
        Dim DatTab As List(Of String)
        Dim GrdFill As Boolean = False
        ' Status and table list are reset first, so a cleared selection leaves them empty.
        TblNam.Items.Clear()
        StaLab.Text = "(0) Objects Selected"
        SelObj = ActEdt.SelectImplied
        If SelObj.Value IsNot Nothing Then
            SelSet = SelObj.Value
            SelOid = New ObjectIdCollection(SelSet.GetObjectIds)
            ' For example, three selected objects show "(3) Objects Selected", and the block below
            ' then clears and disables the grid.
            StaLab.Text = "(" & SelOid.Count.ToString & ") Objects Selected"
            If SelOid.Count = 1 Then
                Using ActTrx As Transaction = ActDbs.TransactionManager.StartTransaction
                    Using ActDoc.LockDocument
                        ' ActOid must be set before SelectedIndex is assigned below, because that
                        ' assignment raises SelectedIndexChanged and FillDataGrid reads ActOid
                        ' inside this transaction.
                        ActOid = SelOid.Item(0)
                        DatTab = EntityData.TableList(ActOid)
                        TblNam.Items.AddRange(DatTab.ToArray)
                        ' An object with no tables is offered the default xdata table so the user
                        ' can start adding fields.
                        If TblNam.Items.Count = 0 Then TblNam.Items.Add("XD¦DSMW_XDATA")
                        TblNam.SelectedIndex = 0
                        ' Attribute sync only applies to block references, matching the type check
                        ' in ObjSav_Click.
                        If ActOid.ObjectClass.Name = "AcDbBlockReference" Then
                            SynAtt.Enabled = True
                        Else
                            SynAtt.Enabled = False
                        End If
                    End Using
                End Using
                WrkGrd.Enabled = True
                TooBar.Enabled = True
                ResGrdButtons()
                GrdFill = True
            End If
        End If
        ' Covers both an empty selection and a selection of more than one object.
        If GrdFill = False Then
            WrkGrd.Rows.Clear()
            WrkGrd.Enabled = False
            TooBar.Enabled = False
            ActOid = ObjectId.Null
        End If
    End Sub

End Class
