' A Windows form that builds a sorted list of elevations and, for each one, fills a grid with
' elevation, height above the first elevation, area, cut and fill for a Civil 3D TIN surface.
' Loading fills both surface lists and restores saved settings, and choosing a surface resets the
' elevation defaults from its extents. Processing takes one of two paths depending on SecTog. With
' it off, a flat temporary base surface is raised step by step under the primary surface inside a
' volume surface. With it on, the volume between the primary and secondary surfaces is turned into
' triangles that are offset by each elevation step, and the whole transaction is then aborted so
' no drawing changes remain.
Imports System.IO

Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports g3 = Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Imports DotNetSupp
Imports DotNetSupp.GenStrings

Public Class SurVolumeIncr
    ''' <summary>
    ''' Stays True until MainForm_Load finishes, so the BasUse and SecNam handlers do nothing while
    ''' the controls are being filled.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Used as the registry subkey for the saved settings and as the help topic key.
    ''' </summary>
    Private ObjKey As String = "SurIncVol"
    ''' <summary>
    ''' Builds an inclusive run from BegElv to EndElv; for example 100 to 110 with a step of 5 gives
    ''' 100, 105 and 110, while a step of 4 gives 100, 104 and 108. A zero or negative interval adds
    ''' nothing, and a start above the end gives an empty list.
    ''' </summary>
    Private Sub AddInt_Click(sender As Object, e As EventArgs) Handles AddInt.Click
        Dim BegVal As Double = CDbl(BegElv.Value)
        Dim EndVal As Double = CDbl(EndElv.Value)
        Dim IntVal As Double = CDbl(Me.IntVal.Value)
        If IntVal > 0 Then
            Dim DblLst As New List(Of Double)
            For Inc As Double = BegVal To EndVal Step IntVal
                DblLst.Add(Inc)
            Next Inc
            AddToList(DblLst)
        End If
        TooBar.Focus()
    End Sub
    Private Sub AddSng_Click(sender As Object, e As EventArgs) Handles AddSng.Click
        Dim DblLst As New List(Of Double)(New Double() {CDbl(SngElv.Value)})
        AddToList(DblLst)
        TooBar.Focus()
    End Sub
    ''' <summary>
    ''' For a CheckBox, Click fires after Checked has flipped, so the new state decides the sign.
    ''' With BasElv at 100 and rows 100 and 105, checking gives 0 and 5, and unchecking adds 100
    ''' back.
    ''' </summary>
    Private Sub BasUse_Click(sender As Object, e As EventArgs) Handles BasUse.Click
        If IsInit = False Then
            If GenStrings.IsValid(BasElv.Text) = True Then
                Dim BasVal As Double = 0.0
                If BasUse.Checked = False Then
                    BasVal += ToDouble(BasElv.Text)
                Else
                    BasVal -= ToDouble(BasElv.Text)
                End If
                ' Only column 0 (elevation) is shifted; the area and volume columns are left
                ' unchanged.
                For i As Integer = 0 To Me.ResGrd.RowCount - 1
                    With Me.ResGrd.Item(0, i)
                        .Value += Math.Round(BasVal, 1)
                    End With
                Next i
            End If
        End If
    End Sub
    Private Sub BegElv_Enter(sender As Object, e As EventArgs) Handles BegElv.Enter
        BegElv.Select(0, BegElv.Text.Length)
    End Sub
    Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click
        Me.Close()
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
    ''' <summary>
    ''' Saves the interval and the BasUse state so MainForm_Load can restore them next time.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        GenRegistry.RegPutValue("C3DTools", ObjKey, "IntVal", Me.IntVal.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "BasUse", Me.BasUse.Checked)
    End Sub
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt()) = True Then
            GenForms.SetDark(Me, AppSupport.AppUseBlu)
        End If
        If System.Diagnostics.Debugger.IsAttached = False Then Me.Text = "C3DTools " & Me.Text
        Me.IntVal.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "IntVal", "5.0")
        Me.BasUse.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "BasUse", False)
        ' The transaction only wraps reading the surface names and the surface extents, which the
        ' PriNam handler does when the first name is assigned.
        Using Trans As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
            Dim SurLst As New List(Of String)(SupExtDictionary.KeyArray(Surfaces.GetNameDict()))
            Me.PriNam.Items.AddRange(SurLst.ToArray())
            Me.SecNam.Items.AddRange(SurLst.ToArray())
            ' The first surface becomes the primary. When a second one exists, it becomes the
            ' secondary and comparison mode is switched on; with no surfaces, selection and
            ' processing are disabled.
            If SurLst.Count > 0 Then
                Me.PriNam.Text = Me.PriNam.Items(0)
                If SurLst.Count > 1 Then
                    Me.SecNam.Text = Me.SecNam.Items(1)
                    Me.SecTog.Enabled = True
                    Me.SecTog.Checked = True
                End If
            Else
                Me.PriNam.Enabled = False
                Me.SecNam.Enabled = False
                Me.PrcLst.Enabled = False
            End If
        End Using
        ' Cleared before the call below so that SecNam_SelectedIndexChanged, reached through
        ' SecTog_CheckedChanged, actually loads the secondary extents.
        IsInit = False
        Me.SecTog_CheckedChanged(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Needs at least one elevation, and each run clears the previous drawing markers and grid rows
    ''' first.
    ''' </summary>
    Private Sub PrcLst_Click(sender As Object, e As EventArgs) Handles PrcLst.Click
        If Me.ElvLst.Items.Count > 0 Then
            BasElv.Text = ""
            SupExtEditor.DrawClear(SupExtEditor.ActEdt())
            Me.ResGrd.Rows.Clear()
            Dim DblLst As New List(Of Double)
            ' AddToList keeps these strings sorted ascending, so DblLst(0) is the lowest elevation
            ' and both branches treat it as the reference.
            For Each Str As String In Me.ElvLst.Items
                DblLst.Add(ToDouble(Str))
            Next Str
            ProBar.Value = 0
            ' Export and base controls stay disabled for the run, and DoEvents lets the form
            ' repaint before the long loop.
            SetButtons(False)
            GenSystem.DoEvents()
            Using Trans As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
                Dim SurId As ObjectId = Surfaces.GetObjectId(Me.PriNam.Text)
                Dim Surfce As Autodesk.Civil.DatabaseServices.TinSurface = SurId.GetObject(OpenMode.ForRead)
                Dim CtrPts As List(Of g3.Point3d) = Surfaces.GetPoints(Me.PriNam.Text, Surfce.GeometricExtents)
                Dim ExtPts As List(Of g3.Point3d) = SupExtPoint3d.HighLow(CtrPts)
                SupExtEditor.DrawTriangle(SupExtEditor.ActEdt(), ExtPts(0), 5)
                SupExtEditor.ActEdt().UpdateScreen()
                Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument
                ' Every temporary surface is created with this style, which is added when the
                ' drawing lacks it.
                If CivDoc.Styles.SurfaceStyles.Contains("Border Only") = False Then
                    CivDoc.Styles.SurfaceStyles.Add("Border Only")
                End If
                Dim SttId As ObjectId = CivDoc.Styles.SurfaceStyles("Border Only")
                If Me.SecTog.Checked = False Then
                    Dim BasNam As String = GenDateTime.DateTimeKey()
                    Dim BasId As ObjectId = Autodesk.Civil.DatabaseServices.TinSurface.Create(BasNam, SttId)
                    Dim Basefc As Autodesk.Civil.DatabaseServices.TinSurface = BasId.GetObject(OpenMode.ForWrite)
                    ' Only the first four extent points are used, with Z forced to 0, giving a
                    ' flat base covering the primary surface's plan extents.
                    Dim ExtPnts As List(Of g3.Point3d) = SupExtExtents3d.Points3D(Surfce.GeometricExtents)
                    For i As Integer = 0 To 3
                        Dim VrtTmp As New g3.Point3d(ExtPnts(i).X, ExtPnts(i).Y, 0.0)
                        Basefc.AddVertex(VrtTmp)
                    Next i
                    Basefc.Rebuild()
                    Dim VolNam As String = GenDateTime.DateTimeKey()
                    Dim VolId As ObjectId = Autodesk.Civil.DatabaseServices.TinVolumeSurface.Create(VolNam, SurId, BasId, SttId)
                    Dim VolSur As Autodesk.Civil.DatabaseServices.TinVolumeSurface = VolId.GetObject(OpenMode.ForWrite)
                    Dim LupCnt As Integer = 0
                    Dim BasVal As Double = 0.0
                    Dim BasCut As Double = 0.0
                    Dim BasFil As Double = 0.0
                    Dim BasNet As Double = 0.0
                    ' Holds the elevation the base currently sits at, so each raise applies only
                    ' the difference; for the list 100, 105, the first pass raises by 100 from 0
                    ' and the second by 5.
                    Dim SurCtr As Double = 0.0
                    For Each Val As Double In DblLst
                        Me.ElvLst.SelectedIndex = LupCnt
                        Me.ElvLst.TopIndex = LupCnt
                        Basefc.RaiseSurface(Val - SurCtr)
                        ' The volume surface must be rebuilt after the base moves, or its
                        ' properties would still describe the previous elevation.
                        VolSur.Rebuild()
                        Dim VolPrp As VolumeSurfaceProperties = VolSur.GetVolumeProperties()
                        Dim Cut As Double = VolPrp.UnadjustedCutVolume
                        Dim Fil As Double = VolPrp.UnadjustedFillVolume
                        Dim Diff As Double = VolPrp.UnadjustedNetVolume
                        ' On the first row BasElv receives the starting elevation for later use by
                        ' BasUse_Click. When BasUse is checked, that row's rounded volumes are
                        ' kept and passed with every row's values to GenDouble.Subtract.
                        If LupCnt = 0 Then
                            BasElv.Text = Val.ToString("0.00")
                            If BasUse.Checked = True Then
                                BasCut = Math.Round(Cut, 1)
                                BasFil = Math.Round(Fil, 1)
                                BasNet = Math.Round(Diff, 1)
                            End If
                        End If
                        Dim AreSum As Double = 0.0
                        ' Only contour polylines whose elevation exactly equals Val add to the
                        ' area, and none found gives an area of 0.
                        Dim CtrCol As ObjectIdCollection = Surfce.ExtractContoursAt(Val)
                        If CtrCol.Count > 0 Then
                            For Each CtrObj As ObjectId In CtrCol
                                Dim CtrLow As Autodesk.AutoCAD.DatabaseServices.Polyline = CtrObj.GetObject(OpenMode.ForRead)
                                If CtrLow.Elevation.Equals(Val) = True Then
                                    AreSum += CtrLow.Area
                                End If
                            Next CtrObj
                        End If
                        Dim RowCnt As Integer = Me.ResGrd.Rows.Add
                        Me.ResGrd.Item(0, RowCnt).Value = Val
                        ' Column 1 is the height above the first row; rows at 100, 105 and 110
                        ' give 0, 5 and 10.
                        If RowCnt = 0 Then
                            Me.ResGrd.Item(1, RowCnt).Value = 0.0
                        Else
                            Dim SurLow As Double = CDbl(Me.ResGrd.Item(0, 0).Value)
                            Dim SurTop As Double = CDbl(Me.ResGrd.Item(0, RowCnt).Value)
                            Me.ResGrd.Item(1, RowCnt).Value = SurTop - SurLow
                        End If
                        Me.ResGrd.Item(2, RowCnt).Value = AreSum
                        Me.ResGrd.Item(3, RowCnt).Value = DotNetSupp.GenDouble.Subtract(Cut, BasCut)
                        Me.ResGrd.Item(4, RowCnt).Value = DotNetSupp.GenDouble.Subtract(Fil, BasFil)
                        ' Clearing the current cell and refreshing makes each new row visible
                        ' while the loop is still running on the UI thread.
                        Me.ResGrd.CurrentCell = Nothing
                        Me.ResGrd.Refresh()
                        SurCtr = Val
                        LupCnt += 1
                        ' The percentage follows completed elevations, so 3 of 4 gives 75.
                        Me.ProBar.Value = CInt((LupCnt / DblLst.Count) * 100)
                    Next
                    Basefc.Erase()
                    VolSur.Erase()

                ElseIf Me.SecTog.Checked = True Then

                    Dim ModSpc As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs(), OpenMode.ForWrite)
                    ' Comparison mode builds a volume surface between the primary and secondary
                    ' surfaces and pastes it into a new surface. That surface is shifted by
                    ' GenDouble.Inverted of its lowest Z and read once as triangles in TriOrg,
                    ' which every step reuses.
                    Dim Sur02 As ObjectId = Surfaces.GetObjectId(Me.SecNam.Text)
                    Dim Basefc As Autodesk.Civil.DatabaseServices.TinSurface = Sur02.GetObject(OpenMode.ForRead)
                    Dim NamVol As String = GenDateTime.DateTimeKey()
                    Dim IdVol As ObjectId = Autodesk.Civil.DatabaseServices.TinVolumeSurface.Create(NamVol, SurId, Sur02, SttId)
                    Dim VolSur As Autodesk.Civil.DatabaseServices.TinVolumeSurface = IdVol.GetObject(OpenMode.ForWrite)
                    Dim NamSur As String = GenDateTime.DateTimeKey()
                    Dim IdSur As ObjectId = Autodesk.Civil.DatabaseServices.TinSurface.Create(NamSur, SttId)
                    Dim ProSur As Autodesk.Civil.DatabaseServices.TinSurface = IdSur.GetObject(OpenMode.ForWrite)
                    ProSur.PasteSurface(IdVol)
                    ProSur.RaiseSurface(GenDouble.Inverted(ProSur.GeometricExtents.MinPoint.Z))
                    Dim TriOrg As List(Of Triangle) = CivCommon.GetTrianglesBasic(ProSur)

                    ' The first elevation is the reference, so its row is written as all zeros.
                    Dim BasVal As Double = DblLst(0)
                    Dim RowCnt As Integer = Me.ResGrd.Rows.Add
                    Me.ResGrd.Item(0, RowCnt).Value = BasVal
                    Me.ResGrd.Item(1, RowCnt).Value = 0.0
                    Me.ResGrd.Item(2, RowCnt).Value = 0.0
                    Me.ResGrd.Item(3, RowCnt).Value = 0.0
                    Me.ResGrd.Item(4, RowCnt).Value = 0.0

                    Dim DisCtr As Double = 0.0
                    ' DisCtr adds up the step sizes, so it equals the current elevation minus the
                    ' first one; 100, 105, 112 gives 5, then 12. TriangleList.Volumes compares the
                    ' two lists built at that offset and supplies the area, cut and fill.
                    For Cnt As Integer = 1 To DblLst.Count - 1

                        Dim SurTop As Double = DblLst(Cnt)

                        DisCtr += SurTop - BasVal
                        Me.ElvLst.SelectedIndex = Cnt
                        Me.ElvLst.TopIndex = Cnt

                        Dim TriMax As List(Of Triangle) = TriangleList.Maximized(TriOrg, DisCtr)
                        Dim TriMin As List(Of Triangle) = TriangleList.Flattened(TriOrg, DisCtr)
                        Dim VolRes As Triangulation.VolResults = TriangleList.Volumes(TriMax, TriMin)

                        RowCnt = Me.ResGrd.Rows.Add
                        Me.ResGrd.Item(0, RowCnt).Value = SurTop
                        Me.ResGrd.Item(1, RowCnt).Value = DisCtr
                        Me.ResGrd.Item(2, RowCnt).Value = VolRes.TotAre
                        Me.ResGrd.Item(3, RowCnt).Value = VolRes.CutVol
                        Me.ResGrd.Item(4, RowCnt).Value = VolRes.FilVol

                        Me.ResGrd.CurrentCell = Nothing
                        Me.ResGrd.Refresh()

                        BasVal = SurTop
                        ' Cnt / Count never reaches 1 inside the loop, so the bar is set to 100
                        ' afterwards.
                        Me.ProBar.Value = CInt((Cnt / DblLst.Count) * 100)

                    Next
                    Me.ProBar.Value = 100

                    VolSur.Erase()

                End If
                ' Aborting rolls back everything done in this transaction, including the temporary
                ' surfaces and any added style; only the grid keeps the results.
                Trans.Abort()
            End Using
            SetButtons(True)
            GenSystem.DoEvents()
        Else
            MsgBox("No Elevations Specified", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub
    ''' <summary>
    ''' Raw extents go into Tag for CheckMinMax, and two-decimal text goes into the labels. The
    ''' elevation list and results are cleared because they belonged to the previous surface.
    ''' </summary>
    Private Sub SecNam_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles SecNam.SelectedIndexChanged
        If IsInit = False Then
            If Me.SecNam.SelectedIndex > -1 Then
                Using Trans As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
                    Dim SurId As ObjectId = Surfaces.GetObjectId(Me.SecNam.Text)
                    Dim Surfce As Autodesk.Civil.DatabaseServices.Surface = SurId.GetObject(OpenMode.ForRead)
                    Me.SecTop.Tag = Surfce.GeometricExtents.MaxPoint.Z
                    Me.SecTop.Text = CDbl(Me.SecTop.Tag).ToString("0.00")
                    Me.SecBot.Tag = Surfce.GeometricExtents.MinPoint.Z
                    Me.SecBot.Text = CDbl(Me.SecBot.Tag).ToString("0.00")
                    CheckMinMax()
                    Me.ElvLst.Items.Clear()
                    Me.ResGrd.Rows.Clear()
                    Trans.Commit()
                End Using
            End If
        End If
    End Sub
    ''' <summary>
    ''' Also called directly from MainForm_Load with Nothing arguments. Turning comparison on
    ''' reloads the secondary surface's extents.
    ''' </summary>
    Private Sub SecTog_CheckedChanged(sender As Object, e As EventArgs) Handles SecTog.CheckedChanged
        Me.SecNam.Enabled = SecTog.Checked
        Me.SecLb1.Enabled = SecTog.Checked
        Me.SecBot.Enabled = SecTog.Checked
        Me.SecLb2.Enabled = SecTog.Checked
        Me.SecTop.Enabled = SecTog.Checked
        If Me.SecTog.Checked = True Then Me.SecNam_SelectedIndexChanged(Nothing, Nothing)
    End Sub
    Private Sub ShoHlp_Click(sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
    End Sub
    Private Sub SngElv_Enter(sender As Object, e As EventArgs) Handles SngElv.Enter
        SngElv.Select(0, SngElv.Text.Length)
    End Sub
    ''' <summary>
    ''' Unlike the secondary handler, this one has no IsInit check, so it also runs during
    ''' MainForm_Load when the first name is assigned.
    ''' </summary>
    Private Sub SurLst_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles PriNam.SelectedIndexChanged
        Using Trans As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
            Dim SurId As ObjectId = Surfaces.GetObjectId(Me.PriNam.Text)
            Dim Surfce As Autodesk.Civil.DatabaseServices.Surface = SurId.GetObject(OpenMode.ForRead)
            Me.PriTop.Tag = Surfce.GeometricExtents.MaxPoint.Z
            Me.PriTop.Text = CDbl(Me.PriTop.Tag).ToString("0.00")
            Me.PriBot.Tag = Surfce.GeometricExtents.MinPoint.Z
            Me.PriBot.Text = CDbl(Me.PriBot.Tag).ToString("0.00")
            CheckMinMax()
            Me.ElvLst.Items.Clear()
            Me.ResGrd.Rows.Clear()
            Trans.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Merges new values into the existing list without duplicates and rewrites it ascending with
    ''' three decimals. With "100.000" present, adding 105 and 100 leaves "100.000" and "105.000".
    ''' </summary>
    Private Sub AddToList(ByVal DblLst As List(Of Double))
        DblLst.Sort()
        Dim ColLst As New List(Of Double)
        ' Existing entries are parsed back from their text, so duplicates are found by comparing
        ' the three-decimal values.
        For Each Str As String In Me.ElvLst.Items
            ColLst.Add(ToDouble(Str))
        Next Str
        For Each Val As Double In DblLst
            If ColLst.Contains(Val) = False Then ColLst.Add(Val)
        Next
        ColLst.Sort()
        Me.ElvLst.Items.Clear()
        For Each Val As Double In ColLst
            Me.ElvLst.Items.Add(Val.ToString("0.000"))
        Next Val
    End Sub
    ''' <summary>
    ''' Toggles the base controls and every export button together, so none can act on a partly
    ''' filled grid.
    ''' </summary>
    Private Sub SetButtons(ByVal BooVal As Boolean)
        Me.BasUse.Enabled = BooVal
        Me.BasElv.Enabled = BooVal
        Me.TbrCpy.Enabled = BooVal
        Me.TbrSav.Enabled = BooVal
        Me.TbrPrt.Enabled = BooVal
        Me.TbrTbl.Enabled = BooVal
        Me.TbrExl.Enabled = BooVal
        Me.TbrWrd.Enabled = BooVal
    End Sub
    ''' <summary>
    ''' The begin elevation always comes from the primary bottom. End and single elevations use the
    ''' secondary top in comparison mode, otherwise the primary top.
    ''' </summary>
    Private Sub CheckMinMax()
        Me.BegElv.Value = CDec(Me.PriBot.Tag)
        If Me.SecTog.Checked = False Then
            Me.EndElv.Value = CDec(Me.PriTop.Tag)
            Me.SngElv.Value = CDec(Me.PriTop.Tag)
        Else
            Me.EndElv.Value = CDec(Me.SecTop.Tag)
            Me.SngElv.Value = CDec(Me.SecTop.Tag)
        End If
    End Sub
    Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        SupExtDataGrid.SendToClipboard(Me.ResGrd)
    End Sub
    Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click
        SupExtDataGrid.SendToFile(Me.ResGrd)
    End Sub
    Private Sub TbrPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPrt.Click
        SupExtDataGrid.SendToBrowser(Me.ResGrd)
    End Sub
    Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
        ' The grid's Tag carries a label built from the primary surface name, set just before the
        ' grid is sent to a table.
        Me.ResGrd.Tag = Me.PriNam.Text & " Cumulative Volume"
        SupExtDataGrid.SendToTable(Me.ResGrd)
    End Sub
    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        SupExtDataGrid.SendToExcel(Me.ResGrd, False)
    End Sub
    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(Me.ResGrd, False)
    End Sub
End Class
