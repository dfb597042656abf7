Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Windows.Forms
Imports DotNetSupp
''' <summary>
''' Edits the current drawing's point description keys directly through one transaction held from
''' Load until close. Each grid row maps to its key by the hex handle in the Handle column.
''' </summary>
Public Class PntDescKeys
    ''' <summary>
    ''' CellEndEdit writes to the drawing only while this is False. It is True during grid fills,
    ''' command processing and closing.
    ''' </summary>
    Private IsInit As Boolean = True            ' Initialization Flag (True = Skip Initialize)
    Private ActTbl As New DataTable             ' Our Working DataTable
    Private ActVue As DataView = Nothing        ' Our Default DataView
    Private ObjKey As String = "PntDesKey"      ' Help Object Key
    ''' <summary>
    ''' Started in MainForm_Load and held open until the dialog closes. ObjectId.GetObject opens
    ''' objects through the database's top transaction, so every key edit, addition and erase made
    ''' from this dialog joins this one transaction. Accept commits them all and Cancel aborts them
    ''' all.
    ''' </summary>
    Private TrnAct As Transaction = Nothing     ' Our Working Transaction
    ''' <summary>
    ''' Indexes follow the column order built in DataGridInit. Some code also uses the literal
    ''' numbers (Cells(7), NewRow(0) to NewRow(7), Case 0 to 6), so reordering columns means
    ''' updating both.
    ''' </summary>
    Private Const GrpCol As Integer = 0         ' Group Column
    Private Const CodCol As Integer = 1         ' Code Key Column
    Private Const PstCol As Integer = 2         ' PointStyle Column
    Private Const LstCol As Integer = 3         ' LabelStyle Column
    Private Const FmtCol As Integer = 4         ' Format Column
    Private Const LayCol As Integer = 5         ' Layer Column
    Private Const SclCol As Integer = 6         ' Scale Column
    ''' <summary>
    ''' Holds the key's handle as hex text; the result of ObjMix2Oid on it is used as the key's
    ''' ObjectId for every write.
    ''' </summary>
    Private Const HndCol As Integer = 7         ' Handle Column
    ''' <summary>
    ''' The view is disposed before committing, and IsInit is set so CellEndEdit makes no writes
    ''' while the form closes.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click
        ActVue.Dispose()                        ' Close the DataView
        TrnAct.Commit()                         ' Commit the Transaction
        IsInit = True                           ' Mark for Closing Process
        Me.Close()                              ' Close to Autocad
    End Sub
    ''' <summary>
    ''' Aborting rolls back every key edit, addition and erase made while the dialog was open.
    ''' </summary>
    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        ActVue.Dispose()                        ' Close the DataView
        TrnAct.Abort()                          ' Abort the Transaction
        IsInit = True                           ' Mark for Closing Process
        Me.Close()                              ' Close to Autocad
    End Sub
    ''' <summary>
    ''' Applies the Action list entry. The style commands look up FldOne.Text by name; a name not
    ''' found changes nothing and shows a message. Only selected rows are changed. Each key is
    ''' written through the dialog transaction, and its grid cell is updated to match.
    ''' </summary>
    Private Sub CmdBeg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdBeg.Click
        Dim OidTab As ObjectId                  ' Generic ObjectId Identifier
        IsInit = True                           ' Initialization Flag (True = Skip Initialize)
        ' Cases match the Items text set in the designer and the cases in
        ' CmdLst_SelectedIndexChanged. Renaming an item means changing all three.
        Select Case CmdLst.Text                 ' What is the command requested?
            Case "Select All", "Clear All"      ' Does the User want to select/deselect all rows?
                Dim SelBoo As Boolean           ' Selection Flag Identifier
                SelBoo = CmdLst.Text.StartsWith("Select") ' Select All Rows?
                For CntInt As Integer = 0 To WrkGrd.RowCount - 1
                    WrkGrd.Rows(CntInt).Selected = SelBoo AndAlso Not WrkGrd.Rows(CntInt).IsNewRow
                Next CntInt
            Case "Set LabelStyle"               ' Does the User want to set LabelStyle?
                Dim CivDbs As CivilDocument     ' Our Current Civil3D Database
                Dim DscDic As Dictionary(Of String, ObjectId)
                CivDbs = CivilDocument.GetCivilDocument(SupExtDatabase.ActDbs()) ' Get the Current Civil3D Database
                DscDic = CivCommon.PointLabelReference(CivDbs) ' Get LabelStyle Referencing
                If DscDic.ContainsKey(FldOne.Text) Then
                    For Each DatRow As DataGridViewRow In WrkGrd.SelectedRows ' Loop Each Selected Row
                        ' Cells(7) is the Handle column, HndCol.
                        OidTab = SupExtObjectId.ObjMix2Oid(DatRow.Cells(7).Value) ' ObjectId from Table
                        Using DscKey As PointDescriptionKey = OidTab.GetObject(OpenMode.ForWrite) ' Open Description Key
                            DscKey.LabelStyleId = DscDic.Item(FldOne.Text) ' Set the LabelStyle
                            WrkGrd.Item(LstCol, DatRow.Index).Value = FldOne.Text
                        End Using               ' Done with DscKey
                    Next DatRow                 ' Done with Rows
                Else
                    MsgBox("LabelStyle Record Not Found")
                End If
                CivDbs.Dispose()                ' Release CivilDocument
            Case "Set PointStyle"               ' Does the User want to set PointStyle?
                Dim CivDbs As CivilDocument     ' Our Current Civil3D Database
                Dim DscDic As Dictionary(Of String, ObjectId)
                CivDbs = CivilDocument.GetCivilDocument(SupExtDatabase.ActDbs()) ' Get the Current Civil3D Database
                DscDic = CivCommon.PointStyleReference(CivDbs) ' Get PointStyle Referencing
                If DscDic.ContainsKey(FldOne.Text) Then
                    For Each DatRow As DataGridViewRow In WrkGrd.SelectedRows ' Loop Each Selected Row
                        OidTab = SupExtObjectId.ObjMix2Oid(DatRow.Cells(7).Value) ' ObjectId from Table
                        Using DscKey As PointDescriptionKey = OidTab.GetObject(OpenMode.ForWrite) ' Open Description Key
                            DscKey.StyleId = DscDic.Item(FldOne.Text) ' Set the PointStyle
                            WrkGrd.Item(PstCol, DatRow.Index).Value = FldOne.Text
                        End Using               ' Done with DscKey
                    Next DatRow                 ' Done with Rows
                Else
                    MsgBox("PointStyle Record Not Found")
                End If
                CivDbs.Dispose()                ' Release CivilDocument
        End Select
        IsInit = False
    End Sub
    ''' <summary>
    ''' Shows the value field only for the style commands and prefills "&lt;default&gt;", the same
    ''' text DataGridFill shows for keys without a style.
    ''' </summary>
    Private Sub CmdLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdLst.SelectedIndexChanged
        Select Case CmdLst.Text                 ' What is the command requested?
            Case "Set PointStyle", "Set LabelStyle" ' Set PointStyle/LabelStyle?
                LabOne.Visible = True           ' We need a value
                LabOne.Text = "Value:"          ' Assign the Label Text
                FldOne.Visible = True           ' Show the assigned text
                FldOne.Text = "<default>"       ' Copy the first value
                LabTwo.Visible = False          ' We do not need second
                LabTwo.Text = ":"               ' Assign the Label Text
                FldTwo.Visible = False          ' Hide the assigned text
                FldTwo.Text = ""                ' No value for this item
            Case Else                           ' Nothing selected
                LabOne.Visible = False          ' We don not need the first
                FldOne.Visible = False          ' Hide the assigned text
                LabTwo.Visible = False          ' We do not need second
                FldTwo.Visible = False          ' Hide the assigned text
        End Select
    End Sub
    Private Sub PntDescKeys_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
    End Sub
    ''' <summary>
    ''' Runs on every close path. After Accept or Cancel the transaction is already ended. After
    ''' Escape or the close box, this Dispose is what ends it, and uncommitted changes are dropped.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If ActVue IsNot Nothing Then ActVue.Dispose() ' DOTNET: Close the View
        If TrnAct IsNot Nothing Then TrnAct.Dispose() ' DOTNET: Release Memory
    End Sub
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape closes without Commit or Abort. FormClosing then disposes the open transaction,
        ' and an AutoCAD transaction disposed without Commit discards its changes.
        If e.KeyCode = Keys.Escape Then Me.Close()  ' Handle the Escape Key by simulating an OK event
    End Sub
    ''' <summary>
    ''' The transaction must exist before DataGridFill, which opens key sets with GetObject.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) = True Then GenForms.SetDark(CType(Me, Control), AppSupport.AppUseBlu)
        TrnAct = SupExtDatabase.ActDbs.TransactionManager.StartTransaction ' Start the Transaction
        DataGridInit(ActTbl)                    ' Initialize the Table
        DataGridFill()                          ' Populate the Table
        ' Set after DataGridFill, because its AutoResizeColumns call would replace a width
        ' assigned earlier.
        WrkGrd.Columns(1).Width = 150           ' Code Width
        WrkGrd.CurrentCell = Nothing            ' Set Focus to None
        Me.KeyPreview = True                    ' Allows Processing from MainForm
        IsInit = False
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey) ' Show the Selected Help File
    End Sub
    Private Sub TbrCpy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        SupExtDataGrid.SendToClipboard(WrkGrd)  ' Send to Clipboard
    End Sub
    ''' <summary>
    ''' Each selected key is erased in the drawing, then its grid row is removed. Cancel restores
    ''' them by aborting the transaction.
    ''' </summary>
    Private Sub TbrDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrDel.Click
        Dim EdtOid As ObjectId                  ' The ObjectId of the Entity
        For Each DatRow As DataGridViewRow In WrkGrd.SelectedRows ' Loop Each Selected Row
            EdtOid = SupExtObjectId.ObjMix2Oid(DatRow.Cells(7).Value) ' Get the EntityId
            Using DscKey As PointDescriptionKey = EdtOid.GetObject(OpenMode.ForWrite) ' Open the Object
                DscKey.Erase()                  ' Delete this entry
            End Using                           ' End Processing
            WrkGrd.Rows.RemoveAt(DatRow.Index)  ' Delete all selected rows
        Next DatRow                             ' Done with Rows
    End Sub
    Private Sub TbrExl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        SupExtDataGrid.SendToExcel(WrkGrd, False) ' Send DataGrid to Excel
    End Sub
    Private Sub TbrExp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrExp.Click
        ' The filter matches the only extension DataGridSave accepts.
        Using BoxDlg As New SaveFileDialog With {.Filter = "Microsoft Excel OpenXML (*.xlsx)|*.xlsx", .Title = "Specify Output File"} ' Dialog Box For Saving Data
            If BoxDlg.ShowDialog = Windows.Forms.DialogResult.OK Then ' Process Result If Selected and Submitted
                If GenSystem.FileInUse(BoxDlg.FileName) = False Then ' Is the file Open?
                    If DataGridSave(BoxDlg.FileName) = False Then Call MsgBox("Error Exporting File", MsgBoxStyle.Exclamation, "C3DTools Description Keys")
                Else            ' Is the file in use?
                    Call MsgBox("File Appears Open (In Excel)", MsgBoxStyle.Exclamation)
                End If          ' Done with checking for file in use
            End If              ' Done with Box Dialog
        End Using               ' Close the Dialog Box File
    End Sub
    ''' <summary>
    ''' Imported rows are written into the drawing first, and the grid is then refilled from the
    ''' drawing. A sheet with no rows changes nothing.
    ''' </summary>
    Private Sub TbrImp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrImp.Click
        Using BoxDlg As New OpenFileDialog With {.Filter = "Microsoft Excel OpenXML (*.xlsx)|*.xlsx", .Title = "Specify Source File"} ' File Dialog Box
            If BoxDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim GetTbl As DataTable = DataGridLoad(BoxDlg.FileName)
                If GetTbl IsNot Nothing AndAlso GetTbl.Rows.Count > 0 Then ' Do we need to process this Table?
                    DataGridMerge(GetTbl)           ' Merge into ActTable
                    DataGridFill()                  ' Fill the Actual DataGrid
                    GetTbl.Clear()                  ' Empty the Table
                    GetTbl = Nothing                ' Release from memory
                End If                              ' Done checking rows
            End If                                  ' Done with File Dialog Box
        End Using
    End Sub
    ''' <summary>
    ''' After Yes, every description key set in the drawing is emptied and erased, and the grid is
    ''' bound to a new empty table. This runs in the dialog transaction, so Cancel undoes it.
    ''' </summary>
    Private Sub TbrNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrNew.Click

        Dim MsgBtn As MsgBoxResult = MsgBox("Purge all existing description keys in current drawing?", MsgBoxStyle.YesNo, "C3DTools Description Keys")
        Dim DscCol As PointDescriptionKeySetCollection
        If MsgBtn = MsgBoxResult.Yes Then
            DscCol = PointDescriptionKeySetCollection.GetPointDescriptionKeySets(SupExtDatabase.ActDbs())
            If DscCol.Count > 0 Then
                For Each OidKey As ObjectId In DscCol
                    Using DscKey As PointDescriptionKeySet = OidKey.GetObject(OpenMode.ForWrite)
                        ' Keys are cleared from the set before the set itself is erased.
                        DscKey.Clear()          ' Delete all the rows
                        DscKey.Erase()          ' Delete the row
                    End Using                   ' Done with this row
                Next OidKey                     ' Done with Sets
            End If
            DscCol.Clear()                      ' Release from memory
            DataGridInit(ActTbl)                ' Clear the Datagrid
        End If
    End Sub
    ''' <summary>
    ''' The Handle column is hidden only for the output, then shown again.
    ''' </summary>
    Private Sub TbrPrt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrPrt.Click
        WrkGrd.Columns("Handle").Visible = False
        SupExtDataGrid.SendToBrowser(WrkGrd)
        WrkGrd.Columns("Handle").Visible = True
    End Sub
    ''' <summary>
    ''' Collects description keys from other drawings into a clone of the grid table, then merges
    ''' them into the current drawing through DataGridMerge. Each file is read into a side database
    ''' that is never saved, so the source files stay unchanged. Only the first occurrence of each
    ''' Group and Code pair across all selected files is kept.
    ''' </summary>
    Private Sub TbrScn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrHar.Click
        Using BoxDlg As New OpenFileDialog
            BoxDlg.Filter = "All Supported Formats|*.dwg;*.dwt|AutoCAD Drawing File (*.dwg)|*.dwg|AutoCAD Drawing Template (*.dwt)|*.dwt"
            BoxDlg.Title = "Select Files to Import"
            BoxDlg.Multiselect = True
            If System.Diagnostics.Debugger.IsAttached Then BoxDlg.InitialDirectory = "D:\Temp\Data\DescKeys"
            If BoxDlg.ShowDialog = Windows.Forms.DialogResult.OK Then

                Me.WrkGrd.SuspendLayout()               ' Turn off Screen Updates
                Dim ChgTbl As DataTable = Me.ActTbl.Clone ' Clone our current Table Structure
                Dim CivDbs As CivilDocument             ' Our selected Civil Database
                Dim LayDic As Dictionary(Of ObjectId, String)
                Dim StyDic As Dictionary(Of ObjectId, String)
                Dim LabDic As Dictionary(Of ObjectId, String)
                Dim DscCol As PointDescriptionKeySetCollection
                Dim BasDbs As Database                  ' Our Original Database

                SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Evaluating:", BoxDlg.FileNames.Length)
                For Each DsgFil As String In BoxDlg.FileNames
                    ' Drawings saved in a newer format than the running host are reported and
                    ' skipped instead of read.
                    If SupExtEditor.DwgVersInt(DsgFil) <= SupExtEditor.VersionNum(SupExtEditor.ActEdt()) Then
                        BasDbs = DocumentManager.MdiActiveDocument.Database
                        ' No default drawing is built, since ReadDwgFile fills the database, and
                        ' no document is attached to it.
                        Using OutDbs As New Database(False, True) ' Our selected Database
                            OutDbs.ReadDwgFile(DsgFil, System.IO.FileShare.Read, False, Nothing)
                            Using OutTrn As Transaction = OutDbs.TransactionManager.StartTransaction
                                CivDbs = CivilDocument.GetCivilDocument(OutDbs) ' Our Current Civil3D Database
                                LayDic = SupExtDatabase.LayerNameDictionary(OutDbs) ' Layer Reference
                                StyDic = CivCommon.PointStyleDictionary(CivDbs) ' PointStyle Reference
                                LabDic = CivCommon.PointLabelDictionary(CivDbs) ' LabelStyle Reference
                                DscCol = PointDescriptionKeySetCollection.GetPointDescriptionKeySets(OutDbs)
                                If DscCol.Count > 0 Then ' Do we need to process a set?
                                    For Each OidSet As ObjectId In DscCol
                                        Using DscSet As PointDescriptionKeySet = OidSet.GetObject(OpenMode.ForRead) ' Our Current Levels
                                            Dim Docles As ObjectIdCollection = DscSet.GetPointDescriptionKeyIds()
                                            For Each DocOid As ObjectId In Docles
                                                Using DscKey As PointDescriptionKey = DocOid.GetObject(OpenMode.ForRead)
                                                    ' DataTable.Select compares text case-insensitively
                                                    ' unless CaseSensitive is set, so "Trees"/"OAK" and
                                                    ' "TREES"/"oak" count as one pair.
                                                    Dim CmpTxt As String = "Group = '" + DscSet.Name.Replace("'", "''") + "' And Code = '" + DscKey.Code.Replace("'", "''") + "'" ' Composite Text
                                                    Dim CmpRow As DataRow() = ChgTbl.Select(CmpTxt)
                                                    If CmpRow.Length = 0 Then ' Does row already exist?
                                                        Dim NewRow As DataRow = ChgTbl.Rows.Add ' Add Row to Table
                                                        NewRow(GrpCol) = True       ' Select the Row
                                                        NewRow(GrpCol) = DscSet.Name ' Group of Key
                                                        NewRow(CodCol) = DscKey.Code ' Key Code
                                                        If DscKey.ApplyStyleId = True AndAlso StyDic.ContainsKey(DscKey.StyleId) = True Then
                                                            NewRow(PstCol) = StyDic(DscKey.StyleId) ' PointStyle
                                                        End If
                                                        If DscKey.ApplyLabelStyleId = True Then
                                                            If DscKey.LabelStyleId.IsValid = True Then
                                                                NewRow(LstCol) = LabDic(DscKey.LabelStyleId) ' LabelStyle
                                                            End If
                                                        End If
                                                        NewRow(FmtCol) = DscKey.Format ' Format Style
                                                        If DscKey.ApplyLayerId = True Then
                                                            ' A layer id that cannot be resolved leaves the
                                                            ' Layer column empty instead of stopping the
                                                            ' harvest.
                                                            Try
                                                                If DscKey.LayerId.IsValid = True Then
                                                                    If LayDic.ContainsKey(DscKey.LayerId) = True Then
                                                                        NewRow(LayCol) = LayDic(DscKey.LayerId)
                                                                    End If
                                                                End If
                                                            Catch ex As System.Exception

                                                            End Try
                                                        End If
                                                        ' A scale parameter takes precedence; the fixed
                                                        ' scale factor is used only when the parameter is
                                                        ' not applied.
                                                        If DscKey.ApplyScaleParameter = True Then
                                                            NewRow(SclCol) = DscKey.ScaleParameter ' Scale Factor
                                                        ElseIf DscKey.ApplyFixedScaleFactor = True Then
                                                            NewRow(SclCol) = DscKey.FixedScaleFactor ' Scale Factor
                                                        End If
                                                    End If  ' Done with Row
                                                End Using   ' Done with Key
                                            Next DocOid     ' Done with Keys
                                        End Using           ' Done with Set
                                    Next OidSet             ' Done with Sets This File
                                End If
                                Call CivDbs.Dispose()
                                ' Ends only the side database's transaction. The database is
                                ' disposed without being saved, so nothing reaches the source
                                ' file.
                                OutTrn.Commit()             ' Commit anything in Drawing
                            End Using                       ' Done with OutTrn Transaction
                        End Using                           ' Done with OutDbs Database
                        ' Restores the working database, so later calls that use it address the
                        ' current drawing again.
                        HostApplicationServices.WorkingDatabase = BasDbs ' Restore Working Database
                    Else        ' Drawing Versions Does Not Suffice
                        Call SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> [" + System.IO.Path.GetFileNameWithoutExtension(DsgFil) + "] Skipped, Drawing Version Higher!", True) ' Write out each record
                    End If ' DwgVersInt(DsgFil) <= VersionNum(ActEdt) Then
                    Call SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
                Next DsgFil
                Call SupExtEditor.ProgressStop(SupExtEditor.ActEdt())
                ' Collected rows carry no Handle. DataGridMerge matches them to existing keys by
                ' Group and Code and resolves style and layer names again against the current
                ' drawing.
                If ChgTbl.Rows.Count > 0 Then ' Any Records in Change Table?
                    Dim StrTim As Date = Now        ' Start of Timing Operation
                    Call SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Merging (" + ChgTbl.Rows.Count.ToString + ") Records ... ", False) ' Write out each record
                    DotNetSupp.GenSystem.DoEvents() ' Add event handler
                    DataGridMerge(ChgTbl)           ' Merge into ActTable
                    DataGridFill()                  ' Refill Data Grid
                    Call SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Merging (" + ChgTbl.Rows.Count.ToString + ") Records ... " + Now.Subtract(StrTim).TotalSeconds.ToString("0.0000 Seconds"), True) ' Write out each record
                    DotNetSupp.GenSystem.DoEvents() ' Add event handler
                    ChgTbl.Clear()                  ' Clear the Table
                    ChgTbl = Nothing                ' Release from Memory
                End If                              ' Done with Table
                Me.WrkGrd.ResumeLayout()                ' Restore Screen Updates
            End If
        End Using
    End Sub
    Private Sub TbrSrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSrt.Click
        DataGridSort()                          ' Set the Sort Order
    End Sub
    Private Sub TbrTbl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
        WrkGrd.Tag = "Description Keys"         ' Assign the Table Name
        WrkGrd.Columns("Handle").Visible = False
        SupExtDataGrid.SendToTable(WrkGrd)
        WrkGrd.Columns("Handle").Visible = True
    End Sub
    Private Sub TbrWrd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        WrkGrd.Columns("Handle").Visible = False
        SupExtDataGrid.SendToWord(WrkGrd, False)
        WrkGrd.Columns("Handle").Visible = True
    End Sub
    Private Sub WrkGrd_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles WrkGrd.CellEndEdit
        If IsInit = False Then
            ' Edits are written back only when both Group and Code are non-blank in this row.
            If GenStrings.IsValid(WrkGrd.Item("Group", e.RowIndex).Value.ToString) = True Then
                If GenStrings.IsValid(WrkGrd.Item("Code", e.RowIndex).Value.ToString) = True Then
                    Dim CivDbs As CivilDocument = CivilDocument.GetCivilDocument(SupExtDatabase.ActDbs()) ' Get the Current Civil3D Database
                    Dim OidTab As ObjectId = SupExtObjectId.ObjMix2Oid(WrkGrd.Item(HndCol, e.RowIndex).Value)
                    Dim CelTxt As String = System.Convert.ToString(WrkGrd.Item(e.ColumnIndex, e.RowIndex).Value)
                    Select Case e.ColumnIndex                   ' What Column is Being Processed?
                        ' Changing the Group moves the key. The target set is found or created by
                        ' name, and a key with the same code is found or added in it. Style, label
                        ' style, format, layer and scale values are copied onto that key, and the
                        ' original key is erased unless it is that key.
                        Case 0                                  ' Default Group Column
                            Dim OscCol As PointDescriptionKeySetCollection = PointDescriptionKeySetCollection.GetPointDescriptionKeySets(SupExtDatabase.ActDbs()) ' Set Collection
                            Dim OidDsk As New ObjectId ' ObjectId of DescriptionSet
                            If OscCol.Contains(CelTxt) = False Then  ' Does set already exists?
                                OidDsk = OscCol.Add(CelTxt) ' Add the Layer Key to the set
                            Else                                ' Is the key already added
                                OidDsk = OscCol(CelTxt)         ' Button used as reference
                            End If                              ' Done with checking for existing record
                            Using SclSet As PointDescriptionKeySet = OidDsk.GetObject(OpenMode.ForWrite)
                                Dim DscNew As PointDescriptionKey = OidTab.GetObject(OpenMode.ForWrite) ' Our New Description Key
                                Dim OidKey As New ObjectId      ' ObjectId of Layer Key
                                ' When the target set already holds this code, that existing key
                                ' is overwritten with the moved key's values rather than a second
                                ' key being added.
                                If SclSet.Contains(DscNew.Code) = False Then ' Does Layer Key already exists?
                                    OidKey = SclSet.Add(DscNew.Code) ' Add the Layer Key to the set
                                Else ' Is the key already added
                                    OidKey = SclSet(DscNew.Code) ' Button used as reference
                                End If
                                Dim DscOld As PointDescriptionKey = OidKey.GetObject(OpenMode.ForWrite) ' OldDescKey
                                DscOld.ApplyStyleId = DscNew.ApplyStyleId ' Is the ApplyStyle Enabled?
                                DscOld.StyleId = DscNew.StyleId ' Is the Point Style
                                DscOld.ApplyLabelStyleId = DscNew.ApplyLabelStyleId ' Apply LabelStyle
                                DscOld.LabelStyleId = DscNew.LabelStyleId ' Is the Lable Style
                                DscOld.Format = DscNew.Format ' Description Format
                                DscOld.ApplyLayerId = DscNew.ApplyLayerId ' ApplyLayerID Flag
                                DscOld.LayerId = DscNew.LayerId ' Is the Layer
                                DscOld.ScaleParameter = DscNew.ScaleParameter ' Scaling Factor
                                ' Erase comes only after every value is copied, since DscNew is
                                ' the source of the copy. A key left in its own set is kept, and
                                ' the row's Handle follows the key it now stands for.
                                If OidKey <> OidTab Then DscNew.Erase() ' Erase this connecting record
                                WrkGrd.Item(HndCol, e.RowIndex).Value = OidKey.Handle.Value.ToString("X")
                                DscNew.Dispose()        ' Close this New Key
                                DscOld.Dispose()        ' Close this Old Key
                            End Using                   ' Done with Set
                        Case 1                          ' Code Column
                            Using DscKey As PointDescriptionKey = OidTab.GetObject(OpenMode.ForWrite)
                                DscKey.Code = WrkGrd.Item(CodCol, e.RowIndex).Value
                            End Using                   ' Done with Key
                        ' Point style, label style and layer cells are resolved by name against
                        ' the current drawing. A name not found leaves the key unchanged, while
                        ' the grid keeps the typed text.
                        Case 2                          ' PointStyle Column
                            Using DscKey As PointDescriptionKey = OidTab.GetObject(OpenMode.ForWrite)
                                Dim StyDic As Dictionary(Of String, ObjectId) = CivCommon.PointStyleReference(CivDbs)
                                If StyDic.ContainsKey(CelTxt) = True Then
                                    DscKey.StyleId = StyDic(CelTxt)
                                End If
                            End Using                   ' Done with Key
                        Case 3                          ' LabelStyle Column
                            Using DscKey As PointDescriptionKey = OidTab.GetObject(OpenMode.ForWrite)
                                Dim LabDic As Dictionary(Of String, ObjectId) = CivCommon.PointLabelReference(CivDbs)
                                If LabDic.ContainsKey(CelTxt) = True Then
                                    DscKey.LabelStyleId = LabDic(CelTxt)
                                End If
                            End Using                   ' Done with Key
                        Case 4                          ' Format Column
                            Using DscKey As PointDescriptionKey = OidTab.GetObject(OpenMode.ForWrite)
                                DscKey.Format = CelTxt
                            End Using                   ' Done with Key
                        Case 5                          ' Layer Column
                            Using DscKey As PointDescriptionKey = OidTab.GetObject(OpenMode.ForWrite)
                                Dim LayDic As Dictionary(Of String, ObjectId) = SupExtDatabase.LayerNameReference(SupExtDatabase.ActDbs())
                                If LayDic.ContainsKey(CelTxt) = True Then
                                    DscKey.LayerId = LayDic(CelTxt)
                                End If
                            End Using                   ' Done with Key
                        Case 6                          ' Scale Column
                            Using DscKey As PointDescriptionKey = OidTab.GetObject(OpenMode.ForWrite)
                                DscKey.ScaleParameter = GenStrings.ToInteger(CelTxt)
                            End Using                   ' Done with Key
                    End Select
                    Call CivDbs.Dispose()               ' Release CivilDocument
                End If                                  ' Done with Code Column
            End If                                      ' Done with Group Column
        End If                                          ' Skip UI Events (Cells Populated Automatically)
    End Sub
    ''' <summary>
    ''' Starting a new grid row creates the key in the drawing at once, inside the dialog
    ''' transaction, so the row has a real handle for later edits. The key goes into the first
    ''' existing set, or into a new set named NEW when the drawing has none.
    ''' </summary>
    Private Sub WrkGrd_DefaultValuesNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles WrkGrd.DefaultValuesNeeded
        Dim NewGrp As String = "NEW"            ' Our New Group Name (Default)
        Dim NewCod As String = GenDateTime.DateTimeKey(Nothing)
        Dim OidSet As ObjectId = ObjectId.Null  ' Our New Set ObjectId
        Dim OidKey As ObjectId = ObjectId.Null  ' Our New Key ObjectId
        Dim DscCol As PointDescriptionKeySetCollection = PointDescriptionKeySetCollection.GetPointDescriptionKeySets(SupExtDatabase.ActDbs()) ' Set Collection
        If DscCol.Count > 0 Then                ' Do we need to process a set?
            ' The first set in the collection supplies the default group.
            Using SclSet As PointDescriptionKeySet = DscCol(0).GetObject(OpenMode.ForRead)
                NewGrp = SclSet.Name            ' Update the Default Group Name
                OidSet = SclSet.ObjectId        ' Default Set ID
            End Using                           ' Done with the Set
        Else
            OidSet = DscCol.Add(NewGrp)
        End If
        Using DscSet As PointDescriptionKeySet = OidSet.GetObject(OpenMode.ForWrite)
            OidKey = DscSet.Add(NewCod)
        End Using

        With e.Row                              ' With the New Row
            .Cells("Group").Value = NewGrp      ' Update Group
            .Cells("Code").Value = NewCod       ' Update Code
            .Cells("PointStyle").Value = ""     ' Description Point Style
            .Cells("LabelStyle").Value = ""     ' Description Label Style
            .Cells("Format").Value = ""         ' Description Format
            .Cells("Layer").Value = ""          ' Description Label Layer
            .Cells("Scale").Value = 1           ' PlotSclFac (1:#)
            ' Same hex handle format that DataGridFill writes, so later edits on this row can
            ' locate the new key.
            .Cells("Handle").Value = OidKey.Handle.Value.ToString("X") ' Entity Handle
        End With                                ' Done with New Reference
    End Sub
    ''' <summary>
    ''' ByRef, so the caller's field is replaced by the new table. Column order here defines the
    ''' index constants above, and Scale is the only numeric column.
    ''' </summary>
    Sub DataGridInit(ByRef PrcTbl As DataTable)
        PrcTbl = New DataTable                  ' Reinitialize the Datatable
        PrcTbl.TableName = "DescKeys"           ' Set the table name
        PrcTbl.Columns.Add("Group", GetType(String))
        PrcTbl.Columns.Add("Code", GetType(String))
        PrcTbl.Columns.Add("PointStyle", GetType(String))
        PrcTbl.Columns.Add("LabelStyle", GetType(String))
        PrcTbl.Columns.Add("Format", GetType(String))
        PrcTbl.Columns.Add("Layer", GetType(String))
        PrcTbl.Columns.Add("Scale", GetType(Double))
        PrcTbl.Columns.Add("Handle", GetType(String))
        WrkGrd.DataSource = PrcTbl              ' Update the BindingSource
    End Sub
    ''' <summary>
    ''' Only .xlsx is read; any other extension returns Nothing. Only the first worksheet is used.
    ''' </summary>
    Function DataGridLoad(ByVal FilNam As String) As DataTable
        Dim SetTbl As DataTable = Nothing       ' Our DataSet Table
        Select Case System.IO.Path.GetExtension(FilNam).ToUpper ' Check if type is XLS or XLSX
            Case ".XLSX"                        ' Microsoft Excel OpenXML
                Dim ActSet As New DataSet       ' Our Active DataSet
                Call DotNetSupp.GenDataTable.LoadXLSx(ActSet, FilNam) ' Load the Workbook
                SetTbl = ActSet.Tables(0)       ' Our First Worksheet
        End Select                              ' Done with File Types
        DataGridLoad = SetTbl                   ' Return our result
    End Function
    ''' <summary>
    ''' Applies rows of an imported table to the drawing, matching on Group and Code without regard
    ''' to case. A Group not present becomes a new set, a Code not present becomes a new key, and
    ''' existing keys are updated. Blank cells, and style or layer names not found in this drawing,
    ''' leave the key's current value in place. A table lacking a Group or Code column is ignored.
    ''' </summary>
    Sub DataGridMerge(ByVal DatTbl As DataTable)
        If DatTbl IsNot Nothing Then            ' Is there a table specified?
            If DatTbl.Columns.Contains("Group") = True Then ' Is the group structure here?
                If DatTbl.Columns.Contains("Code") = True Then ' Is the codes structure here?
                    WrkGrd.SuspendLayout()      ' Turn off Screen Updates
                    WrkGrd.AllowUserToAddRows = False ' Do not add extra rows
                    Dim CalInt As Date = Now    ' Start Time of Procedure
                    Call SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Evaluating (" + DatTbl.Rows.Count.ToString + ") Rows of Data ... ", False) ' Write the command down
                    DotNetSupp.GenSystem.DoEvents() ' Add event handler
                    Dim CivDbs As CivilDocument = CivilDocument.GetCivilDocument(SupExtDatabase.ActDbs())
                    Dim LayDic As Dictionary(Of String, ObjectId) = SupExtDatabase.LayerNameReference(SupExtDatabase.ActDbs())
                    Dim StyDic As Dictionary(Of String, ObjectId) = CivCommon.PointStyleReference(CivDbs) ' PointStyle Reference
                    Dim LabDic As Dictionary(Of String, ObjectId) = CivCommon.PointLabelReference(CivDbs) ' LabelStyle Reference
                    Dim SclCol As PointDescriptionKeySetCollection = PointDescriptionKeySetCollection.GetPointDescriptionKeySets(SupExtDatabase.ActDbs())
                    ' Keys are stored uppercased and also compared OrdinalIgnoreCase. Example: a
                    ' row with Group "Trees" and Code "oak" gives "TREES|OAK". With no such set,
                    ' set "Trees" is created, key "OAK" is added, and the key's code is then set
                    ' back to "oak".
                    Dim GrpOid As New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
                    Dim CodOid As New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
                    ' Every existing set and key is indexed once up front, so each imported row
                    ' costs a dictionary lookup.
                    For Each OidSet As ObjectId In SclCol
                        Using SclSet As PointDescriptionKeySet = OidSet.GetObject(OpenMode.ForRead) ' Our Current Levels
                            GrpOid.Add(SclSet.Name.ToUpper, SclSet.ObjectId) ' Add Row to Order
                            For Each OidEnt As ObjectId In SclSet.GetPointDescriptionKeyIds()
                                Using DscKey As PointDescriptionKey = OidEnt.GetObject(OpenMode.ForRead)
                                    CodOid.Add(SclSet.Name.ToUpper + "|" + DscKey.Code.ToUpper, DscKey.ObjectId) ' Add Row to Order
                                End Using       ' Done with Key
                            Next OidEnt         ' Done with Keys
                        End Using               ' Done with Set
                    Next OidSet                 ' Done with Sets
                    For Each OrgRow As DataRow In DatTbl.Rows ' Add Every Row from Merge
                        Dim GrpTxt As String = OrgRow.Item("Group")
                        Dim CodTxt As String = OrgRow.Item("Code")
                        Dim GrpPnt As ObjectId = ObjectId.Null ' Our Group ObjectId
                        Dim CodPnt As ObjectId = ObjectId.Null ' Our Code ObjectId

                        Dim CmpTxt As String = GrpTxt.ToUpper + "|" + CodTxt.ToUpper
                        Dim CmpLst As New List(Of String)(CmpTxt.Split("|"c)) ' List
                        If GrpOid.ContainsKey(CmpLst(0)) = False Then ' Is the Group Already Added?
                            ' New sets take the group name as written in the row.
                            GrpPnt = SclCol.Add(GrpTxt)
                            GrpOid.Add(CmpLst(0), GrpPnt) ' Add Group OID
                        Else ' Group Already Added
                            GrpPnt = GrpOid(CmpLst(0))
                        End If
                        Using SclSet As PointDescriptionKeySet = GrpPnt.GetObject(OpenMode.ForWrite) ' Our Set to Add
                            ' A composite already known but not found in this set leaves CodPnt
                            ' Null, and the IsValid check below then skips the row.
                            If CodOid.ContainsKey(CmpTxt) = False Then ' Is the Code Already Added?
                                CodPnt = SclSet.Add(CmpLst(1))
                                CodOid.Add(CmpTxt, CodPnt) ' Add Row to Order
                            Else ' Code Already Added
                                If SclSet.Contains(CmpLst(1)) = True Then
                                    CodPnt = SclSet(CmpLst(1))
                                End If
                            End If
                            If CodPnt.IsValid = True Then
                                Using SclKey As PointDescriptionKey = CodPnt.GetObject(OpenMode.ForWrite) ' Our Key to Update
                                    ' Keys are added under the uppercased code; this restores the
                                    ' spelling from the source row.
                                    SclKey.Code = CodTxt
                                    If DatTbl.Columns.Contains("PointStyle") = True Then ' Is the PointStyle Structure Here?
                                        If GenStrings.IsValid(OrgRow.Item("PointStyle").ToString) = True Then ' Is the item populated?
                                            If StyDic.ContainsKey(OrgRow.Item("PointStyle")) = True Then SclKey.StyleId = StyDic(OrgRow.Item("PointStyle"))
                                        End If
                                    End If
                                    If DatTbl.Columns.Contains("LabelStyle") = True Then ' Is the LabelStyle Structure Here?
                                        If GenStrings.IsValid(OrgRow.Item("LabelStyle").ToString) = True Then ' Is the item populated?
                                            If LabDic.ContainsKey(OrgRow.Item("LabelStyle")) = True Then SclKey.LabelStyleId = LabDic(OrgRow.Item("LabelStyle"))
                                        End If
                                    End If
                                    ' A missing Format column leaves the format as it is; a blank
                                    ' cell gives an empty format.
                                    If DatTbl.Columns.Contains("Format") = True Then SclKey.Format = OrgRow.Item("Format").ToString ' Description Format
                                    If DatTbl.Columns.Contains("Layer") = True Then ' Is the Layer Structure Here?
                                        If GenStrings.IsValid(OrgRow.Item("Layer").ToString) = True Then ' Is the item populated?
                                            Dim LayTxt As String = OrgRow.Item("Layer")
                                            If LayDic.ContainsKey(LayTxt) = True Then
                                                SclKey.LayerId = LayDic(LayTxt)
                                            End If
                                        End If
                                    End If
                                    If DatTbl.Columns.Contains("Scale") = True Then ' Is the Scale Structure Here?
                                        If GenStrings.IsValid(OrgRow.Item("Scale").ToString) = True Then ' Is the item populated?
                                            If IsNumeric(OrgRow.Item("Scale")) = True Then
                                                ' CInt rounds half to even: 2.5 becomes 2, 3.5
                                                ' becomes 4, 100.4 becomes 100.
                                                SclKey.ScaleParameter = CInt(OrgRow.Item("Scale"))
                                            End If
                                        End If
                                    End If
                                End Using       ' Done with the SclKey
                            End If
                        End Using
                    Next OrgRow                 ' Done with Rows
                    Call CivDbs.Dispose()
                    WrkGrd.AllowUserToAddRows = True ' Allow adding rows again
                    WrkGrd.ResumeLayout()       ' Restore Screen Updates
                    Call SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Evaluating (" + DatTbl.Rows.Count.ToString + ") Rows of Data ... " + Now.Subtract(CalInt).TotalSeconds.ToString("0.0000 Seconds"), True) ' Write the command down and show time
                    DotNetSupp.GenSystem.DoEvents() ' Add event handler
                End If ' Done with Code Column
            End If  ' Done with Group Column
        End If  ' Done with Data Table
    End Sub
    ''' <summary>
    ''' Returns a Boolean inside an Object. It is False for any extension other than .xlsx or for a
    ''' failed save. The export is a copy of ActTbl, with the Handle column included.
    ''' </summary>
    Function DataGridSave(ByVal FilNam As String) As Object
        Dim RtnBoo As Boolean = False    ' Assume the file type not supported
        Select Case System.IO.Path.GetExtension(FilNam).ToUpper ' Check if type is XLS or XLSX
            Case ".XLSX"                       ' Microsoft Excel OpenXML
                Dim ActSet As New DataSet   ' Our Active DataSet
                ActSet.DataSetName = SupExtEditor.DwgName(SupExtEditor.ActEdt)
                ActSet.Tables.Add(ActTbl.Copy)
                RtnBoo = GenDataTable.SaveXLSx(ActSet, FilNam, True) ' Save as XLSX
                ActSet.Clear()              ' Release contents
                ActSet.Dispose()            ' Release from memory
        End Select  ' Done with File Types
        If RtnBoo = True Then Call SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Export FIle: [" + FilNam + "] Created", True) ' Write the command down
        DataGridSave = RtnBoo           ' Return our result
    End Function
    ''' <summary>
    ''' Rebuilds the grid rows from the drawing, so after a merge the grid shows what the drawing
    ''' holds, not what was imported. IsInit stays True throughout, so CellEndEdit makes no writes.
    ''' </summary>
    Sub DataGridFill()
        IsInit = True                           ' Skip UI Events
        ActTbl.Rows.Clear()                     ' Release Existing Rows
        Me.WrkGrd.SuspendLayout()               ' Turn off Screen Updates
        Dim CalInt As Date = Now                ' Start Time of Procedure
        Call SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Loading Keys in Current Drawing ... ", False) ' Write the command down
        DotNetSupp.GenSystem.DoEvents()         ' Add event handler
        Dim CivDbs As CivilDocument = CivilDocument.GetCivilDocument(SupExtDatabase.ActDbs()) ' Get the Current Civil3D Database
        Dim LayDic As Dictionary(Of ObjectId, String) = SupExtDatabase.LayerNameDictionary(SupExtDatabase.ActDbs()) ' Layer Reference
        Dim StyDic As Dictionary(Of ObjectId, String) = CivCommon.PointStyleDictionary(CivDbs) ' PointStyle Reference
        Dim LabDic As Dictionary(Of ObjectId, String) = CivCommon.PointLabelDictionary(CivDbs) ' LabelStyle Reference
        Dim SclCol As PointDescriptionKeySetCollection = PointDescriptionKeySetCollection.GetPointDescriptionKeySets(SupExtDatabase.ActDbs())
        For Each OidSet As ObjectId In SclCol
            Using SclSet As PointDescriptionKeySet = OidSet.GetObject(OpenMode.ForRead) ' Our Current Levels
                For Each OidEnt As ObjectId In SclSet.GetPointDescriptionKeyIds()
                    ' Erased keys are left out of the grid.
                    If OidEnt.IsErased = False Then ' Was the item erased?
                        Using DscKey As PointDescriptionKey = OidEnt.GetObject(OpenMode.ForRead) ' Our current entity
                            Dim NewRow As DataRow = ActTbl.Rows.Add ' Add Row to Table
                            NewRow(0) = True                        ' Select the Row
                            NewRow(0) = SclSet.Name                    ' Group of Key
                            NewRow(1) = DscKey.Code                    ' Key Code
                            ' "<default>" marks a key with no style applied, or one whose style id
                            ' is not in the lookup. The Set commands prefill the same text.
                            NewRow(2) = "<default>"                 ' PointStyle
                            If DscKey.ApplyStyleId = True Then      ' Is there a PointStyle Assigned?
                                If StyDic.ContainsKey(DscKey.StyleId) = True Then NewRow(2) = StyDic(DscKey.StyleId) ' PointStyle
                            End If
                            NewRow(3) = "<default>"                 ' LabelStyle
                            If DscKey.ApplyLabelStyleId = True Then ' Is there a LabelStyle Assigned?
                                If LabDic.ContainsKey(DscKey.LabelStyleId) = True Then NewRow(3) = LabDic(DscKey.LabelStyleId) ' LabelStyle
                            End If
                            NewRow(4) = DscKey.Format
                            If DscKey.ApplyLayerId = True Then ' Is the LayerId enabled?
                                Try
                                    ' A layer id missing from the lookup ends in the Catch and
                                    ' shows as an empty Layer.
                                    NewRow(5) = LayDic(DscKey.LayerId)
                                Catch ex As System.Exception
                                    NewRow(5) = ""
                                End Try
                            End If
                            ' Without an applied scale parameter, the Scale cell stays DBNull.
                            If DscKey.ApplyScaleParameter = True Then ' Is the Scale enabled?
                                NewRow(6) = DscKey.ScaleParameter
                            End If
                            ' Uppercase hex without a prefix: a handle value of 675 is stored as
                            ' "2A3".
                            NewRow(7) = DscKey.ObjectId.Handle.Value.ToString("X") ' Value for Handle
                        End Using                   ' Done with DscKey - Release from Memory
                    End If                          ' Done with Checking for Erased
                Next OidEnt                         ' Done with Keys
            End Using                               ' Done with Set
        Next OidSet                                 ' Done with Sets
        Call CivDbs.Dispose()
        Call DataGridSort()                         ' Sort the Results
        ' Read-only because every write back to the drawing locates its key from this text.
        WrkGrd.Columns(HndCol).ReadOnly = True      ' Make sure items is not changed
        WrkGrd.AutoResizeColumns()                  ' Resize the Table
        Me.WrkGrd.ResumeLayout()                    ' Restore Screen Updates
        Call SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Loading Keys in Current Drawing ... " + Now.Subtract(CalInt).TotalSeconds.ToString("0.0000 Seconds"), True) ' Write the command down
        DotNetSupp.GenSystem.DoEvents()         ' Add event handler
        ' Subtracts one for the blank new-row line the grid shows while AllowUserToAddRows is on.
        StaLbl.Text = "(" + (WrkGrd.RowCount - 1).ToString + ") Description Keys" ' Matching Rows
        WrkGrd.CurrentCell = Nothing            ' Remove focus on all Cells
        IsInit = False                          ' Turn UI Events Back On (allow updating
    End Sub
    ''' <summary>
    ''' Rebinds the grid to the table's default view sorted by Group then Code. Grid row indexes
    ''' follow the view, not ActTbl, and code that writes cells uses grid indexes throughout. ActVue
    ''' is the view disposed on Accept and Cancel.
    ''' </summary>
    Sub DataGridSort()
        ActVue = ActTbl.DefaultView             ' Assign the Table View
        ActVue.Sort = "Group ASC, Code ASC"     ' Ascending Order
        WrkGrd.DataSource = ActVue              ' Set Datagrid to View
    End Sub
End Class
