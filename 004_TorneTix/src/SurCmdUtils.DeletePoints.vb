' Thins a Civil 3D TIN surface by deleting vertices, either those whose elevation is not near a
' multiple of a contour interval or those that lie close beside a lower or higher neighbour. The
' user picks the surface, an optional closed boundary that limits which vertices are considered,
' and one of the two modes. Answers are read from and written back to the registry under
' "C3DTools" and the "SurDelPts" tag, so each prompt offers the last value used. Each mode copies
' the candidate vertex locations into a list and flags the locations to remove. Then, in one
' transaction, it matches surface vertices back to the flagged locations, deletes them, rebuilds
' the surface and commits.
Imports DotNetSupp.GenRegistry
Imports DotNetSupp.GenSystem

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices

Partial Public Module SurCmdUtils

    ''' <summary>
    ''' Cancelling or failing any prompt falls out of the nested If blocks, so the surface and the
    ''' stored defaults for the later prompts stay unchanged.
    ''' </summary>
    Public Sub DeletePoints()

        ' intCur and intLst hold the current and last reported percentage, so the progress bar is
        ' bumped at most about 100 times however many points there are.
        Dim intCur As Integer
        Dim intLst As Integer

        SetCommandHelp(ActEdt, "")
        Dim strTag As String = "SurDelPts"
        EchoString(ActEdt, "DS> Important Notice:", True)
        EchoString(ActEdt, "DS> These tools can be time consuming depending on the size of the surface.", True)
        EchoString(ActEdt, "DS> You may wish to open the drawing in another session before processing.", True)
        Dim optEnt As New PromptEntityOptions(vbLf & "DS> Select TinSurface: ")
        optEnt.SetRejectMessage(vbLf & "DS> Selection Error !")
        optEnt.AddAllowedClass(GetType(TinSurface), True)
        Dim resEnt As PromptEntityResult = ActEdt.GetEntity(optEnt)
        If resEnt.Status = PromptStatus.OK Then
            Dim infBnd As New List(Of Point3d)
            Dim optBnd As New PromptEntityOptions(vbLf & "DS> Optional Limit Boundary Object: ")
            optBnd.AllowNone = True
            Dim resBnd As PromptEntityResult = ActEdt.GetEntity(optBnd)
            ' Pressing Enter gives PromptStatus.None because AllowNone is set, so infBnd stays
            ' empty and every surface vertex becomes a candidate.
            If resBnd.Status = PromptStatus.OK Then
                ' The boundary is read in its own short transaction; only its point list is kept
                ' for later use.
                Using tr As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim pnts As List(Of Point3d) = Points(resBnd.ObjectId.GetObject(OpenMode.ForRead), 0)
                    ' A boundary whose point list encloses zero area, such as an open line, is
                    ' ignored and the whole surface is processed.
                    If Math.Abs(Area(pnts)) > 0 Then infBnd = pnts
                    tr.Commit()
                End Using
            End If
            Dim optKey As New PromptKeywordOptions(vbLf & "DS> Option:")
            optKey.Keywords.Add("Contour")
            optKey.Keywords.Add("Relative")
            ' The stored keyword becomes the default, so pressing Enter repeats the last mode
            ' chosen.
            optKey.Keywords.Default = RegGetValue("C3DTools", strTag, "KeyOpt", "Relative")
            Dim resKey As PromptResult = ActEdt.GetKeywords(optKey)
            '';-------------------------------------------------------------------------------
            If resKey.Status = PromptStatus.OK Then
                ' The mode is saved as soon as it is chosen, while the values for each mode are
                ' saved only after that mode finishes.
                RegPutValue("C3DTools", strTag, "KeyOpt", resKey.StringResult)
                Select Case resKey.StringResult
                    '';-------------------------------------------------------------------------------
                    Case "Contour"
                        Dim optIntVal As New PromptDoubleOptions(vbCrLf & "DS> Interval:")
                        optIntVal.DefaultValue = RegGetValue("C3DTools", strTag, "IntVal", 0.1)
                        optIntVal.AllowNegative = False
                        Dim resIntVal As PromptDoubleResult = ActEdt.GetDouble(optIntVal)
                        If resIntVal.Status = PromptStatus.OK Then
                            Dim optTolVal As New PromptDistanceOptions(vbCrLf & "DS> Tolerance:")
                            optTolVal.DefaultValue = RegGetValue("C3DTools", strTag, "TolVal", 0.01)
                            optTolVal.AllowNegative = False
                            Dim resTolVal As PromptDoubleResult = ActEdt.GetDistance(optTolVal)
                            If resTolVal.Status = PromptStatus.OK Then
                                ' The start time is taken before the transaction, so the time
                                ' reported after commit covers collecting, evaluating, deleting,
                                ' rebuilding and committing.
                                Dim dtmStr As Date = Now
                                Using tr As Transaction = ActDbs.TransactionManager.StartTransaction
                                    Dim oSur As TinSurface = resEnt.ObjectId.GetObject(OpenMode.ForRead)
                                    EchoString(ActEdt, "DS> Collecting Points ... ", False)
                                    DoEvents()
                                    Dim outPnts As New List(Of Point3d)
                                    ' Only the locations are copied, so the evaluation loop below
                                    ' works on plain points and not on surface vertices.
                                    If infBnd.Count > 0 Then
                                        ' The boundary extents are computed once here and reused
                                        ' for every vertex test.
                                        Dim oExt As Extents3d = Extents(infBnd)
                                        For Each oVrt As TinSurfaceVertex In oSur.Vertices
                                            If PntInPoly(oVrt.Location, oExt, infBnd, False) Then outPnts.Add(oVrt.Location)
                                        Next
                                    Else
                                        For Each oVrt As TinSurfaceVertex In oSur.Vertices
                                            outPnts.Add(oVrt.Location)
                                        Next
                                    End If
                                    EchoString(ActEdt, "DS> Collecting Points (" & outPnts.Count & "), Done.", True)
                                    DoEvents()
                                    Dim cmpVal As Double = 0
                                    Dim intVal As Double = resIntVal.Value
                                    Dim tolVal As Double = resTolVal.Value
                                    Dim delPnt As New List(Of Point3d)
                                    ' With no candidates outCnt is -1, the loop does not run, and
                                    ' the command reports that no qualifying points were found.
                                    Dim outCnt As Integer = outPnts.Count - 1
                                    ' The bar is sized in percent steps, not in points, to match
                                    ' the throttled bumps below.
                                    ProgressInit(ActEdt, "Evaluating:", 100)
                                    For i As Integer = 0 To outCnt
                                        Dim vrtLoc As Point3d = outPnts.Item(i)
                                        ' Int floors toward negative infinity, so cmpVal is the
                                        ' height above the interval multiple at or below Z and is
                                        ' never negative. Example: Z = 12.34 with interval 0.1
                                        ' gives 12.34 - 12.3 = 0.04, which exceeds a tolerance of
                                        ' 0.01, so the point is deleted. cmpVal then takes the nearer
                                        ' of that and the depth below the next multiple, so 12.299 stays.
                                        cmpVal = vrtLoc.Z - Int(vrtLoc.Z / intVal) * intVal
                                        cmpVal = Math.Min(cmpVal, intVal - cmpVal)
                                        ' The points kept are those within the tolerance of a
                                        ' contour elevation; every other candidate is flagged for
                                        ' deletion.
                                        If Math.Abs(cmpVal) > tolVal Then delPnt.Add(vrtLoc)
                                        ' Example: with 400 candidates outCnt is 399, and i = 4
                                        ' gives 4 / 399 * 100 = 1.0, so the percentage moves from
                                        ' 0 to 1 and the bar is bumped once; Math.Max keeps a
                                        ' single candidate from dividing by zero.
                                        intCur = CInt(i / Math.Max(outCnt, 1) * 100)
                                        If intCur <> intLst Then
                                            ProgressBump(ActEdt)
                                            intLst = intCur
                                            DoEvents()
                                        End If
                                    Next i
                                    ProgressStop(ActEdt)
                                    ' Nothing is deleted when no point qualifies, but the
                                    ' transaction is still committed and timed.
                                    If delPnt.Count > 0 Then
                                        EchoString(ActEdt, "DS> Deleting (" & delPnt.Count & ") Points ... ", False)
                                        DoEvents()
                                        ' This bar counts every surface vertex, because the search
                                        ' below walks the whole surface and not just the
                                        ' candidates.
                                        ProgressInit(ActEdt, "Searching:", oSur.Vertices.Count)
                                        ' BinarySearch needs the list sorted in the same order
                                        ' that the comparer passed to it uses; if the two orders
                                        ' differ, matches are missed and those vertices survive.
                                        delPnt.Sort(AddressOf Point3dByXY)
                                        Dim delVrt As New List(Of TinSurfaceVertex)
                                        For Each oVrt As TinSurfaceVertex In oSur.Vertices
                                            ' DeleteVertices takes vertices and not points, so
                                            ' each surface vertex is looked up among the flagged
                                            ' locations, and a result of zero or more means it was
                                            ' found.
                                            If delPnt.BinarySearch(oVrt.Location, New Compare3dByXY) > -1 Then delVrt.Add(oVrt)
                                            ProgressBump(ActEdt)
                                        Next
                                        ProgressStop(ActEdt)
                                        ' The surface is rebuilt after the deletion so its
                                        ' triangles reflect the remaining vertices, and a
                                        ' snapshot, if present, is rebuilt after that.
                                        oSur.DeleteVertices(delVrt)
                                        oSur.Rebuild()
                                        If oSur.HasSnapshot Then oSur.RebuildSnapshot()
                                        EchoString(ActEdt, "DS> Deleting (" & delPnt.Count & ") Points, Done.", True)
                                        DoEvents()
                                    Else
                                        EchoString(ActEdt, "DS> No Qualifying Points Found !!!", True)
                                        DoEvents()
                                    End If
                                    EchoString(ActEdt, "DS> Committing Transaction ... ", False)
                                    DoEvents()
                                    ' Until this commit the deletion is not kept; if an exception
                                    ' leaves the Using block first, the transaction is disposed
                                    ' uncommitted and the changes are discarded.
                                    tr.Commit()
                                    EchoString(ActEdt, "DS> Committing Transaction ... " & Now.Subtract(dtmStr).TotalSeconds.ToString("0.000 Seconds"), True)
                                    DoEvents()
                                End Using
                                ' The interval and tolerance are stored only after a completed
                                ' run, so a cancelled run keeps the previous defaults.
                                RegPutValue("C3DTools", strTag, "IntVal", resIntVal.Value)
                                RegPutValue("C3DTools", strTag, "TolVal", resTolVal.Value)
                                ' The regen redraws the drawing so the rebuilt surface is shown.
                                ActEdt.Regen()
                            End If
                        End If
                        '';-------------------------------------------------------------------------------
                    Case "Relative"
                        Dim optHorDis As New PromptDistanceOptions(vbCrLf & "DS> Horizontal Tolerance:")
                        optHorDis.DefaultValue = RegGetValue("C3DTools", strTag, "HorDis", 0.1)
                        optHorDis.AllowNegative = False
                        Dim resHorDis As PromptDoubleResult = ActEdt.GetDistance(optHorDis)
                        If resHorDis.Status = PromptStatus.OK Then
                            Dim optVerDis As New PromptDistanceOptions(vbCrLf & "DS> Vertical Tolerance:")
                            optVerDis.DefaultValue = RegGetValue("C3DTools", strTag, "VerDis", 0.6)
                            optVerDis.AllowNegative = False
                            Dim resVerDis As PromptDoubleResult = ActEdt.GetDistance(optVerDis)
                            If resVerDis.Status = PromptStatus.OK Then
                                Dim optRetPnt As New PromptKeywordOptions(vbLf & "DS> Retain Point:")
                                optRetPnt.Keywords.Add("High")
                                optRetPnt.Keywords.Add("Low")
                                optRetPnt.Keywords.Default = RegGetValue("C3DTools", strTag, "RetPnt", "Low")
                                Dim resRetPnt As PromptResult = ActEdt.GetKeywords(optRetPnt)
                                If resRetPnt.Status = PromptStatus.OK Then
                                    Dim dtmStr As Date = Now
                                    ' Low gives -1 and High gives 1; the sign is compared against
                                    ' the sign of zDis below to decide which point of a close pair
                                    ' is removed.
                                    Dim intDir As Integer = IIf(resRetPnt.StringResult = "Low", -1, 1)
                                    Using tr As Transaction = ActDbs.TransactionManager.StartTransaction
                                        Dim oSur As TinSurface = resEnt.ObjectId.GetObject(OpenMode.ForRead)
                                        EchoString(ActEdt, "DS> Collecting Points ... ", False)
                                        DoEvents()
                                        Dim outPnts As New List(Of Point3d)
                                        If infBnd.Count > 0 Then
                                            Dim oExt As Extents3d = Extents(infBnd)
                                            For Each oVrt As TinSurfaceVertex In oSur.Vertices
                                                If PntInPoly(oVrt.Location, oExt, infBnd, False) Then outPnts.Add(oVrt.Location)
                                            Next
                                        Else
                                            For Each oVrt As TinSurfaceVertex In oSur.Vertices
                                                outPnts.Add(oVrt.Location)
                                            Next
                                        End If
                                        EchoString(ActEdt, "DS> Collecting Points (" & outPnts.Count & "), Done.", True)
                                        DoEvents()
                                        ' delIdx holds positions in the sorted outPnts; delPnt
                                        ' holds the same points for the later vertex lookup.
                                        Dim delIdx As New List(Of Integer)
                                        Dim delPnt As New List(Of Point3d)
                                        Dim outCnt As Integer = outPnts.Count - 1
                                        ProgressInit(ActEdt, "Evaluating:", 100)
                                        ' Sorting by Z and then reversing puts the points in an
                                        ' order where the forward scan below can stop at the first
                                        ' point that is too far below point i.
                                        outPnts.Sort(AddressOf Point3dByZ)
                                        outPnts.Reverse()
                                        '';-------------------------------------------------------------------------------
                                        For i As Integer = 0 To outCnt
                                            ' A point already flagged is not examined again as the
                                            ' subject of a comparison.
                                            If delIdx.Contains(i) = False Then
                                                Dim cmpIdx As Integer = 0
                                                Dim cmpMax As Integer = outCnt
                                                ' For i of 0 or 1 the backward scan is skipped and
                                                ' cmpIdx stays 0, which is as far back as that scan
                                                ' could reach anyway.
                                                If i > 1 Then
                                                    For j As Integer = i - 1 To 0 Step -1
                                                        ' The window starts at the nearest earlier point
                                                        ' whose Z differs from point i by more than the
                                                        ' vertical tolerance; if none is found it starts at
                                                        ' 0.
                                                        If Math.Abs(outPnts(i).Z - outPnts(j).Z) > resVerDis.Value _
                                                            Then cmpIdx = j : Exit For
                                                    Next
                                                End If
                                                ' The window ends at the first later point lying
                                                ' more than the vertical tolerance below point i, or
                                                ' at the last point if there is no such point.
                                                If i < outCnt Then
                                                    For j As Integer = i + 1 To outCnt
                                                        If outPnts(i).Z - outPnts(j).Z > resVerDis.Value Then cmpMax = j : Exit For
                                                    Next
                                                End If
                                                ' Both window ends may lie outside the tolerance;
                                                ' the Z check below rejects them, so they are only
                                                ' scan limits.
                                                For j As Integer = cmpIdx To cmpMax
                                                    If i.Equals(j) = False Then
                                                        ' Pairs are skipped once either point is flagged, so
                                                        ' a point already removed never causes the removal
                                                        ' of another.
                                                        If delIdx.Contains(i) = False And delIdx.Contains(j) = False Then
                                                            Dim zDis As Double = outPnts(i).Z - outPnts(j).Z
                                                            ' The cheaper Z test runs first, and the horizontal
                                                            ' distance is computed only for pairs that pass it.
                                                            If Math.Abs(zDis) <= resVerDis.Value Then
                                                                Dim xDis As Double = outPnts(i).X - outPnts(j).X
                                                                Dim yDis As Double = outPnts(i).Y - outPnts(j).Y
                                                                Dim hDis As Double = Math.Sqrt((yDis * yDis) + (xDis * xDis))
                                                                If hDis <= resHorDis.Value Then
                                                                    ' Only point i is ever removed, and a pair with
                                                                    ' equal Z removes neither point. Example with Low,
                                                                    ' tolerances 0.1 and 0.6: i at (0.05, 0, 10.3) and j
                                                                    ' at (0, 0, 10.0) give zDis 0.3 and hDis 0.05, so i,
                                                                    ' the higher point, is deleted.
                                                                    If intDir = -1 And zDis > 0 Then
                                                                        delPnt.Add(outPnts(i))
                                                                        delIdx.Add(i)
                                                                    ElseIf intDir = 1 And zDis < 0 Then
                                                                        delPnt.Add(outPnts(i))
                                                                        delIdx.Add(i)
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                Next
                                            End If
                                            ' The same throttled progress update as in the Contour
                                            ' mode, based on the position in the sorted list.
                                            intCur = CInt(i / Math.Max(outCnt, 1) * 100)
                                            If intCur <> intLst Then
                                                ProgressBump(ActEdt)
                                                intLst = intCur
                                                DoEvents()
                                            End If
                                        Next i
                                        '';-------------------------------------------------------------------------------
                                        ProgressStop(ActEdt)
                                        If delPnt.Count > 0 Then
                                            EchoString(ActEdt, "DS> Deleting (" & delPnt.Count & ") Points ... ", False)
                                            DoEvents()
                                            ' A point is added to delPnt at most once.
                                            ' Duplicates do not change the lookup, which only asks
                                            ' whether a location is present.
                                            delPnt.Sort(AddressOf Point3dByXY)
                                            Dim delVrt As New List(Of TinSurfaceVertex)
                                            ' The match back to vertices works as in the Contour
                                            ' mode, but no progress bar is shown during this
                                            ' search.
                                            For Each oVrt As TinSurfaceVertex In oSur.Vertices
                                                If delPnt.BinarySearch(oVrt.Location, New Compare3dByXY) > -1 _
                                                    Then delVrt.Add(oVrt)
                                            Next
                                            ' Deletion, rebuild, snapshot rebuild and commit
                                            ' follow the same order as in the Contour mode.
                                            oSur.DeleteVertices(delVrt)
                                            oSur.Rebuild()
                                            If oSur.HasSnapshot Then oSur.RebuildSnapshot()
                                            EchoString(ActEdt, "DS> Deleting (" & delPnt.Count & ") Points, Done.", True)
                                            DoEvents()
                                        Else
                                            EchoString(ActEdt, "DS> No Qualifying Points Found !!!", True)
                                            DoEvents()
                                        End If
                                        EchoString(ActEdt, "DS> Committing Transaction ... ", False)
                                        DoEvents()
                                        tr.Commit()
                                        EchoString(ActEdt, "DS> Committing Transaction ... " & _
                                                   Now.Subtract(dtmStr).TotalSeconds.ToString("0.000 Seconds"), True)
                                        DoEvents()
                                    End Using
                                    ' All three values for this mode are stored only after the
                                    ' transaction has been committed.
                                    RegPutValue("C3DTools", strTag, "RetPnt", resRetPnt.StringResult)
                                    RegPutValue("C3DTools", strTag, "HorDis", resHorDis.Value)
                                    RegPutValue("C3DTools", strTag, "VerDis", resVerDis.Value)
                                    ActEdt.Regen()
                                End If
                            End If
                        End If
                End Select
            End If
        End If
    End Sub

End Module
