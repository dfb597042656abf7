' Dialog that keeps named layer orders and applies one to the draw order of model-space objects.
' Orders are held in WrkDic as comma-joined layer names: MainForm_Load reads them from XRecords
' under DicNam, the Ord buttons edit them in memory, and Accept_Click writes them all back and
' prunes the deleted ones. LayLst shows the chosen order's layers, checked ones first in priority
' order; the Mov, Lay and Sel handlers reshape that list, and OrdSav copies its checked items back
' into the selected order. CnvOld_Click migrates two older storage layouts, and OrdRen_Click is
' the one editor that writes to the drawing before Accept.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports DotNetSupp

Public Class DisOrdByLayer

    'Layer List
    Private WrkLst As List(Of String)

    'XRecord Dictionaries
    Private WrkDic As New SortedDictionary(Of String, String)
    ''' <summary>
    ''' OldOne and OldTwo are legacy dictionary names read only by CnvOld_Click, which removes them
    ''' once converted; DicNam is where every current order is stored.
    ''' </summary>
    Private Const OldOne As String = "DSDOBYLAY10"
    Private Const OldTwo As String = "DSDOBYLAY"
    Private Const DicNam As String = "DSDOBYLAYER"

    'Registry Key
    Private ObjKey As String = "ObjOrdLay"

    Private Sub Accept_Click(sender As Object, e As EventArgs) _
            Handles Accept.Click

        'Data Storage
        Using TrxLoc As Transaction = ActDbs.TransactionManager.StartTransaction()

            'Write XRecord Data
            ActEdt.EchoString("DS> Storing XRecord Dictionary ... ")
            GenSystem.DoEvents()
            ' Every in-memory order is rewritten, including ones whose layer string is still
            ' empty.
            For Each TmpRec As KeyValuePair(Of String, String) In WrkDic
                OrderStore(TmpRec.Key, TmpRec.Value)
            Next
            ' Stored orders that are no longer in memory were deleted in the dialog.
            Dim NodDic As DBDictionary = TrxLoc.GetObject(ActDbs.NamedObjectsDictionaryId, OpenMode.ForRead)
            ' Keys are read from the drawing and compared against memory, so an order removed with
            ' OrdDel only disappears from the drawing here.
            If NodDic.Contains(DicNam) Then
                Dim OrdDic As DBDictionary = TrxLoc.GetObject(NodDic.GetAt(DicNam), OpenMode.ForWrite)
                For Each TmpKey As String In XRecordKeys(ActDbs, DicNam)
                    If Not WrkDic.ContainsKey(TmpKey) Then
                        OrdDic.Remove(TmpKey)
                    End If
                Next
            End If
            ActEdt.EchoString("DS> Storing XRecord Dictionary ... Done.", True)
            GenSystem.DoEvents()

            'Order Selected?
            If OrdLst.SelectedIndex > -1 And _
                LayLst.CheckedItems.Count > 0 Then

                'Process Selected Layers
                ActEdt.EchoString("DS> Ordering Objects ... ")
                GenSystem.DoEvents()

                'Work List
                Dim WrkLst As New List(Of String)
                For Each TmpLay As String In LayLst.CheckedItems
                    WrkLst.Add(TmpLay)
                Next
                ' MoveToTop is applied layer by layer, and each later call lands above the earlier
                ' ones, so the list is reversed first. For checked A, B, C the moves run C, B, A,
                ' leaving A drawn over B over C, which matches the top-down order in LayLst.
                WrkLst.Reverse()

                'Block Table
                Dim BlkTab As BlockTable = ActDbs.BlockTableId.GetObject( _
                    OpenMode.ForWrite)

                'Block Table Record
                Dim BlkRec As BlockTableRecord = BlkTab(BlockTableRecord.ModelSpace).GetObject( _
                    OpenMode.ForWrite)

                'Draw Order Table
                Dim DrwOrd As DrawOrderTable = TrxLoc.GetObject(BlkRec.DrawOrderTableId, OpenMode.ForWrite)

                'Move All Objects by Layer
                ActEdt.ProgressInit("Processing: ", LayLst.CheckedItems.Count)
                For Each TmpLay As String In WrkLst

                    'Select Objects on Work Layer
                    Dim SelRet As PromptSelectionResult
                    Dim SelFil As SelectionFilter
                    Dim SelTyp(1) As TypedValue
                    ' Both filter entries must match, so only entities on this layer and in model
                    ' space are picked; paper-space objects on the same layer are skipped.
                    SelTyp(0) = New TypedValue(DxfCode.LayerName, TmpLay)
                    SelTyp(1) = New TypedValue(DxfCode.LayoutName, "Model")
                    SelFil = New SelectionFilter(SelTyp)
                    SelRet = ActEdt.SelectAll(SelFil)

                    'Make Sure Something is Selected
                    If Not SelRet.Value Is Nothing Then

                        'Move to Top
                        DrwOrd.MoveToTop(New ObjectIdCollection( _
                            SelRet.Value.GetObjectIds))

                    End If

                    'Increment Progress Meter
                    ActEdt.ProgressBump() '+++++++++++++++++++++++++++++++++++

                Next
                ActEdt.ProgressStop() '+++++++++++++++++++++++++++++++++++++++++++++
                ActEdt.EchoString("DS> Ordering Objects ... Done.", True)
                GenSystem.DoEvents()

            Else
                ActEdt.EchoString("DS> No Order Selected or No Layers Checked.")
            End If

            ' The draw-order changes and the removals from the stored dictionary take effect only
            ' at this commit.
            TrxLoc.Commit()

        End Using

        Me.Close()

    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) _
            Handles Cancel.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Splits the comma string and stores each piece as a layer-name typed value in the XRecord
    ''' TmpKey under DicNam. "Walls,Doors" becomes two values; an empty string still splits into one
    ''' empty value.
    ''' </summary>
    Private Sub OrderStore(TmpKey As String, TmpDat As String)

        Using TmpBuf As New ResultBuffer
            For Each TmpVal As String In TmpDat.Split(",")
                TmpBuf.Add(New TypedValue(DxfCode.ExtendedDataLayerName, TmpVal))
            Next
            SupExtDatabase.XRecordSet(ActDbs, DicNam, TmpKey, TmpBuf)
        End Using

    End Sub

    Private Sub CnvOld_Click(sender As Object, e As EventArgs) _
            Handles CnvOld.Click

        'Process XRecord Data
        Dim TmpDbs As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using TrxLoc As Transaction = TmpDbs.TransactionManager.StartTransaction
            Dim TmpDic As DBDictionary = TrxLoc.GetObject(TmpDbs.NamedObjectsDictionaryId, OpenMode.ForWrite)
            ' The OldOne layout is one XRecord holding a flat stream. Code 300 starts a new order
            ' name and clears the layer text, each 301 appends a layer, and 302 closes the order.
            ' So 300 "A", 301 "L1", 301 "L2", 302 yields A = "L1,L2".
            If TmpDic.Contains(OldOne) Then
                Dim TmpRec As Xrecord = TrxLoc.GetObject(TmpDic.GetAt(OldOne), OpenMode.ForWrite)
                Dim WrkArr As Array = TmpRec.Data.AsArray
                If WrkArr.Length > 0 Then
                    Dim TmpKey As String = ""
                    Dim TmpDat As String = ""
                    For Each DatRec As TypedValue In WrkArr
                        Select Case DatRec.TypeCode
                            Case 300
                                TmpKey = DatRec.Value
                                TmpDat = ""
                            Case 301
                                TmpDat &= IIf(GenStrings.IsValid(TmpDat), ",", "")
                                TmpDat &= DatRec.Value
                            Case 302
                                ' An order already in memory under the same name is overwritten
                                ' rather than duplicated.
                                If Not WrkDic.ContainsKey(TmpKey) Then
                                    WrkDic.Add(TmpKey, TmpDat)
                                Else
                                    WrkDic(TmpKey) = TmpDat
                                End If
                                OrderStore(TmpKey, TmpDat)
                        End Select
                    Next
                End If
                ' The old record is removed when this transaction commits, and each converted
                ' order is written to the drawing as it is read.
                TmpDic.Remove(OldOne)
                ListRefresh()
            ElseIf TmpDic.Contains(OldTwo) Then
                ' The OldTwo layout is one XRecord per order. Only records whose first value reads
                ' "2.0" are converted; the remaining values are joined with commas.
                Dim TmpLst As List(Of String) = XRecordKeys(ActDbs, OldTwo)
                If TmpLst.Count > 0 Then
                    For Each TmpKey As String In TmpLst
                        ' The list entries added here are replaced when ListRefresh rebuilds
                        ' OrdLst from WrkDic.
                        OrdLst.Items.Add(TmpKey)
                        Dim TmpBuf As ResultBuffer = SupExtDatabase.XRecordGet(ActDbs, OldTwo, TmpKey)
                        If Not TmpBuf Is Nothing Then
                            Dim TmpArr() As TypedValue = TmpBuf.AsArray
                            If TmpArr(0).Value.ToString = "2.0" Then
                                Dim TmpDat As String = ""
                                For I As Integer = 1 To TmpArr.Length - 1
                                    TmpDat &= IIf(GenStrings.IsValid(TmpDat), ",", "")
                                    TmpDat &= TmpArr(I).Value
                                Next
                                ' Add is used here, so a name already present in WrkDic raises an
                                ' exception instead of being overwritten.
                                WrkDic.Add(TmpKey, TmpDat)
                                OrderStore(TmpKey, TmpDat)
                            End If
                        End If
                    Next
                    TmpDic.Remove(OldTwo)
                    ListRefresh()
                End If
            Else
                ' The transaction is still committed after this message, though nothing was
                ' changed.
                MsgBox("Drawing Contains No Convertable Data", MsgBoxStyle.Exclamation, Text)
            End If
            TrxLoc.Commit()
        End Using

    End Sub

    Private Sub LayInv_Click(sender As Object, e As EventArgs) _
        Handles LayInv.Click

        For RowIdx As Integer = 0 To LayLst.Items.Count - 1
            ' Flips each item's check mark; the order of the items stays the same.
            LayLst.SetItemChecked(RowIdx, Not LayLst.GetItemChecked(RowIdx))
        Next

    End Sub

    Private Sub LayLst_SelectedIndexChanged(sender As Object, e As EventArgs) _
        Handles LayLst.SelectedIndexChanged

        Dim BtnEnb As Boolean
        BtnEnb = LayLst.SelectedItems.Count > 0
        MovBot.Enabled = BtnEnb
        MovDnn.Enabled = BtnEnb
        MovUpp.Enabled = BtnEnb
        MovTop.Enabled = BtnEnb

    End Sub

    Private Sub LayRev_Click(sender As Object, e As EventArgs) _
        Handles LayRev.Click

        ' Checked layers are reversed and moved to the front, and unchecked ones follow in their
        ' current order. For A✓, B, C✓, D the result is C✓, A✓, B, D.
        Dim WrkTru As New List(Of String)
        Dim WrkFal As New List(Of String)

        'Count all Items
        For RowIdx As Integer = 0 To LayLst.Items.Count - 1
            If LayLst.GetItemChecked(RowIdx) Then
                WrkTru.Add(LayLst.Items(RowIdx))
            Else
                WrkFal.Add(LayLst.Items(RowIdx))
            End If
        Next

        WrkTru.Reverse()
        LayLst.Items.Clear()
        For Each LayNam As String In WrkTru
            LayLst.Items.Add(LayNam, True)
        Next
        For Each LayNam As String In WrkFal
            LayLst.Items.Add(LayNam, False)
        Next

    End Sub

    ''' <summary>
    ''' Lists, checked and in first-seen order, only the layers that model-space entities actually
    ''' use. Every other drawing layer from WrkLst is then appended unchecked. If model space is
    ''' empty, LayLst is kept as it was.
    ''' </summary>
    Private Sub LayScn_Click(sender As Object, e As EventArgs) Handles LayScn.Click

        Dim TmpLst As New List(Of String)
        Dim TmpDbs As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using TrxLoc As Transaction = TmpDbs.TransactionManager.StartTransaction
            Dim TmpTab As BlockTable = TmpDbs.BlockTableId.GetObject(OpenMode.ForWrite)
            Dim TmpRec As BlockTableRecord = TmpTab(BlockTableRecord.ModelSpace).GetObject(OpenMode.ForWrite)
            For Each TmpId As ObjectId In TmpRec
                Dim TmpEnt As Entity = TrxLoc.GetObject(TmpId, OpenMode.ForRead)
                Dim TmpLay As String = TmpEnt.Layer
                If Not TmpLst.Contains(TmpLay) Then
                    TmpLst.Add(TmpLay)
                End If
            Next
        End Using
        If TmpLst.Count > 0 Then
            LayLst.Items.Clear()
            For Each TmpLay As String In TmpLst
                LayLst.Items.Add(TmpLay, True)
            Next
            For Each TmpLay As String In WrkLst
                If Not LayLst.Items.Contains(TmpLay) Then
                    LayLst.Items.Add(TmpLay, False)
                End If
            Next
        Else
            MsgBox("No Objects Found", MsgBoxStyle.Exclamation, Text)
        End If

    End Sub

    Private Sub LaySrt_Click(sender As Object, e As EventArgs) _
        Handles LaySrt.Click

        ' Turning Sorted on sorts the items once; turning it off again keeps that order but lets
        ' the move buttons insert at any position afterwards.
        LayLst.Sorted = True
        LayLst.Sorted = False

    End Sub

    ''' <summary>
    ''' Clearing the selection makes OrdLst_SelectedIndexChanged exit early, so LayLst is not
    ''' rebuilt when the order list is refreshed.
    ''' </summary>
    Private Sub ListRefresh()

        OrdLst.Items.Clear()
        For Each TmpChk As KeyValuePair(Of String, String) In WrkDic
            OrdLst.Items.Add(TmpChk.Key)
        Next
        OrdLst.SelectedIndex = -1

    End Sub

    Private Sub MovBot_Click(sender As Object, e As EventArgs) _
        Handles MovBot.Click

        ' The last item cannot move further. A copy is appended at the end and the original
        ' removed; the copy is re-checked from the saved state because inserted items start
        ' unchecked.
        If LayLst.SelectedIndex < LayLst.Items.Count - 1 Then
            Dim TmpVal As Boolean = LayLst.GetItemChecked(LayLst.SelectedIndex)
            LayLst.Items.Insert( _
                LayLst.Items.Count, _
                LayLst.Items(LayLst.SelectedIndex))
            LayLst.Items.RemoveAt(LayLst.SelectedIndex)
            LayLst.SetItemChecked(LayLst.Items.Count - 1, TmpVal)
        End If

    End Sub

    Private Sub MovUpp_Click(sender As Object, e As EventArgs) _
        Handles MovUpp.Click

        ' Swaps the selected layer with the one above by re-inserting the neighbour just below the
        ' selection and removing its old slot. The neighbour's saved check state is then restored
        ' on its new position.
        If LayLst.SelectedIndex > 0 Then
            Dim TmpVal As Boolean = LayLst.GetItemChecked(LayLst.SelectedIndex - 1)
            LayLst.Items.Insert( _
                LayLst.SelectedIndex + 1, _
                LayLst.Items(LayLst.SelectedIndex - 1))
            LayLst.Items.RemoveAt(LayLst.SelectedIndex - 1)
            LayLst.SetItemChecked(LayLst.SelectedIndex + 1, TmpVal)
        End If

    End Sub

    Private Sub MovDnn_Click(sender As Object, e As EventArgs) _
        Handles MovDnn.Click

        ' Mirror of MovUpp: the neighbour below is re-inserted above the selection, its old slot
        ' is removed, and its check state is restored.
        If LayLst.SelectedIndex < LayLst.Items.Count - 1 Then
            Dim TmpVal As Boolean = LayLst.GetItemChecked(LayLst.SelectedIndex + 1)
            LayLst.Items.Insert( _
                LayLst.SelectedIndex, _
                LayLst.Items(LayLst.SelectedIndex + 1))
            LayLst.Items.RemoveAt(LayLst.SelectedIndex + 1)
            LayLst.SetItemChecked(LayLst.SelectedIndex - 1, TmpVal)
        End If

    End Sub

    Private Sub MovTop_Click(sender As Object, e As EventArgs) _
        Handles MovTop.Click

        ' The first item cannot move further. A copy goes to index 0 and the original is removed,
        ' keeping its check state.
        If LayLst.SelectedIndex > 0 Then
            Dim TmpVal As Boolean = LayLst.GetItemChecked(LayLst.SelectedIndex)
            LayLst.Items.Insert( _
                0, _
                LayLst.Items(LayLst.SelectedIndex))
            LayLst.Items.RemoveAt(LayLst.SelectedIndex)
            LayLst.SetItemChecked(0, TmpVal)
        End If

    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) _
            Handles Me.FormClosing

        'Save Registry Data
        GenRegistry.RegPutValue("C3DTools", ObjKey, "SplCon", SplCon.Panel1.Width)

    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) _
            Handles Me.KeyDown

        'Escape
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If

    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) _
        Handles Me.Load

        ' KeyPreview, set at the end of Load, lets this form see Escape even while a child control
        ' has focus.
        If ActEdt.DarkTheme Then
            GenForms.SetDark(Me, AppUseBlu)
        End If
        If Not System.Diagnostics.Debugger.IsAttached Then
            Text = "C3DTools " & Text
        End If

        'Load Registry Data
        SplCon.SplitterDistance = GenRegistry.RegGetValue("C3DTools", ObjKey, "SplCon", SplCon.Panel1.Width)

        'Load Defaults
        Using TrxLoc As Transaction = ActDbs.TransactionManager.StartTransaction
            ' Each stored XRecord's values are joined with commas into WrkDic, the inverse of
            ' OrderStore.
            Dim ObjLst As List(Of String) = XRecordKeys(ActDbs, DicNam)
            If ObjLst.Count > 0 Then
                For Each TmpKey As String In ObjLst
                    Dim TmpBuf As ResultBuffer = SupExtDatabase.XRecordGet(ActDbs, DicNam, TmpKey)
                    If Not TmpBuf Is Nothing Then
                        OrdLst.Items.Add(TmpKey)
                        Dim TmpStr As String = ""
                        For Each TmpVal As TypedValue In TmpBuf
                            TmpStr &= IIf(GenStrings.IsValid(TmpStr), ",", "") _
                                & TmpVal.Value
                        Next
                        WrkDic.Add(TmpKey, TmpStr)
                    End If
                Next
                ListRefresh()
            End If
            ' The layers arrive sorted and all unchecked until an order is selected.
            Me.WrkLst = LayerList(ActDbs, False)
            WrkLst.Sort()
            LayLst.Items.AddRange(WrkLst.ToArray)
            TrxLoc.Commit()
        End Using
        ' The name box is prefilled with a date-time key, so Add or Copy works without typing a
        ' name.
        AddNam.Text = GenDateTime.DateTimeKey
        Me.KeyPreview = True

    End Sub

    Private Sub OrdAdd_Click(sender As Object, e As EventArgs) _
        Handles OrdAdd.Click

        If GenStrings.IsValid(AddNam.Text) Then
            If Not WrkDic.ContainsKey(AddNam.Text) Then
                ' A new order starts with no layers, and it exists only in memory until Accept.
                WrkDic.Add(AddNam.Text, "")
                ListRefresh()
            Else
                MsgBox("Name Already Exists", MsgBoxStyle.Exclamation, Text)
            End If
        Else
            MsgBox("Invalid Name Specified", MsgBoxStyle.Exclamation, Text)
        End If

    End Sub

    Private Sub OrdCpy_Click(sender As Object, e As EventArgs) _
        Handles OrdCpy.Click

        If GenStrings.IsValid(AddNam.Text) Then
            If Not WrkDic.ContainsKey(AddNam.Text) Then
                If OrdLst.SelectedIndex > -1 Then
                    ' Duplicates the selected order's layer string under the new name; the source
                    ' entry is left unchanged.
                    WrkDic.Add(AddNam.Text, WrkDic(OrdLst.Text))
                    ListRefresh()
                Else
                    MsgBox("No Source Selected", MsgBoxStyle.Exclamation, Text)
                End If
            Else
                MsgBox("Name Already Exists", MsgBoxStyle.Exclamation, Text)
            End If
        Else
            MsgBox("Invalid Name Specified", MsgBoxStyle.Exclamation, Text)
        End If

    End Sub

    Private Sub OrdDel_Click(sender As Object, e As EventArgs) _
        Handles OrdDel.Click

        ' Only removes the order from memory; Accept_Click deletes the matching XRecord.
        WrkDic.Remove(OrdLst.Text)
        ListRefresh()

    End Sub

    Private Sub OrdLst_SelectedIndexChanged(sender As Object, e As EventArgs) _
            Handles OrdLst.SelectedIndexChanged

        If OrdLst.SelectedIndex = -1 Then Exit Sub

        'Generate CheckedListBox Data
        LayLst.Items.Clear()

        ' Rebuild rule: stored layers that still exist in the drawing come first, checked, in
        ' stored order and without repeats, then every other layer follows unchecked in sorted
        ' order. With stored "B,X,A" and layers A, B, C the list becomes B✓, A✓, C; X is dropped
        ' because the drawing lacks it.
        Dim TmpDat As String = WrkDic(OrdLst.Text)
        Dim OrdArr() As String = TmpDat.Split(",")
        For Each TmpItm As String In OrdArr
            If WrkLst.Contains(TmpItm) Then
                If Not LayLst.Items.Contains(TmpItm) Then
                    LayLst.Items.Add(TmpItm, True)
                End If
            End If
        Next
        For Each TmpLay As String In WrkLst
            If Not LayLst.Items.Contains(TmpLay) Then
                LayLst.Items.Add(TmpLay, False)
            End If
        Next

    End Sub

    Private Sub OrdRen_Click(sender As Object, e As EventArgs) _
        Handles OrdRen.Click

        'Rename Dictionary Data
        If OrdLst.SelectedItems.Count = 1 Then
            If GenStrings.IsValid(AddNam.Text) Then
                Dim OldNam As String = OrdLst.Text
                Dim NewNam As String = AddNam.Text
                If Not WrkDic.ContainsKey(NewNam) Then
                    Using TrxLoc As Transaction = ActDbs.TransactionManager.StartTransaction
                        XRecordRename(ActDbs, DicNam, OldNam, NewNam)
                        TrxLoc.Commit()
                    End Using
                    SupExtDictionary.Rename(WrkDic, OldNam, NewNam)
                    AddNam.Text = GenDateTime.DateTimeKey
                    ListRefresh()
                End If
            End If
        End If

    End Sub

    Private Sub OrdSav_Click(sender As Object, e As EventArgs) _
        Handles OrdSav.Click

        'Update Dictionary Data
        Dim TmpVal As String = ""
        ' CheckedItems follows list order, so the saved string keeps the priority Accept uses. It
        ' is written to memory only, and only when an order is selected.
        For Each LayNam As String In LayLst.CheckedItems
            TmpVal &= IIf(GenStrings.IsValid(TmpVal), ",", "")
            TmpVal &= LayNam
        Next
        If OrdLst.SelectedIndex > -1 Then
            WrkDic(OrdLst.Text) = TmpVal
        End If

    End Sub

    Private Sub SelAll_Click(sender As Object, e As EventArgs) _
        Handles SelAll.Click

        'Count all Items
        For RowIdx As Integer = 0 To LayLst.Items.Count - 1
            ' Checks every layer; the order of LayLst is kept.
            LayLst.SetItemChecked(RowIdx, True)
        Next

    End Sub

    Private Sub SelNon_Click(sender As Object, e As EventArgs) _
        Handles SelNon.Click

        'Count all Items
        For RowIdx As Integer = 0 To LayLst.Items.Count - 1
            LayLst.SetItemChecked(RowIdx, False)
        Next

    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) _
        Handles ShoHlp.Click

        'Show Help
        ActEdt.ShowHelp(ObjKey)

    End Sub

    Private Sub AddNam_Click(sender As Object, e As EventArgs) _
            Handles AddNam.Click

        ' Selecting the whole text means typing replaces the prefilled default name.
        AddNam.SelectAll()

    End Sub

    Private Sub AddNam_Enter(sender As Object, e As EventArgs) _
            Handles AddNam.Enter


    End Sub

End Class
