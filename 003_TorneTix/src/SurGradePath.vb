' Traces a path that holds a chosen percent grade across a Civil 3D surface and saves it as a 3D
' polyline feature line. Accept_Click closes the dialog, asks for a start point, then uses one of
' two methods. The TIN method walks from triangle to neighbouring triangle through grade exit
' points. The polar method samples surface elevations around the current point at a set step
' length. Both methods append to one shared point list, and when it holds at least two points a
' Polyline3d is written to model space and handed to CivFeature.FeatureAdd. Settings are read from
' the registry under ObjKey on load and written back on closing, and the surface selection decides
' which method can be chosen.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices
Imports TorneTix.DotNetSupp

Public Class SurGradePath
    Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub
    Private Pass As Boolean
    Dim TarGrd, HorDis, GrdTol As Double
    ''' <summary>
    ''' Registry subkey under which the settings are saved, and the topic passed to ShowHelp.
    ''' </summary>
    Dim ObjKey As String = "SurGrdPth"
    ''' <summary>
    ''' Maps each surface name to its type text; filled on load and read whenever the surface
    ''' selection changes.
    ''' </summary>
    Private SurDic As Dictionary(Of String, String)
    ''' <summary>
    ''' Closing the form here first fires MainForm_FormClosing, so the current settings are saved
    ''' before tracing; the control values are still read afterwards for the trace itself.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        Call SupExtEditor.SetStatus(ActEdt, "")
        Call SupExtEditor.FormHide(ActEdt, Me, False)
        ' Zero opacity hides the dialog while it closes, and DoEvents lets pending window messages
        ' run before the editor prompts begin.
        Me.Opacity = 0
        Me.Close()
        Call DotNetSupp.GenSystem.DoEvents
        Dim PtsPO As New Autodesk.AutoCAD.EditorInput.PromptPointOptions(vbCrLf & "DS> Starting Point:")
        Dim PtsPr As Autodesk.AutoCAD.EditorInput.PromptPointResult = ActEdt.GetPoint(PtsPO)
        If PtsPr.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            '
            Dim PtsLst As New List(Of Autodesk.AutoCAD.Geometry.Point3d) 'This list holds the points
            ' Target grade in percent. The polar method compares it with slope times 100, and the
            ' TIN method passes it to ExitPoints.
            Dim PtsGrd As Double = PerGrd.Value
            Dim ObjPnt As Autodesk.AutoCAD.Geometry.Point3d = PtsPr.Value
            '
            Using ActTrn As Autodesk.AutoCAD.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
                Dim Triangles As New List(Of Triangle)
                ' Both methods share PtsLst and ObjPnt; whichever one runs leaves the traced
                ' vertices in PtsLst for the polyline step below.
                If MthTin.Checked = True Then                                             'Check for radio button selection
                    Dim TinObjId As Autodesk.AutoCAD.DatabaseServices.ObjectId = Surfaces.GetObjectId(SurNam.Text)
                    Dim TinSur As Autodesk.Civil.DatabaseServices.TinSurface = TinObjId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    ' Triangles are taken into an indexed list so that later lookups and the
                    ' visited list work by integer index; the surface reference is dropped once
                    ' read.
                    Triangles = CivCommon.GetTrianglesIndexed(TinSur)
                    TinSur = Nothing
                    ' Decimal places passed to ExitPoints during the walk: the first list entry
                    ' gives 1 and the second gives 2, while no selection (-1) gives 0.
                    Dim DecPla As Integer = TinDec.SelectedIndex + 1
                    '
                    Dim StrTri As Integer = TriangleList.FindTriangleAt(Triangles, ObjPnt)
                    If StrTri > -1 Then
                        Dim StrTan As Triangle = Triangles.Item(StrTri)
                        ' The start point takes the triangle's interpolated elevation, so the
                        ' first vertex lies on the surface.
                        Dim StrPnt As Double = StrTan.ElevationAt(ObjPnt)
                        SupExtPoint3d.SetElevAbsolute(ObjPnt, StrPnt)
                        PtsLst.Add(ObjPnt)
                        SupExtEditor.EchoString(ActEdt, "DS> Beginning Point: " & SupExtPoint3d.ToStringXYZ(ObjPnt, "0.00"), True)
                        '
                        Dim StrAzm As New List(Of Double)
                        ' Candidate exits from the start triangle along which the target grade can
                        ' be held. StrAzm is filled in the same order, so an index into StrAzm
                        ' also indexes StrExt.
                        Dim StrExt As List(Of Autodesk.AutoCAD.Geometry.Point3d) = StrTan.ExitPoints(ObjPnt, PtsGrd, 2)
                        If StrExt.Count > 0 Then
                            For Each EndPoi As Autodesk.AutoCAD.Geometry.Point3d In StrExt
                                Dim StrAng As Double = SupExtMath.Azimuth(ObjPnt, EndPoi)
                                ' Each candidate is shown as a temporary line with an arrow at its
                                ' exit, and the start is marked with a dot, so the user can pick
                                ' among them.
                                Call SupExtEditor.DrawLine(ActEdt, ObjPnt, EndPoi, 4)
                                Call SupExtEditor.DrawArrow(ActEdt, EndPoi, StrAng, 10)
                                StrAzm.Add(StrAng)
                            Next
                            SupExtEditor.DrawDot(ActEdt, ObjPnt, 10)
                            SupExtEditor.EchoString(ActEdt, "DS> Total of (" & StrExt.Count & ") Starting Directions !!!", True)
                            '
                            SupExtEditor.SetStatus(ActEdt, "Current Elevation: " & ObjPnt.Z.ToString("F2"))
                            '
                            Dim PtsDir As New Autodesk.AutoCAD.EditorInput.PromptPointOptions(vbCrLf & "DS> Pick Direction: ")
                            PtsDir.BasePoint = ObjPnt : PtsDir.UseBasePoint = True : PtsDir.AllowNone = False
                            Dim PtsPri As Autodesk.AutoCAD.EditorInput.PromptPointResult = ActEdt.GetPoint(PtsDir)
                            ' Any status other than OK skips the walk, and the single start vertex
                            ' is then too short to make a polyline.
                            If PtsPri.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                                '
                                Dim BeaAng As Double = SupExtMath.Azimuth(ObjPnt, PtsPri.Value)
                                ' The pick only chooses a direction: the candidate azimuth closest
                                ' to the picked bearing wins. For example, with candidates at 40
                                ' and 200 degrees, a pick at 60 chooses 40, and ObjPnt jumps to
                                ' that candidate's exit point. IndexOf returns the first match, so
                                ' equal azimuths resolve to the earlier exit.
                                Dim ClsBea As Double = DotNetSupp.GenDouble.Closest(StrAzm, BeaAng, False)
                                Dim ClsIdx As Integer = StrAzm.IndexOf(ClsBea)
                                ObjPnt = StrExt.Item(ClsIdx)
                                PtsLst.Add(ObjPnt)
                                SupExtEditor.DrawClear(ActEdt)
                                ActEdt.UpdateScreen()
                                ' Heading of the first leg, which each later step tries to keep.
                                Dim LstAng As Double = SupExtMath.Azimuth(PtsLst.Item(PtsLst.Count - 2), ObjPnt)
                                '
                                Dim LstTri As New List(Of Integer)({StrTri})
                                Dim PnaSet As Boolean = False
                                Do Until PnaSet = True
                                    StrAzm.Clear()
                                    Dim NbrExi As New List(Of Autodesk.AutoCAD.Geometry.Point3d)
                                    Dim NbrTri As New List(Of Integer)
                                    ' StrTri is the triangle most recently entered, and only its
                                    ' neighbours are searched for the next step. On the first pass
                                    ' it is still the start triangle.
                                    Dim NbrInd As List(Of Integer) = TriangleList.FindNeighbors(Triangles, StrTri)
                                    For Each TriNum As Integer In NbrInd
                                        If LstTri.Contains(TriNum) = False Then         'makes sure triangle wasnt visited before
                                            Dim NbrTan As Triangle = Triangles.Item(TriNum)
                                            ' Exits are computed from the current point, which
                                            ' lies on a shared edge, across the neighbour at the
                                            ' target grade.
                                            StrExt = NbrTan.ExitPoints(ObjPnt, PtsGrd, DecPla)
                                            For Each EndPoi As Autodesk.AutoCAD.Geometry.Point3d In StrExt
                                                StrAzm.Add(SupExtMath.Azimuth(ObjPnt, EndPoi))
                                                ' NbrExi, NbrTri and StrAzm stay parallel, so one
                                                ' index gives the exit point, its triangle and its
                                                ' azimuth.
                                                NbrExi.Add(EndPoi) : NbrTri.Add(TriNum)
                                            Next
                                        End If
                                    Next
                                    If NbrExi.Count > 0 Then
                                        ' Among all neighbour exits, the one whose azimuth is
                                        ' closest to the previous heading is taken. Its triangle
                                        ' becomes current and is marked visited.
                                        ClsBea = DotNetSupp.GenDouble.Closest(StrAzm, LstAng, True)
                                        ClsIdx = StrAzm.IndexOf(ClsBea)
                                        ObjPnt = NbrExi.Item(ClsIdx)
                                        StrTri = NbrTri.Item(ClsIdx)
                                        PtsLst.Add(ObjPnt)
                                        LstTri.Add(StrTri)
                                        ' The chosen azimuth becomes the reference heading for the
                                        ' next step.
                                        LstAng = ClsBea
                                    Else
                                        ' No unvisited neighbour offers an exit at this grade;
                                        ' this is the only way the walk ends.
                                        PnaSet = True
                                        Exit Do
                                    End If
                                    SupExtEditor.SetStatus(ActEdt, "Current Elevation: " & ObjPnt.Z.ToString("F2"))
                                    ActEdt.UpdateScreen()
                                Loop
                            End If
                        Else
                            ' No exit at the target grade exists in this triangle, so the grade
                            ' range through the point is reported instead, from GradeRange's first
                            ' and second items.
                            SupExtEditor.EchoString(ActEdt, "DS> Unable to find " & PtsGrd.ToString & " grade at this point!", True)
                            Dim PntRng As List(Of Double) = StrTan.GradeRange(ObjPnt, PtsGrd)
                            SupExtEditor.EchoString(ActEdt, "DS> Grade range at this point is " & PntRng.Item(0).ToString("F2") & " to " & PntRng.Item(1).ToString("F2"), True)
                        End If
                    Else
                        ' Reached when the start point falls inside no triangle.
                        SupExtEditor.EchoString(ActEdt, "DS> Unable To Locate Beginning Triangle !!!", True)
                    End If

                ElseIf MthPol.Checked = True Then
                    ' Activation is undone by Surfaces.Deactivate when this branch ends.
                    Surfaces.Activate(SurNam.Text)
                    ' Finally ensures the surface activated above is deactivated even if a query
                    ' throws.
                    Try
                    Dim ObjElv As Double = Surfaces.ElevAtPoint(ObjPnt, SurNam.Text)                     'briefly activate surface to query elevation
                    ' Elevations not above -32000 are treated as lying off the surface, here and
                    ' in every later query.
                    If ObjElv > -32000 Then
                        SupExtPoint3d.SetElevAbsolute(ObjPnt, ObjElv)
                        PtsLst.Add(ObjPnt)
                        Dim BrkOut As Boolean = False
                        ' Step length of each polar segment; this local hides the HorDis field.
                        Dim HorDis As Double = HorVal.Value
                        ' Allowed gap in percent between the measured slope and the target grade.
                        ' For example, a target of 10 with a tolerance of 0.99 accepts a 10.5%
                        ' sample (gap 0.5) but rejects 11.2% (gap 1.2).
                        Dim EleTol As Double = TolVal.Value
                        Dim OriAng As Double = 0                                                          'sets initial azimuth to zero
                        ' True runs a full 360-degree sweep that asks the user for a direction;
                        ' False runs a narrow search around the last heading OriAng without
                        ' prompting.
                        Dim FulSwp As Boolean = True
                        Do                                                                                  'loop until broken
                            If FulSwp = True Then
                                ' With panning on, the view recentres on the current point only
                                ' when that point has left the visible extents.
                                If PanSwp.Checked = True Then
                                    Dim CurExt As Extents3d = SupExtEditor.Extents(ActEdt)
                                    If SupExtExtents3d.Encloses(CurExt, ObjPnt, True) = False Then
                                        Call SupExtEditor.ZoomCenter(ActEdt, ObjPnt, 0)
                                    End If
                                End If
                                Dim AngAry As New List(Of Double)
                                Dim IniBea As Double = 0
                                '
                                Do
                                    ' The full sweep samples one unit out at every whole bearing
                                    ' from 0 to 360 (361 samples) and keeps each bearing whose
                                    ' slope is within tolerance of the target.
                                    Dim StrPnt As Autodesk.AutoCAD.Geometry.Point3d = SupExtMath.PntPolar(ObjPnt, IniBea, 1, Double.MinValue)
                                    ObjElv = Surfaces.ElevAtPoint(StrPnt, SurNam.Text)
                                    If ObjElv > -32000 Then
                                        SupExtPoint3d.SetElevAbsolute(StrPnt, ObjElv)
                                        ' SlopeTo times 100 gives percent, the same unit as
                                        ' PtsGrd.
                                        Dim PntSlp As Double = SupExtPoint3d.SlopeTo(ObjPnt, StrPnt) * 100
                                        Dim AngTol As Double = Math.Abs(PntSlp - PtsGrd)                                   'calculate differential from design grade
                                        If AngTol < EleTol Then                                                         'if lower then tolerance add to array
                                            AngAry.Add(IniBea)
                                        End If
                                    End If
                                    IniBea += 1
                                Loop Until IniBea > 360
                                ' A sweep with at most one matching bearing, or with 99 or more,
                                ' ends the trace without a prompt.
                                If AngAry.Count > 1 And AngAry.Count < 99 Then                                      'first angle and last angle are the same
                                    SupExtEditor.Redraw(ActEdt, Nothing, 1)                                                            'clear anything laying around
                                    ' Matching bearings are drawn as arrows from a marker at the
                                    ' current point for the user to choose from.
                                    SupExtEditor.GrMarker(ObjPnt, 1)
                                    For Each AngAzm As Double In AngAry
                                        SupExtEditor.GrArrow(ObjPnt, AngAzm, 1)
                                    Next
                                    Dim PtsPM As New Autodesk.AutoCAD.EditorInput.PromptPointOptions(vbCrLf & "DS> Pick Direction (Enter to End): ")
                                    ' Enter (None), Escape (Cancel) or any other non-OK status
                                    ' ends the trace.
                                    PtsPM.BasePoint = ObjPnt : PtsPM.UseBasePoint = True : PtsPM.AllowNone = True
                                    Dim PtsPP As Autodesk.AutoCAD.EditorInput.PromptPointResult = ActEdt.GetPoint(PtsPM)
                                    If PtsPP.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                                        Dim PikPNT As Autodesk.AutoCAD.Geometry.Point3d = PtsPP.Value
                                        Dim PikBea As Double = SupExtMath.Azimuth(ObjPnt, PikPNT)                                 'calculate azimuth from picked point
                                        ' The picked bearing snaps to the nearest matching
                                        ' bearing, which seeds the narrow search on the following
                                        ' passes.
                                        OriAng = DotNetSupp.GenDouble.Closest(AngAry, PikBea, False)                                      'calculate closest value and assign to Pick Angle
                                        FulSwp = False
                                    Else
                                        BrkOut = True
                                    End If
                                Else
                                    BrkOut = True
                                End If
                                '
                            Else
                                '
                                Dim OldDif As Double = -1
                                ' Candidate bearings span OriAng plus or minus 90 degrees and are
                                ' densest near the last heading: 0.05 steps within 2.5 degrees,
                                ' 0.1 out to 5, 0.25 out to 15, then 0.5 out to 90. For example,
                                ' an OriAng of 30 gives candidates from -60 to 120.
                                Dim NewAng As New List(Of Double)
                                DotNetSupp.GenDouble.AddRange(NewAng, OriAng - 2.5, OriAng + 2.5, 0.05) 'center
                                DotNetSupp.GenDouble.AddRange(NewAng, OriAng - 5.0, OriAng - 2.5, 0.1)  'before center
                                DotNetSupp.GenDouble.AddRange(NewAng, OriAng + 2.5, OriAng + 5.0, 0.1)  'after center
                                DotNetSupp.GenDouble.AddRange(NewAng, OriAng - 10, OriAng - 5.0, 0.25)  'before center
                                DotNetSupp.GenDouble.AddRange(NewAng, OriAng + 5.0, OriAng + 10, 0.25)  'after center
                                DotNetSupp.GenDouble.AddRange(NewAng, OriAng - 15, OriAng - 10, 0.25)   'before center
                                DotNetSupp.GenDouble.AddRange(NewAng, OriAng + 10, OriAng + 15, 0.25)   'after center
                                DotNetSupp.GenDouble.AddRange(NewAng, OriAng - 45, OriAng - 15, 0.5)   'before center
                                DotNetSupp.GenDouble.AddRange(NewAng, OriAng + 15, OriAng + 45, 0.5)   'after center
                                DotNetSupp.GenDouble.AddRange(NewAng, OriAng - 90, OriAng - 45, 0.5)   'before center
                                DotNetSupp.GenDouble.AddRange(NewAng, OriAng + 45, OriAng + 90, 0.5)   'after center
                                '
                                Dim MinAng As Double = Double.MaxValue
                                ' Each candidate is sampled HorDis out, and among those within
                                ' tolerance the smallest gap wins. MinAng holds that smallest gap,
                                ' and OldDif holds the bearing that produced it.
                                Dim MinDif As Double
                                For Each PnaAng As Double In NewAng
                                    Dim StrPnt As Autodesk.AutoCAD.Geometry.Point3d = SupExtMath.PntPolar(ObjPnt, PnaAng, HorDis, Double.MinValue)
                                    ObjElv = Surfaces.ElevAtPoint(StrPnt, SurNam.Text)
                                    If ObjElv > -32000 Then
                                        SupExtPoint3d.SetElevAbsolute(StrPnt, ObjElv)
                                        Dim PntSlp As Double = SupExtPoint3d.SlopeTo(ObjPnt, StrPnt) * 100
                                        MinDif = Math.Abs(PntSlp - PtsGrd)                                   'calculate differential from design grade
                                        If MinDif < EleTol Then
                                            If MinDif < MinAng Then
                                                MinAng = MinDif
                                                OldDif = PnaAng
                                            End If
                                        End If
                                    End If
                                Next
                                ' MinAng still at MaxValue means no candidate met the tolerance.
                                ' FulSwp is then set, so the next pass sweeps all bearings from
                                ' the current point and asks the user again.
                                If MinAng < Double.MaxValue Then
                                    OriAng = OldDif
                                    ' The chosen point's elevation is queried again and written
                                    ' into the vertex before it is checked against the off-surface
                                    ' bound.
                                    Dim SegPnt As Autodesk.AutoCAD.Geometry.Point3d = SupExtMath.PntPolar(ObjPnt, OriAng, HorDis, -9999)
                                    ObjElv = Surfaces.ElevAtPoint(SegPnt, SurNam.Text)
                                    SupExtEditor.SetStatus(ActEdt, "Current Elevation: " & ObjElv.ToString("F2"))
                                    SupExtPoint3d.SetElevAbsolute(SegPnt, ObjElv)
                                    If ObjElv > -32000 Then
                                        SupExtEditor.GrDraw(ObjPnt, SegPnt, 1, False)
                                        PtsLst.Add(SegPnt)
                                        ' A MaxVal of 0 means no length limit. Otherwise the trace
                                        ' stops once the total length through PtsLst passes
                                        ' MaxVal, keeping the vertex that crossed it.
                                        If System.Convert.ToDouble(MaxVal.Value) > 0 Then
                                            Dim CurLen As Double = SupExtPoint3d.Length(PtsLst, False)
                                            If CurLen > System.Convert.ToDouble(MaxVal.Value) Then
                                                BrkOut = True
                                            End If
                                        End If
                                        ' The new vertex becomes the base for the next step.
                                        ObjPnt = SegPnt
                                        Call DotNetSupp.GenSystem.DoEvents
                                    Else
                                        SupExtEditor.EchoString(ActEdt, "DS> Projected Point is Outside Surface Limits", True)
                                        BrkOut = True
                                    End If
                                Else
                                    FulSwp = True
                                End If
                                DotNetSupp.GenSystem.DoEvents
                            End If
                        Loop Until BrkOut = True
                    Else
                        SupExtEditor.EchoString(ActEdt, "DS> Error Obtaining Starting Elevation !!!", True)
                    End If
                    Finally
                        Surfaces.Deactivate()                                                           'deactivate surface
                    End Try
                End If
                SupExtEditor.EchoString(ActEdt, vbCrLf & vbCrLf, True)
                ' A polyline needs at least two vertices, so a cancelled or failed trace adds
                ' nothing to the drawing.
                If PtsLst.Count > 1 Then
                    Dim NewId As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null
                    ' A separate inner transaction is committed before FeatureAdd, so the polyline
                    ' is committed by the time FeatureAdd receives its ObjectId.
                    Using AcTrSs As Autodesk.AutoCAD.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction()
                        Dim BlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = ModelSpace(ActDbs, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                        Using New3dPoly As Autodesk.AutoCAD.DatabaseServices.Polyline3d = New Autodesk.AutoCAD.DatabaseServices.Polyline3d(Autodesk.AutoCAD.DatabaseServices.Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(PtsLst), False) 'create new polyline object
                            New3dPoly.SetDatabaseDefaults() : BlkTbl.AppendEntity(New3dPoly) : AcTrSs.AddNewlyCreatedDBObject(New3dPoly, True) : NewId = New3dPoly.ObjectId
                        End Using : AcTrSs.Commit()
                    End Using
                    Call CivFeature.FeatureAdd(NewId, "Common", "Standard", Nothing)
                End If
                ' The outer transaction covers the surface reads and FeatureAdd, and it is
                ' committed only when a start point was given.
                ActTrn.Commit()
            End Using
        End If
        ' Temporary graphics and the status line are cleared whether or not a start point was
        ' picked.
        Call SupExtEditor.DrawClear(ActEdt) : ActEdt.UpdateScreen() : Call SupExtEditor.SetStatus(ActEdt, "")
    End Sub
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Hides the dialog while a positive, non-zero distance is picked on screen; a cancelled prompt
    ''' leaves HorVal unchanged.
    ''' </summary>
    Private Sub HorPik_Click(sender As Object, e As EventArgs) Handles HorPik.Click
        Call SupExtEditor.FormHide(ActEdt, Me, False)
        Dim PtsPD As New PromptDistanceOptions(vbCrLf & "DS> Distance:")
        PtsPD.AllowZero = False : PtsPD.AllowNegative = False
        Dim PtsPR As PromptDoubleResult = ActEdt.GetDistance(PtsPD)
        If PtsPR.Status = PromptStatus.OK Then HorVal.Value = PtsPR.Value
        Call SupExtEditor.FormShow(ActEdt, Me, False)
    End Sub
    ''' <summary>
    ''' Saves each setting under the C3DTools key and the ObjKey subkey, using the same names that
    ''' MainForm_Load reads back.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Call DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "PerGrd", PerGrd.Value)
        Call DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "HorDis", HorVal.Value)
        Call DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "TolVal", TolVal.Value)
        Call DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "MaxVal", MaxVal.Value)
        Call DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "PanSwp", PanSwp.Checked)
        Call DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "MthPol", MthPol.Checked)
        Call DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "MthTin", MthTin.Checked)
        Call DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "TinDec", TinDec.Text)
    End Sub
    Private Sub MainForm_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        If SupExtEditor.DarkTheme(ActEdt()) = True Then
            Call DotNetSupp.GenForms.SetDark(Me, AppSupport.AppUseBlu)
        End If
        If System.Diagnostics.Debugger.IsAttached = False Then
            Me.Text = "C3DTools " + Me.Text
        End If
        ' Defaults apply when nothing is saved: a 10 percent grade, a 5 unit step, a 0.99
        ' tolerance, no length limit, and the polar method.
        PerGrd.Value = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "PerGrd", 10.0)
        HorVal.Value = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "HorDis", 5.0)
        TolVal.Value = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "TolVal", 0.99)
        MaxVal.Value = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "MaxVal", 0.0)
        PanSwp.Checked = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "PanSwp", True)
        MthPol.Checked = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "MthPol", True)
        MthTin.Checked = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "MthTin", False)
        TinDec.Text = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "TinDec", "0.00")
        Using ActTrn As Autodesk.AutoCAD.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction
            ' Surface names fill the combo box. When there are none, Accept is disabled, since
            ' both methods need a surface.
            SurDic = Surfaces.GetNameDict
            SurNam.Items.AddRange(SupExtDictionary.KeyArray(SurDic))                                         'sorts surface in dictionary object
            If SurNam.Items.Count > 0 Then
                ' Selecting the first name raises SurNam_SelectedIndexChanged, which can override
                ' the restored method choice according to surface type.
                SurNam.Text = SurNam.Items.Item(0)
            Else
                Accept.Enabled = False
            End If
        End Using
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        Call SupExtEditor.ShowHelp(ActEdt, ObjKey)
    End Sub
    Private Sub SurNam_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SurNam.SelectedIndexChanged
        ' The lookup needs SurNam.Text to be a key of SurDic. A TIN surface enables and selects
        ' the edge walk, a GRID surface forces the polar method, and any other type leaves the
        ' buttons as they are.
        SurTyp.Text = SurDic(SurNam.Text)                           'sets initial surface type
        If SurTyp.Text = "TIN" Then
            MthTin.Enabled = True
            MthTin.Checked = True
        ElseIf SurTyp.Text = "GRID" Then
            MthPol.Checked = True
            MthTin.Enabled = False                                  'edge walk is not available for grid surfaces
        End If
    End Sub
    ''' <summary>
    ''' Bound to both radio buttons, so the polar controls and the TIN controls are enabled only
    ''' while their method is selected.
    ''' </summary>
    Private Sub MthTin_CheckedChanged(sender As Object, e As EventArgs) Handles MthTin.CheckedChanged, MthPol.CheckedChanged
        HorLbl.Enabled = MthPol.Checked : HorVal.Enabled = MthPol.Checked : HorPik.Enabled = MthPol.Checked
        PolLbl.Enabled = MthPol.Checked : TolVal.Enabled = MthPol.Checked
        TolPer.Enabled = MthPol.Checked : PanSwp.Enabled = MthPol.Checked
        TinLbl.Enabled = MthTin.Checked : TinDec.Enabled = MthTin.Checked
    End Sub
End Class
