' Collects figures for each selected parcel and catchment, such as counts of block references
' inside its boundary and TIN or volume surface statistics clipped to it, and writes them as
' Double fields into an entity data set whose name gets a "PS¦" prefix. Loading the form fills
' name-to-ObjectId dictionaries for sites, catchments, blocks, surfaces and existing tables, and
' choosing a site fills the parcel list. Grid rows hold a checked flag, a process, an object name
' and a field name, and .fpp files save and reload these rows as comma-separated lines. Accept
' runs three transactions in a fixed order: a measuring pass that is aborted, a committed pass
' that rebuilds surfaces, and a committed pass that writes the data. The ExtVal dictionary carries
' results from the first pass to the third.
#Region " Imports "

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports System.Collections.Generic
Imports System.IO
Imports System.Text
Imports DotNetSupp

#End Region

Partial Public Class FigAcquireProps

    ''' <summary>
    ''' Stays True while the form loads, so the site selection handler does nothing until Load has
    ''' filled SitDic and finishes by choosing the first site itself.
    ''' </summary>
    Private IsInit As Boolean = True
    Private DatDic As New Dictionary(Of String, Double)

    ''' <summary>
    ''' The block, catchment, parcel, site and surface dictionaries map display names to ObjectIds.
    ''' Accept resolves list selections and grid object names through them.
    ''' </summary>
    Private BlkDic As New Dictionary(Of String, ObjectId)
    Private CatDic As New Dictionary(Of String, ObjectId)
    Private ParDic As New Dictionary(Of String, ObjectId)
    Private SitDic As New Dictionary(Of String, ObjectId)
    Private SurDic As New Dictionary(Of String, ObjectId)
    ''' <summary>
    ''' Keys are the table names found at load time and every value is ObjectId.Null. Only the keys
    ''' are used, to tell whether the chosen table already exists.
    ''' </summary>
    Private TblDic As New Dictionary(Of String, ObjectId)

    ''' <summary>
    ''' Key passed to the help viewer by ShoHlp_Click.
    ''' </summary>
    Private ObjKey As String = "ParPusPrp"

    ''' <summary>
    ''' Reports a message and leaves the form open when the table name is invalid or the grid is
    ''' empty. When no parcel or catchment is selected it also does nothing and keeps the form open.
    ''' On success it closes the form.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click

        ' TblLst.Text may be a listed table or a newly typed name. The third pass prefixes it and
        ' creates the set if it is new.
        If GenStrings.IsValid(TblLst.Text) Then
            If PrmGrd.RowCount > 0 Then
                ' Parcel ids come first, then catchment ids. The same list drives both the
                ' measuring pass and the writing pass, so both walk the entities in the same
                ' order.
                Dim AllIds As New List(Of ObjectId)
                For Each ParObj In ParLst.SelectedItems
                    AllIds.Add(ParDic(CStr(ParObj)))
                Next
                For Each CatObj In CatLst.SelectedItems
                    AllIds.Add(CatDic(CStr(CatObj)))
                Next
                If AllIds.Count > 0 Then
                    ' Values are keyed by the AsString text of the entity id, a dash, the object
                    ' name, a dash, then the process name, e.g. the id text then "-EG-SurFltAre".
                    ' The third pass rebuilds the same key from each grid row.
                    Dim ExtVal As New Dictionary(Of String, String)
                    '
                    '     Create Temp Data From Selected Entities
                    '
                    Using AcTrns As Transaction = ActDbs.TransactionManager.StartTransaction ' Enclose in Transaction
                        ' Opened for write because each temporary boundary polyline is appended
                        ' here, and opened for read of its contents because the block count walks
                        ' every entity in it.
                        Dim AcMspObj As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                        For Each TmpId As ObjectId In AllIds
                            Dim AllVrt As New List(Of Vertex3d)
                            ' The trailing dash keeps the id text apart from the object name in
                            ' every ExtVal key.
                            Dim EntKey As String = AsString(TmpId) & "-"
                            ' Only these two DXF class names yield vertices. Any other class
                            ' leaves AllVrt empty, and the entity is skipped by the Count check
                            ' below.
                            Select Case TmpId.ObjectClass.DxfName
                                Case "AECC_CATCHMENT"
                                    Dim Cat As Catchment = CType(TmpId.GetObject(OpenMode.ForRead), Catchment)
                                    Dim ThrVrt As Point3d
                                    ' Catchment boundary points become vertices with no bulge, so
                                    ' the clip outline runs straight between points.
                                    For Each ThrPnt As Point3d In Cat.BoundaryPolyline3d
                                        ThrVrt = CType(ThrPnt, Point3d)
                                        AllVrt.Add(New Vertex3d(ThrVrt))
                                    Next
                                    Dim EntNam As String = Cat.Name
                                Case "AECC_PARCEL"
                                    Dim AcPly As Polyline = Nothing
                                    Dim Par As Parcel = CType(TmpId.GetObject(OpenMode.ForRead), Parcel)
                                    ' The parcel base curve keeps its bulges, so arc segments stay
                                    ' arcs in the temporary polyline.
                                    Using AcCrv As Curve = Par.BaseCurve
                                        If TypeOf AcCrv Is Polyline Then
                                            AcPly = CType(AcCrv, Polyline)
                                        ElseIf TypeOf AcCrv Is Polyline3d Then
                                            ' A 3D polyline is converted to a lightweight Polyline
                                            ' so the same vertex and bulge reads work for both
                                            ' kinds of curve.
                                            AcPly = CType(AcCrv, Polyline3d).ToPolyline
                                        End If
                                        For PtNdx As Integer = 0 To AcPly.NumberOfVertices - 1
                                            AllVrt.Add(New Vertex3d(AcPly.GetPoint3dAt(PtNdx), AcPly.GetBulgeAt(PtNdx)))
                                        Next
                                        AcPly.Dispose() : AcPly = Nothing
                                    End Using
                                    Dim EntNam As String = Par.Name
                            End Select
                            If AllVrt.Count > 0 Then
                                Dim BlkRfr As New List(Of String)
                                Dim SurFlt As New List(Of String)

                                ' The argument only reserves capacity. The loop below still adds
                                ' each vertex by index.
                                Dim NewPly As New Polyline(AllVrt.Count)
                                For VrtNdx As Integer = 0 To AllVrt.Count - 1
                                    ' To2D drops Z, so the outline is flat and only its plan shape
                                    ' matters for the clip and the enclosure test.
                                    NewPly.AddVertexAt(VrtNdx, AllVrt(VrtNdx).Point.To2D, AllVrt(VrtNdx).Bulge, 0.0, 0.0)
                                Next
                                ' Closing the polyline makes it a boundary that can enclose points
                                ' and clip a surface.
                                NewPly.Closed = True
                                '
                                '   Need to add Polyline to Model Space, otherwise goes through Boundary Definitions
                                '
                                AcMspObj.AppendEntity(NewPly)
                                ' Registering the polyline with the transaction means the Abort at
                                ' the end of the pass removes it again, so no outline is left in
                                ' the drawing.
                                AcTrns.AddNewlyCreatedDBObject(NewPly, True)
                                ' Encloses tests each block insertion point against this point
                                ' list, which comes from the new polyline with a 0.1 argument.
                                Dim PolPnt As List(Of Point3d) = NewPly.Points(0.1)
                                For OutRow = 0 To PrmGrd.RowCount - 1
                                    ' Column 0 is the check box. Column 1 holds the process,
                                    ' column 2 the block or surface name, and column 3 the target
                                    ' field, matching the order OutAdd and GridLoad use.
                                    If PrmGrd(0, OutRow).Value = True Then
                                        Dim ProStr As String = CStr(PrmGrd(1, OutRow).Value)
                                        Dim ObjStr As String = CStr(PrmGrd(2, OutRow).Value)
                                        Dim FldStr As String = CStr(PrmGrd(3, OutRow).Value)
                                        ' Every process starting with "Blk" stores its result
                                        ' under the BlkInsCnt key. BlkInsCnt is the only such
                                        ' process ProLst offers.
                                        If ProStr.StartsWith("Blk") Then
                                            ' BlkRfr and SurFlt are reset for each entity. Each
                                            ' block or surface is measured once per entity even
                                            ' when several rows name it, which keeps ExtVal.Add
                                            ' from meeting a key twice.
                                            If Not BlkRfr.Contains(ObjStr) Then
                                                If BlkDic.ContainsKey(ObjStr) Then
                                                    Dim InsCnt As Integer = 0
                                                    ' Walks every entity in model space for each block
                                                    ' row, looks only at block references, and counts
                                                    ' those with a matching Name whose insertion point
                                                    ' lies inside the outline. For example, three
                                                    ' references of the block with two inside give 2.
                                                    For Each BlkId As ObjectId In AcMspObj
                                                        If BlkId.ObjectClass.Name = "AcDbBlockReference" Then
                                                            Dim Blk As BlockReference = CType(BlkId.GetObject(OpenMode.ForRead), BlockReference)
                                                            If Blk.Name = ObjStr Then
                                                                If PolPnt.Encloses(Blk.Position) Then
                                                                    InsCnt += 1
                                                                End If
                                                            End If
                                                        End If
                                                    Next
                                                    ' The count is stored as text, as are all ExtVal
                                                    ' values. The third pass writes the text into Double
                                                    ' fields.
                                                    ExtVal.Add(EntKey & ObjStr & "-BlkInsCnt", InsCnt.ToString)
                                                    BlkRfr.Add(ObjStr)
                                                End If
                                            End If
                                        ElseIf ProStr.StartsWith("Sur") Then
                                            If Not SurFlt.Contains(ObjStr) Then
                                                If SurDic.ContainsKey(ObjStr) Then
                                                    Dim SurId As ObjectId = SurDic(ObjStr)
                                                    Dim Sur As Autodesk.Civil.DatabaseServices.Surface = CType(SurId.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Surface)
                                                    ' Existing boundaries are removed from last to first
                                                    ' so each RemoveAt index stays valid while the
                                                    ' collection shrinks. These removals are undone by
                                                    ' the Abort below.
                                                    If Sur.BoundariesDefinition.Count > 0 Then
                                                        For SurNdx As Integer = Sur.BoundariesDefinition.Count - 1 To 0 Step -1
                                                            Sur.BoundariesDefinition.RemoveAt(SurNdx)
                                                        Next
                                                    End If
                                                    ' Clips the surface to the entity outline as a data
                                                    ' clip boundary. The 0.1 is the mid-ordinate
                                                    ' distance the Civil API uses to break arcs into
                                                    ' chords, so property reads below cover only the
                                                    ' area inside the parcel or catchment.
                                                    Sur.BoundariesDefinition.AddBoundaries(ToCollection(NewPly.ObjectId), 0.1, Autodesk.Civil.SurfaceBoundaryType.DataClip, True)
                                                    If Not Sur.IsVolumeSurface Then
                                                        ' A surface that is not a volume surface is cast to
                                                        ' TinSurface. This holds because Load keeps only
                                                        ' TinSurface and TinVolumeSurface in SurDic.
                                                        Dim SurPrp As TerrainSurfaceProperties = CType(Sur, TinSurface).GetTerrainProperties
                                                        ExtVal.Add(EntKey & ObjStr & "-SurFltAre", SurPrp.SurfaceArea2D.ToString)
                                                        ExtVal.Add(EntKey & ObjStr & "-SurSlpAre", SurPrp.SurfaceArea3D.ToString)
                                                        ' Grades are multiplied by 100 to store percentages,
                                                        ' e.g. a minimum grade of 0.025 is stored as 2.5.
                                                        ExtVal.Add(EntKey & ObjStr & "-SurSlpMin", GenDouble.MultiplyBy(SurPrp.MinimumGradeOrSlope, 100.0).ToString)
                                                        ExtVal.Add(EntKey & ObjStr & "-SurSlpMax", GenDouble.MultiplyBy(SurPrp.MaximumGradeOrSlope, 100.0).ToString)
                                                        ExtVal.Add(EntKey & ObjStr & "-SurSlpAvg", GenDouble.MultiplyBy(SurPrp.MeanGradeOrSlope, 100.0).ToString)
                                                        SurFlt.Add(ObjStr)
                                                    Else
                                                        ' Volume surfaces give both adjusted and unadjusted
                                                        ' cut, fill and net volumes within the clip, each
                                                        ' stored under its own process suffix.
                                                        Dim VolPrp As VolumeSurfaceProperties = CType(Sur, TinVolumeSurface).GetVolumeProperties
                                                        ExtVal.Add(EntKey & ObjStr & "-SurAdjCut", VolPrp.AdjustedCutVolume.ToString)
                                                        ExtVal.Add(EntKey & ObjStr & "-SurAdjFil", VolPrp.AdjustedFillVolume.ToString)
                                                        ExtVal.Add(EntKey & ObjStr & "-SurAdjNet", VolPrp.AdjustedNetVolume.ToString)
                                                        ExtVal.Add(EntKey & ObjStr & "-SurStdCut", VolPrp.UnadjustedCutVolume.ToString)
                                                        ExtVal.Add(EntKey & ObjStr & "-SurStdFil", VolPrp.UnadjustedFillVolume.ToString)
                                                        ExtVal.Add(EntKey & ObjStr & "-SurStdNet", VolPrp.UnadjustedNetVolume.ToString)
                                                        SurFlt.Add(ObjStr)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                            AllVrt = Nothing
                        Next
                        ' Aborting discards the temporary polylines and every boundary change made
                        ' to the surfaces. The measured values survive only in ExtVal.
                        AcTrns.Abort()
                    End Using
                    '
                    '   Do Surface Rebuild of TIN surfaces
                    '
                    Using AcTrns As Transaction = ActDbs.TransactionManager.StartTransaction ' Enclose in Transaction
                        Dim SurFlt As New List(Of String)
                        For OutRow = 0 To PrmGrd.RowCount - 1
                            If PrmGrd(0, OutRow).Value = True Then
                                Dim ProStr As String = CStr(PrmGrd(1, OutRow).Value)
                                Dim ObjStr As String = CStr(PrmGrd(2, OutRow).Value)
                                Dim FldStr As String = CStr(PrmGrd(3, OutRow).Value)
                                If ProStr.StartsWith("Sur") Then
                                    If Not SurFlt.Contains(ObjStr) Then
                                        If SurDic.ContainsKey(ObjStr) Then
                                            Dim SurId As ObjectId = SurDic(ObjStr)
                                            Dim Sur As Autodesk.Civil.DatabaseServices.Surface = CType(SurId.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Surface)
                                            ' Opened for write because Rebuild changes the
                                            ' surface.
                                            Sur.Rebuild()
                                            SurFlt.Add(ObjStr)
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        AcTrns.Commit()
                    End Using
                    '
                    '       Acquire Data
                    '
                    Using AcTrns As Transaction = ActDbs.TransactionManager.StartTransaction ' Enclose in Transaction
                        Dim SetNam As String = TblLst.Text
                        ' Adds the prefix only when it is missing, e.g. "FigureExtended" becomes
                        ' "PS¦FigureExtended", while "PS¦FigureExtended" stays as it is.
                        If Not SetNam.StartsWith("PS¦") Then SetNam = "PS¦" & SetNam
                        Dim AllFld As List(Of String)
                        ' The test uses the unprefixed list text. A name that was not among the
                        ' tables found at load time causes the set to be initialised with the
                        ' object types of the selected entities.
                        If Not TblDic.ContainsKey(TblLst.Text) Then
                            Dim AllTyp As New List(Of String)
                            '   Face for Parcels ; Catchment Area for Catchments
                            If ParLst.SelectedItems.Count > 0 Then AllTyp.Add("AeccDbFace")
                            If CatLst.SelectedItems.Count > 0 Then AllTyp.Add("AeccDbCatchmentArea")
                            EntityData.SetDataInit(SetNam, AllTyp)
                        End If
                        ' AllFld is read once and then extended as fields are added, so later
                        ' entities do not add the same field again.
                        AllFld = GenDataTable.FieldNames(EntityData.FieldList(SetNam))
                        For Each EntId As ObjectId In AllIds
                            ' Rebuilds the same id prefix used in the measuring pass. ProStr then
                            ' completes the key, so a row matches only when the process named in
                            ' the grid was measured.
                            Dim EntKey As String = AsString(EntId) & "-"
                            ' This local dictionary hides the class field of the same name, and
                            ' its values are the text gathered in ExtVal.
                            Dim DatDic As New Dictionary(Of String, String)
                            For OutRow = 0 To PrmGrd.RowCount - 1
                                If PrmGrd(0, OutRow).Value = True Then
                                    Dim ProStr As String = CStr(PrmGrd(1, OutRow).Value)
                                    Dim ObjStr As String = CStr(PrmGrd(2, OutRow).Value)
                                    Dim FldStr As String = CStr(PrmGrd(3, OutRow).Value)
                                    Dim PrpKey As String = EntKey & ObjStr & "-" & ProStr
                                    If ExtVal.ContainsKey(PrpKey) Then
                                        ' A missing field is added as Double before any entity
                                        ' uses it, with an empty description.
                                        If Not AllFld.Contains(FldStr) Then
                                            EntityData.FieldAdd(SetNam, FldStr, "Double", "", Nothing)
                                            AllFld.Add(FldStr)
                                        End If
                                        DatDic.Add(FldStr, ExtVal(PrpKey))
                                    End If
                                End If
                            Next
                            ' An entity with no matching values, such as one whose outline gave no
                            ' vertices, gets nothing written to it.
                            If DatDic.Count > 0 Then
                                EntityData.SetDataDict(EntId, SetNam, DatDic)
                            End If
                        Next
                        AcTrns.Commit()
                    End Using
                    ' The form closes only after all three passes have run.
                    Me.Close()
                End If
            Else
                MsgBox("No Output Options Checked !!!")
            End If
        Else
            MsgBox("No Table Name Designated !!!")
        End If

    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
    End Sub

    ''' <summary>
    ''' Works because Load sets KeyPreview, which lets the form see keys before its focused control
    ''' does.
    ''' </summary>
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    ''' <summary>
    ''' Load order matters here. Lists and dictionaries are filled inside one transaction, a saved
    ''' grid is loaded, the process list is offered, and only then is IsInit cleared and the first
    ''' site chosen so parcels load.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '
        '       Set DarkTheme if Theme is Dark
        '
        If SupExtEditor.DarkTheme(ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)
        ' Adds a prefix to the title when no debugger is attached.
        If Not System.Diagnostics.Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text
        Dim StrTim As Date = Now
        EchoString(ActEdt, "DS> Collecting Initial Data  ... ", False)
        ' Lets the command line show the echo before the slower collection begins.
        GenSystem.DoEvents()
        '
        '       Parcels
        '
        Using AcTrns As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim Cid As CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
            '
            '       Find Tables
            '
            Dim TabLst As List(Of String) = EntityData.TableList(ObjectId.Null)
            If TabLst.Count > 0 Then
                TblLst.Items.AddRange(TabLst.ToArray)
                For Each Tab As String In TabLst
                    TblDic.Add(Tab, ObjectId.Null)
                Next
                TblLst.SelectedIndex = 0
            End If
            ' Setting the text after choosing the first item makes "PS¦FigureExtended" the default
            ' table name even when other tables exist.
            TblLst.Text = "PS¦FigureExtended"
            '       Find Build-in Blocks
            BlkDic = SupExtDatabase.BlockDictionary(ActDbs, False, False)
            '
            '       Find All Sites
            '
            For Each SitId As ObjectId In Cid.GetSiteIds
                Dim Sit As Site = SitId.GetObject(OpenMode.ForRead)
                SitDic.Add(Sit.Name, Sit.ObjectId)
                SitLst.Items.Add(Sit.Name)
            Next
            '
            '       Find All Surfaces
            '
            For Each SurId As ObjectId In Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument.GetSurfaceIds
                Dim Sur As Autodesk.Civil.DatabaseServices.Surface = SurId.GetObject(OpenMode.ForRead)
                ' Only TIN and TIN volume surfaces are kept, the two types Accept knows how to
                ' cast and measure.
                If TypeOf Sur Is TinSurface Then
                    SurDic.Add(Sur.Name, SurId)
                ElseIf TypeOf Sur Is TinVolumeSurface Then
                    SurDic.Add(Sur.Name, SurId)
                End If
            Next
            '
            '       Find All Catchments
            '
            Dim AcTyp As New List(Of TypedValue)
            AcTyp.Add(New TypedValue(DxfCode.Start, "AECC_CATCHMENT"))
            Dim AcSel As New SelectionFilter(AcTyp.ToArray)
            ' SelectAll with a DXF start filter gathers every catchment in the drawing without
            ' asking the user, and all of them are then pre-selected.
            Dim PmtSel As PromptSelectionResult = ActEdt.SelectAll(AcSel)
            If PmtSel.Status = PromptStatus.OK Then
                Dim ObjIds() As ObjectId = PmtSel.Value.GetObjectIds
                For Each CatId As ObjectId In ObjIds
                    Dim Cat As Catchment = CType(CatId.GetObject(OpenMode.ForRead), Catchment)
                    CatDic.Add(Cat.Name, Cat.ObjectId)
                    CatLst.Items.Add(Cat.Name)
                Next
                CatAll.PerformClick()
            End If
            AcTrns.Commit()
        End Using
        ' A .fpp file with the same name as the drawing is loaded automatically when it exists.
        Dim FilNam As String = Path.ChangeExtension(DwgFull(ActEdt), ".fpp")
        If File.Exists(FilNam) Then Call GridLoad(FilNam)
        EchoString(ActEdt, "DS> Collecting Initial Data ... " & Now.Subtract(StrTim).TotalSeconds.ToString("0.0000 Seconds"), True)
        GenSystem.DoEvents()
        ' Block processes are offered only if blocks exist, and surface processes only if a TIN or
        ' volume surface was found.
        If BlkDic.Count > 0 Then
            ProLst.Items.Add("BlkInsCnt")
        End If
        If SurDic.Count > 0 Then
            ProLst.Items.Add("SurFltAre")
            ProLst.Items.Add("SurSlpAre")
            ProLst.Items.Add("SurSlpMin")
            ProLst.Items.Add("SurSlpMax")
            ProLst.Items.Add("SurSlpAvg")
            ProLst.Items.Add("SurAdjCut")
            ProLst.Items.Add("SurAdjFil")
            ProLst.Items.Add("SurAdjNet")
            ProLst.Items.Add("SurStdCut")
            ProLst.Items.Add("SurStdFil")
            ProLst.Items.Add("SurStdNet")
        End If
        ' Clearing IsInit before setting SelectedIndex lets the change handler run and fill the
        ' parcel list for the first site.
        IsInit = False
        If SitLst.Items.Count > 0 Then SitLst.SelectedIndex = 0
        KeyPreview = True
    End Sub

    Private Sub MainForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Keeps the object list filling the width left beside the process list, e.g. a 600 wide
        ' grid and a 200 wide list leave 370.
        ObjLst.Width = CInt(PrmGrd.Width - ProLst.Width - 30.0)
    End Sub

    Private Sub OutAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OutAdd.Click
        ' Adds a checked row whose field name is the object name with spaces removed, a dash, then
        ' the process. For example, "Existing Ground" with SurFltAre gives
        ' "ExistingGround-SurFltAre".
        PrmGrd.Rows.Add(New Object() {True, ProLst.Text, ObjLst.Text, GenStrings.StripSpaces(ObjLst.Text) & "-" & ProLst.Text})
    End Sub

    ''' <summary>
    ''' Rebuilds the parcel dictionary and list for the chosen site, then selects every parcel.
    ''' </summary>
    Private Sub SitLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SitLst.SelectedIndexChanged
        If Not IsInit Then
            ParDic.Clear()
            ParLst.Items.Clear()
            Dim AllLst As New List(Of String)
            Using AcTrns As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim SitId As ObjectId = SitDic(SitLst.Text)
                Dim Sit As Site = CType(AcTrns.GetObject(SitId, OpenMode.ForRead), Site)
                ' Skips the parcels of a site whose name starts with "{" or ends with "}", which
                ' leaves the list empty.
                If Not Sit.Name.StartsWith("{") AndAlso Not Sit.Name.EndsWith("}") Then
                    For Each ParId As ObjectId In Sit.GetParcelIds
                        Dim Par As Parcel = CType(AcTrns.GetObject(ParId, OpenMode.ForRead), Parcel)
                        ParDic.Add(Par.Name, Par.ObjectId)
                        AllLst.Add(Par.Name)
                    Next
                End If
                ' Sorting is done on the name list alone. ParDic is keyed by name, so the order
                ' does not affect lookups.
                GenStrings.SortNumericAlpha(AllLst)
                If ParDic.Count > 0 Then
                    For Each ParNam As String In AllLst
                        ParLst.Items.Add(ParNam)
                    Next
                    ParAll.PerformClick()
                End If
                AcTrns.Commit()
            End Using
        End If
    End Sub

