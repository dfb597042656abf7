' Loads the model-space entities on layers that are not frozen, off or locked, and shows their
' entity data for one chosen table as an editable grid keyed by handle. Edits come from typing,
' the bulk commands, property pulls and xlsx import. Each of these paths marks changed cells red
' and tags the row's handle cell with "*", and Accept writes only the red cells of tagged, visible
' rows. A single transaction, TrnAct, is started in Load and held for the form's whole life.
' Accept commits it, Cancel or Escape aborts it, and FormClosing disposes it. The splitter width
' and three checkbox states are kept in the registry between sessions.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports DotNetSupp

Public Class EntDataGrid

#Region "Class Data"

    ''' <summary>
    ''' Set True while Load runs and again while TblNam's handler refills DatTyp, False otherwise.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Registry subkey for the persisted settings, also passed as the help topic to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "EntDatMan"
    ''' <summary>
    ''' Name of the handle column in WrkTbl. Every grid row is mapped back to its entity by passing
    ''' this column's value to ObjMix2Oid.
    ''' </summary>
    Private HndStr As String = "Handle"
    ''' <summary>
    ''' Entity ids collected in Load. GetDataTable builds the rows from them, and FieldDelete,
    ''' FieldRename and (optionally) FieldAdd apply to all of them.
    ''' </summary>
    Private OidLst As New List(Of ObjectId)
    ''' <summary>
    ''' Data source of WrkGrd, replaced each time a table is chosen in TblNam. Grid columns are
    ''' generated from its columns, so column 0 is the handle column.
    ''' </summary>
    Private WrkTbl As New System.Data.DataTable
    ''' <summary>
    ''' Open from Load until the form closes. Every later GetObject call in this form reads under
    ''' it.
    ''' </summary>
    Private TrnAct As Transaction = Nothing
    ''' <summary>
    ''' Back color of the handle column: LightGray by default, a dark gray under the dark theme.
    ''' </summary>
    Private NulCol As Color = Color.LightGray
    ''' <summary>
    ''' Maps a property name to its type name with the "System." prefix removed. Keys ignore case,
    ''' so a reflected "color" cannot duplicate the fixed "Color" entry.
    ''' </summary>
    Private PrpDic As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

#End Region

#Region "Form Events - Accept, Cancel"

    ''' <summary>
    ''' Walks every grid row and builds, per entity, a dictionary of only the changed fields, then
    ''' stores it in the chosen table.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, _
                             e As EventArgs) Handles Accept.Click

        ' With a blank table name nothing is written, but the transaction is still committed and
        ' the form closed.
        If GenStrings.IsValid(TblNam.Text) Then

            For i As Integer = 0 To WrkGrd.RowCount - 1
                ' The "*" tag is set by CellEndEdit, MarkChanged, PrpAdd, ColDel and DatImp.
                If WrkGrd(0, i).Tag = "*" Then
                    ' Rows hidden by the DatTyp filter are skipped even if they were edited.
                    If WrkGrd.Rows(i).Visible Then
                        Dim Key As Object = WrkGrd(HndStr, i).Value
                        Dim Oid As ObjectId = SupExtObjectId.ObjMix2Oid(Key)
                        Dim DatDic As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                        For Each Nam As String In FldLst.Items
                            ' Red text is the per-cell change mark, so unchanged fields are left
                            ' as stored. ColDel tags rows without reddening any cell, so such rows
                            ' produce an empty dictionary and are skipped.
                            If WrkGrd.Rows(i).Cells(Nam).Style.ForeColor = Color.Red Then
                                Dim Val As Object = WrkGrd.Rows(i).Cells(Nam).Value
                                ' A DBNull cell is written as an empty string.
                                Val = IIf(IsDBNull(Val), "", Val)
                                DatDic.Add(Nam, Val)
                            End If
                        Next
                        If DatDic.Count > 0 Then
                            EntityData.SetDataDict(Oid, TblNam.Text, DatDic)
                        End If
                    End If
                End If
            Next

        End If

        ' Committing keeps every EntityData write made above under TrnAct.
        TrnAct.Commit() : Me.Close()

    End Sub

    ''' <summary>
    ''' Aborting discards everything done under TrnAct. FormClosing then disposes it.
    ''' </summary>
    Private Sub Cancel_Click(sender As Object, _
                             e As EventArgs) Handles Cancel.Click

        TrnAct.Abort() : Me.Close()

    End Sub

#End Region

#Region "Form Events Control/Edit"
    ' Control/Edit
    Private Sub FldLst_SelectedIndexChanged(sender As Object, _
                                        e As EventArgs) Handles FldLst.SelectedIndexChanged

        ' Jumps to the grid column chosen in FldLst and selects it. The list index is used
        ' directly as the column index, so FldLst must stay in WrkTbl column order. Index 0, the
        ' handle column, is ignored.
        If WrkTbl.Columns.Count > 0 Then
            If FldLst.SelectedIndex > -1 Then
                If WrkGrd.ColumnCount > 0 Then

                    WrkGrd.ClearSelection()
                    Dim ColIdx As Integer = FldLst.SelectedIndex

                    If ColIdx > 0 Then

                        WrkGrd.SuspendLayout()
                        ' GetFirstRow returns -1 when no row is visible. In that case the current
                        ' cell is left unset.
                        Dim FstRow As Integer = WrkGrd.Rows.GetFirstRow(DataGridViewElementStates.Visible)
                        ' Setting CurrentCell fires CurrentCellChanged, which resets
                        ' FldLst.SelectedIndex to -1 and re-enters this handler, where it stops at
                        ' the index check. ColIdx was captured beforehand, so the steps below
                        ' still use it.
                        If FstRow > -1 Then WrkGrd.CurrentCell = WrkGrd.Rows(FstRow).Cells(ColIdx)
                        ' Center Column ...
                        WrkGrd.FirstDisplayedScrollingColumnIndex = ColIdx

                        'Select All Visible Rows Containing Current Column ...
                        For i As Integer = 0 To WrkGrd.RowCount - 1
                            ' Covers every row, hidden ones included.
                            WrkGrd(ColIdx, i).Selected = True
                        Next
                        WrkGrd.ResumeLayout()

                    End If

                End If
            End If
        End If

    End Sub

#End Region

#Region "Form Events"

    ' Form Events
    Private Sub MainForm_FormClosing(sender As Object, _
                                     e As FormClosingEventArgs) Handles Me.FormClosing

        ' The panel width is saved here and restored as SplitterDistance in Load.
        GenRegistry.RegPutValue("C3DTools", ObjKey, "SplCon", SplCon.Panel1.Width)

        GenRegistry.RegPutValue("C3DTools", ObjKey, "DatOnl", DatOnl.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "PrpObj", PrpObj.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "ColObj", ColObj.Checked)

        ' When the form is closed by other means than Accept, the transaction is still uncommitted
        ' here, and disposing it discards its changes.
        TrnAct.Dispose()

    End Sub
    Private Sub MainForm_KeyDown(sender As Object, _
                                 e As KeyEventArgs) Handles Me.KeyDown
        ' The form sees Escape before the focused control because KeyPreview is set at the end of
        ' Load.
        If e.KeyCode = Keys.Escape Then Cancel_Click(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Order matters here: restore settings, start TrnAct, fill the table list, collect entities,
    ''' then select the first table, which builds the grid.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then
            GenForms.SetDark(Me, AppSupport.AppUseBlu)
            NulCol = Color.FromArgb(80, 80, 80)
        End If

        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text

        ' The default is the current panel width, so a first run keeps the designer layout.
        SplCon.SplitterDistance = GenRegistry.RegGetValue("C3DTools", ObjKey, "SplCon", SplCon.Panel1.Width)


        DatOnl.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "DatOnl", True)
        PrpObj.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "PrpObj", False)
        ColObj.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "ColObj", False)

        ' Must start before any GetObject call below or elsewhere in the form.
        TrnAct = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

        ' List of Tables ...
        Dim TblLst As List(Of String) = EntityData.TableList(ObjectId.Null)

        ' Falls back to one fixed table name so the list, and the grid build at the end, always
        ' have a table.
        If TblLst.Count = 0 Then
            TblLst.Add("XD¦DSMW_XDATA")
        End If

        TblNam.Items.AddRange(TblLst.ToArray)

        ' Declare Oid List ...
        If TblNam.Items.Count > 0 Then

            Dim StrTim As Date = DateAndTime.Now
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Collecting Objects on Visible/Unlocked Layers ... ", False)
            ' Lets the echoed message show before the long model-space loop.
            GenSystem.DoEvents()

            Using MspRec As BlockTableRecord = _
                    SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, _
                                              OpenMode.ForRead)
                Using LayTbl As LayerTable = _
                        SupExtDatabase.ActDbs.LayerTableId.GetObject(OpenMode.ForRead)
                    ' Each entity and its layer record are opened for read under TrnAct.
                    For Each Oid As ObjectId In MspRec
                        Dim Ent As Entity = Oid.GetObject(OpenMode.ForRead)
                        Dim Lay As LayerTableRecord = Ent.LayerId.GetObject(OpenMode.ForRead)
                        ' Only entities on layers that are not frozen, not off and not locked are
                        ' collected.
                        If Not Lay.IsFrozen AndAlso _
                           Not Lay.IsOff AndAlso _
                           Not Lay.IsLocked Then
                            OidLst.Add(Oid)
                        End If
                    Next
                End Using
            End Using
            ' Echoes the elapsed time in seconds with four decimals.
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Collecting Objects on Visible/Unlocked Layers ... " & (Now.Subtract(StrTim).TotalSeconds.ToString("0.0000 Seconds")), True)
            GenSystem.DoEvents()
            ' Raises TblNam_SelectedIndexChanged, which builds the grid, so OidLst must already be
            ' filled.
            TblNam.SelectedIndex = 0

        End If

        ' Default column type for ColAdd.
        ColTyp.Text = "String"

        ' Lets MainForm_KeyDown catch Escape before the focused control does.
        Me.KeyPreview = True
        IsInit = False

    End Sub
    Private Sub ShoHlp_Click(sender As Object, _
                             e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

#End Region

#Region "Control Grid"

    Private Sub TblNam_SelectedIndexChanged(sender As Object, _
                                            e As EventArgs) Handles TblNam.SelectedIndexChanged

        ' Builds the rows for the chosen table from OidLst, passing DatOnl's state to
        ' GetDataTable.
        WrkTbl = EntityData.GetDataTable(TblNam.Text, OidLst, DatOnl.Checked)

        ' Install Existing Database Field Names in List to Sort Order ...
        FldLst.Items.Clear()

        ' Get a Dictionary of Suplimental Properties ...
        PrpDic.Clear()
        ' Color, Layer and Linetype are always offered, whatever the entity type. Color is typed
        ' Integer.
        PrpDic.Add("Color", "Integer")
        PrpDic.Add("Layer", "String")
        PrpDic.Add("Linetype", "String")

        ' FldLst is filled in WrkTbl column order, which FldLst_SelectedIndexChanged relies on.
        For Each Fld As DataColumn In WrkTbl.Columns
            FldLst.Items.Add(Fld.ColumnName)
        Next

        ' With no collected entities, the grid, DatTyp and the property list are left as they
        ' were.
        If OidLst.Count > 0 Then

            WrkGrd.SuspendLayout()
            ' Binding creates one grid column per WrkTbl column, with the same name.
            WrkGrd.DataSource = WrkTbl
            WrkGrd.AutoResizeColumns()
            WrkGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            WrkGrd.ResumeLayout()

            ' The handle column is read-only and frozen so it stays in view while scrolling
            ' sideways.
            If WrkGrd.ColumnCount > 0 Then
                WrkGrd.Columns(0).ReadOnly = True
                WrkGrd.Columns(0).Frozen = True
                WrkGrd.Columns(0).HeaderText = "HND"
                WrkGrd.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCellsExceptHeader
            End If

            ' Shades the handle cells, which are also where the "*" change tag is kept.
            For i As Integer = 0 To WrkGrd.RowCount - 1
                WrkGrd(0, i).Style.BackColor = NulCol
            Next
            WrkGrd.ResumeLayout()
            WrkGrd.Focus()

            RgtFrm.Text = "Data Grid Editor (" & WrkGrd.RowCount & ") Records"

            ' Get List of DxfNam of All Objects in Grid ...
            Dim DxfLst As New List(Of String)
            ' The DXF class name of each row's entity is gathered into DxfLst through CheckAdd.
            ' This list fills DatTyp and decides whether properties can be offered.
            For i As Integer = 0 To WrkGrd.RowCount - 1
                Dim Key As String = WrkGrd(HndStr, i).Value
                Dim Oid As ObjectId = SupExtObjectId.ObjMix2Oid(Key)
                GenStrings.CheckAdd(DxfLst, Oid.ObjectClass.DxfName)
            Next

            ' If only one DxfNam is in list of objects, then install Suplimental proprties for selected type ...
            IsInit = True
            DatTyp.Items.Clear()
            For Each Nam As String In DxfLst
                DatTyp.Items.Add(Nam)
            Next

            ' Properties are reflected only when the rows hold a single entity type, using the
            ' entity in row 0 as the sample.
            If DxfLst.Count = 1 Then

                Dim PrpLst As New List(Of System.Reflection.PropertyInfo)

                ' Opened for read under TrnAct. Using disposes the wrapper once the properties are
                ' read.
                Using Ent As Entity = SupExtObjectId.ObjMix2Oid(WrkGrd(HndStr, 0).Value).GetObject(OpenMode.ForRead)
                    PrpLst = New List(Of System.Reflection.PropertyInfo)(Ent.GetType.GetProperties())
                End Using

                If PrpLst.Count > 0 Then
                    For Each PrpObj As System.Reflection.PropertyInfo In PrpLst
                        Dim PrpTyp As String = PrpObj.PropertyType.ToString
                        Debug.Print(PrpTyp)
                        ' Keeps only properties whose type is in the System namespace. "System."
                        ' is seven characters, so "System.Double" is stored as "Double" and
                        ' "System.Boolean" as "Boolean".
                        If PrpTyp.StartsWith("System.") Then
                            ' Existing keys, including the three fixed ones, are not overwritten.
                            If Not PrpDic.ContainsKey(PrpObj.Name) Then
                                PrpDic.Add(PrpObj.Name, PrpTyp.Substring(7))
                            End If
                        End If
                    Next
                End If
                DatTyp.Text = DxfLst(0)
            Else
                ' "*" makes DatTyp's handler show every row and DatIni's selection filter accept
                ' any type.
                DatTyp.Text = "*"
            End If
            IsInit = False

            ' This is the property list control. The local list declared above is out of scope
            ' here.
            PrpLst.Items.Clear()

            For Each PrpDat As KeyValuePair(Of String, String) In PrpDic
                PrpLst.Items.Add(PrpDat.Key)
            Next

        End If

    End Sub
    ''' <summary>
    ''' These two marks are exactly what Accept reads: red text for the cell, "*" on the row's
    ''' handle cell.
    ''' </summary>
    Private Sub WrkGrd_CellEndEdit(sender As Object, _
                                   e As DataGridViewCellEventArgs) Handles WrkGrd.CellEndEdit, WrkGrd.CellEndEdit
        WrkGrd(e.ColumnIndex, e.RowIndex).Style.ForeColor = Color.Red
        WrkGrd(0, e.RowIndex).Tag = "*"
    End Sub
    Private Sub WrkGrd_CurrentCellChanged(sender As Object, _
                                          e As EventArgs) Handles WrkGrd.CurrentCellChanged
        ' Clears the FldLst selection so the list no longer points at a column the user moved away
        ' from.
        FldLst.SelectedIndex = -1
    End Sub

#End Region

#Region "Column Add/Remove Grid"

    Private Sub ColAdd_Click(sender As Object, e As EventArgs) Handles ColAdd.Click

        If GenStrings.IsValid(SngNam.Text) Then
            ' This FldLst test is an exact match, while WrkTbl.Columns.Contains below ignores
            ' case. A name that differs only in case therefore adds nothing and shows no message.
            If Not FldLst.Items.Contains(SngNam.Text) Then

                ' WrkTbl must carry a table name, which comes from GetDataTable.
                If GenStrings.IsValid(WrkTbl.TableName) Then
                    If Not WrkTbl.Columns.Contains(SngNam.Text) Then

                        Dim ColNew As DataColumn = Nothing

                        ' Integer, Double and String are the only types mapped to a column type.
                        ' The bound grid shows the new column at once.
                        Select Case ColTyp.Text.ToUpper
                            Case "INTEGER"
                                ColNew = WrkTbl.Columns.Add(SngNam.Text, GetType(Integer))
                            Case "DOUBLE"
                                ColNew = WrkTbl.Columns.Add(SngNam.Text, GetType(Double))
                            Case "STRING"
                                ColNew = WrkTbl.Columns.Add(SngNam.Text, GetType(String))
                        End Select

                        ' Adds the field to the stored table definition, passing Nothing where
                        ' other calls pass OidLst.
                        EntityData.FieldAdd(TblNam.Text, SngNam.Text, ColTyp.Text, "", Nothing)

                        FldLst.Items.Add(SngNam.Text)


                    End If
                End If

            Else
                MsgBox("Column Name Already Exists !!!",
                        MsgBoxStyle.Exclamation)
            End If
        Else
            MsgBox("Column Name is Blank !!!",
                    MsgBoxStyle.Exclamation)
        End If

    End Sub
    Private Sub ColDel_Click(sender As Object, _
                             e As EventArgs) Handles ColDel.Click

        If WrkGrd.ColumnCount > 0 Then
            ' The handle column can never be deleted, since every row is mapped to its entity
            ' through it.
            If FldLst.SelectedIndex > -1 AndAlso Not FldLst.Text.ToUpper.Equals(HndStr.ToUpper) Then

                Dim ColNam As String = FldLst.Text

                ' Removes the field from the stored data of every collected entity, before the
                ' grid column is dropped.
                EntityData.FieldDelete(TblNam.Text,
                                       ColNam, OidLst)

                WrkGrd.Columns.Remove(ColNam)
                FldLst.Items.Remove(ColNam)
                FldLst.SelectedIndex = -1

                ' Tags every row, but no cell is reddened, so Accept writes nothing for these rows
                ' unless other edits exist.
                For i As Integer = 0 To WrkGrd.RowCount - 1
                    WrkGrd(0, i).Tag = "*"
                Next

            End If
        End If

    End Sub
    Private Sub ColRen_Click(sender As Object, _
                             e As EventArgs) Handles ColRen.Click

        If WrkGrd.CurrentCell IsNot Nothing Then
            ' The handle column cannot be renamed.
            If Not WrkGrd.CurrentCell.OwningColumn.Name.ToUpper.Equals(HndStr.ToUpper) Then
                ' WrkGrd.Text is used only to carry the current column's name into the lookup on
                ' the next line.
                WrkGrd.Text = WrkGrd.Columns(WrkGrd.CurrentCell.ColumnIndex).Name

                Dim WrkCol As DataColumn = WrkTbl.Columns(WrkGrd.Text)
                Dim OldNam As String = WrkCol.ColumnName
                ' The current name is offered as the default. A blank answer fails IsValid and
                ' nothing changes.
                Dim NewNam As String = InputBox("Enter the new name to use for this column." & _
                                           vbNewLine, Me.Text, OldNam).Trim

                If GenStrings.IsValid(NewNam) Then
                    ' The new name must not already appear in FldLst.
                    If Not FldLst.Items.Contains(NewNam) Then

                        ' Renames the field in storage for all collected entities first, then
                        ' updates FldLst and the WrkTbl column in place.
                        EntityData.FieldRename(TblNam.Text, OldNam, NewNam, OidLst)

                        FldLst.Items.Item(FldLst.FindStringExact(OldNam)) = NewNam
                        WrkCol.ColumnName = NewNam

                        ' Setting Text selects the renamed item, which scrolls the grid to that
                        ' column.
                        FldLst.Text = NewNam
                    End If
                End If
            End If
        End If

    End Sub

#End Region

#Region "Data Add (Properties)"

    ''' <summary>
    ''' For each selected property, makes sure a WrkTbl column exists, then fills it row by row with
    ''' the property's live value from each entity.
    ''' </summary>
    Private Sub PrpAdd_Click(sender As Object,
                             e As EventArgs) Handles PrpAdd.Click

        If PrpLst.SelectedItems.Count > 0 Then
            If GenStrings.IsValid(WrkTbl.TableName) Then

                Dim StrTim As Date = DateAndTime.Now

                Dim EntCnv As Boolean = False
                Dim BadCnv As New List(Of String)

                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Adding Column Data ... ", False)
                GenSystem.DoEvents()

                For Each FldNam As String In PrpLst.SelectedItems
                    Dim WrkCol As DataColumn = Nothing
                    If Not WrkTbl.Columns.Contains(FldNam) Then

                        ' The column type comes from PrpDic. Only Boolean, Integer, Double and
                        ' String create a column. Otherwise WrkCol stays Nothing and the rows are
                        ' not filled.
                        Select Case PrpDic.Item(FldNam)
                            Case "Boolean"
                                WrkCol = WrkTbl.Columns.Add(FldNam, GetType(Boolean))
                            Case "Integer"
                                WrkCol = WrkTbl.Columns.Add(FldNam, GetType(Integer))
                            Case "Double"
                                WrkCol = WrkTbl.Columns.Add(FldNam, GetType(Double))
                            Case "String"
                                WrkCol = WrkTbl.Columns.Add(FldNam, GetType(String))
                        End Select

                        FldLst.Items.Add(FldNam)
                        ' With ColObj checked, the field is also added to the stored table for all
                        ' collected entities.
                        If ColObj.Checked Then
                            EntityData.FieldAdd(TblNam.Text, FldNam, PrpDic.Item(FldNam), "", OidLst)
                        End If

                    Else
                        ' An existing column is reused and overwritten with the property values.
                        WrkCol = WrkTbl.Columns(FldNam)
                    End If

                    If WrkCol IsNot Nothing Then
                        For Row As Integer = 0 To WrkGrd.RowCount - 1
                            Dim Key As String = WrkGrd(HndStr, Row).Value
                            Dim Oid As ObjectId = SupExtObjectId.ObjMix2Oid(Key)
                            Dim Ent As Entity = Oid.GetObject(OpenMode.ForRead)
                            Try
                                ' Reads the property by name through late binding. Any failure
                                ' goes to the Catch below.
                                Dim Val As Object = CallByName(Ent, FldNam, CallType.Get)
                                If FldNam.Equals("Latitude") Or FldNam.Equals("Longitude") Then
                                    ' Latitude and Longitude are converted with
                                    ' GenDouble.ToDegrees before display.
                                    Val = GenDouble.ToDegrees(Val)
                                End If
                                WrkGrd(WrkCol.ColumnName, Row).Value = Val
                                WrkGrd(FldNam, Row).Style.ForeColor = Color.Red
                                WrkGrd(0, Row).Tag = "*"
                            Catch ex As Exception
                                GenStrings.CheckAdd(BadCnv, FldNam)
                                EntCnv = True
                            End Try
                        Next
                    End If
                Next

                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Adding Column Data ... " & (Now.Subtract(StrTim).TotalSeconds.ToString("0.0000 Seconds")), True)
                GenSystem.DoEvents()

                ' Warns once, then lists the failing property names sorted and joined with commas.
                If EntCnv Then
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Warning: One or more fields could not be obtained !!!", True)
                    BadCnv.Sort()
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> " & GenStrings.Joined(BadCnv, ","), True)
                End If

            End If
        Else
            MsgBox("No Properties Selected !!!", MsgBoxStyle.Exclamation)
        End If

    End Sub

#End Region

#Region "Data Add (Attributes)"

    ''' <summary>
    ''' Hides the form and asks for entities of the type shown in DatTyp. New ones are initialized
    ''' in the chosen table and appended as rows.
    ''' </summary>
    Private Sub DatIni_Click(sender As Object, _
                             e As EventArgs) Handles DatIni.Click

        ' Hide Form ...
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)

        ' Select Objects ...
        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select " & DatTyp.Text & " Objects ...")

        Dim tvalues As New List(Of TypedValue)
        ' Group code 0 (DxfCode.Start) filters by entity type. With DatTyp at "*", any type
        ' passes.
        tvalues.Add(New TypedValue(DxfCode.Start, DatTyp.Text))
        Dim flt As New SelectionFilter(tvalues.ToArray)

        Dim SelRes As PromptSelectionResult = _
            SupExtEditor.ActEdt.GetSelection(flt)

        Dim OidNew As List(Of ObjectId)

        If SelRes.Status = PromptStatus.OK Then

            WrkGrd.SuspendLayout()

            ' Ids already present in the grid are removed from this list, so no entity gets a
            ' second row.
            OidNew = New List(Of ObjectId)(SelRes.Value.GetObjectIds)

            For i As Integer = 0 To WrkGrd.RowCount - 1
                Dim Key As String = WrkGrd(HndStr, i).Value
                Dim Oid As ObjectId = SupExtObjectId.ObjMix2Oid(Key)
                If OidNew.Contains(Oid) Then OidNew.Remove(Oid)
            Next

            For Each Oid As ObjectId In OidNew
                ' A row is added only when Initialize returns True for that entity.
                If EntityData.Initialize(Oid, TblNam.Text) Then
                    Dim WrkRow As DataRow = WrkTbl.Rows.Add()
                    ' The handle is written as upper-case hex without a prefix, for example 675
                    ' becomes "2A3", which ObjMix2Oid can read back.
                    WrkRow(HndStr) = Oid.Handle.Value.ToString("X")
                End If
            Next

            ' Shades the handle cells again so appended rows match the rest.
            For i As Integer = 0 To WrkGrd.RowCount - 1
                WrkGrd(0, i).Style.BackColor = NulCol
            Next

            WrkGrd.ResumeLayout()

        End If

        ' The form is shown again whether or not the selection succeeded.
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)

    End Sub

    Private Sub DatTyp_SelectedIndexChanged(sender As Object, _
                                            e As EventArgs) Handles DatTyp.SelectedIndexChanged

        ' Clear selection ...
        WrkGrd.CurrentCell = Nothing

        ' "*" shows every row. Any other text shows only rows whose entity's DXF class name equals
        ' it. Accept skips hidden rows.
        If DatTyp.Text = "*" Then
            For i As Integer = 0 To WrkGrd.RowCount - 1
                WrkGrd.Rows(i).Visible = True
            Next
        Else
            For i As Integer = 0 To WrkGrd.RowCount - 1
                Dim Key As String = WrkGrd(HndStr, i).Value
                Dim Oid As ObjectId = SupExtObjectId.ObjMix2Oid(Key)
                WrkGrd.Rows(i).Visible = (Oid.ObjectClass.DxfName = DatTyp.Text)
            Next
        End If

    End Sub

