' Tabulates, for a sorted list of elevations, the area and cut and fill volumes of a Civil 3D TIN
' surface, measured either against a flat plane raised step by step or against a second surface.
' Choosing a surface reads its Z range into the top and bottom labels, and CheckMinMax copies that
' range into the elevation pickers; AddInt and AddSng then feed the elevation list through
' AddToList. PrcLst_Click builds temporary surfaces inside a transaction that it always aborts,
' and fills ResGrd row by row; the toolbar handlers export that grid. IsInit keeps some handlers
' inert until MainForm_Load has filled the controls, and the interval and base toggle are kept in
' the registry between sessions.
Imports Autodesk
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Public Class SurVolumeIncr

    ''' <summary>
    ''' Stays True until MainForm_Load has filled the combos, so BasUse_Click and
    ''' SecNam_SelectedIndexChanged do nothing while the form is being set up.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Key under "C3DTools" for this form's registry values, also passed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "SurIncVol"

    Private Sub AddInt_Click(sender As Object, e As EventArgs) Handles AddInt.Click
        Dim BegVal As Double = CDbl(BegElv.Value)
        Dim EndVal As Double = CDbl(EndElv.Value)
        Dim InrVal As Double = CDbl(IntVal.Value)
        If InrVal > 0 Then
            Dim DblLst As New List(Of Double)
            ' A positive step includes EndVal only when the running sum lands on it exactly. For
            ' example, 100 to 110 by 5 gives 100, 105 and 110. A BegVal above EndVal adds nothing.
            For Ind As Double = BegVal To EndVal Step InrVal
                DblLst.Add(Ind)
            Next
            AddToList(DblLst)
        End If
        ' Moves focus off the numeric pickers after the list changes.
        TooBar.Focus()
    End Sub

    Private Sub AddSng_Click(sender As Object, e As EventArgs) Handles AddSng.Click
        Dim DblLst As New List(Of Double)(New Double() {CDbl(SngElv.Value)})
        AddToList(DblLst)
        TooBar.Focus()
    End Sub

    Private Sub BasUse_Click(sender As Object, e As EventArgs) Handles BasUse.Click
        ' Setting Checked from the registry during load would otherwise shift the grid's
        ' elevations before any results exist.
        If Not IsInit Then
            If GenStrings.IsValid(BasElv.Text) Then
                Dim BasVal As Double = 0.0
                ' The click has already flipped Checked. Turning it on subtracts the base from
                ' every elevation in column 0, and turning it off adds it back. With base
                ' "100.00", 102.5 becomes 2.5 and then returns to 102.5.
                If Not BasUse.Checked Then BasVal += GenStrings.ToDouble(BasElv.Text) Else BasVal -= GenStrings.ToDouble(BasElv.Text)
                For Ind As Integer = 0 To ResGrd.RowCount - 1
                    ' The base is rounded to 0.1 before shifting, so a base of 100.04 moves each
                    ' elevation by 100.0.
                    ResGrd.Item(0, Ind).Value += Math.Round(BasVal, 1)
                Next
            End If
        End If
    End Sub

    Private Sub BegElv_Enter(sender As Object, e As EventArgs) Handles BegElv.Enter
        ' Selecting all the text on entry lets typing replace the value; the other _Enter handlers
        ' do the same for their pickers.
        BegElv.Select(0, BegElv.Text.Length)
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Close()
    End Sub

    Private Sub ClrLst_Click(sender As Object, e As EventArgs) Handles ClrLst.Click
        ElvLst.Items.Clear()
    End Sub

    Private Sub EndElv_Enter(sender As Object, e As EventArgs) Handles EndElv.Enter
        EndElv.Select(0, EndElv.Text.Length)
    End Sub

    Private Sub IntVal_Enter(sender As Object, e As EventArgs) Handles IntVal.Enter
        IntVal.Select(0, IntVal.Text.Length)
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' These two values are read back in MainForm_Load, with defaults of "5.0" and False.
        GenRegistry.RegPutValue("C3DTools", ObjKey, "IntVal", IntVal.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "BasUse", BasUse.Checked)
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt()) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)
        If Not Debugger.IsAttached Then Text = "C3DTools " & Text
        IntVal.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "IntVal", "5.0")
        BasUse.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "BasUse", False)
        Using Tm As Transaction = ActDbs.TransactionManager.StartTransaction
            ' Both combos get the same surface names in the order KeyArray returns them.
            Dim Lst As New List(Of String)(SupExtDictionary.KeyArray(Surfaces.GetNameDict))
            PriNam.Items.AddRange(Lst.ToArray)
            SecNam.Items.AddRange(Lst.ToArray)
            If Lst.Count > 0 Then
                PriNam.Text = PriNam.Items(0)
                ' The secondary comparison is switched on only when a second surface exists. In
                ' that case the first name becomes primary and the second becomes secondary.
                If Lst.Count > 1 Then
                    SecNam.Text = SecNam.Items(1)
                    SecTog.Enabled = True
                    SecTog.Checked = True
                End If
            Else
                PriNam.Enabled = False
                SecNam.Enabled = False
                PrcLst.Enabled = False
            End If
        End Using
        ' IsInit is cleared only after every control is filled. The direct call below then syncs
        ' the secondary controls and, if they are enabled, loads the secondary Z range.
        IsInit = False
        SecTog_CheckedChanged(Nothing, Nothing)
    End Sub

    Private Sub PrcLst_Click(sender As Object, e As EventArgs) Handles PrcLst.Click
        ' Existing results and the base label are cleared before the new run. The list strings are
        ' parsed back to doubles in their sorted order, and each later pass relies on that
        ' ascending order.
        If ElvLst.Items.Count > 0 Then
            BasElv.Text = ""
            DrawClear(ActEdt)
            ResGrd.Rows.Clear()
            Dim ElvArr As List(Of Double) = New List(Of Double)
            For Each Elv As String In ElvLst.Items
                ElvArr.Add(GenStrings.ToDouble(Elv))
            Next
            ProBar.Value = 0
            ' Export buttons stay disabled while the grid is being rebuilt, and DoEvents lets the
            ' form repaint before the long-running work starts.
            SetButtons(False)
            GenSystem.DoEvents()
            ' Every object created below is temporary, because the transaction is aborted at the
            ' end instead of committed. That includes the surfaces, the extracted contours and an
            ' added "Border Only" style.
            Using Tmm As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim IdsEdt As ObjectId = Surfaces.GetObjectId(PriNam.Text)
                Dim EdtObj As Civil.DatabaseServices.TinSurface = IdsEdt.GetObject(OpenMode.ForRead)
                Dim TinPts As List(Of Point3d) = Surfaces.GetPoints(PriNam.Text, EdtObj.GeometricExtents)
                Dim ExtPts As List(Of Point3d) = SupExtPoint3d.HighLow(TinPts)
                ' Marks the lowest point found by HighLow on the primary surface's extent points
                ' with a size-5 triangle, and refreshes the editor so the marker shows during
                ' processing.
                DrawTriangle(ActEdt, ExtPts(0), 5)
                ActEdt.UpdateScreen()
                Dim Cvd As Civil.ApplicationServices.CivilDocument = Civil.ApplicationServices.CivilApplication.ActiveDocument
                If Not Cvd.Styles.SurfaceStyles.Contains("Border Only") Then
                    Cvd.Styles.SurfaceStyles.Add("Border Only")
                End If
                Dim IdsSty As ObjectId = Cvd.Styles.SurfaceStyles("Border Only")
                ' Without the secondary toggle, volumes are measured against a flat four-vertex
                ' TIN built at Z 0 over the primary surface's extents.
                If Not SecTog.Checked Then
                    'Primary Surface Volume
                    Dim TinNam As String = GenDateTime.DateTimeKey(Nothing)
                    Dim BndId As ObjectId = Civil.DatabaseServices.TinSurface.Create(TinNam, IdsSty)
                    Dim BndEdt As Civil.DatabaseServices.TinSurface = BndId.GetObject(OpenMode.ForWrite)
                    Dim PtsExt As List(Of Point3d) = SupExtExtents3d.Points3D(EdtObj.GeometricExtents)
                    For Ind As Integer = 0 To 3
                        ' Only the first four extent points are used, flattened to Z 0.
                        BndEdt.AddVertex(New Point3d(PtsExt(Ind).X, PtsExt(Ind).Y, 0.0))
                    Next
                    BndEdt.Rebuild()
                    Dim VolNam As String = GenDateTime.DateTimeKey(Nothing)
                    ' The volume surface pairs the primary surface with the flat TIN, so raising
                    ' the flat TIN changes the cut and fill that its rebuild reports.
                    Dim VolId As ObjectId = Civil.DatabaseServices.TinVolumeSurface.Create(VolNam, IdsEdt, BndId, IdsSty)
                    Dim VolEdt As Civil.DatabaseServices.TinVolumeSurface = VolId.GetObject(OpenMode.ForWrite)
                    Dim Cnt As Integer = 0
                    Dim CutTot As Double = 0.0
                    Dim FilTot As Double = 0.0
                    Dim NetTot As Double = 0.0
                    Dim PrvElv As Double = 0.0
                    Dim PlnLst As Double = 0.0
                    ' PrvElv starts at 0, so the first raise lifts the plane to the first
                    ' elevation, and each later raise adds only the difference. Elevations 100 and
                    ' 105 raise by 100 and then by 5, which leaves the plane at the current Elv
                    ' each time.
                    For Each Elv As Double In ElvArr
                        ElvLst.SelectedIndex = Cnt
                        ElvLst.TopIndex = Cnt
                        'Cut Area Volume
                        BndEdt.RaiseSurface(Elv - PrvElv)
                        VolEdt.Rebuild()
                        Dim VolPrp As Civil.DatabaseServices.VolumeSurfaceProperties = VolEdt.GetVolumeProperties
                        Dim TotCut As Double = VolPrp.UnadjustedCutVolume
                        Dim TotFil As Double = VolPrp.UnadjustedFillVolume
                        Dim TotNet As Double = VolPrp.UnadjustedNetVolume
                        ' The first elevation is shown as the base elevation. When BasUse is
                        ' on, the first row's totals, rounded to 0.1, are subtracted from every
                        ' row. A cut of 1200.04 at the first elevation and 1500.0 later shows as
                        ' 0.04 and 300.0.
                        If Cnt = 0 Then
                            BasElv.Text = Elv.ToString("0.00")
                            If BasUse.Checked Then
                                CutTot = Math.Round(TotCut, 1)
                                FilTot = Math.Round(TotFil, 1)
                                NetTot = Math.Round(TotNet, 1)
                            End If
                        End If
                        'Area Total
                        Dim AreTot As Double = 0.0
                        ' The area is the sum of the primary surface's contour polylines at this
                        ' elevation. Only polylines whose Elevation equals Elv exactly are
                        ' counted.
                        Dim Curves As ObjectIdCollection = EdtObj.ExtractContoursAt(Elv)
                        If Curves.Count > 0 Then
                            For Each ObjId As ObjectId In Curves
                                Dim Pline As Polyline = ObjId.GetObject(OpenMode.ForRead)
                                If Pline.Elevation.Equals(Elv) Then
                                    AreTot += Pline.Area
                                End If
                            Next
                        End If
                        'Add Row and Values
                        Dim Ind As Integer = ResGrd.Rows.Add
                        'Elevation in Col 0
                        ResGrd.Item(0, Ind).Value = Elv
                        'Rise in Col 1
                        If Ind = 0 Then
                            ResGrd.Item(1, Ind).Value = 0.0
                        Else
                            ' Rise is measured from the first row's elevation, so rows at 100, 102
                            ' and 105 show 0, 2 and 5.
                            ResGrd.Item(1, Ind).Value = CDbl(ResGrd.Item(0, Ind).Value) - CDbl(ResGrd.Item(0, 0).Value)
                        End If
                        'Area in Col 2
                        ResGrd.Item(2, Ind).Value = AreTot
                        'Cut in Col 3
                        ResGrd.Item(3, Ind).Value = GenDouble.Subtract(TotCut, CutTot)
                        'Fill in Col 4
                        ResGrd.Item(4, Ind).Value = GenDouble.Subtract(TotFil, FilTot)
                        ResGrd.CurrentCell = Nothing
                        ResGrd.Refresh()
                        PrvElv = Elv
                        Cnt = Cnt + 1
                        ' With 4 elevations, the bar reads 25, 50, 75 and 100.
                        ProBar.Value = CInt((Cnt / ElvArr.Count) * 100)
                    Next
                    ' The temporary surfaces are erased before the abort that follows.
                    BndEdt.Erase()
                    VolEdt.Erase()
                Else
                    'Secondary Surface Volume
                    Dim MspId As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                    Dim SecId As ObjectId = Surfaces.GetObjectId(SecNam.Text)
                    Dim SecEdt As Civil.DatabaseServices.TinSurface = SecId.GetObject(OpenMode.ForRead)
                    'Create Volume Surface
                    Dim VolNam As String = GenDateTime.DateTimeKey(Nothing)
                    ' In this mode, the volume surface holds the difference between the primary
                    ' and secondary surfaces.
                    Dim VolId As ObjectId = Civil.DatabaseServices.TinVolumeSurface.Create(VolNam, IdsEdt, SecId, IdsSty)
                    Dim VolEdt As Civil.DatabaseServices.TinVolumeSurface = VolId.GetObject(OpenMode.ForWrite)
                    'Create Prim Surface
                    Dim PrmNam As String = GenDateTime.DateTimeKey(Nothing)
                    Dim PrmId As ObjectId = Civil.DatabaseServices.TinSurface.Create(PrmNam, IdsSty)
                    Dim PrmEdt As Civil.DatabaseServices.TinSurface = PrmId.GetObject(OpenMode.ForWrite)
                    ' The volume surface is pasted into a plain TIN so that its triangles can be
                    ' read. That TIN is then raised by GenDouble.Inverted of its lowest Z.
                    PrmEdt.PasteSurface(VolId)
                    PrmEdt.RaiseSurface(GenDouble.Inverted(PrmEdt.GeometricExtents.MinPoint.Z))
                    ' One triangle list is built and reused for every elevation. Each pass passes
                    ' only the accumulated rise PrmLst to Maximized and Flattened.
                    Dim DwyTin As List(Of Triangle) = CivCommon.GetTrianglesBasic(PrmEdt)
                    Dim BasLst As Double = ElvArr(0)
                    Dim PrmLst As Double = 0.0
                    'Add Base Row With Zero Value
                    Dim Ind As Integer = ResGrd.Rows.Add
                    ResGrd.Item(0, Ind).Value = BasLst
                    ResGrd.Item(1, Ind).Value = 0.0
                    ResGrd.Item(2, Ind).Value = 0.0
                    ResGrd.Item(3, Ind).Value = 0.0
                    ResGrd.Item(4, Ind).Value = 0.0
                    For Incr As Integer = 1 To ElvArr.Count - 1
                        Dim CurElv As Double = ElvArr(Incr)
                        ' BasLst becomes CurElv at the end of each pass, so PrmLst always equals
                        ' CurElv minus the first elevation. Elevations
                        ' 100, 102, 105 give 2 and then 5.
                        PrmLst += CurElv - BasLst
                        ElvLst.SelectedIndex = Incr
                        ElvLst.TopIndex = Incr
                        ' Cut and fill come from the same triangles at the same rise, and
                        ' TriangleList.Volumes combines them into the area and volume values for
                        ' the row.
                        Dim CurCut As List(Of Triangle) = TriangleList.Maximized(DwyTin, PrmLst)
                        Dim CurFil As List(Of Triangle) = TriangleList.Flattened(DwyTin, PrmLst)
                        Dim TinVol As Triangulation.VolResults = TriangleList.Volumes(CurCut, CurFil)
                        'Add Row With CutFill
                        Ind = ResGrd.Rows.Add
                        ResGrd.Item(0, Ind).Value = CurElv
                        ResGrd.Item(1, Ind).Value = PrmLst
                        ResGrd.Item(2, Ind).Value = TinVol.TotAre
                        ResGrd.Item(3, Ind).Value = TinVol.CutVol
                        ResGrd.Item(4, Ind).Value = TinVol.FilVol
                        ResGrd.CurrentCell = Nothing
                        ResGrd.Refresh()
                        BasLst = CurElv
                        ' Incr never reaches ElvArr.Count inside the loop, so the bar is set to
                        ' 100 after it.
                        ProBar.Value = CInt((Incr / ElvArr.Count) * 100)
                    Next
                    ProBar.Value = 100
                    VolEdt.Erase()
                End If
                ' Aborting rolls back everything this run added to the drawing. Only the grid and
                ' list contents remain.
                Tmm.Abort()
            End Using
            ' Export buttons are re-enabled only once the grid holds the full result.
            SetButtons(True)
            GenSystem.DoEvents()
        Else
            MsgBox("No Elevations Specified", MsgBoxStyle.Exclamation, Text)
        End If
    End Sub

    Private Sub SecNam_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SecNam.SelectedIndexChanged
        ' SelectedIndex is -1 when no name is chosen; the call from SecTog_CheckedChanged passes
        ' Nothing and relies on this guard too.
        If Not IsInit AndAlso SecNam.SelectedIndex > -1 Then
            Using Tmm As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim SurObj As Civil.DatabaseServices.Surface = Surfaces.GetObjectId(SecNam.Text).GetObject(OpenMode.ForRead)
                ' Tag keeps the unrounded Z for CheckMinMax, while Text shows it to two decimals.
                SecTop.Tag = SurObj.GeometricExtents.MaxPoint.Z
                SecTop.Text = CDbl(SecTop.Tag).ToString("0.00")
                SecBot.Tag = SurObj.GeometricExtents.MinPoint.Z
                SecBot.Text = CDbl(SecBot.Tag).ToString("0.00")
                CheckMinMax()
                ' Old elevations and results belong to the previous surface pairing, so both are
                ' cleared.
                ElvLst.Items.Clear()
                ResGrd.Rows.Clear()
                ' The transaction only read the surface; committing simply ends it.
                Tmm.Commit()
            End Using
        End If
    End Sub

    Private Sub SecTog_CheckedChanged(sender As Object, e As EventArgs) Handles SecTog.CheckedChanged
        SecNam.Enabled = SecTog.Checked
        SecLb1.Enabled = SecTog.Checked
        SecBot.Enabled = SecTog.Checked
        SecLb2.Enabled = SecTog.Checked
        SecTop.Enabled = SecTog.Checked
        ' Turning the toggle on reloads the secondary range, which resets the pickers through
        ' CheckMinMax and clears the list and grid.
        If SecTog.Checked Then SecNam_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    Private Sub SngElv_Enter(sender As Object, e As EventArgs) Handles SngElv.Enter
        SngElv.Select(0, SngElv.Text.Length)
    End Sub

    Private Sub SurLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PriNam.SelectedIndexChanged
        Using Tmm As Transaction = ActDbs.TransactionManager.StartTransaction
            ' This handler has no IsInit guard, so it also runs when MainForm_Load sets
            ' PriNam.Text.
            Dim SurObj As Civil.DatabaseServices.Surface = Surfaces.GetObjectId(PriNam.Text).GetObject(OpenMode.ForRead)
            PriTop.Tag = SurObj.GeometricExtents.MaxPoint.Z
            PriTop.Text = CDbl(PriTop.Tag).ToString("0.00")
            PriBot.Tag = SurObj.GeometricExtents.MinPoint.Z
            PriBot.Text = CDbl(PriBot.Tag).ToString("0.00")
            CheckMinMax()
            ElvLst.Items.Clear()
            ResGrd.Rows.Clear()
            Tmm.Commit()
        End Using
    End Sub

    Private Sub AddToList(ByVal DblLst As List(Of Double))
        ' The merge parses the existing entries back from their 3-decimal text, adds only new
        ' values not already present by exact Double comparison, then re-sorts everything. This
        ' keeps the list ascending, which PrcLst_Click depends on.
        DblLst.Sort()
        Dim ElvArr As New List(Of Double)
        For Each Elv As String In ElvLst.Items
            ElvArr.Add(GenStrings.ToDouble(Elv))
        Next
        For Each Elv As Double In DblLst
            If Not ElvArr.Contains(Elv) Then ElvArr.Add(Elv)
        Next
        ElvArr.Sort()
        ElvLst.Items.Clear()
        For Each Elv As Double In ElvArr
            ' Entries are stored as text with three decimals; this is the precision PrcLst_Click
            ' parses back.
            ElvLst.Items.Add(Elv.ToString("0.000"))
        Next
    End Sub

    ''' <summary>
    ''' Toggles the base controls and every export button together, so exports are unavailable while
    ''' a run is in progress.
    ''' </summary>
    Private Sub SetButtons(ByVal BooVal As Boolean)
        BasUse.Enabled = BooVal
        BasElv.Enabled = BooVal
        TbrCpy.Enabled = BooVal
        TbrSav.Enabled = BooVal
        TbrPrt.Enabled = BooVal
        TbrTbl.Enabled = BooVal
        TbrExl.Enabled = BooVal
        TbrWrd.Enabled = BooVal
    End Sub

    Private Sub CheckMinMax()
        ' The start elevation always comes from the primary bottom. The end and single values come
        ' from whichever surface's top applies, so that label's Tag must already have been filled
        ' by its selection handler.
        BegElv.Value = CDec(PriBot.Tag)
        If Not SecTog.Checked Then
            EndElv.Value = CDec(PriTop.Tag)
            SngElv.Value = CDec(PriTop.Tag)
        Else
            EndElv.Value = CDec(SecTop.Tag)
            SngElv.Value = CDec(SecTop.Tag)
        End If
    End Sub

    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
        SendToClipboard(ResGrd)
    End Sub

    Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click
        SendToFile(ResGrd)
    End Sub

    Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrPrt.Click
        SendToBrowser(ResGrd)
    End Sub

    Private Sub TbrTbl_Click(sender As Object, e As EventArgs) Handles TbrTbl.Click
        ' The grid's Tag is given the primary surface name with " Cumulative Volume" appended
        ' before the grid is handed to SendToTable.
        ResGrd.Tag = PriNam.Text & " Cumulative Volume"
        SendToTable(ResGrd)
    End Sub

    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
        SendToExcel(ResGrd, False)
    End Sub

    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
        SendToWord(ResGrd, False)
    End Sub

End Class
