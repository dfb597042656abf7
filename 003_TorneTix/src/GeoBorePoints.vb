' Lets the user pick borehole block references in the drawing and turns each one's data table into
' DBPoint entities in model space. On load it builds WrkDic, a map from borehole name to block
' reference id, and every later handler looks up tables through it. Changing the borehole
' selection rebuilds the field list from the chosen tables' columns. Accept either reduces each
' stratum to one point per chosen field, with the result in Z, or places one point per table row
' at falling elevations. The three option checkboxes are kept in the registry between sessions.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Public Class GeoBorePoints

    ''' <summary>
    ''' First and last table row at which a stratum name appears; every row between them counts
    ''' toward that stratum, whatever its own Strata value.
    ''' </summary>
    Private Structure RowIndex
        Dim BegInd As Integer
        Dim EndInd As Integer
    End Structure

    ''' <summary>
    ''' Scratch value used by Accept; being a structure it is copied in and out of the dictionary,
    ''' so changes must be written back.
    ''' </summary>
    Private TmpInd As RowIndex      'Tempory rowindex variable
    ''' <summary>
    ''' Set while buttons change many selections at once, so FieldsUpdate runs once at the end
    ''' instead of once per item.
    ''' </summary>
    Private IsInit As Boolean = False
    ''' <summary>
    ''' Filled on load; its keys are exactly the names listed in CorLst, so lookups by a selected
    ''' item always find an entry.
    ''' </summary>
    Private WrkDic As Dictionary(Of String, Autodesk.AutoCAD.DatabaseServices.ObjectId)
    ''' <summary>
    ''' Used both as the registry subkey for the options and as the help topic.
    ''' </summary>
    Private ObjKey As String = "GeoBorPts"

    ''' <summary>
    ''' Does nothing when no borehole is selected; in stratum mode at least one field must also be
    ''' chosen.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        Dim BmsNam As String

        'Hole in List?
        If CorLst.SelectedItems.Count > 0 Then
            'Field in List?
            If Not FldLst.Enabled Or FldLst.SelectedItems.Count > 0 Then
                ' Layers already prepared in this run, so an existing layer is emptied only before
                ' its first new point and never after points were added to it.
                Dim NewLay As New List(Of String)      'List with new Layers
                ' One progress step per selected hole, advanced at the end of each loop pass.
                SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Collecting: ", CorLst.SelectedItems.Count)
                ' All holes share one transaction, so an exception on any hole discards every
                ' point made so far.
                Using DrwTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Dim BmsBlk As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)     'Modelspace Block
                    For Each SelHol As String In CorLst.SelectedItems
                        Dim WrkId As ObjectId = WrkDic(SelHol)
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing Borehole [" & SelHol & "]" & StrDup(10, " "), False)
                        Dim WrkIns As BlockReference = WrkId.GetObject(OpenMode.ForRead)                'Block Reference
                        Dim GeoXda As ResultBuffer = WrkIns.GetXDataForApplication(GeoBoreSupport.GeoDatNam)    'Get the XData field
                        Dim HeadDic As Dictionary(Of String, String) = GeoBoreSupport.GetBoreHead(WrkDic(SelHol))               'Get BoreHole Header
                        Dim HoleTab As DataTable = GeoBoreSupport.GetBoreData(WrkDic(SelHol))                                   'Get Bore data on screen

                        ' If neither option is checked, the hole only advances the progress bar.
                        If ConStr.Checked Then
                            If HoleTab.Columns.Contains("Strata") Then
                                'Collect Each Stratum per number of Points
                                Dim ColSrt As New Dictionary(Of String, RowIndex)
                                ' Example: Strata values A, A, B, A give A rows 0 to 3 and B row 2
                                ' to 2; rows whose value fails IsValid are skipped.
                                For TblRow As Integer = 0 To HoleTab.Rows.Count - 1
                                    Dim TblStr As String = ""                                       'Field in Strata column for row
                                    ' A null cell stays an empty string and is then judged by
                                    ' IsValid.
                                    If Not IsDBNull(HoleTab.Rows(TblRow).Item("Strata")) Then
                                        TblStr = HoleTab.Rows(TblRow).Item("Strata")
                                    End If
                                    If GenStrings.IsValid(TblStr) Then                               'Valid string test
                                        'Already exists ?
                                        If Not ColSrt.ContainsKey(TblStr) Then                      'Not exists - add it
                                            TmpInd.BegInd = TblRow                                  'Store begin
                                            TmpInd.EndInd = TblRow                                  'Store end
                                            ColSrt.Add(TblStr, TmpInd)                              'Store the index of it
                                        Else                                                        'Already exists - update end row
                                            ' Copy out, change the end row, store back; assigning
                                            ' a field on the dictionary item directly would not
                                            ' change the stored value.
                                            TmpInd = ColSrt.Item(TblStr)
                                            TmpInd.EndInd = TblRow
                                            ColSrt.Item(TblStr) = TmpInd
                                        End If
                                    End If
                                Next

                                'Collect the fields
                                For Each SelFld As String In FldLst.SelectedItems
                                    ' Each chosen field yields at most one point per stratum.
                                    For Each Item As KeyValuePair(Of String, RowIndex) In ColSrt
                                        Dim ColVal As Double = 0                                                                            'Column result value
                                        Dim ValAsd As Boolean = False                                                                       'Value asigned by rows
                                        ' Thickness is summed: rows of 1.5 and 2.0 give 3.5; every
                                        ' row in the range must convert to a number.
                                        If SelFld = "Thick" Then
                                            For TblRow As Integer = Item.Value.BegInd To Item.Value.EndInd
                                                ColVal += CDbl(HoleTab.Rows(TblRow).Item(SelFld))
                                            Next
                                            ValAsd = True
                                        ElseIf SelFld = "Elevation" Then
                                            ' Starting at Double.MaxValue lets the first row
                                            ' replace it, leaving the lowest elevation in the
                                            ' range.
                                            ColVal = Double.MaxValue
                                            For TblRow As Integer = Item.Value.BegInd To Item.Value.EndInd
                                                ColVal = Math.Min(ColVal, CDbl(HoleTab.Rows(TblRow).Item(SelFld)))
                                            Next
                                            ValAsd = True
                                        Else
                                            ' Other fields take a thickness-weighted mean: Thick 2
                                            ' with value 10 and Thick 1 with value 40 give (20 +
                                            ' 40) / 3 = 20; null or non-numeric cells add nothing
                                            ' to the sums.
                                            Dim ValSum As Double = 0            'Weigth Area total
                                            Dim ValTtl As Double = 0            'Weigth Total
                                            Dim ValA01 As Double = 0            'Total Value * Area
                                            Dim ValA02 As Double = 0            'Total Area 
                                            For TblRow As Integer = Item.Value.BegInd To Item.Value.EndInd
                                                If Not IsDBNull(HoleTab.Rows(TblRow).Item(SelFld)) AndAlso IsNumeric(HoleTab.Rows(TblRow).Item(SelFld)) Then
                                                    ValSum = CDbl(HoleTab.Rows(TblRow).Item("Thick"))        'Thickness
                                                    ValA01 += ValSum * CDbl(HoleTab.Rows(TblRow).Item(SelFld))
                                                    ValA02 += ValSum
                                                End If
                                                ValTtl += ValSum
                                            Next
                                            ' With no numeric cell in the range, no point is
                                            ' placed for this stratum and field.
                                            If ValA02 > 0 Then
                                                ColVal = ValA01 / ValA02
                                                ValAsd = True
                                            End If
                                        End If
                                        'Add the point with value  
                                        If ValAsd Then
                                            ' One layer per stratum and field, such as the stratum
                                            ' name followed by "_Thick".
                                            Dim LayNam As String = Item.Key & "_" & SelFld
                                            'Add the layer if not added
                                            If Not NewLay.Contains(LayNam) Then
                                                ' A missing layer is created; an existing one is
                                                ' emptied only when DelOld is checked.
                                                If Not SupExtDatabase.LayerList(SupExtDatabase.ActDbs, False).Contains(LayNam) Then
                                                    SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, LayNam, -1)
                                                Else
                                                    'Delete the old if done
                                                    If DelOld.Checked Then
                                                        SupExtDatabase.LayerEmpty(SupExtDatabase.ActDbs, LayNam)
                                                    End If
                                                End If
                                                NewLay.Add(LayNam)
                                            End If
                                            ' The point sits at the borehole's X and Y, with the
                                            ' computed value, not necessarily an elevation, as Z.
                                            Dim RsuPtt As New Point3d(WrkIns.Position.X, WrkIns.Position.Y, ColVal)
                                            Dim RsuPid As ObjectId = SupExtBlockRec.AddPoint(BmsBlk, RsuPtt)             'The new point
                                            Dim RsuDbp As DBPoint = RsuPid.GetObject(OpenMode.ForWrite)                     'Its object
                                            ' LayerAdd's result is used as the layer id for the
                                            ' new point.
                                            RsuDbp.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, LayNam, -1)     'To layer
                                        End If
                                    Next
                                Next
                            Else
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Borehole [" & SelHol & "] contains no strata column!", True)
                            End If
                        ElseIf SepPts.Checked Then
                            'Loop Through Each Row
                            Dim BasEle As Double = WrkIns.Position.Z                                                                'Base elevation
                            ' Points step down from the insertion Z by each row's thickness: Z 100
                            ' and thicknesses 2 and 3 give points at 100 and 98, each at the top
                            ' of its row.
                            For TblRow As Integer = 0 To HoleTab.Rows.Count - 1
                                ' Code, Thick and Description columns must exist in the table for
                                ' this mode.
                                Dim RowCod As String = HoleTab.Rows(TblRow).Item("Code")                                           'Code column
                                Dim RowTck As String = HoleTab.Rows(TblRow).Item("Thick")                                          'Thickness
                                Dim RowDes As String = HoleTab.Rows(TblRow).Item("Description")                                     'Description
                                Dim TckDbf As Double = DotNetSupp.GenStrings.ToDouble(RowTck)                                       'Convert to double                    
                                ' One layer per code; old points on it are not cleared, as DelOld
                                ' is disabled in this mode.
                                Dim LayNam As String = RowCod & "_Points"
                                Dim RsuPtt As New Point3d(WrkIns.Position.X, WrkIns.Position.Y, BasEle)
                                Dim RsuPid As ObjectId = SupExtBlockRec.AddPoint(BmsBlk, RsuPtt)                                    'The new point
                                Dim RsuDbp As DBPoint = RsuPid.GetObject(OpenMode.ForWrite)                                         'Its object
                                RsuDbp.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, LayNam, -1)                         'To layer
                                BasEle -= TckDbf                                                                                    'Subtract from base
                            Next
                        End If
                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                    Next
                    DrwTrans.Commit()
                End Using
                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                ' Closing triggers FormClosing, which saves the options.
                Me.Close()
            Else
                ' Reached when fields are enabled but none is chosen.
                BmsNam = "Nothing to Do!"
                MsgBox(BmsNam, MsgBoxStyle.Exclamation, Me.Text)
            End If
        End If
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' IsInit holds off the per-item refresh while every hole is selected.
    ''' </summary>
    Private Sub CorAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CorAll.Click
        IsInit = True
        For CorInd As Integer = 0 To CorLst.Items.Count - 1
            CorLst.SetSelected(CorInd, True)
        Next
        FieldsUpdate()
        IsInit = False
    End Sub

    Private Sub CorNon_Click(sender As Object, e As EventArgs) Handles CorNon.Click
        IsInit = True
        For CorInd As Integer = 0 To CorLst.Items.Count - 1
            CorLst.SetSelected(CorInd, False)
        Next
        FieldsUpdate()
        IsInit = False
    End Sub
    ''' <summary>
    ''' Rebuilds the field list on single user clicks; bulk changes set IsInit and refresh
    ''' themselves.
    ''' </summary>
    Private Sub CorLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CorLst.SelectedIndexChanged
        If Not IsInit Then
            FieldsUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Selecting fields does not touch the borehole list, so no refresh is needed.
    ''' </summary>
    Private Sub FldAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FldAll.Click
        For FldInd As Integer = 0 To FldLst.Items.Count - 1
            FldLst.SetSelected(FldInd, True)
        Next
    End Sub

    Private Sub FldNon_Click(sender As Object, e As EventArgs) Handles FldNon.Click
        For FldInd As Integer = 0 To FldLst.Items.Count - 1
            FldLst.SetSelected(FldInd, False)
        Next
    End Sub

    ''' <summary>
    ''' Stores the three options under the C3DTools key and this form's subkey.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        GenRegistry.RegPutValue("C3DTools", ObjKey, "ConStr", ConStr.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "SepPts", SepPts.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "DelOld", DelOld.Checked)
    End Sub

    ''' <summary>
    ''' Restores the options with defaults: strata on, separate points off, delete old on.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then
            GenForms.SetDark(Me, AppSupport.AppUseBlu)
        End If
        ' Title gets the prefix only outside the debugger.
        If Not System.Diagnostics.Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text
        ConStr.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "ConStr", True)
        SepPts.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "SepPts", False)
        DelOld.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "DelOld", True)

        ' CoresInDrawing runs inside this transaction, which is committed afterwards.
        Using DrwTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            WrkDic = GeoBoreSupport.CoresInDrawing()
            If WrkDic.Count > 0 Then
                For Each KvpItm As KeyValuePair(Of String, ObjectId) In WrkDic
                    CorLst.Items.Add(KvpItm.Key)
                Next
                ' Setting Sorted after filling sorts the names alphabetically.
                CorLst.Sorted = True
            End If
            DrwTrans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Disabling FldFrm also makes FldLst report Enabled as False, which lets Accept run without
    ''' chosen fields in separate-points mode.
    ''' </summary>
    Private Sub OutputChanged(sender As Object, e As EventArgs) Handles ConStr.CheckedChanged, SepPts.CheckedChanged
        FldFrm.Enabled = Not SepPts.Checked
        DelOld.Enabled = Not SepPts.Checked
    End Sub

    ''' <summary>
    ''' Hides the form while the user picks in the drawing, then shows it again whatever the prompt
    ''' result.
    ''' </summary>
    Private Sub SelDwg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelDwg.Click
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        Dim FilTyp As New List(Of TypedValue)    'Types
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Boreholes Process ...", True)
        FilTyp.Add(New TypedValue(DxfCode.Start, "INSERT"))
        ' Only block inserts carrying XData for the borehole application can be picked.
        FilTyp.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, GeoBoreSupport.GeoDatNam))
        Dim FilDat = New SelectionFilter(FilTyp.ToArray)
        Dim PmpRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(FilDat)
        If PmpRes.Status = PromptStatus.OK Then
            Dim PmpSet As New List(Of ObjectId)(PmpRes.Value.GetObjectIds)
            Using DrwTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                For Each SymId As ObjectId In PmpSet
                    Dim WrkIns As BlockReference = SymId.GetObject(OpenMode.ForRead)
                    Dim GeoXda As ResultBuffer = WrkIns.GetXDataForApplication(GeoBoreSupport.GeoDatNam) 'Get the XData field
                    Dim GeoVar As Array = GeoXda.AsArray
                    ' The hole name comes from the second XData value, passed through SplitLast on
                    ' "¦", and is uppercased before it is compared with the list entries.
                    Dim CorNam As String = DotNetSupp.GenStrings.SplitLast(CType(GeoVar(1), TypedValue).Value.ToString, "¦")
                    For CorInd As Integer = 0 To CorLst.Items.Count - 1
                        'Hole in List
                        If CorLst.Items.Item(CorInd) = CorNam.ToUpper Then CorLst.SetSelected(CorInd, True)
                    Next
                Next
                DrwTrans.Commit()
            End Using
            ' Runs once more after all matches are selected, so the field list reflects the final
            ' selection.
            FieldsUpdate()
        End If
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Clears any chosen fields and lists the sorted union of column names across all selected
    ''' holes, each name once.
    ''' </summary>
    Private Sub FieldsUpdate()
        'Field array with selected cores
        FldLst.Items.Clear()
        Dim ColAll As New List(Of String)
        For Each BorNam As String In CorLst.SelectedItems                    'Each borehole
            Dim HoleTab As DataTable = GeoBoreSupport.GetBoreData(WrkDic(BorNam))
            For Each WrkCol As System.Data.DataColumn In HoleTab.Columns
                If Not ColAll.Contains(WrkCol.ColumnName) Then ColAll.Add(WrkCol.ColumnName)
            Next
        Next
        ColAll.Sort()
        FldLst.Items.AddRange(ColAll.ToArray)
    End Sub

End Class
