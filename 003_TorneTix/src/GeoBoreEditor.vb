' Edits one geological borehole shown as a collar block in the AutoCAD drawing: a header grid of
' named fields, the collar coordinates, and a strata grid with code, strata, thickness, depth and
' elevation columns. Loading reads a picked block's position, its xdata and its stored bore table
' into the form. Saving moves that block or inserts a new one, then writes attributes, xdata and
' the strata table back. PrcOid is the shared link between load or new and the next save. A
' default layout of header names and strata columns goes to the registry from DefSet and is read
' back by BorNew, which the form load also runs.
Imports Autodesk.AutoCAD.ApplicationServices
Imports DotNetSupp
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.IO

Public Class GeoBoreEditor
    ''' <summary>
    ''' Used both as the registry subkey for the saved layout and as the help topic key.
    ''' </summary>
    Dim ObjKey As String = "GeoBorEdt" 'Program Key For Registry Access

    ''' <summary>
    ''' Set when a borehole is loaded or a new block is created, so later saves move the same block
    ''' instead of adding another.
    ''' </summary>
    Dim PrcOid As ObjectId = ObjectId.Null 'Oid Of Collar Block
    ''' <summary>
    ''' Lookup table read on form load; its Code and Strata columns fill the strata name when a code
    ''' is typed. Stays Nothing if not loaded, and lookups are then skipped.
    ''' </summary>
    Dim StrTbl As DataTable = Nothing 'Sratigraphy Codes From Database

    ''' <summary>
    ''' Recomputes every depth and elevation from the first row, starting at the collar elevation.
    ''' </summary>
    Private Sub BorCal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BorCal.Click

        GridRecalc()

    End Sub

    ''' <summary>
    ''' Read-only columns (Description, Depth, Elevation) are skipped. The DataGridView does not
    ''' allow CurrentCell to be changed inside CellEnter, so the move is posted with BeginInvoke and
    ''' runs after the event ends.
    ''' </summary>
    Private Sub BorGrd_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles BorGrd.CellEnter
        If BorGrd.CurrentCell.ReadOnly Then Me.BeginInvoke(New InvokeDelegate(AddressOf SetCellFocus))
    End Sub

    Private Sub BorGrd_CellValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles BorGrd.CellValidated

        ' Column 0 holds the code, column 1 the strata name and column 2 the thickness; these
        ' index numbers are fixed by the layout.
        If e.ColumnIndex = 0 Then 'Stratigraphy Column
            If StrTbl IsNot Nothing Then
                Dim StrCod As String
                Dim StrRow As DataRow()
                StrCod = CStr(BorGrd(0, e.RowIndex).Value) 'Get Stratigraphy Code From Table
                ' Single quotes are doubled so a code such as O'B still forms a valid DataTable
                ' filter expression.
                StrRow = StrTbl.Select("Code = '" & Replace(StrCod, "'", "''") & "'")
                ' The name is only filled on exactly one match; no match or a repeated code leaves
                ' column 1 as it was.
                If StrRow.Length = 1 Then
                    BorGrd(1, e.RowIndex).Value = StrRow(0).Item("Strata")
                End If
            End If
        ElseIf e.ColumnIndex = 2 Then 'Recalculate Depth/Elevation
            ' A thickness change only affects this row and those below, so the recalculation
            ' starts here and uses the row above as its base.
            GridRecalc(e.RowIndex)
        End If

    End Sub

    Private Sub BorGrd_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BorGrd.KeyDown

        If e.Control = True Then
            If e.KeyCode = Keys.Enter Then
                ' Ctrl+Enter jumps to the code column of the next row; on the last row nothing
                ' happens.
                If BorGrd.CurrentCell.RowIndex + 1 < BorGrd.RowCount Then
                    BorGrd.CurrentCell = BorGrd(0, BorGrd.CurrentCell.RowIndex + 1)
                End If
            End If
        End If
    End Sub

    Private Sub BorLod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BorLod.Click

        ' The form is hidden so the user can pick in the drawing, and is shown again at the end
        ' whatever the prompt status.
        FormHide(ActEdt, Me, False)
        Dim ResEnt As PromptEntityResult = Nothing
        Dim OptEnt As New PromptEntityOptions(vbLf & "DS> Select Borehole:")
        OptEnt.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' The True argument accepts only exact BlockReference objects, not derived types.
        OptEnt.AddAllowedClass(GetType(BlockReference), True)
        ResEnt = ActEdt.GetEntity(OptEnt)
        If ResEnt.Status = PromptStatus.OK Then
            ' Remembered so a later save moves this block rather than inserting a new one.
            PrcOid = ResEnt.ObjectId

            ' Header rows are only cleared once a block has been picked, so a cancelled pick keeps
            ' the current form content.
            HdrGrd.Rows.Clear()

            Using MyTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim CurBtr As BlockReference = CType(ResEnt.ObjectId.GetObject(OpenMode.ForRead), BlockReference)
                Dim InsBuf As ResultBuffer = CurBtr.GetXDataForApplication(GeoBoreSupport.GeoDatNam)
                If InsBuf IsNot Nothing Then 'Get Borehole Header Data
                    Dim NamRed As Boolean = False
                    For Each CurBuf As TypedValue In InsBuf 'Process Each Buffer Entry
                        If CurBuf.TypeCode = CInt(DxfCode.ExtendedDataAsciiString) Then
                            ' The first string entry starting with NAME and the delimiter, in any
                            ' case, is read as the borehole name (the save writes it first); a
                            ' header field named Name after it stays a header field.
                            If Not NamRed AndAlso CurBuf.Value.ToString.ToUpper.StartsWith("NAME" & "¦") Then 'Borehole Name Item
                                NamRed = True
                                BorNam.Text = SplitLast(CurBuf.Value.ToString, "¦") 'Get Borehole Name
                            Else 'Assume Header Field Item
                                ' A header entry is stored as field name, delimiter, value; only
                                ' the first two parts go into the grid.
                                Dim HdrItm As List(Of String) = New List(Of String)(CurBuf.Value.ToString.Split("¦"c))
                                HdrGrd.Rows.Add(New Object() {HdrItm(0), HdrItm(1)}) 'Add Field Name And Value To Grid
                            End If
                        End If
                    Next
                End If
                ' The block position gives North from Y, East from X and the collar elevation from
                ' Z, each to six decimals.
                BorNor.Text = CurBtr.Position.Y.ToString("F6")
                BorEas.Text = CurBtr.Position.X.ToString("F6")
                BorCol.Text = CurBtr.Position.Z.ToString("F6")

                GridFromTable(BorGrd, GeoBoreSupport.GetBoreData(ResEnt.ObjectId))
                SetColumnTags() 'Finish Formatting Table
                ' The transaction only reads, so committing changes nothing in the drawing.
                MyTrans.Commit()
                BorGrd.Focus()
            End Using
        End If
        FormShow(ActEdt, Me, False)

    End Sub

    Private Sub BorNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BorNew.Click

        ' Clearing the id makes the next save insert a new collar block instead of moving the last
        ' loaded one.
        PrcOid = ObjectId.Null
        BorNam.Text = ""
        BorNor.Text = ""
        BorEas.Text = ""
        BorCol.Text = ""

        'Get Header Field Names From Registry
        HdrGrd.Rows.Clear() 'Start With A Blank Grid
        ' The registry value is the list of header names joined by the delimiter, as written by
        ' DefSet; an empty value leaves the header grid blank.
        Dim HdrStr As String = CStr(RegGetValue("C3DTools", ObjKey, "HdrSet", ""))
        If HdrStr.Length > 0 Then
            Dim HdrLst As List(Of String) = New List(Of String)(HdrStr.Split("¦"c))
            'Add Field Names To Grid
            For Each HdrNam As String In HdrLst
                HdrGrd.Rows.Add(New Object() {HdrNam, ""}) 'Add Header Name To Grid
            Next
        End If

        'Get Column Field Names From Registry
        Dim ColCnt As Integer = CInt(RegGetValue("C3DTools", ObjKey, "ColCnt", 0))
        If ColCnt > 0 Then
            Dim ColFld As New Dictionary(Of String, String)
            Dim RowNam As String
            Dim RowDat As String
            Dim RowLst As List(Of String)
            For RowNdx As Integer = 1 To ColCnt
                RowNam = "Col" & Format(RowNdx, "000")
                RowDat = CStr(RegGetValue("C3DTools", ObjKey, RowNam, ""))
                RowLst = New List(Of String)(RowDat.Split(","c))
                ColFld.Add(RowLst(0), RowLst(1))
            Next
            FillFromData(BorGrd, GeoBoreSupport.NewBoreFields(ColFld))
        Else
            ' Without a saved layout, the strata grid gets the layout from NewBoreEmpty.
            FillFromData(BorGrd, GeoBoreSupport.NewBoreEmpty)
        End If
        ' Re-applies type tags, formats, read-only flags and no-sort to whatever columns the grid
        ' now has.
        SetColumnTags() 'Finish Formatting Table
    End Sub

    Private Sub BorPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BorPrt.Click

        Dim PrnTxt As String = ""

        PrnTxt &= "<font face= 'Arial' size='2'>" 'Set Font Face And Size

        HdrGrd.RowHeadersVisible = False 'Hide Row Headers For Export

        ' Name and coordinates are put into the header grid for a moment so they print in the same
        ' table, then the four rows are removed from the top again.
        HdrGrd.Rows.Insert(0, New Object() {"Name", BorNam.Text})
        HdrGrd.Rows.Insert(1, New Object() {"North", BorNor.Text})
        HdrGrd.Rows.Insert(2, New Object() {"East", BorEas.Text})
        HdrGrd.Rows.Insert(3, New Object() {"Collar", BorCol.Text})

        PrnTxt &= GridToHtml(HdrGrd, "", 0, Nothing)

        For RowNdx As Integer = 0 To 3
            HdrGrd.Rows.RemoveAt(0)
        Next

        HdrGrd.RowHeadersVisible = True 'Restore Row Headers
        PrnTxt &= "<br>" 'Put Space Between Grids

        BorGrd.RowHeadersVisible = False 'Hide Row Headers For Export
        PrnTxt &= GridToHtml(BorGrd, "", 0, Nothing)
        BorGrd.RowHeadersVisible = True 'Restore Row Headers

        PrnTxt &= "</font>"
        ' Each print overwrites the same report file in the temp folder, and it is opened with the
        ' shell's default program for .htm files.
        Dim RepFil As String = Path.GetTempPath & "\" & "report.htm"
        File.WriteAllText(RepFil, PrnTxt)
        System.Diagnostics.Process.Start(RepFil)
        DoEvents()

    End Sub

    Private Sub BorSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BorSav.Click

        ' A blank name stops the save before any drawing change.
        If BorNam.Text.Length > 0 Then
            Using MyTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim BorBtr As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                Dim CurHob As BlockReference = Nothing
                Dim InsPnt As New Point3d(ToDouble(BorEas.Text), ToDouble(BorNor.Text), ToDouble(BorCol.Text))
                If PrcOid.IsValid Then 'Have Existing Borehole Block
                    CurHob = CType(PrcOid.GetObject(OpenMode.ForWrite), BlockReference)
                    MoveTo(CurHob, InsPnt)
                Else 'Must Create A New Collar Block
                    Dim BlkNam As String = MapDefault.GeoBorBlk
                    Dim BlkRec As BlockTableRecord = SupExtDatabase.BlockRecByName(ActDbs, BlkNam, OpenMode.ForRead)
                    ' A new collar uses the default block name and scale and goes on layer BorLay,
                    ' created by LayerAdd when needed.
                    CurHob = SupExtBlockRec.AddInsert(BorBtr, BlkRec, InsPnt, MapDefault.GeoBorScl, 0, Nothing)
                    CurHob.LayerId = SupExtDatabase.LayerAdd(ActDbs, "BorLay", -1)
                    ' Stored at once so the bore table below and any further save use this new
                    ' block.
                    PrcOid = CurHob.ObjectId
                End If

                'Put Header Fields Into Attributes And Non-Editable Properties
                Dim NoAtr As New List(Of String)({"NORTH", "EAST"}) 'Don't Output Coordinates As Attributes
                Dim ModTyp As New List(Of Integer)
                Dim ModVal As New List(Of Object)
                ' The xdata is built as parallel type and value lists: the application name first,
                ' then NAME¦name, then one key¦value string per header row.
                ModTyp.Add(CInt(DxfCode.ExtendedDataRegAppName))
                ModVal.Add(GeoBoreSupport.GeoDatNam)
                ModTyp.Add(CInt(DxfCode.ExtendedDataAsciiString))
                ModVal.Add("NAME" & "¦" & BorNam.Text) 'Add Borehole Name First
                'Set Header Attributes
                Dim AtrLst As New Dictionary(Of String, String) 'For Attributes
                AtrLst.Add("NAME", BorNam.Text) 'Add Borehole Name First
                ' The collar attribute is rounded to two decimals, e.g. 123.456 becomes 123.46.
                AtrLst.Add("COLLAR", ToDouble(BorCol.Text).ToString("0.00"))
                Dim HdrKey As String
                Dim HdrVal As String
                ' The last grid row is skipped because it is the empty row for new entries.
                For RowNdx As Integer = 0 To HdrGrd.RowCount - 2
                    HdrKey = CStr(HdrGrd(0, RowNdx).Value)
                    HdrVal = CStr(HdrGrd(1, RowNdx).Value)
                    ModTyp.Add(CInt(DxfCode.ExtendedDataAsciiString))
                    ModVal.Add(HdrKey & "¦" & HdrVal)
                    ' Attribute keys are upper-cased, and a header field whose key is already
                    ' present, such as NAME or COLLAR, stays in the xdata only. North and
                    ' East stay in the xdata only.
                    If Not NoAtr.Contains(HdrKey.ToUpper) AndAlso Not AtrLst.ContainsKey(HdrKey.ToUpper) Then AtrLst.Add(HdrKey.ToUpper, HdrVal)
                Next
                ' Attributes go in under upper-cased keys, NAME and COLLAR first.
                CurHob.SetAttributes(AtrLst)

                SupExtEntity.XdataSet(CurHob, ModTyp.ToArray, ModVal.ToArray)

                'Set Equipment Data Into Extension Dictionary
                Dim BorGrd As New DataTable
                BorGrd.TableName = "BoreHole"
                LoadGrid(BorGrd, Me.BorGrd)
                ' The strata table is stored against PrcOid, which at this point is always the
                ' block just moved or inserted.
                GeoBoreSupport.SetBoreData(PrcOid, BorGrd)

                ' Attributes, xdata, bore data and any new block all become part of the drawing
                ' only in this single commit.
                MyTrans.Commit()
            End Using
            EchoString(ActEdt, "DS> Borehole " & BorNam.Text & " Saved At " & Now.ToString, True)
        Else
            MsgBox("Borehole Name is Blank!", MsgBoxStyle.Exclamation, Text)
        End If

    End Sub

    Private Sub ClpCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClpCpy.Click
        SupExtDataGrid.Copy(BorGrd)
    End Sub

    Private Sub ClpCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClpCut.Click
        Cut(BorGrd)
    End Sub

    Private Sub ClpPst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClpPst.Click
        Paste(BorGrd)
    End Sub

    Private Sub ColAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColAdd.Click

        Dim ColNam As String = InputBox("Column Name:", Me.Text)
        ' A name already in the grid is refused; a new column goes at the far right, with sorting
        ' off like the others.
        If Not BorGrd.Columns.Contains(ColNam) Then
            Dim NewCol As New DataGridViewTextBoxColumn
            NewCol.Name = ColNam
            NewCol.SortMode = DataGridViewColumnSortMode.NotSortable
            BorGrd.Columns.Add(NewCol)
        Else
            MsgBox("Column Already Exists", MsgBoxStyle.Exclamation, Text)
        End If

    End Sub

    Private Sub ColDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColDel.Click

        ' These core columns are checked by upper-cased name, so they stay whatever their
        ' position.
        Dim AllLst As New List(Of String)({"CODE", "THICK", "STRATA", "DESCRIPTION", "DEPTH", "ELEVATION"}) 'Fields That Can't Be Deleted
        Dim CdelNam As String = BorGrd.Columns(BorGrd.CurrentCell.ColumnIndex).Name
        If Not AllLst.Contains(CdelNam.ToUpper) Then
            BorGrd.Columns.Remove(CdelNam)
        Else
            MsgBox("Cannot Delete This Column", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub ColIns_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColIns.Click

        ' Indexes below 7 are fixed columns, so a new column can only be inserted at or after
        ' index 7; it goes at the current index and pushes the current column right.
        If BorGrd.CurrentCell.ColumnIndex >= 7 Then
            Dim ColNam As String = InputBox("Column Name:", Me.Text)
            If Not BorGrd.Columns.Contains(ColNam) Then
                Dim NewCol As New DataGridViewTextBoxColumn
                NewCol.Name = ColNam
                NewCol.SortMode = DataGridViewColumnSortMode.NotSortable
                BorGrd.Columns.Insert(BorGrd.CurrentCell.ColumnIndex, NewCol)
            Else
                MsgBox("Column Already Exists", MsgBoxStyle.Exclamation, Me.Text)
            End If
        Else
            MsgBox("Cannot Insert Column Here", MsgBoxStyle.Exclamation, Me.Text)
        End If

    End Sub

    Private Sub ColLft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColLft.Click

        ' Moves the current column one place left by inserting a copy and removing the original.
        ' The test uses more than 7 so that column 7 cannot move into the fixed area.
        If BorGrd.CurrentCell.ColumnIndex > 7 Then 'Can't Move Mandatory Columns
            Dim SrcCol As DataGridViewColumn = BorGrd.Columns(BorGrd.CurrentCell.ColumnIndex)
            Dim TmpCol As DataGridViewColumn = CType(BorGrd.Columns(BorGrd.CurrentCell.ColumnIndex).Clone, DataGridViewColumn)
            ' Column names must be unique in the grid, so the copy gets a temporary key until the
            ' original is gone.
            TmpCol.Name = DateTimeKey(Nothing) 'Must Have Unique Key
            TmpCol.SortMode = DataGridViewColumnSortMode.NotSortable
            BorGrd.Columns.Insert(BorGrd.CurrentCell.ColumnIndex - 1, TmpCol)
            ' Cloning copies the column settings only, so each cell value is copied across row by
            ' row.
            For RowNdx As Integer = 0 To BorGrd.RowCount - 1
                BorGrd(TmpCol.Index, RowNdx).Value = BorGrd(SrcCol.Index, RowNdx).Value
            Next
            ' After the insert the original has moved one place right, so index minus 2 is the
            ' copy; e.g. moving column 9: copy at 8, original now at 10, current cell goes to 10 -
            ' 2 = 8.
            BorGrd.CurrentCell = BorGrd(BorGrd.CurrentCell.ColumnIndex - 2, BorGrd.CurrentCell.RowIndex)
            BorGrd.Columns.Remove(SrcCol)
            TmpCol.Name = SrcCol.Name
        End If

    End Sub

    Private Sub ColRgt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColRgt.Click

        ' The column must have a right neighbour to pass, and the first seven columns stay fixed.
        If BorGrd.CurrentCell.ColumnIndex >= 7 AndAlso BorGrd.CurrentCell.ColumnIndex < BorGrd.ColumnCount - 1 Then 'Prevent Move At Far Right Column
            Dim SrcCol As DataGridViewColumn = BorGrd.Columns(BorGrd.CurrentCell.ColumnIndex)
            Dim TmpCol As DataGridViewColumn = CType(BorGrd.Columns(BorGrd.CurrentCell.ColumnIndex).Clone, DataGridViewColumn)
            TmpCol.Name = DateTimeKey(Nothing) 'Must Have Unique Key
            TmpCol.SortMode = DataGridViewColumnSortMode.NotSortable
            ' The copy goes after the right neighbour; e.g. moving column 8: copy at 10, then
            ' removing 8 leaves the copy at 9.
            BorGrd.Columns.Insert(BorGrd.CurrentCell.ColumnIndex + 2, TmpCol)
            For RowNdx As Integer = 0 To BorGrd.RowCount - 1
                BorGrd(TmpCol.Index, RowNdx).Value = BorGrd(SrcCol.Index, RowNdx).Value
            Next
            BorGrd.CurrentCell = BorGrd(BorGrd.CurrentCell.ColumnIndex + 2, BorGrd.CurrentCell.RowIndex)
            BorGrd.Columns.Remove(SrcCol)
            TmpCol.Name = SrcCol.Name
        End If

    End Sub

    Private Sub DefSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DefSet.Click

        Dim Resp As MsgBoxResult = MsgBox("Set Current Layout As Default", MsgBoxStyle.YesNo, "Borehole Editor Defaults")
        If Resp = MsgBoxResult.Yes Then
            Dim HdrTxt As String = ""
            ' Header names only are saved (values are not), joined by the delimiter BorNew splits
            ' on, skipping the empty row for new entries.
            For RowNdx As Integer = 0 To HdrGrd.RowCount - 2
                HdrTxt &= IIf(HdrTxt.Length > 0, "¦", "") 'Field Delimiter
                HdrTxt &= HdrGrd(0, RowNdx).Value 'Header Field Name
            Next
            RegPutValue("C3DTools", ObjKey, "HdrSet", HdrTxt) 'Put New Layout Value To Registry

            Dim ColNdx As Integer = 1
            RegPutValue("C3DTools", ObjKey, "ColCnt", BorGrd.ColumnCount.ToString) 'Save Number Of Columns
            For Each BorCol As DataGridViewColumn In BorGrd.Columns
                'Save Column Data---------------------------------
                Dim ColKey As String = "Col" & Format(ColNdx, "000") 'Get Cell Name
                Dim ColVal As String = "" 'Clear Existing Content
                If BorCol.Tag IsNot Nothing Then
                    If BorCol.Tag.ToString.Length > 0 Then ColVal = BorCol.Name & "," & BorCol.Tag
                End If
                ' Columns with no type tag are saved as String so every entry keeps the name,type
                ' form BorNew expects.
                If ColVal = "" Then ColVal = BorCol.Name & "," & "String"
                RegPutValue("C3DTools", ObjKey, ColKey, ColVal) 'Put New Layout Value To Registry
                ColNdx += 1
            Next
        End If

    End Sub

    Private Sub WrkGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HdrGrd.CurrentCellDirtyStateChanged

        ' The edit is committed on each change so the header value is in the cell even if Save or
        ' Print is clicked while still typing.
        If HdrGrd.IsCurrentCellDirty Then 'Must Be Done To Catch Changes As They Happen
            HdrGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If

    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' Needs the KeyPreview set in the form load so Escape reaches the form while a grid has
        ' focus.
        If e.KeyCode = Keys.Escape Then Me.Close()

    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If DarkTheme(ActEdt) Then Call SetDark(Me, AppSupport.AppUseBlu) 'Set Dark Colors If Required

        If Not Debugger.IsAttached Then Text = "C3DTools " & Text

        ' The code table is loaded first, then BorNew sets up a blank borehole with the default
        ' layout.
        StrTbl = GeoBoreSupport.StrataTableGet(MapDefault.GeoCstFil) 'Load Stratigraphy Codes From Database
        BorNew_Click(Nothing, Nothing)

        Me.KeyPreview = True

    End Sub

    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        ' The message is shown only when the check returns True.
        If GeoBoreSupport.CoreBlockCheck() Then
            EchoString(ActEdt, "DS> Borehole Block [" & MapDefault.GeoBorBlk & "] Defined ... Drawing Modification Occurred.", True)
        End If

    End Sub

    Private Sub PntPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PntPik.Click
        Dim OptPnt As New PromptPointOptions(vbCrLf & "DS> Point Location:") : Dim ResPnt As PromptPointResult = ActEdt.GetPoint(OptPnt)
        If ResPnt.Status = PromptStatus.OK Then
            Dim PntLoc As Point3d = ResPnt.Value
            ' Only North and East are taken from the picked point; the collar elevation is left as
            ' typed.
            BorNor.Text = Format(PntLoc.Y, "0.0000")
            BorEas.Text = Format(PntLoc.X, "0.0000")
        End If
    End Sub

    Private Sub RowAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RowAdd.Click
        SupExtDataGrid.RowAdd(BorGrd)
    End Sub

    Private Sub RowDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RowDel.Click
        RowDelete(BorGrd)
    End Sub

    Private Sub RowIns_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RowIns.Click
        RowInsert(BorGrd)
    End Sub

    ''' <summary>
    ''' The Tag type names are what DefSet writes into the registry layout; columns not listed keep
    ''' their existing Tag.
    ''' </summary>
    Private Sub SetColumnTags()
        'Set Column Tags For Typed Access When Needed
        Dim SpcLst As New List(Of String)({"DESCRIPTION", "DEPTH", "ELEVATION"}) 'Not Editable Columns
        For Each TblCol As DataGridViewColumn In BorGrd.Columns
            Select Case TblCol.Name.ToUpper
                Case "CODE"
                    TblCol.Tag = "String"
                Case "DESCRIPTION"
                    TblCol.Tag = "String"
                Case "THICK", "DEPTH", "ELEVATION", "MOIST", "ASH", "SULFUR"
                    TblCol.Tag = "Double"
                    TblCol.DefaultCellStyle.Format = "N2" 'Set Numeric Format Two Decimal Places
                    TblCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight 'Numeric Fields Right Aligned
                Case "BTU"
                    TblCol.Tag = "Long"
                    TblCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight 'Numeric Fields Right Aligned
            End Select
            If SpcLst.Contains(TblCol.Name.ToUpper) Then
                TblCol.ReadOnly = True 'Can't Edit Description, Depth And Elevation
            End If
            TblCol.SortMode = DataGridViewColumnSortMode.NotSortable 'Turn Off Column Sorting
        Next
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Each row's depth is the running sum of thicknesses and its elevation is the collar minus
    ''' that sum, e.g. collar 100 with thicknesses 2.5 and 1.5 gives depth 2.5, elevation 97.5, then
    ''' depth 4.0, elevation 96.0.
    ''' </summary>
    Private Sub GridRecalc(Optional BegRow As Integer = 0)

        ' DoEvents lets the wait cursor show before the loop runs.
        Me.Cursor = Cursors.WaitCursor : DoEvents()
        Dim RemThk As Double = 0 'Last Thickness
        ' When starting part way down, the running totals resume from the depth (column 3) and
        ' elevation (column 4) of the row above.
        If BegRow > 0 Then RemThk = CDbl(BorGrd.Item(3, BegRow - 1).Value) 'Last Depth
        ' The collar is read with ToDouble, the same conversion the save uses.
        Dim RemEle As Double = ToDouble(BorCol.Text) 'Last Elevation
        If BegRow > 0 Then RemEle = CDbl(BorGrd.Item(4, BegRow - 1).Value) 'Last Elevation

        'Update All Depths And Elevations
        For RowNdx As Integer = BegRow To BorGrd.RowCount - 2
            ' LayThk is an Object, so the sums below are resolved at run time from the cell
            ' contents.
            Dim LayThk As Object = BorGrd.Item(2, RowNdx).Value
            BorGrd.Item(3, RowNdx).Value = RemThk + LayThk
            BorGrd.Item(4, RowNdx).Value = RemEle - LayThk
            RemThk += LayThk
            RemEle -= LayThk
        Next

        Me.Cursor = Cursors.Default : DoEvents()

    End Sub
    ''' <summary>
    ''' Runs after CellEnter has finished and moves one column right of the read-only cell entered.
    ''' </summary>
    Private Sub SetCellFocus()
        Dim CurCol As Integer = BorGrd.CurrentCellAddress.X
        Dim CurRow As Integer = BorGrd.CurrentCellAddress.Y
        BorGrd.CurrentCell = BorGrd.Rows(CurRow).Cells(CurCol + 1)
    End Sub
    ''' <summary>
    ''' Parameterless delegate needed to post SetCellFocus through BeginInvoke.
    ''' </summary>
    Private Delegate Sub InvokeDelegate()
End Class
