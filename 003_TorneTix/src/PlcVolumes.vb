' Computes stage–storage tables from LWPOLYLINE contours at different elevations, shows them in
' the form's grid, and can draw a stage–volume graph as a block. Contours come from a named
' drawing group picked in GrpLst or from an on-screen selection wrapped in a temporary group, and
' both paths call ProcessSet. ProcessSet chooses ElevAreaData (average end area between levels) or
' ContVolData (Civil 3D TIN volume surfaces) by the TbrMth text, writes the rows and stores
' elevation and cumulative volume pairs in GraLst. GraphGenerate then reads GraLst together with
' the HorDiv, ElvInc and SclFac settings, which Load reads from the registry and FormClosing
' writes back.
Option Strict Off
Option Explicit On
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices

Public Class PlcVolumes
    '
    Private Structure AverageArea
        ''' <summary>
        ''' Per-elevation result of the average end area method. RecAre is the net contour area at
        ''' this elevation and AvgAre the mean of it and the level below. CmpThk is the height above
        ''' that level and StaDep the height above the lowest level. RecVol is the volume of that
        ''' slice and TotVol the running total up to here. Only RecAre and StaDep are set for the
        ''' lowest level; the rest stay zero.
        ''' </summary>
        Dim RecAre As Double
        Dim AvgAre As Double
        Dim CmpThk As Double
        Dim StaDep As Double
        Dim RecVol As Double
        Dim TotVol As Double
    End Structure
    '
    Private Structure ContVolume
        ''' <summary>
        ''' Per-elevation result of the surface method, with the same meaning for CmpThk, StaDep,
        ''' RecVol and TotVol as in AverageArea; the lowest level keeps all four at zero.
        ''' </summary>
        Dim CmpThk As Double
        Dim StaDep As Double
        Dim RecVol As Double
        Dim TotVol As Double
    End Structure
    '
    Private ObjKey As String = "PlcVolCal"
    ''' <summary>
    ''' A single pair is reused for every graph point: Item1 is set to an elevation and Item2 to the
    ''' cumulative volume before each add to GraLst.
    ''' </summary>
    Private GraRec As New DotNetSupp.GenDouble.DoublePair
    ''' <summary>
    ''' Elevation and cumulative volume pairs, rebuilt by ProcessSet in ascending elevation and read
    ''' by GraphGenerate; the graph button does nothing while the list is empty.
    ''' </summary>
    Private GraLst As New List(Of DotNetSupp.GenDouble.DoublePair)
    ''' <summary>
    ''' Group name to preselect on load, given as it appears in GrpLst, without the DSCG_ prefix.
    ''' </summary>
    Public UseGrp As String = ""
    '
    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        '
        Me.Close()
        '
    End Sub
    '
    Private Sub GrpLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpLst.SelectedIndexChanged
        '
        If DotNetSupp.GenStrings.IsValid(GrpLst.Text) = True Then
            '
            Dim DspLay = "DSCG_" + GrpLst.Text
            '
            Using ActTrn = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                '
                Dim TxtGrp = SupExtGroup.GroupByName(DspLay)
                '
                ProcessSet(TxtGrp.ObjectId)
                '
                ActTrn.Commit()
                '
            End Using
            '
        End If
        '
    End Sub
    '
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        '
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "TbrMth", TbrMth.Text)
        ' Settings are saved under the same C3DTools key and value names that MainForm_Load reads
        ' back, so the four names must stay in step.
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "HorDiv", HorDiv.Text)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "ElvInc", ElvInc.Text)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "SclFac", SclFac.Text)
        '
    End Sub
    '
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape closes the form, and FormClosing still saves the settings.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub
    '
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) = True Then
            '
            DotNetSupp.GenForms.SetDark(Me, AppSupport.AppUseBlu)
            '
        End If
        '
        If Debugger.IsAttached = False Then
            ' The product prefix is added to the caption only outside a debugging session.
            Me.Text = "C3DTools " + Me.Text
        End If
        '
        TbrMth.Text = CStr(DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "TbrMth", "ContourArea"))
        '
        HorDiv.Text = CStr(DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "HorDiv", "1000"))
        ' Defaults apply when nothing is stored yet: 1000 volume units per horizontal grid step,
        ' 1.0 elevation units per vertical grid step and a block scale of 10.
        Me.ElvInc.Text = CStr(DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "ElvInc", "1.0"))
        Me.SclFac.Text = CStr(DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "SclFac", "10.0"))
        '
        Using ActTrn = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            '
            For Each GrpNam As String In SupExtGroup.GroupList()
                '
                GrpLst.Items.Add(GrpNam.Substring(5))
                '
            Next
            '
            GrpLst.Enabled = (GrpLst.Items.Count > 0)
            '
            ActTrn.Commit()
            '
        End Using
        '
        Me.GraStr.Enabled = False
        ' Lets the form see Escape in MainForm_KeyDown even when a child control has focus.
        Me.KeyPreview = True
        ' List entries have their first five characters removed by Substring(5), matching the
        ' five-character DSCG_ prefix that GrpLst_SelectedIndexChanged adds back. When UseGrp
        ' matches an entry, setting Text selects it and raises that handler, which fills the grid.
        If DotNetSupp.GenStrings.IsValid(Me.UseGrp) = True Then Me.GrpLst.Text = Me.UseGrp
        '
    End Sub
    '
    Private Sub SelPol_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelPol.Click
        '
        Me.Hide()
        '
        Me.Enabled = False
        '
        SupExtEditor.ActEdt.WriteMessage(vbLf + "DS> Select Polylines ...")
        '
        Dim FltLst As New List(Of TypedValue)
        ' Only lightweight polylines can be picked, which is what ElevAreaData and ContVolData
        ' read as Polyline.
        FltLst.Add(New TypedValue(DxfCode.Start, "LWPOLYLINE"))
        Dim SelTyp = New SelectionFilter(FltLst.ToArray)
        '
        Dim SelSet = SupExtEditor.ActEdt.GetSelection(SelTyp)
        ' On cancel or an empty selection nothing is recomputed and the grid keeps its previous
        ' rows. On success the group list selection is cleared first, so the results are not tied
        ' to a listed group.
        If SelSet.Status = PromptStatus.OK Then
            '
            Me.GrpLst.SelectedIndex = -1
            '
            Dim NewGrp As Autodesk.AutoCAD.DatabaseServices.ObjectId = ObjectId.Null
            '
            Using ActTrn = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                '
                Dim NewKey As String = DotNetSupp.GenDateTime.DateTimeKey(Nothing)
                ' ProcessSet works from a group id, so the picked polylines are wrapped in a
                ' temporary group named by a date-time key.
                Dim NewSet = SupExtGroup.GroupAdd(NewKey, "")
                SupExtGroup.AddObjectIds(NewSet, SelSet.Value.GetObjectIds)
                '
                ProcessSet(NewSet.ObjectId)
                '
                NewSet.Erase()
                ' The temporary group is erased in the same transaction after processing, so it is
                ' gone once committed; the polylines it held stay in the drawing.
                NewSet.Dispose()
                '
                ActTrn.Commit()
                '
            End Using
            '
        End If
        '
        Me.Enabled = True
        ' The form is re-enabled and shown again whether or not the selection succeeded.
        Me.Show()
        '
    End Sub
    '
    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' ObjKey doubles as the help topic key.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
    '
    Private Sub TbrBro_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrBro.Click
        ' Every export button hands over the grid as currently filled, so each reflects the last
        ' ProcessSet run.
        SupExtDataGrid.SendToBrowser(WrkGrd)
    End Sub
    '
    Private Sub TbrCpy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        SupExtDataGrid.SendToClipboard(WrkGrd)
    End Sub
    '
    Private Sub TbrExl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        SupExtDataGrid.SendToExcel(WrkGrd, False)
    End Sub
    '
    Private Sub TbrGra_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrGra.Click
        ' HorDiv and ElvInc are used as loop steps and divisors in GraphGenerate, so a zero in
        ' either blocks drawing, as does an empty GraLst.
        If GraLst.Count > 0 AndAlso DotNetSupp.GenStrings.ToDouble(ElvInc.Text) <> 0.0 AndAlso DotNetSupp.GenStrings.ToDouble(HorDiv.Text) <> 0.0 Then
            GraphGenerate()
        End If
    End Sub
    '
    Private Sub TbrMth_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrMth.SelectedIndexChanged
        '
        If DotNetSupp.GenStrings.IsValid(GrpLst.Text) = True Then
            ' Recomputes the current group with the newly chosen method. Results from an ad hoc
            ' selection have no group name and are not recomputed.
            GrpLst_SelectedIndexChanged(Nothing, Nothing)
        End If
        '
    End Sub
    '
    Private Sub TbrSav_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrSav.Click
        SupExtDataGrid.SendToFile(WrkGrd)
    End Sub
    '
    Private Sub TbrTbl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
        SupExtDataGrid.SendToTable(WrkGrd)
    End Sub
    '
    Private Sub TbrWrd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(WrkGrd, False)
    End Sub
    '
    Private Sub ProcessSet(ByVal PrcOid As Autodesk.AutoCAD.DatabaseServices.ObjectId)
        '
        Me.WrkGrd.SuspendLayout()
        ' Columns are cleared too, because the two methods use different column sets. GraLst is
        ' cleared so the graph always matches the rows shown.
        Me.WrkGrd.Rows.Clear()
        Me.WrkGrd.Columns.Clear()
        GraLst.Clear()
        '
        If TbrMth.Text = "ContourArea" Then
            '
            SupExtDataGrid.ColumnAdd(WrkGrd, "Contour", GetType(System.Double), 6, "0.00")
            ' Columns follow AverageArea after the Contour elevation key: RecAre, AvgAre, CmpThk,
            ' StaDep, RecVol and TotVol, in the order of the cell indices used below.
            SupExtDataGrid.ColumnAdd(WrkGrd, "Area", GetType(System.Double), 6, "0.00")
            SupExtDataGrid.ColumnAdd(WrkGrd, "AvgArea", GetType(System.Double), 6, "0.00")
            SupExtDataGrid.ColumnAdd(WrkGrd, "Thick", GetType(System.Double), 6, "0.00")
            SupExtDataGrid.ColumnAdd(WrkGrd, "Depth", GetType(System.Double), 6, "0.00")
            SupExtDataGrid.ColumnAdd(WrkGrd, "Volume", GetType(System.Double), 6, "0.00")
            SupExtDataGrid.ColumnAdd(WrkGrd, "Cumulative", GetType(System.Double), 6, "0.00")
            '
            Dim ElvLst = ElevAreaData(PrcOid, Nothing)
            '
            For Each KvpVal In ElvLst
                '
                Dim RowIdx = Me.WrkGrd.Rows.Add()
                '
                Me.WrkGrd(0, RowIdx).Value = KvpVal.Key
                ' Area is shown for every level, including the lowest.
                Me.WrkGrd(1, RowIdx).Value = KvpVal.Value.RecAre
                '
                If RowIdx > 0 Then
                    ' Interval values need a level below, so they start at the second row.
                    Me.WrkGrd(2, RowIdx).Value = KvpVal.Value.AvgAre
                    Me.WrkGrd(3, RowIdx).Value = KvpVal.Value.CmpThk
                    Me.WrkGrd(4, RowIdx).Value = KvpVal.Value.StaDep
                    Me.WrkGrd(5, RowIdx).Value = KvpVal.Value.RecVol
                    Me.WrkGrd(6, RowIdx).Value = KvpVal.Value.TotVol
                Else
                    ' The lowest level has no interval, so its remaining cells stay empty and are
                    ' greyed.
                    For Clmx = 2 To Me.WrkGrd.ColumnCount - 1
                        Me.WrkGrd(Clmx, Me.WrkGrd.Rows.Count - 1).Style.BackColor = Color.LightGray
                    Next
                End If
                '
                GraRec.Item1 = KvpVal.Key
                ' The lowest level contributes zero volume, so the graph starts at the bottom
                ' elevation with no storage.
                GraRec.Item2 = KvpVal.Value.TotVol
                GraLst.Add(GraRec)
                '
            Next
            '
        ElseIf TbrMth.Text = "TrueVolume" Then
            '
            SupExtDataGrid.ColumnAdd(WrkGrd, "Elevation", GetType(System.Double), 6, "0.00")
            ' Columns follow ContVolume after the Elevation key; this method has no area columns.
            SupExtDataGrid.ColumnAdd(WrkGrd, "Thick", GetType(System.Double), 6, "0.00")
            SupExtDataGrid.ColumnAdd(WrkGrd, "Depth", GetType(System.Double), 6, "0.00")
            SupExtDataGrid.ColumnAdd(WrkGrd, "Volume", GetType(System.Double), 6, "0.00")
            SupExtDataGrid.ColumnAdd(WrkGrd, "Cumulative", GetType(System.Double), 6, "0.00")
            '
            Dim ElvLst = ContVolData(PrcOid)
            '
            For Each KvpVal In ElvLst
                '
                Dim RowIdx = Me.WrkGrd.Rows.Add()
                '
                Me.WrkGrd(0, RowIdx).Value = KvpVal.Key
                '
                If RowIdx > 0 Then
                    Me.WrkGrd(1, RowIdx).Value = KvpVal.Value.CmpThk
                    Me.WrkGrd(2, RowIdx).Value = KvpVal.Value.StaDep
                    Me.WrkGrd(3, RowIdx).Value = KvpVal.Value.RecVol
                    Me.WrkGrd(4, RowIdx).Value = KvpVal.Value.TotVol
                Else
                    ' Same greying of the lowest row, starting at column 1 because there are no
                    ' area columns.
                    For Clmx = 1 To Me.WrkGrd.ColumnCount - 1
                        Me.WrkGrd(Clmx, Me.WrkGrd.Rows.Count - 1).Style.BackColor = Color.LightGray
                    Next
                End If
                '
                GraRec.Item1 = KvpVal.Key
                GraRec.Item2 = KvpVal.Value.TotVol
                GraLst.Add(GraRec)
                '
            Next
            '
        End If
        '
        Me.WrkGrd.CurrentCell = Nothing
        ' Clearing CurrentCell leaves no cell highlighted, and layout resumes only after all rows
        ' are in.
        Me.WrkGrd.AutoResizeColumns()
        Me.WrkGrd.ResumeLayout()
        '
        Me.GraStr.Enabled = True
        '
    End Sub
    '
    Private Function ElevAreaData(PrcOid As ObjectId, PikPnt As Point3d) As Dictionary(Of Double, AverageArea)
        '
        Dim PlyLst As New List(Of Polyline)
        '
        Dim ObjTst As DBObject = PrcOid.GetObject(OpenMode.ForRead)
        '
        If DotNetSupp.GenStrings.SplitLast(ObjTst.GetType.ToString(), "") = "Group" Then
            '
            Dim ObjGrp = PrcOid.GetObject(OpenMode.ForRead)
            '
            For Each ObjOid In SupExtGroup.ObjectIds(ObjGrp)
                '
                Dim PlyEnt = ObjOid.GetObject(OpenMode.ForRead)
                '
                PlyLst.Add(PlyEnt)
                '
            Next
            '
        ElseIf SupExtPoint3d.IsValid(PikPnt) = True Then
            '
            Dim PndSur As Autodesk.Civil.DatabaseServices.Surface = PrcOid.GetObject(OpenMode.ForWrite)
            '
            Dim SurSty As Autodesk.Civil.DatabaseServices.Styles.SurfaceStyle = PndSur.StyleId.GetObject(OpenMode.ForRead)
            Dim ConInt = SurSty.ContourStyle.MinorContourInterval
            '
            Dim PikElv = PndSur.FindElevationAtXY(PikPnt.X, PikPnt.Y)
            Dim CtrLst = CivCommon.ExtractContoursAt(PndSur, PikElv)
            '
        End If
        '
        Dim ElvAvgLst = New Dictionary(Of Double, AverageArea)
        '
        If PlyLst.Count > 0 Then
            '
            Dim ElvLst = New Dictionary(Of Double, Double)
            '
            Dim PlyElvLst As New List(Of Double)
            ' Each polyline's elevation is collected and sorted ascending, so levels are processed
            ' from the lowest up and PlyElvLst(0) is the base level used for depth.
            For Each PlyItm In PlyLst
                DotNetSupp.GenDouble.CheckAdd(PlyElvLst, PlyItm.Elevation)
            Next
            PlyElvLst.Sort()
            '
            For Each PlyElv In PlyElvLst
                ' A polyline belongs to a level only when its Elevation equals it exactly, so
                ' 100.0 and 100.0001 are separate levels. A single polyline at a level supplies
                ' its own area directly.
                Dim PlyCnt As Integer = 0
                Dim RecAre As Double = 0.0
                For Each PlyItm In PlyLst
                    If PlyItm.Elevation.Equals(PlyElv) = True Then
                        RecAre = PlyItm.Area
                        PlyCnt += 1
                    End If
                Next
                If PlyCnt = 1 Then
                    ElvLst.Add(PlyElv, RecAre)
                Else
                    Dim CurLst As New List(Of Curve)
                    For Each PlyItm In PlyLst
                        If PlyItm.Elevation.Equals(PlyElv) = True Then
                            CurLst.Add(CType(PlyItm, Curve))
                        End If
                    Next
                    Dim NetAre As Double = 0.0
                    ' Several contours share this elevation. A curve that no other curve encloses
                    ' is added, and a curve inside another is subtracted as an island. An outer
                    ' ring of 100 that encloses an island of 20 gives a net area of 100 - 20 = 80.
                    For DecIdx = 0 To CurLst.Count - 1
                        ' For the current curve, EncLst records whether each other curve at the
                        ' same level encloses it.
                        Dim EncLst As New List(Of Boolean)
                        Dim DecCur = CurLst(DecIdx)
                        For EncIdx = 0 To CurLst.Count - 1
                            If EncIdx.Equals(DecIdx) = False Then
                                Dim EncCur = CurLst(EncIdx)
                                EncLst.Add(SupExtCurve.Encloses(EncCur, DecCur))
                            End If
                        Next
                        If DotNetSupp.GenBoolean.AllFalse(EncLst) = True Then
                            NetAre += DecCur.Area
                        Else
                            NetAre -= DecCur.Area
                        End If
                    Next
                    ElvLst.Add(PlyElv, NetAre)
                End If
                '
            Next
            '
            Dim TotVol As Double = 0.0
            '
            Dim ItmCnt As Integer = 0
            ' PrvAre and PrvElv carry the level below from one pass to the next. AvgVol stays zero
            ' until the second level, so adding it to TotVol for the first level changes nothing.
            Dim PrvAre As Double = 0.0
            Dim PrvElv As Double = 0.0
            Dim AvgVol As Double = 0.0
            '
            Dim ElvPos = New Dictionary(Of Double, Double)
            For Each KvpVal In ElvLst
                ' Abs keeps every stored area positive. Two separate rings of 30 and 50 give 80.
                ElvPos.Add(KvpVal.Key, System.Math.Abs(KvpVal.Value))
            Next
            '
            For Each KvpVal In ElvPos
                '
                Dim ElvDat As New AverageArea
                '
                ElvDat.RecAre = KvpVal.Value
                ' Depth is measured from the lowest elevation, not from the level below.
                ElvDat.StaDep = KvpVal.Key - PlyElvLst(0)
                '
                If ItmCnt > 0 Then
                    ElvDat.CmpThk = KvpVal.Key - PrvElv
                    ElvDat.AvgAre = (PrvAre + KvpVal.Value) * 0.5
                    ' Levels 100, 101 and 102 with areas 50, 70 and 90 give slices (50+70)/2*1 =
                    ' 60 and (70+90)/2*1 = 80. TotVol therefore reads 60 then 140, and StaDep
                    ' reads 1 then 2.
                    AvgVol = (KvpVal.Value + PrvAre) * 0.5 * (KvpVal.Key - PrvElv)
                    ElvDat.RecVol = AvgVol
                    ' TotVol here still holds the total up to the level below, so this row shows
                    ' the slice added once, and the same slice is then added to the running total.
                    ElvDat.TotVol = TotVol + AvgVol
                End If
                '
                ElvAvgLst.Add(KvpVal.Key, ElvDat)
                TotVol += AvgVol
                PrvAre = KvpVal.Value
                PrvElv = KvpVal.Key
                ItmCnt += 1
                '
            Next
            '
        End If
        '
        Return ElvAvgLst
        '
    End Function
    '
    Private Function ContVolData(GrpOid As Autodesk.AutoCAD.DatabaseServices.ObjectId) As Dictionary(Of Double, ContVolume)
        '
        Dim ElvLst As New List(Of Double)
        '
        Dim PlyLst As New List(Of Polyline)
        '
        Dim ElvVol = New Dictionary(Of Double, ContVolume)
        '
        Dim ObjTst As DBObject = GrpOid.GetObject(OpenMode.ForRead)
        ' Members are read only when GrpOid is a Group; otherwise PlyLst stays empty and an empty
        ' dictionary is returned.
        If DotNetSupp.GenStrings.SplitLast(ObjTst.GetType.ToString(), "") = "Group" Then
            Dim ObjGrp = GrpOid.GetObject(OpenMode.ForRead)
            For Each ObjOid In SupExtGroup.ObjectIds(ObjGrp)
                ' Each member is converted to Polyline on assignment; under Option Strict Off a
                ' member of another type raises a cast error at run time.
                Dim PlyEnt As Polyline = ObjOid.GetObject(OpenMode.ForRead)
                DotNetSupp.GenDouble.CheckAdd(ElvLst, PlyEnt.Elevation)
                PlyLst.Add(PlyEnt)
            Next
        End If
        '
        ElvLst.Sort()
        '
        If PlyLst.Count > 0 Then
            '
            Dim DteTim = Now
            ' CumTem sums thicknesses into the depth, PrvVol holds the previous cumulative fill
            ' and RecVol keeps the running sum of slices.
            Dim CumTem As Double = 0.0
            Dim PrvVol As Double = 0.0
            Dim RecVol As Double = 0.0
            Dim PrvElv As Double = 0.0
            '
            Dim CivDoc = CivilApplication.ActiveDocument
            '
            If CivilApplication.ActiveDocument.Styles.SurfaceStyles.Contains("Border Only") = False Then
                ' The Border Only surface style is created when missing and is used for every
                ' temporary surface created below.
                CivilApplication.ActiveDocument.Styles.SurfaceStyles.Add("Border Only")
            End If
            '
            Dim SurSty = CivilApplication.ActiveDocument.Styles.SurfaceStyles("Border Only")
            ' Each temporary surface name embeds a DateTimeKey value, and contour surfaces add the
            ' elevation in front of it.
            Dim SurNam = "PND[" + DotNetSupp.GenDateTime.DateTimeKey(Nothing) + "]"
            '
            Dim BasSur = Autodesk.Civil.DatabaseServices.TinSurface.Create(SurNam, SurSty)
            Dim BasTin As Autodesk.Civil.DatabaseServices.TinSurface = BasSur.GetObject(OpenMode.ForWrite)
            Dim ObjOids As New ObjectIdCollection
            For Each PlyEnt In PlyLst
                If PlyEnt.Elevation.Equals(ElvLst(0)) Then
                    ObjOids.Add(PlyEnt.ObjectId)
                End If
            Next
            BasTin.ContoursDefinition.AddContours(ObjOids, 1.0, 1.0, 0.5, 0.0)
            BasTin.Rebuild()
            ' The lowest level gets a zeroed ContVolume, matching the greyed first row. It is then
            ' removed from ElvLst so the loop below handles each higher level once.
            ElvVol.Add(ElvLst(0), New ContVolume)
            PrvElv = ElvLst(0)
            ElvLst.RemoveAt(0)
            '
            For Each CtrElv In ElvLst
                ObjOids = New ObjectIdCollection
                For Each PlyEnt In PlyLst
                    If PlyEnt.Elevation.Equals(CtrElv) Then
                        ObjOids.Add(PlyEnt.ObjectId)
                    End If
                Next
                ' Contours of this level are added to the base surface, so it gathers every level
                ' from the bottom up to the current one.
                BasTin.ContoursDefinition.AddContours(ObjOids, 1.0, 1.0, 0.5, 0.0)
                '
                For CtrIdx = 0 To BasTin.BoundariesDefinition.Count - 1
                    BasTin.BoundariesDefinition.RemoveAt(CtrIdx)
                Next
                BasTin.BoundariesDefinition.AddBoundaries(ObjOids, 1.0, Autodesk.Civil.SurfaceBoundaryType.DataClip, True)
                BasTin.Rebuild()
                '
                Dim CtrNam As String = CtrElv.ToString() + SurNam
                '
                Dim CtrSur = Autodesk.Civil.DatabaseServices.TinSurface.Create(CtrNam, SurSty)
                Dim CtrTin As Autodesk.Civil.DatabaseServices.TinSurface = CtrSur.GetObject(OpenMode.ForWrite)
                CtrTin.ContoursDefinition.AddContours(ObjOids, 1.0, 1.0, 0.5, 0.0)
                CtrTin.BoundariesDefinition.AddBoundaries(ObjOids, 1.0, Autodesk.Civil.SurfaceBoundaryType.DataClip, True)
                CtrTin.Rebuild()
                '
                Dim VolNam = DotNetSupp.GenDateTime.DateTimeKey(Nothing)
                ' The volume surface compares the base with the flat top. Its fill volume, where
                ' the top lies above the base, is the storage below this elevation inside the
                ' contour.
                Dim VolSur = TinVolumeSurface.Create(VolNam, BasTin.ObjectId, CtrTin.ObjectId, SurSty)
                Dim VolTin As Autodesk.Civil.DatabaseServices.TinVolumeSurface = VolSur.GetObject(OpenMode.ForWrite)
                VolTin.Rebuild()
                '
                Dim VolPrp = VolTin.GetVolumeProperties()
                '
                Dim VolObj = New ContVolume
                ' UnadjustedFillVolume is cumulative from the bottom, so the slice is its growth
                ' since the previous level. Fills of 40 then 100 give RecVol 40 and 60 and TotVol
                ' 40 and 100, so TotVol equals the current fill.
                VolObj.RecVol = VolPrp.UnadjustedFillVolume - PrvVol
                VolObj.CmpThk = CtrElv - PrvElv
                CumTem += VolObj.CmpThk
                VolObj.StaDep = CumTem
                RecVol += VolObj.RecVol
                VolObj.TotVol = RecVol
                '
                ElvVol.Add(CtrElv, VolObj)
                '
                VolTin.Erase()
                ' The volume and flat surfaces are erased on each pass; the base surface is kept
                ' across passes and erased after the loop.
                CtrTin.Erase()
                '
                PrvVol = VolObj.TotVol
                PrvElv = CtrElv
                '
            Next
            '
            BasTin.Erase()
            '
        End If
        '
        Return ElvVol
        '
    End Function
    '
    Public Sub GraphGenerate()
        '
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        '
        Dim OriPnt = New PromptPointOptions(vbCrLf + "DS> Graph Lower Left:")
        ' The form is hidden while the lower-left point is picked. Afterwards it is shown again
        ' and the view regenerated, whether or not a point was given.
        Dim OriRes = SupExtEditor.ActEdt.GetPoint(OriPnt)
        '
        If OriRes.Status = PromptStatus.OK Then
            '
            Using TrnAct = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                '
                Dim Modspc As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                '
                Dim BlkKey = DotNetSupp.GenDateTime.DateTimeKey(Nothing)
                Dim BlkOid = SupExtDatabase.BlockAdd(SupExtDatabase.ActDbs, BlkKey)
                Dim BlkTbl As BlockTableRecord = BlkOid.GetObject(OpenMode.ForWrite)
                '
                Dim UntNam = SupExtUnits.UnitName(-1)
                '
                Dim MinElv = Double.MaxValue
                ' These hold the elevation range of GraLst. After the loop, MaxVol holds the
                ' cumulative volume of the last entry, which is the highest level.
                Dim MaxElv = Double.MinValue
                Dim MaxVol = 0.0
                For Each GraItm In GraLst
                    MinElv = Math.Min(MinElv, GraItm.Item1)
                    MaxElv = Math.Max(MaxElv, GraItm.Item1)
                    MaxVol = CDbl(GraItm.Item2)
                Next
                '
                Dim ElvCol As Integer = 8
                ' ElvOff is the gap, in block units, between the grid and its labels.
                Dim ElvOff As Double = 0.1
                ' The lower and upper grid elevations come from rounding MinElv and MaxElv by the
                ' elevation increment, with the increment negated for the lower bound.
                Dim ElvIro As Double = DotNetSupp.GenDouble.RoundBy(MinElv, -DotNetSupp.GenStrings.ToDouble(ElvInc.Text))
                Dim ElvTop As Double = DotNetSupp.GenDouble.RoundBy(MaxElv, +DotNetSupp.GenStrings.ToDouble(ElvInc.Text))
                '
                Dim StaDiv As Double = DotNetSupp.GenStrings.ToDouble(HorDiv.Text)
                ' StaVol is the volume at the right edge of the grid, rounded by one horizontal
                ' step. One block unit across stands for HorDiv volume units, so with HorDiv 1000
                ' a volume of 12000 plots at x = 12.
                Dim StaVol As Double = DotNetSupp.GenDouble.RoundBy(MaxVol, DotNetSupp.GenStrings.ToDouble(HorDiv.Text))
                '
                Dim VolMin As Double = Double.MaxValue
                ' Text height is in block units before the block scale; the two titles use 1.5
                ' times this.
                Dim VolHei As Double = 0.5
                '
                BlkTbl.Origin = New Point3d(0, ElvIro, 0)
                '
                Dim EleLft As Double = DotNetSupp.GenDouble.Negative(ElvOff)
                ' ElvLin is the x of StaVol, where each elevation grid line ends. The block base
                ' point was set to (0, ElvIro), so the picked point lands on the lower-left corner
                ' at zero volume and the lowest grid elevation.
                Dim ElvLin As Double = DotNetSupp.GenDouble.DivideBy(StaVol, DotNetSupp.GenStrings.ToDouble(HorDiv.Text))
                '
                For ElvOrd As Double = ElvIro To ElvTop Step DotNetSupp.GenStrings.ToDouble(ElvInc.Text)
                    '
                    Dim LinEnt As Line = SupExtBlockRec.AddLine(BlkTbl, EleLft, ElvOrd, ElvLin, ElvOrd).GetObject(OpenMode.ForWrite)
                    ' Grid lines and labels go on layer 0 in colour 8. Their y values are
                    ' elevations used as drawn.
                    LinEnt.LayerId = SupExtDatabase.ActDbs.LayerZero
                    LinEnt.ColorIndex = ElvCol
                    Dim ElvTxt As MText = SupExtBlockRec.AddMtext(BlkTbl, New Point3d(EleLft - ElvOff, ElvOrd, 0), 0, AttachmentPoint.MiddleRight, ElvOrd.ToString("0.0")).GetObject(OpenMode.ForWrite)
                    VolMin = Math.Min(VolMin, ElvTxt.GeometricExtents.MinPoint.X)
                    ElvTxt.LayerId = SupExtDatabase.ActDbs.LayerZero
                    ElvTxt.ColorIndex = ElvCol
                    ElvTxt.TextHeight = VolHei
                    '
                Next
                '
                For VolPos As Double = 0.0 To StaVol Step DotNetSupp.GenStrings.ToDouble(HorDiv.Text)
                    '
                    Dim VolCol As Integer = 8
                    ' There is one vertical grid line per HorDiv of volume, from zero to StaVol;
                    ' StaVol 12000 with HorDiv 1000 gives 13 lines at x = 0 to 12.
                    Dim VolOff As Double = DotNetSupp.GenDouble.DivideBy(VolPos, DotNetSupp.GenStrings.ToDouble(HorDiv.Text))
                    '
                    Dim VolLin As Line = SupExtBlockRec.AddLine(BlkTbl, VolOff, ElvIro - ElvOff, VolOff, ElvTop).GetObject(OpenMode.ForWrite)
                    VolLin.LayerId = SupExtDatabase.ActDbs.LayerZero
                    VolLin.ColorIndex = VolCol
                    '
                Next
                '
                For VolPos As Double = 0.0 To StaVol Step DotNetSupp.GenDouble.MultiplyBy(DotNetSupp.GenStrings.ToDouble(HorDiv.Text), 5)
                    '
                    Dim VolCol As Integer = 8
                    ' Volume labels go on every fifth grid line, below the lowest one, so the
                    ' example above labels 0, 5000 and 10000 at x = 0, 5 and 10.
                    Dim VolOff As Double = DotNetSupp.GenDouble.DivideBy(VolPos, DotNetSupp.GenStrings.ToDouble(HorDiv.Text))
                    Dim VolTxt As MText = SupExtBlockRec.AddMtext(BlkTbl, New Point3d(VolOff, ElvIro - DotNetSupp.GenDouble.MultiplyBy(ElvOff, 2), 0), 0, AttachmentPoint.TopCenter, VolPos.ToString("0.0")).GetObject(OpenMode.ForWrite)
                    VolTxt.LayerId = SupExtDatabase.ActDbs.LayerZero
                    VolTxt.ColorIndex = VolCol
                    VolTxt.TextHeight = VolHei
                    '
                Next
                '
                Dim VolPts As New List(Of Point3d)
                Dim VolPnt As Point3d
                '
                For Each GraItm In GraLst
                    '
                    VolPnt = New Point3d(DotNetSupp.GenDouble.DivideBy(GraItm.Item2, DotNetSupp.GenStrings.ToDouble(HorDiv.Text)), GraItm.Item1, 0)
                    VolPts.Add(VolPnt)
                    '
                Next
                '
                Dim VolSpl = SupExtBlockRec.AddSpline(BlkTbl, VolPts)
                VolSpl.LineWeight = LineWeight.LineWeight030
                VolSpl.LayerId = SupExtDatabase.ActDbs.LayerZero
                '
                Dim HorTxt As MText = SupExtBlockRec.AddMtext(BlkTbl, New Point3d(DotNetSupp.GenDouble.DivideBy(DotNetSupp.GenDouble.MultiplyBy(StaVol, 0.5), DotNetSupp.GenStrings.ToDouble(HorDiv.Text)), DotNetSupp.GenDouble.Subtract(ElvIro, 1.0), 0), 0, AttachmentPoint.TopCenter, "Storage in Cubic " & UntNam).GetObject(OpenMode.ForWrite)
                ' The axis title sits centred one unit below ElvIro, and the graph title is
                ' centred 0.5 above ElvTop.
                HorTxt.TextHeight = VolHei * 1.5
                '
                Dim GraTxt As MText = SupExtBlockRec.AddMtext(BlkTbl, New Point3d(DotNetSupp.GenDouble.DivideBy(DotNetSupp.GenDouble.MultiplyBy(StaVol, 0.5), DotNetSupp.GenStrings.ToDouble(HorDiv.Text)), DotNetSupp.GenDouble.Add(ElvTop, 0.5), 0), 0, AttachmentPoint.BottomCenter, "Stage Volume Graph").GetObject(OpenMode.ForWrite)
                GraTxt.TextHeight = VolHei * 1.5
                '
                Dim BlkRef = New BlockReference(OriRes.Value, BlkTbl.ObjectId)
                ' The block is inserted at the picked point and scaled uniformly by SclFac, so
                ' every block unit is multiplied by SclFac in the drawing.
                BlkRef.ScaleFactors = New Scale3d(DotNetSupp.GenStrings.ToDouble(SclFac.Text))
                ModSpc.AppendEntity(BlkRef)
                ' The new reference must be registered with the transaction so that it is kept on
                ' commit.
                TrnAct.AddNewlyCreatedDBObject(BlkRef, True)
                '
                TrnAct.Commit()
                '
            End Using
            '
        End If
        '
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
        SupExtEditor.ActEdt.Regen()
        '
    End Sub
    '
End Class
