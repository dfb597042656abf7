' Lists the paper layouts of the active drawing in a grid, lets the user pick layouts and a pixel
' density, and plots each chosen layout's limits to a raster image with a matching world file.
' Load fills the grid, tags each row with its layout's ObjectId, works out pixel sizes from the
' limits, and copies the plotter configuration files that the plot step names. Changing the
' density recomputes the pixel columns from the stored width and height. Accept walks the checked
' rows in order: it switches the current layout, plots, writes the world file, and then restores
' the original layout. Closing the form saves the format, report and density choices to the
' registry.
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports AcDb = Autodesk.AutoCAD.DatabaseServices
Imports AcGe = Autodesk.AutoCAD.Geometry
Imports AcPl = Autodesk.AutoCAD.PlottingServices
Imports AcWnd = Autodesk.AutoCAD.Windows

Imports DotNetSupp.C3DTools.AppSupport

Imports DotNetSupp

Imports System.IO
Imports System.Text

Public Class ImgPltRasters
    Inherits Form

    ''' <summary>
    ''' Stays True until Load has filled the grid, so the density list handler does not recompute
    ''' pixel sizes while the form is still being set up.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Key under which this form's settings are read and written in the registry, and the topic
    ''' passed to the help call.
    ''' </summary>
    Private ObjKey As String = "ImgPltRas"

#Region "Namespace File Functions ONLY "

    ''' <summary>
    ''' Plots every checked row, in grid order, inside one transaction. For each row the layout is
    ''' made current and its limits become a window. That window is plotted scale-to-fit onto a
    ''' custom raster media of WidPix by HgtPix. The output path is OutFol plus the layout name plus
    ''' the lower-cased format extension. An empty grid only shows a message; otherwise the form
    ''' closes when done.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Accept.Click
        If PrcGrd.Rows.Count > 0 Then
            Using AcTrn As AcDb.Transaction = ActDbs().TransactionManager.StartTransaction()
                Using AcLym As AcDb.LayoutManager = AcDb.LayoutManager.Current
                    ' Remembered so the layout the user had open is restored after the loop
                    ' switches through the selected layouts.
                    Dim CurLyo As String = AcLym.CurrentLayout
                    For RwIdx As Integer = 0 To PrcGrd.RowCount - 1 Step 1
                        If PrcGrd.Item("ChkCol", RwIdx).Value = True Then
                            Dim AcDbj As AcDb.ObjectId = PrcGrd.Rows(RwIdx).Tag
                            Dim AcLyo As AcDb.Layout = AcDbj.GetObject(AcDb.OpenMode.ForRead)
                            ' The layout is made current before plotting and before the
                            ' paper-to-model conversion further down, so both run while this
                            ' layout is active. DoEvents lets the editor process the switch.
                            AcLym.CurrentLayout = AcLyo.LayoutName
                            GenSystem.DoEvents()

                            ' OutFol is joined without a separator, which is why the folder picker
                            ' keeps a trailing backslash; layout Sheet1 with format PNG gives a
                            ' path ending in \Sheet1.png.
                            Dim DocFil As String = String.Concat(OutFol.Text, AcLyo.LayoutName, ".", OutFmt.Text.ToLower)
                            ' Pixel counts are read back as their displayed text so they can be
                            ' spliced into the media name and later divided into the model
                            ' extents.
                            Dim HgtPix As String = PrcGrd.Item("HgtPix", RwIdx).FormattedValue
                            Dim WidPix As String = PrcGrd.Item("WidPix", RwIdx).FormattedValue
                            Dim PltExt2d As AcDb.Extents2d = New AcDb.Extents2d()
                            SupExtExtents2d.AddPoint(PltExt2d, AcLyo.Limits.MinPoint)
                            SupExtExtents2d.AddPoint(PltExt2d, AcLyo.Limits.MaxPoint)
                            Dim AcPlo As New AcPl.PlotInfo() With {.Layout = AcDbj}
                            Dim AcPls As New AcDb.PlotSettings(AcLyo.ModelType)
                            AcPls.CopyFrom(AcLyo)
                            Dim AcPlv As AcDb.PlotSettingsValidator = AcDb.PlotSettingsValidator.Current
                            AcPlv.SetPlotWindowArea(AcPls, PltExt2d)
                            AcPlv.SetPlotType(AcPls, AcDb.PlotType.Window)
                            AcPlv.SetStdScaleType(AcPls, AcDb.StdScaleType.ScaleToFit)
                            ' The media name must match a custom size in the plotter
                            ' configuration; for 6800 by 4400 pixels it reads UserDefinedRaster
                            ' (6800.00 x 4400.00Pixels).
                            Dim ModNam As String = String.Concat("UserDefinedRaster (", WidPix, ".00 x ", HgtPix, ".00Pixels)")
                            ' The configuration file name is built from the format text, so PNG
                            ' selects the PlotToPNG .pc3 that Load copies into the plotters
                            ' folder.
                            AcPlv.SetPlotConfigurationName(AcPls, String.Concat("TorneTix PlotTo", OutFmt.Text, ".pc3"), ModNam)
                            AcPlv.SetPlotRotation(AcPls, AcDb.PlotRotation.Degrees000)
                            AcPlo.OverrideSettings = AcPls
                            ' The PlotInfo with its override settings is validated before it is
                            ' handed to the plot engine.
                            Dim AcPiv As New AcPl.PlotInfoValidator() With {.MediaMatchingPolicy = AcPl.MatchingPolicy.MatchEnabled}
                            AcPiv.Validate(AcPlo)
                            ' Only one plot can run at a time. If one is already active, this row
                            ' is skipped with a command-line message and its result cell is left
                            ' untouched.
                            If AcPl.PlotFactory.ProcessPlotState = AcPl.ProcessPlotState.NotPlotting Then
                                Using AcPne As AcPl.PlotEngine = AcPl.PlotFactory.CreatePublishEngine()
                                    Using AcPrg As New AcPl.PlotProgressDialog(False, 1, True)
                                        AcPrg.PlotMsgString(AcPl.PlotMessageIndex.DialogTitle) = "Custom Preview Progress"
                                        AcPrg.PlotMsgString(AcPl.PlotMessageIndex.CancelJobButtonMessage) = "Cancel Job"
                                        AcPrg.PlotMsgString(AcPl.PlotMessageIndex.CancelSheetButtonMessage) = "Cancel Sheet"
                                        AcPrg.PlotMsgString(AcPl.PlotMessageIndex.SheetSetProgressCaption) = "Sheet Set Progress"
                                        AcPrg.PlotMsgString(AcPl.PlotMessageIndex.SheetProgressCaption) = "Sheet Progress"
                                        AcPrg.LowerPlotProgressRange = 0
                                        AcPrg.UpperPlotProgressRange = 100
                                        AcPrg.PlotProgressPos = 0
                                        ' The engine calls follow the fixed nesting of plot,
                                        ' document, page and graphics generation, and the progress
                                        ' dialog is told about each matching stage. The document
                                        ' is plotted to file at DocFil as a single copy.
                                        AcPrg.OnBeginPlot()
                                        AcPrg.IsVisible = True
                                        AcPne.BeginPlot(AcPrg, Nothing)
                                        AcPne.BeginDocument(AcPlo, ActDoc.Name, Nothing, 1, True, DocFil)
                                        AcPrg.OnBeginSheet()
                                        AcPrg.LowerSheetProgressRange = 0
                                        AcPrg.UpperSheetProgressRange = 100
                                        AcPrg.SheetProgressPos = 0
                                        Dim AcPpi As New AcPl.PlotPageInfo()
                                        AcPne.BeginPage(AcPpi, AcPlo, True, Nothing)
                                        AcPne.BeginGenerateGraphics(Nothing)
                                        AcPne.EndGenerateGraphics(Nothing)
                                        AcPne.EndPage(Nothing)
                                        AcPrg.SheetProgressPos = 100
                                        AcPrg.OnEndSheet()
                                        AcPne.EndDocument(Nothing)
                                        AcPrg.PlotProgressPos = 100
                                        AcPrg.OnEndPlot()
                                        AcPne.EndPlot(Nothing)
                                    End Using
                                End Using
                                PrcGrd.Item("ResCol", RwIdx).Value = "Plot File Complete"

                                'write the world file data
                                Dim PntMin As AcGe.Point3d = SupExtEditor.TransPaperToModel(ActEdt, SupExtPoint2d.To3D(PltExt2d.MinPoint))
                                Dim PntMax As AcGe.Point3d = SupExtEditor.TransPaperToModel(ActEdt, SupExtPoint2d.To3D(PltExt2d.MaxPoint))
                                Dim MdlWid As Double = PntMax.X - PntMin.X
                                Dim MdlHgt As Double = PntMax.Y - PntMin.Y
                                ' Size of one pixel in model units; a model width of 3400 over
                                ' 6800 pixels gives 0.5 per pixel.
                                Dim PrtWid As Double = MdlWid / WidPix
                                Dim PrtHgt As Double = MdlHgt / HgtPix
                                ' A world file locates the centre of the upper-left pixel, hence
                                ' half a pixel in from the left edge and down from the top. With a
                                ' 0.5 pixel, a minimum X of 1000 gives 1000.25.
                                Dim NewMnx As Double = PntMin.X + (PrtWid * 0.5)
                                Dim NewMxy As Double = PntMax.Y - (PrtHgt * 0.5)
                                Dim FilExt = String.Concat(".", OutFmt.Text.ToLower())
                                ' The world file extension takes the first and last letters of a
                                ' three-letter format and then appends w: .png becomes .pg, then
                                ' .pgw.
                                Dim NewExt = String.Concat(FilExt.Substring(0, 2), FilExt.Substring(3, 1))
                                ' The image extension is stripped from DocFil before the world
                                ' extension is added, so Sheet1.png pairs with Sheet1.pgw.
                                Dim WldFil As String = String.Concat(DocFil.Replace(FilExt, ""), NewExt.ToLower(), "w")
                                Using StrWtr As StreamWriter = New StreamWriter(WldFil, False, Encoding.Default)
                                    ' Six lines in world file order: pixel width, two rotation
                                    ' terms kept at zero, negative pixel height because image rows
                                    ' run downward, then the X and Y of the upper-left pixel
                                    ' centre. Each value has 16 decimals.
                                    StrWtr.WriteLine(PrtWid.ToString("F16"))
                                    StrWtr.WriteLine(0.0.ToString("F16"))
                                    StrWtr.WriteLine(0.0.ToString("F16"))
                                    StrWtr.WriteLine("-" + PrtHgt.ToString("F16"))
                                    StrWtr.WriteLine(NewMnx.ToString("F16"))
                                    StrWtr.WriteLine(NewMxy.ToString("F16"))
                                    StrWtr.Close()
                                End Using
                            Else
                                ActEdt.WriteMessage(vbLf + "Another plot is in progress.")
                            End If
                        End If
                    Next
                    ' Restores the layout that was current before processing.
                    AcLym.CurrentLayout = CurLyo
                End Using
                AcTrn.Commit()
            End Using
            ' When the report option is on, the grid with its result column is shown in a browser
            ' before the form closes.
            If OutRep.Checked Then SupExtDataGrid.SendToBrowser(PrcGrd)
            Me.Close()
        Else
            MsgBox("Nothing to Process", vbOKOnly + vbExclamation, Me.Text)
        End If
    End Sub
    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Saves the three user choices under ObjKey so Load restores them next time, whichever way the
    ''' form is closed.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        RegPutValue("C3DTools", ObjKey, "OutFmt", OutFmt.Text)
        RegPutValue("C3DTools", ObjKey, "OutRep", OutRep.Checked)
        RegPutValue("C3DTools", ObjKey, "PpiLst", PPiLst.Text)
    End Sub
    ''' <summary>
    ''' Escape closes the form; Load sets KeyPreview so the form sees the key before the focused
    ''' control does.
    ''' </summary>
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Restores saved choices with defaults of PNG, report on and 200, and sets the output folder
    ''' to the drawing's folder. It then adds one checked row per layout except Model.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text
        'load the listing form preferences from the registry
        OutFmt.Text = RegGetValue("C3DTools", ObjKey, "OutFmt", "PNG")
        OutRep.Checked = CBool(RegGetValue("C3DTools", ObjKey, "OutRep", True))
        PPiLst.Text = RegGetValue("C3DTools", ObjKey, "PpiLst", "200")

        OutFol.Text = DwgPath(ActEdt)
        PrcGrd.SuspendLayout()
        Using AcTrn As AcDb.Transaction = ActDbs.TransactionManager.StartTransaction()
            Dim LyoDic As Dictionary(Of String, AcDb.ObjectId) = LayoutDictionary(ActDbs)
            For Each KvpLyo As KeyValuePair(Of String, AcDb.ObjectId) In LyoDic
                Dim AcLyo As AcDb.Layout = KvpLyo.Value.GetObject(AcDb.OpenMode.ForRead)
                ' Model space is excluded by a case-insensitive name test; every other layout gets
                ' a row.
                If Not AcLyo.LayoutName.ToUpper.Equals("MODEL") Then
                    Dim PltExt2d As AcDb.Extents2d = New AcDb.Extents2d()
                    SupExtExtents2d.AddPoint(PltExt2d, AcLyo.Limits.MinPoint)
                    SupExtExtents2d.AddPoint(PltExt2d, AcLyo.Limits.MaxPoint)
                    Dim RwIdx As Integer = PrcGrd.Rows.Add()
                    PrcGrd.Item("ChkCol", RwIdx).Value = True
                    PrcGrd.Item("LyoCol", RwIdx).Value = KvpLyo.Key
                    ' Paper width and height are kept in their own columns so a density change can
                    ' recompute pixels without reopening layouts.
                    PrcGrd.Item("HgtCol", RwIdx).Value = SupExtExtents2d.Height(PltExt2d)
                    PrcGrd.Item("WidCol", RwIdx).Value = SupExtExtents2d.Width(PltExt2d)
                    ' Pixel size is the limit extent times the density; limits of 34 by 22 at 200
                    ' give 6800 by 4400.
                    PrcGrd.Item("HgtPix", RwIdx).Value = (SupExtExtents2d.Height(PltExt2d) * GenStrings.ToInteger(PPiLst.Text))
                    PrcGrd.Item("WidPix", RwIdx).Value = (SupExtExtents2d.Width(PltExt2d) * GenStrings.ToInteger(PPiLst.Text))
                    ' The row's Tag carries the layout ObjectId that Accept opens to plot.
                    PrcGrd.Rows(RwIdx).Tag = KvpLyo.Value
                End If
            Next
            AcTrn.Commit()
        End Using
        ' Sorted ascending on the layout name column.
        SupExtDataGrid.Sort(PrcGrd, 1, "A")
        PrcGrd.ResumeLayout()
        KeyPreview = True
        ' From here on, density changes update the pixel columns.
        IsInit = False

        Dim StrTim As DateTime = Now()
        EchoString(ActEdt, "DS> Copying PC3/PMP Files to RoamableRootPrefix Folder ... ", False)
        GenSystem.DoEvents()
        ' The plotter configuration and its media file are written from embedded resources into
        ' the roamable root Plotters folders, overwriting any existing copies, so the .pc3 named
        ' at plot time can be found.
        Dim RmbRot As String = AcApp.GetSystemVariable("ROAMABLEROOTPREFIX")
        File.WriteAllBytes(RmbRot + "Plotters\TorneTix PlotToPNG.pc3", My.Resources.TorneTix_PlotToPNG_pc3)
        File.WriteAllBytes(RmbRot + "Plotters\PMP Files\TorneTix PlotToPNG.pmp", My.Resources.TorneTix_PlotToPNG_pmp)
        EchoString(ActEdt, "DS> Copying PC3/PMP Files to RoamableRootPrefix Folder ... " + Now().Subtract(StrTim).TotalSeconds.ToString("0.0000 Seconds"), True)
        GenSystem.DoEvents()
        If Debugger.IsAttached Then OutFol.Text = "D:\TEMP\"
    End Sub
    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        ' Clears the current cell so no row appears selected when the form opens.
        PrcGrd.CurrentCell = Nothing
    End Sub
    ''' <summary>
    ''' Recomputes pixel sizes for every row from the stored paper width and height; does nothing
    ''' while Load is running.
    ''' </summary>
    Private Sub PPiLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles PPiLst.SelectedIndexChanged
        If IsInit = False Then
            For RwIdx As Integer = 0 To PrcGrd.RowCount - 1 Step 1
                PrcGrd.Item("HgtPix", RwIdx).Value = (PrcGrd.Item("HgtCol", RwIdx).Value * GenStrings.ToInteger(PPiLst.Text))
                PrcGrd.Item("WidPix", RwIdx).Value = (PrcGrd.Item("WidCol", RwIdx).Value * GenStrings.ToInteger(PPiLst.Text))
            Next
        End If
    End Sub
    ''' <summary>
    ''' Checkbox edits are committed at once, so the cell value changes on the click itself rather
    ''' than when focus leaves the cell.
    ''' </summary>
    Private Sub PrcGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles PrcGrd.CurrentCellDirtyStateChanged
        If PrcGrd.IsCurrentCellDirty AndAlso PrcGrd.Columns(PrcGrd.CurrentCell.ColumnIndex).CellType.Equals(GetType(DataGridViewCheckBoxCell)) Then
            PrcGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
    Private Sub SelAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SelAll.Click
        For RwIdx As Integer = 0 To PrcGrd.RowCount - 1 Step 1
            PrcGrd.Item("ChkCol", RwIdx).Value = True
        Next
    End Sub
    ''' <summary>
    ''' The trailing backslash is needed because Accept appends the layout name straight onto this
    ''' text.
    ''' </summary>
    Private Sub SelFol_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SelFol.Click
        Using Fbd As Windows.Forms.FolderBrowserDialog = New FolderBrowserDialog()
            Fbd.Description = "Select Folder"
            Fbd.ShowNewFolderButton = False
            Fbd.SelectedPath = OutFol.Text
            If Fbd.ShowDialog() = DialogResult.OK Then
                OutFol.Text = Fbd.SelectedPath
                If Not OutFol.Text.EndsWith("\") Then OutFol.Text &= "\"
            End If
        End Using
    End Sub
    Private Sub SelNon_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SelNon.Click
        For RwIdx As Integer = 0 To PrcGrd.RowCount - 1 Step 1
            PrcGrd.Item("ChkCol", RwIdx).Value = False
        Next
    End Sub
    ''' <summary>
    ''' The toolbar buttons pass the grid to shared export helpers for the clipboard, Excel, a
    ''' browser, a file, a drawing table and Word.
    ''' </summary>
    Private Sub TbrCpy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrCpy.Click
        SupExtDataGrid.SendToClipboard(PrcGrd)
    End Sub
    Private Sub TbrExl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrExl.Click
        SupExtDataGrid.SendToExcel(PrcGrd, True)
    End Sub
    Private Sub TbrPrt_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrBro.Click
        SupExtDataGrid.SendToBrowser(PrcGrd)
    End Sub
    Private Sub TbrSav_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrSav.Click
        SendToFile(PrcGrd)
    End Sub
    Private Sub TbrTbl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrTbl.Click
        SendToTable(PrcGrd)
    End Sub
    Private Sub TbrWrd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(PrcGrd, True)
    End Sub

#End Region

End Class
