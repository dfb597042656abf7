' Computes a stage–storage table for closed polylines that sit at different elevations, shows it
' in a grid, and can draw it as a graph block. The polylines come either from a listed group or
' from an on-screen selection wrapped in a temporary group. ProcessSet takes that group's ObjectId
' and sends it to one of two calculations, chosen by TbrMth: ElevAreaData (average of successive
' areas times thickness) or ContVolData (temporary Civil 3D TIN and volume surfaces). Each row is
' also stored as an (elevation, cumulative volume) pair in GraLst, which GraphGenerate later
' reads. Input settings are loaded from the registry when the form opens and written back when it
' closes.
Imports DotNetSupp

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.BoundaryRepresentation
Imports Autodesk.AutoCAD.EditorInput

Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices.Styles

Imports System.IO

Public Class PlcVolumes

#Region " Public variables "

    ''' <summary>
    ''' One row of the average-area method: area at this elevation, mean of this and the previous
    ''' area, elevation step from the previous contour, height above the lowest contour, volume of
    ''' that step, and running total.
    ''' </summary>
    Private Structure AverageArea
        Public RecAre As Double
        Public AvgAre As Double
        Public CmpThk As Double
        Public StaDep As Double
        Public RecVol As Double
        Public TotVol As Double
    End Structure

    ''' <summary>
    ''' One row of the surface method: the same fields as AverageArea, without the two area fields.
    ''' </summary>
    Private Structure ContVolume
        Public CmpThk As Double
        Public StaDep As Double
        Public RecVol As Double
        Public TotVol As Double
    End Structure

    ''' <summary>
    ''' Used as the registry subkey for the saved settings and as the topic passed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "PlcVolCal" 'Used for Register and Help File

    ''' <summary>
    ''' A single pair, refilled before each GraLst.Add in ProcessSet.
    ''' </summary>
    Dim GraRec As New GenDouble.DoublePair
    ''' <summary>
    ''' Pairs of (elevation, cumulative volume) in grid-row order. ProcessSet rebuilds the list,
    ''' GraphGenerate reads it, and TbrGra_Click only draws when it holds at least one pair.
    ''' </summary>
    Dim GraLst As New List(Of GenDouble.DoublePair)

#End Region

#Region " Form initialization "

    ''' <summary>
    ''' The final argument of each RegGetValue call is the default used when no value has been saved
    ''' yet, for example 1000 volume units per horizontal graph division.
    ''' </summary>
    Private Sub MainForm_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load

        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then SetDark(Me, AppSupport.AppUseBlu)

        If Not Debugger.IsAttached Then Text = "C3DTools " & Text

        TbrMth.Text = RegGetValue("C3DTools", ObjKey, "TbrMth", "ContourArea")
        HorDiv.Text = RegGetValue("C3DTools", ObjKey, "HorDiv", "1000")
        ElvInc.Text = RegGetValue("C3DTools", ObjKey, "ElvInc", "1.0")
        SclFac.Text = RegGetValue("C3DTools", ObjKey, "SclFac", "10.0")

        Using AppTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            Dim GrpNam As String

            ' Each listed name drops its first five characters. GrpLst_SelectedIndexChanged puts
            ' "DSCG_" back in front, so this assumes every group name has a five-character prefix.
            For Each GrpNam In SupExtGroup.GroupList
                GrpLst.Items.Add(GrpNam.Substring(5))
            Next

            GrpLst.Enabled = GrpLst.Items.Count > 0

            AppTrn.Commit()

        End Using

        ' Stays disabled until ProcessSet has filled GraLst.
        GraStr.Enabled = False

        ' Makes key presses reach MainForm_KeyDown first, so Escape closes the form even while a
        ' control has focus.
        Me.KeyPreview = True

        ' Lets the caller preselect a group by setting UseGrp before the form loads.
        If GenStrings.IsValid(UseGrp) Then GrpLst.Text = UseGrp

    End Sub

#End Region

#Region " Form termination "

    ''' <summary>
    ''' Saves the values exactly as typed; they are read back at the next load.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        RegPutValue("C3DTools", ObjKey, "TbrMth", TbrMth.Text)
        RegPutValue("C3DTools", ObjKey, "HorDiv", HorDiv.Text)
        RegPutValue("C3DTools", ObjKey, "ElvInc", ElvInc.Text)
        RegPutValue("C3DTools", ObjKey, "SclFac", SclFac.Text)

    End Sub

    Private Sub MainForm_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = System.Windows.Forms.Keys.Escape Then Me.Close()

    End Sub

    Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs)

        Me.Close()

    End Sub

#End Region

#Region " Tool Menu Strip "

    ''' <summary>
    ''' Group name, without its prefix, that MainForm_Load places in GrpLst.
    ''' </summary>
    Public UseGrp As String = ""

    ''' <summary>
    ''' Also called with Nothing arguments by TbrMth_SelectedIndexChanged, to recompute the current
    ''' group with the newly chosen method.
    ''' </summary>
    Private Sub GrpLst_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles GrpLst.SelectedIndexChanged

        If GenStrings.IsValid(GrpLst.Text) Then

            Dim GrpNam As String = "DSCG_" & GrpLst.Text

            Using AppTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                Dim CrtGrp As Group = SupExtGroup.GroupByName(GrpNam)

                ' ProcessSet runs inside this transaction because the data functions open the
                ' group and its polylines through ObjectId.GetObject.
                ProcessSet(CrtGrp.ObjectId)

                AppTrn.Commit()

            End Using

        End If

    End Sub

    ''' <summary>
    ''' All six export buttons act on whatever WrkGrd currently shows, so they reflect the most
    ''' recent ProcessSet run.
    ''' </summary>
    Private Sub TbrCpy_Click(sender As System.Object, e As System.EventArgs) Handles TbrCpy.Click

        SupExtDataGrid.SendToClipboard(WrkGrd)

    End Sub

    Private Sub TbrSav_Click(sender As System.Object, e As System.EventArgs) Handles TbrSav.Click

        SupExtDataGrid.SendToFile(WrkGrd)

    End Sub

    Private Sub TbrBro_Click(sender As System.Object, e As System.EventArgs) Handles TbrBro.Click

        SupExtDataGrid.SendToBrowser(WrkGrd)

    End Sub

    Private Sub TbrTbl_Click(sender As System.Object, e As System.EventArgs) Handles TbrTbl.Click

        SupExtDataGrid.SendToTable(WrkGrd)

    End Sub

    Private Sub TbrWrd_Click(sender As System.Object, e As System.EventArgs) Handles TbrWrd.Click

        SupExtDataGrid.SendToWord(WrkGrd, False)

    End Sub

    Private Sub TbrExl_Click(sender As System.Object, e As System.EventArgs) Handles TbrExl.Click

        SupExtDataGrid.SendToExcel(WrkGrd, False)

    End Sub

    Private Sub SelPol_Click(sender As System.Object, e As System.EventArgs) Handles SelPol.Click

        ' Hides and disables the form so the drawing can take the selection and the form cannot be
        ' used meanwhile; the last two lines of this method restore it.
        Me.Hide()
        Me.Enabled = False

        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Polylines ...")

        Dim PlySet As List(Of TypedValue) = New List(Of TypedValue)
        ' Only lightweight polylines can be picked, matching the Polyline casts in both data
        ' functions.
        Dim PlyFlt As TypedValue = New TypedValue(DxfCode.Start, "LWPOLYLINE")

        PlySet.Add(PlyFlt)

        Dim PlyFil As SelectionFilter = New SelectionFilter(PlySet.ToArray)

        Dim PlySel As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(PlyFil)

        If PlySel.Status = PromptStatus.OK Then

            ' Clears the listed group so the grid is not shown as belonging to it.
            GrpLst.SelectedIndex = -1

            Dim CrtOid As ObjectId = ObjectId.Null

            Using AppTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                ' The selection is wrapped in a group under a time-based key, because ProcessSet
                ' and the data functions expect a Group id.
                Dim GrpKey As String = DateTimeKey(Nothing)
                Dim NewGrp As Group = SupExtGroup.GroupAdd(GrpKey, "")

                SupExtGroup.AddObjectIds(NewGrp, PlySel.Value.GetObjectIds)

                ProcessSet(NewGrp.ObjectId)

                ' Only the temporary group object is erased, before the commit, so it does not
                ' stay in the drawing; the selected polylines remain.
                NewGrp.Erase()
                NewGrp.Dispose()

                AppTrn.Commit()

            End Using

        End If

        Me.Enabled = True
        Me.Show()

    End Sub

    Private Sub ShoHlp_Click(sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click

        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)

    End Sub