#Region " Click Events "

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(ActEdt, ObjKey)
    End Sub

    Private Sub CatAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CatAll.Click
        For i As Integer = 0 To CatLst.Items.Count - 1
            CatLst.SetSelected(i, True)
        Next
    End Sub

    Private Sub CatNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CatNon.Click
        For i As Integer = 0 To CatLst.Items.Count - 1
            CatLst.SetSelected(i, False)
        Next
    End Sub

    Private Sub CatSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CatSel.Click
        ' The form is hidden while the user picks in the drawing and shown again afterwards,
        ' whatever the prompt result.
        FormHide(ActEdt, Me, False)
        Dim AcTyp As New List(Of TypedValue)
        AcTyp.Add(New TypedValue(DxfCode.Start, "AECC_CATCHMENT"))
        Dim AcSel As New SelectionFilter(AcTyp.ToArray)
        Dim PmtSel As PromptSelectionResult = ActEdt.GetSelection(AcSel)
        If PmtSel.Status = PromptStatus.OK Then
            ' A successful pick replaces the current selection with the picked catchments, found
            ' by name in the list.
            CatLst.SelectedItems.Clear()
            Dim TrgIds() As ObjectId = PmtSel.Value.GetObjectIds
            For Each TrgId As ObjectId In TrgIds
                Dim ParCat As Catchment = TrgId.GetObject(OpenMode.ForRead)
                CatLst.SetSelected(CatLst.Items.IndexOf(ParCat.Name), True)
            Next
        End If
        FormShow(ActEdt, Me, False)
    End Sub

    Private Sub ParAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParAll.Click
        For i As Integer = 0 To ParLst.Items.Count - 1
            ParLst.SetSelected(i, True)
        Next
    End Sub

    Private Sub ParNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParNon.Click
        For i As Integer = 0 To ParLst.Items.Count - 1
            ParLst.SetSelected(i, False)
        Next
    End Sub

    ''' <summary>
    ''' Fills the object list to match the process: block names for BlkInsCnt, and surface names for
    ''' any process starting with "Sur". Any other process leaves it empty.
    ''' </summary>
    Private Sub ProLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProLst.SelectedIndexChanged
        ObjLst.Items.Clear()
        If ProLst.Text = "BlkInsCnt" Then
            For Each BlkDat As KeyValuePair(Of String, ObjectId) In BlkDic
                ObjLst.Items.Add(BlkDat.Key)
            Next
        ElseIf ProLst.Text.StartsWith("Sur") Then
            For Each SurDat As KeyValuePair(Of String, ObjectId) In SurDic
                ObjLst.Items.Add(SurDat.Key)
            Next
        End If
        If ObjLst.Items.Count > 0 Then ObjLst.SelectedIndex = 0
    End Sub

    Private Sub TbrLod_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrLod.Click
        Using OfdLod As New OpenFileDialog
            ' Load and save both default to the drawing folder and a .fpp file with the drawing's
            ' name, the same file Load reads automatically.
            OfdLod.Filter = "Figure Push Parameters (*.fpp)|*.fpp"
            OfdLod.Title = "Select Data File"
            OfdLod.InitialDirectory = DwgPath(ActEdt)
            OfdLod.FileName = Path.ChangeExtension(DwgFull(ActEdt), ".fpp")
            If OfdLod.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Call GridLoad(OfdLod.FileName)
            End If
        End Using
    End Sub

    Private Sub TbrSav_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrSav.Click
        Using SfdSav As New SaveFileDialog
            SfdSav.Filter = "Figure Push Parameters (*.fpp)|*.fpp"
            SfdSav.Title = "Specify Data File"
            SfdSav.InitialDirectory = DwgPath(ActEdt)
            SfdSav.FileName = Path.ChangeExtension(DwgFull(ActEdt), ".fpp")
            If SfdSav.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Call GridSave(SfdSav.FileName)
            End If
        End Using
    End Sub

    Private Sub TbrExl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrExl.Click
        ' The remaining toolbar buttons send the parameter grid to the external outputs of the
        ' support library.
        SupExtDataGrid.SendToExcel(PrmGrd, False)
    End Sub
    Private Sub TbrPrt_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrPrt.Click
        SupExtDataGrid.SendToBrowser(PrmGrd)
    End Sub
    Private Sub TbrTbl_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrTbl.Click
        SupExtDataGrid.SendToTable(PrmGrd)
    End Sub
    Private Sub TbrWrd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(PrmGrd, False)
    End Sub

