' Collects terrain elevations from a web elevation service and turns them into drawing objects.
' The user picks either an orthogonal grid of sample points (PikGrd_Click fills WrkPts) or a tile
' window (TilPik_Click fills TilExt). Accept_Click converts those to latitude/longitude, queries
' ComWebElev, converts the results back to drawing coordinates and writes points, a file, a mesh
' or a Civil 3D surface inside one transaction. Form settings persist through the registry under
' ObjKey: they are restored on Load and saved on FormClosing, and MethodChanged and
' WebSrv_SelectedIndexChanged keep control enablement and KeyReq consistent with the chosen method
' and server.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports DotNetSupp
Imports ActApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Class SurWebElev
    ''' <summary>
    ''' Coordinate system code of the drawing, read in MainForm_Shown; when it is empty, Accept is
    ''' disabled because every conversion goes through the drawing's system.
    ''' </summary>
    Private DwgCod As String = ""
    ''' <summary>
    ''' True only when the grid method is active and the selected server is index 1; Accept_Click
    ''' then refuses an empty API key.
    ''' </summary>
    Private KeyReq As Boolean = False
    ''' <summary>
    ''' Set once PikGrd_Click has drawn grid markers, so later actions know to call Redraw before
    ''' picking again or closing.
    ''' </summary>
    Private MrkExi As Boolean = False
    ''' <summary>
    ''' Tile window in drawing coordinates; it stays invalid until TilPik_Click completes both
    ''' corner picks.
    ''' </summary>
    Private TilExt As New Extents3d
    ''' <summary>
    ''' Grid sample points in drawing coordinates, with Z of 0, ordered row by row from the
    ''' lower-left corner.
    ''' </summary>
    Private WrkPts As New List(Of Point3d)
    ''' <summary>
    ''' Key shared by the registry settings and the help topic.
    ''' </summary>
    Private ObjKey As String = "SurWebElv"
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        Dim Errs As String = ""
        ' Each check below overwrites Errs, so when several fail only the last message is shown.
        If KeyReq And Not GenStrings.IsValid(GrdApi.Text) Then Errs = "Selected Server Requires Api Key"
        If GrdMth.Checked AndAlso WrkPts.Count = 0 Then Errs = "No Grid Points Designated"
        If TilMth.Checked AndAlso Not SupExtExtents3d.IsValid(TilExt) Then Errs = "No Tile Window Designated"
        If Errs = "" Then
            Dim Ptslst As New List(Of Point3d)
            Dim WebSrv As New ComWebElev(GrdSrv.SelectedIndex)
            If GenStrings.IsValid(GrdApi.Text) Then WebSrv.ApiKey = GrdApi.Text
            ' Index is set only for tile method with mesh output, the one case that later reads
            ' WebSrv.MeshData.
            If TilMth.Checked AndAlso OutMes.Checked Then WebSrv.Index = True
            ' Every object created below is added in this one transaction, so nothing is kept
            ' unless Commit is reached.
            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim ModSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                If TilMth.Checked Then
                    Dim StrTim As Date = Now
                    EchoString(ActEdt, "DS> Obtaining Web Elevations ... ", False)
                    GenSystem.DoEvents()
                    Dim ProjCod As String = Project.DwgCodeGet()
                    ' The window is transformed from the drawing system to LL84 before querying,
                    ' and the returned tile points are converted back with FromLatLon.
                    Dim LatExt As Extents3d = Project.TransformExtents(ProjCod, "LL84", TilExt)
                    ' TilZom text is converted to an integer zoom level for the tile request.
                    Dim TilPts As List(Of Point3d) = WebSrv.TilePoints(LatExt, GenStrings.ToInteger(TilZom.Text))
                    Ptslst = Project.FromLatLon(TilPts, 2)
                    EchoString(ActEdt, "DS> Obtaining Web Elevations ... " & Now.Subtract(StrTim).TotalSeconds.ToString("0.0000 Seconds"), True)
                    GenSystem.DoEvents()
                ElseIf GrdMth.Checked Then
                    Dim StrTim As Date = Now
                    EchoString(ActEdt, "DS> Obtaining Web Elevations ... ", False)
                    GenSystem.DoEvents()
                    ' Grid points are sent as lat/lon; their X and Y are kept and only the Z comes
                    ' from the service.
                    Dim LatPts As List(Of Point3d) = Project.ToLatLon(WrkPts, False)
                    Dim Elevs As List(Of Double) = WebSrv.ElevAtPoints(LatPts)
                    ' Elevations are paired with points by index, so they are used only when the
                    ' counts match; otherwise Ptslst stays empty and no output is created,
                    ' although the transaction still commits and the form closes.
                    If Elevs.Count = LatPts.Count Then
                        Dim TmpLst As New List(Of Point3d)
                        For i As Integer = 0 To LatPts.Count - 1
                            ' Each point keeps its lat/lon X and Y and takes the returned
                            ' elevation as Z, ready for conversion back to drawing coordinates.
                            TmpLst.Add(New Point3d(LatPts(i).X, LatPts(i).Y, Elevs(i)))
                        Next
                        Ptslst = Project.FromLatLon(TmpLst, 2)
                    End If
                    EchoString(ActEdt, "DS> Obtaining Web Elevations ... " & Now.Subtract(StrTim).TotalSeconds.ToString("0.0000 Seconds"), True)
                    GenSystem.DoEvents()
                End If
                ' Only one output is produced, chosen by the first checked option in the order
                ' points, file, mesh, surface.
                If Ptslst.Count > 0 Then
                    If OutPts.Checked Then
                        Dim StrTim As Date = Now
                        ' The layer is named from PntLay; LayerAdd returns its id, which each
                        ' DBPoint is then placed on.
                        Dim NewLay As ObjectId = SupExtDatabase.LayerAdd(ActDbs, PntLay.Text, -1)
                        EchoString(ActEdt, "DS> Creating Point Objects ... ", False)
                        GenSystem.DoEvents()
                        For Each Pt3d As Point3d In Ptslst
                            ' The Using block disposes only the managed wrapper; the point stays
                            ' in the database because it was appended to model space and
                            ' registered with the transaction first.
                            Using PntObj As New DBPoint(Pt3d)
                                PntObj.LayerId = NewLay
                                ModSpc.AppendEntity(PntObj)
                                Trans.AddNewlyCreatedDBObject(PntObj, True)
                            End Using
                        Next
                        EchoString(ActEdt, "DS> Creating Point Objects ... " & Now.Subtract(StrTim).TotalSeconds.ToString("0.000 Seconds"), True)
                        GenSystem.DoEvents()
                    ElseIf OutFil.Checked Then
                        ' The file output writes straight to disk and adds nothing to the drawing.
                        Using TmpFil As New CloudFile
                            TmpFil.AddList(Ptslst)
                            TmpFil.Export(ExtFil.Text)
                        End Using
                    ElseIf OutMes.Checked Then
                        Dim StrTim As Date = Now
                        Dim NewLay As ObjectId = SupExtDatabase.LayerAdd(ActDbs, MesLay.Text, -1)
                        EchoString(ActEdt, "DS> Creating Mesh ... ", False)
                        GenSystem.DoEvents()
                        Dim SmgObj As New SubDMesh
                        SmgObj.SetDatabaseDefaults()
                        SmgObj.LayerId = NewLay
                        ' Grid points form a regular lattice, so the mesh is built by ApplyOrtho;
                        ' tile points instead need the face index list returned by the service.
                        If GrdMth.Checked Then
                            SmgObj.ApplyOrtho(Ptslst)
                        ElseIf TilMth.Checked Then
                            Dim FcsLst As New Int32Collection(WebSrv.MeshData.ToArray)
                            ' When the face list has 5 or fewer entries, a message is shown and the
                            ' mesh is discarded.
                            If FcsLst.Count > 5 Then
                                SmgObj.SetSubDMesh(Ptslst.ToCollection, FcsLst, 0)
                            Else
                                MsgBox("Error Building Mesh Index", vbExclamation)
                                SmgObj.Dispose()
                                ' Leaving here disposes the transaction without Commit, so the new
                                ' layer is discarded as well, and the form stays open.
                                Exit Sub
                            End If
                        End If
                        ModSpc.AppendEntity(SmgObj)
                        Trans.AddNewlyCreatedDBObject(SmgObj, True)
                        EchoString(ActEdt, "DS> Creating Mesh ... " & Now.Subtract(StrTim).TotalSeconds.ToString("0.000 Seconds"), True)
                        GenSystem.DoEvents()
                    ElseIf OutSur.Checked Then
                        ' The surface style is created when it does not exist yet, so the lookup
                        ' on the next line always finds it.
                        If Not CivilApplication.ActiveDocument.Styles.SurfaceStyles.Contains("Border Only") Then CivilApplication.ActiveDocument.Styles.SurfaceStyles.Add("Border Only")
                        Dim SurSty As ObjectId = CivilApplication.ActiveDocument.Styles.SurfaceStyles.Item("Border Only")
                        If GrdMth.Checked Then
                            Dim SurExt As Extents3d = SupExtPoint3d.Extents(Ptslst)
                            ' The grid surface is created at the origin with GrdInt spacing in
                            ' both directions; points are placed by row and column relative to the
                            ' extents minimum and the whole surface is moved to that minimum
                            ' afterwards.
                            Dim SurObj As ObjectId = Autodesk.Civil.DatabaseServices.GridSurface.Create(SurNam.Text, GrdInt.Value, GrdInt.Value, 0, SurSty)
                            Dim CivSur As Autodesk.Civil.DatabaseServices.GridSurface = Trans.GetObject(SurObj, OpenMode.ForWrite)
                            CivSur.Description = "Generated by AlreMex Web Elevations"
                            CivSur.CreateSnapshot()
                            CivSur.RebuildSnapshot()
                            ' ExtHgt and ExtWid are computed but the loop below does not use them.
                            Dim ExtHgt As Double = SurExt.MaxPoint.Y - SurExt.MinPoint.Y
                            Dim ExtWid As Double = SurExt.MaxPoint.X - SurExt.MinPoint.X
                            For PtsIdx As Integer = 0 To Ptslst.Count - 1
                                ' The grid position comes from the picked WrkPts entry while the
                                ' elevation comes from the converted Ptslst entry at the same
                                ' index, so both lists must stay in the same order.
                                Dim SurPt As Point3d = WrkPts.Item(PtsIdx)
                                Dim SurElv As Double = Ptslst.Item(PtsIdx).Z
                                Dim LenFrm As Double = Math.Round(SurPt.Y - SurExt.MinPoint.Y, 3)
                                ' Fix truncates toward zero. Example: extents minimum (1000,
                                ' 2000), point (1060, 2030), interval 30 gives LenFrm 30, row 1,
                                ' and ColFrm 60, column 2.
                                Dim FigRow As Integer = Fix(LenFrm / GrdInt.Value)
                                Dim ColFrm As Double = Math.Round(SurPt.X - SurExt.MinPoint.X, 3)
                                Dim FigCol As Integer = Fix(ColFrm / GrdInt.Value)
                                Dim GrdLoc As New Autodesk.Civil.DatabaseServices.GridLocation(FigCol, FigRow)
                                ' A point is added only when the location's indexes equal the
                                ' computed row and column.
                                If GrdLoc.RowIndex = FigRow Then
                                    If GrdLoc.ColumnIndex = FigCol Then
                                        CivSur.AddPoint(GrdLoc, SurElv)
                                    End If
                                End If
                            Next
                            CivSur.Rebuild()
                            Dim TraVec As New Vector3d(SurExt.MinPoint.X, SurExt.MinPoint.Y, 0)
                            ' The displacement by the extents minimum moves the surface from its
                            ' origin-based lattice onto the picked area.
                            CivSur.TransformBy(Matrix3d.Displacement(TraVec))
                        ElseIf TilMth.Checked Then
                            Dim SurObj As ObjectId = Autodesk.Civil.DatabaseServices.TinSurface.Create(SurNam.Text, SurSty)
                            Dim CivSur As Autodesk.Civil.DatabaseServices.TinSurface = SurObj.GetObject(OpenMode.ForWrite)
                            CivSur.Description = "Generated by AlreMex Web Elevations"
                            ' For tiles, the TIN is built directly from the converted points with
                            ' no index mapping.
                            CivSur.AddVertices(Ptslst.ToCollection)
                            CivSur.Rebuild()
                        End If
                    End If
                    ' Redraw is called for the grid markers before the transaction commits and the
                    ' form closes.
                    If MrkExi Then Redraw(ActEdt, Nothing, 1)
                End If
                Trans.Commit()
            End Using
            WebSrv = Nothing
            Me.Close()
        Else
            MsgBox(Errs, vbExclamation, Me.Text)
        End If
    End Sub
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        ' Cancelling creates nothing; the grid markers are only redrawn away before the form
        ' closes.
        If MrkExi Then Redraw(ActEdt, Nothing, 1)
        Me.Close()
    End Sub
    Private Sub ExtSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExtSel.Click
        Using FilSel As New SaveFileDialog
            FilSel.Filter = GenSystem.ExtFilters(CloudSupport.CldExportFilters)
            FilSel.Title = "Specify Output File"
            ' FilterIndex is one-based, so the third export filter is preselected.
            FilSel.FilterIndex = 3
            If FilSel.ShowDialog = Windows.Forms.DialogResult.OK Then
                ExtFil.Text = FilSel.FileName
            End If
        End Using
    End Sub
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Every option is saved on close, whichever button closed the form, and MainForm_Load
        ' restores it.
        GenRegistry.RegPutValue("C3DTools", ObjKey, "GrdSrv", GrdSrv.SelectedIndex)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "GrdApi", GrdApi.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "GrdMth", GrdMth.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "TilMth", TilMth.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "GrdInt", GrdInt.Value)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "TilZom", TilZom.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "OutFil", OutFil.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "OutMes", OutMes.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "OutPts", OutPts.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "OutSur", OutSur.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "MesLay", MesLay.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "PntLay", PntLay.Text)
    End Sub
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Dark styling is applied only when the editor reports a dark theme.
        If DarkTheme(ActEdt()) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)
        If Not System.Diagnostics.Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text
        GrdSrv.SelectedIndex = GenRegistry.RegGetValue("C3DTools", ObjKey, "GrdSrv", 0)
        GrdApi.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "GrdApi", "")
        GrdMth.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "GrdMth", False)
        ' Defaults on first use are the tile method at zoom 14 with point output and a 30 unit
        ' grid interval.
        TilMth.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "TilMth", True)
        GrdInt.Value = GenRegistry.RegGetValue("C3DTools", ObjKey, "GrdInt", 30.0)
        TilZom.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "TilZom", "14")
        OutSur.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "OutSur", False)
        OutMes.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "OutMes", False)
        OutPts.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "OutPts", True)
        OutFil.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "OutFil", False)
        MesLay.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "MesLay", "MESH")
        PntLay.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "PntLay", "POINTS")
        ' Called once by hand after restoring values, so enablement and KeyReq match the restored
        ' selections even when no change event has fired.
        MethodChanged(Nothing, Nothing)
        SurNam.Text = GenDateTime.DateTimeKey(Nothing)
    End Sub
    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Windows.Forms.Application.DoEvents()
        ' The drawing system is read inside a transaction once the form is visible; without an
        ' assigned system, Accept stays disabled for the life of the form.
        Using CurTrn As Transaction = ActDbs.TransactionManager.StartTransaction
            DwgCod = Project.DwgCodeGet()
            If GenStrings.IsValid(DwgCod) Then
                Dim DwgPrj As Project.PrjDatRec = Project.SystemDetails(DwgCod)
                Me.Text = Me.Text & " - " & Project.DisplayDescription(DwgPrj)
            Else
                MsgBox("Current Drawing System Not Assigned!", vbExclamation, Me.Text)
                Accept.Enabled = False
            End If
            CurTrn.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Mesh output does not raise this handler, but its layer box still gets updated whenever
    ''' another output option changes.
    ''' </summary>
    Private Sub OutMth_CheckedChanged(sender As Object, e As EventArgs) Handles OutFil.CheckedChanged, OutPts.CheckedChanged, OutSur.CheckedChanged
        ExtFil.Enabled = OutFil.Checked
        ExtSel.Enabled = OutFil.Checked
        MesLay.Enabled = OutMes.Checked
        PntLay.Enabled = OutPts.Checked
        SurNam.Enabled = OutSur.Checked
    End Sub
    Private Sub PikGrd_Click(sender As Object, e As EventArgs) Handles GrdPik.Click
        FormHide(ActEdt, Me, False)
        ' The grid step is read from the interval text and also becomes the snap unit, so picked
        ' corners land on multiples of the step.
        Dim GrdStp As Double = GenStrings.ToDouble(GrdInt.Text)
        ' OSMODE, SNAPMODE and SNAPUNIT are saved here and restored after the picks, whether or
        ' not the user cancelled.
        Dim CurOsm As Short = ActApp.GetSystemVariable("OSMODE")
        Dim CurSnp As Short = ActApp.GetSystemVariable("SNAPMODE")
        Dim CurSnu As Object = ActApp.GetSystemVariable("SNAPUNIT")
        ActApp.SetSystemVariable("OSMODE", CShort(0))
        ActApp.SetSystemVariable("SNAPMODE", CShort(1))
        ActApp.SetSystemVariable("SNAPUNIT", New Point2d(GrdStp, GrdStp))
        If CurSnp = 0 Then EchoString(ActEdt, "DS> SnapMode Temporarily Turned On ...", True)
        ' Markers from an earlier grid pick are redrawn away before the new pick starts.
        If MrkExi Then
            Redraw(ActEdt, Nothing, 1)
            GenSystem.DoEvents()
        End If
        Dim FrsOpt As New PromptPointOptions(vbCrLf & "DS> First Corner:")
        Dim FrsPnt As PromptPointResult = ActEdt.GetPoint(FrsOpt)
        If FrsPnt.Status = PromptStatus.OK Then
            Dim SecOpt As New PromptCornerOptions(vbCrLf & "DS> Other Corner:", FrsPnt.Value)
            Dim SecPnt As PromptPointResult = ActEdt.GetCorner(SecOpt)
            If SecPnt.Status = PromptStatus.OK Then
                Dim SurExt As New Extents3d
                SurExt.AddPoint(FrsPnt.Value)
                SurExt.AddPoint(SecPnt.Value)
                ' WrkPts is cleared only after both corners are accepted, so cancelling keeps the
                ' previous grid.
                WrkPts.Clear()
                Dim MinPnt As Point3d = SurExt.MinPoint
                Dim MaxPnt As Point3d = SurExt.MaxPoint
                ' Points run row by row from the minimum corner. Example: corners (0,0) and
                ' (60,30) with step 30 give X 0, 30, 60 and Y 0, 30, which is six points.
                For IndY As Double = MinPnt.Y To MaxPnt.Y Step GrdStp
                    For IndX As Double = MinPnt.X To MaxPnt.X Step GrdStp
                        Dim SurPnt As New Point3d(IndX, IndY, 0)
                        WrkPts.Add(SurPnt)
                        ' Each point is shown as a transient marker; MrkExi records that markers
                        ' now exist.
                        GrMarker(SurPnt, 1)
                    Next
                Next
                MrkExi = True
            End If
        End If
        ActApp.SetSystemVariable("SNAPUNIT", CurSnu)
        ActApp.SetSystemVariable("SNAPMODE", CurSnp)
        ActApp.SetSystemVariable("OSMODE", CurOsm)
        ' The count is echoed even after a cancel, and then reports the grid that was kept.
        EchoString(ActEdt, "DS> Total of (" & WrkPts.Count.ToString & ") Ortho Grid Points", True)
        FormShow(ActEdt, Me, False)
    End Sub
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt(), ObjKey)
    End Sub
    ''' <summary>
    ''' The tile window has no snapping and no markers, so only an earlier grid's markers need
    ''' clearing.
    ''' </summary>
    Private Sub TilPik_Click(sender As Object, e As EventArgs) Handles TilPik.Click
        FormHide(ActEdt, Me, False)
        If MrkExi Then
            Redraw(ActEdt, Nothing, 1)
            GenSystem.DoEvents()
        End If
        Dim FrsOpt As New PromptPointOptions(vbCrLf & "DS> First Corner:")
        Dim FrsPnt As PromptPointResult = ActEdt.GetPoint(FrsOpt)
        If FrsPnt.Status = PromptStatus.OK Then
            Dim SecOpt As New PromptCornerOptions(vbCrLf & "DS> Other Corner:", FrsPnt.Value)
            Dim SecPnt As PromptPointResult = ActEdt.GetCorner(SecOpt)
            If SecPnt.Status = PromptStatus.OK Then
                ' A new Extents3d replaces the old window only when both corners are accepted.
                TilExt = New Extents3d
                TilExt.AddPoint(FrsPnt.Value)
                TilExt.AddPoint(SecPnt.Value)
            End If
        End If
        FormShow(ActEdt, Me, False)
    End Sub
    ''' <summary>
    ''' Index 1 requires an API key, index 2 accepts an optional one, and indexes 0 and 3 take none.
    ''' </summary>
    Private Sub WebSrv_SelectedIndexChanged(sender As Object, e As EventArgs) Handles GrdSrv.SelectedIndexChanged
        If GrdSrv.SelectedIndex = 0 Then
            KeyReq = False
            GrdApi.Enabled = False
        ElseIf GrdSrv.SelectedIndex = 1 Then
            KeyReq = True
            GrdApi.Enabled = True
        ElseIf GrdSrv.SelectedIndex = 2 Then
            KeyReq = False
            GrdApi.Enabled = True
        ElseIf GrdSrv.SelectedIndex = 3 Then
            KeyReq = False
            GrdApi.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' The tile method never uses an API key, so KeyReq is cleared here. Switching back to the grid
    ''' method reapplies the server rules, because the line before the If has just enabled the key
    ''' box without checking the server.
    ''' </summary>
    Private Sub MethodChanged(sender As Object, e As EventArgs) Handles GrdMth.CheckedChanged, TilMth.CheckedChanged
        GrdLbs.Enabled = GrdMth.Checked
        GrdSrv.Enabled = GrdMth.Checked
        GrdLba.Enabled = GrdMth.Checked
        GrdApi.Enabled = GrdMth.Checked
        GrdLbi.Enabled = GrdMth.Checked
        GrdLbr.Enabled = GrdMth.Checked
        GrdInt.Enabled = GrdMth.Checked
        GrdPik.Enabled = GrdMth.Checked
        TilLbz.Enabled = TilMth.Checked
        TilZom.Enabled = TilMth.Checked
        TilLbr.Enabled = TilMth.Checked
        TilPik.Enabled = TilMth.Checked
        If TilMth.Checked Then
            KeyReq = False
            GrdApi.Enabled = False
        Else
            WebSrv_SelectedIndexChanged(Nothing, Nothing)
        End If
    End Sub
End Class
