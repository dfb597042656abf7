' Runs a dialog that imports map files into the model space of the active drawing. The user fills
' a grid with one row per file: name, target layer, coordinate system and folder. The user may set
' a coordinate system on selected rows and may give rectangular limits, typed or picked on screen.
' On accept, each file is read by MapFile, and its entities go onto the row's layer, filtered by
' the limits if they are applied and reprojected into the drawing's system when the two systems
' differ. Named points become survey points. One transaction covers the whole accept and is
' committed at the end, and two toolbar settings persist in the registry.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Public Class MapImport

    ''' <summary>
    ''' Registry subkey for this dialog's settings, also passed to ShowHelp as the help topic.
    ''' </summary>
    Private ObjKey As String = "MapFilImp"

    ''' <summary>
    ''' Imports every grid row in order inside one transaction. The form closes only after the
    ''' commit; an empty grid only shows a message.
    ''' </summary>
    Private Sub Accept_Click(sender As System.Object, e As System.EventArgs) Handles Accept.Click

        ' Union of the extents imported from all rows, in drawing coordinates; the zoom at the end
        ' uses it.
        Dim PrcExt As New Extents3d()
        ' Stays empty unless limits are applied.
        Dim LimExt As New Extents3d()

        If PrcGrd.RowCount > 0 Then

            If LimApp.Checked = True Then
                ' Text boxes are parsed to Double. LimLlx and LimUrx are easting
                ' (X), and LimLly and LimUry are northing (Y). Text that is not a number stops
                ' the import with a message.
                Dim LlxVal, LlyVal, UrxVal, UryVal As Double
                If Not (Double.TryParse(LimLlx.Text, LlxVal) AndAlso Double.TryParse(LimLly.Text, LlyVal) AndAlso Double.TryParse(LimUrx.Text, UrxVal) AndAlso Double.TryParse(LimUry.Text, UryVal)) Then
                    MsgBox("Limits Must Be Numbers!", MsgBoxStyle.Exclamation, Me.Text)
                    Exit Sub
                End If
                Dim UslLll As New Point3d(LlxVal, LlyVal, 0)
                Dim UslUrr As New Point3d(UrxVal, UryVal, 0)
                LimExt = New Extents3d(UslLll, UslUrr)
            End If

            Dim ActDbs As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

            Using ActTrx As Transaction = ActDbs.TransactionManager.StartTransaction

                Using ActBtr As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

                    Dim CrdDwg As String = ""
                    ' TbrSys is disabled at load when the drawing has no coordinate system, so
                    ' CrdDwg stays empty and every reprojection step below is skipped.
                    If TbrSys.Enabled = True Then
                        CrdDwg = Project.DwgCodeGet()
                    End If

                    For Inx = 0 To PrcGrd.RowCount - 1
                        StaLbl.Text = "Processing: " & PrcGrd.Item(0, Inx).Value
                        GenSystem.DoEvents()
                        ' Column 3 holds the folder with a trailing backslash and column 0 the
                        ' file name, as TbrOpn_Click fills them; column 1 is the layer name and
                        ' column 2 the file's coordinate system.
                        Dim GisPth As String = PrcGrd.Item(3, Inx).Value & PrcGrd.Item(0, Inx).Value
                        Dim GisLay As String = PrcGrd.Item(1, Inx).Value
                        Dim GisCrd As String = PrcGrd.Item(2, Inx).Value
                        Dim GisLyr As ObjectId = SupExtDatabase.LayerAdd(ActDbs, GisLay, -1)
                        ' TbrInf decides whether MapFile reads extended attribute data, which the
                        ' point conversion further down relies on.
                        Dim GisFil As New MapFile() With {.LayerId = GisLyr, .Extended = TbrInf.Checked}
                        GisFil.Import(GisPth)
                        ' A file that fails to import adds nothing and the loop moves on to the
                        ' next row.
                        If GisFil.IsValid = True Then
                            Dim ImpExt As New Extents3d()
                            Dim DrwIds As New List(Of ObjectId)
                            If LimApp.Checked = False Then
                                AppSupport.AppUpdAct = True
                                For Each GisEnt As Entity In GisFil.Entities
                                    ImpExt.AddExtents(GisEnt.GeometricExtents)
                                    ActBtr.AppendEntity(GisEnt)
                                    ActTrx.AddNewlyCreatedDBObject(GisEnt, True)
                                    DrwIds.Add(GisEnt.ObjectId)
                                    GisEnt.Dispose()
                                Next
                                AppSupport.AppUpdAct = False
                            Else
                                ' A fresh copy for each file, so that each file's reprojection
                                ' starts from the limits as typed in drawing coordinates.
                                Dim LimVal As Extents3d = New Extents3d(LimExt.MinPoint, LimExt.MaxPoint)
                                If GenStrings.IsValid(GisCrd) = True AndAlso GenStrings.IsValid(CrdDwg) = True Then
                                    If GisCrd.ToUpper() <> CrdDwg.ToUpper Then
                                        ' The entities are still in the file's system at this
                                        ' point, so the limits are moved from the drawing system
                                        ' into the file's system before testing. The comparison
                                        ' ignores case.
                                        LimVal = Project.TransformExtents(CrdDwg, GisCrd, LimVal)
                                    End If
                                End If
                                For Each GisEnt As Entity In GisFil.Entities
                                    Dim KeepEnt As Boolean = True
                                    ' An entity is appended as soon as any one of its points lies
                                    ' inside the limits; entities with no enclosed point are only
                                    ' disposed. For limits 100,200 to 500,400, a line from
                                    ' (450,300) to (900,300) is kept because its first vertex is
                                    ' inside.
                                    For Each GisPnt In SupExtEntity.Points(GisEnt, 0)
                                        If SupExtExtents3d.Encloses(LimVal, GisPnt, False) = True Then
                                            KeepEnt = False
                                            Exit For
                                        End If
                                    Next
                                    If KeepEnt = False Then
                                        ImpExt.AddExtents(GisEnt.GeometricExtents)
                                        ActBtr.AppendEntity(GisEnt)
                                        ActTrx.AddNewlyCreatedDBObject(GisEnt, True)
                                        DrwIds.Add(GisEnt.ObjectId)
                                    End If
                                    GisEnt.Dispose()
                                Next
                            End If
                            ' Appended entities and their collected extents are moved from the
                            ' file's system into the drawing system, so PrcExt ends up in drawing
                            ' coordinates.
                            If GenStrings.IsValid(GisCrd) = True AndAlso GenStrings.IsValid(CrdDwg) = True Then
                                If GisCrd.ToUpper() <> CrdDwg.ToUpper Then
                                    Using GisPrj As New ProjectX(GisCrd, CrdDwg)
                                        GisPrj.TransformObjects(DrwIds)
                                        GisPrj.TransformExtents(ImpExt)
                                        PrcExt.AddExtents(ImpExt)
                                    End Using
                                End If
                            End If
                            PrcExt.AddExtents(ImpExt)

                            Dim AddIds As New List(Of ObjectId)
                            Dim SurPts As New List(Of SurveyPoint)
                            Dim ValNam As New List(Of String) From {"NAME", "POINT"}
                            ' Only DBPoints are converted; all other imported entities stay as
                            ' drawn.
                            For Each ImportId As ObjectId In DrwIds
                                Dim GisEnt As Entity = ImportId.GetObject(OpenMode.ForRead)
                                Dim GisDbp As DBPoint = TryCast(GisEnt, DBPoint)
                                If GisDbp Is Nothing Then
                                    Continue For
                                End If
                                Dim KeyNam As String = ""
                                Dim KeyVal As String = ""
                                Dim Xdatas As Generic.Dictionary(Of String, String) = SupExtEntity.GetExtended(GisEnt, "DSMW_XDATA")
                                ' The first attribute whose key in upper case is NAME or POINT
                                ' supplies the point number. Points with neither key, or with an
                                ' empty value, stay as plain DBPoints.
                                For Each Xdata In Xdatas
                                    If ValNam.Contains(Xdata.Key.ToUpper) = True Then
                                        KeyNam = Xdata.Key
                                        KeyVal = Xdata.Value
                                        Exit For
                                    End If
                                Next
                                If GenStrings.IsValid(KeyNam) = False OrElse GenStrings.IsValid(KeyVal) = False Then
                                    Continue For
                                End If
                                Dim SurPnt As New SurveyPoint()
                                Using GisBeg As DBPoint = TryCast(GisEnt, DBPoint)
                                    SurPnt.Point = KeyVal
                                    SurPnt.Location = GisBeg.Position
                                    ' The name attribute is removed so that only the remaining
                                    ' attributes are carried as extended data. A CMT attribute
                                    ' becomes the description and is removed as well.
                                    Xdatas.Remove(KeyNam)
                                    If Xdatas.Count > 0 Then
                                        If Xdatas.ContainsKey("CMT") = True Then
                                            SurPnt.RawDescription = Xdatas.Item("CMT")
                                            Xdatas.Remove("CMT")
                                        End If
                                        SurPnt.Extended = Xdatas
                                    End If
                                    ' A point with no description gets its name copied in, unless
                                    ' MapDefault.PntUseNam is set.
                                    If GenStrings.IsInvalid(SurPnt.RawDescription) = True Then
                                        If MapDefault.PntUseNam = False Then
                                            SurPnt.RawDescription = KeyVal
                                        End If
                                    End If
                                    SurPts.Add(SurPnt)
                                    AddIds.Add(ImportId)
                                End Using
                            Next
                            If SurPts.Count > 0 Then
                                Dim GisNmb As String = System.IO.Path.GetFileNameWithoutExtension(GisPth)
                                ' The group is named after the file only when the file yields more
                                ' than one point. Pits.shp with three named points gives group
                                ' Pits; with one point there is no group.
                                Dim PntGrp As String = IIf(SurPts.Count > 1, GisNmb, "")
                                Points.Add(SurPts, False, PntGrp)
                                ' The DBPoints that became survey points are erased, leaving only
                                ' the survey points in their place.
                                SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, AddIds)
                            End If
                        End If
                        GisFil = Nothing
                    Next

                    StaLbl.Text = "Processing Complete !!!"

                    ' Zooms over the combined extents of all rows, passing 0.05 to ZoomWindow.
                    If TbrZom.Checked = True Then
                        SupExtEditor.ZoomWindow(SupExtEditor.ActEdt, PrcExt.MinPoint, PrcExt.MaxPoint, 0.05F)
                    End If

                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Committing Transaction ... ", False)
                    GenSystem.DoEvents()
                    ' Nothing from any row persists until this commit. If an exception occurs
                    ' earlier, disposing the uncommitted transaction discards all rows.
                    ActTrx.Commit()
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Committing Transaction ... Done.", True)
                    GenSystem.DoEvents()

                End Using

            End Using

            Me.Close()
        Else
            MsgBox("Nothing To Do!", MsgBoxStyle.Exclamation, Me.Text)
        End If

    End Sub

    Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Enables the limit fields and the pick button only while LimApp is checked. Load also calls
    ''' it with Nothing arguments to set the starting state.
    ''' </summary>
    Private Sub LimApp_Click(sender As System.Object, e As System.EventArgs) Handles LimApp.Click
        LimLb1.Enabled = LimApp.Checked
        LimLlx.Enabled = LimApp.Checked
        LimLb2.Enabled = LimApp.Checked
        LimLly.Enabled = LimApp.Checked
        LimLb3.Enabled = LimApp.Checked
        LimUrx.Enabled = LimApp.Checked
        LimLb4.Enabled = LimApp.Checked
        LimUry.Enabled = LimApp.Checked
        LimPik.Enabled = LimApp.Checked
    End Sub

    ''' <summary>
    ''' Hides the form while two corners are picked in the drawing, then writes the box into the
    ''' limit fields.
    ''' </summary>
    Private Sub LimPik_Click(sender As System.Object, e As System.EventArgs) Handles LimPik.Click
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        Dim P1Pro As New PromptPointOptions(vbCrLf & "DS> First Corner")
        Dim P1Get = SupExtEditor.ActEdt.GetPoint(P1Pro)
        If P1Get.Status = PromptStatus.OK Then
            Dim P2Pro As New PromptCornerOptions(vbCrLf & "DS> Other Corner", P1Get.Value)
            Dim P2Get = SupExtEditor.ActEdt.GetCorner(P2Pro)
            If P2Get.Status = PromptStatus.OK Then
                Dim SelExt As New Extents3d()
                SelExt.AddPoint(P1Get.Value)
                SelExt.AddPoint(P2Get.Value)
                ' Extents3d orders the corners, so picks at (500,200) then (100,400) give Llx 100,
                ' Lly 200, Urx 500, Ury 400, each rounded to one decimal.
                LimLlx.Text = SelExt.MinPoint.X.ToString("0.0")
                LimLly.Text = SelExt.MinPoint.Y.ToString("0.0")
                LimUrx.Text = SelExt.MaxPoint.X.ToString("0.0")
                LimUry.Text = SelExt.MaxPoint.Y.ToString("0.0")
            End If
        End If
        ' The form is shown again whether or not either prompt was cancelled.
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Saves the two toolbar toggles under the same subkey that MainForm_Load reads.
        GenRegistry.RegPutValue("C3DTools", ObjKey, "TbrInf", TbrInf.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "TbrZom", TbrZom.Checked)
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) = True Then
            GenForms.SetDark(Me, AppSupport.AppUseBlu)
        End If

        If Not System.Diagnostics.Debugger.IsAttached Then
            Me.Text = "C3DTools " & Text
        End If

        ' The defaults apply on first use: extended data is on and zoom is off.
        TbrInf.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "TbrInf", True)
        TbrZom.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "TbrZom", False)

        ' The transaction only reads the drawing's coordinate system code; it writes nothing.
        Using EdbTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim CrdSys As String = Project.DwgCodeGet()
            If GenStrings.IsValid(CrdSys) = True Then
                Dim CrdRec = Project.SystemDetails(CrdSys)
                Me.Text &= " - " & Project.DisplayDescription(CrdRec)
            Else
                ' With no drawing system, reprojection cannot happen, so the coordinate column and
                ' the system button are hidden or disabled.
                PrcGrd.Columns.Item("CrdSys").Visible = False
                TbrSys.Enabled = False
            End If
            EdbTrx.Commit()
        End Using

        ' Syncs the limit controls with the initial state of LimApp.
        LimApp_Click(Nothing, Nothing)

    End Sub

    Private Sub ShoHlp_Click(sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
    End Sub

    Private Sub TbrOpn_Click(sender As System.Object, e As System.EventArgs) Handles TbrOpn.Click
        Dim GisOpn As New System.Windows.Forms.OpenFileDialog()
        ' Multiselect adds one grid row per chosen file, and rows are appended to any already in
        ' the grid.
        GisOpn.Filter = GenSystem.ExtFilters(MapSupport.MapImportFilters())
        GisOpn.Title = "Select Map Files"
        GisOpn.Multiselect = True
        If GisOpn.ShowDialog() = DialogResult.OK Then
            For Each GisFil In GisOpn.FileNames
                ' A trailing backslash is kept so that Accept_Click can join folder and file name
                ' directly.
                Dim GisDir As String = System.IO.Path.GetDirectoryName(GisFil) & "\"
                Dim GisNam As String = System.IO.Path.GetFileName(GisFil)
                Dim GisLay As String = System.IO.Path.GetFileNameWithoutExtension(GisFil)
                ' The file's own coordinate system, as Project.FindProjection detects it, fills
                ' the third column.
                Dim GisCrd = Project.FindProjection(GisFil)
                PrcGrd.Rows.Add(GisNam, GisLay, GisCrd, GisDir)
            Next
        End If
    End Sub

    Private Sub TbrNew_Click(sender As System.Object, e As System.EventArgs) Handles TbrNew.Click
        PrcGrd.Rows.Clear()
    End Sub

    ''' <summary>
    ''' Applies the chosen system only to selected rows; an empty result, as on cancel, changes
    ''' nothing.
    ''' </summary>
    Private Sub TbrSys_Click(sender As System.Object, e As System.EventArgs) Handles TbrSys.Click
        Dim CrdSys As String = Project.SelectSystem("")
        If CrdSys.Length > 0 Then
            For Inx = 0 To PrcGrd.RowCount - 1
                If PrcGrd.Rows(Inx).Selected = True Then
                    PrcGrd.Item(2, Inx).Value = CrdSys
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' This handler and the ones below export the grid's rows to the clipboard, Excel, a browser, a
    ''' file, a drawing table or Word without changing the grid.
    ''' </summary>
    Private Sub TbrCpy_Click(sender As System.Object, e As System.EventArgs) Handles TbrCpy.Click
        SupExtDataGrid.SendToClipboard(PrcGrd)
    End Sub

    Private Sub TbrExl_Click(sender As System.Object, e As System.EventArgs) Handles TbrExl.Click
        SupExtDataGrid.SendToExcel(PrcGrd, True)
    End Sub

    Private Sub TbrPrt_Click(sender As System.Object, e As System.EventArgs) Handles TbrBro.Click
        SupExtDataGrid.SendToBrowser(PrcGrd)
    End Sub

    Private Sub TbrSav_Click(sender As System.Object, e As System.EventArgs) Handles TbrSav.Click
        SupExtDataGrid.SendToFile(PrcGrd)
    End Sub

    Private Sub TbrTbl_Click(sender As System.Object, e As System.EventArgs) Handles TbrTbl.Click
        SupExtDataGrid.SendToTable(PrcGrd)
    End Sub

    Private Sub TbrWrd_Click(sender As System.Object, e As System.EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(PrcGrd, True)
    End Sub

End Class
