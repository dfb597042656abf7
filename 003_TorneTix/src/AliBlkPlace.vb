' Places block references along a chosen alignment from a grid of rows, one block per row: name,
' station, offset, scale, rotation, layer and attribute text. Picking or listing an alignment
' loads its info into a field that the accept handler reads again before it works. On accept, each
' row is turned into a model-space insertion point through the alignment. Each new block is
' stamped with extended data that holds the alignment's handle, so a later run with the delete
' option can erase only the blocks tied to that same alignment. The grid can also be saved to and
' loaded from a delimited text file, and the delete option is kept in the registry between
' sessions.
Imports System.Globalization
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Public Class AliBlkPlace

    ''' <summary>
    ''' Alignment info shared by the handlers; it is refreshed when the list selection changes, when
    ''' an alignment is picked and again at the start of the accept run, whose HorOid is compared
    ''' and stamped.
    ''' </summary>
    Private AliInf As New Alignments.AlignInfo
    ''' <summary>
    ''' Used as the registry section for saved settings and as the help topic key.
    ''' </summary>
    Private ObjKey As String = "AliBlkPlc"

    ''' <summary>
    ''' Builds every block inside one transaction, so nothing reaches the drawing unless the run
    ''' gets to Commit, and the form closes only on that path.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        ' Create the Blocks
        If WrkGrd.RowCount > 1 Then
            ' Define Register ID
            Dim RegAppNam As String = "DSCS_ALIBLKPLC"
            ' The test above and the row loop both leave out the grid's last row, the empty entry
            ' row, so at least one filled row is needed.
            Using CurTrx As Transaction = ActDbs.TransactionManager.StartTransaction
                ' Define Working Objects
                Dim BlkTbl As BlockTable = ActDbs.BlockTableId.GetObject(OpenMode.ForRead)
                Dim BlkTblRcd As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                ' Get the Alignment information
                AliInf = Alignments.GetInfo(AliLst.Text)
                ' Get the Starting Station
                Dim CurSta As Double = AliInf.BegSta
                ' Check for Old Geometry
                If DelOld.Checked Then
                    ' Define the Filter
                    Dim SltFlt As New List(Of TypedValue)
                    ' Matches every entity in the drawing that carries extended data under this
                    ' application name, whatever alignment it was placed on.
                    SltFlt.Add(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), RegAppNam))
                    Dim SelFlt As New SelectionFilter(SltFlt.ToArray)
                    ' Identify all Applicable items
                    Dim PmtSelRes As PromptSelectionResult = ActEdt.SelectAll(New SelectionFilter(SltFlt.ToArray))
                    ' Test for Selection
                    If PmtSelRes.Value IsNot Nothing Then
                        ' Define an Array of Object ID's
                        Dim ObjIds() As ObjectId = PmtSelRes.Value.GetObjectIds
                        ' Process Each Object Found
                        For IntX As Integer = 0 To ObjIds.Length - 1
                            ' For each match, entry 0 of its extended data is the application name
                            ' and entry 1 is the handle written at the end of this method, so the
                            ' stored handle is read back from index 1.
                            Dim ObjId As ObjectId = ObjIds(IntX)
                            Dim EntBse As Entity = ObjId.GetObject(OpenMode.ForRead)
                            ' Get the XDATA
                            Dim DatVal As Array = EntBse.GetXDataForApplication(RegAppNam).AsArray
                            ' Get the Alignment Handle
                            Dim HrzHnd As String = DirectCast(DatVal(1), TypedValue).Value.ToString
                            ' Convert to a Long Value
                            Dim HrzLon As Long = Long.Parse(HrzHnd, System.Globalization.NumberStyles.AllowHexSpecifier)
                            ' Convert to an Object ID
                            Dim HrzOid As ObjectId = ActDbs.GetObjectId(False, New Handle(HrzLon), 0)
                            ' Test Object IDs
                            If HrzOid.Equals(AliInf.HorOid) Then
                                ' Erase the Object
                                ObjectErase(ActDbs, ObjId)
                            End If
                        Next
                    End If
                End If
                ' Define Object List
                Dim TmpLst As New List(Of ObjectId)
                ' Add Each New Blocks
                For IntX As Integer = 0 To WrkGrd.RowCount - 2
                    ' Column 0 holds the block name, which must match a definition in the block
                    ' list or the row is reported and skipped.
                    Dim BlkName As String = CType(WrkGrd.Item(0, IntX).Value, String)
                    ' Test for Destination Block
                    If BlkLst.Items.Contains(BlkName) Then
                        ' Get the Station
                        Dim BlkSta As Double = CType(WrkGrd.Item(1, IntX).Value, Double)
                        ' Cells hold text, so station, offset, scale and rotation must parse as
                        ' numbers in the current culture, except an empty offset, which means zero.
                        ' Rotation is entered in degrees and converted to radians below.
                        Dim BlkOfs As Double = If(String.IsNullOrWhiteSpace(CStr(WrkGrd.Item(2, IntX).Value)), 0.0, CType(WrkGrd.Item(2, IntX).Value, Double))
                        Dim BlkSca As Double = CType(WrkGrd.Item(3, IntX).Value, Double)
                        Dim BlkRot As Double = CType(WrkGrd.Item(4, IntX).Value, Double)
                        Dim BlkLay As String = CType(WrkGrd.Item(5, IntX).Value, String)
                        Dim BlkAtt As String = CType(WrkGrd.Item(6, IntX).Value, String)
                        ' Get the Location
                        Dim RetNor As Double
                        ' The insertion point below takes easting as X and northing as Y, with Z
                        ' set to zero.
                        Dim RetEas As Double
                        ' PointLocation returns northing and easting for the station and offset;
                        ' when it fails the row is skipped without a message.
                        If Alignments.PointLocation(AliInf.HorOid, BlkSta, BlkOfs, RetNor, RetEas) Then
                            ' Define Insertion Point
                            Dim BlkPnt As New Point3d(RetEas, RetNor, 0.0)
                            ' Get the Block
                            Dim CurBlk As BlockTableRecord = BlkTbl(BlkName).GetObject(OpenMode.ForRead, False)
                            ' Define the Block Reference
                            Using NewBlk As New BlockReference(BlkPnt, BlkTbl(BlkName))
                                ' Set the Database Defaults
                                NewBlk.SetDatabaseDefaults()
                                ' Define Scale
                                NewBlk.ScaleFactors = New Scale3d(BlkSca, BlkSca, BlkSca)
                                ' Set the Layer
                                NewBlk.LayerId = LayerAdd(ActDbs, BlkLay, -1)
                                ' Set the Color
                                NewBlk.ColorIndex = SupExtColor.String2Index("BYBLOCK")
                                ' Set the Rotation
                                NewBlk.Rotation = GenMath.Deg2Rad(BlkRot)
                                ' Add to the Drawing
                                BlkTblRcd.AppendEntity(NewBlk)
                                ' The reference is appended to model space first and then
                                ' registered with the transaction, so it is committed or discarded
                                ' together with the rest of the run.
                                CurTrx.AddNewlyCreatedDBObject(NewBlk, True)
                                ' Test for Attributes
                                If BlkAtt IsNot Nothing Then
                                    ' Attribute text is filled in only when the cell is not empty
                                    ' and the definition has attribute definitions; otherwise the
                                    ' reference gets no attributes.
                                    If BlkAtt.Length > 0 Then
                                        If CurBlk.HasAttributeDefinitions Then
                                            ' Convert Attributes to List
                                            Dim AttLst() As String = BlkAtt.Split(ChrW(10))
                                            For Each ObjId As ObjectId In CurBlk
                                                ' Get the Entity
                                                Dim BlkEnt As Entity = CurTrx.GetObject(ObjId, OpenMode.ForWrite)
                                                ' Test for Attribute Definition
                                                If TypeOf BlkEnt Is AttributeDefinition Then
                                                    Using BlkAtd As AttributeDefinition = BlkEnt
                                                        Using BlkAtr As New AttributeReference
                                                            BlkAtr.SetDatabaseDefaults()
                                                            ' Copying the definition through the reference's
                                                            ' BlockTransform places each attribute according to
                                                            ' the insertion point, scale and rotation set above.
                                                            BlkAtr.SetAttributeFromBlock(BlkAtd, NewBlk.BlockTransform)
                                                            For Each StrTmp As String In AttLst
                                                                Dim StrSpl() As String = StrTmp.Split(New Char() {":"c}, 2)
                                                                ' Tags match without regard to case, and a later
                                                                ' matching line overwrites an earlier one; a tag
                                                                ' with no line keeps the definition's default text.
                                                                If StrSpl(0).ToUpper = BlkAtr.Tag.ToUpper Then
                                                                    BlkAtr.TextString = StrSpl(1)
                                                                End If
                                                            Next
                                                            ' Each attribute is added to the reference's
                                                            ' collection and then registered with the
                                                            ' transaction, in the same order as the reference
                                                            ' itself.
                                                            NewBlk.AttributeCollection.AppendAttribute(BlkAtr)
                                                            CurTrx.AddNewlyCreatedDBObject(BlkAtr, True)
                                                        End Using
                                                    End Using
                                                End If
                                            Next
                                        End If
                                    End If
                                End If
                                ' Save the Object ID
                                TmpLst.Add(NewBlk.ObjectId)
                            End Using
                        End If
                    Else
                        EchoString(ActEdt, "DS> Block Definition [" & BlkName & "] Does Not Exist!", True)
                    End If
                Next
                ' Register the Application
                RegAppAdd(ActDbs, RegAppNam)

                ' Update the Entities
                Using NewRbf As New ResultBuffer
                    ' One buffer with the application name and the alignment's handle is assigned
                    ' to every new block; the erase pass above reads this handle back.
                    NewRbf.Add(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), RegAppNam))
                    NewRbf.Add(New TypedValue(CInt(DxfCode.ExtendedDataHandle), AliInf.HorOid.Handle))
                    For Each ObjId As ObjectId In TmpLst
                        Dim TmpEnt As Entity = ObjId.GetObject(OpenMode.ForWrite)
                        TmpEnt.XData = NewRbf
                    Next
                End Using
                CurTrx.Commit()
                Me.Close()
            End Using
        Else
            MsgBox("No Location Data Found", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    ''' <summary>
    ''' Reloads the alignment info as soon as the list selection changes, which also runs when Load
    ''' selects the first entry.
    ''' </summary>
    Private Sub AliLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles AliLst.SelectedIndexChanged
        ' Get the Information
        Using CurTrx As Transaction = ActDbs.TransactionManager.StartTransaction
            AliInf = Alignments.GetInfo(AliLst.Text)
        End Using
    End Sub

    ''' <summary>
    ''' The form is disabled while the prompt waits in the drawing, so the grid can't be edited
    ''' during the pick, and it is enabled again whatever the result.
    ''' </summary>
    Private Sub AliPik_Click(sender As Object, e As EventArgs) Handles AliPik.Click
        ' Disable the Form
        Me.Enabled = False
        ' Define the Options
        Dim PmtEntOpt As New PromptEntityOptions(vbLf & "DS> Select Alignment: ")
        PmtEntOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' Define Object ID
        Dim AliOid As ObjectId = Nothing
        ' Get the Selection
        Dim PmtEntRes As PromptEntityResult = ActEdt.GetEntity(PmtEntOpt)
        ' Test the Status
        If PmtEntRes.Status = PromptStatus.OK Then
            ' Assign the Object ID
            AliOid = PmtEntRes.ObjectId
            ' Get the Information
            Using CurTrx As Transaction = ActDbs.TransactionManager.StartTransaction
                AliInf = Alignments.GetInfo(AliOid)
                ' A valid id means the picked entity was an alignment; the list is then set to the
                ' name whose dictionary entry holds that id, and the station range is echoed to
                ' two decimals.
                If AliInf.HorOid.IsValid Then
                    ' Set the List
                    AliLst.Text = Alignments.GetDictionary.First(Function(Kvp) Kvp.Value = AliInf.HorOid).Key
                    ' Echo
                    EchoString(ActEdt, "DS> Alignment: " & AliInf.AliNam & " (" & AliInf.BegSta.ToString("0.00") & " > " & AliInf.EndSta.ToString("0.00") & ")", True)
                End If
            End Using
        End If
        ' Enable the Form
        Me.Enabled = True
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        ' Close the Form
        Me.Close()
    End Sub

    ''' <summary>
    ''' File layout: a header line starting with AlreMex CBP, then the row count, then a headings
    ''' line, then one line per row. Columns are separated by ¦ and line breaks inside a cell are
    ''' written as ». A file without the header leaves the grid empty.
    ''' </summary>
    Private Sub DatLod_Click(sender As Object, e As EventArgs) Handles DatLod.Click
        ' Define Open File Dialog
        Dim OpnFil As New OpenFileDialog
        OpnFil.Filter = "Alignment Block Place File (*.cbp)|*.cbp"
        OpnFil.Title = "Select Data File"
        If OpnFil.ShowDialog = DialogResult.OK Then
            ' Set the Grid
            WrkGrd.Rows.Clear()
            WrkGrd.SuspendLayout()
            ' Define First Block Found Value
            Dim FndBlk As String = ""
            ' Read Data
            Using ReaStm As New IO.StreamReader(OpnFil.FileName, System.Text.Encoding.Default)
                ' Read the First Line
                Dim StrLin As String = ReaStm.ReadLine
                ' Test for File Header
                If StrLin IsNot Nothing AndAlso StrLin.StartsWith("AlreMex CBP") Then
                    ' The count line sets how many rows are added ahead of time, and exactly that
                    ' many data lines are then read into them.
                    Dim RowCnt As Integer = GenStrings.ToInteger(ReaStm.ReadLine)
                    ' Set the Rows
                    If RowCnt > 0 Then WrkGrd.Rows.Add(RowCnt)
                    ' Skip the Field Headings
                    Dim FldHdr As String = ReaStm.ReadLine
                    ' Add the Data
                    For IntX As Integer = 0 To RowCnt - 1
                        Dim RowVal As String = ReaStm.ReadLine
                        ' Columns split on the broken-bar character; each value turns » back into
                        ' a line feed and is trimmed, so multi-line attribute text survives the
                        ' round trip.
                        Dim ColLst As New List(Of String)(RowVal.Split(ChrW(166)))
                        For IntY As Integer = 0 To ColLst.Count - 1
                            WrkGrd.Item(IntY, IntX).Value = ColLst.Item(IntY).Replace(ChrW(187), vbLf).Trim
                        Next
                        ' The first row naming a block that exists in the drawing becomes the
                        ' selected block in the block list.
                        If FndBlk.Length = 0 Then
                            If BlkLst.Items.Contains(ColLst.Item(0)) Then
                                FndBlk = ColLst.Item(0)
                            End If
                        End If
                    Next
                End If
                ReaStm.Close()
            End Using
            ' Set the Default Block
            If FndBlk.Length > 0 Then BlkLst.Text = FndBlk
            ' Clearing the current cell makes the next block-select click append a new row instead
            ' of overwriting a loaded one.
            WrkGrd.CurrentCell = Nothing
            WrkGrd.ResumeLayout()
        End If
    End Sub

    ''' <summary>
    ''' Writes the same layout that the load handler reads, so saved files can be loaded back into
    ''' the grid.
    ''' </summary>
    Private Sub DatSav_Click(sender As Object, e As EventArgs) Handles DatSav.Click
        ' Commit any Edits
        WrkGrd.EndEdit()
        ' Define Save File Dialog
        Dim SavFil As New SaveFileDialog
        SavFil.Filter = "Alignment Block Place File (*.cbp)|*.cbp"
        SavFil.Title = "Specify Output File"
        ' With the overwrite prompt off and append set to False, an existing file is replaced
        ' without asking.
        SavFil.OverwritePrompt = False
        If SavFil.ShowDialog = DialogResult.OK Then
            ' Write Station Information
            Using WriStm As New IO.StreamWriter(SavFil.FileName, False, System.Text.Encoding.Default)
                ' Write the Header Information
                WriStm.WriteLine("AlreMex CBP 1.0")
                ' The count leaves out the entry row; with three filled rows the grid has four
                ' rows and "3" is written.
                WriStm.WriteLine(Format(WrkGrd.RowCount - 1))
                WriStm.WriteLine("Block¦Station¦Offset¦Scale¦Rotation¦Layer¦Attributes")
                ' Write Each Row Information
                For RowIdx As Integer = 0 To WrkGrd.RowCount - 2
                    For ColIdx As Integer = 0 To WrkGrd.ColumnCount - 1
                        Dim CelVal As String = ""
                        If WrkGrd.Item(ColIdx, RowIdx).Value IsNot Nothing Then CelVal = CType(WrkGrd.Item(ColIdx, RowIdx).Value, String)
                        WriStm.Write(CelVal.Replace(vbLf, ChrW(187)).Trim)
                        ' A separator goes between columns but not after the last, which gives the
                        ' same column count as the headings line.
                        WriStm.Write(IIf(ColIdx < WrkGrd.ColumnCount - 1, "¦", ""))
                    Next
                    WriStm.WriteLine()
                Next
                WriStm.Close()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Saves the delete-old choice so Load can restore it on the next run.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Save Settings to the Registry
        GenRegistry.RegPutValue("C3DTools", ObjKey, "DelOld", DelOld.Checked)
    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Works even when a control has focus, because Load turns on KeyPreview.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Set CAD Theme
        If SupExtEditor.DarkTheme(ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)
        ' Add Build to Title
        If Not System.Diagnostics.Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text
        ' Get the Registry Settings
        DelOld.Checked = CBool(GenRegistry.RegGetValue("C3DTools", ObjKey, "DelOld", True))
        ' Load List Values
        Using CurTrx As Transaction = ActDbs.TransactionManager.StartTransaction
            ' Get the Alignment Names
            Dim AliLst As List(Of String) = Alignments.GetList
            ' The local list shares the control's name, so the control is reached through Me;
            ' selecting index 0 fires the selection handler, which loads that alignment's info.
            If AliLst.Count > 0 Then
                Me.AliLst.Items.AddRange(AliLst.ToArray)
                Me.AliLst.SelectedIndex = 0
            End If
            ' Get the Block List
            Dim BlkLst As List(Of String) = BlockList(ActDbs, False, False)
            If BlkLst.Count > 0 Then
                Me.BlkLst.Items.AddRange(BlkLst.ToArray)
                Me.BlkLst.SelectedIndex = 0
            End If
            ' Test Options
            If AliLst.Count = 0 Or BlkLst.Count = 0 Then
                RanBar.Enabled = False
                Accept.Enabled = False
            End If
        End Using
        ' Set the Key Values
        Me.KeyPreview = True
    End Sub

    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Warnings are shown once the form is visible, after Load has filled the lists.
        If AliLst.Items.Count = 0 Then MsgBox("No Alignments Defined!", MsgBoxStyle.Exclamation, Me.Text)
        If BlkLst.Items.Count = 0 Then MsgBox("No Blocks Defined!", MsgBoxStyle.Exclamation, Me.Text)
    End Sub

    ''' <summary>
    ''' Adds a row when no cell is current; otherwise it writes the selected block name into column
    ''' 0 of the current row.
    ''' </summary>
    Private Sub SelBlk_Click(sender As Object, e As EventArgs) Handles SelBlk.Click
        ' Add Row ?
        If WrkGrd.CurrentCell Is Nothing Then WrkGrd.CurrentCell = WrkGrd.Item(0, WrkGrd.Rows.Add())
        WrkGrd.Item(0, WrkGrd.CurrentCell.RowIndex).Value = BlkLst.Text
        WrkGrd.EndEdit()
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ' Uses the same key as the registry settings to pick the help topic.
        SupExtEditor.ShowHelp(ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' The toolbar buttons pass the whole grid to the shared grid helpers for browser, copy, Excel,
    ''' paste and Word.
    ''' </summary>
    Private Sub TbrBro_Click(sender As Object, e As EventArgs) Handles TbrBro.Click
        SupExtDataGrid.SendToBrowser(WrkGrd)
    End Sub

    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
        SupExtDataGrid.Copy(WrkGrd)
    End Sub

    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
        SupExtDataGrid.SendToExcel(WrkGrd, False)
    End Sub

    Private Sub TbrPst_Click(sender As Object, e As EventArgs) Handles TbrPst.Click
        SupExtDataGrid.Paste(WrkGrd)
    End Sub

    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(WrkGrd, False)
    End Sub

    Private Sub WrkGrd_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles WrkGrd.CurrentCellDirtyStateChanged
        ' Commit changes immediately
        If WrkGrd.IsCurrentCellDirty Then
            ' Commits each change to the cell at once, so the value is stored without the user
            ' leaving the cell.
            WrkGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    Private Sub WrkGrd_DefaultValuesNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles WrkGrd.DefaultValuesNeeded
        ' Set the Cell Default(s)
        With e.Row
            ' New rows start with text values; scale and rotation default to "1.0" and "0.0", and
            ' an offset left empty is read as zero when blocks are placed.
            .Cells("InsBlk").Value = ""
            .Cells("InsSta").Value = ""
            .Cells("InsOfs").Value = ""
            .Cells("InsScl").Value = "1.0"
            .Cells("InsRot").Value = "0.0"
            .Cells("InsLay").Value = ""
            .Cells("InsAtt").Value = ""
        End With
    End Sub

End Class
