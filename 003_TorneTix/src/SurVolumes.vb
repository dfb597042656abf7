' A Civil 3D dialog that measures cut and fill between a base surface and a comparison surface,
' then lists the volumes and an optional weight in a results grid. Each side has four tabs that
' pick its source: a surface file, points taken from entities on checked layers, a flat rectangle
' at one elevation, or an existing TIN surface in the drawing. CalVol_Click reads both tabs,
' builds or fetches both surfaces, makes a TIN volume surface from them and writes the figures,
' all inside one transaction that it aborts at the end, so nothing made during the run is
' committed. The pick buttons hand their results to the calculation through the corner fields and
' the BasLst and CmpLst selections. Load restores the settings from the registry and closing saves
' them.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles

Imports DotNetSupp

Public Class SurVolumes
    ''' <summary>
    ''' Entities picked with BasBop. When this list has items, SurPtsLayers uses only the entities
    ''' on the checked base layers that are also in it; when it is empty, every entity on those
    ''' layers is used.
    ''' </summary>
    Private BasLst As New List(Of ObjectId)
    Private CmpLst As New List(Of ObjectId)
    ''' <summary>
    ''' Serves as the registry subkey for this dialog's saved settings and as the topic key passed
    ''' to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "SurVolCal"
    '
    Private Sub CalVol_Click(sender As Object, e As EventArgs) Handles CalVol.Click
        ' Runs the whole calculation: it gathers base points and then comparison points, creates
        ' or looks up each surface, builds the volume surface and fills ResGrd. Pts is shared by
        ' both layer branches and is reassigned in each one.
        Dim Pts As List(Of Autodesk.AutoCAD.Geometry.Point3d)
        '
        Me.ResGrd.Rows.Clear()
        '
        Using trn As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim BTR As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            '
            Dim cDoc As CivilDocument = CivilApplication.ActiveDocument
            ' Makes sure the "Border Only" style exists, so the Item lookup below succeeds. The
            ' base, comparison and volume surfaces all use it.
            If cDoc.Styles.SurfaceStyles.Contains("Border Only") = False Then cDoc.Styles.SurfaceStyles.Add("Border Only")
            Dim bSty As ObjectId = cDoc.Styles.SurfaceStyles.Item("Border Only")
            '
            Dim lStr As String = ""
            Dim BasPts As New List(Of Point3d)
            Dim BasId As ObjectId = ObjectId.Null
            '
            Select Case Me.BasCon.SelectedTab.Name
                Case "BasPg1"
                    ' Creates an empty TIN named with a date-time key. Its vertices are added only
                    ' after the Select, once BasPts has been filled.
                    BasId = Autodesk.Civil.DatabaseServices.TinSurface.Create(GenDateTime.DateTimeKey(Nothing), bSty)
                    GenSystem.DoEvents()
                    ' TIN files give their points directly. GRD files are loaded as a grid and
                    ' converted to a TIN first, so both kinds end up as plain point lists. Any
                    ' other type leaves BasPts empty, and the new surface stays without vertices.
                    If ImportType(Me.BasFil.Text) = "TIN" Then
                        Dim TmpSur As New SurfaceModel.TinSurface
                        TmpSur.LoadFile(Me.BasFil.Text)
                        BasPts.AddRange(TmpSur.Points)
                    ElseIf ImportType(Me.BasFil.Text) = "GRD" Then
                        Dim TmpTin As New SurfaceModel.TinSurface
                        Dim TmpGrd As New SurfaceModel.GridSurface
                        TmpGrd.LoadFile(Me.BasFil.Text)
                        TmpTin.ConvertGrid(TmpGrd)
                        BasPts.AddRange(TmpTin.Points)
                        TmpGrd = Nothing
                        '
                    End If
                    '
                Case "BasPg2"
                    ' Gives a comma-joined list of the checked layer names. It also feeds the
                    ' "Base Layers:" result row.
                    lStr = Me.ListBoxChecked(Me.BasLay)
                    BasId = Autodesk.Civil.DatabaseServices.TinSurface.Create(GenDateTime.DateTimeKey(Nothing), bSty)
                    GenSystem.DoEvents()
                    '
                    Pts = Me.SurPtsLayers(lStr, Me.IgnZer.Checked, Me.BasLst)
                    SupExtPoint3d.PurgeDups(BasPts, False)
                    BasPts.AddRange(Pts)
                    '
                Case "BasPg3"
                    ' Plane case: it adds the four corners lower-left, upper-left, upper-right,
                    ' lower-right at one elevation. For example, Llx 0, Lly 0, Urx 100, Ury 50 and
                    ' Elv 10 give (0,0,10), (0,50,10), (100,50,10) and (100,0,10), a flat TIN at
                    ' 10. The CDbl calls throw on empty or non-numeric text.
                    BasId = Autodesk.Civil.DatabaseServices.TinSurface.Create(GenDateTime.DateTimeKey(Nothing), bSty)
                    GenSystem.DoEvents()
                    '
                    BasPts.Add(New Point3d(CDbl(Me.BasLlx.Text), CDbl(Me.BasLly.Text), CDbl(Me.BasElv.Text)))
                    BasPts.Add(New Point3d(CDbl(Me.BasLlx.Text), CDbl(Me.BasUry.Text), CDbl(Me.BasElv.Text)))
                    BasPts.Add(New Point3d(CDbl(Me.BasUrx.Text), CDbl(Me.BasUry.Text), CDbl(Me.BasElv.Text)))
                    BasPts.Add(New Point3d(CDbl(Me.BasUrx.Text), CDbl(Me.BasLly.Text), CDbl(Me.BasElv.Text)))
                    '
                Case "BasPg4"
                    ' Name and type come from the first two columns of the selected row; with no row
                    ' selected, this index throws.
                    Dim SurNam As String = CStr(Me.BasGrd.SelectedRows(0).Cells(0).Value)
                    Dim SurTyp As String = CStr(Me.BasGrd.SelectedRows(0).Cells(1).Value)
                    ' Load puts only TIN surfaces into these grids, so the TIN branch is the one
                    ' reached from the list. The GRD branch assigns nothing and leaves BasId as
                    ' ObjectId.Null.
                    Select Case SurTyp
                        Case "TIN"
                            ' The existing surface is used as it is. BasPts stays empty, so the
                            ' block below adds no vertices to it.
                            BasId = Surfaces.GetObjectId(SurNam)
                        Case "GRD"
                            '
                    End Select
                    '
            End Select
            '
            Dim BasSur As Autodesk.Civil.DatabaseServices.TinSurface = BasId.GetObject(OpenMode.ForWrite)
            ' Only surfaces that gathered points get vertices and a rebuild. Existing surfaces,
            ' and files of an unmatched type, skip this step.
            If BasPts.Count > 0 Then
                BasSur.AddVertices(SupExtPntCollection.ToCollection(BasPts))
                BasSur.Rebuild()
            End If
            '
            Dim CmpLay As String = ""
            Dim CmpPts As New List(Of Autodesk.AutoCAD.Geometry.Point3d)
            Dim CmpId As ObjectId = ObjectId.Null
            '
            Select Case Me.CmpCon.SelectedTab.Name
                Case "CmpPg1"
                    CmpId = Autodesk.Civil.DatabaseServices.TinSurface.Create(GenDateTime.DateTimeKey(Nothing), bSty)
                    GenSystem.DoEvents()
                    If ImportType(Me.CmpFil.Text) = "TIN" Then
                        Dim TmpSur As New SurfaceModel.TinSurface
                        TmpSur.LoadFile(Me.CmpFil.Text)
                        CmpPts.AddRange(TmpSur.Points)
                    ElseIf ImportType(Me.CmpFil.Text) = "GRD" Then
                        Dim TmpTin As New SurfaceModel.TinSurface
                        Dim TmpGrd As New SurfaceModel.GridSurface
                        TmpGrd.LoadFile(Me.CmpFil.Text)
                        TmpTin.ConvertGrid(TmpGrd)
                        CmpPts.AddRange(TmpTin.Points)
                        TmpGrd = Nothing
                        '
                    End If
                    '
                Case "CmpPg2"
                    ' The local string CmpLay holds the joined layer names. Me.CmpLay is the
                    ' checked list box it is read from.
                    CmpLay = Me.ListBoxChecked(Me.CmpLay)
                    CmpId = Autodesk.Civil.DatabaseServices.TinSurface.Create(GenDateTime.DateTimeKey(Nothing), bSty)
                    GenSystem.DoEvents()
                    '
                    Pts = Me.SurPtsLayers(CmpLay, Me.IgnZer.Checked, Me.CmpLst)
                    SupExtPoint3d.PurgeDups(CmpPts, False)
                    CmpPts.AddRange(Pts)
                    '
                Case "CmpPg3"
                    CmpId = Autodesk.Civil.DatabaseServices.TinSurface.Create(GenDateTime.DateTimeKey(Nothing), bSty)
                    GenSystem.DoEvents()
                    '
                    CmpPts.Add(New Point3d(CDbl(Me.CmpLlx.Text), CDbl(Me.CmpLly.Text), CDbl(Me.CmpElv.Text)))
                    CmpPts.Add(New Point3d(CDbl(Me.CmpLlx.Text), CDbl(Me.CmpUry.Text), CDbl(Me.CmpElv.Text)))
                    CmpPts.Add(New Point3d(CDbl(Me.CmpUrx.Text), CDbl(Me.CmpUry.Text), CDbl(Me.CmpElv.Text)))
                    CmpPts.Add(New Point3d(CDbl(Me.CmpUrx.Text), CDbl(Me.CmpLly.Text), CDbl(Me.CmpElv.Text)))
                    '
                Case "CmpPg4"
                    ' Name and type come from the first two columns of the selected row; with no row
                    ' selected, this index throws.
                    Dim SurNam As String = CStr(Me.CmpGrd.SelectedRows(0).Cells(0).Value)
                    Dim SurTyp As String = CStr(Me.CmpGrd.SelectedRows(0).Cells(1).Value)
                    Select Case SurTyp
                        Case "TIN"
                            CmpId = Surfaces.GetObjectId(SurNam)
                        Case "GRD"
                            '
                    End Select
                    '
            End Select
            '
            Dim CmpSur As Autodesk.Civil.DatabaseServices.TinSurface = CmpId.GetObject(OpenMode.ForWrite)
            If CmpPts.Count > 0 Then
                CmpSur.AddVertices(SupExtPntCollection.ToCollection(CmpPts))
                CmpSur.Rebuild()
            End If
            '
            Dim VolNam As String = GenDateTime.DateTimeKey(Nothing) + "-VOL"
            GenSystem.DoEvents()
            ' Base goes first and comparison second, and the volume surface uses the same border
            ' style. The name is the date-time key plus "-VOL".
            Dim VolId As ObjectId = Autodesk.Civil.DatabaseServices.TinVolumeSurface.Create(VolNam, BasId, CmpId, bSty)
            Dim VolSel As TinVolumeSurface = VolId.GetObject(OpenMode.ForWrite)
            ' The factors are set before Rebuild, so the volume properties read next reflect them.
            ' The unadjusted and adjusted rows show the figures both without and with these
            ' factors.
            VolSel.CutFactor = GenStrings.ToDouble(Me.CutFac.Text)
            VolSel.FillFactor = GenStrings.ToDouble(Me.FilFac.Text)
            VolSel.Rebuild()
            '
            Dim VolPro As VolumeSurfaceProperties = VolSel.GetVolumeProperties()
            ' The first result row describes the base source, using the same tab test as the point
            ' gathering.
            Select Case Me.BasCon.SelectedTab.Name
                Case "BasPg1"
                    Me.ResGrd.Rows.Add(New Object() {"Base File:", IO.Path.GetFileName(Me.BasFil.Text)})
                Case "BasPg2"
                    Me.ResGrd.Rows.Add(New Object() {"Base Layers:", lStr})
                Case "BasPg3"
                    Me.ResGrd.Rows.Add(New Object() {"Base Plane:", Me.BasElv.Text})
                Case "BasPg4"
                    ' Reads the surface name again from the selected row of BasGrd.
                    Me.ResGrd.Rows.Add(New Object() {"Base Surface:", Me.BasGrd.SelectedRows(0).Cells(0).Value})
            End Select
            '
            Select Case Me.CmpCon.SelectedTab.Name
                Case "CmpPg1"
                    Me.ResGrd.Rows.Add(New Object() {"Compare File:", IO.Path.GetFileName(Me.CmpFil.Text)})
                Case "CmpPg2"
                    Me.ResGrd.Rows.Add(New Object() {"Compare Layers:", CmpLay})
                Case "CmpPg3"
                    Me.ResGrd.Rows.Add(New Object() {"Compare Plane:", Me.CmpElv.Text})
                Case "CmpPg4"
                    Me.ResGrd.Rows.Add(New Object() {"Compare Surface:", Me.CmpGrd.SelectedRows(0).Cells(0).Value})
            End Select
            '
            ' The linear units chosen set the volume units: cubic meters for Meters (0.764554857984 to
            ' a cubic yard), else cubic feet (27 to a cubic yard).
            Dim VolUni As String = "CuFt" : Dim CuYdDiv As Double = 27
            If Me.LinUni.Text = "Meters" Then VolUni = "CuM" : CuYdDiv = 0.764554857984
            ' Each volume row shows the value in drawing units and then in cubic yards. For
            ' example, 54 CuFt / 27 gives 2 CuYd, and 1.529109715968 CuM / 0.764554857984 gives 2
            ' CuYd. Units of "Unitless" or anything else use the CuFt label and the divisor 27.
            Me.ResGrd.Rows.Add(New Object() {"Unadjusted Cut:", VolPro.UnadjustedCutVolume, VolUni, GenDouble.DivideBy(VolPro.UnadjustedCutVolume, CuYdDiv), "CuYd"})
            Me.ResGrd.Rows.Add(New Object() {"Unadjusted Fill:", VolPro.UnadjustedFillVolume, VolUni, GenDouble.DivideBy(VolPro.UnadjustedFillVolume, CuYdDiv), "CuYd"})
            ' Net is fill minus cut, so it is positive when fill is larger. Fill 300 and cut 120
            ' give a net of 180.
            Dim UadNet As Double = GenDouble.Subtract(VolPro.UnadjustedFillVolume, VolPro.UnadjustedCutVolume)
            Me.ResGrd.Rows.Add(New Object() {"Unadjusted Net:", UadNet, VolUni, GenDouble.DivideBy(UadNet, CuYdDiv), "CuYd"})
            Me.ResGrd.Rows.Add(New Object() {"Adjusted Cut:", VolPro.AdjustedCutVolume, VolUni, GenDouble.DivideBy(VolPro.AdjustedCutVolume, CuYdDiv), "CuYd"})
            Me.ResGrd.Rows.Add(New Object() {"Adjusted Fill:", VolPro.AdjustedFillVolume, VolUni, GenDouble.DivideBy(VolPro.AdjustedFillVolume, CuYdDiv), "CuYd"})
            Dim AdjNet As Double = GenDouble.Subtract(VolPro.AdjustedFillVolume, VolPro.AdjustedCutVolume)
            Me.ResGrd.Rows.Add(New Object() {"Adjusted Net:", AdjNet, VolUni, GenDouble.DivideBy(AdjNet, CuYdDiv), "CuYd"})
            ' Weight is based only on adjusted fill, multiplied by WgtFac. With Feet, an adjusted
            ' fill of 100 CuFt and a WgtFac of 120 give 12000 Pounds, and 12000 / 2000 gives 6
            ' Tons.
            Dim TotWgt As Double = GenDouble.MultiplyBy(VolPro.AdjustedFillVolume, GenStrings.ToDouble(Me.WgtFac.Text))
            If Me.LinUni.Text = "Feet" Then
                Me.ResGrd.Rows.Add(New Object() {"Unit Weight:", Me.WgtFac.Text, "CuFt"})
                Me.ResGrd.Rows.Add(New Object() {"Total Weight:", TotWgt, "Pounds", GenDouble.DivideBy(TotWgt, 2000), "Tons"})
            Else
                ' For units other than Feet, only the raw product is shown, with no unit label and
                ' no tons column.
                Me.ResGrd.Rows.Add(New Object() {"Total Weight:", TotWgt})
            End If
            ' Clears the current cell so no result cell shows as selected.
            Me.ResGrd.CurrentCell = Nothing
            ' The grid already holds the values. Aborting rolls back what was done in this
            ' transaction rather than keeping the temporary surfaces.
            trn.Abort()
        End Using
    End Sub
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Saves the settings under C3DTools plus ObjKey. The saved tab names let Load reopen the
        ' same source tabs next time.
        GenRegistry.RegPutValue("C3DTools", Me.ObjKey, "IgnZer", Me.IgnZer.Checked)
        GenRegistry.RegPutValue("C3DTools", Me.ObjKey, "CutFac", Me.CutFac.Text)
        GenRegistry.RegPutValue("C3DTools", Me.ObjKey, "FilFac", Me.FilFac.Text)
        GenRegistry.RegPutValue("C3DTools", Me.ObjKey, "LinUni", Me.LinUni.Text)
        GenRegistry.RegPutValue("C3DTools", Me.ObjKey, "WgtFac", Me.WgtFac.Text)
        GenRegistry.RegPutValue("C3DTools", Me.ObjKey, "BasCon", Me.BasCon.SelectedTab.Name)
        GenRegistry.RegPutValue("C3DTools", Me.ObjKey, "CmpCon", Me.CmpCon.SelectedTab.Name)
    End Sub
    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Escape reaches the form because Load sets KeyPreview at its end.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        If DarkTheme(ActEdt) = True Then GenForms.SetDark(Me, AppUseBlu)
        '
        If System.Diagnostics.Debugger.IsAttached = False Then Me.Text = "C3DTools " & Me.Text
        '
        Dim BasCon As String = CStr(GenRegistry.RegGetValue("C3DTools", Me.ObjKey, "BasCon", "BasPg1"))
        Me.BasCon.SelectedTab = Me.BasCon.TabPages(BasCon)
        '
        Dim CmpCon As String = CStr(GenRegistry.RegGetValue("C3DTools", Me.ObjKey, "CmpCon", "CmpPg1"))
        Me.CmpCon.SelectedTab = Me.CmpCon.TabPages(CmpCon)
        '
        Me.AppBrk.Checked = CBool(GenRegistry.RegGetValue("C3DTools", Me.ObjKey, "AppBrk", False))
        Me.IgnZer.Checked = CBool(GenRegistry.RegGetValue("C3DTools", Me.ObjKey, "IgnZer", True))
        Me.CutFac.Text = CStr(GenRegistry.RegGetValue("C3DTools", Me.ObjKey, "CutFac", "1.00"))
        Me.FilFac.Text = CStr(GenRegistry.RegGetValue("C3DTools", Me.ObjKey, "FilFac", "1.00"))
        Me.LinUni.Text = CStr(GenRegistry.RegGetValue("C3DTools", Me.ObjKey, "LinUni", "Unitless"))
        Me.WgtFac.Text = CStr(GenRegistry.RegGetValue("C3DTools", Me.ObjKey, "VolUni", ""))
        Me.WgtFac.Text = CStr(GenRegistry.RegGetValue("C3DTools", Me.ObjKey, "WgtUni", ""))
        ' WgtFac is assigned three times in a row. Only this last value stays, which is the stored
        ' WgtFac or "1.00".
        Me.WgtFac.Text = CStr(GenRegistry.RegGetValue("C3DTools", Me.ObjKey, "WgtFac", "1.00"))
        '
        Using trn As Transaction = ActDbs.TransactionManager.StartTransaction
            ' Both checked lists get the same layer names. Both surface grids get only the
            ' drawing's TIN surfaces, listed as name and type.
            Dim LayLst As List(Of String) = LayerList(ActDbs, False)
            Me.BasLay.Items.AddRange(LayLst.ToArray)
            Me.CmpLay.Items.AddRange(LayLst.ToArray)
            '
            For Each Grd In Surfaces.GetNameDict
                If Grd.Value = "TIN" Then
                    Me.BasGrd.Rows.Add(New Object() {Grd.Key, Grd.Value})
                    Me.CmpGrd.Rows.Add(New Object() {Grd.Key, Grd.Value})
                End If
            Next
            '
            trn.Commit()
        End Using
        '
        If InsUnits(ActEdt) = 2 Or InsUnits(ActEdt) = 21 Then
            ' The drawing's insertion-unit codes override the stored unit: 2 and 21 set Feet and 6
            ' sets Meters. Any other code keeps the value from the registry.
            Me.LinUni.Text = "Feet"
        ElseIf InsUnits(ActEdt) = 6 Then
            Me.LinUni.Text = "Meters"
        End If
        '
        Me.KeyPreview = True
    End Sub
    '
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
    '
    Private Sub BasBop_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BasBop.Click
        ' Hides the form so entities can be picked in the drawing. The "*" filter accepts every
        ' entity type. A successful pick replaces BasLst entirely, while a cancel keeps the
        ' previous list.
        FormHide(ActEdt, Me, False)
        Dim SelLst As New List(Of TypedValue)
        SelLst.Add(New TypedValue(DxfCode.Start, "*"))
        Dim SelFilter As New SelectionFilter(SelLst.ToArray)
        Dim PtrRes As PromptSelectionResult = ActEdt.GetSelection(SelFilter)
        If PtrRes.Status = PromptStatus.OK Then Me.BasLst = New List(Of ObjectId)(PtrRes.Value.GetObjectIds)
        FormShow(ActEdt, Me, False)
    End Sub
    Private Sub BasPhp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BasPhp.Click
        ' Extents3d turns the two picks into minimum and maximum corners whatever order they came
        ' in. Picks (10,50) and (0,20) give Llx 0, Lly 20, Urx 10 and Ury 50. Values are rounded
        ' to 3 places, and the elevation is the larger Z of the two picks.
        Dim BasExt As Extents3d
        '
        FormHide(ActEdt, Me, False)
        Dim PtrOptFP1 As New PromptPointOptions(vbCrLf & "DS> First Corner")
        Dim PtrResPnt As PromptPointResult = ActEdt.GetPoint(PtrOptFP1)
        If PtrResPnt.Status = PromptStatus.OK Then
            Dim PtrOptCor As New PromptCornerOptions(vbCrLf & "DS> Other Corner", PtrResPnt.Value)
            Dim PtrResCor As PromptPointResult = ActEdt.GetCorner(PtrOptCor)
            If PtrResCor.Status = PromptStatus.OK Then
                BasExt = New Extents3d
                BasExt.AddPoint(PtrResPnt.Value)
                BasExt.AddPoint(PtrResCor.Value)
                '
                Me.BasLlx.Text = CStr(GenDouble.RoundTo(BasExt.MinPoint.X, 3))
                Me.BasLly.Text = CStr(GenDouble.RoundTo(BasExt.MinPoint.Y, 3))
                Me.BasUrx.Text = CStr(GenDouble.RoundTo(BasExt.MaxPoint.X, 3))
                Me.BasUry.Text = CStr(GenDouble.RoundTo(BasExt.MaxPoint.Y, 3))
                Me.BasElv.Value = CDec(GenDouble.RoundTo(BasExt.MaxPoint.Z, 3))
            End If
        End If
        FormShow(ActEdt, Me, False)
    End Sub
    Private Sub BasSel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BasSel.Click
        ' A cancelled dialog returns Nothing, which empties the file box.
        Me.BasFil.Text = SelectShared(Me.BasFil.Text)
    End Sub
    '
    Private Sub CmpBop_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmpBop.Click
        ' Same as BasBop_Click, but the selection replaces CmpLst.
        FormHide(ActEdt, Me, False)
        Dim SelLst As New List(Of TypedValue)
        SelLst.Add(New TypedValue(DxfCode.Start, "*"))
        Dim SelFilter As New SelectionFilter(SelLst.ToArray)
        Dim PtrRes As PromptSelectionResult = ActEdt.GetSelection(SelFilter)
        If PtrRes.Status = PromptStatus.OK Then Me.CmpLst = New List(Of ObjectId)(PtrRes.Value.GetObjectIds)
        FormShow(ActEdt, Me, False)
    End Sub
    Private Sub CmpPhp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmpPhp.Click
        ' Same as BasPhp_Click, but writes the comparison corner and elevation fields.
        Dim CmpExt As Extents3d
        '
        FormHide(ActEdt, Me, False)
        Dim PtrOptFP1 As New PromptPointOptions(vbCrLf & "DS> First Corner")
        Dim PtrResPnt As PromptPointResult = ActEdt.GetPoint(PtrOptFP1)
        If PtrResPnt.Status = PromptStatus.OK Then
            Dim PtrOptCor As New PromptCornerOptions(vbCrLf & "DS> Other Corner", PtrResPnt.Value)
            Dim PtrResCor As PromptPointResult = ActEdt.GetCorner(PtrOptCor)
            If PtrResCor.Status = PromptStatus.OK Then
                CmpExt = New Extents3d
                CmpExt.AddPoint(PtrResPnt.Value)
                CmpExt.AddPoint(PtrResCor.Value)
                '
                Me.CmpLlx.Text = CStr(GenDouble.RoundTo(CmpExt.MinPoint.X, 3))
                Me.CmpLly.Text = CStr(GenDouble.RoundTo(CmpExt.MinPoint.Y, 3))
                Me.CmpUrx.Text = CStr(GenDouble.RoundTo(CmpExt.MaxPoint.X, 3))
                Me.CmpUry.Text = CStr(GenDouble.RoundTo(CmpExt.MaxPoint.Y, 3))
                Me.CmpElv.Value = CDec(GenDouble.RoundTo(CmpExt.MaxPoint.Z, 3))
            End If
        End If
        '
        FormShow(ActEdt, Me, False)
    End Sub

    Private Sub CmpSel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmpSel.Click
        Me.CmpFil.Text = SelectShared(Me.CmpFil.Text)
    End Sub
    ''' <summary>
    ''' Builds an OpenFileDialog filter from the grid and TIN import filters, sorted by label. It
    ''' returns the chosen path, or Nothing on cancel.
    ''' </summary>
    Private Function SelectShared(Optional CurFil As String = "") As String
        '        
        Dim FltLst As New List(Of String)
        FltLst.AddRange(GridSupport.GrdImportFilters)
        FltLst.AddRange(TinSupport.TinImportFilters)
        FltLst.Sort()
        '
        Dim RetVal As String = "All Supported Formats" & "|" & GenSystem.ExtString(FltLst) & "|"
        For Cnt As Integer = 0 To FltLst.Count - 1
            Dim s1 As Integer = FltLst(Cnt).IndexOf("(")
            Dim s2 As Integer = FltLst(Cnt).IndexOf(")")
            '
            Dim TxtStr As String = FltLst(Cnt).Substring(s1 + 1, s2 - s1 - 1)
            '
            RetVal = RetVal & FltLst(Cnt) & "|" & TxtStr
            ' A separator goes only between pairs, so the filter string has no trailing "|".
            RetVal = RetVal & IIf(Cnt < FltLst.Count - 1, "|", "")
        Next
        '
        Dim opf As New OpenFileDialog
        opf.Filter = RetVal
        opf.Title = "Select Data Source"
        '
        If GenStrings.IsValid(CurFil) = True Then
            opf.FileName = CurFil
            opf.InitialDirectory = IO.Path.GetDirectoryName(CurFil)
        End If
        If opf.ShowDialog() = DialogResult.OK Then
            Return opf.FileName
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Joins the checked items with commas and no spaces, so "GROUND" and "SPOT" give
    ''' "GROUND,SPOT". The layer filter in SurPtsLayers reads this as a list. No checked items give
    ''' "".
    ''' </summary>
    Private Function ListBoxChecked(LstBox As Object) As String
        Dim RetVal As String = ""
        '
        For Each ChkItm As String In LstBox.CheckedItems
            RetVal &= IIf(GenStrings.IsValid(RetVal) = True, ",", "") & ChkItm
        Next
        Return RetVal
    End Function
    ''' <summary>
    ''' Selects every entity on the given layers, keeps only those in UseLst when UseLst has items,
    ''' and collects each entity's points. It then drops zero-elevation points when asked, and
    ''' duplicates always. GetObject needs the transaction opened by CalVol_Click.
    ''' </summary>
    Private Function SurPtsLayers(LayStr As String, IgnZer As Boolean, UseLst As List(Of ObjectId)) As List(Of Autodesk.AutoCAD.Geometry.Point3d)
        Dim ReuLst As New List(Of Autodesk.AutoCAD.Geometry.Point3d)
        '
        Dim SelLst As New List(Of TypedValue)
        SelLst.Add(New TypedValue(DxfCode.Start, "*"))
        SelLst.Add(New TypedValue(DxfCode.LayerName, LayStr))
        Dim SelFil As New SelectionFilter(SelLst.ToArray)
        Dim SelRes As PromptSelectionResult = ActEdt.SelectAll(SelFil)
        ' When the selection fails, for example because no entity is on those layers, the list
        ' comes back empty and the surface gets no vertices.
        If SelRes.Status = PromptStatus.OK Then
            Dim AllPts As New List(Of Autodesk.AutoCAD.Geometry.Point3d)
            If UseLst.Count > 0 Then
                For Each ObjId In SelRes.Value.GetObjectIds
                    If UseLst.Contains(ObjId) = True Then
                        Dim TmpEnt As Autodesk.AutoCAD.DatabaseServices.Entity = ObjId.GetObject(OpenMode.ForRead)
                        '
                        AllPts.AddRange(SupExtEntity.Points(TmpEnt, -1))
                    End If
                Next
            Else
                For Each ObjId In SelRes.Value.GetObjectIds
                    Dim TmpEnt As Autodesk.AutoCAD.DatabaseServices.Entity = ObjId.GetObject(OpenMode.ForRead)
                    '
                    AllPts.AddRange(SupExtEntity.Points(TmpEnt, -1))
                Next
            End If
            '
            If IgnZer = True Then SupExtPoint3d.PurgeZero(AllPts)
            SupExtPoint3d.PurgeDups(AllPts, False)
            ReuLst.AddRange(AllPts.ToArray)
        End If
        Return ReuLst
    End Function
    '
    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
        ' The toolbar buttons each pass ResGrd as it now stands to a different export: clipboard,
        ' drawing table, Excel, Word, file or browser.
        SupExtDataGrid.Copy(Me.ResGrd)
    End Sub

    Private Sub TbrTbl_Click(sender As Object, e As EventArgs) Handles TbrTbl.Click
        SupExtDataGrid.SendToTable(Me.ResGrd)
    End Sub
    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
        SupExtDataGrid.SendToExcel(Me.ResGrd, False)
    End Sub
    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(Me.ResGrd, False)
    End Sub
    Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click
        SupExtDataGrid.SendToFile(Me.ResGrd)
    End Sub
    Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrPrt.Click
        SupExtDataGrid.SendToBrowser(Me.ResGrd)
    End Sub
    '
End Class
