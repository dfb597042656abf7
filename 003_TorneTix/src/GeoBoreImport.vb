Imports DotNetSupp
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Imports core log files (CorePro 2.0 binary or 3.0 text, read by GeoBoreSupport.CoreProRead)
''' as borehole collar blocks: header into the block's xdata and attributes, layers into its
''' extension dictionary, the same layout GeoBoreEditor saves.
''' </summary>
Public Class GeoBoreImport

    ''' <summary>
    ''' Registry subkey under "C3DTools" and help key.
    ''' </summary>
    Private ObjKey As String = "GeoBorImp"

    ''' <summary>
    ''' Each listed file goes through one of four outcomes. It is skipped when it can't be read or
    ''' has no name. A hole already in the drawing is updated when ImpUpd is checked and skipped
    ''' otherwise. Any other hole gets a new collar block. Every file that gets a block has its
    ''' header and layers written to it. All edits share one transaction, committed after the last
    ''' file.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        ' An empty list returns before the collar block definition is checked or added, so the
        ' drawing stays untouched.
        If FilLst.Items.Count = 0 Then
            MsgBox("Nothing to Do!", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If

        ' The collar block is defined first when the drawing lacks it.
        If GeoBoreSupport.CoreBlockCheck() Then
            EchoString(ActEdt, "DS> Borehole Block [" & MapDefault.GeoBorBlk & "] Defined ... Drawing Modification Occurred.", True)
        End If

        ' Each file adds 1 to exactly one counter, so with 5 files the three printed counts always
        ' add up to 5.
        Dim ImpCnt As Integer = 0
        Dim UpdCnt As Integer = 0
        Dim SkpCnt As Integer = 0
        ProgressInit(ActEdt, "Importing: ", FilLst.Items.Count)

        Using Tx As Transaction = ActDbs.TransactionManager.StartTransaction

            Dim BorBtr As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            ' The block record is looked up once and used for every new insert in the loop.
            Dim BlkRec As BlockTableRecord = SupExtDatabase.BlockRecByName(ActDbs, MapDefault.GeoBorBlk, OpenMode.ForRead)
            ' Holes already in the drawing, by name (without case).
            Dim CorDic As Dictionary(Of String, ObjectId) = GeoBoreSupport.CoresInDrawing()
            ' The holes are re-keyed without case, so a file named "bh1" matches an existing
            ' "BH1". If two drawing holes differ only in case, the later one wins.
            Dim CorKey As New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
            For Each CorKvp As KeyValuePair(Of String, ObjectId) In CorDic : CorKey(CorKvp.Key) = CorKvp.Value : Next

            For Each FilNam As String In FilLst.Items
                Dim HdrDic As New Dictionary(Of String, String)
                Dim HolDat As New DataTable
                EchoString(ActEdt, "DS> Importing [" & IO.Path.GetFileName(FilNam) & "]" & StrDup(10, " "), False)

                ' OrElse keeps CoreProRead from running on a path that no longer exists.
                If Not IO.File.Exists(FilNam) OrElse Not GeoBoreSupport.CoreProRead(FilNam, HdrDic, HolDat) Then
                    EchoString(ActEdt, "DS> [" & IO.Path.GetFileName(FilNam) & "] Not A Core Log File !!!", True)
                    SkpCnt += 1
                ElseIf Not HdrDic.ContainsKey("Name") OrElse GenStrings.IsInvalid(HdrDic("Name")) Then
                    EchoString(ActEdt, "DS> [" & IO.Path.GetFileName(FilNam) & "] Borehole Name Is Blank !!!", True)
                    SkpCnt += 1
                Else
                    Dim BorNam As String = HdrDic("Name")
                    ' X is east, Y is north and Z is the collar, as GeoBoreEditor saves them.
                    Dim InsPnt As New Point3d(ValueOf(HdrDic, "East"), ValueOf(HdrDic, "North"), ValueOf(HdrDic, "Collar"))
                    ' CurHob stays Nothing only when an existing hole is skipped, and that case
                    ' gets no header or layer writing below.
                    Dim CurHob As BlockReference = Nothing
                    If CorKey.ContainsKey(BorNam) Then
                        If ImpUpd.Checked Then
                            CurHob = CType(CorKey(BorNam).GetObject(OpenMode.ForWrite), BlockReference)
                            ' An updated hole is moved to the new point but keeps its current
                            ' layer; ImpLay applies only to new blocks.
                            MoveTo(CurHob, InsPnt)
                            UpdCnt += 1
                        Else
                            EchoString(ActEdt, "DS> Borehole [" & BorNam & "] Exists, Skipped.", True)
                            SkpCnt += 1
                        End If
                    Else
                        ' New blocks go in at the borehole scale with zero rotation.
                        CurHob = SupExtBlockRec.AddInsert(BorBtr, BlkRec, InsPnt, MapDefault.GeoBorScl, 0, Nothing)
                        CurHob.LayerId = SupExtDatabase.LayerAdd(ActDbs, ImpLay.Text, -1)
                        ' Recording the new hole means a second file with the same name in this
                        ' run counts as existing, so it is updated or skipped.
                        CorKey(BorNam) = CurHob.ObjectId
                        ImpCnt += 1
                    End If

                    If CurHob IsNot Nothing Then
                        ' Header: the name first, then every other header item except the
                        ' coordinates, which the insertion point holds.
                        Dim NoHdr As New List(Of String)({"NAME", "NORTH", "EAST", "COLLAR"})
                        ' ModTyp and ModVal are parallel: entry i of one is the DXF code for entry
                        ' i of the other. The application name must be the first pair, ahead of
                        ' the strings.
                        Dim ModTyp As New List(Of Integer)
                        Dim ModVal As New List(Of Object)
                        ModTyp.Add(DxfCode.ExtendedDataRegAppName) : ModVal.Add(GeoBoreSupport.GeoDatNam)
                        ' Each xdata string holds key and value joined by "¦", for example
                        ' "NAME¦BH1".
                        ModTyp.Add(DxfCode.ExtendedDataAsciiString) : ModVal.Add("NAME" & "¦" & BorNam)
                        Dim AtrLst As New Dictionary(Of String, String)
                        AtrLst.Add("NAME", BorNam)
                        ' The collar attribute gets two decimals, so a Z of 12.3456 is written as
                        ' "12.35".
                        AtrLst.Add("COLLAR", InsPnt.Z.ToString("0.00"))
                        For Each HdrKvp As KeyValuePair(Of String, String) In HdrDic
                            ' The test is on the upper-cased key, so "North", "east" or "Collar"
                            ' are left out whatever their case.
                            If Not NoHdr.Contains(HdrKvp.Key.ToUpper) Then
                                ModTyp.Add(DxfCode.ExtendedDataAsciiString) : ModVal.Add(HdrKvp.Key & "¦" & HdrKvp.Value)
                                ' Attribute tags are upper case and assigned by index. A later
                                ' header key that upper-cases to an earlier one overwrites its
                                ' value.
                                AtrLst(HdrKvp.Key.ToUpper) = HdrKvp.Value
                            End If
                        Next
                        SupExtBlockRef.SetAttributes(CurHob, AtrLst)
                        SupExtEntity.XdataSet(CurHob, ModTyp.ToArray, ModVal.ToArray)
                        ' The layers table is named before it is stored in the block's extension
                        ' dictionary.
                        HolDat.TableName = "BoreHole"
                        GeoBoreSupport.SetBoreData(CurHob.ObjectId, HolDat)
                    End If
                End If
                ' Skipped files advance the progress bar too, so it reaches the file count.
                ProgressBump(ActEdt)
            Next

            ' Nothing is saved until this commit. If an exception leaves the Using first, the
            ' transaction is disposed uncommitted and every block of the run is discarded.
            Tx.Commit()
        End Using

        ProgressStop(ActEdt)
        EchoString(ActEdt, "DS> Boreholes Imported (" & ImpCnt & "), Updated (" & UpdCnt & "), Skipped (" & SkpCnt & ").", True)
        Me.Close()

    End Sub

    ''' <summary>
    ''' The header value as a number; a missing or blank item gives 0.
    ''' </summary>
    Private Function ValueOf(HdrDic As Dictionary(Of String, String), HdrKey As String) As Double
        ' With "East" = "1234.5" the result is 1234.5; a header without "East" puts the block at X
        ' 0.
        ValueOf = 0.0
        If HdrDic.ContainsKey(HdrKey) Then ValueOf = GenStrings.ToDouble(HdrDic(HdrKey))
    End Function

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Selected files are added once each, by exact path. The folder of the first selected file is
    ''' remembered as the start folder for the next time.
    ''' </summary>
    Private Sub FilAdd_Click(sender As Object, e As EventArgs) Handles FilAdd.Click
        Using FilDlg As New OpenFileDialog
            FilDlg.Title = "Select Core Log Files"
            FilDlg.Filter = "Core Log Files (*.*)|*.*"
            FilDlg.Multiselect = True
            ' The first time, the dialog opens in the drawing's folder.
            FilDlg.InitialDirectory = CStr(GenRegistry.RegGetValue("C3DTools", ObjKey, "FilFol", DwgPath(ActEdt)))
            If FilDlg.ShowDialog(Me) = DialogResult.OK Then
                For Each FilNam As String In FilDlg.FileNames
                    If Not FilLst.Items.Contains(FilNam) Then FilLst.Items.Add(FilNam)
                Next
                GenRegistry.RegPutValue("C3DTools", ObjKey, "FilFol", IO.Path.GetDirectoryName(FilDlg.FileName))
            End If
        End Using
    End Sub

    Private Sub FilClr_Click(sender As Object, e As EventArgs) Handles FilClr.Click
        FilLst.Items.Clear()
    End Sub

    Private Sub FilDel_Click(sender As Object, e As EventArgs) Handles FilDel.Click
        ' Removing from the highest selected index down keeps the lower indices valid while items
        ' are taken out.
        For Idx As Integer = FilLst.SelectedIndices.Count - 1 To 0 Step -1
            FilLst.Items.RemoveAt(FilLst.SelectedIndices(Idx))
        Next
    End Sub

    ''' <summary>
    ''' Only the layer and update choice persist; the file list starts empty each time.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        GenRegistry.RegPutValue("C3DTools", ObjKey, "ImpLay", ImpLay.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "ImpUpd", ImpUpd.Checked)
    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Close()
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text
        ' "BorLay" is the layer GeoBoreEditor puts new collar blocks on.
        ImpLay.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "ImpLay", "BorLay")
        ' Update is off by default, so existing holes are skipped unless the user opts in.
        ImpUpd.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "ImpUpd", False)
        ' KeyPreview lets Escape reach MainForm_KeyDown whatever control has focus.
        Me.KeyPreview = True
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

End Class