#End Region

#Region "Find/Replace Data"

    Private Sub ActLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ActLst.SelectedIndexChanged
        ' Sets up the two input boxes for the chosen action. The tests run in order, so "Round
        ' Value" gets the Value/Round layout and "Select Range" the Begin/End layout.
        If ActLst.Text.EndsWith("Value") Then
            LabOne.Enabled = True : ValOne.Enabled = True : LabOne.Text = "Value:" : ValOne.Text = ""
            ' Round defaults to 8, and CmdBeg uses this box as the digits argument.
            LabTwo.Enabled = True : ValTwo.Enabled = True : LabTwo.Text = "Round:" : ValTwo.Text = "8"
        Else
            If ActLst.Text.EndsWith("Range") Then
                LabOne.Enabled = True : ValOne.Enabled = True : LabOne.Text = "Begin:" : ValOne.Text = ""
                LabTwo.Enabled = True : ValTwo.Enabled = True : LabTwo.Text = "End:" : ValTwo.Text = ""
            Else
                If ActLst.Text.EndsWith("Set String") Then
                    LabOne.Enabled = True : ValOne.Enabled = True : LabOne.Text = "Value:" : ValOne.Text = ""
                    LabTwo.Enabled = False : ValTwo.Enabled = False : LabTwo.Text = "Value:" : ValTwo.Text = ""
                Else
                    If ActLst.Text = "Prefix/Suffix" Then
                        LabOne.Enabled = True : ValOne.Enabled = True : LabOne.Text = "Prefix:" : ValOne.Text = ""
                        LabTwo.Enabled = True : ValTwo.Enabled = True : LabTwo.Text = "Suffix:" : ValTwo.Text = ""
                    Else
                        If ActLst.Text = "Find/Replace" Then
                            LabOne.Enabled = True : ValOne.Enabled = True : LabOne.Text = "Find:" : ValOne.Text = ""
                            LabTwo.Enabled = True : ValTwo.Enabled = True : LabTwo.Text = "Replace:" : ValTwo.Text = ""
                        Else
                            If ActLst.Text = "Find Fragment" Then
                                LabOne.Enabled = True : ValOne.Enabled = True : LabOne.Text = "Find:" : ValOne.Text = ""
                                LabTwo.Enabled = False : ValTwo.Enabled = False : LabTwo.Text = "" : ValTwo.Text = ""
                            Else
                                If ActLst.Text = "Select Content" Then
                                    LabOne.Enabled = True : ValOne.Enabled = True : LabOne.Text = "Find:" : ValOne.Text = ""
                                    LabTwo.Enabled = False : ValTwo.Enabled = False : ValTwo.Text = ""
                                Else
                                    ' Every other action, such as the case changes, takes no
                                    ' input.
                                    LabOne.Enabled = False : ValOne.Enabled = False : ValOne.Text = ""
                                    LabTwo.Enabled = False : ValTwo.Enabled = False : ValTwo.Text = ""
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub CmdBeg_Click(sender As Object, _
                             e As EventArgs) Handles CmdBeg.Click

        ' The count is taken once, and the loops index SelectedCells, or a copy of it, up to it.
        ' Changed cells are marked red and their row tagged for Accept, except in the read-only
        ' handle column 0, which holds no field to write.
        Dim SelCnt As Integer = WrkGrd.GetCellCount(DataGridViewElementStates.Selected)

        If SelCnt > 0 Then

            Dim Row As Integer
            Dim Col As Integer

            ' The part of the action name returned by SplitFirst chooses the mode: Upper 1, Lower
            ' 2, Sentence 3, Title 4, anything else 0, cast to CaseMethod.
            If ActLst.Text.EndsWith("Case") Then

                Dim Cop As Integer = 0

                Select Case GenStrings.SplitFirst(ActLst.Text, "").ToUpper
                    Case "UPPER" : Cop = 1
                    Case "LOWER" : Cop = 2
                    Case "SENTENCE" : Cop = 3
                    Case "TITLE" : Cop = 4
                End Select

                For i As Integer = 0 To SelCnt - 1
                    Row = WrkGrd.SelectedCells(i).RowIndex
                    Col = WrkGrd.SelectedCells(i).ColumnIndex
                    ' ToString turns a DBNull cell into an empty string before the case change.
                    WrkGrd(Col, Row).Value = GenStrings.ToCase(WrkGrd(Col, Row).Value.ToString, CType(Cop, GenStrings.CaseMethod))
                    MarkChanged(Col, Row)
                Next

            ElseIf ActLst.Text.Equals("Find/Replace") Then

                For i As Integer = 0 To SelCnt - 1
                    Row = WrkGrd.SelectedCells(i).RowIndex
                    Col = WrkGrd.SelectedCells(i).ColumnIndex
                    Dim IniStr As String = WrkGrd(Col, Row).Value
                    ' String.Replace is case-sensitive, and an empty Find box makes it throw an
                    ' ArgumentException.
                    Dim RepStr As String = IniStr.Replace(ValOne.Text, ValTwo.Text)
                    WrkGrd(Col, Row).Value = RepStr
                    MarkChanged(Col, Row)
                Next

            ElseIf ActLst.Text.Equals("Find Fragment") Then

                For i As Integer = 0 To SelCnt - 1
                    Row = WrkGrd.SelectedCells(i).RowIndex
                    Col = WrkGrd.SelectedCells(i).ColumnIndex
                    ' Matches regardless of case, scrolls to the first selected cell that contains
                    ' the text, and changes no values.
                    If WrkGrd(Col, Row).Value.ToString.ToUpper.Contains(ValOne.Text.ToUpper) Then
                        WrkGrd.FirstDisplayedScrollingRowIndex = Row
                        Exit For
                    End If
                Next

            ElseIf ActLst.Text.Equals("Prefix/Suffix") Then

                For i As Integer = 0 To SelCnt - 1
                    Row = WrkGrd.SelectedCells(i).RowIndex
                    Col = WrkGrd.SelectedCells(i).ColumnIndex
                    Dim IniStr As String = WrkGrd(Col, Row).Value
                    ' For example, "A1" with prefix "X-" and suffix "-Y" becomes "X-A1-Y".
                    Dim RepStr As String = ValOne.Text & IniStr & ValTwo.Text
                    WrkGrd(Col, Row).Value = RepStr
                    MarkChanged(Col, Row)
                Next

            ElseIf ActLst.Text.Equals("Round Value") Then

                For i As Integer = 0 To SelCnt - 1
                    Row = WrkGrd.SelectedCells(i).RowIndex
                    Col = WrkGrd.SelectedCells(i).ColumnIndex
                    Dim IniNum As String = WrkGrd(Col, Row).Value
                    ' CInt on the Round box throws if the box does not hold a number.
                    Dim RepNum As String = GenDouble.RoundTo(GenStrings.ToDouble(IniNum), CInt(ValTwo.Text))
                    WrkGrd(Col, Row).Value = RepNum
                    MarkChanged(Col, Row)
                Next

            ElseIf ActLst.Text.Equals("Select Content") Then

                Dim SelLst As New List(Of String)
                Dim SelAry(SelCnt - 1) As DataGridViewCell
                ' The loop changes selection, which changes SelectedCells. The cells are therefore
                ' copied to an array before indexing.
                WrkGrd.SelectedCells.CopyTo(SelAry, 0)

                For i As Integer = 0 To SelCnt - 1
                    Row = SelAry(i).RowIndex
                    Col = SelAry(i).ColumnIndex
                    Dim IniStr As String = WrkGrd(Col, Row).Value
                    ' Equality ignores case. Matching cells stay selected, the rest are
                    ' deselected, and the handle of each match is collected.
                    If ValOne.Text.ToUpper.Equals(IniStr.ToUpper) Then
                        WrkGrd(Col, Row).Selected = True
                        SelLst.Add(WrkGrd(0, Row).Value)
                    Else
                        WrkGrd(Col, Row).Selected = False
                    End If
                Next

                If SelLst.Count > 0 Then

                    ' This local list hides the field of the same name, so the collected entity
                    ' list itself is untouched.
                    Dim OidLst As New List(Of ObjectId)

                    For Each Key As String In SelLst
                        OidLst.Add(SupExtObjectId.ObjMix2Oid(Key))
                    Next

                    ' The matching entities become the editor's selection and are highlighted in
                    ' the drawing.
                    SupExtEditor.SetSelection(SupExtEditor.ActEdt, OidLst)
                    SupExtEditor.Highlight(SupExtEditor.ActEdt, OidLst)

                End If

            ElseIf ActLst.Text.Equals("Select Range") Then

                ' Cells are captured first, as Point(X = row, Y = column), because the loop below
                ' changes the selection.
                Dim CelLst As New List(Of Point)

                For i As Integer = 0 To SelCnt - 1
                    Row = WrkGrd.SelectedCells(i).RowIndex
                    Col = WrkGrd.SelectedCells(i).ColumnIndex
                    CelLst.Add(New Point(Row, Col))
                Next

                For Each Cel As Point In CelLst
                    Row = Cel.X : Col = Cel.Y
                    Dim IniStr As String = WrkGrd(Col, Row).Value
                    ' Numeric cells are compared inclusively as doubles, so Begin 10 and End 20
                    ' keep "15" and drop "25". Other text is compared as strings.
                    If IsNumeric(IniStr) Then
                        Dim IniNum As Double = GenStrings.ToDouble(IniStr)
                        If IniNum >= GenStrings.ToDouble(ValOne.Text) AndAlso IniNum <= GenStrings.ToDouble(ValTwo.Text) Then
                            WrkGrd(Col, Row).Selected = True
                        Else
                            WrkGrd(Col, Row).Selected = False
                        End If
                    Else
                        If IniStr >= ValOne.Text AndAlso IniStr <= ValTwo.Text Then
                            WrkGrd(Col, Row).Selected = True
                        Else
                            WrkGrd(Col, Row).Selected = False
                        End If
                    End If

                Next

            ElseIf ActLst.Text.Equals("Set String") Then

                For i As Integer = 0 To SelCnt - 1
                    Row = WrkGrd.SelectedCells(i).RowIndex
                    Col = WrkGrd.SelectedCells(i).ColumnIndex
                    ' Sets the same text in every selected cell.
                    WrkGrd(Col, Row).Value = ValOne.Text
                    MarkChanged(Col, Row)
                Next

            ElseIf ActLst.Text.EndsWith("Value") Then

                Dim CalTyp As String = GenStrings.SplitFirst(ActLst.Text, "").ToUpper
                Dim CalVal As Double = GenStrings.ToDouble(ValOne.Text)
                ' Parsed once before the loop. Add, Subtract, Multiply, Divide and Invert are
                ' chosen from the action name.
                Dim RndVal As Double = GenStrings.ToInteger(ValTwo.Text)

                For i As Integer = 0 To SelCnt - 1
                    Row = WrkGrd.SelectedCells(i).RowIndex
                    Col = WrkGrd.SelectedCells(i).ColumnIndex
                    ' The cell converts implicitly to Double, so a DBNull or non-numeric cell
                    ' throws here.
                    Dim CelVal As Double = WrkGrd(Col, Row).Value
                    Dim NewVal As Double = CelVal
                    Select Case CalTyp
                        Case "ADD" : NewVal += CalVal
                        Case "SUBTRACT" : NewVal -= CalVal
                        Case "MULTIPLY" : NewVal *= CalVal
                        Case "DIVIDE" : NewVal /= CalVal
                        Case "INVERT" : NewVal = GenDouble.Inverted(CelVal)
                    End Select
                    ' For example, 7.5 with Multiply and value 2 gives 15. Dividing by 0 gives an
                    ' infinite Double, not an exception.
                    WrkGrd(Col, Row).Value = GenDouble.RoundTo(NewVal, CInt(RndVal))
                    MarkChanged(Col, Row)
                Next

            End If

        Else
            MsgBox("No Cells Selected",
                   MsgBoxStyle.Exclamation)
        End If

    End Sub
    ''' <summary>
    ''' Marks a cell that CmdBeg changed for Accept, as CellEndEdit does for a typed edit, except in
    ''' the read-only handle column 0.
    ''' </summary>
    Private Sub MarkChanged(Col As Integer, Row As Integer)
        ' In a single-line If, both colon-separated statements depend on Col > 0.
        If Col > 0 Then WrkGrd(Col, Row).Style.ForeColor = Color.Red : WrkGrd(0, Row).Tag = "*"
    End Sub

