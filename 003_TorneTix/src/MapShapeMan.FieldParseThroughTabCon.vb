Imports DotNetSupp
Imports Autodesk.AutoCAD.DatabaseServices

Partial Public Class MapShapeMan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Image extensions a record value must end with to be linked as a photo (upper case, no dot).
    ''' </summary>
    Private HypExt As New List(Of String) From {"BMP", "GIF", "JPG", "JPEG", "PNG", "TIF", "TIFF"}

#Region "Import Helpers"

    ''' <summary>
    ''' The value a mapping gives for one record. A bare field name gives that field's value; any
    ''' other text is a template whose "[Field]" tokens are replaced by the record's values, e.g.
    ''' "Lot [NUM]" with NUM = "12" gives "Lot 12". A token with no matching key stays as written.
    ''' </summary>
    Private Function FieldParse(FldNam As String, ShpDic As Dictionary(Of String, String)) As String
        FieldParse = ""
        If FldNam Is Nothing Then Exit Function
        If ShpDic.ContainsKey(FldNam) Then Return ShpDic(FldNam)
        FieldParse = FldNam
        For Each CurKvp As KeyValuePair(Of String, String) In ShpDic
            FieldParse = FieldParse.Replace("[" & CurKvp.Key & "]", CurKvp.Value)
        Next
    End Function

    ''' <summary>
    ''' The property mappings of one file row, held in its Properties cell as one "Property=Template"
    ''' line each (PrpUpd writes them). An empty cell gives an empty dictionary; a later line for
    ''' the same property wins.
    ''' </summary>
    Private Function ImportPropToDict(StrPrp As String) As Dictionary(Of String, String)
        Dim PrpDic As New Dictionary(Of String, String)
        If GenStrings.IsValid(StrPrp) Then
            For Each PrpLin As String In StrPrp.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim PosEql As Integer = PrpLin.IndexOf("="c)
                If PosEql > 0 Then PrpDic(PrpLin.Substring(0, PosEql).Trim) = PrpLin.Substring(PosEql + 1).Trim
            Next
        End If
        Return PrpDic
    End Function

    ''' <summary>
    ''' The mappings of the property grid as the Properties cell text.
    ''' </summary>
    Private Function ImportDictToProp() As String
        Dim PrpLst As New List(Of String)
        For Each PrpRow As DataGridViewRow In PrpGrd.Rows
            If Not PrpRow.IsNewRow AndAlso GenStrings.IsValid(CStr(PrpRow.Cells(0).Value)) Then
                PrpLst.Add(CStr(PrpRow.Cells(0).Value) & "=" & CStr(PrpRow.Cells(1).Value))
            End If
        Next
        Return String.Join(vbCrLf, PrpLst)
    End Function

    ''' <summary>
    ''' With "Hyperlink Photos" on, every record value naming an image file that exists (as given,
    ''' or relative to the import folder) is added to the entity as a hyperlink.
    ''' </summary>
    Private Sub ImportHyperCheck(CurEnt As Entity, ShpDic As Dictionary(Of String, String))
        If Not ImpHyp.Checked Then Exit Sub
        For Each CurKvp As KeyValuePair(Of String, String) In ShpDic
            Dim FilNam As String = If(CurKvp.Value, "").Trim
            If FilNam.Length > 4 AndAlso FilNam.Contains(".") Then
                Dim ExtStr As String = FilNam.Substring(FilNam.LastIndexOf("."c) + 1).ToUpper
                If HypExt.Contains(ExtStr) Then
                    If Not IO.Path.IsPathRooted(FilNam) Then FilNam = IO.Path.Combine(ImpFol.Text, FilNam)
                    If IO.File.Exists(FilNam) Then
                        Dim HypLnk As New HyperLink
                        HypLnk.Name = FilNam
                        HypLnk.Description = CurKvp.Key
                        CurEnt.Hyperlinks.Add(HypLnk)
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' The properties a drawn type can take from the records (the mappings ImpPrc reads).
    ''' </summary>
    Private Function PropNames(EntTyp As String) As List(Of String)
        PropNames = New List(Of String)({"Layer"})
        Select Case EntTyp
            Case "CogoPoint" : PropNames.AddRange({"Number", "Description"})
            Case "FeatureLine", "Parcel" : PropNames.AddRange({"Name", "Description"})
            Case "Polyline2d" : PropNames.AddRange({"Elevation", "Width"})
        End Select
    End Function

    ''' <summary>
    ''' The field table of the current file row (include flag, name, type, length, decimals), or
    ''' Nothing when no row is current.
    ''' </summary>
    Private Function CurrentTable() As DataTable
        CurrentTable = Nothing
        If ImpGrd.CurrentRow Is Nothing Then Exit Function
        Dim FilNam As String = CStr(ImpGrd.CurrentRow.Cells(FilCol.Index).Value)
        If FilNam IsNot Nothing AndAlso ImpDat.Tables.Contains(FilNam) Then CurrentTable = ImpDat.Tables(FilNam)
    End Function

#End Region

#Region "Import Tab"

    ''' <summary>
    ''' Lists every shapefile of the import folder: one checked row per file with its record count,
    ''' shape code and the drawn type that code suggests, and one field table per file in ImpDat.
    ''' </summary>
    Private Sub ImpFil_Click(sender As Object, e As EventArgs) Handles ImpFil.Click
        If Not IO.Directory.Exists(ImpFol.Text) Then
            MsgBox("Invalid Import Folder Selected", MsgBoxStyle.Exclamation, Text)
            Exit Sub
        End If
        IsInit = True
        ImpGrd.Rows.Clear()
        ImpDat.Tables.Clear()
        ShpLst.Clear()
        FldGrd.DataSource = Nothing
        PrpGrd.Rows.Clear()
        Dim ShpFls As New List(Of String)(IO.Directory.GetFiles(ImpFol.Text, "*.shp"))
        ShpFls.Sort(StringComparer.OrdinalIgnoreCase)
        For Each ShpNam As String In ShpFls
            Dim FilNam As String = IO.Path.GetFileNameWithoutExtension(ShpNam)
            Using ShpFil As New ShapeFile
                ShpFil.EchoCmds = False
                ShpFil.Open(ShpNam)
                Dim FldTab As New DataTable(FilNam)
                FldTab.Columns.Add("*", GetType(Boolean))
                FldTab.Columns.Add("Field", GetType(String))
                FldTab.Columns.Add("Type", GetType(String))
                FldTab.Columns.Add("Len", GetType(Integer))
                FldTab.Columns.Add("Dec", GetType(Integer))
                For Each FldDef As GenDataTable.DataField In ShpFil.FieldList
                    FldTab.Rows.Add(True, FldDef.FldNam, FldDef.FldTyp, FldDef.FldLen, FldDef.FldDec)
                Next
                ImpDat.Tables.Add(FldTab)
                Dim DrwTyp As String = ObjectType(ShpFil.FileCode)
                Dim RowIdx As Integer = ImpGrd.Rows.Add(True, FilNam, ShpFil.Count, ShpFil.FileCode.ToString("00"), If(DrwTyp = "", Nothing, DrwTyp), "")
                ' ImpPrc opens the file from the row's tag.
                ImpGrd.Rows(RowIdx).Tag = ShpNam
                ' A file whose code draws nothing starts unchecked.
                If DrwTyp = "" Then ImpGrd.Item(ChkCol.Index, RowIdx).Value = False
                ShpLst.Add(ShpNam)
            End Using
        Next
        IsInit = False
        If ImpGrd.RowCount > 0 Then
            ImpGrd.CurrentCell = ImpGrd.Item(FilCol.Index, 0)
            Call ImpGrd_SelectionChanged(Nothing, Nothing)
        End If
        Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Shapefiles Listed: " & ImpGrd.RowCount.ToString, True)
    End Sub

    Private Sub ImpSel_Click(sender As Object, e As EventArgs) Handles ImpSel.Click
        Using BroFil As New FolderBrowserDialog
            BroFil.Description = "Select Folder"
            BroFil.ShowNewFolderButton = False
            BroFil.SelectedPath = If(IO.Directory.Exists(ImpFol.Text), ImpFol.Text, DwgPath(ActEdt))
            If BroFil.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ImpFol.Text = BroFil.SelectedPath
                Call ImpFil_Click(Nothing, Nothing)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Shows the current file's fields, its mappings and the property and value lists that fit.
    ''' </summary>
    Private Sub ImpGrd_SelectionChanged(sender As Object, e As EventArgs) Handles ImpGrd.SelectionChanged
        If IsInit Then Exit Sub
        Dim FldTab As DataTable = CurrentTable()
        FldGrd.DataSource = FldTab
        PrpGrd.Rows.Clear()
        PrpNam.Items.Clear()
        PrpVal.Items.Clear()
        If FldTab Is Nothing Then Exit Sub
        For Each PrpKvp As KeyValuePair(Of String, String) In ImportPropToDict(CStr(ImpGrd.CurrentRow.Cells(PrpCol.Index).Value))
            PrpGrd.Rows.Add(PrpKvp.Key, PrpKvp.Value)
        Next
        PrpNam.Items.AddRange(PropNames(CStr(ImpGrd.CurrentRow.Cells(DrwCol.Index).Value)).ToArray)
        For Each FldRow As DataRow In FldTab.Rows
            PrpVal.Items.Add("[" & CStr(FldRow(1)) & "]")
        Next
    End Sub

    ''' <summary>
    ''' A new drawn type offers its own property names.
    ''' </summary>
    Private Sub ImpGrd_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles ImpGrd.CellValueChanged
        If IsInit Or e.RowIndex < 0 Then Exit Sub
        If e.ColumnIndex = DrwCol.Index AndAlso ImpGrd.CurrentRow IsNot Nothing AndAlso e.RowIndex = ImpGrd.CurrentRow.Index Then
            PrpNam.Items.Clear()
            PrpNam.Items.AddRange(PropNames(CStr(ImpGrd.Item(DrwCol.Index, e.RowIndex).Value)).ToArray)
        End If
    End Sub

    ''' <summary>
    ''' Check box and combo box edits are committed at once, so the value change is seen.
    ''' </summary>
    Private Sub GridDirtyStateChanged(sender As Object, e As EventArgs) Handles ImpGrd.CurrentCellDirtyStateChanged, FldGrd.CurrentCellDirtyStateChanged, PrpGrd.CurrentCellDirtyStateChanged
        Dim WrkGrd As DataGridView = CType(sender, DataGridView)
        If WrkGrd.IsCurrentCellDirty Then WrkGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub

    ''' <summary>
    ''' A cell value the column can't show (e.g. a drawn type not in the list) is left as it is.
    ''' </summary>
    Private Sub GridDataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles ImpGrd.DataError, PrpGrd.DataError
        e.ThrowException = False
    End Sub

    Private Sub FldAll_Click(sender As Object, e As EventArgs) Handles FldAll.Click
        Dim FldTab As DataTable = CurrentTable()
        If FldTab IsNot Nothing Then
            For Each FldRow As DataRow In FldTab.Rows : FldRow(0) = True : Next
        End If
    End Sub

    Private Sub FldNon_Click(sender As Object, e As EventArgs) Handles FldNon.Click
        Dim FldTab As DataTable = CurrentTable()
        If FldTab IsNot Nothing Then
            For Each FldRow As DataRow In FldTab.Rows : FldRow(0) = False : Next
        End If
    End Sub

    Private Sub FldInv_Click(sender As Object, e As EventArgs) Handles FldInv.Click
        Dim FldTab As DataTable = CurrentTable()
        If FldTab IsNot Nothing Then
            For Each FldRow As DataRow In FldTab.Rows : FldRow(0) = Not CBool(FldRow(0)) : Next
        End If
    End Sub

    ''' <summary>
    ''' Adds the chosen property and value, replacing an earlier row for the same property.
    ''' </summary>
    Private Sub PrpAdd_Click(sender As Object, e As EventArgs) Handles PrpAdd.Click
        If GenStrings.IsInvalid(PrpNam.Text) Then Exit Sub
        For Each PrpRow As DataGridViewRow In PrpGrd.Rows
            If Not PrpRow.IsNewRow AndAlso CStr(PrpRow.Cells(0).Value) = PrpNam.Text Then
                PrpRow.Cells(1).Value = PrpVal.Text
                Exit Sub
            End If
        Next
        PrpGrd.Rows.Add(PrpNam.Text, PrpVal.Text)
    End Sub

    Private Sub PrpDel_Click(sender As Object, e As EventArgs) Handles PrpDel.Click
        For Each PrpRow As DataGridViewRow In PrpGrd.SelectedRows
            If Not PrpRow.IsNewRow Then PrpGrd.Rows.Remove(PrpRow)
        Next
    End Sub

    ''' <summary>
    ''' Writes the property grid into the current file row's Properties cell.
    ''' </summary>
    Private Sub PrpUpd_Click(sender As Object, e As EventArgs) Handles PrpUpd.Click
        If ImpGrd.CurrentRow Is Nothing Then Exit Sub
        ImpGrd.CurrentRow.Cells(PrpCol.Index).Value = ImportDictToProp()
    End Sub

    ''' <summary>
    ''' Settings file: one line per file row, "File¦Checked¦Draw¦Properties", the properties with
    ''' their line breaks written as "|".
    ''' </summary>
    Private Sub ImpExp_Click(sender As Object, e As EventArgs) Handles ImpExp.Click
        Using SvfDlg As New SaveFileDialog
            SvfDlg.Filter = "Shapefile Manager Settings (*.sms)|*.sms"
            SvfDlg.InitialDirectory = ImpFol.Text
            If SvfDlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Call SettingsWrite(SvfDlg.FileName)
        End Using
    End Sub

    Private Sub ImpImp_Click(sender As Object, e As EventArgs) Handles ImpImp.Click
        Using OpfDlg As New OpenFileDialog
            OpfDlg.Filter = "Shapefile Manager Settings (*.sms)|*.sms"
            OpfDlg.InitialDirectory = ImpFol.Text
            If OpfDlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then Call SettingsRead(OpfDlg.FileName)
        End Using
    End Sub

    Friend Sub SettingsWrite(FilNam As String)
        Dim OutLst As New List(Of String)
        For Each ImpRow As DataGridViewRow In ImpGrd.Rows
            OutLst.Add(CStr(ImpRow.Cells(FilCol.Index).Value) & "¦" & CBool(ImpRow.Cells(ChkCol.Index).Value).ToString & "¦" &
                       CStr(ImpRow.Cells(DrwCol.Index).Value) & "¦" & If(CStr(ImpRow.Cells(PrpCol.Index).Value), "").Replace(vbCrLf, "|"))
        Next
        IO.File.WriteAllLines(FilNam, OutLst)
    End Sub

    ''' <summary>
    ''' Rows are matched by file name (without case); lines for files not listed are ignored.
    ''' </summary>
    Friend Sub SettingsRead(FilNam As String)
        For Each InpLin As String In IO.File.ReadAllLines(FilNam)
            Dim InpLst() As String = InpLin.Split("¦"c)
            If InpLst.Length >= 4 Then
                For Each ImpRow As DataGridViewRow In ImpGrd.Rows
                    If String.Equals(CStr(ImpRow.Cells(FilCol.Index).Value), InpLst(0), StringComparison.OrdinalIgnoreCase) Then
                        ImpRow.Cells(ChkCol.Index).Value = GenStrings.ToBoolean(InpLst(1))
                        If BuildDrawCodes().Contains(InpLst(2)) Then ImpRow.Cells(DrwCol.Index).Value = InpLst(2)
                        ImpRow.Cells(PrpCol.Index).Value = InpLst(3).Replace("|", vbCrLf)
                    End If
                Next
            End If
        Next
        Call ImpGrd_SelectionChanged(Nothing, Nothing)
    End Sub

    Private Sub ImpPrt_Click(sender As Object, e As EventArgs) Handles ImpPrt.Click
        SupExtDataGrid.SendToBrowser(ImpGrd)
    End Sub

    Private Sub ImpTbl_Click(sender As Object, e As EventArgs) Handles ImpTbl.Click
        SupExtDataGrid.SendToTable(ImpGrd)
    End Sub

    Private Sub ImpExl_Click(sender As Object, e As EventArgs) Handles ImpExl.Click
        SupExtDataGrid.SendToExcel(ImpGrd, True)
    End Sub

    Private Sub ImpWrd_Click(sender As Object, e As EventArgs) Handles ImpWrd.Click
        SupExtDataGrid.SendToWord(ImpGrd, True)
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

#End Region

#Region "Export Tab"

    ''' <summary>
    ''' The context menu of a data, property or extra node checks or clears all its leaves.
    ''' </summary>
    Private Sub ConAll_Click(sender As Object, e As EventArgs) Handles ConAll.Click
        If ExpNod IsNot Nothing Then Call CheckNodes(ExpNod, True)
    End Sub

    Private Sub ConNon_Click(sender As Object, e As EventArgs) Handles ConNon.Click
        If ExpNod IsNot Nothing Then Call CheckNodes(ExpNod, False)
    End Sub

    Private Sub CheckNodes(ParNod As TreeNode, ChkVal As Boolean)
        ' A leaf clicked on stands for its parent's leaves.
        If ParNod.Nodes.Count = 0 AndAlso ParNod.Parent IsNot Nothing Then ParNod = ParNod.Parent
        For Each ChdNod As TreeNode In ParNod.Nodes
            ChdNod.Checked = ChkVal
        Next
    End Sub

#End Region

#Region "Form"

    ''' <summary>
    ''' Restores what FormClosing saved and fills the drawn type list.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        If DarkTheme(ActEdt) Then Call GenForms.SetDark(Me, AppSupport.AppUseBlu)
        If Not Debugger.IsAttached Then Text = "C3DTools " & Text
        IsInit = True
        DrwCol.Items.Clear()
        DrwCol.Items.AddRange(BuildDrawCodes().ToArray)
        Dim SplWid As Integer = CInt(GenRegistry.RegGetValue("C3DTools", ObjKey, "VerSpl", VerSpl.SplitterDistance))
        If SplWid > VerSpl.Panel1MinSize AndAlso SplWid < VerSpl.Width - VerSpl.Panel2MinSize Then VerSpl.SplitterDistance = SplWid
        ImpFol.Text = CStr(GenRegistry.RegGetValue("C3DTools", ObjKey, "ImpFol", ""))
        ImpHyp.Checked = CBool(GenRegistry.RegGetValue("C3DTools", ObjKey, "ImpHyp", False))
        ImpUpd.Checked = CBool(GenRegistry.RegGetValue("C3DTools", ObjKey, "ImpUpd", False))
        ExpChd.Checked = CBool(GenRegistry.RegGetValue("C3DTools", ObjKey, "ExpChd", True))
        ExpChp.Checked = CBool(GenRegistry.RegGetValue("C3DTools", ObjKey, "ExpChp", True))
        ExpChl.Checked = CBool(GenRegistry.RegGetValue("C3DTools", ObjKey, "ExpChl", True))
        ExpNum.Checked = CBool(GenRegistry.RegGetValue("C3DTools", ObjKey, "ExpNum", False))
        RevSiz.Text = CStr(GenRegistry.RegGetValue("C3DTools", ObjKey, "LabSiz", "8"))
        Dim SplHgt As Integer = CInt(GenRegistry.RegGetValue("C3DTools", ObjKey, "RevSpl", RevSpl.SplitterDistance))
        If SplHgt > RevSpl.Panel1MinSize AndAlso SplHgt < RevSpl.Height - RevSpl.Panel2MinSize Then RevSpl.SplitterDistance = SplHgt
        RevZom.Text = CStr(GenRegistry.RegGetValue("C3DTools", ObjKey, "ZomBuf", "10"))
        Dim TabNam As String = CStr(GenRegistry.RegGetValue("C3DTools", ObjKey, "TabPag", TabImp.Name))
        If TabCon.TabPages.ContainsKey(TabNam) Then TabCon.SelectedTab = TabCon.TabPages(TabNam)
        TrnSmt = CStr(GenRegistry.RegGetValue("C3DTools", ObjKey, "TrnSmt", ""))
        If GenStrings.IsValid(TrnSmt) AndAlso IO.File.Exists(TrnSmt) Then SupExtDataGrid.FileLoad(TrnGrd, "Shapefile Manager Translations (*.smt)", TrnSmt)
        KeyPreview = True
        IsInit = False
    End Sub

    ''' <summary>
    ''' Once shown, the saved import folder is listed.
    ''' </summary>
    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If IO.Directory.Exists(ImpFol.Text) Then Call ImpFil_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' The review drawing is redrawn to the new panel size.
    ''' </summary>
    Private Sub MainForm_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        If IsInit Or WindowState = FormWindowState.Minimized Then Exit Sub
        If TabCon.SelectedTab Is TabRev Then Call GenPanel.RedrawAll(DwgVue)
    End Sub

    ''' <summary>
    ''' The export tab collects by its current choice (the first one when none is made yet).
    ''' </summary>
    Private Sub TabCon_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabCon.SelectedIndexChanged
        If IsInit Then Exit Sub
        If TabCon.SelectedTab Is TabExp AndAlso ExpCbo.SelectedIndex < 0 AndAlso ExpCbo.Items.Count > 0 Then ExpCbo.SelectedIndex = 0
        If TabCon.SelectedTab Is TabRev Then Call GenPanel.RedrawAll(DwgVue)
    End Sub

#End Region

End Class
