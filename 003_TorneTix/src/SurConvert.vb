' Converts surface model files between a grid format, a triangulation format and a comma-separated
' point list, either one file at a time or as a batch listed in a grid control. Accept_Click
' checks the active tab. A single conversion uses the SrcFmt and TarFmt fields, which the
' radio-button handlers set. A batch works out each file's kind from its extension through
' SurImpType and SurExpType. Grid sources load into a GridSurface and triangulation sources into a
' TinSurface; ConvertGrid or ApplyTriangulation turns one into the other before the save, which
' receives GrdOpt or TinOpt. The output folder is kept in the registry between sessions.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports DotNetSupp
Imports System.IO
Public Class SurConvert
    ''' <summary>
    ''' Set only in TarSel_Click and the batch path, from the chosen filter text and only when the
    ''' target extension is .grd; otherwise it keeps its last value.
    ''' </summary>
    Private GrdOpt As Integer 'Specifies grid file save option
    Private TinOpt As Integer 'Specifies triangle file save option
    ''' <summary>
    ''' Changed by the source radio buttons and used to pick the open-dialog filter; the batch path
    ''' declares a local of the same name that hides this field.
    ''' </summary>
    Private SrcFmt As String = "GRD" 'Specifies source file format (GRD=Grid File; TIN=Triangulation File)
    ''' <summary>
    ''' Set by the target radio handlers and reset to GRD or TIN whenever the source kind changes;
    ''' also picks the save-dialog filter.
    ''' </summary>
    Private TarFmt As String = "GRD" 'Specifies target file format (GRD=Grid File; TIN=Triangulation File; CSV=Point File)
    Private GrdHed As GridSupport.GridHeader
    Private GrdDat(,) As Double
    Private TinHed As TinSupport.OldHeader
    Private TinLnk() As TinSupport.TinTriangle
    Private TinEdg() As TinSupport.TinEdge
    Private TinPts() As Point3d
    ''' <summary>
    ''' Used both as the registry value group for saved settings and as the help topic key.
    ''' </summary>
    Private ObjKey As String = "SurFilCvt" 'Specifies object name for environment variables

    ''' <summary>
    ''' The cell size is parsed up front but only matters when a triangulation becomes a grid.
    ''' Either path closes the form when it finishes, while a failed check shows a message and
    ''' leaves the form open for correction.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        Dim SurSiz As Double = GenStrings.ToDouble(TarSiz.Text) 'Specifies grid cell size
        ' The selected tab's name decides between the single-file and batch conversions.
        Select Case TabCon.SelectedTab.Name
            Case "CnvSng"
                If GenStrings.IsValid(SrcFil.Text) = True Then
                    If GenStrings.IsValid(TarFil.Text) = True Then
                        Select Case SrcFmt
                            Case "GRD"
                                StaLbl.Text = "Reading the specified grid file into memory."
                                ' DoEvents lets the status label repaint before the load blocks
                                ' the UI thread.
                                GenSystem.DoEvents()
                                Dim SurGrd As New SurfaceModel.GridSurface
                                SurGrd.LoadFile(SrcFil.Text)
                                Select Case TarFmt
                                    Case "GRD"
                                        StaLbl.Text = "Writing the data to the export file."
                                        GenSystem.DoEvents()
                                        SurGrd.SaveFile(TarFil.Text, GrdOpt)
                                    Case "TIN"
                                        StaLbl.Text = "Converting the grid to a triangulation."
                                        GenSystem.DoEvents()
                                        Dim MyTin As New SurfaceModel.TinSurface
                                        ' Builds the triangulation from the already loaded grid,
                                        ' so the grid must be loaded first.
                                        MyTin.ConvertGrid(SurGrd)
                                        StaLbl.Text = "Writing the data to the export file."
                                        GenSystem.DoEvents()
                                        MyTin.SaveFile(TarFil.Text, TinOpt)
                                        MyTin = Nothing
                                    Case "CSV"
                                        StaLbl.Text = "Extracting grid points to export file."
                                        GenSystem.DoEvents()
                                        ' The grid's points are collected as 3D points and written
                                        ' out by SupExtPoint3d.Save.
                                        Dim GrdPts As List(Of Point3d) = SurGrd.GetPoints
                                        SupExtPoint3d.Save(GrdPts, TarFil.Text)
                                        GrdPts.Clear()
                                End Select
                                SurGrd = Nothing
                                Me.Close()
                            Case "TIN"
                                StaLbl.Text = "Reading the specified triangulation file into memory."
                                GenSystem.DoEvents()
                                Dim MyTin As New SurfaceModel.TinSurface
                                MyTin.LoadFile(SrcFil.Text)
                                Select Case TarFmt
                                    Case "GRD"
                                        StaLbl.Text = "Converting the triangulation to grid."
                                        GenSystem.DoEvents()
                                        ' The new grid spans the triangulation's extents at SurSiz
                                        ' spacing, with a key from GenDateTime.DateTimeKey as its
                                        ' first argument; ApplyTriangulation then applies MyTin to
                                        ' it before the save.
                                        Dim SurGrd As New SurfaceModel.GridSurface(GenDateTime.DateTimeKey(Nothing), MyTin.Extents, SurSiz)
                                        SurGrd.ApplyTriangulation(MyTin)
                                        StaLbl.Text = "Writing the data to the export file."
                                        GenSystem.DoEvents()
                                        SurGrd.SaveFile(TarFil.Text, GrdOpt)
                                    Case "TIN"
                                        StaLbl.Text = "Writing the data to the export file."
                                        GenSystem.DoEvents()
                                        MyTin.SaveFile(TarFil.Text, TinOpt)
                                    Case "CSV"
                                        StaLbl.Text = "Writing the data to the export file."
                                        GenSystem.DoEvents()
                                        MyTin.SaveFile(TarFil.Text, TinOpt)
                                End Select
                                MyTin = Nothing
                                Me.Close()
                        End Select
                    Else
                        MsgBox("Target File Not Specified", MsgBoxStyle.Exclamation, Me.Text)
                    End If
                Else
                    MsgBox("Source File Not Specified", MsgBoxStyle.Exclamation, Me.Text)
                End If
            Case "CnvMul"
                ' A batch needs both a chosen output format and at least one listed file.
                If ExpFmt.Text.Length > 0 Then
                    If MulGrd.RowCount > 0 Then
                        Dim SrcPth As String = ""
                        ' Takes the four characters before the closing parenthesis of the format
                        ' text, for example "Comma Separated Values X,Y,Z (*.csv)" gives ".csv",
                        ' so the entry must end in a four-character extension followed by ")".
                        Dim OutFmt As String = ExpFmt.Text.Substring(ExpFmt.Text.Length - 5, 4).ToLower
                        ' With ".csv" the length is not three, so SurExpType takes the extension
                        ' of ".csv", uppercases it to "CSV" and returns "PNT".
                        Dim TarTyp As String = SurExpType(OutFmt)
                        ' The grid save option is taken from the format text only for .grd
                        ' outputs.
                        If TarTyp = "GRD" AndAlso OutFmt = ".grd" Then GrdOpt = GridSupport.GrdOutputOption(ExpFmt.Text)
                        For Xnt As Integer = 0 To MulGrd.Rows.Count - 1
                            ' Scrolling to and selecting the current row shows which file is being
                            ' processed.
                            MulGrd.FirstDisplayedScrollingRowIndex = Xnt
                            MulGrd.Rows(Xnt).Selected = True
                            ' Column 1 holds the folder with a trailing backslash and column 0 the
                            ' file name, as MulAdd stores them, so joining them gives the full
                            ' source path.
                            SrcPth = MulGrd.Item(1, Xnt).Value & MulGrd.Item(0, Xnt).Value
                            ' The target keeps the source file name with its extension replaced,
                            ' in the output folder when one is chosen, else beside the source.
                            Dim TarPth As String = System.IO.Path.ChangeExtension(SrcPth, OutFmt)
                            If OutFol.Text.Length > 0 Then TarPth = System.IO.Path.Combine(OutFol.Text, System.IO.Path.GetFileName(TarPth))
                            ' For example "hill.grd" gives "GRD", which SurImpType, seeing three
                            ' characters, only uppercases before matching it against the filters.
                            Dim InpFmt As String = System.IO.Path.GetExtension(SrcPth).Replace(".", "").ToUpper
                            ' A source not classed as GRD or TIN matches no case below and is
                            ' passed over without any message.
                            Dim SrcFmt As String = SurImpType(InpFmt)
                            Select Case SrcFmt
                                Case "GRD"
                                    Dim SurGrd As New SurfaceModel.GridSurface
                                    SurGrd.LoadFile(SrcPth)
                                    Select Case TarTyp
                                        Case "GRD"
                                            SurGrd.SaveFile(TarPth, GrdOpt)
                                        Case "TIN"
                                            Dim MyTin As New SurfaceModel.TinSurface
                                            MyTin.ConvertGrid(SurGrd)
                                            MyTin.SaveFile(TarPth, TinOpt)
                                            MyTin = Nothing
                                        Case "PNT"
                                            Dim GrdPts As List(Of Point3d) = SurGrd.GetPoints
                                            SupExtPoint3d.Save(GrdPts, TarPth)
                                            GrdPts.Clear()
                                    End Select
                                    SurGrd = Nothing
                                Case "TIN"
                                    Dim MyTin As New SurfaceModel.TinSurface
                                    MyTin.LoadFile(SrcPth)
                                    Select Case TarTyp
                                        Case "GRD"
                                            ' Each triangulation in the batch gets its own grid
                                            ' over its own extents, all at the same SurSiz cell
                                            ' size.
                                            Dim SurGrd As New SurfaceModel.GridSurface(GenDateTime.DateTimeKey(Nothing), MyTin.Extents, SurSiz)
                                            SurGrd.ApplyTriangulation(MyTin)
                                            SurGrd.SaveFile(TarPth, GrdOpt)
                                        Case "TIN", "PNT"
                                            MyTin.SaveFile(TarPth, TinOpt)
                                    End Select
                                    MyTin = Nothing
                            End Select
                            ' The percentage is taken before the file counts as done, so four
                            ' files show 0, 25, 50 and 75 percent.
                            SupExtEditor.SetStatus(SupExtEditor.ActEdt, Format((Xnt / MulGrd.Rows.Count) * 100, "") & "%") 'Display completion percentage in Editor status-bar
                            GenSystem.DoEvents()
                        Next
                        ' Clearing the status text once the loop ends stops the last percentage
                        ' from staying in the editor's status bar.
                        SupExtEditor.SetStatus(SupExtEditor.ActEdt, "") 'Clear the application status text
                        GenSystem.DoEvents()
                        Me.Close()
                    Else
                        MsgBox("No Files Selected", MsgBoxStyle.Exclamation, Me.Text)
                    End If
                Else
                    MsgBox("No Output Format Specified", MsgBoxStyle.Exclamation, Me.Text)
                End If
        End Select
    End Sub
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Runs on every close, whether from Accept, Cancel or the window, so the output folder is
    ''' saved and restored on the next load.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Save environment variables or unmanaged objects
        GenRegistry.RegPutValue("C3DTools", ObjKey, "OutFol", OutFol.Text)
    End Sub
    ''' <summary>
    ''' Applies the dark theme when the editor uses one, prefixes the title when no debugger is
    ''' attached, restores the output folder and fills the batch format list. Under a debugger it
    ''' also presets a triangulation-to-triangulation conversion.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) = True Then GenForms.SetDark(Me, AppSupport.AppUseBlu)
        If Debugger.IsAttached = False Then Me.Text = "C3DTools " & Me.Text
        OutFol.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "OutFol", "") 'Restore environment variables or reset...
        If Debugger.IsAttached = True Then
            SrcFil.Text = "E:\MapData\Surfaces\ADF Files\hill_tin\tdenv.adf"
            SrcTin.Checked = True
            SrcFmt = "TIN"
            TarFil.Text = "D:\Temp\Trash.mst"
            TarTin.Checked = True
            TarFmt = "TIN"
        End If
        ' Fills the format list only after the saved settings are restored, so its CSV default is
        ' what the batch starts with.
        MulFillOpts()
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
    Private Sub SrcGrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SrcGrd.Click
        SrcFmt = "GRD"
    End Sub
    ''' <summary>
    ''' The dialog filter follows the current source kind; ExtFilters joins the supported filters
    ''' into one filter string.
    ''' </summary>
    Private Sub SrcSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SrcSel.Click
        Dim MyDlg As New OpenFileDialog
        Select Case SrcFmt
            Case "GRD"
                MyDlg.Filter = GenSystem.ExtFilters(GridSupport.GrdImportFilters) 'Returns concatenated list of supported files
            Case "TIN"
                MyDlg.Filter = GenSystem.ExtFilters(TinSupport.TinImportFilters)
        End Select
        MyDlg.Title = "Open Source File" 'Specifies title for dialog window
        If MyDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then SrcFil.Text = MyDlg.FileName
    End Sub
    Private Sub SrcTin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SrcTin.Click
        SrcFmt = "TIN"
    End Sub
    Private Sub TarGrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TarGrd.Click
        TarFmt = "GRD"
    End Sub
    Private Sub TarCsv_CheckedChanged(sender As Object, e As EventArgs) Handles TarCsv.CheckedChanged
        TarFmt = "CSV"
    End Sub
    ''' <summary>
    ''' Mirrors the source choice onto the target buttons and resets TarFmt, so switching the source
    ''' makes the target the same kind and drops an earlier CSV choice. Both buttons raise
    ''' CheckedChanged on a switch, so this runs twice and ends in the same state.
    ''' </summary>
    Private Sub SourceTypeChanged(sender As Object, e As EventArgs) Handles SrcGrd.CheckedChanged, SrcTin.CheckedChanged
        TarGrd.Checked = SrcGrd.Checked
        TarTin.Checked = SrcTin.Checked
        TarFmt = IIf(TarGrd.Checked = True, "GRD", "TIN")
    End Sub
    ''' <summary>
    ''' OverwritePrompt is off, so an existing file can be chosen as the target without
    ''' confirmation.
    ''' </summary>
    Private Sub TarSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TarSel.Click
        Dim MyDlg As New SaveFileDialog
        Select Case TarFmt
            Case "GRD"
                MyDlg.Filter = GenSystem.ExtFilters(GridSupport.GrdExportFilters) 'Returns concatenated list of supported files
            Case "TIN"
                MyDlg.Filter = GenSystem.ExtFilters(TinSupport.TinExportFilters)
            Case "CSV"
                MyDlg.Filter = "Comma Separated Values File (*.csv)|*.csv"
        End Select
        MyDlg.Title = "Specify Target File" 'Specifies title for dialog window
        MyDlg.OverwritePrompt = False
        If MyDlg.ShowDialog() = DialogResult.OK Then
            TarFil.Text = MyDlg.FileName
            If TarFmt = "GRD" Then
                If System.IO.Path.GetExtension(TarFil.Text).ToUpper = ".GRD" Then
                    ' The text of the chosen filter decides the grid save option; other grid
                    ' extensions leave GrdOpt unchanged.
                    Dim FilTyp As String = GenForms.FilterString(MyDlg)
                    GrdOpt = GridSupport.GrdOutputOption(FilTyp)
                End If
            End If
        End If
    End Sub
    Private Sub TarTin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TarTin.Click
        TarFmt = "TIN"
    End Sub

    ''' <summary>
    ''' Grid and triangulation export filters and the CSV entry are combined and then sorted. The
    ''' CSV entry is the default, and its "(*.csv)" ending is the form Accept_Click relies on.
    ''' </summary>
    Private Sub MulFillOpts()
        Dim CsvFmt As String = "Comma Separated Values X,Y,Z (*.csv)"
        ExpFmt.Items.AddRange(GridSupport.GrdExportFilters.ToArray)
        ExpFmt.Items.AddRange(TinSupport.TinExportFilters.ToArray)
        ExpFmt.Items.Add(CsvFmt)
        ExpFmt.Sorted = True
        ExpFmt.Text = CsvFmt
    End Sub
    ''' <summary>
    ''' Each chosen file becomes one row, name in column 0 and folder with a trailing backslash in
    ''' column 1; rows are added without checking for duplicates, so a file picked twice is
    ''' converted twice.
    ''' </summary>
    Private Sub MulAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MulAdd.Click
        Dim MyDlg As New OpenFileDialog()
        MyDlg.Title = "Select Data Files"
        MyDlg.Filter = GenSystem.ExtFilters(ComSurFileIO.SurImpFmtList)
        MyDlg.Multiselect = True
        If MyDlg.ShowDialog() = DialogResult.OK Then
            Dim FilPth As String
            Dim FilPth2 As String
            For Xnt As Integer = 0 To MyDlg.FileNames.Length - 1
                FilPth = System.IO.Path.GetDirectoryName(MyDlg.FileNames(Xnt)) & "\" 'Path Value
                FilPth2 = System.IO.Path.GetFileName(MyDlg.FileNames(Xnt))   'File Name Value
                MulGrd.Rows.Add(FilPth2, FilPth)
            Next
        End If
    End Sub
    Private Sub MulClr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MulClr.Click
        MulGrd.Rows.Clear()
    End Sub
    ''' <summary>
    ''' The browser starts at the current output folder when one is set, and offers no button to
    ''' create a new folder.
    ''' </summary>
    Private Sub MulSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MulSel.Click
        Dim DirDia As New FolderBrowserDialog()
        DirDia.Description = "Select Folder"
        DirDia.ShowNewFolderButton = False
        If OutFol.Text.Length > 0 Then DirDia.SelectedPath = OutFol.Text
        Dim DirRes As DialogResult = DirDia.ShowDialog
        If DirRes = Windows.Forms.DialogResult.OK Then
            OutFol.Text = DirDia.SelectedPath
        End If
    End Sub
    ''' <summary>
    ''' Classifies an export target. A three-character string is taken as the extension itself;
    ''' anything else is reduced to the extension of a path. "CSV" maps to "PNT", then grid export
    ''' filters are searched before triangulation ones, so an extension in both counts as grid.
    ''' InStrRev is nonzero when "*." plus the extension appears anywhere in a filter's text; no
    ''' match returns an empty string.
    ''' </summary>
    Private Function SurExpType(ByVal ChkStr As String) As String 'File extension or file name with extension
        SurExpType = ""
        If ChkStr.Length = 3 Then
            'File type extension
            ChkStr = ChkStr.ToUpper
        Else
            'Path or file name with extension
            ChkStr = System.IO.Path.GetExtension(ChkStr).Replace(".", "").ToUpper
        End If
        If ChkStr = "CSV" Then
            SurExpType = "PNT"
        Else
            ' Grid file types
            For Each STyp As String In GridSupport.GrdExportFilters
                If InStrRev(STyp.ToUpper, "*." & ChkStr) <> 0 Then
                    SurExpType = "GRD"
                    Exit For
                End If
            Next
            ' Triangle file types
            If SurExpType = "" Then
                For Each STyp As String In TinSupport.TinExportFilters
                    If InStrRev(STyp.ToUpper, "*." & ChkStr) <> 0 Then
                        SurExpType = "TIN"
                        Exit For
                    End If
                Next
            End If
        End If
    End Function
    ''' <summary>
    ''' Same classification as SurExpType but against the import filters, used to decide how each
    ''' batch source file is loaded; an unknown extension returns an empty string.
    ''' </summary>
    Private Function SurImpType(ByVal ChkStr As String) As String 'File extension or file path with extension
        SurImpType = ""
        If ChkStr.Length = 3 Then
            'File type extension
            ChkStr = ChkStr.ToUpper
        Else
            'Path or file name with extension
            ChkStr = System.IO.Path.GetExtension(ChkStr).Replace(".", "").ToUpper
        End If
        If ChkStr = "CSV" Then
            SurImpType = "PNT"
        Else
            ' Grid file types
            For Each STyp As String In GridSupport.GrdImportFilters
                If InStrRev(STyp.ToUpper, "*." & ChkStr) <> 0 Then
                    SurImpType = "GRD"
                    Exit For
                End If
            Next
            ' Triangle file types
            If SurImpType = "" Then
                For Each STyp As String In TinSupport.TinImportFilters
                    If InStrRev(STyp.ToUpper, "*." & ChkStr) <> 0 Then
                        SurImpType = "TIN"
                        Exit For
                    End If
                Next
            End If
        End If
    End Function
End Class
