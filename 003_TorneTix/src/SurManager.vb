' A Windows Forms dialog lists the drawing's surfaces in a two-column grid of name and format.
' From it the user can attach, import, export, delete, rename or pick surfaces in the drawing.
' Selecting exactly one row fills a second grid with key/value statistics from
' Surfaces.GetStatDict, and the report toolbar copies, saves, prints, tabulates or exports that
' grid, or zooms the view to its extents. The IsInit flag mutes the selection handler while the
' grid is filled during load and import, so statistics are computed only after the form is shown.
' Each Surfaces call here runs inside a transaction on the active database, which is committed
' whether the call succeeds or not.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp.GenSystem
Imports DotNetSupp.GenForms
Imports DotNetSupp.GenStrings
Imports DotNetSupp.GenRegistry

Public Class SurManager
    ''' <summary>
    ''' Starts True so that SelectionChanged events raised while Load fills the grid do nothing;
    ''' Shown sets it False once the form is visible.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Names the registry section for the saved layout and is the key passed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "SurManDia"

#Region "Exit"
    Private Sub Cancel_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub
    ''' <summary>
    ''' Toggling extended statistics reruns the selection handler, so the report is rebuilt with the
    ''' new ExtSta.Checked value passed to GetStatDict.
    ''' </summary>
    Private Sub ExtSta_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExtSta.Click
        Call SurGrd_SelectionChanged(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Persists the splitter width and the extended-statistics option for the next load, then sets
    ''' the USERS4 system variable to "Surfaces".
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        RegPutValue("C3DTools", ObjKey, "SplCon", SplCon.Panel1.Width)
        RegPutValue("C3DTools", ObjKey, "ExtSta", ExtSta.Checked)
        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("USERS4", "Surfaces")
    End Sub
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        ' Escape reaches the form even when a child control has focus only because Load sets
        ' KeyPreview.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim Ctl As Control
        If DarkTheme(ActEdt) Then
            Ctl = Me
            SetDark(Ctl, AppUseBlu)
        End If
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text
        ' When nothing is stored yet, the current panel width is the fallback, so the splitter
        ' stays where the designer put it.
        SplCon.SplitterDistance = RegGetValue("C3DTools", ObjKey, "SplCon", SplCon.Panel1.Width)
        ExtSta.Checked = RegGetValue("C3DTools", ObjKey, "ExtSta", False)
        Using Transaction = ActDbs.TransactionManager.StartTransaction
            For Each KeyVal In Surfaces.GetNameDict
                SurGrd.Rows.Add(KeyVal.Key, KeyVal.Value)
            Next
            Transaction.Commit()
        End Using
        KeyPreview = True
        ' The attach button is disabled on every load, so SurAtt_Click runs only if the button is
        ' enabled again elsewhere.
        SurAtt.Enabled = False
    End Sub
    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Clearing the current cell leaves no row selected, so the report starts empty; IsInit is
        ' still True here, so the resulting selection event is ignored.
        SurGrd.CurrentCell = Nothing
        IsInit = False
    End Sub
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
#End Region

    Private Sub SurAtt_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SurAtt.Click
        Dim SurNam As String
        Dim SurFmt As String
        Using Dialog As OpenFileDialog = New OpenFileDialog()
            Dialog.Title = "Select Surface File"
            Dialog.Filter = ExtFilters(ComSurFileIO.SurImpFmtList)
            If Dialog.ShowDialog = DialogResult.OK Then
                ' Paths of 255 characters or more are rejected before any transaction is opened.
                If Dialog.FileName.Length < 255 Then
                    Using Transaction = ActDbs.TransactionManager.StartTransaction()
                        If Surfaces.Attach(Dialog.FileName) Then
                            SurNam = System.IO.Path.GetFileNameWithoutExtension(Dialog.FileName)
                            SurFmt = Surfaces.FileType(Dialog.FileName)
                            ' Rows.Add returns the new row's index, which is used to make its name
                            ' cell current; ShowDetails is then called directly to fill the report
                            ' for that row.
                            SurGrd.CurrentCell = SurGrd.Item(0, SurGrd.Rows.Add(SurNam, SurFmt))
                            Call Me.ShowDetails(SurGrd.CurrentCell.RowIndex)
                        Else
                            MsgBox("Error Attaching Surface", MsgBoxStyle.Exclamation, Me.Text)
                        End If
                        Transaction.Commit()
                    End Using
                Else
                    MsgBox("Excessive Path Length Exceeds 255 Characters", MsgBoxStyle.Critical, Me.Text)
                End If
            End If
        End Using
    End Sub
    Private Sub SurDel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SurDel.Click
        Dim SurNam As String
        If SurGrd.CurrentCell Is Nothing Then Exit Sub
        AppUpdAct = True
        ' Only the current row is deleted, even when several rows are selected; AppUpdAct stays
        ' True from here until the grid row is gone.
        SurNam = SurGrd.Item(0, SurGrd.CurrentCell.RowIndex).Value
        Using Transaction = ActDbs.TransactionManager.StartTransaction()
            Surfaces.Remove(SurNam)
            Transaction.Commit()
        End Using
        ' The grid row is removed whether or not Remove succeeded, because its result is not
        ' checked.
        SurGrd.Rows.RemoveAt(SurGrd.CurrentCell.RowIndex)
        AppUpdAct = False
    End Sub
    Private Sub SurExp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SurExp.Click
        Dim SurNam As String
        Dim OutNam As String
        Dim AttFmt As Integer
        Dim SurTyp As String
        If SurGrd.CurrentCell IsNot Nothing Then
            ' Each selected row gets its own save dialog, and its format is decided by the text in
            ' column 1; rows whose format is neither GRID nor TIN are skipped without a message.
            For Each GRow As DataGridViewRow In SurGrd.SelectedRows
                SurNam = SurGrd.Item(0, GRow.Index).Value
                SurTyp = SurGrd.Item(1, GRow.Index).Value
                If SurTyp = "GRID" Then
                    Using Dialog As SaveFileDialog = New SaveFileDialog()
                        Dialog.Filter = ExtFilters(GridSupport.GrdExportFilters)
                        Dialog.Title = "Designate Output File"
                        ' With the overwrite prompt off, choosing an existing file name gives no
                        ' warning before Export is called.
                        Dialog.OverwritePrompt = False
                        Dialog.InitialDirectory = DwgPath(ActEdt)
                        If Dialog.ShowDialog = DialogResult.OK Then
                            OutNam = Dialog.FileName
                            ' For grids, the output option comes from the filter the user picked
                            ' in the dialog; the TIN branch always passes 0.
                            AttFmt = GridSupport.GrdOutputOption(FilterString(Dialog))
                            Using Transaction = ActDbs.TransactionManager.StartTransaction()
                                If Not Surfaces.Export(SurNam, OutNam, AttFmt) Then
                                    MsgBox("Error Creating File", MsgBoxStyle.Exclamation)
                                End If
                                Transaction.Commit()
                            End Using
                        End If
                    End Using
                ElseIf SurTyp = "TIN" Then
                    Using Dialog As SaveFileDialog = New SaveFileDialog()
                        Dialog.Filter = ExtFilters(TinSupport.TinExportFilters)
                        Dialog.Title = "Designate Output File"
                        Dialog.OverwritePrompt = False
                        Dialog.InitialDirectory = DwgPath(ActEdt)
                        If Dialog.ShowDialog = DialogResult.OK Then
                            OutNam = Dialog.FileName
                            Using Transaction = ActDbs.TransactionManager.StartTransaction()
                                If Not Surfaces.Export(SurNam, OutNam, 0) Then
                                    MsgBox("Error Creating File", MsgBoxStyle.Exclamation)
                                End If
                                Transaction.Commit()
                            End Using
                        End If
                    End Using
                End If
            Next
        Else
            MsgBox("No Surface Selected", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub
    Private Sub SurImp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SurImp.Click
        Dim FilNam As String
        Dim SurNam As String
        Dim SurFmt As String
        Using Dialog As OpenFileDialog = New OpenFileDialog()
            Dialog.Title = "Select Surface File"
            Dialog.Filter = ExtFilters(ComSurFileIO.SurImpFmtList)
            Dialog.InitialDirectory = DwgPath(ActEdt)
            If Dialog.ShowDialog = DialogResult.OK Then
                FilNam = Dialog.FileName
                Using Transaction = ActDbs.TransactionManager.StartTransaction()
                    ' Unlike Attach, the imported surface's row is added with its name
                    ' upper-cased.
                    If Surfaces.Import(FilNam, "") Then
                        SurNam = System.IO.Path.GetFileNameWithoutExtension(FilNam)
                        SurFmt = Surfaces.FileType(FilNam)
                        ' Raising IsInit around the row insert and the cell clear stops both from
                        ' triggering a statistics load, so nothing is left selected after an
                        ' import.
                        IsInit = True
                        SurGrd.Rows.Add(SurNam.ToUpper, SurFmt)
                        SurGrd.CurrentCell = Nothing
                        IsInit = False
                    Else
                        MsgBox("Error Importing Surface", MsgBoxStyle.Exclamation, Me.Text)
                    End If
                    Transaction.Commit()
                End Using
            End If
        End Using
    End Sub
    Private Sub SurGrd_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SurGrd.SelectionChanged
        If Not IsInit Then
            RepGrd.Rows.Clear()
            If SurGrd.CurrentCell IsNot Nothing Then
                ' Statistics are shown only for a single selected row; with several rows selected
                ' the report stays cleared, but the label still updates, e.g. "(3) Surfaces
                ' Selected".
                If SurGrd.SelectedRows.Count = 1 Then
                    Me.Cursor = Cursors.WaitCursor
                    ' DoEvents lets the wait cursor paint before the statistics are computed.
                    DoEvents()
                    Using Transaction = ActDbs.TransactionManager.StartTransaction()
                        ShowDetails(SurGrd.CurrentCell.RowIndex)
                        Transaction.Commit()
                    End Using
                    Me.Cursor = Cursors.Default
                    DoEvents()
                End If
            End If
            StaLab.Text = "(" & CStr(SurGrd.SelectedRows.Count) & ") Surfaces Selected"
        End If
    End Sub
    Private Sub SurPik_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SurPik.Click
        ' The form is hidden while the user picks a surface in the editor and shown again
        ' afterwards, whether or not the pick succeeded.
        FormHide(ActEdt, Me, False)
        Using Transaction = ActDbs.TransactionManager.StartTransaction()
            Dim SurInf As Surfaces.SurfaceInfo = Surfaces.EditorSelect()
            If SurInf.ValRes Then
                For RowIdx As Integer = 0 To SurGrd.RowCount - 1
                    ' Matching ignores case and stops at the first hit; setting CurrentCell raises
                    ' SelectionChanged, which then loads that surface's details.
                    If SurGrd.Item(0, RowIdx).Value.ToString.ToUpper = SurInf.SurNam.ToUpper Then
                        SurGrd.CurrentCell = (SurGrd.Item(0, RowIdx))
                        Exit For
                    End If
                Next
            End If
            Transaction.Commit()
        End Using
        FormShow(ActEdt, Me, False)
    End Sub
    Private Sub SurRen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SurRen.Click
        Dim SurNam As String
        Dim NewNam As String
        Dim TxtFnd As String
        Dim TxtRep As String
        If SurGrd.CurrentCell IsNot Nothing Then
            If SurGrd.SelectedRows.Count = 1 Then
                SurNam = SurGrd.Item(0, SurGrd.CurrentCell.RowIndex).Value
                NewNam = InputBox("New Surface Name:", "Surface Rename", SurNam)
                ' The rename is attempted only when the entered name passes IsValid.
                If NewNam.IsValid Then
                    Using Transaction = ActDbs.TransactionManager.StartTransaction()
                        If Surfaces.Rename(SurNam, NewNam) Then
                            SurGrd.Item(0, SurGrd.CurrentCell.RowIndex).Value = NewNam
                            ' The first report row's value is overwritten with the new name, so
                            ' the report matches without recomputing statistics.
                            If RepGrd.RowCount > 0 Then RepGrd.Item(1, 0).Value = NewNam
                        End If
                        Transaction.Commit()
                    End Using
                End If
            Else
                ' With several rows selected, a case-sensitive find/replace is applied to each
                ' name, e.g. find "OLD" and replace "NEW" turns "EG_OLD" into "EG_NEW"; a row is
                ' updated only when Rename returns True.
                TxtFnd = InputBox("Find In Name:", "Surface Rename", "")
                If TxtFnd.IsValid Then
                    TxtRep = InputBox("Replacement Value:", "Surface Rename", "")
                    If TxtRep.IsValid Then
                        Using Transaction = ActDbs.TransactionManager.StartTransaction()
                            For Each GridRow As DataGridViewRow In SurGrd.SelectedRows
                                Dim OldNam As String = CStr(GridRow.Cells(0).Value)
                                Dim ModNam As String = OldNam.Replace(TxtFnd, TxtRep)
                                If Surfaces.Rename(OldNam, ModNam) Then GridRow.Cells(0).Value = ModNam
                            Next
                            Transaction.Commit()
                        End Using
                    End If
                End If
            End If
        End If
    End Sub

#Region "Report Bar"
    Private Sub TbrCpy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrCpy.Click
        SupExtDataGrid.SendToClipboard(RepGrd)
    End Sub
    Private Sub TbrSav_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrSav.Click
        SendToFile(RepGrd)
    End Sub
    Private Sub TbrPrt_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrPrt.Click
        SupExtDataGrid.SendToBrowser(RepGrd)
    End Sub
    Private Sub TbrTbl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrTbl.Click
        ' The grid's Tag is set to the report title before the grid is handed to SendToTable.
        RepGrd.Tag = "Surface Data Report"
        SendToTable(RepGrd)
    End Sub
    Private Sub TbrExl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrExl.Click
        SupExtDataGrid.SendToExcel(RepGrd, False)
    End Sub
    Private Sub TbrWrd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(RepGrd, False)
    End Sub
    Private Sub TbrZom_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrZom.Click
        Dim KeyVal As String
        Dim DatVal As String
        Dim MinNtg As Double
        Dim MinEst As Double
        Dim MaxNtg As Double
        Dim MaxEst As Double
        ' Zooming needs more than six report rows; any of the four extent keys not found leaves
        ' its coordinate at 0.
        If RepGrd.RowCount > 6 Then
            For RowIdx As Integer = 0 To RepGrd.RowCount - 1
                KeyVal = CStr(RepGrd.Item(0, RowIdx).Value)
                DatVal = CStr(RepGrd.Item(1, RowIdx).Value)
                Select Case KeyVal
                    Case "MinNorthing" : MinNtg = ToDouble(DatVal)
                    Case "MinEasting" : MinEst = ToDouble(DatVal)
                    Case "MaxNorthing" : MaxNtg = ToDouble(DatVal)
                    Case "MaxEasting" : MaxEst = ToDouble(DatVal)
                End Select
            Next
            ' Easting is X and northing is Y, e.g. MinEasting 1000, MinNorthing 2000, MaxEasting
            ' 1500 and MaxNorthing 2600 give a window from (1000,2000,0) to (1500,2600,0), with
            ' 0.025 passed as the last argument.
            Call ZoomWindow(ActEdt, New Point3d(MinEst, MinNtg, 0), New Point3d(MaxEst, MaxNtg, 0), 0.025F)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Maps a one-character operator to a word, e.g. "*" becomes "MultipliedBy"; any other string
    ''' is returned unchanged.
    ''' </summary>
    Private Function FactorWord(ByVal FacStr As String) As String
        Dim FacTxt As String = FacStr
        Select Case FacStr
            Case "+" : FacTxt = "Plus"
            Case "-" : FacTxt = "Minus"
            Case "*" : FacTxt = "MultipliedBy"
            Case "/" : FacTxt = "DividedBy"
            Case "^" : FacTxt = "ToPowerOf"
        End Select
        Return FacTxt
    End Function
    ''' <summary>
    ''' Rebuilds the report for the given grid row by resolving the row's name to an object id and
    ''' adding one row per dictionary entry, in enumeration order; every caller here runs it inside
    ''' an open transaction.
    ''' </summary>
    Private Sub ShowDetails(ByVal ShoRow As Integer)
        RepGrd.Rows.Clear()
        Dim SurNam As String = SurGrd.Item(0, ShoRow).Value
        ' The ExtSta check box decides whether extended statistics are requested.
        Dim StaDic As Dictionary(Of String, String) = Surfaces.GetStatDict(Surfaces.GetObjectId(SurNam), ExtSta.Checked)
        For Each KeyVal In StaDic
            RepGrd.Rows.Add(KeyVal.Key, KeyVal.Value)
        Next
    End Sub
End Class