#End Region

#Region " Private Sub "

    ''' <summary>
    ''' Appends rows to the grid without clearing it. Each line is split on commas into check flag,
    ''' process, object and field, each trimmed.
    ''' </summary>
    Private Sub GridLoad(ByVal FilNam As String)
        Using AcStrmRd As New StreamReader(FilNam, Encoding.Default)
            Do While AcStrmRd.Peek >= 0
                Dim StrLin As String = AcStrmRd.ReadLine
                Dim StrArr As New List(Of String)(StrLin.Split(","c))
                Dim NewRow As Integer = PrmGrd.Rows.Add
                ' The flag is converted back from the text GridSave wrote, such as "True".
                PrmGrd(0, NewRow).Value = GenStrings.ToBoolean(StrArr(0).Trim)
                PrmGrd(1, NewRow).Value = StrArr(1).Trim
                PrmGrd(2, NewRow).Value = StrArr(2).Trim
                PrmGrd(3, NewRow).Value = StrArr(3).Trim
            Loop
            AcStrmRd.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Writes one line per row as four comma-joined values in column order, the format GridLoad
    ''' reads. Both use Encoding.Default, so the file is read with the encoding it was written in.
    ''' </summary>
    Private Sub GridSave(ByVal FilNam As String)
        Using AcStrmWr As New StreamWriter(FilNam, False, System.Text.Encoding.Default)
            For OutRow = 0 To PrmGrd.RowCount - 1
                AcStrmWr.WriteLine("{0},{1},{2},{3}", PrmGrd(0, OutRow).Value, PrmGrd(1, OutRow).Value, PrmGrd(2, OutRow).Value, PrmGrd(3, OutRow).Value)
            Next
            AcStrmWr.Close()
        End Using
    End Sub

#End Region

End Class
