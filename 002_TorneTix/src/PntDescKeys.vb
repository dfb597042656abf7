' Drives a Civil 3D form that lists the active drawing's point description keys in a grid and
' writes grid edits straight back to those keys. Load opens one transaction on ActDbs, and the
' GetObject calls on the drawing's sets and keys run inside it. Accept commits all of the
' session's edits at once, and Cancel rolls them all back. DataGridFill rebuilds ActTbl from the
' drawing, and DataGridSort binds the grid to its sorted view. Imports from a workbook or from
' other drawings go through DataGridMerge into the drawing first, and the grid is then refilled.
' IsInit is raised while the grid is rebuilt or bulk-edited, so CellEndEdit acts only on user
' edits.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports DotNetSupp

Partial Public Class PntDescKeys

    ''' <summary>
    ''' True while code is rebuilding or bulk-changing the grid, and CellEndEdit returns at once
    ''' while it is set. It starts True so nothing is written back before Load finishes.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Table behind the grid. DataGridInit replaces it wholesale (it is passed ByRef) and
    ''' DataGridFill refills it. Its column order must match the index constants below.
    ''' </summary>
    Private ActTbl As New DataTable
    ''' <summary>
    ''' Sorted view of ActTbl that DataGridSort binds to the grid, so grid row indexes follow
    ''' Group-then-Code order rather than table row order.
    ''' </summary>
    Private ActVue As DataView = Nothing
    ''' <summary>
    ''' Topic key handed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "PntDesKey"
    ''' <summary>
    ''' Transaction opened on ActDbs in Load. Reads and writes of the drawing's keys rely on it
    ''' being the open transaction, and Accept or Cancel ends it.
    ''' </summary>
    Private TrnAct As Transaction = Nothing
    '
    Private Const GrpCol As Integer = 0
    ''' <summary>
    ''' Indexes follow the Add order in DataGridInit: Group 0, Code 1, PointStyle 2, LabelStyle 3,
    ''' Format 4, Layer 5, Scale 6, Handle 7. Reordering those columns means changing these
    ''' constants and the literal indexes in CellEndEdit.
    ''' </summary>
    Private Const CodCol As Integer = 1
    Private Const PstCol As Integer = 2
    Private Const LstCol As Integer = 3
    Private Const FmtCol As Integer = 4
    Private Const LayCol As Integer = 5
    Private Const SclCol As Integer = 6
    ''' <summary>
    ''' Handle holds the key's database handle as upper-case hex, so handle value 10879 is stored as
    ''' 2A7F. It is the only link from a grid row back to its PointDescriptionKey.
    ''' </summary>
    Private Const HndCol As Integer = 7

    ''' <summary>
    ''' Commits every change made since Load in one step (deletions, purges, imports and cell
    ''' edits), then closes. FormClosing afterwards disposes the already committed transaction.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click

        ActVue.Dispose()
        TrnAct.Commit()
        IsInit = True
        Close()

    End Sub
    ''' <summary>
    ''' Aborts the session transaction, so the drawing returns to its state at Load and every edit
    ''' made through the grid is discarded.
    ''' </summary>
    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click

        ActVue.Dispose()
        TrnAct.Abort()
        IsInit = True
        Close()

    End Sub
    ''' <summary>
    ''' Runs the command chosen in CmdLst. The style commands look up the name typed in FldOne in
    ''' the drawing's style references. When it is found, they set it on each selected key and copy
    ''' the name into the matching grid cell, so no refill is needed.
    ''' </summary>
    Private Sub CmdBeg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdBeg.Click

        IsInit = True
        Select Case CmdLst.Text
            Case "Select All", "Clear All"
                ' Select All and Clear All share one loop, and the first word decides whether rows
                ' are selected or cleared.
                Dim flgSel As Boolean = CmdLst.Text.StartsWith("Select")
                Dim I As Integer
                For I = 0 To WrkGrd.RowCount - 1
                    WrkGrd.Rows(I).Selected = flgSel
                Next
            Case "Set LabelStyle"
                Dim PrjCvl As CivilDocument = CivilDocument.GetCivilDocument(ActDbs)
                Dim DctStl As Dictionary(Of String, ObjectId) = CivCommon.PointLabelReference(PrjCvl)
                ' A name missing from the references leaves every key untouched and only reports
                ' it.
                If DctStl.ContainsKey(FldOne.Text) Then
                    For Each Dgr As DataGridViewRow In WrkGrd.SelectedRows
                        Dim DwgOid As ObjectId = ObjMix2Oid(Dgr.Cells(HndCol).Value)
                        Using PntDsc As PointDescriptionKey = DwgOid.GetObject(OpenMode.ForWrite)
                            PntDsc.LabelStyleId = DctStl(FldOne.Text)
                            WrkGrd.Item(LstCol, Dgr.Index).Value = FldOne.Text
                        End Using
                    Next
                Else : MsgBox("LabelStyle Record Not Found")
                End If
                PrjCvl.Dispose()
            Case "Set PointStyle"
                Dim PrjCvl As CivilDocument = CivilDocument.GetCivilDocument(ActDbs)
                Dim DctStl As Dictionary(Of String, ObjectId) = CivCommon.PointStyleReference(PrjCvl)
                If DctStl.ContainsKey(FldOne.Text) Then
                    For Each Dgr As DataGridViewRow In WrkGrd.SelectedRows
                        Dim DwgOid As ObjectId = ObjMix2Oid(Dgr.Cells(HndCol).Value)
                        Using PntDsc As PointDescriptionKey = DwgOid.GetObject(OpenMode.ForWrite)
                            PntDsc.StyleId = DctStl(FldOne.Text)
                            WrkGrd.Item(PstCol, Dgr.Index).Value = FldOne.Text
                        End Using
                    Next
                Else : MsgBox("PointStyle Record Not Found")
                End If
                PrjCvl.Dispose()
        End Select
        ' Lowered again so later user edits reach CellEndEdit.
        IsInit = False

    End Sub
    ''' <summary>
    ''' Shows the single value field, prefilled with &lt;default&gt;, only for the two style
    ''' commands. Any other command hides both label and field pairs.
    ''' </summary>
    Private Sub CmdLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdLst.SelectedIndexChanged

        Select Case CmdLst.Text
            Case "Set LabelStyle", "Set PointStyle"
                LabOne.Visible = True : LabOne.Text = "Value:"
                FldOne.Visible = True : FldOne.Text = "<default>"
                LabTwo.Visible = False : LabTwo.Text = ":"
                FldTwo.Visible = False : FldTwo.Text = ""
            Case Else
                LabOne.Visible = False
                FldOne.Visible = False
                LabTwo.Visible = False
                FldTwo.Visible = False
        End Select

    End Sub
    Private Sub PntDescKeys_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated

    End Sub
    ''' <summary>
    ''' Runs on every close path, including Escape. Disposing a transaction that Accept did not
    ''' commit aborts it, so closing without Accept discards the session's changes.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If ActVue IsNot Nothing Then ActVue.Dispose()
        If TrnAct IsNot Nothing Then TrnAct.Dispose()

    End Sub
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' KeyPreview, set in Load, lets the form see Escape before the focused control does.
        If e.KeyCode = Keys.Escape Then Close()

    End Sub
    ''' <summary>
    ''' The transaction must be started before DataGridInit and DataGridFill, because the fill opens
    ''' the drawing's sets and keys through it.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        TrnAct = ActDbs.TransactionManager.StartTransaction
        Call DataGridInit(ActTbl)
        Call DataGridFill()
        ' Column 1 is Code.
        WrkGrd.Columns(1).Width = 150
        ' Leaves no cell current after the fill, so nothing starts out selected for editing.
        WrkGrd.CurrentCell = Nothing
        KeyPreview = True
        IsInit = False

    End Sub
    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        Call ShowHelp(ActEdt, ObjKey)

    End Sub
    Private Sub TbrCpy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrCpy.Click

        Call WrkGrd.SendToClipboard()

    End Sub
    ''' <summary>
    ''' Erases each selected key inside the session transaction and drops its grid row. Erased keys
    ''' report IsErased, which DataGridFill checks to leave them out of later refills.
    ''' </summary>
    Private Sub TbrDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrDel.Click

        For Each Dgr As DataGridViewRow In WrkGrd.SelectedRows
            Dim DwgOid As ObjectId = ObjMix2Oid(Dgr.Cells(HndCol).Value)
            Using DscKey As PointDescriptionKey = DwgOid.GetObject(OpenMode.ForWrite)
                DscKey.Erase()
            End Using
            WrkGrd.Rows.RemoveAt(Dgr.Index)
        Next

    End Sub
    Private Sub TbrExl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrExl.Click

        Call WrkGrd.SendToExcel(False)

    End Sub
    Private Sub TbrExp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrExp.Click

        Using SavDlg As New SaveFileDialog
            With SavDlg
                .Filter = "Microsoft Excel OpenXML (*.xlsx)|*.xlsx"
                .Title = "Specify Output File"
                'Show dialog and get result.
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    ' FileInUse is checked first so a workbook open elsewhere is reported instead
                    ' of being written.
                    If Not .FileName.FileInUse Then
                        If DataGridSave(.FileName) = False Then
                            MsgBox("Error Exporting File", vbExclamation, "C3DTools Description Keys")
                        End If
                    Else : MsgBox("File Appears Open (In Excel)", MsgBoxStyle.Exclamation)
                    End If
                End If
            End With
        End Using

    End Sub
    ''' <summary>
    ''' Imports key definitions from a workbook. DataGridMerge writes the rows to the drawing, then
    ''' the grid is rebuilt from the drawing, so only what was applied appears. A missing or empty
    ''' table changes nothing.
    ''' </summary>
    Private Sub TbrImp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrImp.Click

        Using OpnDlg As New OpenFileDialog
            With OpnDlg
                .Filter = "Microsoft Excel OpenXML (*.xlsx)|*.xlsx"
                .Title = "Specify Source File"
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Dim FilTbl As DataTable = DataGridLoad(.FileName)
                    If FilTbl IsNot Nothing AndAlso FilTbl.Rows.Count > 0 Then
                        DataGridMerge(FilTbl)
                        DataGridFill()
                        FilTbl.Clear() : FilTbl = Nothing
                    End If
                End If
            End With
        End Using

    End Sub
    ''' <summary>
    ''' After confirmation, clears and erases every description key set in the drawing and binds a
    ''' fresh empty table. This stays inside the session transaction, so Cancel still restores the
    ''' keys.
    ''' </summary>
    Private Sub TbrNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrNew.Click

        If MsgBox("Purge all existing description keys in current drawing?",
                  MsgBoxStyle.YesNo,
                  "C3DTools Description Keys") = MsgBoxResult.Yes Then
            Dim ColDsc As PointDescriptionKeySetCollection = PointDescriptionKeySetCollection.GetPointDescriptionKeySets(ActDbs)
            If ColDsc.Count > 0 Then
                For Each GrpOid As ObjectId In ColDsc
                    Using DscSet As PointDescriptionKeySet = GrpOid.GetObject(OpenMode.ForWrite)
                        DscSet.Clear() : DscSet.Erase()
                    End Using
                Next
            End If
            ColDsc.Clear()
            DataGridInit(ActTbl)
        End If

    End Sub
    ''' <summary>
    ''' Handle is hidden only while the printout is produced and then shown again. TbrTbl and TbrWrd
    ''' do the same around their output.
    ''' </summary>
    Private Sub TbrPrt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrPrt.Click

        WrkGrd.Columns("Handle").Visible = False
        Call WrkGrd.SendToBrowser()
        WrkGrd.Columns("Handle").Visible = True

    End Sub
    ''' <summary>
    ''' Harvests description keys from other drawings or templates. Each chosen file is read into a
    ''' side database and its keys are collected into ScnTbl, with style, label and layer ids turned
    ''' into names. The collected rows are then merged into the current drawing by name, so a style
    ''' or layer the current drawing lacks is not applied.
    ''' </summary>
    Private Sub TbrScn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrHar.Click

        Using OpnDlg As New OpenFileDialog
            With OpnDlg
                .Filter = "All Supported Formats|*.dwg;*.dwt|AutoCAD Drawing File (*.dwg)|*.dwg|" +
                    "AutoCAD Drawing Template (*.dwt)|*.dwt"
                .Title = "Select Files to Import"
                .Multiselect = True
                If Debugger.IsAttached Then .InitialDirectory = "D:\Temp\Data\DescKeys"
                If .ShowDialog() = DialogResult.OK Then
                    WrkGrd.SuspendLayout()
                    ' Clone copies only the column schema, so ScnTbl starts empty with the same
                    ' columns DataGridMerge expects.
                    Dim ScnTbl As DataTable = ActTbl.Clone
                    ProgressInit(ActEdt, "Evaluating:", .FileNames.Length)
                    For Each DwgPth As String In .FileNames
                        ' Files saved in a newer format than the running host are skipped and
                        ' reported on the command line.
                        If DwgPth.DwgVersInt <= VersionNum(ActEdt) Then
                            ' The working database is recorded here and set back once the side
                            ' database is closed, so later calls run against the active drawing.
                            Dim BakDbs As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                            ' Database(False, True) creates an empty database with no document,
                            ' into which ReadDwgFile loads the file for reading.
                            Using SrcDbs As New Database(False, True)
                                SrcDbs.ReadDwgFile(DwgPth, IO.FileShare.Read, False, vbNullString)
                                Using ScnTrn As Transaction = SrcDbs.TransactionManager.StartTransaction
                                    Dim CvlDoc As CivilDocument = CivilDocument.GetCivilDocument(SrcDbs)
                                    Dim DctLyr As Dictionary(Of ObjectId, String) = LayerNameDictionary(SrcDbs)
                                    Dim DctPts As Dictionary(Of ObjectId, String) = CivCommon.PointStyleDictionary(CvlDoc)
                                    Dim DctLab As Dictionary(Of ObjectId, String) = CivCommon.PointLabelDictionary(CvlDoc)
                                    Dim ColDsc As PointDescriptionKeySetCollection = PointDescriptionKeySetCollection.GetPointDescriptionKeySets(SrcDbs)
                                    If ColDsc.Count > 0 Then
                                        For Each GrpOid As ObjectId In ColDsc
                                            Using GrpDsc As PointDescriptionKeySet = GrpOid.GetObject(OpenMode.ForRead)
                                                Dim DscIds As ObjectIdCollection = GrpDsc.GetPointDescriptionKeyIds
                                                For Each DscOid As ObjectId In DscIds
                                                    Using PntDsc As PointDescriptionKey = DscOid.GetObject(OpenMode.ForRead)
                                                        ' Each Group/Code pair is taken only once across all
                                                        ' files, so the first file holding it wins. Single
                                                        ' quotes are doubled for the Select filter, so a
                                                        ' group named Top'Lvl is matched as 'Top''Lvl'.
                                                        Dim FilExp As String = "Group = '" & GrpDsc.Name.Replace("'", "''") & "' And Code = '" & PntDsc.Code.Replace("'", "''") & "'"
                                                        If ScnTbl.Select(FilExp).Length = 0 Then
                                                            Dim NewRow As DataRow = ScnTbl.Rows.Add()
                                                            NewRow.Item(GrpCol) = True
                                                            NewRow.Item(GrpCol) = GrpDsc.Name
                                                            NewRow.Item(CodCol) = PntDsc.Code
                                                            If PntDsc.ApplyStyleId Then
                                                                ' Style, label and layer are stored as names from
                                                                ' the source drawing's dictionaries, because
                                                                ' ObjectIds from the side database do not identify
                                                                ' objects in the current drawing.
                                                                NewRow.Item(PstCol) = DctPts.Item(PntDsc.StyleId)
                                                            End If
                                                            If PntDsc.ApplyLabelStyleId Then
                                                                If PntDsc.LabelStyleId.IsValid Then
                                                                    NewRow.Item(LstCol) = DctLab.Item(PntDsc.LabelStyleId)
                                                                End If
                                                            End If
                                                            NewRow.Item(FmtCol) = PntDsc.Format
                                                            If PntDsc.ApplyLayerId Then
                                                                ' A layer id that is invalid, missing from the
                                                                ' dictionary or throws while being checked leaves
                                                                ' the Layer cell empty.
                                                                Try
                                                                    If PntDsc.LayerId.IsValid Then
                                                                        If DctLyr.ContainsKey(PntDsc.LayerId) Then
                                                                            NewRow.Item(LayCol) = DctLyr.Item(PntDsc.LayerId)
                                                                        End If
                                                                    End If
                                                                Catch ex As System.Exception : End Try
                                                            End If
                                                            ' Scale takes the scale parameter when that is
                                                            ' applied, otherwise the fixed scale factor, so both
                                                            ' share one column.
                                                            If PntDsc.ApplyScaleParameter Then
                                                                NewRow.Item(SclCol) = PntDsc.ScaleParameter
                                                            ElseIf PntDsc.ApplyFixedScaleFactor Then
                                                                NewRow.Item(SclCol) = PntDsc.FixedScaleFactor
                                                            End If
                                                        End If
                                                    End Using
                                                Next
                                            End Using
                                        Next
                                    End If
                                    CvlDoc.Dispose()
                                    ' The transaction only read objects, and committing ends it
                                    ' before the side database is disposed.
                                    ScnTrn.Commit()
                                End Using
                            End Using
                            HostApplicationServices.WorkingDatabase = BakDbs
                        Else
                            EchoString(ActEdt, "DS> [" & System.IO.Path.GetFileNameWithoutExtension(DwgPth) & "] Skipped, Drawing Version Higher!", True)
                        End If
                        Call ProgressBump(ActEdt)
                    Next
                    Call ProgressStop(ActEdt)
                    ' Nothing is merged when no file yielded a key.
                    If ScnTbl.Rows.Count > 0 Then
                        Dim TmeSta As Date = Now()
                        EchoString(ActEdt, "DS> Merging (" & CStr(ScnTbl.Rows.Count) & ") Records ... ", False)
                        Call DoEvents()
                        ' Merge writes to the drawing first, then Fill rebuilds the grid from it.
                        DataGridMerge(ScnTbl)
                        DataGridFill()
                        EchoString(ActEdt, "DS> Merging (" & CStr(ScnTbl.Rows.Count) & ") Records ... " & Now.Subtract(TmeSta).TotalSeconds.ToString("0.0000 Seconds"), True)
                        Call DoEvents()
                        ScnTbl.Clear() : ScnTbl = Nothing
                    End If
                    WrkGrd.ResumeLayout()
                End If
            End With
        End Using

    End Sub
    Private Sub TbrSrt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrSrt.Click

        Call DataGridSort()

    End Sub
    Private Sub TbrTbl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrTbl.Click

        WrkGrd.Tag = "Description Keys"
        WrkGrd.Columns("Handle").Visible = False
        Call WrkGrd.SendToTable
        WrkGrd.Columns("Handle").Visible = True

    End Sub
    Private Sub TbrWrd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrWrd.Click

        WrkGrd.Columns("Handle").Visible = False
        Call WrkGrd.SendToWord(False)
        WrkGrd.Columns("Handle").Visible = True

    End Sub
    ''' <summary>
    ''' Writes one edited cell back to its key, found through the row's Handle. Rows whose Group or
    ''' Code does not pass IsValid are ignored. Style, label and layer names that are not found
    ''' leave the key unchanged, while the cell keeps the typed text.
    ''' </summary>
    Private Sub WrkGrd_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles WrkGrd.CellEndEdit

        If IsInit Then Return
        If WrkGrd.Item("Group", e.RowIndex).Value.ToString.IsValid AndAlso
            WrkGrd.Item("Code", e.RowIndex).Value.ToString.IsValid Then
            Dim PrjCvl As CivilDocument = CivilDocument.GetCivilDocument(ActDbs)
            Dim DwgOid As ObjectId = ObjMix2Oid(WrkGrd.Item(HndCol, e.RowIndex).Value)
            Dim StrVal As String = CStr(WrkGrd.Item(e.ColumnIndex, e.RowIndex).Value)
            Select Case e.ColumnIndex
                ' Editing Group moves the key. The named set is found or created, and a key with
                ' the same code is found or created in it. The listed settings are copied across,
                ' the old key is erased, and the row's Handle is pointed at the new key.
                Case 0
                    Dim ColDsc As PointDescriptionKeySetCollection = PointDescriptionKeySetCollection.GetPointDescriptionKeySets(ActDbs)
                    Dim SetOid As ObjectId = ObjectId.Null
                    If Not ColDsc.Contains(StrVal) Then
                        SetOid = ColDsc.Add(StrVal)
                    Else : SetOid = ColDsc.Item(StrVal)
                    End If
                    Using DscGrp As PointDescriptionKeySet = SetOid.GetObject(OpenMode.ForWrite)
                        Dim PntDsc As PointDescriptionKey = DwgOid.GetObject(OpenMode.ForWrite)
                        Dim KeyOid As ObjectId = ObjectId.Null
                        If Not DscGrp.Contains(PntDsc.Code) Then
                            KeyOid = DscGrp.Add(PntDsc.Code)
                        Else : KeyOid = DscGrp.Item(PntDsc.Code)
                        End If
                        '  Copy Settings to New Group
                        Dim NewDsc As PointDescriptionKey = KeyOid.GetObject(OpenMode.ForWrite)
                        NewDsc.ApplyStyleId = PntDsc.ApplyStyleId
                        NewDsc.StyleId = PntDsc.StyleId
                        NewDsc.ApplyLabelStyleId = PntDsc.ApplyLabelStyleId
                        NewDsc.LabelStyleId = PntDsc.LabelStyleId
                        NewDsc.Format = PntDsc.Format
                        NewDsc.ApplyLayerId = PntDsc.ApplyLayerId
                        NewDsc.LayerId = PntDsc.LayerId
                        NewDsc.ScaleParameter = PntDsc.ScaleParameter
                        '  Delete Old Group Setting
                        If KeyOid <> DwgOid Then PntDsc.Erase()
                        ' The row must carry the new key's handle, or later edits would address
                        ' the erased key.
                        WrkGrd.Item(HndCol, e.RowIndex).Value = KeyOid.Handle.Value.ToString("X")
                        PntDsc.Dispose()
                        NewDsc.Dispose()
                    End Using
                Case 1
                    ' Changes the key's code in place. The Handle stays valid because the object
                    ' is the same.
                    Using PntDsc As PointDescriptionKey = DwgOid.GetObject(OpenMode.ForWrite)
                        PntDsc.Code = CStr(WrkGrd.Item(1, e.RowIndex).Value)
                    End Using
                Case 2
                    Using PntDsc As PointDescriptionKey = DwgOid.GetObject(OpenMode.ForWrite)
                        Dim DctStl As Dictionary(Of String, ObjectId) = CivCommon.PointStyleReference(PrjCvl)
                        If DctStl.ContainsKey(StrVal) Then
                            PntDsc.StyleId = DctStl(StrVal)
                        End If
                    End Using
                Case 3
                    Using PntDsc As PointDescriptionKey = DwgOid.GetObject(OpenMode.ForWrite)
                        Dim DctStl As Dictionary(Of String, ObjectId) = CivCommon.PointLabelReference(PrjCvl)
                        If DctStl.ContainsKey(StrVal) Then
                            PntDsc.LabelStyleId = DctStl(StrVal)
                        End If
                    End Using
                Case 4
                    Using PntDsc As PointDescriptionKey = DwgOid.GetObject(OpenMode.ForWrite)
                        PntDsc.Format = StrVal
                    End Using
                Case 5
                    Using PntDsc As PointDescriptionKey = DwgOid.GetObject(OpenMode.ForWrite)
                        Dim DctLay As Dictionary(Of String, ObjectId) = LayerNameReference(ActDbs)
                        If DctLay.ContainsKey(StrVal) Then
                            PntDsc.LayerId = DctLay(StrVal)
                        End If
                    End Using
                Case 6
                    Using PntDsc As PointDescriptionKey = DwgOid.GetObject(OpenMode.ForWrite)
                        ' ToInteger converts the typed text, so the scale parameter is stored as a
                        ' whole number.
                        PntDsc.ScaleParameter = StrVal.ToInteger
                    End Using
            End Select
            PrjCvl.Dispose()
        End If

    End Sub
    ''' <summary>
    ''' When the user starts the new row, a key is created in the drawing at once, with a code from
    ''' DateTimeKey. It goes into the first existing set, or into a new set named NEW when the
    ''' drawing has none. The row gets that key's Handle so later cell edits can reach it.
    ''' </summary>
    Private Sub WrkGrd_DefaultValuesNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles WrkGrd.DefaultValuesNeeded

        Dim GrpKey As String = "NEW"
        Dim PntKey As String = DateTimeKey(Nothing)
        Dim GrpOid As ObjectId = ObjectId.Null
        Dim DscOid As ObjectId = ObjectId.Null
        Dim ColDsc As PointDescriptionKeySetCollection = PointDescriptionKeySetCollection.GetPointDescriptionKeySets(ActDbs)
        If ColDsc.Count > 0 Then
            Using GrpDsc As PointDescriptionKeySet = ColDsc.Item(0).GetObject(OpenMode.ForRead)
                GrpKey = GrpDsc.Name : GrpOid = GrpDsc.ObjectId
            End Using
        Else
            GrpOid = ColDsc.Add(GrpKey)
        End If
        Using GrpDsc As PointDescriptionKeySet = GrpOid.GetObject(OpenMode.ForWrite)
            DscOid = GrpDsc.Add(PntKey)
        End Using
        With e.Row
            .Cells("Group").Value = GrpKey
            .Cells("Code").Value = PntKey
            .Cells("PointStyle").Value = ""
            .Cells("LabelStyle").Value = ""
            .Cells("Format").Value = ""
            .Cells("Layer").Value = ""
            ' Scale starts at 1 while the text cells start empty.
            .Cells("Scale").Value = 1
            .Cells("Handle").Value = DscOid.Handle.Value.ToString("X")
        End With

    End Sub
    ''' <summary>
    ''' Replaces the table passed by reference with a new, empty eight-column one and binds it to
    ''' the grid directly. The grid bypasses ActVue until DataGridSort binds the sorted view again.
    ''' </summary>
    Public Sub DataGridInit(ByRef PrcTbl As DataTable)

        PrcTbl = New DataTable
        PrcTbl.TableName = "DescKeys"
        PrcTbl.Columns.Add("Group", GetType(String))
        PrcTbl.Columns.Add("Code", GetType(String))
        PrcTbl.Columns.Add("PointStyle", GetType(String))
        PrcTbl.Columns.Add("LabelStyle", GetType(String))
        PrcTbl.Columns.Add("Format", GetType(String))
        PrcTbl.Columns.Add("Layer", GetType(String))
        PrcTbl.Columns.Add("Scale", GetType(Double))
        PrcTbl.Columns.Add("Handle", GetType(String))
        WrkGrd.DataSource = PrcTbl

    End Sub
    ''' <summary>
    ''' Only an .xlsx path is read, and the first table loaded by LoadXLSx is returned. Any other
    ''' extension returns Nothing, which TbrImp checks for.
    ''' </summary>
    Public Function DataGridLoad(ByVal FilNam As String) As DataTable

        Dim SrcTbl As DataTable = Nothing
        Select Case IO.Path.GetExtension(FilNam).ToUpper
            Case ".XLSX"
                Dim SrcSet As New DataSet
                SrcSet.LoadXLSx(FilNam)
                SrcTbl = SrcSet.Tables(0)
        End Select
        Return SrcTbl

    End Function
    ''' <summary>
    ''' Writes each row into the drawing by Group and Code, creating missing sets and keys, and does
    ''' nothing unless both columns exist. The grid itself is not touched, so callers refill it
    ''' afterwards.
    ''' </summary>
    Public Sub DataGridMerge(ByVal DatTbl As DataTable)

        If DatTbl Is Nothing Then Exit Sub
        If Not DatTbl.Columns.Contains("Group") Then Exit Sub
        If Not DatTbl.Columns.Contains("Code") Then Exit Sub
        WrkGrd.SuspendLayout()
        ' Adding rows through the grid is switched off for the duration of the merge and switched
        ' back on at the end.
        WrkGrd.AllowUserToAddRows = False
        Dim TmeSta As Date = Now()
        EchoString(ActEdt, "DS> Evaluating (" & CStr(DatTbl.Rows.Count) & ") Rows of Data ... ", False)
        Call DoEvents()
        Dim PrjCvl As CivilDocument = CivilDocument.GetCivilDocument(ActDbs)
        Dim DctLyr As Dictionary(Of String, ObjectId) = LayerNameReference(ActDbs)
        Dim DctPts As Dictionary(Of String, ObjectId) = PointStyleReference(PrjCvl)
        Dim DctLab As Dictionary(Of String, ObjectId) = PointLabelReference(PrjCvl)
        Dim ColDsc As PointDescriptionKeySetCollection = PointDescriptionKeySetCollection.GetPointDescriptionKeySets(ActDbs)
        ' Existing sets and keys are indexed by upper-case name and compared without case, so Topo
        ' and TOPO map to the same set.
        Dim GrpDct As New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
        Dim DscDct As New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
        For Each GrpOid As ObjectId In ColDsc
            Using GrpDsc As PointDescriptionKeySet = GrpOid.GetObject(OpenMode.ForRead)
                GrpDct.Add(GrpDsc.Name.ToUpper, GrpDsc.ObjectId)
                For Each DscOid As ObjectId In GrpDsc.GetPointDescriptionKeyIds
                    Using PntDsc As PointDescriptionKey = DscOid.GetObject(OpenMode.ForRead)
                        ' The composite GROUP|CODE entry identifies one key across all sets.
                        DscDct.Add(GrpDsc.Name.ToUpper & "|" & PntDsc.Code.ToUpper, PntDsc.ObjectId)
                    End Using
                Next
            End Using
        Next
        For Each Rowx As DataRow In DatTbl.Rows
            Dim DscGrp As String = CStr(Rowx.Item("Group"))
            Dim DscCod As String = CStr(Rowx.Item("Code"))
            Dim GrpOid As ObjectId = ObjectId.Null
            Dim DscOid As ObjectId = ObjectId.Null
            '  Get/Add Description Key Set(Point Group)
            Dim DscKey As String = DscGrp.ToUpper & "|" & DscCod.ToUpper
            ' Splitting the composite entry gives back the upper-case group and code, so Group
            ' Topo with Code tree* yields TOPO and TREE*.
            Dim TmpSrt As New List(Of String)(DscKey.Split(CChar("|")))
            If Not GrpDct.ContainsKey(TmpSrt.Item(0)) Then
                ' A new set is created with the row's own casing; only its index entry is
                ' upper-case.
                GrpOid = ColDsc.Add(DscGrp)
                GrpDct.Add(TmpSrt.Item(0), GrpOid)
            Else : GrpOid = GrpDct.Item(TmpSrt.Item(0))
            End If
            Using KeySet As PointDescriptionKeySet = GrpOid.GetObject(OpenMode.ForWrite)
                '  Get/Add Description Key (Point Code)
                If Not DscDct.ContainsKey(DscKey) Then
                    ' A new key is added under the upper-case code, and the Code assignment below
                    ' restores the row's casing.
                    DscOid = KeySet.Add(TmpSrt.Item(1))
                    DscDct.Add(DscKey, DscOid)
                Else
                    ' For a key already indexed, the set is asked for it by upper-case code. When
                    ' the set reports none, DscOid stays Null and the row's values are skipped.
                    If KeySet.Contains(TmpSrt.Item(1)) Then DscOid = KeySet.Item(TmpSrt.Item(1))
                End If
                '  Set Description Key(Point Code) Properties
                If DscOid.IsValid Then
                    Using PntDsc As PointDescriptionKey = DscOid.GetObject(OpenMode.ForWrite)
                        PntDsc.Code = DscCod
                        ' Style, label and layer are applied only when the cell is non-empty and
                        ' the name exists in the current drawing. The Apply flags are not changed
                        ' here.
                        If DatTbl.Columns.Contains("PointStyle") AndAlso Rowx.Item("PointStyle").ToString.IsValid Then
                            If DctPts.ContainsKey(CStr(Rowx.Item("PointStyle"))) Then PntDsc.StyleId = DctPts.Item(CStr(Rowx.Item("PointStyle")))
                        End If
                        If DatTbl.Columns.Contains("LabelStyle") AndAlso Rowx.Item("LabelStyle").ToString.IsValid Then
                            If DctLab.ContainsKey(CStr(Rowx.Item("LabelStyle"))) Then PntDsc.LabelStyleId = DctLab.Item(CStr(Rowx.Item("LabelStyle")))
                        End If
                        ' Format is written whenever the column exists, so an empty cell clears
                        ' the key's format.
                        If DatTbl.Columns.Contains("Format") Then PntDsc.Format = Rowx.Item("Format").ToString
                        If DatTbl.Columns.Contains("Layer") AndAlso Rowx.Item("Layer").ToString.IsValid Then
                            Dim DwgLay As String = CStr(Rowx.Item("Layer"))
                            If DctLyr.ContainsKey(DwgLay) Then PntDsc.LayerId = DctLyr.Item(DwgLay)
                        End If
                        If DatTbl.Columns.Contains("Scale") AndAlso Rowx.Item("Scale").ToString.IsValid Then
                            ' CInt rounds half to even, so a Scale of 2.5 becomes 2 and 3.5
                            ' becomes 4.
                            If IsNumeric(Rowx.Item("Scale")) Then PntDsc.ScaleParameter = CInt(Rowx.Item("Scale"))
                        End If
                    End Using
                End If
            End Using
        Next
        PrjCvl.Dispose()
        WrkGrd.AllowUserToAddRows = True
        WrkGrd.ResumeLayout()
        EchoString(ActEdt, "DS> Evaluating (" & CStr(DatTbl.Rows.Count) & ") Rows of Data ... " & Now.Subtract(TmeSta).TotalSeconds.ToString("0.0000 Seconds"), True)
        Call DoEvents()

    End Sub
    ''' <summary>
    ''' Writes a copy of the grid's table, Handle column included, to the .xlsx named by FilNam and
    ''' returns True on success. Other extensions return False. The copy matters because OutSet is
    ''' cleared afterwards, which would empty the bound table if that table itself had been added.
    ''' </summary>
    Public Function DataGridSave(ByVal FilNam As String)

        Dim FlgDon As Boolean = False
        Select Case IO.Path.GetExtension(FilNam).ToUpper
            Case ".XLSX"
                Dim OutSet As New DataSet : OutSet.DataSetName = ActEdt.DwgName
                OutSet.Tables.Add(ActTbl.Copy)
                FlgDon = OutSet.SaveXLSx(FilNam, True)
                OutSet.Clear() : OutSet.Dispose()
        End Select
        If FlgDon Then EchoString(ActEdt, "DS> Export FIle: [" & FilNam & "] Created", True)
        Return FlgDon

    End Function
    ''' <summary>
    ''' Rebuilds ActTbl from every non-erased key in every set of the drawing, turning ids into
    ''' names through the drawing's dictionaries, then sorts and binds the view. IsInit is held True
    ''' throughout, so the refill triggers no write-back.
    ''' </summary>
    Public Sub DataGridFill()

        IsInit = True
        ActTbl.Rows.Clear()
        WrkGrd.SuspendLayout()
        Dim TmeSta As Date = Now
        EchoString(ActEdt, "DS> Loading Keys in Current Drawing ... ", False)
        Call DoEvents()
        Dim PrjCvl As CivilDocument = CivilDocument.GetCivilDocument(ActDbs)
        Dim DctLyr As Dictionary(Of ObjectId, String) = LayerNameDictionary(ActDbs)
        Dim DctPts As Dictionary(Of ObjectId, String) = CivCommon.PointStyleDictionary(PrjCvl)
        Dim DctLab As Dictionary(Of ObjectId, String) = CivCommon.PointLabelDictionary(PrjCvl)
        Dim ColDsc As PointDescriptionKeySetCollection = PointDescriptionKeySetCollection.GetPointDescriptionKeySets(ActDbs)
        For Each GrpOid As ObjectId In ColDsc
            Using GrpDsc As PointDescriptionKeySet = GrpOid.GetObject(OpenMode.ForRead)
                For Each DscOid As ObjectId In GrpDsc.GetPointDescriptionKeyIds
                    If Not DscOid.IsErased Then
                        Using PntDsc As PointDescriptionKey = DscOid.GetObject(OpenMode.ForRead)
                            Dim NewRow As DataRow = ActTbl.Rows.Add()
                            NewRow.Item(GrpCol) = True
                            NewRow.Item(GrpCol) = GrpDsc.Name
                            NewRow.Item(CodCol) = PntDsc.Code
                            ' <default> is shown when the style flag is off or its id is not in
                            ' the style dictionary. The label column works the same way.
                            NewRow.Item(PstCol) = "<default>"
                            If PntDsc.ApplyStyleId Then
                                If DctPts.ContainsKey(PntDsc.StyleId) Then NewRow.Item(PstCol) = DctPts.Item(PntDsc.StyleId)
                            End If
                            NewRow.Item(LstCol) = "<default>"
                            If PntDsc.ApplyLabelStyleId Then
                                If DctLab.ContainsKey(PntDsc.LabelStyleId) Then NewRow.Item(LstCol) = DctLab.Item(PntDsc.LabelStyleId)
                            End If
                            NewRow.Item(FmtCol) = PntDsc.Format
                            If PntDsc.ApplyLayerId Then
                                Try
                                    ' An unknown layer id makes Item throw, and the cell is set
                                    ' empty instead.
                                    NewRow.Item(LayCol) = DctLyr.Item(PntDsc.LayerId)
                                Catch Ex As System.Exception : NewRow.Item(LayCol) = "" : End Try
                            End If
                            ' Without ApplyScaleParameter the Scale cell stays null.
                            If PntDsc.ApplyScaleParameter Then
                                NewRow.Item(SclCol) = PntDsc.ScaleParameter
                            End If
                            NewRow(HndCol) = PntDsc.ObjectId.Handle.Value.ToString("X")
                        End Using
                    End If
                Next
            End Using
        Next
        PrjCvl.Dispose()
        Call DataGridSort()
        ' Handle is read-only because it is the row's only link to its key.
        WrkGrd.Columns(HndCol).ReadOnly = True
        WrkGrd.AutoResizeColumns()
        WrkGrd.ResumeLayout()
        EchoString(ActEdt, "DS> Loading Keys in Current Drawing ... " & Now.Subtract(TmeSta).TotalSeconds.ToString("0.0000 Seconds"), True)
        Call DoEvents()
        ' RowCount includes the new-row placeholder, so 12 keys give RowCount 13 and the label
        ' reads (12).
        StaLbl.Text = "(" & CStr(WrkGrd.RowCount - 1) & ") Description Keys"
        WrkGrd.CurrentCell = Nothing
        IsInit = False

    End Sub
    ''' <summary>
    ''' Rebinds the grid to ActTbl's default view sorted by Group then Code. ActTbl is replaced by
    ''' DataGridInit, and calling this again picks up the current table.
    ''' </summary>
    Public Sub DataGridSort()

        ActVue = ActTbl.DefaultView
        ActVue.Sort = "Group ASC, Code ASC"
        WrkGrd.DataSource = ActVue

    End Sub

End Class
