' Three surface commands, each run inside one transaction: a spill-point search for a depression,
' a split of a 3D solid into two TIN surfaces at an elevation, and an export of a TIN to a regular
' grid file. The spill search reads its settings from the registry and asks for a rectangle. It
' takes the lowest surface point in that rectangle and walks contours upward, first at the contour
' interval and then in 0.01 steps, keeping closed contours that enclose the point. The kept
' contours become red closed polylines collected into a new group, and rings at the final
' elevation are probed with projected bisectors to mark where ground falls away. The split and
' grid commands hand triangles to surface or grid builders, and the grid command sets snap to the
' grid interval for its corner picks and restores it afterwards.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Partial Public Module SurCmdUtils
    ''' <summary>
    ''' Loops on the first-corner prompt so that keywords can change and store settings before a
    ''' rectangle is picked. Once a first corner is accepted, the loop ends after that single
    ''' analysis, whether or not the other corner is given. Enter at the first prompt returns None,
    ''' which matches no branch, so the prompt simply repeats. Only Cancel leaves without an
    ''' analysis.
    ''' </summary>
    Public Sub SpillPoint()
        ' Clears on-screen marks left by an earlier run before anything new is drawn.
        SupExtEditor.DrawClear(SupExtEditor.ActEdt)
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim ConInt, DenVal As Double
        Dim Report As Boolean
        Dim OptUser As Boolean = False
        Dim RegGrp As String = "SurPndSpl"
        ' One key per command run: it names the group created below and is passed to the report
        ' dialog at the end, so both refer to the same group.
        Dim TstGrp As String = DotNetSupp.GenDateTime.DateTimeKey
        ' Settings persist under the SurPndSpl section. First use gets the defaults: interval 0.5,
        ' projection 5.0, densify 0 (off) and report off.
        ConInt = DotNetSupp.GenRegistry.RegGetValue("C3DTools", RegGrp, "ConInt", 0.5)
        Dim PrjDis As Double = DotNetSupp.GenRegistry.RegGetValue("C3DTools", RegGrp, "PrjDis", 5.0)
        DenVal = DotNetSupp.GenRegistry.RegGetValue("C3DTools", RegGrp, "DenVal", 0.0)
        Report = DotNetSupp.GenRegistry.RegGetValue("C3DTools", RegGrp, "ShoRep", False)
        While Not OptUser
            SupExtEditor.EchoString(SupExtEditor.ActEdt, String.Format("DS> Interval:{0}, Project:{1}, Densify:{2}, Report:{3}", ConInt.ToString("0.0"), PrjDis.ToString("0.0"), DenVal.ToString("0.0"), Report), True)
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Define Rectangle Enclosing Potential Low Point ...", True)
            Dim PmpCor01 As New PromptPointOptions(vbCrLf & "DS> First Corner:")
            PmpCor01.Keywords.Add("Densify")
            PmpCor01.Keywords.Add("Interval")
            PmpCor01.Keywords.Add("Project")
            PmpCor01.Keywords.Add("Report")
            PmpCor01.AllowNone = True
            Dim PrrCor01 As PromptPointResult = SupExtEditor.ActEdt.GetPoint(PmpCor01)
            If PrrCor01.Status = PromptStatus.OK Then
                Dim PmpCor02 As New PromptCornerOptions(vbCrLf & "DS> Other Corner:", PrrCor01.Value)
                Dim PrrCor02 As PromptPointResult = SupExtEditor.ActEdt.GetCorner(PmpCor02)
                If PrrCor02.Status = PromptStatus.OK Then
                    Dim Pnt3Dc As New Extents3d
                    Pnt3Dc.AddPoint(PrrCor01.Value)
                    Pnt3Dc.AddPoint(PrrCor02.Value)
                    Using TraCur As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        ' The surface is chosen after the rectangle, inside the transaction. A
                        ' failed selection only echoes an error, and the transaction is still
                        ' committed.
                        Dim SurInf As Surfaces.SurfaceInfo = Surfaces.EditorSelect
                        If SurInf.ValRes Then
                            ' Only surface points inside the rectangle count. Element 0 of HighLow
                            ' is read directly as the low point, so the rectangle must contain at
                            ' least one surface point.
                            Dim Points As List(Of Point3d) = Surfaces.GetPoints(SurInf.SurNam, Pnt3Dc)
                            Dim HghLow As List(Of Point3d) = SupExtPoint3d.HighLow(Points)
                            Dim LowPnt As Point3d = HghLow(0)
                            SupExtEditor.DrawTriangle(SupExtEditor.ActEdt, LowPnt, 4)
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Lowest Point (" & SupExtPoint3d.ToStringXYZ(LowPnt, "0.00") & ") Shown ...", True)
                            Dim TmpPnt3D As Double
                            Dim PmpPnt3D As New PromptPointOptions(vbLf & "DS> Depression Center (Enter to Use Point Shown):")
                            PmpPnt3D.AllowNone = True
                            Dim PrrPnt3D As PromptPointResult = SupExtEditor.ActEdt.GetPoint(PmpPnt3D)
                            ' Enter keeps the shown low point. A picked point is lifted to the
                            ' surface elevation at its XY, so the enclosure tests and the starting
                            ' elevation below use ground level.
                            If PrrPnt3D.Status = PromptStatus.None Or PrrPnt3D.Status = PromptStatus.OK Then
                                If PrrPnt3D.Status = PromptStatus.OK Then
                                    TmpPnt3D = Surfaces.ElevAtPoint(PrrPnt3D.Value, SurInf.SurNam)
                                    LowPnt = New Point3d(PrrPnt3D.Value.X, PrrPnt3D.Value.Y, TmpPnt3D)
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, vbLf & "DS> Picked Point Elevation:" & TmpPnt3D.ToString("0.00"), True)
                                End If
                                Dim StrTim As DateTime = Now
                                Dim SecUse As New List(Of List(Of Point3d))
                                Dim ContUse As New List(Of List(Of Point3d))
                                Dim ContPnt3Ds As List(Of Point3d)
                                Dim PriCon As List(Of List(Of Point3d))
                                Dim SecCon As List(Of List(Of Point3d))
                                Dim NewElev As Double
                                Dim BasElev As Double
                                Dim MaxElev, MinElev As Double
                                Dim AreUsed As Boolean
                                ' Seeds the output with a tiny diamond 0.01 units around the
                                ' centre, so the centre itself is drawn as the innermost ring.
                                ContPnt3Ds = New List(Of Point3d)
                                ContPnt3Ds.Add(SupExtPoint3d.North(LowPnt, 0.01))
                                ContPnt3Ds.Add(SupExtPoint3d.East(LowPnt, 0.01))
                                ContPnt3Ds.Add(SupExtPoint3d.South(LowPnt, 0.01))
                                ContPnt3Ds.Add(SupExtPoint3d.West(LowPnt, 0.01))
                                ContUse.Add(ContPnt3Ds)
                                Dim FinElev As Double = Double.MinValue
                                ' The surface's top elevation caps both contour searches below.
                                Dim TriExt As Extents3d = Surfaces.Extents(SurInf.SurNam)
                                MinElev = TriExt.MinPoint.Z
                                MaxElev = TriExt.MaxPoint.Z
                                'Let's try and speed up the process
                                BasElev = DotNetSupp.GenDouble.RoundBy(LowPnt.Z, ConInt)
                                ' Coarse pass: each closed contour that encloses the centre is
                                ' kept and raises FinElev. After the loop, FinElev is the highest
                                ' tested elevation that has an enclosing ring. Every other contour
                                ' is set aside in SecUse for the nesting test later. Example with
                                ' interval 0.5 from 100.0: rings at 100.0, 100.5 and 101.0
                                ' enclose, none does at 101.5 and beyond, so FinElev ends at
                                ' 101.0.
                                For NewElev = BasElev To MaxElev Step ConInt
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Primary Evaluation:" & NewElev.ToString("0.00"), False)
                                    PriCon = Surfaces.Contours(SurInf.SurNam, NewElev)
                                    If PriCon.Count > 0 Then
                                        Dim SkpCur As Boolean
                                        For Each ConCur As List(Of Point3d) In PriCon
                                            SkpCur = False
                                            If SupExtPoint3d.IsClosed(ConCur) AndAlso SupExtPoint3d.Encloses(ConCur, LowPnt) Then
                                                ContUse.Add(ConCur)
                                                FinElev = NewElev
                                                SkpCur = True
                                            End If
                                            If Not SkpCur Then SecUse.Add(ConCur)
                                        Next
                                    Else
                                        ' An elevation with no contours at all means the surface
                                        ' has been passed. The base elevation is exempt, so an
                                        ' empty first level does not end the search.
                                        If NewElev > BasElev Then Exit For
                                    End If
                                    ' A zero interval would never advance the For loop, so this
                                    ' exit stops the pass after one elevation.
                                    If ConInt <= 0.0 Then Exit For
                                Next
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Primary Evaluation Complete", True)
                                'Do the second iteration, control the compute time, NOT a good situation to have real large DO loops like this
                                Dim ConFou As New List(Of Point3d)
                                ' Fine pass in 0.01 steps above the coarse result. Each enclosing
                                ' closed contour replaces ConFou and raises FinElev. The pass ends
                                ' only when an elevation returns no contours at all, or when
                                ' MaxElev is reached; a level without an enclosing ring does not
                                ' stop it. Example: from 101.0 it tests 101.01, 101.02 and so on.
                                ' If 101.23 is the last enclosing level before contours run out,
                                ' FinElev becomes 101.23.
                                For NewElev = FinElev + 0.01 To MaxElev Step 0.01
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Secondary Evaluation: " & NewElev.ToString("0.00"), False)
                                    AreUsed = False
                                    SecCon = Surfaces.Contours(SurInf.SurNam, NewElev)
                                    If SecCon.Count > 0 Then
                                        For Each ConPnt3Ds As List(Of Point3d) In SecCon
                                            If SupExtPoint3d.IsClosed(ConPnt3Ds) AndAlso SupExtPoint3d.Encloses(ConPnt3Ds, LowPnt) Then
                                                ConFou = New List(Of Point3d)(ConPnt3Ds.ToArray)
                                                FinElev = NewElev
                                            End If
                                        Next
                                    Else
                                        AreUsed = True
                                    End If
                                    If AreUsed Then Exit For
                                Next
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Secondary Evaluation Complete", True)
                                ' This runs only when the fine pass found a ring. Closed coarse
                                ' contours lying inside that ring that did not enclose the centre,
                                ' such as knolls or other pits within the depression, are added.
                                ' The final ring is appended last.
                                If ConFou.Count > 0 Then
                                    For Each ConPnt3Ds As List(Of Point3d) In SecUse
                                        If SupExtPoint3d.IsClosed(ConPnt3Ds) AndAlso SupExtPoint3d.Encloses(ConFou, ConPnt3Ds) Then
                                            ContUse.Add(ConPnt3Ds)
                                        End If
                                    Next
                                    ContUse.Add(ConFou)
                                End If
                                If ContUse.Count > 0 Then
                                    Dim ObjIds As New List(Of ObjectId)
                                    Dim TmpPoly As Polyline
                                    For Each Pnt3Ds As List(Of Point3d) In ContUse
                                        ' Each ring is closed and forced clockwise before it
                                        ' becomes a polyline, so every ring passed on to the
                                        ' bisector step has the same winding.
                                        Pnt3Ds = SupExtPoint3d.Closed(Pnt3Ds)
                                        If SupExtPoint3d.Clockwise(Pnt3Ds) = False Then Pnt3Ds.Reverse()
                                        TmpPoly = SupExtBlockRec.AddPolylineX(SupExtEditor.ActSpc, Pnt3Ds)
                                        TmpPoly.Closed = True
                                        ObjIds.Add(TmpPoly.ObjectId)
                                        ' Colour index 1 is red in the AutoCAD colour index.
                                        TmpPoly.ColorIndex = 1
                                        ' Exact equality matches only rings whose first vertex Z
                                        ' is exactly FinElev, that is, the final-elevation ring.
                                        ' Only those rings get spill-direction probes.
                                        If Pnt3Ds(0).Z.Equals(FinElev) Then
                                            'Get the bisectors out of the polygon
                                            'Project the segments ...
                                            Dim Clockwise As Boolean = SupExtPoint3d.Clockwise(Pnt3Ds) = False
                                            ' A non-zero densify value adds vertices to the ring,
                                            ' and the bisectors are then computed on the densified
                                            ' list.
                                            If Not DenVal.Equals(0.0#) Then Pnt3Ds = SupExtPoint3d.Densified(Pnt3Ds, DenVal)
                                            ' PrjDis sets how far each bisector segment is
                                            ' projected from the ring.
                                            Dim SplSeg As List(Of Segment) = SupExtPoint3d.Bisectors(Pnt3Ds, PrjDis, Clockwise)
                                            Dim SplExt As Extents3d = SupExtPoint3d.Extents(Pnt3Ds)
                                            Dim AddElv As Double
                                            For Each CurSeg As Segment In SplSeg
                                                ' Only segment ends that fall outside the ring are
                                                ' used. Each such end gets the ground elevation at
                                                ' its position. A negative Slope after that update
                                                ' is marked on screen with a line in colour 7 and an
                                                ' arrow in colour 2, pointing along the segment's
                                                ' azimuth.
                                                If SupExtMath.PntInPoly(CurSeg.EndPnt, SplExt, Pnt3Ds, False) = False Then
                                                    AddElv = Surfaces.ElevAtPoint(CurSeg.EndPnt, SurInf.SurNam)
                                                    SupExtPoint3d.SetElevAbsolute(CurSeg.EndPnt, AddElv)
                                                    'Just for the visualization ... I want to be reminded of ponding points ... everything else as the segment level
                                                    If CurSeg.Slope < 0.0 Then
                                                        SupExtEditor.DrawLine(SupExtEditor.ActEdt, CurSeg.BegPnt, CurSeg.EndPnt, 7)
                                                        SupExtEditor.DrawArrow(SupExtEditor.ActEdt, CurSeg.EndPnt, SupExtMath.Azimuth(CurSeg.BegPnt, CurSeg.EndPnt), 2)
                                                    End If
                                                End If
                                            Next
                                        End If
                                    Next
                                    ' All polylines go into a new group stored in the named group
                                    ' dictionary under DSCG_ plus the run key. This is the same
                                    ' key the report receives through UseGrp.
                                    Dim Feedback As DBDictionary = SupExtDatabase.ActDbs.GroupDictionaryId.GetObject(OpenMode.ForWrite)
                                    ' The group is registered in the dictionary and in the
                                    ' transaction before its members are appended.
                                    Using TmpGrp As New Group("Added: " & Now.ToString, True)
                                        Feedback.SetAt("DSCG_" & TstGrp, TmpGrp)
                                        TraCur.AddNewlyCreatedDBObject(TmpGrp, True)
                                        SupExtGroup.AddObjectIds(TmpGrp, ObjIds.ToArray)
                                    End Using
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, vbLf & "DS> PolyContour Group: " & TstGrp, True)
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, vbLf & "DS> Final Elevation: " & FinElev.ToString("0.00"), True)
                                End If
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total Processing Time ... " & Now.Subtract(StrTim).TotalSeconds.ToString("0.0000 Seconds"), True)
                                DotNetSupp.GenSystem.DoEvents()
                            End If
                        Else
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Selecting Surface !!!", True)
                        End If
                        TraCur.Commit()
                    End Using
                End If
                OptUser = True
            ElseIf PrrCor01.Status = PromptStatus.Keyword Then
                ' Each option prompt shows the current value as its default. Only an OK result
                ' changes the value and writes it back to the registry, so pressing Enter keeps
                ' it. Report is a toggle with no prompt.
                Select Case PrrCor01.StringResult
                    Case "Densify"
                        Dim DouOpt As New PromptDoubleOptions(vbCrLf & "DS> Densify Final Contour:")
                        DouOpt.AllowZero = True
                        DouOpt.AllowNone = True
                        DouOpt.DefaultValue = DenVal
                        Dim DouRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(DouOpt)
                        If DouRes.Status = PromptStatus.OK Then
                            DenVal = DouRes.Value
                            DotNetSupp.GenRegistry.RegPutValue("C3DTools", RegGrp, "DenVal", DenVal)
                        End If
                    Case "Interval"
                        Dim DouOpt As New PromptDoubleOptions(vbCrLf & "DS> Standard Contour Interval:")
                        DouOpt.AllowZero = True
                        DouOpt.AllowNone = True
                        DouOpt.DefaultValue = ConInt
                        Dim DouRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(DouOpt)
                        If DouRes.Status = PromptStatus.OK Then
                            ConInt = DouRes.Value
                            DotNetSupp.GenRegistry.RegPutValue("C3DTools", RegGrp, "ConInt", ConInt)
                        End If
                    Case "Project"
                        Dim DouOpt As New PromptDoubleOptions(vbCrLf & "DS> Spillway Project Distance:")
                        DouOpt.AllowZero = True
                        DouOpt.AllowNone = True
                        DouOpt.DefaultValue = PrjDis
                        Dim DouRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(DouOpt)
                        If DouRes.Status = PromptStatus.OK Then
                            PrjDis = DouRes.Value
                            DotNetSupp.GenRegistry.RegPutValue("C3DTools", RegGrp, "PrjDis", PrjDis)
                        End If
                    Case "Report"
                        Report = Not Report
                        DotNetSupp.GenRegistry.RegPutValue("C3DTools", RegGrp, "ShoRep", Report)
                End Select
            ElseIf PrrCor01.Status = PromptStatus.Cancel Then
                OptUser = True
            End If
        End While
        ' The report dialog opens whenever Report is on, even if no analysis ran in this call, and
        ' it always gets this run's group key.
        SupExtEditor.ActEdt.Regen()
        If Report Then
            Using SpiRep As New PlcVolumes
                SpiRep.UseGrp = TstGrp
                SpiRep.ShowDialog()
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Splits the selected solid's triangulated faces at a chosen elevation into two new TIN
    ''' surfaces, named with a date-time key plus -TOP and -BOT. A triangle goes to the top set only
    ''' if its lowest vertex is above the elevation, and to the bottom set only if its highest
    ''' vertex is below it. Triangles crossing or touching the elevation are left out of both sets.
    ''' Example at 10.0: a triangle spanning 9.8 to 10.3 is dropped.
    ''' </summary>
    Public Sub SplitSolid()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim PmoSol As New PromptEntityOptions(vbLf & "DS> Select Solid: ")
        PmoSol.SetRejectMessage(vbLf & "DS> Selection Error !")
        PmoSol.AddAllowedClass(GetType(Solid3d), True)
        Dim PrrSol As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(PmoSol)
        If PrrSol.Status = PromptStatus.OK Then
            Dim StrNam As String = DotNetSupp.GenDateTime.DateTimeKey
            Dim TriBot, TriTop As New List(Of Triangle)
            Using TraCur As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim ModSpc As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                Dim SolVol As Solid3d = PrrSol.ObjectId.GetObject(OpenMode.ForRead)
                Dim PmoElv = New PromptDoubleOptions(vbCrLf & "DS> Split Elevation: ")
                ' The default split elevation is the middle of the solid's bounding box.
                PmoElv.DefaultValue = SupExtExtents3d.Center(SolVol.GeometricExtents).Z
                Dim PrrElv = SupExtEditor.ActEdt.GetDouble(PmoElv)
                If PrrElv.Status = PromptStatus.OK Then
                    Dim SolTri As List(Of Triangle) = SupExtSolid3d.ToTriangles(SolVol)
                    ' Fewer than three triangles leaves both sets empty, so no surface is created.
                    If SolTri.Count >= 3 Then
                        For Each TriCom As Triangle In SolTri
                            If TriCom.MinElev > PrrElv.Value Then
                                TriTop.Add(TriCom)
                            ElseIf TriCom.MaxElev < PrrElv.Value Then
                                TriBot.Add(TriCom)
                            End If
                        Next
                    End If
                End If
                'Now create to surfaces, with the triangles above and below
                If TriTop.Count > 0 Then
                    'Create top surface
                    If Surfaces.QuickMakeTin(TriTop, StrNam & "-TOP") Then SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Top Surface [" & StrNam & "-TOP] Created", True)
                End If
                ' Each surface is made only when its set is non-empty. A cancelled elevation
                ' prompt leaves both sets empty, and the transaction commits with no change.
                If TriBot.Count > 0 Then
                    'Create bottom surface
                    If Surfaces.QuickMakeTin(TriBot, StrNam & "-BOT") Then SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Bottom Surface [" & StrNam & "-BOT] Created", True)
                End If
                TraCur.Commit()
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Samples a TIN surface onto a regular grid over a picked rectangle and writes it to a file,
    ''' in the format chosen through the save dialog's filter. Only surfaces reporting type TIN are
    ''' accepted; any other selection ends the command without a message.
    ''' </summary>
    Public Sub TinToGrid()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim RegGrp As String = "SurTinGrd"
        Using TraCur As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
            Dim SrfInf As Surfaces.SurfaceInfo = Surfaces.EditorSelect()
            If SrfInf.ValRes AndAlso SrfInf.SurTyp = "TIN" Then
                Dim FldOpt As New PromptDoubleOptions(vbCrLf & "DS> Grid Interval: ")
                ' The last grid interval used is offered as the default and is stored again as
                ' soon as it is accepted.
                FldOpt.DefaultValue = DotNetSupp.GenRegistry.RegGetValue("C3DTools", RegGrp, "GrdInt", 5.0#)
                Dim FldRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(FldOpt)
                If FldRes.Status = PromptStatus.OK Then
                    DotNetSupp.GenRegistry.RegPutValue("C3DTools", RegGrp, "GrdInt", FldRes.Value)
                    ' Snap is switched on with a unit equal to the grid interval, so both corners
                    ' fall on the snap grid at that spacing. The saved SNAPMODE and SNAPUNIT are
                    ' restored after the corner and file prompts, whether or not those prompts
                    ' succeed.
                    Dim SnapMode As Short = Core.Application.GetSystemVariable("SNAPMODE")
                    Dim SnapUnit As Point2d = Core.Application.GetSystemVariable("SNAPUNIT")
                    Core.Application.SetSystemVariable("SNAPMODE", CType(1, Short))
                    Core.Application.SetSystemVariable("SNAPUNIT", New Point2d(FldRes.Value, FldRes.Value))
                    ' A SNAPMODE of 0 compares equal to False, so the notice appears only when
                    ' snap was off.
                    If SnapMode = False Then SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> SnapMode Temporarily Turned On ...", True)
                    Dim PmpCor01 As New PromptPointOptions(vbCrLf & "DS> First Corner:")
                    Dim PrrCor01 As PromptPointResult = SupExtEditor.ActEdt().GetPoint(PmpCor01)
                    If PrrCor01.Status = PromptStatus.OK Then
                        Dim PmpCor02 As New PromptCornerOptions(vbCrLf & "DS> Other Corner:", PrrCor01.Value)
                        Dim PrrCor02 As PromptPointResult = SupExtEditor.ActEdt().GetCorner(PmpCor02)
                        If PrrCor02.Status = PromptStatus.OK Then
                            Using edgFil As New SaveFileDialog
                                edgFil.Filter = DotNetSupp.GenSystem.ExtFilters(GridSupport.GrdExportFilters)
                                edgFil.Title = "Select Text File"
                                If edgFil.ShowDialog = DialogResult.OK Then
                                    Dim pthDir As String = edgFil.FileName
                                    Dim Pnt3Dc As New Extents3d
                                    Pnt3Dc.AddPoint(PrrCor01.Value)
                                    Pnt3Dc.AddPoint(PrrCor02.Value)
                                    Dim StrTim As DateTime = Now
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Creating GridSurface File ... ", False)
                                    DotNetSupp.GenSystem.DoEvents()

                                    ' The surface is activated before its triangles are read and
                                    ' deactivated after the file is saved.
                                    Surfaces.Activate(SrfInf.SurNam)
                                    Dim SrfFac As List(Of Triangle) = Surfaces.GetTriangles(SrfInf.SurNam)
                                    ' The grid is bounded by the rectangle and spaced at the
                                    ' chosen interval. Every triangle returned for the named
                                    ' surface is applied in turn, including any that lie outside
                                    ' the rectangle.
                                    Dim GrdSrf As New GridSurface(DotNetSupp.GenDateTime.DateTimeKey, Pnt3Dc, FldRes.Value)
                                    For Each Tricur As Triangle In SrfFac
                                        GrdSrf.ApplyTriangle(Tricur.PointA, Tricur.PointB, Tricur.PointC)
                                    Next
                                    ' The output format comes from the filter selected in the
                                    ' dialog, mapped through FilterString and GrdOutputOption.
                                    Dim ornFmt As Integer = GridSupport.GrdOutputOption(DotNetSupp.GenForms.FilterString(edgFil))
                                    GrdSrf.IsValid = True
                                    GrdSrf.EchoOutput = False
                                    GrdSrf.SaveFile(pthDir, ornFmt)
                                    GrdSrf = Nothing
                                    Surfaces.Deactivate()

                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Creating GridSurface File ... " & Now.Subtract(StrTim).TotalSeconds.ToString("0.000 Seconds"), True)
                                    DotNetSupp.GenSystem.DoEvents()
                                End If
                            End Using
                        End If
                    End If
                    Core.Application.SetSystemVariable("SNAPUNIT", SnapUnit)
                    Core.Application.SetSystemVariable("SNAPMODE", SnapMode)
                End If
            End If
            ' The transaction is committed on every path, including when the surface is rejected
            ' or a prompt is cancelled.
            TraCur.Commit()
        End Using
    End Sub

End Module