#End Region

#Region "Data Toolbox"

    Private Sub DatExp_Click(sender As Object, _
                             e As EventArgs) Handles DatExp.Click

        ' The dialog defaults to the drawing's full path with an .xlsx extension.
        Using PthTxt As New SaveFileDialog()
            PthTxt.Filter = "Microsoft Excel OpenXML (*.xlsx)|*.xlsx"
            PthTxt.Title = "Specify Output File"
            PthTxt.FileName = System.IO.Path.ChangeExtension(SupExtEditor.FullName(SupExtEditor.ActEdt), ".xlsx")


            If (PthTxt.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                If Not GenSystem.FileInUse(PthTxt.FileName) Then

                    Using WrkSet As New DataSet()

                        WrkSet.DataSetName = IO.Path.GetFileName(PthTxt.FileName)
                        ' A copy is added so that renaming the sheet table leaves WrkTbl's own
                        ' name unchanged.
                        WrkSet.Tables.Add(WrkTbl.Copy())
                        ' The sheet name is the table name without its first three characters, so
                        ' a name shorter than three characters throws.
                        WrkSet.Tables(0).TableName = TblNam.Text.Substring(3)

                        GenDataTable.SaveXLSx(WrkSet, PthTxt.FileName, True)

                    End Using

                Else
                    MsgBox("File Appears Open (In Excel)",
                           MsgBoxStyle.Exclamation)
                End If
            End If
        End Using

    End Sub
    Private Sub DatImp_Click(sender As Object, _
                             e As EventArgs) Handles DatImp.Click

        Using PthTxt As New OpenFileDialog()
            PthTxt.Filter = "Microsoft Excel OpenXML (*.xlsx)|*.xlsx"
            PthTxt.Title = "Specify Source File"

            If (PthTxt.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                If Not GenSystem.FileInUse(PthTxt.FileName) Then

                    Using WrkSet As New DataSet()

                        GenDataTable.LoadXLSx(WrkSet, PthTxt.FileName)

                        If WrkSet.Tables.Count > 0 Then

                            ' Workbook rows are matched to grid rows by the Handle column, so a
                            ' file without it is rejected.
                            If WrkSet.Tables(0).Columns.Contains(HndStr) Then

                                For Row As Integer = 0 To WrkGrd.RowCount - 1
                                    Dim Key As String = WrkGrd(HndStr, Row).Value
                                    ' A row is applied only when exactly one workbook row has this
                                    ' handle. Zero or duplicate matches leave the grid row
                                    ' unchanged.
                                    Dim Ary() As DataRow = WrkSet.Tables(0).Select("Handle = '" & Key & "'")
                                    If Ary.Length = 1 Then
                                        ' Starts at 1 to skip the handle column. Every non-null
                                        ' value is written and marked as changed, even if it
                                        ' equals the current value.
                                        For Col As Integer = 1 To WrkGrd.ColumnCount - 1
                                            Dim Nam As String = WrkGrd.Columns(Col).Name
                                            If Not IsDBNull(Ary(0)(Nam)) Then
                                                Dim Val As String = Ary(0)(Nam)
                                                WrkGrd(Nam, Row).Value = Val
                                                WrkGrd(Nam, Row).Style.ForeColor = Color.Red
                                                WrkGrd(0, Row).Tag = "*"
                                            End If
                                        Next
                                    End If
                                Next

                            Else
                                MsgBox("Data Content Missing Handle Column",
                                        MsgBoxStyle.Exclamation)
                            End If

                        Else
                            MsgBox("Error Reading File Content",
                                   MsgBoxStyle.Exclamation)
                        End If

                    End Using

                Else
                    MsgBox("File Appears Open (In Excel)",
                           MsgBoxStyle.Exclamation)
                End If
            End If
        End Using

    End Sub

#End Region

#Region "Sorting"

    ''' <summary>
    ''' Reorders only the displayed columns by name, ascending with the default string sort. The
    ''' data and FldLst order are unchanged, so FldLst indexes still match column indexes.
    ''' </summary>
    Private Sub TbrAsc_Click(sender As Object, e As EventArgs) Handles TbrAsc.Click

        Dim MspLst As New List(Of String)

        ' Place Into List to Sort ...
        For Each Col As DataGridViewColumn In WrkGrd.Columns
            MspLst.Add(Col.Name)
        Next
        MspLst.Sort()

        Dim Inx As Integer = 0
        ' Move Column to current Indexed Position ...
        For Each Key As String In MspLst
            WrkGrd.Columns(Key).DisplayIndex = Inx : Inx += 1
        Next


    End Sub
    Private Sub TbrDes_Click(sender As Object, e As EventArgs) Handles TbrDes.Click

        Dim MspLst As New List(Of String)

        ' Place Into List to Sort ...
        For Each Col As DataGridViewColumn In WrkGrd.Columns
            MspLst.Add(Col.Name)
        Next
        MspLst.Sort()
        ' Descending order is the ascending sort reversed.
        MspLst.Reverse()

        Dim Inx As Integer = 0
        ' Move Column to current Indexed Position ...
        For Each Key As String In MspLst
            WrkGrd.Columns(Key).DisplayIndex = Inx : Inx += 1
        Next

    End Sub

#End Region

#Region "Output Toolbar"

    ''' <summary>
    ''' Each output button hands the whole grid, hidden rows and all, to one SupExtDataGrid routine.
    ''' </summary>
    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
        SupExtDataGrid.Copy(WrkGrd)
    End Sub
    Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click
        SupExtDataGrid.SendToFile(WrkGrd)
    End Sub
    Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrPrt.Click
        SupExtDataGrid.SendToBrowser(WrkGrd)
    End Sub
    Private Sub TbrTbl_Click(sender As Object, e As EventArgs) Handles TbrTbl.Click
        SupExtDataGrid.SendToTable(WrkGrd)
    End Sub
    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
        SupExtDataGrid.SendToExcel(WrkGrd, True)
    End Sub
    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(WrkGrd, True)
    End Sub

#End Region

#Region "Entity Display Tool"

    ''' <summary>
    ''' Zooms the drawing to the extents of the current row's entity and highlights it until Enter
    ''' is pressed.
    ''' </summary>
    Private Sub TbrZom_Click(sender As Object, e As EventArgs) Handles TbrZom.Click

        If WrkGrd.CurrentCell IsNot Nothing Then
            Dim Key As String = WrkGrd(HndStr, WrkGrd.CurrentCell.RowIndex).Value
            Dim Oid As ObjectId = SupExtObjectId.ObjMix2Oid(Key)
            Dim Ent As Entity = Oid.GetObject(OpenMode.ForRead)
            Dim Ext As Extents3d = Ent.GeometricExtents
            SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
            ' 0.05 is passed as ZoomWindow's last argument.
            SupExtEditor.ZoomWindow(SupExtEditor.ActEdt, _
                                    Ext.MinPoint,
                                    Ext.MaxPoint, 0.05F)
            Ent.Highlight()

            Dim PSO_01 As New PromptStringOptions(vbNewLine & "DS> Press ENTER to continue:")
            ' The reply is ignored. Any response ends the pause, removes the highlight and shows
            ' the form again.
            Dim PSR_01 As PromptResult = SupExtEditor.ActEdt.GetString(PSO_01)

            Ent.Unhighlight()
            SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)

        End If

    End Sub

#End Region

End Class