#End Region

#Region " Functions "

    ''' <summary>
    ''' Rebuilds the grid columns and rows, and GraLst, for the group PrcOid using the method named
    ''' in TbrMth. Any other text in TbrMth leaves the grid empty while still enabling GraStr.
    ''' </summary>
    Private Sub ProcessSet(PrcOid As ObjectId)

        WrkGrd.SuspendLayout()

        WrkGrd.Rows.Clear()
        WrkGrd.Columns.Clear()

        GraLst.Clear()

        If TbrMth.Text = "ContourArea" Then

            SupExtDataGrid.ColumnAdd(WrkGrd, "Contour", GetType(System.Double), 6, "0.00")
            SupExtDataGrid.ColumnAdd(WrkGrd, "Area", GetType(System.Double), 6, "0.00")
            SupExtDataGrid.ColumnAdd(WrkGrd, "AvgArea", GetType(System.Double), 6, "0.00")
            SupExtDataGrid.ColumnAdd(WrkGrd, "Thick", GetType(System.Double), 6, "0.00")
            SupExtDataGrid.ColumnAdd(WrkGrd, "Depth", GetType(System.Double), 6, "0.00")
            SupExtDataGrid.ColumnAdd(WrkGrd, "Volume", GetType(System.Double), 6, "0.00")
            SupExtDataGrid.ColumnAdd(WrkGrd, "Cumulative", GetType(System.Double), 6, "0.00")

            ' Nothing here becomes the default Point3d for PikPnt, so the group branch of
            ' ElevAreaData is the one used.
            Dim ElvAry As Dictionary(Of Double, AverageArea) = ElevAreaData(PrcOid, Nothing)
            Dim ElvItr As KeyValuePair(Of Double, AverageArea)
            Dim ColIdx As Integer
            Dim RowIdx As Integer

            For Each ElvItr In ElvAry

                RowIdx = WrkGrd.Rows.Add

                WrkGrd.Item(0, RowIdx).Value = ElvItr.Key
                WrkGrd.Item(1, RowIdx).Value = ElvItr.Value.RecAre

                ' The first row is the lowest contour and has no interval beneath it, so its
                ' interval cells stay empty and are shaded grey.
                If RowIdx > 0 Then

                    WrkGrd.Item(2, RowIdx).Value = ElvItr.Value.AvgAre
                    WrkGrd.Item(3, RowIdx).Value = ElvItr.Value.CmpThk
                    WrkGrd.Item(4, RowIdx).Value = ElvItr.Value.StaDep
                    WrkGrd.Item(5, RowIdx).Value = ElvItr.Value.RecVol
                    WrkGrd.Item(6, RowIdx).Value = ElvItr.Value.TotVol

                Else

                    For ColIdx = 2 To WrkGrd.ColumnCount - 1
                        WrkGrd.Item(ColIdx, WrkGrd.Rows.Count - 1).Style.BackColor = Color.LightGray
                    Next

                End If

                ' The first pair gets TotVol 0, which places the graph curve's start on the
                ' zero-volume axis.
                GraRec.Item1 = ElvItr.Key
                GraRec.Item2 = ElvItr.Value.TotVol
                GraLst.Add(GraRec)

            Next

        ElseIf TbrMth.Text = "TrueVolume" Then

            SupExtDataGrid.ColumnAdd(WrkGrd, "Elevation", GetType(System.Double), 6, "0.00")
            SupExtDataGrid.ColumnAdd(WrkGrd, "Thick", GetType(System.Double), 6, "0.00")
            SupExtDataGrid.ColumnAdd(WrkGrd, "Depth", GetType(System.Double), 6, "0.00")
            SupExtDataGrid.ColumnAdd(WrkGrd, "Volume", GetType(System.Double), 6, "0.00")
            SupExtDataGrid.ColumnAdd(WrkGrd, "Cumulative", GetType(System.Double), 6, "0.00")

            Dim ElvAry As Dictionary(Of Double, ContVolume) = ContVolData(PrcOid)
            Dim ElvItr As KeyValuePair(Of Double, ContVolume)
            Dim ColIdx As Integer
            Dim RowIdx As Integer

            For Each ElvItr In ElvAry

                RowIdx = WrkGrd.Rows.Add

                WrkGrd.Item(0, RowIdx).Value = ElvItr.Key

                If RowIdx > 0 Then

                    WrkGrd.Item(1, RowIdx).Value = ElvItr.Value.CmpThk
                    WrkGrd.Item(2, RowIdx).Value = ElvItr.Value.StaDep
                    WrkGrd.Item(3, RowIdx).Value = ElvItr.Value.RecVol
                    WrkGrd.Item(4, RowIdx).Value = ElvItr.Value.TotVol

                Else

                    For ColIdx = 1 To WrkGrd.ColumnCount - 1
                        WrkGrd.Item(ColIdx, WrkGrd.Rows.Count - 1).Style.BackColor = Color.LightGray
                    Next

                End If

                GraRec.Item1 = ElvItr.Key
                GraRec.Item2 = ElvItr.Value.TotVol
                GraLst.Add(GraRec)

            Next

        End If

        ' Clearing the current cell stops the first cell from showing as selected after the
        ' rebuild.
        WrkGrd.CurrentCell = Nothing
        WrkGrd.AutoResizeColumns()

        WrkGrd.ResumeLayout()

        GraStr.Enabled = True

    End Sub

    ''' <summary>
    ''' Returns one AverageArea per distinct polyline elevation, in ascending order, using the
    ''' average-end-area method. When PrcOid is not a group, ConLst stays empty and the returned
    ''' dictionary is empty.
    ''' </summary>
    Private Function ElevAreaData(PrcOid As ObjectId, PikPnt As Point3d) As Dictionary(Of Double, AverageArea)

        Dim CtrVar As Double
        Dim TinVar As Double

        Dim TinSrf As Autodesk.Civil.DatabaseServices.Surface
        Dim TinSty As SurfaceStyle

        Dim ConLst As List(Of Polyline) = New List(Of Polyline)
        Dim ConObj As DBObject = DirectCast(PrcOid.GetObject(OpenMode.ForRead), DBObject)

        ' Only a Group is read here: every member is cast to Polyline, so any other kind of member
        ' would raise an error.
        If SplitLast(ConObj.GetType.ToString, "") = "Group" Then

            Dim CrtGrp As Group = DirectCast(PrcOid.GetObject(OpenMode.ForRead), Group)
            Dim CrtPlg As Polyline

            For Each ObjOid In SupExtGroup.ObjectIds(CrtGrp)
                CrtPlg = DirectCast(ObjOid.GetObject(OpenMode.ForRead), Polyline)
                ConLst.Add(CrtPlg)
            Next

        ElseIf SupExtPoint3d.IsValid(PikPnt) Then

            TinSrf = DirectCast(PrcOid.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Surface)
            TinSty = DirectCast(TinSrf.StyleId.GetObject(OpenMode.ForRead), SurfaceStyle)

            TinVar = TinSty.ContourStyle.MinorContourInterval

            CtrVar = TinSrf.FindElevationAtXY(PikPnt.X, PikPnt.Y)

            Dim CtrOid As ObjectIdCollection = CivCommon.ExtractContoursAt(TinSrf, CtrVar)

        End If

        Dim RetDic As Dictionary(Of Double, AverageArea) = New Dictionary(Of Double, AverageArea)

        If ConLst.Count > 0 Then

            Dim CtrAre As Double = 0.0
            ' Nothing for a Double is 0.0. CmpThk and RecVol are later reused to hold the previous
            ' elevation and the last interval volume.
            Dim CmpThk As Double = Nothing
            Dim CumVol As Double = 0.0
            Dim RecVol As Double = Nothing

            Dim CrtAry As Dictionary(Of Double, Double) = New Dictionary(Of Double, Double)
            Dim CtrLst As List(Of Double) = New List(Of Double)

            #Region " Generate the List of Contours "

            Dim CrtPly As Polyline

            For Each CrtPly In ConLst
                GenDouble.CheckAdd(CtrLst, CrtPly.Elevation)
            Next

            ' Sorting makes CtrLst(0) the lowest elevation, used as the base for StaDep, and sets
            ' the order in which CrtAry is built.
            CtrLst.Sort()

            Dim CrtIdx As Integer
            Dim AreSum As Double

            For Each CrtVar In CtrLst

                CrtIdx = 0
                AreSum = 0.0

                ' Elevations are compared with exact equality, so 100.0 and 100.0000001 count as
                ' separate contours. CrtIdx ends as the number of polylines at CrtVar.
                For Each CrtPly In ConLst
                    If CrtPly.Elevation.Equals(CrtVar) Then
                        AreSum = CrtPly.Area
                        CrtIdx = CrtIdx + 1
                    End If
                Next

                ' With exactly one polyline at this elevation, its area is used directly.
                If CrtIdx = 1 Then

                    CrtAry.Add(CrtVar, AreSum)

                Else

                    Dim CrtLst As List(Of Curve) = New List(Of Curve)

                    For Each CrtPly In ConLst
                        If CrtPly.Elevation.Equals(CrtVar) Then
                            CrtLst.Add(CrtPly)
                        End If
                    Next

                    #Region " Sort Polylines At Same Elevation "

                    Dim CrtCrv As Curve
                    Dim AreTmp As Double = 0.0
                    Dim EncBol As List(Of Boolean)

                    ' For each curve, EncBol records whether each of the other curves at the same
                    ' elevation encloses it.
                    For CrtIdx = 0 To CrtLst.Count - 1

                        EncBol = New List(Of Boolean)
                        CrtCrv = CrtLst(CrtIdx)

                        For CnxIdx = 0 To CrtLst.Count - 1
                            If Not CnxIdx.Equals(CrtIdx) Then
                                Dim CnxCrv As Curve = CrtLst(CnxIdx)
                                EncBol.Add(SupExtCurve.Encloses(CnxCrv, CrtCrv))
                            End If
                        Next

                        If GenBoolean.AllFalse(EncBol) Then
                            ' A curve that no other curve at this elevation encloses is added, and
                            ' a curve inside another is subtracted as an island. Example: outer
                            ' 500 around inner 100 gives +500 - 100 = 400; disjoint curves are
                            ' each added, giving their total.
                            AreTmp = AreTmp + CrtCrv.Area
                        Else
                            AreTmp = AreTmp - CrtCrv.Area
                        End If

                    Next

                    #End Region

                    ' Keys are added in ascending order; the loops below assume the dictionaries
                    ' return entries in the order they were added.
                    CrtAry.Add(CrtVar, AreTmp)

                End If

            Next

            #End Region

            Dim EntIdx As Integer = 0
            Dim EntAly As Dictionary(Of Double, Double) = New Dictionary(Of Double, Double)
            Dim EntVar As AverageArea

            For Each CrtPrs In CrtAry
                ' Math.Abs guards the sign of each summed set, so stored areas are never negative.
                EntAly.Add(CrtPrs.Key, Math.Abs(CrtPrs.Value))
            Next

            ' Example with areas 200, 400 and 600 at elevations 100, 101 and 102: the rows get
            ' volumes 0, (200+400)/2×1=300 and (400+600)/2×1=500, with totals 0, 300 and 800.
            For Each CrtPrs In EntAly

                EntVar = New AverageArea

                EntVar.RecAre = CrtPrs.Value
                ' Height above the lowest contour, e.g. 102 − 100 = 2.
                EntVar.StaDep = CrtPrs.Key - CtrLst(0)

                ' The first entry keeps zero for its average area, thickness and volumes, because
                ' there is no lower contour.
                If EntIdx > 0 Then

                    EntVar.CmpThk = CrtPrs.Key - CmpThk
                    EntVar.AvgAre = (CtrAre + CrtPrs.Value) * 0.5
                    RecVol = ((CrtPrs.Value + CtrAre) * 0.5) * (CrtPrs.Key - CmpThk)
                    EntVar.RecVol = RecVol
                    EntVar.TotVol = CumVol + RecVol

                End If

                RetDic.Add(CrtPrs.Key, EntVar)

                ' This runs after the Add, so TotVol is this row's volume plus the totals of
                ' earlier rows. On the first pass RecVol is still 0.
                CumVol = CumVol + RecVol
                CtrAre = CrtPrs.Value
                CmpThk = CrtPrs.Key
                EntIdx = EntIdx + 1

            Next

        End If

        Return RetDic

    End Function

    ''' <summary>
    ''' Returns one ContVolume per distinct polyline elevation in the group, measured with TIN
    ''' surfaces. A low surface is built up contour by contour; at each higher elevation, a volume
    ''' surface between it and a surface at that level gives the fill volume to that level.
    ''' </summary>
    Private Function ContVolData(GrpOid As ObjectId) As Dictionary(Of Double, ContVolume)

        Dim CntLst As List(Of Double) = New List(Of Double)
        Dim EntLst As List(Of Polyline) = New List(Of Polyline)
        Dim OutDic As Dictionary(Of Double, ContVolume) = New Dictionary(Of Double, ContVolume)

        Dim AppObj As DBObject = GrpOid.GetObject(OpenMode.ForRead)

        If SplitLast(AppObj.GetType.ToString, "") = "Group" Then

            Dim CrtGrp As Group = GrpOid.GetObject(OpenMode.ForRead)
            Dim CrtPly As Polyline

            For Each EntOid In SupExtGroup.ObjectIds(CrtGrp)
                CrtPly = EntOid.GetObject(OpenMode.ForRead)
                GenDouble.CheckAdd(CntLst, CrtPly.Elevation)
                EntLst.Add(CrtPly)
            Next

        End If

        ' Sorted so CntLst(0) is the lowest elevation, which seeds the low surface.
        CntLst.Sort()

        If EntLst.Count > 0 Then

            Dim CrtNow As DateTime = Now

            Dim CumDep As Double = 0.0
            Dim CumVol As Double = 0.0
            Dim PrvVol As Double
            Dim CrtRec As ContVolume
            Dim CrtCtv As Double
            Dim CrdDep As Double

            Dim CntOid As ObjectIdCollection

            Dim CivSrf As CivilDocument = CivilApplication.ActiveDocument

            ' Makes sure the "Border Only" style exists, because every temporary surface below is
            ' created with it.
            If Not CivilApplication.ActiveDocument.Styles.SurfaceStyles.Contains("Border Only") Then
                CivilApplication.ActiveDocument.Styles.SurfaceStyles.Add("Border Only")
            End If

            #Region " Get Surface Style and Create Surface "

            Dim SrfSty As ObjectId = CivilApplication.ActiveDocument.Styles.SurfaceStyles.Item("Border Only")
            ' The time-based key keeps the surface name unique; the name is also reused as the
            ' suffix for each high surface.
            Dim SrfNam As String = "PND[" & DateTimeKey(Nothing) & "]"
            Dim SrfNew As ObjectId = TinSurface.Create(SrfNam, SrfSty)

            #End Region

            #Region " Create Lowest Surface for Contour Volume "

            ' The low surface starts with only the lowest-elevation polylines and gains one
            ' elevation's polylines per loop pass.
            Dim LowSrf As TinSurface = DirectCast(SrfNew.GetObject(OpenMode.ForWrite), TinSurface)
            Dim LowOid As ObjectIdCollection = New ObjectIdCollection
            Dim CrtPly As Polyline

            For Each CrtPly In EntLst
                If CrtPly.Elevation.Equals(CntLst(0)) Then
                    LowOid.Add(CrtPly.ObjectId)
                End If
            Next

            LowSrf.ContoursDefinition.AddContours(LowOid, 1, 1, 0.5, 0)
            LowSrf.Rebuild()

            ' The lowest elevation gets an all-zero record, which ProcessSet shades as having no
            ' interval.
            OutDic.Add(CntLst(0), Nothing)
            CrdDep = CntLst(0)
            ' Removing the base elevation leaves the loop below with only the higher contours.
            CntLst.RemoveAt(0)
            PrvVol = 0.0

            #End Region

            ' Elevations are handled in ascending order; PrvVol and CrdDep carry values from the
            ' previous pass.
            For Each CrtCtv In CntLst

                CntOid = New ObjectIdCollection
                For Each CrtPly In EntLst
                    If CrtPly.Elevation.Equals(CrtCtv) Then
                        CntOid.Add(CrtPly.ObjectId)
                    End If
                Next

                ' Adds this elevation's polylines to the low surface, then replaces its outer
                ' boundary with them so the surface is limited to this contour's outline.
                LowSrf.ContoursDefinition.AddContours(CntOid, 1, 1, 0.5, 0)

                For CpyInt = 0 To LowSrf.BoundariesDefinition.Count - 1
                    LowSrf.BoundariesDefinition.RemoveAt(CpyInt)
                Next

                LowSrf.BoundariesDefinition.AddBoundaries(CntOid, 1, SurfaceBoundaryType.Outer, True)
                LowSrf.Rebuild()

                '***** Create HighSurf for Contour Volume *****

                Dim HigNam As String = CrtCtv.ToString & SrfNam
                Dim HigSrf As TinSurface
                Dim HigOid As ObjectId

                ' The name starts with the elevation text, so each pass gets a different name.
                HigOid = TinSurface.Create(HigNam, SrfSty)
                HigSrf = DirectCast(HigOid.GetObject(OpenMode.ForWrite), TinSurface)

                HigSrf.ContoursDefinition.AddContours(CntOid, 1, 1, 0.5, 0)
                HigSrf.BoundariesDefinition.AddBoundaries(CntOid, 1, SurfaceBoundaryType.Outer, True)
                HigSrf.Rebuild()

                '***** Create Volume Surface to Control Volume Retrieval *****

                Dim VolNam As String = DateTimeKey(Nothing)
                ' The fill volume is read from a volume surface whose base is the low surface and
                ' whose comparison is the high surface.
                Dim VolOid As ObjectId = TinVolumeSurface.Create(VolNam, LowSrf.ObjectId, HigSrf.ObjectId, SrfSty)
                Dim VolSrf As TinVolumeSurface = DirectCast(VolOid.GetObject(OpenMode.ForWrite), TinVolumeSurface)
                VolSrf.Rebuild()

                Dim VolPrp As VolumeSurfaceProperties = VolSrf.GetVolumeProperties

                CrtRec = Nothing
                ' PrvVol is the previous total, so this row gets only the increase. Example: fill
                ' volumes of 100 then 250 give RecVol 100 and then 150, with totals 100 and 250.
                CrtRec.RecVol = VolPrp.UnadjustedFillVolume - PrvVol
                ' Example: elevations 100, 101 and 103 give thicknesses 1 and 2; CumDep turns
                ' these into depths 1 and 3.
                CrtRec.CmpThk = CrtCtv - CrdDep
                CumDep = CumDep + CrtRec.CmpThk
                CrtRec.StaDep = CumDep
                CumVol = CumVol + CrtRec.RecVol
                CrtRec.TotVol = CumVol

                OutDic.Add(CrtCtv, CrtRec)

                ' The volume and high surfaces are erased after each pass; the low surface is kept
                ' because later passes build on it.
                VolSrf.Erase()
                HigSrf.Erase()

                PrvVol = CrtRec.TotVol
                CrdDep = CrtCtv

            Next

            LowSrf.Erase()

        End If

        Return OutDic

    End Function

    ''' <summary>
    ''' Draws the GraLst pairs as a graph inside a new block and inserts it at a picked point. Y is
    ''' the elevation in drawing units; X is cumulative volume divided by HorDiv. The result is
    ''' scaled by SclFac.
    ''' </summary>
    Sub GraphGenerate()

        ' The form is hidden so the point can be picked in the drawing, and shown again at the
        ' end, whether or not a point was picked.
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)

        Dim InsPro As PromptPointOptions = New PromptPointOptions(vbCrLf & "DS> Graph Lower Left:")
        Dim PlcPnt As PromptPointResult = SupExtEditor.ActEdt.GetPoint(InsPro)

        If PlcPnt.Status = PromptStatus.OK Then

            Using AppTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                Dim ModSpc As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

                #Region " Initialize Variables "

                Dim BlcKey As String = DateTimeKey(Nothing)
                Dim BlcOid As ObjectId = SupExtDatabase.BlockAdd(SupExtDatabase.ActDbs, BlcKey)
                Dim BlcTbl As BlockTableRecord = BlcOid.GetObject(OpenMode.ForWrite)
                Dim EndExt As Point3d
                Dim TxtBeg As Point3d
                Dim CurOid As ObjectId

                Dim HorLin As Line
                Dim VerLin As Line
                Dim CurTxt As MText
                Dim GraTxt As MText
                Dim CurCnt As GenDouble.DoublePair

                Dim StaPth As List(Of Point3d)
                Dim GraPth As Spline
                Dim DepTot As Double
                Dim VolUnt As String
                Dim DefCol As Integer
                Dim OffVal As Double
                Dim HorVal As Double
                Dim HorEnd As Double
                Dim LinSrt As Double
                Dim LinEnd As Double
                Dim LinPos As Double
                Dim EndVol As Double
                Dim ElvEnd As Double
                Dim BegVol As Double
                Dim ComTxt As Double
                Dim ElvBeg As Double
                Dim TxtTmp As Double

                #End Region

                #Region " Get Extents of Data "

                VolUnt = SupExtUnits.UnitName(SupExtUnits.UnitEnum.AllCad)
                EndVol = Double.MaxValue
                BegVol = Double.MinValue
                DepTot = 0.0

                ' EndVol collects the lowest elevation and BegVol the highest. Because GraLst is
                ' in ascending order, DepTot ends as the total at the top elevation.
                For Each CurCnt In GraLst
                    EndVol = Math.Min(EndVol, CurCnt.Item1)
                    BegVol = Math.Max(BegVol, CurCnt.Item1)
                    DepTot = CurCnt.Item2
                Next

                #End Region

                #Region " Define Graph Axis Values "

                DefCol = 8
                OffVal = 0.1

                ' The lower and upper elevation limits are rounded with increments of opposite
                ' sign taken from ElvInc.
                ElvBeg = GenDouble.RoundBy(EndVol, -GenStrings.ToDouble(ElvInc.Text))
                ElvEnd = GenDouble.RoundBy(BegVol, +GenStrings.ToDouble(ElvInc.Text))

                HorVal = GenStrings.ToDouble(HorDiv.Text)
                ' HorEnd is the total volume rounded by HorDiv and sets the length of the volume
                ' axis.
                HorEnd = GenDouble.RoundBy(DepTot, GenStrings.ToDouble(HorDiv.Text))

                TxtTmp = Double.MaxValue
                ComTxt = 0.5

                With BlcTbl
                    ' The block origin is set at (0, ElvBeg), so the picked point marks the lowest
                    ' graph elevation on the zero-volume axis.
                    .Origin = New Point3d(0.0, ElvBeg, 0.0)
                End With

                LinSrt = GenDouble.Negative(OffVal)
                ' Lines run from just left of the zero axis to HorEnd/HorDiv drawing units, e.g.
                ' 5000/1000 = 5.
                LinEnd = GenDouble.DivideBy(HorEnd, GenStrings.ToDouble(HorDiv.Text))

                #End Region

                #Region " Generate Elevation Lines and Labels "

                ' One grey horizontal line and label per ElvInc step from ElvBeg to ElvEnd. A zero
                ' step is prevented by TbrGra_Click.
                For CrtElv = ElvBeg To ElvEnd Step GenStrings.ToDouble(ElvInc.Text)

                    CurOid = SupExtBlockRec.AddLine(BlcTbl, LinSrt, CrtElv, LinEnd, CrtElv)
                    HorLin = CurOid.GetObject(OpenMode.ForWrite)
                    HorLin.LayerId = SupExtDatabase.ActDbs.LayerZero
                    HorLin.ColorIndex = DefCol

                    EndExt = New Point3d(LinSrt - OffVal, CrtElv, 0.0)
                    CurOid = SupExtBlockRec.AddMtext(BlcTbl, EndExt, 0, AttachmentPoint.MiddleRight, CrtElv.ToString("0.0"))
                    CurTxt = CurOid.GetObject(OpenMode.ForWrite)
                    TxtTmp = Math.Min(TxtTmp, CurTxt.GeometricExtents.MinPoint.X)
                    CurTxt.LayerId = SupExtDatabase.ActDbs.LayerZero
                    CurTxt.ColorIndex = DefCol
                    CurTxt.TextHeight = ComTxt

                Next

                #End Region

                #Region " Generate Volume Lines "

                ' One vertical line per HorDiv of volume, at X = volume/HorDiv.
                For CrtHor = 0.0 To HorEnd Step GenStrings.ToDouble(HorDiv.Text)

                    LinPos = GenDouble.DivideBy(CrtHor, GenStrings.ToDouble(HorDiv.Text))
                    CurOid = SupExtBlockRec.AddLine(BlcTbl, LinPos, ElvBeg - OffVal, LinPos, ElvEnd)
                    VerLin = CurOid.GetObject(OpenMode.ForWrite)
                    VerLin.LayerId = SupExtDatabase.ActDbs.LayerZero
                    VerLin.ColorIndex = DefCol

                Next

                #End Region

                #Region " Generate Volume Labels "

                ' Labels are placed every five divisions and show the volume value, not the
                ' drawing X.
                For CrtHor = 0.0 To HorEnd Step GenDouble.MultiplyBy(GenStrings.ToDouble(HorDiv.Text), 5.0)

                    LinPos = GenDouble.DivideBy(CrtHor, GenStrings.ToDouble(HorDiv.Text))
                    TxtBeg = New Point3d(LinPos, ElvBeg - GenDouble.MultiplyBy(OffVal, 2.0), 0.0)
                    CurOid = SupExtBlockRec.AddMtext(BlcTbl, TxtBeg, 0.0, AttachmentPoint.TopCenter, CrtHor.ToString("0.0"))
                    CurTxt = CurOid.GetObject(OpenMode.ForWrite)
                    CurTxt.LayerId = SupExtDatabase.ActDbs.LayerZero
                    CurTxt.ColorIndex = DefCol
                    CurTxt.TextHeight = ComTxt

                Next

                #End Region

                #Region " Expanded Spline Graph "

                StaPth = New List(Of Point3d)

                For Each CurCnt In GraLst
                    ' Example: elevation 102 with total 4500 and HorDiv 1000 gives the spline
                    ' point (4.5, 102).
                    StaPth.Add(New Point3d(GenDouble.DivideBy(CurCnt.Item2, GenStrings.ToDouble(HorDiv.Text)), CurCnt.Item1, 0.0))
                Next

                GraPth = SupExtBlockRec.AddSpline(BlcTbl, StaPth)

                With GraPth
                    .LineWeight = LineWeight.LineWeight030
                    .LayerId = SupExtDatabase.ActDbs.LayerZero
                End With

                #End Region

                #Region " Generate Storage Note and Graph Title "

                ' The axis note is centred horizontally below ElvBeg, and the title is centred
                ' above ElvEnd.
                TxtBeg = New Point3d(GenDouble.DivideBy(GenDouble.MultiplyBy(HorEnd, 0.5), GenStrings.ToDouble(HorDiv.Text)), GenDouble.Subtract(ElvBeg, 1.0), 0.0)

                CurOid = SupExtBlockRec.AddMtext(BlcTbl, TxtBeg, 0, AttachmentPoint.TopCenter, "Storage in Cubic " & VolUnt)
                GraTxt = CurOid.GetObject(OpenMode.ForWrite)
                GraTxt.TextHeight = ComTxt * 1.5

                TxtBeg = New Point3d(GenDouble.DivideBy(GenDouble.MultiplyBy(HorEnd, 0.5), GenStrings.ToDouble(HorDiv.Text)), GenDouble.Add(ElvEnd, 0.5), 0.0)

                CurOid = SupExtBlockRec.AddMtext(BlcTbl, TxtBeg, 0, AttachmentPoint.BottomCenter, "Stage Volume Graph")
                GraTxt = CurOid.GetObject(OpenMode.ForWrite)
                GraTxt.TextHeight = ComTxt * 1.5

                #End Region

                #Region " Insert Point Controlled Block "

                Dim BegIns As BlockReference = New BlockReference(PlcPnt.Value, BlcTbl.ObjectId)

                ' SclFac scales the whole graph equally on every axis, so a scale of 10 makes each
                ' graph unit ten drawing units.
                BegIns.ScaleFactors = New Scale3d(GenStrings.ToDouble(SclFac.Text))

                ModSpc.AppendEntity(BegIns)

                AppTrn.AddNewlyCreatedDBObject(BegIns, True)

                #End Region

                AppTrn.Commit()

            End Using

        End If

        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)

        ' Regen refreshes the display so the committed block reference appears.
        SupExtEditor.ActEdt.Regen()

    End Sub

#End Region

    ''' <summary>
    ''' Draws only when data exists and both steps are non-zero. Both are used as For loop steps and
    ''' as divisors, and with an empty list the elevation extents would keep their Double.MaxValue
    ''' and Double.MinValue starting values.
    ''' </summary>
    Private Sub TbrGra_Click_1(sender As System.Object, e As System.EventArgs) Handles TbrGra.Click

        If GraLst.Count>0 AndAlso GenStrings.ToDouble(ElvInc.Text) <> 0.0 AndAlso GenStrings.ToDouble(HorDiv.Text) <> 0.0 Then GraphGenerate()

    End Sub

    ''' <summary>
    ''' Changing the method recomputes the listed group at once; a selection-based result is not
    ''' recomputed, because its temporary group has already been erased.
    ''' </summary>
    Private Sub TbrMth_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles TbrMth.SelectedIndexChanged

        If GenStrings.IsValid(GrpLst.Text) Then GrpLst_SelectedIndexChanged(Nothing, Nothing)

    End Sub

End Class
