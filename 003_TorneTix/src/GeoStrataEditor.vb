''' <summary>
''' Edits a strata table shown in the PrcGrd grid, whose DataSource is a DataTable from
''' GeoBoreSupport. On load it applies the dark theme if enabled, then opens the file path
''' remembered in MapDefault.GeoCstFil through FileLoad, or shows a blank table when that file does
''' not exist. The load and save dialogs, FileLoad and the form title all share CurFil, which is
''' written back to MapDefault.GeoCstFil when the form closes so the next session reopens it.
''' Clipboard, help and export buttons hand the grid to SupExtDataGrid or SupExtEditor routines.
''' </summary>
Public Class GeoStrataEditor
    ''' <summary>
    ''' Holds the path shown in the title and proposed by the save dialog. It is empty until a file
    ''' is loaded or saved, and TblNew leaves it unchanged.
    ''' </summary>
    Private CurFil As String = ""                                                               'Currently Loaded File
    ''' <summary>
    ''' Passed to SupExtEditor.ShowHelp to select this form's help topic.
    ''' </summary>
    Private ObjKey As String = "GeoStrEdt"                                                      'This Help Item Key
    ''' <summary>
    ''' Prefix for the window title, followed by the current path in brackets, e.g. "MapWorks Strata
    ''' Table Editor [strata.cst]".
    ''' </summary>
    Private TitStr As String = "MapWorks Strata Table Editor"                                   'Title String
    '
    '
    ' ******************************************************************
    ' * Handle Loading Files                                           *
    ' ******************************************************************
    '
    Private Sub FilLod_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FilLod.Click
        'Set Filter and Initial Directory
        Using fd As New OpenFileDialog
            ' Only .cst files are listed, matching the save filter.
            fd.Filter = "Core Strata Table (*.cst)|*.cst"
            fd.Title = "Load Data File"
            ' Both dialogs start in the shared data folder from MapDefault.GenDatFol.
            fd.InitialDirectory = MapDefault.GenDatFol
            'Return if Canceled
            If (fd.ShowDialog <> Windows.Forms.DialogResult.OK) Then Return
            'Process the File
            FileLoad(fd.FileName)
            'Get the Filename
            CurFil = fd.FileName
            ' FileLoad has already set the same title after the table was read.
            Me.Text = TitStr & " [" & CurFil & "]"
        End Using
    End Sub
    '
    ' ******************************************************************
    ' * Handle Save As ...                                             *
    ' ******************************************************************
    Private Sub FilSav_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FilSav.Click
        'Set Filter and Initial Directory
        Using fd As New SaveFileDialog
            fd.Filter = "Core Strata Table (*.cst)|*.cst"
            fd.Title = "Create Data File"
            ' Pre-filling the current path makes a plain OK re-save over the file that was loaded.
            fd.FileName = CurFil
            ' With the prompt off, the dialog does not ask for confirmation when the chosen file
            ' already exists.
            fd.OverwritePrompt = False
            fd.InitialDirectory = MapDefault.GenDatFol
            'Return if Canceled
            If (fd.ShowDialog <> Windows.Forms.DialogResult.OK) Then Return
            'Process the File
            GeoBoreSupport.StrataTablePut(fd.FileName, CType(PrcGrd.DataSource, DataTable))
            ' This runs only after StrataTablePut returns, so if that call throws, CurFil and the
            ' title still name the previous file.
            CurFil = fd.FileName
            Me.Text = TitStr & " [" & CurFil & "]"
        End Using
    End Sub
    '
    '
    ' ******************************************************************
    ' * Handle Selecting the Highlight Color                           *
    ' ******************************************************************
    '
    Private Sub HilCol_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HilCol.Click
        Dim ip As New Windows.Forms.ColorDialog
        If (ip.ShowDialog <> Windows.Forms.DialogResult.OK) Then Return
        ' Stores the chosen colour as a decimal "R,G,B" string in the Highlight column of the
        ' current cell's row. For example, orange (255,128,0) becomes "255,128,0". A current cell
        ' must exist for RowIndex to be read.
        PrcGrd.Item("Highlight", PrcGrd.CurrentCell.RowIndex).Value = ip.Color.R.ToString & "," & ip.Color.G.ToString & "," & ip.Color.B.ToString
    End Sub
    '
    ' ******************************************************************
    ' * Save Last File on Form Closing                                 *
    ' ******************************************************************
    '
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Persists the last loaded or saved path for MainForm_Load to reopen. It is empty if
        ' nothing was loaded or saved.
        MapDefault.GeoCstFil = CurFil
    End Sub
    '
    '
    ' ******************************************************************
    ' * Set Dark Theme and Load Default File                           *
    ' ******************************************************************
    '
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The theme is applied before any data is bound to the grid.
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then DotNetSupp.GenForms.SetDark(Me, AppSupport.AppUseBlu)
        ' The prefix is added only when no debugger is attached. FileLoad later replaces the whole
        ' title, so the prefix remains only when no file is opened.
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text
        ' ******************************************************************
        ' * Load the Data Table                                            *
        ' ******************************************************************
        '
        'Get Filename
        CurFil = MapDefault.GeoCstFil
        ' File.Exists returns False for an empty path, so a first run or a missing file gets a
        ' fresh table. CurFil still keeps the stored path in that case.
        If IO.File.Exists(CurFil) Then FileLoad(CurFil) Else PrcGrd.DataSource = GeoBoreSupport.StrataTableNew()
    End Sub
    '
    ' ******************************************************************
    ' * Common Load Routine                                            *
    ' ******************************************************************
    '
    Private Sub FileLoad(ByVal FilNam As String)
        ' Start time for the elapsed-seconds figure echoed once loading finishes.
        Dim sTim As DateTime = Now
        ' Echoes the first part of the message; the False flag differs from the True used by the
        ' completion echo.
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Loading Previously Used Strata ... ", False)
        ' Pumps pending messages so the echoed text appears before a possibly slow read.
        DotNetSupp.GenSystem.DoEvents()
        '******************************************************************
        '* Load File Here                                                 *
        '******************************************************************
        PrcGrd.DataSource = GeoBoreSupport.StrataTableGet(FilNam)
        ' FileLoad sets the path and title itself, so MainForm_Load, which calls it directly, gets
        ' the same state as the load dialog.
        CurFil = FilNam
        Me.Text = TitStr & " [" & CurFil & "]"
        ' Echoes the message again with the elapsed time in four decimals, e.g. a quarter-second
        ' load prints "0.2500 Seconds".
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Loading Previously Used Strata ... " & Now.Subtract(sTim).TotalSeconds.ToString("0.0000 Seconds"), True)
        DotNetSupp.GenSystem.DoEvents()
    End Sub
    '
    '
    ' ******************************************************************
    ' * Edit Functions                                                 *
    ' ******************************************************************
    '
    ' ******************************************************************
    ' * Show Help File                                                 *
    ' ******************************************************************
    '
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' Opens help for the active editor using this form's key.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
    '
    ' ******************************************************************
    ' * Copy to Clipboard                                              *
    ' ******************************************************************
    '
    Private Sub ClpCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClpCpy.Click
        ' Copy, cut and paste all act on PrcGrd through SupExtDataGrid.
        SupExtDataGrid.Copy(PrcGrd)
    End Sub
    '
    ' ******************************************************************
    ' * Cut to Clipboard                                               *
    ' ******************************************************************
    '
    Private Sub ClpCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClpCut.Click
        SupExtDataGrid.Cut(PrcGrd)
    End Sub
    '
    ' ******************************************************************
    ' * Paste from Clipboard                                           *
    ' ******************************************************************
    '
    Private Sub ClpPst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClpPst.Click
        SupExtDataGrid.Paste(PrcGrd)
    End Sub
    '
    ' ******************************************************************
    ' * Edit Functions                                                 *
    ' ******************************************************************
    '
    '
    ' ******************************************************************
    ' * Handle New Table Request                                       *
    ' ******************************************************************
    '
    Private Sub TblNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TblNew.Click
        ' Replaces the grid's table without saving the old one.
        PrcGrd.DataSource = GeoBoreSupport.StrataTableNew()
    End Sub
    '
    ' ******************************************************************
    ' * View Data Grid in Browser                                      *
    ' ******************************************************************
    '
    Private Sub TblPrt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TblPrt.Click
        ' Hands the whole grid to SupExtDataGrid for display in a browser.
        SupExtDataGrid.SendToBrowser(PrcGrd)
    End Sub
    '
    ' ******************************************************************
    ' * Send Data Grid to Table                                        *
    ' ******************************************************************
    '
    Private Sub TbrTbl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
        ' Hands the grid to SupExtDataGrid.SendToTable.
        SupExtDataGrid.SendToTable(PrcGrd)
    End Sub
    '
    ' ******************************************************************
    ' * Send Data Grid to Microsoft Excel                              *
    ' ******************************************************************
    '
    Private Sub TbrExl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        ' Exports the grid to Excel through SupExtDataGrid.
        SupExtDataGrid.SendToExcel(PrcGrd, False)
    End Sub
    '
    ' ******************************************************************
    ' * Send Data Grid to Microsoft Word                               *
    ' ******************************************************************
    '
    Private Sub TbrWrd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        ' Exports the grid to Word through SupExtDataGrid.
        SupExtDataGrid.SendToWord(PrcGrd, False)
    End Sub
    '
    '
End Class
