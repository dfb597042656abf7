' Deletes vertices from a Civil 3D TIN surface using one of two tests chosen at the command line,
' and remembers the chosen values in the registry between runs. Both branches first gather the
' vertex locations, keeping only those inside an optional boundary object when its points enclose
' an area. They then pick locations to remove, sort them by XY and binary-search each surface
' vertex against that list, which turns locations back into vertex objects for DeleteVertices.
' Contour removes points whose elevation lies more than a tolerance from the nearest multiple of
' an interval; Relative removes the higher or lower point of each close pair. Reading, deletion
' and rebuilding share one transaction per run, and prompt values are saved only after a run
' completes, except the option keyword, which is saved as soon as it is chosen.
Imports System.Collections.Generic
Imports DotNetSupp
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices

Partial Public Module SurCmdUtils

    ''' <summary>
    ''' Each prompt is nested inside the previous one's OK check, so cancelling any of them ends the
    ''' command before the surface is touched; the surface ObjectId from the first prompt is
    ''' reopened for write only inside the later transaction.
    ''' </summary>
    Public Sub DeletePoints()

        'Set Command Help
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

        ' Registry subkey under C3DTools that holds the remembered KeyOpt, IntVal, TolVal, HorDis,
        ' VerDis and RetPnt values, which are read back as prompt defaults.
        Dim Register As String = "SurDelPts"

        'Notice
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Important Notice:", True)
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> These tools can be time consuming depending on the size of the surface.", True)
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> You may wish to open the drawing in another session before processing.", True)

        'Select Surface
        Dim PEOSurface As New PromptEntityOptions(vbLf & "DS> Select TinSurface: ")
        ' AutoCAD requires a reject message to be set before AddAllowedClass is called; otherwise
        ' that call throws.
        PEOSurface.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' True makes the class match exact, so only TinSurface objects themselves can be picked,
        ' not objects of derived classes.
        PEOSurface.AddAllowedClass(GetType(TinSurface), True)
        Dim PERSurface As PromptEntityResult = SupExtEditor.ActEdt().GetEntity(PEOSurface)
        If (PERSurface.Status = PromptStatus.OK) Then

            'Declarations
            Dim PtsLimit As New List(Of Point3d)

            'Collect Points if needed
            Dim PEOLimit As New PromptEntityOptions(vbLf & "DS> Optional Limit Boundary Object: ")
            ' Pressing Enter returns PromptStatus.None, which skips the block below and leaves
            ' PtsLimit empty, so the whole surface is processed.
            PEOLimit.AllowNone = True
            Dim PERLimit As PromptEntityResult = SupExtEditor.ActEdt().GetEntity(PEOLimit)
            If (PERLimit.Status = PromptStatus.OK) Then
                ' A short read-only transaction that only fetches the boundary's points; Point3d
                ' is a structure, so the values in the list stay usable after the transaction
                ' ends.
                Using DBTrans As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
                    Dim EntLimit As Entity = PERLimit.ObjectId.GetObject(OpenMode.ForRead)
                    Dim PtsLimitRaw As List(Of Point3d) = SupExtEntity.Points(EntLimit, 0.0#)
                    ' A boundary whose points enclose no area is ignored and PtsLimit stays empty;
                    ' Abs makes the test independent of the sign that Area returns.
                    If (Math.Abs(SupExtPoint3d.Area(PtsLimitRaw)) > 0.0#) Then
                        PtsLimit = PtsLimitRaw
                    End If
                    ' Commit ends the read transaction normally; without it, disposal at End Using
                    ' would abort it instead.
                    DBTrans.Commit()
                End Using
            End If

            'Select Option
            Dim PKOOpt As New PromptKeywordOptions(vbLf & "DS> Option:")
            PKOOpt.Keywords.Add("Contour")
            PKOOpt.Keywords.Add("Relative")
            ' The default keyword is the option used last, or Relative on the first run.
            PKOOpt.Keywords.Default = CType(DotNetSupp.GenRegistry.RegGetValue("C3DTools", Register, "KeyOpt", "Relative"), String)
            Dim PROpt As PromptResult = SupExtEditor.ActEdt().GetKeywords(PKOOpt)
            If (PROpt.Status = PromptStatus.OK) Then
                ' The choice is stored before the later prompts, so it is remembered even if one
                ' of those prompts is cancelled.
                DotNetSupp.GenRegistry.RegPutValue("C3DTools", Register, "KeyOpt", PROpt.StringResult)

                'Select Method
                Select Case PROpt.StringResult

                    ' Contour branch: keeps vertices lying within Tolr of a multiple of the
                    ' interval and deletes the rest.
                    Case "Contour"

                        'Get Interval
                        Dim PDOInt As New PromptDoubleOptions(ControlChars.NewLine & "DS> Interval:")
                        ' The default is the last saved interval, or 0.1 on the first run; zero
                        ' passes this prompt because only negative values are refused.
                        PDOInt.DefaultValue = CType(DotNetSupp.GenRegistry.RegGetValue("C3DTools", Register, "IntVal", 0.1), Double)
                        PDOInt.AllowNegative = False
                        Dim PRDInt As PromptDoubleResult = SupExtEditor.ActEdt().GetDouble(PDOInt)
                        If (PRDInt.Status = PromptStatus.OK) Then

                            'Get Tolerance
                            Dim PDOTol As New PromptDistanceOptions(ControlChars.NewLine & "DS> Tolerance:")
                            ' The tolerance is asked as a distance, so it can also be given by
                            ' picking two points; the default is the last saved value or 0.01.
                            PDOTol.DefaultValue = CType(DotNetSupp.GenRegistry.RegGetValue("C3DTools", Register, "TolVal", 0.01), Double)
                            PDOTol.AllowNegative = False
                            Dim PRDTol As PromptDoubleResult = SupExtEditor.ActEdt().GetDistance(PDOTol)
                            If (PRDTol.Status = PromptStatus.OK) Then

                                'Start Timer
                                Dim StartTime As DateTime = Now()

                                'Create Transaction
                                Using DBTrans As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()

                                    'Get Surface
                                    Dim TinSurface As TinSurface = PERSurface.ObjectId.GetObject(OpenMode.ForWrite)

                                    'Collect Points
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Collecting Points ... ", False)
                                    ' DoEvents lets the message appear before the vertex loop,
                                    ' which can run for a long time on a large surface.
                                    DotNetSupp.GenSystem.DoEvents()
                                    Dim Points As New List(Of Point3d)
                                    ' With a limit, each vertex location is tested by PntInPoly,
                                    ' which is passed the boundary's extents along with its
                                    ' points; without a limit, every vertex is taken.
                                    If (PtsLimit.Count > 0) Then
                                        Dim ExtLimit As Extents3d = SupExtPoint3d.Extents(PtsLimit)
                                        For Each Spot As TinSurfaceVertex In TinSurface.Vertices
                                            If (SupExtMath.PntInPoly(Spot.Location, ExtLimit, PtsLimit, False) = True) Then
                                                Points.Add(Spot.Location)
                                            End If
                                        Next
                                    Else
                                        For Each Spot As TinSurfaceVertex In TinSurface.Vertices
                                            Points.Add(Spot.Location)
                                        Next
                                    End If
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Collecting Points (" & Points.Count & "), Done.", True)
                                    DotNetSupp.GenSystem.DoEvents()

                                    'Declarations
                                    Dim Step1 As Integer
                                    ' PrvStp starts at 0, so the first bump comes when the rounded
                                    ' percentage first reaches 1.
                                    Dim PrvStp As Integer
                                    Dim Valu As Double = 0.0#
                                    Dim Intr As Double = PRDInt.Value
                                    Dim Tolr As Double = PRDTol.Value
                                    ' PtsRaw collects the locations chosen for deletion.
                                    Dim PtsRaw As New List(Of Point3d)
                                    ' LstIdx is -1 for an empty point list, so the loop below does
                                    ' not run and the command reports that no qualifying points
                                    ' were found.
                                    Dim LstIdx As Integer = Points.Count - 1

                                    'Evaluate Points
                                    SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating:", 100)
                                    For Step0 As Integer = 0 To LstIdx
                                        ' Int floors, so Valu is first the height above the contour
                                        ' at or below Z, from 0 up to Intr, then the nearer of that
                                        ' and the depth below the next contour. Example: Z 12.37 at
                                        ' interval 0.5 gives 12.37 - 24 * 0.5 = 0.37, then 0.13. A
                                        ' zero interval makes Valu NaN, so no point qualifies.
                                        Valu = Points(Step0).Z - Int(Points(Step0).Z / Intr) * Intr
                                        Valu = Math.Min(Valu, Intr - Valu)
                                        ' Points more than Tolr from their nearest contour are the
                                        ' ones deleted. At tolerance 0.01 the 0.37 example is deleted,
                                        ' while 12.005 and 11.995 at interval 0.5 (0.005 from 12.0)
                                        ' stay.
                                        If (Math.Abs(Valu) > Tolr) Then
                                            PtsRaw.Add(Points(Step0))
                                        End If
                                        ' VB's / is floating division, so this gives the
                                        ' percentage done, and Max(LstIdx, 1) avoids dividing by
                                        ' zero when there is a single point. Example: 500 points
                                        ' give LstIdx 499, and Step0 250 gives 250 / 499 * 100 =
                                        ' 50.1, which converts to 50.
                                        Step1 = CType((Step0 / Math.Max(LstIdx, 1)) * 100.0#, Integer)
                                        If (Step1 <> PrvStp) Then
                                            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                                            PrvStp = Step1
                                            ' Bumping and yielding only when the percentage
                                            ' changes keeps the bar to about 100 steps and avoids
                                            ' slowing the loop.
                                            DotNetSupp.GenSystem.DoEvents()
                                        End If
                                    Next
                                    SupExtEditor.ProgressStop(SupExtEditor.ActEdt())

                                    'Declarations
                                    Dim PtsList As New List(Of TinSurfaceVertex)

                                    'Search Points
                                    If (PtsRaw.Count > 0) Then
                                        ' The count shown is of selected locations; the vertices
                                        ' actually deleted are the ones the XY search below finds.
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Deleting (" & PtsRaw.Count & ") Points ... ", False)
                                        DotNetSupp.GenSystem.DoEvents()
                                        ' This bar has one step per surface vertex and is bumped
                                        ' once per vertex in the loop below.
                                        SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Searching:", TinSurface.Vertices.Count)
                                        ' BinarySearch gives correct results only on a list sorted
                                        ' in the same order as its comparer, so Point3dByXY and
                                        ' Compare3dByXY must order points alike; the sort also
                                        ' makes each lookup logarithmic rather than a full scan of
                                        ' PtsRaw.
                                        PtsRaw.Sort(AddressOf SupExtPoint3d.Point3dByXY)
                                        For Each Spot As TinSurfaceVertex In TinSurface.Vertices
                                            ' A result of zero or more means PtsRaw holds a
                                            ' location equal in XY under Compare3dByXY; a negative
                                            ' result is a miss. Matching by position is needed
                                            ' because DeleteVertices takes TinSurfaceVertex
                                            ' objects, while the evaluation worked on Point3d
                                            ' copies.
                                            If (PtsRaw.BinarySearch(Spot.Location, New Compare3dByXY) > -1) Then
                                                PtsList.Add(Spot)
                                            End If
                                            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                                        Next
                                        SupExtEditor.ProgressStop(SupExtEditor.ActEdt())
                                        ' All marked vertices are removed in one call, then
                                        ' Rebuild recomputes the surface; a snapshot, if the
                                        ' surface has one, is rebuilt as well.
                                        TinSurface.DeleteVertices(PtsList)
                                        TinSurface.Rebuild()
                                        If (TinSurface.HasSnapshot = True) Then TinSurface.RebuildSnapshot()
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Deleting (" & PtsRaw.Count & ") Points, Done.", True)
                                        DotNetSupp.GenSystem.DoEvents()
                                    Else
                                        ' Even with nothing to delete, the transaction still
                                        ' commits and the interval and tolerance are saved.
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> No Qualifying Points Found !!!", True)
                                        DotNetSupp.GenSystem.DoEvents()
                                    End If

                                    'Commit Transaction
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Committing Transaction ... ", False)
                                    DotNetSupp.GenSystem.DoEvents()
                                    ' Commit writes the deletions; if anything above throws first,
                                    ' disposing the uncommitted transaction at End Using rolls
                                    ' back every change to the surface.
                                    DBTrans.Commit()
                                    ' The elapsed time covers collecting, evaluating, deleting and
                                    ' committing, measured from just before the transaction
                                    ' started.
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Committing Transaction ... " & Now.Subtract(StartTime).TotalSeconds.ToString("0.000 Seconds"), True)
                                    DotNetSupp.GenSystem.DoEvents()
                                End Using

                                'Save Settings
                                DotNetSupp.GenRegistry.RegPutValue("C3DTools", Register, "IntVal", PRDInt.Value)
                                ' IntVal and TolVal are saved only after the transaction
                                ' completes, so a run that throws keeps the previous defaults.
                                DotNetSupp.GenRegistry.RegPutValue("C3DTools", Register, "TolVal", PRDTol.Value)

                                'Regenerate
                                SupExtEditor.ActEdt().Regen()

                            End If
                        End If

                    ' Relative branch: for each pair of points that are close both in plan and in
                    ' height, marks one of the two for deletion according to the Retain choice.
                    Case "Relative"

                        'Get Horizontal Tolerance
                        Dim PDOTolHor As New PromptDistanceOptions(ControlChars.NewLine & "DS> Horizontal Tolerance:")
                        ' The defaults are 0.1 for horizontal and 0.6 for vertical on the first
                        ' run, and otherwise the last saved values.
                        PDOTolHor.DefaultValue = CType(DotNetSupp.GenRegistry.RegGetValue("C3DTools", Register, "HorDis", 0.1), Double)
                        PDOTolHor.AllowNegative = False
                        Dim PRDTolHor As PromptDoubleResult = SupExtEditor.ActEdt().GetDistance(PDOTolHor)
                        If (PRDTolHor.Status = PromptStatus.OK) Then

                            'Get Vertical Tolerance
                            Dim PDOTolVer As New PromptDistanceOptions(ControlChars.NewLine & "DS> Vertical Tolerance:")
                            PDOTolVer.DefaultValue = CType(DotNetSupp.GenRegistry.RegGetValue("C3DTools", Register, "VerDis", 0.6), Double)
                            PDOTolVer.AllowNegative = False
                            Dim PRDTolVer As PromptDoubleResult = SupExtEditor.ActEdt().GetDistance(PDOTolVer)
                            If (PRDTolVer.Status = PromptStatus.OK) Then

                                'Retain Point
                                Dim PKORetPnt As New PromptKeywordOptions(vbLf & "DS> Retain Point:")
                                PKORetPnt.Keywords.Add("High")
                                PKORetPnt.Keywords.Add("Low")
                                PKORetPnt.Keywords.Default = CType(DotNetSupp.GenRegistry.RegGetValue("C3DTools", Register, "RetPnt", "Low"), String)
                                Dim PRRetPnt As PromptResult = SupExtEditor.ActEdt().GetKeywords(PKORetPnt)
                                ' Low sets Method to -1 and High sets it to 1; the neighbour test
                                ' below uses Method to decide which point of a close pair is
                                ' marked.
                                If (PRRetPnt.Status = PromptStatus.OK) Then

                                    'Start Timer
                                    Dim StartTime As DateTime = Now()

                                    'Declarations
                                    Dim Method As Integer = CType(IIf(PRRetPnt.StringResult = "Low", -1, 1), Integer)

                                    'Create Transaction
                                    Using DBTrans As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()

                                        'Get Surface
                                        Dim TinSurface As TinSurface = PERSurface.ObjectId.GetObject(OpenMode.ForWrite)

                                        'Collect Points
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Collecting Points ... ", False)
                                        DotNetSupp.GenSystem.DoEvents()
                                        Dim Points As New List(Of Point3d)
                                        ' Uses the same boundary filter as the Contour branch.
                                        If (PtsLimit.Count > 0) Then
                                            Dim ExtLimit As Extents3d = SupExtPoint3d.Extents(PtsLimit)
                                            For Each Spot As TinSurfaceVertex In TinSurface.Vertices
                                                If (SupExtMath.PntInPoly(Spot.Location, ExtLimit, PtsLimit, False) = True) Then
                                                    Points.Add(Spot.Location)
                                                End If
                                            Next
                                        Else
                                            For Each Spot As TinSurfaceVertex In TinSurface.Vertices
                                                Points.Add(Spot.Location)
                                            Next
                                        End If
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Collecting Points (" & Points.Count & "), Done.", True)
                                        DotNetSupp.GenSystem.DoEvents()

                                        'Declarations
                                        Dim PtsDel As New List(Of Integer)
                                        ' PtsDel holds indices into the sorted Points list for
                                        ' points already marked, and PtsRaw holds their locations;
                                        ' the two grow together.
                                        Dim PtsRaw As New List(Of Point3d)
                                        Dim LstIdx As Integer = Points.Count - 1

                                        'Evaluate Points
                                        Dim Step1 As Integer
                                        Dim PrvStp As Integer
                                        Dim StrIdx As Integer
                                        Dim EndIdx As Integer
                                        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Evaluating:", 100)
                                        ' After the reverse, the window scans below rely on Z not
                                        ' rising as the index grows, so that a run of nearby
                                        ' elevations forms one contiguous block of indices.
                                        Points.Sort(AddressOf SupExtPoint3d.Point3dByZ)
                                        Points.Reverse()
                                        For Step0 As Integer = 0 To LstIdx
                                            ' An index that is already marked is skipped entirely;
                                            ' Contains scans PtsDel linearly, so this check costs
                                            ' more as marks accumulate.
                                            If (PtsDel.Contains(Step0) = False) Then
                                                ' StrIdx and EndIdx bound the neighbour search to
                                                ' the block of points whose elevation is near that
                                                ' of Points(Step0); they default to the whole list.
                                                StrIdx = 0
                                                EndIdx = LstIdx
                                                'Get Start of Subset
                                                If (Step0 > 1) Then
                                                    ' Walking back from Step0, the window starts at the
                                                    ' first earlier point whose Z differs by more than
                                                    ' the vertical tolerance; that point lies inside the
                                                    ' loop range but fails the DisZ test. If no earlier
                                                    ' point differs that much, StrIdx stays 0, and for
                                                    ' Step0 of 0 or 1 the scan is skipped.
                                                    For Step2 As Integer = Step0 - 1 To 0 Step -1
                                                        If (Math.Abs(Points(Step0).Z - Points(Step2).Z) > PRDTolVer.Value) Then
                                                            StrIdx = Step2
                                                            Exit For
                                                        End If
                                                    Next
                                                End If
                                                'Get End of Subset
                                                If (Step0 < LstIdx) Then
                                                    ' Walking forward, the window ends at the first
                                                    ' later point that is more than the vertical
                                                    ' tolerance lower, or at LstIdx if there is none.
                                                    ' Example: Z 10.0 at Step0 with tolerance 0.6 stops
                                                    ' at the first later Z below 9.4.
                                                    For Step2 As Integer = Step0 + 1 To LstIdx
                                                        If (Points(Step0).Z - Points(Step2).Z > PRDTolVer.Value) Then
                                                            EndIdx = Step2
                                                            Exit For
                                                        End If
                                                    Next
                                                End If
                                                'Search Adjacent Points
                                                For Step2 As Integer = StrIdx To EndIdx
                                                    If (Step0.Equals(Step2) = False) Then
                                                        ' Re-checking Step0 stops further marking once it
                                                        ' has been marked during this pass, so each index
                                                        ' enters PtsDel and PtsRaw at most once; a neighbour
                                                        ' that is already marked is no longer compared.
                                                        If (PtsDel.Contains(Step0) = False) And (PtsDel.Contains(Step2) = False) Then
                                                            Dim DisZ As Double = Points(Step0).Z - Points(Step2).Z
                                                            If (Math.Abs(DisZ) <= PRDTolVer.Value) Then
                                                                Dim DisX As Double = Points(Step0).X - Points(Step2).X
                                                                Dim DisY As Double = Points(Step0).Y - Points(Step2).Y
                                                                ' Plan distance in XY only; elevation is handled
                                                                ' separately by the DisZ test.
                                                                Dim DisH As Double = Math.Sqrt(DisY * DisY + DisX * DisX)
                                                                If (DisH <= PRDTolHor.Value) Then
                                                                    ' Only Step0 is ever marked. Low marks it when it is
                                                                    ' higher than the neighbour, keeping the lower
                                                                    ' point; High marks it when it is lower; equal
                                                                    ' elevations mark neither. Example with tolerances
                                                                    ' 0.1 and 0.6: A (0, 0, 10.2) and B (0.05, 0, 10.0)
                                                                    ' lie 0.05 apart in plan and 0.2 apart in Z. Under
                                                                    ' Low, A is marked while it is Step0; under High, B
                                                                    ' is marked later when it is Step0, since DisZ is
                                                                    ' then -0.2.
                                                                    If ((Method = -1) And (DisZ > 0.0#)) Then
                                                                        PtsRaw.Add(Points(Step0))
                                                                        PtsDel.Add(Step0)
                                                                    ElseIf ((Method = 1) And (DisZ < 0.0#)) Then
                                                                        PtsRaw.Add(Points(Step0))
                                                                        PtsDel.Add(Step0)
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                Next
                                                ' Bumps happen only for unmarked indices; skipped
                                                ' percentages are absorbed the next time the value
                                                ' changes.
                                                Step1 = CType((Step0 / Math.Max(LstIdx, 1)) * 100.0#, Integer)
                                                If (Step1 <> PrvStp) Then
                                                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                                                    PrvStp = Step1
                                                    DotNetSupp.GenSystem.DoEvents()
                                                End If
                                            End If
                                        Next
                                        SupExtEditor.ProgressStop(SupExtEditor.ActEdt())

                                        'Search Points
                                        If (PtsRaw.Count > 0) Then
                                            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Deleting (" & PtsRaw.Count & ") Points ... ", False)
                                            DotNetSupp.GenSystem.DoEvents()
                                            ' The same XY sort and binary search as in the Contour
                                            ' branch map the marked locations back to vertex
                                            ' objects, here without a progress bar.
                                            PtsRaw.Sort(AddressOf SupExtPoint3d.Point3dByXY)
                                            Dim ListRaw As New List(Of TinSurfaceVertex)
                                            For Each Spot As TinSurfaceVertex In TinSurface.Vertices
                                                If (PtsRaw.BinarySearch(Spot.Location, New Compare3dByXY) > -1) Then
                                                    ListRaw.Add(Spot)
                                                End If
                                            Next

                                            ' The deletion is followed by a rebuild of the
                                            ' surface, and of its snapshot if it has one, as in
                                            ' the Contour branch.
                                            TinSurface.DeleteVertices(ListRaw)
                                            TinSurface.Rebuild()
                                            If (TinSurface.HasSnapshot = True) Then TinSurface.RebuildSnapshot()
                                            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Deleting (" & PtsRaw.Count & ") Points, Done.", True)
                                            DotNetSupp.GenSystem.DoEvents()
                                        Else
                                            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> No Qualifying Points Found !!!", True)
                                            DotNetSupp.GenSystem.DoEvents()
                                        End If

                                        'Commit Transaction
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Committing Transaction ... ", False)
                                        DotNetSupp.GenSystem.DoEvents()
                                        ' An exception before this point leaves the transaction
                                        ' uncommitted, so disposal rolls back the deletions.
                                        DBTrans.Commit()
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Committing Transaction ... " & Now.Subtract(StartTime).TotalSeconds.ToString("0.000 Seconds"), True)
                                        DotNetSupp.GenSystem.DoEvents()
                                    End Using

                                    'Save Settings
                                    DotNetSupp.GenRegistry.RegPutValue("C3DTools", Register, "RetPnt", PRRetPnt.StringResult)
                                    ' The retain choice and both tolerances are saved only after a
                                    ' completed run, so cancelled or failed runs keep the earlier
                                    ' defaults.
                                    DotNetSupp.GenRegistry.RegPutValue("C3DTools", Register, "HorDis", PRDTolHor.Value)
                                    DotNetSupp.GenRegistry.RegPutValue("C3DTools", Register, "VerDis", PRDTolVer.Value)

                                    'Regenerate
                                    SupExtEditor.ActEdt().Regen()
                                End If
                            End If
                        End If

                    ' GetKeywords returns only the keywords that were added, so no code is needed
                    ' here.
                    Case Else

                End Select
            End If
        End If

    End Sub

End Module
