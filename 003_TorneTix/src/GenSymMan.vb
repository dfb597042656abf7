Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports System.IO
Imports System.Drawing
Imports DotNetSupp
Imports Microsoft.Win32
''' -----------------------------------------------------------------------------------------------------------
''' <summary>
'''   Symbol Manager Main Form Class -  
''' </summary>
''' <remarks></remarks>
''' -----------------------------------------------------------------------------------------------------------
Public Class GenSymMan

#Region "Class Constructors"
  Public Sub New()
    InitializeComponent()

  End Sub
#End Region

#Region "Private Variables"
  ''' <summary>
  ''' Starts True so that the SelectedIndexChanged events raised while Load sets the scale and
  ''' folder list do not refill the grid before loading finishes. FillList sets it True and then
  ''' back to False.
  ''' </summary>
  Private IsInit As Boolean = True
  ''' <summary>
  ''' Serves as the registry subkey and as the help topic key.
  ''' </summary>
  Private ObjKey As String = "GenSymMan"
  ''' <summary>
  ''' Read once at construction. It is empty when no folder has ever been chosen.
  ''' </summary>
  Private SymFol As String = GenRegistry.RegGetValue("C3DTools", ObjKey, "SymFol", "")
#End Region

#Region "Private Methods"

  ''' -----------------------------------------------------------------------------------------------------------
  ''' <summary>
  '''   Symbol List Double Click Event Handler
  ''' </summary>
  ''' -----------------------------------------------------------------------------------------------------------
  Private Sub FilGrd_CellContentDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles FilGrd.CellContentDoubleClick

    ''Only if open drawing(s)
    If Application.DocumentManager.Count = 0 Then Exit Sub

    ' Any failure in this block, AppActivate included, is reported as a focus failure.
    Try
      ' Only a double-click on the preview column inserts. A double-click on the name does
      ' nothing.
      If e.ColumnIndex = 0 Then

        'Ok, switch to CAD Engine
        AppActivate(SupExtEditor.Caption(SupExtEditor.ActEdt))

        'Insert block in to CAD Engine
        Dim TgtDwg As String = FilGrd.Item(1, e.RowIndex).Tag.ToString
        ' The IntelliCAD branch sends forward slashes and uses spaces to end the command and the
        ' path.
        If SupExtEditor.ProductType(SupExtEditor.ActEdt) = SupExtEditor.ProductEnum.IntelliCAD Then
          TgtDwg = TgtDwg.Replace("\", "/")
          SupExtEditor.SendCommand(SupExtEditor.ActEdt, "_-Insert """ & TgtDwg & """ ", False, True, True)
        Else
          ' Each carriage return acts as Enter, so a path containing spaces stays one answer to
          ' the insert prompt.
          SupExtEditor.SendCommand(SupExtEditor.ActEdt, "_-Insert" & vbCr & TgtDwg & vbCr, False, True, True)
        End If

      End If

    Catch ex As Exception

      'Report the failure
      SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Unable To Set Focus to CAD Engine !!!", True)
    End Try

  End Sub
  ''' -----------------------------------------------------------------------------------------------------------
  ''' <summary>
  '''   Handle folder list index changed
  ''' </summary>
  ''' -----------------------------------------------------------------------------------------------------------
  Private Sub FolLst_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles FolLst.SelectedIndexChanged

    ''Only if open drawing(s)
    If Application.DocumentManager.Count = 0 Then Exit Sub

    ' Skipped while the list is being rebuilt or the form is still loading.
    If Me.IsInit = False Then FillGrid()

  End Sub
  ''' -----------------------------------------------------------------------------------------------------------
  ''' <summary>
  '''   Select Symbol Root Folder
  ''' </summary>
  ''' -----------------------------------------------------------------------------------------------------------
  Private Sub FolSel_Click(sender As System.Object, e As System.EventArgs) Handles FolSel.Click

    ''Only if open drawing(s)
    If Application.DocumentManager.Count = 0 Then Exit Sub

    ''Let the user select a path
    Using QFileDialog As New FolderBrowserDialog

      QFileDialog.Description = "Select Symbol Folder"
      QFileDialog.ShowNewFolderButton = True

      ''Set the current
      If GenStrings.IsValid(SymFol) Then
        ' Opens the dialog at the current folder when one is set.
        QFileDialog.SelectedPath = SymFol
      End If

      ''Show the dialog
      Dim Result As DialogResult = QFileDialog.ShowDialog()

      ''A new path was selected, set and adjust
      If Result = Windows.Forms.DialogResult.OK Then

        ''Force setting
        SymFol = QFileDialog.SelectedPath
        ' Same key that the field initializer reads, so the choice persists to the next session.
        GenRegistry.RegPutValue("C3DTools", ObjKey, "SymFol", SymFol)

        ''Set the status back
        StaLab.Text = SymFol

        ''Enable Download
        WebLod.Enabled = True

        ''Now scan and populate the list box
        FillList()
        If FolLst.Items.Count > 0 Then
          ' After Items.Clear the index is -1, so this always raises SelectedIndexChanged.
          ' FillList has already reset IsInit, so that event fills the grid.
          FolLst.SelectedIndex = 0
          ' Info stays disabled when the root has no subfolders, because no grid rows can be
          ' selected then.
          SymInf.Enabled = True
        End If

      End If

    End Using

  End Sub
  ''' -----------------------------------------------------------------------------------------------------------
  ''' <summary>
  '''   Load the form, derive cell sizes, expand columns
  ''' </summary>
  ''' -----------------------------------------------------------------------------------------------------------
  Private Sub MainForm_Load(sender As Object, e As System.EventArgs) Handles Me.Load

    ''Check theme
    If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) = True Then GenForms.SetDark(Me, AppSupport.AppUseBlu)

    ''Update the text
    If Debugger.IsAttached = False Then Me.Text = "C3DTools " & Me.Text

    ''Default reasonable
    Me.SclFac.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "SclFac", "0.3")

    ''Get the Support Folder
    If GenStrings.IsValid(SymFol) = True Then

      ''Verify the folder
      If Directory.Exists(SymFol) Then

        ''Set the status back
        StaLab.Text = SymFol

        ''Enable Download
        WebLod.Enabled = True

        ''Dump it in the dialog
        FillList()
        If FolLst.Items.Count > 0 Then
          ' Same selection rule as in FolSel_Click. The grid may fill here and again below.
          FolLst.SelectedIndex = 0
          SymInf.Enabled = True
        End If

        ''Now scan and populate the grid
        FillGrid()

      Else

        ''Folder does not exist, BLANK
        StaLab.Text = "Symbol Folder Doesn't Exist!"

      End If

    Else

      ''No directory set, blank out
      StaLab.Text = "Use System Settings to set symbol folder!"

    End If

    ''Initialization done
    IsInit = False

  End Sub
  ''' -----------------------------------------------------------------------------------------------------------
  ''' <summary>
  '''   Scale Changed Event Handler
  ''' </summary>
  ''' -----------------------------------------------------------------------------------------------------------
  Private Sub SclFac_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles SclFac.SelectedIndexChanged

    ''Only if open drawing(s)
    If Application.DocumentManager.Count = 0 Then Exit Sub

    ''Keep the choice for the next session
    GenRegistry.RegPutValue("C3DTools", ObjKey, "SclFac", SclFac.Text)

    ''Now scan and populate the grid
    FillGrid()

  End Sub
  ''' -----------------------------------------------------------------------------------------------------------
  ''' <summary>
  '''   Show help
  ''' </summary>
  ''' -----------------------------------------------------------------------------------------------------------
  Private Sub ShoHlp_Click(sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click

    ''Only if open drawing(s)
    If Application.DocumentManager.Count = 0 Then Exit Sub

    ''Help topic key
    SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)

  End Sub
  ''' -----------------------------------------------------------------------------------------------------------
  ''' <summary>
  '''   Selected Drawing Information
  ''' </summary>
  ''' -----------------------------------------------------------------------------------------------------------
  Private Sub SymInf_Click(sender As System.Object, e As System.EventArgs) Handles SymInf.Click

    ''Only if open drawing(s)
    If Application.DocumentManager.Count = 0 Then Exit Sub

    ''Only if a symbol is selected
    If FilGrd.CurrentCell Is Nothing Then Exit Sub

    ' Tag was set to the full drawing path in FillGrid.
    Dim SrcSym As String = FilGrd.Item(1, FilGrd.CurrentCell.RowIndex).Tag
    MsgBox(SupExtEditor.DwgInformation(SrcSym), MsgBoxStyle.OkOnly, "Drawing Properties")


  End Sub
  ''' -----------------------------------------------------------------------------------------------------------
  ''' <summary>
  '''   Download Samples Symbols
  ''' </summary>
  ''' -----------------------------------------------------------------------------------------------------------
  Private Sub WebLod_Click(sender As Object, e As EventArgs) Handles WebLod.Click

    ''Only if open drawing(s)
    If Application.DocumentManager.Count = 0 Then Exit Sub

    ''Check folder
    If Directory.Exists(SymFol) = False Then
      ' Downloading needs an existing target folder to extract into.
      MsgBox("Select Symbol Folder First", vbExclamation + vbOKOnly, Me.Text)
      Exit Sub
    End If

    ''Confirm the download
    Dim Result As MsgBoxResult = MsgBox("Download Sample Symbol Library?" & vbCrLf & vbCrLf & "The drawing files will be extracted to the target" & vbCrLf & "folders, replacing existing files of the same name!", vbOKCancel, "C3DTools Symbols")
    ' Any answer but OK, including closing the box, cancels.
    If Result <> MsgBoxResult.Ok Then Exit Sub

    ''Sample library location
    Dim WebRep As String = "https://www.symbol-library.example/patches/symbols.zip"
    ' Downloads always land under the user's temp folder with this one name.
    Dim DowPat As String = Path.GetTempPath & "symbols.zip"
    ' The fixed temp name is cleared first, so the Exists check below reflects only this download.
    File.Delete(DowPat)

    ''Capture the time
    Dim T1 = Now

    ''Update Status
    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Downloading Library ... ", False)
    ' Lets the command line repaint before the download, which blocks the UI thread.
    GenSystem.DoEvents()

    ''Download
    Try
      My.Computer.Network.DownloadFile(WebRep, DowPat)
    Catch ex As Exception
      SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Unable To Download Library !!!", True)
      Exit Sub
    End Try

    ''Update Status
    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Downloading Library ... " & (Now.Subtract(T1).TotalSeconds.ToString("0.000 Seconds")), True)
    GenSystem.DoEvents()

    ' Extraction and list refresh happen only when the download produced a file.
    If File.Exists(DowPat) Then

      ''Extract it
      SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Extracting Library ... ", False)
      GenSystem.DoEvents()

      ''unzip it
      GenCompression.DecompressZip(DowPat, SymFol)

      ''delete zip file
      File.Delete(DowPat)

      ''Update Status
      SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Extracting Library ... " & (Now.Subtract(T1).TotalSeconds.ToString("0.000 Seconds")), True)
      ' T1 is not reset after the download, so this time includes it. A 2.5 s download plus a 1.0
      ' s extract reports 3.500 Seconds.
      GenSystem.DoEvents()

      ''Update the library and grid
      FillList()
      If FolLst.Items.Count > 0 Then
        FolLst.SelectedIndex = 0
        SymInf.Enabled = True
      End If

    End If

  End Sub
  ''' -----------------------------------------------------------------------------------------------------------
  ''' <summary>
  '''   Fill the grid, set the size of the cells
  ''' </summary>
  ''' -----------------------------------------------------------------------------------------------------------
  Private Sub FillGrid()

    ''Fill through current
    If IsInit = True Then Exit Sub

    ''Scan the proper folder
    Dim Scale As Single = Single.Parse(SclFac.Text, Globalization.CultureInfo.InvariantCulture)
    Dim SubFld As String = SymFol & "\" & FolLst.Text
    If Directory.Exists(SubFld) = False Then Exit Sub

    ''Get all drawing files
    Dim TgtDwg() As String = IO.Directory.GetFiles(SubFld, "*.dwg")

    ''Show our matches
    FilGrd.SuspendLayout()
    ' Old rows are dropped before the new subfolder's drawings are added.
    FilGrd.Rows.Clear()

    ''List them
    If TgtDwg.Length > 0 Then
      ' Each row's height is its bitmap height times 1.15, so a 60 px preview gets a 69 px row. A
      ' row with no preview keeps the 18 px template height.
      For Each ChkDwg As String In TgtDwg

        ''Try to get the samp file
        Dim NetBmp As Bitmap = SupExtEditor.DwgBitmap(ChkDwg, Scale)

        ''Put them in
        FilGrd.Rows.Add(NetBmp, IO.Path.GetFileNameWithoutExtension(ChkDwg))
        ' The full path goes in the Name cell's Tag. The insert and info handlers read it back
        ' from column 1.
        FilGrd.Item(1, FilGrd.RowCount - 1).Tag = ChkDwg

        ''Set the Row Height To Fit The Bitmap
        If NetBmp IsNot Nothing Then FilGrd.Rows(FilGrd.RowCount - 1).Height = NetBmp.Height * 1.15

      Next
    End If

    ''Redraw
    FilGrd.ResumeLayout()
    ' Runs after ResumeLayout so the AllCells preview column widens to the largest bitmap.
    FilGrd.AutoResizeColumns()

  End Sub
  ''' -----------------------------------------------------------------------------------------------------------
  ''' <summary>
  '''   Fill the folder list
  ''' </summary>
  ''' -----------------------------------------------------------------------------------------------------------
  Private Sub FillList()

    ''Update
    IsInit = True

    ''Clear the list
    FolLst.Items.Clear()

    ''Scan the file folder
    Dim NetFols() As String = Directory.GetDirectories(SymFol, "*.*")

    ''Fill the list
    For Each NetFol As String In NetFols
      ' The +1 skips the separator that follows the root in each returned path. With root C:\Sym,
      ' the entry C:\Sym\Water lists as Water.
      Me.FolLst.Items.Add(NetFol.Substring(SymFol.TrimEnd("\"c).Length + 1))
    Next

    ''Update
    IsInit = False

  End Sub
#End Region


End Class
