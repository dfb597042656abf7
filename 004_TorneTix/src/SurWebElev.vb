' Collects ground elevations from a web elevation service and writes them into the drawing as
' points, a mesh, a Civil 3D surface or an exported point cloud file. Elevations are taken either
' at an orthogonal grid of points picked in the drawing or as tiles covering a window at a chosen
' zoom. Picking fills a shared grid point list and draws temporary markers. Accept converts those
' points, or the tile window, to lat/lon through the drawing's coordinate system, queries the
' service, converts the results back and builds the chosen output in one transaction. Settings are
' read from the registry on load and written back on closing. The selected method and server
' decide which controls are enabled and whether an API key is required.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports DotNetSupp

''' <summary>
''' State shared between handlers: KeyReq is set by server and method changes and read during Accept
''' validation. MrkExi records that grid markers are on screen so Accept, Cancel and a new pick can
''' clear them.
''' </summary>
Public Class SurWebElev
    '
    'Data Entry
    '
    Dim DwgCod As String
    '
    'Grid Support
    Dim KeyReq As Boolean
    '
    'Working Variables
    '
    Dim MrkExi As Boolean
    ''' <summary>
    ''' Tile window in drawing coordinates; Accept treats it as unset unless it passes the extents
    ''' validity check.
    ''' </summary>
    Dim TilExt As Extents3d
    ''' <summary>
    ''' Grid points in drawing coordinates, added one row at a time (Y outer loop, X inner loop) by
    ''' PikGrd_Click. The grid surface code in Accept pairs them by index with the converted
    ''' elevation points.
    ''' </summary>
    Dim WrkPts As List(Of Point3d)
    '
    'Object Key
    '
    Dim ObjKey As String
    '
    'Master Events
    '
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        '
        'Check Form Values
        '
        Dim ErrMsg As String = ""
        ' The checks run in sequence and each failing check overwrites ErrMsg, so only the last
        ' failure found is reported.
        If KeyReq And Not GenStrings.IsValid(GrdApi.Text) Then ErrMsg = "Selected Server Requires Api Key"
        ' The nested single-line If applies the point count check only when the grid method is
        ' selected.
        If GrdMth.Checked Then If WrkPts.Count = 0 Then ErrMsg = "No Grid Points Designated"
        If TilMth.Checked Then If Not SupExtExtents3d.IsValid(TilExt) Then ErrMsg = "No Tile Window Designated"
        '
        'Parameters OK
        '
        If ErrMsg = "" Then
            '
            'Build New Pointlist
            '
            Dim NewPts As New List(Of Point3d)
            '
            'Instantiate WebElevation Object
            '
            Dim WebElev As New ComWebElev(CType(GrdSrv.SelectedIndex, ComWebElev.WebProvider))
            ' A typed key is passed on whenever it is valid text, even for servers that do not
            ' require one.
            If GenStrings.IsValid(GrdApi.Text) Then WebElev.ApiKey = GrdApi.Text
            ' Index is requested only for tile input with mesh output, the one case where
            ' WebElev.MeshData is read further down.
            If TilMth.Checked Then If OutMes.Checked Then WebElev.Index = True
            '
            'Start Transaction Manager
            '
            Using dbTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                '
                'Open Block Table Record
                '
                Dim btr As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                '
                'Obtain Tile Elevations
                '
                If TilMth.Checked Then
                    '
                    'Start Timer
                    '
                    Dim Tmr1 As Date = Now : EchoString(ActEdt, "DS> Obtaining Web Elevations ... ", False) : GenSystem.DoEvents()
                    '
                    'Obtain Drawing Information
                    '
                    Dim DwgCod As String = Project.DwgCodeGet
                    '
                    'Calculate Zoom Extents
                    '
                    Dim WebExt As Extents3d = Project.TransformExtents(DwgCod, "LL84", TilExt)
                    '
                    'Obtain Tile Points
                    '
                    Dim TilPts As List(Of Point3d) = WebElev.TilePoints(WebExt, GenStrings.ToInteger(TilZom.Text))
                    '
                    'Check Points
                    '
                    NewPts = Project.FromLatLon(TilPts, 2)
                    ' By here the tile window has been transformed from the drawing's system into
                    ' LL84 extents, the service has returned points for the zoom in TilZom, and
                    ' those points have been converted back to drawing coordinates. The elapsed
                    ' time completes the prompt line started before the request.
                    EchoString(ActEdt, "DS> Obtaining Web Elevations ... " & Now.Subtract(Tmr1).TotalSeconds.ToString("0.0000 Seconds"), True) : GenSystem.DoEvents()
                    '
                ElseIf GrdMth.Checked Then
                    '
                    'Start Timer
                    '
                    Dim Tmr2 As Date = Now : EchoString(ActEdt, "DS> Obtaining Web Elevations ... ", False) : GenSystem.DoEvents()
                    '
                    'Prepare Work Points
                    '
                    Dim LlPts As List(Of Point3d) = Project.ToLatLon(WrkPts, False)
                    ' One elevation is expected per lat/lon point, in the same order as the points
                    ' were sent.
                    Dim GrdLst As List(Of Double) = WebElev.ElevAtPoints(LlPts)
                    '
                    'Verify List Matches Incoming
                    '
                    If GrdLst.Count = LlPts.Count Then
                        ' When the counts differ the values cannot be paired, so NewPts stays
                        ' empty and no output is created. The transaction is still committed and
                        ' the form still closes.
                        Dim GrdPts As New List(Of Point3d)
                        ' Keeps the lat/lon X and Y of each input point and takes Z from the
                        ' elevation at the same index, then converts the combined points back to
                        ' drawing coordinates.
                        For Eai = 0 To LlPts.Count - 1 : GrdPts.Add(New Point3d(LlPts(Eai).X, LlPts(Eai).Y, GrdLst(Eai))) : Next
                        NewPts = Project.FromLatLon(GrdPts, 2)
                    End If
                    EchoString(ActEdt, "DS> Obtaining Web Elevations ... " & Now.Subtract(Tmr2).TotalSeconds.ToString("0.0000 Seconds"), True) : GenSystem.DoEvents()
                    '
                End If
                '
                'Add Data to Drawing
                '
                If NewPts.Count > 0 Then
                    '
                    'Insert Points
                    '
                    If OutPts.Checked Then
                        '
                        'Start Timer
                        '
                        Dim Tmr3 As Date = Now
                        '
                        'Add Layer
                        '
                        Dim LayId As ObjectId = LayerAdd(ActDbs, PntLay.Text, -1)
                        '
                        'Create Points
                        '
                        EchoString(ActEdt, "DS> Creating Point Objects ... ", False) : GenSystem.DoEvents()
                        ' One DBPoint per elevation point on the named layer. Each is appended to
                        ' model space and registered with the transaction before its Using block
                        ' ends.
                        For Each MyPnt As Point3d In NewPts
                            Using Dbp As New DBPoint(MyPnt)
                                Dbp.LayerId = LayId
                                btr.AppendEntity(Dbp)
                                dbTrans.AddNewlyCreatedDBObject(Dbp, True)
                            End Using
                        Next
                        EchoString(ActEdt, "DS> Creating Point Objects ... " & Now.Subtract(Tmr3).TotalSeconds.ToString("0.000 Seconds"), True) : GenSystem.DoEvents()
                        '
                    ElseIf OutFil.Checked Then
                        '
                        'Export Point File
                        '
                        Using CloudObj As New CloudFile
                            ' The whole point list is written to the path held in ExtFil, normally
                            ' chosen through ExtSel_Click.
                            CloudObj.AddList(NewPts)
                            CloudObj.Export(ExtFil.Text)
                        End Using
                        '
                    ElseIf OutMes.Checked Then
                        '
                        'Start Timer
                        '
                        Dim Tmr4 As Date = Now
                        '
                        'Add Layer
                        '
                        Dim LayId As ObjectId = LayerAdd(ActDbs, MesLay.Text, -1)
                        '
                        'Create Surface
                        '
                        EchoString(ActEdt, "DS> Creating Mesh ... ", False) : GenSystem.DoEvents()
                        ' For grid input the mesh is built by the orthogonal helper from the
                        ' points alone. For tile input it uses the face index data returned by the
                        ' service.
                        Dim NewMsh As New SubDMesh
                        NewMsh.SetDatabaseDefaults()
                        NewMsh.LayerId = LayId
                        If GrdMth.Checked Then
                            SupExtMesh.ApplyOrtho(NewMsh, NewPts)
                        ElseIf TilMth.Checked Then
                            Dim NewVtx As New Int32Collection(WebElev.MeshData.ToArray)
                            ' Index data with five or fewer entries is rejected as too short to
                            ' build the mesh from.
                            If NewVtx.Count > 5 Then
                                NewMsh.SetSubDMesh(SupExtPntCollection.ToCollection(NewPts), NewVtx, 0)
                            Else
                                MsgBox("Error Building Mesh Index", MsgBoxStyle.Exclamation)
                                NewMsh.Dispose()
                                ' Leaving here disposes the transaction without a commit, so
                                ' nothing from this run reaches the drawing. The markers stay on
                                ' screen and the form stays open.
                                Exit Sub
                            End If
                        End If
                        btr.AppendEntity(NewMsh)
                        dbTrans.AddNewlyCreatedDBObject(NewMsh, True)
                        EchoString(ActEdt, "DS> Creating Mesh ... " & Now.Subtract(Tmr4).TotalSeconds.ToString("0.000 Seconds"), True) : GenSystem.DoEvents()
                        '
                    ElseIf OutSur.Checked Then
                        '
                        'Ensure Style Exists
                        '
                        Dim MyStyNam As String = "Border Only"
                        ' Creates a style with this name when it is absent, so the lookup on the
                        ' next line always finds an id.
                        If Not CivilApplication.ActiveDocument.Styles.SurfaceStyles.Contains(MyStyNam) Then CivilApplication.ActiveDocument.Styles.SurfaceStyles.Add(MyStyNam)
                        Dim MySty As ObjectId = CivilApplication.ActiveDocument.Styles.SurfaceStyles.Item(MyStyNam)
                        '
                        'Build Grid Surface
                        '
                        If GrdMth.Checked Then
                            ' The extents of the converted points supply the offset the finished
                            ' grid surface is moved by.
                            Dim Xtn As Extents3d = SupExtPoint3d.Extents(NewPts)
                            ' The grid surface uses the same spacing on both axes, taken from
                            ' GrdInt, with zero orientation.
                            Dim SurId As ObjectId = GridSurface.Create(SurNam.Text, CType(GrdInt.Value, Double), CType(GrdInt.Value, Double), 0.0, MySty)
                            Dim GrdSur As GridSurface = dbTrans.GetObject(SurId, OpenMode.ForWrite)
                            GrdSur.Description = "Generated by AlreMex Web Elevations"
                            GrdSur.CreateSnapshot()
                            GrdSur.RebuildSnapshot()
                            '
                            Dim RowDst As Double = Xtn.MaxPoint.Y - Xtn.MinPoint.Y
                            Dim ColDst As Double = Xtn.MaxPoint.X - Xtn.MinPoint.X
                            For Ea = 0 To NewPts.Count - 1
                                Dim AtZ As Double = NewPts(Ea).Z
                                ' Row and column come from the picked grid point at the same
                                ' index, offset from the minimum of NewPts and rounded to 3
                                ' decimals before dividing, so tiny floating errors do not drop a
                                ' cell. Example: interval 30 and offset 59.9996 round to 60.000
                                ' and give index 2, while the unrounded 1.99999 would truncate to
                                ' 1.
                                Dim RowInt As Integer = CInt(Fix(Math.Round(WrkPts(Ea).Y - Xtn.MinPoint.Y, 3) / CType(GrdInt.Value, Double)))
                                Dim ColInt As Integer = CInt(Fix(Math.Round(WrkPts(Ea).X - Xtn.MinPoint.X, 3) / CType(GrdInt.Value, Double)))
                                Dim NewLoc As New GridLocation(ColInt, RowInt)
                                ' The elevation is added only when the GridLocation reports back
                                ' exactly the indices it was given.
                                If NewLoc.RowIndex = RowInt AndAlso NewLoc.ColumnIndex = ColInt Then GrdSur.AddPoint(NewLoc, AtZ)
                            Next
                            ' After rebuilding, the surface is displaced by the extents minimum so
                            ' its cells, indexed from zero, sit over the points' actual location.
                            GrdSur.Rebuild()
                            Dim MoveVec As New Vector3d(Xtn.MinPoint.X, Xtn.MinPoint.Y, 0.0)
                            GrdSur.TransformBy(Matrix3d.Displacement(MoveVec))
                        ElseIf TilMth.Checked Then
                            ' Tile points are not on a regular grid, so they go into a TIN surface
                            ' as vertices rather than into grid cells.
                            Dim SurId As ObjectId = TinSurface.Create(SurNam.Text, MySty)
                            Dim TinSur As TinSurface = SurId.GetObject(OpenMode.ForWrite)
                            TinSur.Description = "Generated by AlreMex Web Elevations"
                            TinSur.AddVertices(SupExtPntCollection.ToCollection(NewPts))
                            TinSur.Rebuild()
                        End If
                        '
                    End If
                    '
                    'Remove Marker Points
                    '
                    If MrkExi Then Redraw(ActEdt, Nothing, 1)
                    '
                End If
                '
                'Commit Results
                '
                dbTrans.Commit()
            End Using
            '
            'Dispose Web Objects
            '
            WebElev = Nothing
            '
            'Close Form
            '
            Close()
            '
        Else
            '
            'Error Message
            '
            MsgBox(ErrMsg, MsgBoxStyle.Exclamation, Text)
            '
        End If
        '
    End Sub
    ''' <summary>
    ''' Cancel only clears the grid markers and closes; no drawing data is changed.
    ''' </summary>
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        '
        'Remove Marker Points
        '
        If MrkExi Then Redraw(ActEdt, Nothing, 1)
        '
        'Close Form
        '
        Close()
        '
    End Sub
    Private Sub ExtSel_Click(sender As Object, e As EventArgs) Handles ExtSel.Click
        '
        'Browse for File
        '
        Using SaveDialog As New SaveFileDialog
            SaveDialog.Filter = GenSystem.ExtFilters(CloudSupport.CldExportFilters)
            SaveDialog.Title = "Specify Output File"
            ' FilterIndex is 1-based, so the third entry of the export filter list is preselected.
            SaveDialog.FilterIndex = 3
            '
            If (SaveDialog.ShowDialog = DialogResult.OK) Then ExtFil.Text = SaveDialog.FileName
        End Using
        '
    End Sub
    ''' <summary>
    ''' Each setting is stored under the C3DTools key in a section named by ObjKey, where
    ''' MainForm_Load reads it back.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs)
        '
        'Update Registry
        '
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "GrdSrv", GrdSrv.SelectedIndex)
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "GrdApi", GrdApi.Text)
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "GrdMth", GrdMth.Checked)
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "TilMth", TilMth.Checked)
        '
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "GrdInt", GrdInt.Value)
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "TilZom", TilZom.Text)
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "OutFil", OutFil.Checked)
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "OutMes", OutMes.Checked)
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "OutPts", OutPts.Checked)
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "OutSur", OutSur.Checked)
        '
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "MesLay", MesLay.Text)
        Call GenRegistry.RegPutValue("C3DTools", ObjKey, "PntLay", PntLay.Text)
        '
    End Sub
    ''' <summary>
    ''' Restores the last settings. Defaults are server 0, tile method, interval 30, zoom 14, point
    ''' output, and layers MESH and POINTS.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs)
        '
        'Apply Dark Theme
        '
        If SupExtEditor.DarkTheme(ActEdt) Then Call DotNetSupp.GenForms.SetDark(Me, AppUseBlu)
        '
        'Apply Title Extension
        '
        If Not Diagnostics.Debugger.IsAttached Then Text = "C3DTools " & Text
        '
        'Apply Registry Values
        '
        GrdSrv.SelectedIndex = CType(GenRegistry.RegGetValue("C3DTools", ObjKey, "GrdSrv", 0), Integer)
        GrdApi.Text = CType(GenRegistry.RegGetValue("C3DTools", ObjKey, "GrdApi", ""), String)
        GrdMth.Checked = CType(GenRegistry.RegGetValue("C3DTools", ObjKey, "GrdMth", False), Boolean)
        ' TilMth defaults to checked and GrdMth to unchecked, so a first run starts with the tile
        ' method.
        TilMth.Checked = CType(GenRegistry.RegGetValue("C3DTools", ObjKey, "TilMth", True), Boolean)
        '
        GrdInt.Value = CType(GenRegistry.RegGetValue("C3DTools", ObjKey, "GrdInt", 30R), Decimal)
        TilZom.Text = CType(GenRegistry.RegGetValue("C3DTools", ObjKey, "TilZom", "14"), String)
        OutSur.Checked = CType(GenRegistry.RegGetValue("C3DTools", ObjKey, "OutSur", False), Boolean)
        OutMes.Checked = CType(GenRegistry.RegGetValue("C3DTools", ObjKey, "OutMes", False), Boolean)
        OutPts.Checked = CType(GenRegistry.RegGetValue("C3DTools", ObjKey, "OutPts", True), Boolean)
        OutFil.Checked = CType(GenRegistry.RegGetValue("C3DTools", ObjKey, "OutFil", False), Boolean)
        '
        MesLay.Text = CType(GenRegistry.RegGetValue("C3DTools", ObjKey, "MesLay", "MESH"), String)
        PntLay.Text = CType(GenRegistry.RegGetValue("C3DTools", ObjKey, "PntLay", "POINTS"), String)
        '
        'Precondition Ctrl
        '
        MethodChanged(Nothing, Nothing)
        ' MethodChanged runs after the values are restored so that control enabling matches the
        ' restored method. The surface name is a fresh date-time key each time and is not stored
        ' in the registry.
        SurNam.Text = GenDateTime.DateTimeKey(Nothing)
        '
    End Sub
    ''' <summary>
    ''' Runs once the form is visible; DoEvents lets it paint before drawing data is read.
    ''' </summary>
    Private Sub MainForm_Shown(sender As Object, e As EventArgs)
        '
        'Refresh Form
        '
        System.Windows.Forms.Application.DoEvents()
        '
        'Start Transaction Manager
        '
        Using dbTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            '
            'Obtain Drawing Code
            '
            DwgCod = Project.DwgCodeGet
            ' Without a drawing code no conversion to or from lat/lon is possible, so Accept is
            ' disabled and the form can only be cancelled.
            If GenStrings.IsValid(DwgCod) Then
                '
                'Add Details to Title
                '
                Dim ProInf As Project.PrjDatRec = Project.SystemDetails(DwgCod)
                Text &= " - " & Project.DisplayDescription(ProInf)
                '
            Else
                MsgBox("Current Drawing System Not Assigned!", MsgBoxStyle.Exclamation, Text)
                Accept.Enabled = False
            End If
            '
            'Commit Results
            '
            dbTrans.Commit()
        End Using
        '
    End Sub
    ''' <summary>
    ''' Enables each output's inputs only while that output is chosen: the path and browse button
    ''' for file export, a layer name for points or mesh, and a name for a surface.
    ''' </summary>
    Private Sub OutMth_CheckedChanged(sender As Object, e As EventArgs) Handles OutFil.CheckedChanged, OutPts.CheckedChanged, OutSur.CheckedChanged
        '
        'Preconditioning
        '
        ExtFil.Enabled = OutFil.Checked
        ExtSel.Enabled = OutFil.Checked
        '
        MesLay.Enabled = OutMes.Checked
        PntLay.Enabled = OutPts.Checked
        '
        SurNam.Enabled = OutSur.Checked
        '
    End Sub
    ''' <summary>
    ''' Hides the form and lets the user drag a window with snap set to the grid interval. It then
    ''' fills WrkPts with grid points and draws an on-screen marker at each one.
    ''' </summary>
    Private Sub PikGrd_Click(sender As Object, e As EventArgs) Handles GrdPik.Click
        '
        'Get Interval
        '
        FormHide(ActEdt, Me, False)
        Dim PtsInt As Double = GenStrings.ToDouble(GrdInt.Text)
        ' The original snap settings are kept so they can be restored after picking, whether the
        ' picks succeed or are cancelled.
        Dim OrgMod As Short = Application.GetSystemVariable("OSMODE")
        Dim SnpMod As Short = Application.GetSystemVariable("SNAPMODE")
        Dim SnpUni As Object = Application.GetSystemVariable("SNAPUNIT")
        '
        'Temporarily Set Snap Control
        '
        Call Application.SetSystemVariable("OSMODE", CShort(0))
        Call Application.SetSystemVariable("SNAPMODE", CShort(1))
        ' Object snaps are turned off and the snap spacing is set to the interval, so the corners
        ' fall on multiples of it and the grid rows line up with them.
        Call Application.SetSystemVariable("SNAPUNIT", New Point2d(PtsInt, PtsInt))
        If SnpMod = 0 Then EchoString(ActEdt, "DS> SnapMode Temporarily Turned On ...", True)
        '
        'Marker Visible
        '
        If MrkExi Then Redraw(ActEdt, Nothing, 1) : GenSystem.DoEvents()
        '
        'Collect Points
        '
        Dim Pk1Opt As New PromptPointOptions(vbCrLf & "DS> First Corner:")
        Dim Pk1Rst As PromptPointResult = ActEdt.GetPoint(Pk1Opt)
        ' A cancelled first or second pick skips point building, leaving any earlier WrkPts in
        ' place; the final count then reports those.
        If Pk1Rst.Status = PromptStatus.OK Then
            Dim Pk2Opt As New PromptCornerOptions(vbCrLf & "DS> Other Corner:", Pk1Rst.Value)
            Dim Pk2Rst As PromptPointResult = ActEdt.GetCorner(Pk2Opt)
            If Pk2Rst.Status = PromptStatus.OK Then
                '
                'Build Extents
                '
                Dim WrkExt As New Extents3d()
                ' The extents put the two corners into minimum and maximum order, whatever
                ' direction the window was dragged.
                WrkExt.AddPoint(Pk1Rst.Value)
                WrkExt.AddPoint(Pk2Rst.Value)
                '
                'Clear Previous Points
                '
                WrkPts.Clear()
                '
                'Build Grid Points
                '
                Dim Pt3 As Point3d
                ' Steps from minimum to maximum, including the maximum when it lands exactly on a
                ' step. Example: corners (0,0) and (60,30) with interval 30 give X 0, 30, 60 and Y
                ' 0, 30, which is six points, bottom row first.
                For Ey = WrkExt.MinPoint.Y To WrkExt.MaxPoint.Y Step PtsInt
                    For Ex = WrkExt.MinPoint.X To WrkExt.MaxPoint.X Step PtsInt
                        Pt3 = New Point3d(Ex, Ey, 0.0)
                        WrkPts.Add(Pt3)
                        ' Each marker is temporary graphics in colour 1; a redraw removes them
                        ' all, which is why MrkExi is tracked.
                        GrMarker(Pt3, 1)
                    Next
                Next
                '
                MrkExi = True
                '
            End If
        End If
        '
        'Restore Snap Control
        '
        Call Application.SetSystemVariable("SNAPUNIT", SnpUni)
        ' Snap settings are put back in the reverse order from how they were changed.
        Call Application.SetSystemVariable("SNAPMODE", SnpMod)
        Call Application.SetSystemVariable("OSMODE", OrgMod)
        '
        'Feedback
        '
        EchoString(ActEdt, "DS> Total of (" & WrkPts.Count.ToString & ") Ortho Grid Points", True)
        FormShow(ActEdt, Me, False)
        '
    End Sub
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
    ''' <summary>
    ''' The server index decides the key rules: indices 0 and 3 need no key and disable the field, 1
    ''' requires a key, and 2 takes an optional key. Any other index leaves the current state
    ''' unchanged.
    ''' </summary>
    Private Sub WebSrv_SelectedIndexChanged(sender As Object, e As EventArgs) Handles GrdSrv.SelectedIndexChanged
        '
        'Configuration
        '
        If GrdSrv.SelectedIndex = 0 Then
            KeyReq = False : GrdApi.Enabled = False
        ElseIf GrdSrv.SelectedIndex = 1 Then
            KeyReq = True : GrdApi.Enabled = True
        ElseIf GrdSrv.SelectedIndex = 2 Then
            KeyReq = False : GrdApi.Enabled = True
        ElseIf GrdSrv.SelectedIndex = 3 Then
            KeyReq = False : GrdApi.Enabled = False
        End If
        '
    End Sub
    '
    'Worker Events
    '
    Private Sub MethodChanged(sender As Object, e As EventArgs) Handles GrdMth.CheckedChanged, TilMth.CheckedChanged
        '
        'Preconditioning
        '
        GrdLbs.Enabled = GrdMth.Checked : GrdSrv.Enabled = GrdMth.Checked
        ' The grid-only controls, including the key field, follow the grid method; the tile-only
        ' controls follow the tile method.
        GrdLba.Enabled = GrdMth.Checked : GrdApi.Enabled = GrdMth.Checked
        GrdLbi.Enabled = GrdMth.Checked : GrdLbr.Enabled = GrdMth.Checked
        GrdInt.Enabled = GrdMth.Checked : GrdPik.Enabled = GrdMth.Checked
        TilLbz.Enabled = TilMth.Checked : TilZom.Enabled = TilMth.Checked
        TilLbr.Enabled = TilMth.Checked : TilPik.Enabled = TilMth.Checked
        ' The single-line If puts both statements under Then, so the tile method never needs a
        ' key. Otherwise the server rules are applied again, because the line above enabled GrdApi
        ' for every server.
        If TilMth.Checked Then KeyReq = False : GrdApi.Enabled = False Else WebSrv_SelectedIndexChanged(Nothing, Nothing)
        '
    End Sub
End Class
