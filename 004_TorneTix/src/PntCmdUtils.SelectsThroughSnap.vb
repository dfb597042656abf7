' Inquiry and editing commands for the survey points of the active drawing. Selects gathers every
' point, asks for one criterion (closeness to alignments, duplicated numbers, a number range, a
' description pattern, an elevation range or a comparison with a surface), and makes the matching
' ObjectIds the editor's current selection. SetNext changes the next point number. Shrink draws a
' closed 3D polyline along the convex hull of the chosen points. Snap moves the chosen points in
' plan onto a curve, an object snap or section sample lines, keeps their elevations, and passes
' the moved points to Points.Relocate. Each command works inside one transaction that is committed
' on every path, and each stores the keywords and tolerances it reads through RegPutValue so that
' the next run offers them as defaults.
Imports DotNetSupp
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput


Partial Public Module PntCmdUtils
    ''' <summary>
    ''' Works on all points in the drawing rather than on a user selection, so every criterion scans
    ''' the full list from Points.GetAll. The result is only a selection; no point is changed.
    ''' </summary>
    Public Sub Selects()

        '
        '   Set the Command Help
        '
        SetCommandHelp(ActEdt, "")
        '
        '   Open a Transaction
        '
        Const REGNAM As String = "PntInqSel"
        ' The transaction is committed at the end even when a prompt is cancelled, so every exit
        ' from the command leaves through the same Commit.
        Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction
            '
            '   Gather the Points
            '
            EchoString(ActEdt, "DS> Collecting Points ... ", False)
            ' DoEvents lets the editor show the echoed text before the gather, which may take a
            ' while on large drawings.
            DoEvents()
            ' Pnts is the working list for every criterion, and the Alignment case shrinks it as
            ' points are matched.
            Dim Pnts As List(Of SurveyPoint) = Points.GetAll

            EchoString(ActEdt, "DS> Collecting Points ... Done.")
            DoEvents()
            '
            '   Verify the IDs list
            '
            If Pnts.Count > 0 Then
                '
                '   Create a List of Object Ids
                '
                Dim Ids As New List(Of ObjectId)
                '
                '   Set the Options
                '
                Dim Pko As New PromptKeywordOptions(vbCrLf & "DS> Option ")
                With Pko
                    .Keywords.Add("Alignment")
                    .Keywords.Add("Duplicate")
                    .Keywords.Add("Number")
                    .Keywords.Add("Rawdesc")
                    .Keywords.Add("Fulldesc")
                    .Keywords.Add("Elevation")
                    .Keywords.Add("Surface")
                    .AllowNone = False
                    ' The stored default comes from the previous run's choice, with "Number" used
                    ' when nothing has been stored yet.
                    .Keywords.Default = RegGetValue("C3DTools",
                                                    "PntInqSel",
                                                    "DefMth",
                                                    "Number")
                End With
                ' Because AllowNone is False, pressing Enter without a keyword does not return
                ' None; any status other than OK skips straight to reporting an empty selection.
                Dim Pkr As PromptResult = ActEdt.GetKeywords(Pko)
                If Pkr.Status = PromptStatus.OK Then
                    ' The accepted keyword is saved before it is acted on, so it becomes the
                    ' default next time even if a later prompt in that case is cancelled.
                    RegPutValue("C3DTools",
                                "PntInqSel",
                                "DefMth",
                                Pkr.StringResult.ToString)
                    Select Case Pkr.StringResult
                        '
                        '   Verify the Requested Method
                        '
                        Case "Alignment"
                            '
                            '   Select the Alignments of Interest
                            '
                            EchoString(ActEdt, "DS> Select Alignments to process ...")
                            ' Nothing else in this case runs when no alignment is chosen, and Ids
                            ' stays empty.
                            Dim HidLst As List(Of ObjectId) = Alignments.SelectAlignments
                            '
                            '   Verify the Ids List
                            '
                            If HidLst.Count > 0 Then
                                '
                                '   Get the Distance Point Tolerance
                                '
                                Dim Pdo As New PromptDistanceOptions(vbCrLf & "DS> Distance Tolerance:")
                                ' The tolerance is a perpendicular offset in drawing units,
                                ' defaulting to 0.1 when nothing has been stored under this
                                ' command's key.
                                Pdo.DefaultValue = RegGetValue("C3DTools",
                                                               REGNAM,
                                                               "DisTol",
                                                               0.1)
                                Dim Pdr As PromptDoubleResult = ActEdt.GetDistance(Pdo)
                                If Pdr.Status = PromptStatus.OK Then
                                    RegPutValue("C3DTools",
                                                REGNAM,
                                                "DisTol",
                                                Pdr.Value)
                                    Dim Loc As New Autodesk.AutoCAD.Geometry.Point3d
                                    Dim dblSta As Double
                                    ' dblSta and dblOff are shared by every StationOffset call
                                    ' below; only dblOff is read, as the point's signed offset
                                    ' from the alignment.
                                    Dim dblOff As Double
                                    '
                                    '   Get the Hiding Strand of Interest
                                    '
                                    Dim Tkr As DateTime = Now
                                    EchoString(ActEdt, "DS> Evaluating Alignments ... ", False)
                                    DoEvents()
                                    ' Alignments are processed in selection order, and each one
                                    ' only sees the points that earlier alignments left unmatched.
                                    For Each HidId As ObjectId In HidLst
                                        ' Idx tracks the position of each point in Pnts during
                                        ' this pass so that matched points can be removed
                                        ' afterwards without changing the list while it is being
                                        ' enumerated.
                                        Dim Idx As Integer = 0
                                        Dim HidLis As New List(Of Integer)
                                        Dim Ali As Alignments.AlignInfo = Alignments.GetInfo(HidId)
                                        SetStatus(ActEdt, Ali.AliNam)
                                        '
                                        '   Process every single point from the original list
                                        '
                                        For Each Pnt As SurveyPoint In Pnts
                                            ' The coordinates are passed as Y then X. When the
                                            ' call returns False the point is skipped, but Idx
                                            ' still advances so positions stay aligned with Pnts.
                                            If Alignments.StationOffset(Ali.HorOid,
                                                                        Pnt.Location.Y,
                                                                        Pnt.Location.X,
                                                                        dblSta,
                                                                        dblOff) Then

                                                ' Sign is ignored, so points on either side qualify.
                                                ' With a tolerance of 0.1, an offset of -0.08 gives
                                                ' 0.08, which is selected, while 0.15 is rejected.
                                                If Math.Abs(dblOff) <= Pdr.Value Then
                                                    Ids.Add(Pnt.ObjectId)
                                                    HidLis.Add(Idx)
                                                End If
                                            End If
                                            ' Idx must advance for every point, matched or not, so
                                            ' it always equals the point's index in Pnts.
                                            Idx += 1
                                        Next
                                        '
                                        '   Remove the Identified Points
                                        '
                                        If HidLis.Count > 0 Then
                                            ' Sorting and then reversing yields indexes from
                                            ' highest to lowest. For matches at 1, 4 and 7,
                                            ' removing 7 first and then 4 and 1 leaves each lower
                                            ' index pointing at the same point, whereas ascending
                                            ' removal would shift later positions.
                                            HidLis.Sort()
                                            HidLis.Reverse()
                                            For Each Idx In HidLis
                                                ' Removing matched points prevents a point lying
                                                ' near two chosen alignments from being added to Ids
                                                ' twice.
                                                Pnts.RemoveAt(Idx)
                                            Next
                                        End If
                                        ' Clears the alignment name that SetStatus showed while
                                        ' this alignment was being processed.
                                        SetStatus(ActEdt, "")
                                    Next
                                    ' The elapsed time covers all alignments together and is
                                    ' printed with four decimals.
                                    EchoString(ActEdt, "DS> Evaluating Alignments ... " & Now.Subtract(Tkr).TotalSeconds.ToString("0.0000 Seconds"))
                                    DoEvents()
                                End If
                            End If

                        ' Point numbers are compared without regard to case by upper-casing both
                        ' sides, so "a12" and "A12" count as duplicates. The pairwise scan costs
                        ' about n squared comparisons for n points.
                        Case "Duplicate"
                            '
                            '   Get the Duplicated Numbers
                            '
                            Dim Dublst As New List(Of String)
                            Dim Dab As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
                            For Each Pt1 As SurveyPoint In Pnts

                                ' Once a number has been reported, any later point with the same
                                ' number skips the inner scan, because its matches were already
                                ' collected when the number was first found.
                                If Not Dublst.Contains(Pt1.Point.ToUpper) Then
                                    For Each Pt2 As SurveyPoint In Pnts
                                        ' Comparing ObjectIds keeps a point from matching itself,
                                        ' so only distinct points with equal numbers form a pair.
                                        If Pt1.ObjectId <> Pt2.ObjectId AndAlso
                                            Pt1.Point.ToUpper = Pt2.Point.ToUpper Then

                                            ' A temporary vector is drawn between each matching
                                            ' pair, so every duplicate is located visually as well
                                            ' as selected.
                                            GrDraw(Pt1.Location, Pt2.Location, 1, True)

                                            ' The message and the list entry are made only on the
                                            ' first match for Pt1. For three points numbered "A1",
                                            ' "a1" and "A1", the number is reported once, and the
                                            ' first point plus both others end up in Ids.
                                            If Not Dublst.Contains(Pt1.Point.ToUpper) Then

                                                EchoString(ActEdt,
                                                           "DS> Point Number [" & Pt1.Point & "] Appears Duplicated !!!")

                                                Dublst.Add(Pt1.Point.ToUpper)

                                                If Not Ids.Contains(Pt1.ObjectId) Then
                                                    Ids.Add(Pt1.ObjectId)
                                                End If

                                            End If

                                            ' Pt2 is added for every match, and the Contains
                                            ' checks keep each ObjectId in Ids only once.
                                            If Not Ids.Contains(Pt2.ObjectId) Then
                                                Ids.Add(Pt2.ObjectId)
                                            End If

                                        End If
                                    Next
                                End If
                            Next

                        ' Both bounds are inclusive and compared as integers. With begin 100 and
                        ' end 200, a point numbered "150" or "200" is selected, while "A5" is
                        ' skipped because it is not numeric.
                        Case "Number"
                            '
                            '   Get the Begin Number
                            '
                            Dim Pso As New PromptStringOptions(vbCrLf & "DS> Begin Number: ")
                            Dim Psr As PromptResult = ActEdt.GetString(Pso)
                            If Psr.Status = PromptStatus.OK Then
                                '
                                '   Get the Ending Number
                                '
                                Pso = New PromptStringOptions(vbCrLf & "DS> Ending Number: ")
                                ' The ending prompt is shown only after the begin number is
                                ' accepted, and cancelling either prompt leaves Ids empty.
                                Dim Per As PromptResult = ActEdt.GetString(Pso)
                                If Per.Status = PromptStatus.OK Then
                                    '
                                    '   Add the Point Numbers Satisfying the Criteria
                                    '
                                    For Each Pnt As SurveyPoint In Pnts
                                        ' Non-numeric point numbers are filtered out before
                                        ' ToInteger is applied to them.
                                        If IsNumeric(Pnt.Point) Then
                                            If Pnt.Point.ToInteger >= Psr.StringResult.ToInteger AndAlso
                                               Pnt.Point.ToInteger <= Per.StringResult.ToInteger Then
                                                Ids.Add(Pnt.ObjectId)
                                            End If
                                        End If
                                    Next
                                End If
                            End If

                        ' Uses the VB Like operator, so the entered text is a pattern with * for
                        ' any run of characters, ? for one character, # for one digit and [...]
                        ' for character sets. For example, "TREE*" matches "TREE OAK" but not "OAK
                        ' TREE".
                        Case "Rawdesc"
                            '
                            '   Pattern Matching
                            '
                            Dim Pso As New PromptStringOptions(vbCrLf & "DS> Raw Description Match: ")
                            Dim Psr As PromptResult = ActEdt.GetString(Pso)
                            If Psr.Status = PromptStatus.OK Then
                                '
                                '   Add the Point Numbers Satisfying the Criteria
                                '
                                For Each Pnt As SurveyPoint In Pnts
                                    ' Like follows the module's Option Compare setting for case,
                                    ' and a pattern with no wildcards selects only exact matches.
                                    If Pnt.RawDescription Like Psr.StringResult Then
                                        Ids.Add(Pnt.ObjectId)
                                    End If
                                Next
                            End If

                        ' Same pattern matching as Rawdesc, applied to the full description
                        ' instead of the raw one.
                        Case "Fulldesc"
                            '
                            '   Pattern Matching
                            '
                            Dim Pso As New PromptStringOptions(vbCrLf & "DS> Full Description Match: ")
                            Dim Psr As PromptResult = ActEdt.GetString(Pso)
                            If Psr.Status = PromptStatus.OK Then
                                '
                                '   Add the Point Numbers Satisfying the Criteria
                                '
                                For Each Pnt As SurveyPoint In Pnts
                                    If Pnt.FullDescription Like Psr.StringResult Then
                                        Ids.Add(Pnt.ObjectId)
                                    End If
                                Next
                            End If

                        ' Both bounds are inclusive. The defaults are the widest double values, so
                        ' accepting a bound without narrowing it leaves that side of the range
                        ' open.
                        Case "Elevation"
                            '
                            '   Get the Lower Limit
                            '
                            Dim PdoL As New PromptDoubleOptions(vbCrLf & "DS> Minimum Elevation:")
                            PdoL.DefaultValue = Double.MinValue
                            Dim PdrL = ActEdt.GetDouble(PdoL)
                            ' The upper limit is asked only after the lower one is accepted.
                            If PdrL.Status = PromptStatus.OK Then
                                '
                                '   Get the Upper Limit
                                '
                                Dim PdoU As New PromptDoubleOptions(vbCrLf & "DS> Maximum Elevation:")
                                PdoU.DefaultValue = Double.MaxValue
                                Dim PdrU = ActEdt.GetDouble(PdoU)
                                If PdrU.Status = PromptStatus.OK Then
                                    '
                                    '   Add the Point Numbers Satisfying the Criteria
                                    '
                                    For Each Pnt As SurveyPoint In Pnts
                                        ' A point whose elevation equals either limit is selected.
                                        If Pnt.Elevation >= PdrL.Value AndAlso
                                            Pnt.Elevation <= PdrU.Value Then
                                            Ids.Add(Pnt.ObjectId)
                                        End If
                                    Next
                                End If
                            End If

                        ' Compares each point's own elevation with the surface elevation at the
                        ' point's location.
                        Case "Surface"
                            '
                            '   Select the Surfaces of Interest
                            '
                            Dim SurInf As Surfaces.SurfaceInfo = Surfaces.EditorSelect
                            ' Everything in this case depends on a valid surface result; otherwise
                            ' Ids stays empty.
                            If SurInf.ValRes Then

                                Dim PkoSur As New PromptKeywordOptions(vbCrLf & "DS> Select:")
                                With PkoSur
                                    .Keywords.Add("Above")
                                    .Keywords.Add("Below")
                                    .Keywords.Add("Equal")
                                    ' The comparison mode is stored under its own value, separate
                                    ' from the main option, with "Above" as the first-run default.
                                    .Keywords.Default = RegGetValue("C3DTools",
                                                                    REGNAM,
                                                                    "SurMth",
                                                                    "Above")
                                End With
                                Dim PkrSur As PromptResult = ActEdt.GetKeywords(PkoSur)
                                If PkrSur.Status = PromptStatus.OK Then
                                    RegPutValue("C3DTools",
                                                REGNAM,
                                                "SurMth",
                                                PkrSur.StringResult.ToString)

                                    For Each Pnt As SurveyPoint In Pnts
                                        '
                                        '   Get the Elevation at point
                                        '
                                        Dim Eval As Boolean = False
                                        ' The surface is sampled at the full point location and
                                        ' identified by the surface name taken from the selection.
                                        Dim Elev As Double = Surfaces.ElevAtPoint(Pnt.Location, SurInf.SurNam)
                                        ' Only results above -9999 are compared; any other value
                                        ' leaves Eval False, so the point is not selected.
                                        If Elev > -9999 Then
                                            Select Case PkrSur.StringResult
                                                Case "Above"
                                                    ' "Above" means the surface lies above the point, so
                                                    ' it selects points below the ground; "Below"
                                                    ' selects points lying above the surface.
                                                    Eval = Elev > Pnt.Elevation
                                                Case "Below"
                                                    Eval = Elev < Pnt.Elevation
                                                Case "Equal"
                                                    ' "Equal" accepts a difference of up to 0.001. For a
                                                    ' point at 10.0000, a surface value of 10.0008
                                                    ' matches and 10.002 does not.
                                                    Eval = GenDouble.FuzzEqual(Elev, Pnt.Elevation, 0.001)
                                            End Select
                                        End If
                                        If Eval Then
                                            Ids.Add(Pnt.ObjectId)
                                        End If
                                    Next
                                End If
                            End If
                    End Select
                End If
                '
                '   Select the Points
                '
                If Ids.Count > 0 Then
                    ' The matched points become the editor's current selection, so a following
                    ' command can act on them directly.
                    SetSelection(ActEdt,
                                 Ids)
                End If
                '
                '   Inform Total Points selected
                '
                EchoString(ActEdt,
                           String.Format("DS> Total of [{0}] Points Found/Selected.",
                                         Ids.Count))
            Else
                '
                '   No Points Found
                '
                EchoString(ActEdt,
                           "DS> No Points Found !!!")
            End If
            Tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Prompts for a positive integer and passes it to Points.SetNext; zero and negative values are
    ''' refused by the prompt itself.
    ''' </summary>
    Public Sub SetNext()
        '
        '   Set the Command Help
        '
        SetCommandHelp(ActEdt,
                       "")
        '
        '   Open a Transaction
        '
        Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction
            '
            '   Set the Points Options
            '
            Dim Pio As New PromptIntegerOptions(vbCrLf & "DS> Set Number: ")
            Pio.AllowZero = False
            Pio.AllowNegative = False
            ' The current next number is offered as the default, and with UseDefaultValue set,
            ' pressing Enter accepts it and sets that same value again.
            Pio.DefaultValue = Points.GetNext
            Pio.UseDefaultValue = True
            '
            '   Get the Next Point Number
            '
            Dim Pir As PromptIntegerResult = ActEdt.GetInteger(Pio)
            If Pir.Status = PromptStatus.OK Then
                ' A cancelled prompt changes nothing, but the transaction is still committed.
                Points.SetNext(Pir.Value)
            End If
            '
            '   Commit Changes
            '
            Tr.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Draws a closed 3D polyline through the convex hull of the chosen points. The hull vertices
    ''' keep the points' full 3D locations, so the outline follows their elevations.
    ''' </summary>
    Public Sub Shrink()
        '
        '   Set the Command Help
        '
        SetCommandHelp(ActEdt,
                       "")
        '
        '   Open a Transaction
        '
        Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction
            '
            '   Open the Model Space
            '
            Dim ModSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            '
            '   Get the Points
            '
            Dim PntLst As List(Of SurveyPoint) = Points.SelectPoints("")
            '
            '   Validate the Points List
            '
            If PntLst.Count > 0 Then
                '
                '   Select the Convex Hull Method 
                '
                Dim Pko As New PromptKeywordOptions(vbCrLf & "DS> Method ")
                With Pko
                    .Keywords.Add("Graham")
                    .Keywords.Add("Jarvis")
                    ' The chosen algorithm is stored under its own registry key, with "Graham" as
                    ' the first-run default.
                    .Keywords.Default = RegGetValue("C3DTools",
                                                    "PntDrwWrp",
                                                    "ConMth",
                                                    "Graham")
                End With
                '
                '   Get the Selection
                '
                Dim Pkr As PromptResult = ActEdt.GetKeywords(Pko)
                If Pkr.Status = PromptStatus.OK Then
                    '
                    '   Save the State
                    '
                    RegPutValue("C3DTools",
                                "PntDrwWrp",
                                "ConMth",
                                Pkr.StringResult.ToString)
                    '
                    '   Call Convex Hull
                    '
                    Dim Tkr As DateTime = Now
                    EchoString(ActEdt, "DS> Processing Selected Points ... ", False)
                    DoEvents()
                    ' The hull is computed from the point locations alone, so points that share a
                    ' location add nothing to the outline.
                    Dim Lcs As List(Of Autodesk.AutoCAD.Geometry.Point3d) = PointList.Locations(PntLst)
                    ' Trn starts empty, so when neither keyword matches it stays empty and the
                    ' count check below skips the polyline.
                    Dim Trn As New List(Of Autodesk.AutoCAD.Geometry.Point3d)
                    If Pkr.StringResult = "Graham" Then
                        Trn = SupExtPoint3d.HullGraham(Lcs)
                    ElseIf Pkr.StringResult = "Jarvis" Then
                        Trn = SupExtPoint3d.HullJarvis(Lcs)
                    End If
                    ' At least two hull vertices are needed to build a polyline; with fewer,
                    ' nothing is drawn and only the timing is echoed.
                    If Trn.Count >= 2 Then
                        ' The final True closes the polyline, joining the last hull vertex back to
                        ' the first.
                        Using Pl As New Polyline3d(Poly3dType.SimplePoly, Trn.ToCollection, True)
                            Pl.SetDatabaseDefaults()
                            ModSpc.AppendEntity(Pl)
                            ' The new entity is registered with the transaction after it is
                            ' appended to model space, so the Commit below makes it permanent. The
                            ' Using block then disposes only the managed wrapper.
                            Tr.AddNewlyCreatedDBObject(Pl, True)
                        End Using
                    End If
                    EchoString(ActEdt, "DS> Processing Selected Points ... " & Now.Subtract(Tkr).TotalSeconds.ToString("0.000 Seconds"))
                    DoEvents()
                End If
            End If
            '
            '   Commit Maintain Data
            '
            Tr.Commit()
        End Using


    End Sub

    ''' <summary>
    ''' Each method moves points in plan only, copying each point's own elevation into the new
    ''' location. Moved points are collected in Ptr and applied together by Points.Relocate.
    ''' </summary>
    Public Sub Snap()
        '
        '   Set the Command Help
        '
        SetCommandHelp(ActEdt,
                       "")
        '
        '   Open a Transaction
        '
        Const REGNAM As String = "PntEdtSnp"
        Using Tr As Transaction = ActDbs.TransactionManager.StartTransaction
            '
            '   Select the Points to Snap
            '
            EchoString(ActEdt, "DS> Select Points to Process ...")
            ' The points returned here are updated in place through their Location, and Relocate
            ' later receives those same objects.
            Dim Pids As List(Of SurveyPoint) = Points.SelectPoints("")
            '
            '   Verify the Ids List
            '
            If Pids.Count > 0 Then
                EchoString(ActEdt, "DS> Total of (" & Pids.Count.ToString & ") Points Selected.")
                '
                '   Set the Points Options
                '
                Dim Ptr As New List(Of SurveyPoint)
                Dim Pko As New PromptKeywordOptions(vbCrLf & "DS> Method ")
                With Pko
                    .Keywords.Add("Line")
                    .Keywords.Add("Osnap")
                    .Keywords.Add("Samples")
                    ' The stored snapping method defaults to "Line" on first use.
                    .Keywords.Default = RegGetValue("C3DTools",
                                                    REGNAM,
                                                    "SnpMth",
                                                    "Line")
                End With
                Dim Pkr As PromptResult = ActEdt.GetKeywords(Pko)
                If Pkr.Status = PromptStatus.OK Then
                    '
                    '   Save the State
                    '
                    RegPutValue("C3DTools",
                                REGNAM,
                                "SnpMth",
                                Pkr.StringResult.ToString)
                    '
                    '   Select the Snapping Method
                    '
                    Select Case Pkr.StringResult
                        Case "Line"
                            Dim Peo As New PromptEntityOptions(vbLf & "DS> Select Linear Object: ")
                            Peo.SetRejectMessage(vbLf & "DS> Selection Error !")
                            Dim Res As PromptEntityResult = ActEdt.GetEntity(Peo)
                            If Res.Status = PromptStatus.OK Then
                                ' A picked object that is not a Curve fails the TryCast, so only
                                ' the error is echoed and no point is moved.
                                Dim Ent As Entity = TryCast(Res.ObjectId.GetObject(OpenMode.ForRead), Entity)
                                Dim Cur As Autodesk.AutoCAD.DatabaseServices.Curve = TryCast(Ent, Autodesk.AutoCAD.DatabaseServices.Curve)
                                If Cur Is Nothing Then
                                    EchoString(ActEdt, "DS> Linear Object > Curve Error !!!")
                                Else
                                    For Each Pnt As SurveyPoint In Pids
                                        ' True extends the curve, so points beyond its ends are
                                        ' projected onto its extension rather than onto its
                                        ' endpoints.
                                        Dim Res3 As Autodesk.AutoCAD.Geometry.Point3d =
                                            Cur.GetClosestPointTo(Pnt.Location,
                                                                  True)
                                        ' Only X and Y come from the curve; the Z value is
                                        ' replaced with the point's elevation, so the point is
                                        ' moved sideways without a change in height.
                                        Pnt.Location = New Autodesk.AutoCAD.Geometry.Point3d(Res3.X,
                                                                                             Res3.Y,
                                                                                             Pnt.Elevation)
                                        Ptr.Add(Pnt)
                                    Next
                                End If
                            End If

                        Case "Osnap"
                            For Each Pnt As SurveyPoint In Pids
                                ' Each point's own location is passed to GetOsnap, and the point
                                ' moves only when the returned location passes
                                ' SupExtPoint3d.IsValid; points that fail the check are left out
                                ' of Ptr.
                                Dim Res1 As Autodesk.AutoCAD.Geometry.Point3d =
                                    GetOsnap(ActEdt,
                                             Pnt.Location,
                                             "",
                                             True)
                                If SupExtPoint3d.IsValid(Res1) Then
                                    Pnt.Location = New Autodesk.AutoCAD.Geometry.Point3d(
                                        Res1.X,
                                        Res1.Y,
                                        Pnt.Elevation)
                                    Ptr.Add(Pnt)
                                End If
                            Next

                        ' Moves points onto the straight line between the first and last vertices
                        ' of each sample line of an alignment's chosen sample line series.
                        Case "Samples"
                            '
                            '   Get the Alignment
                            '
                            Dim Ali As Alignments.AlignInfo = Alignments.SelectAlignment
                            ' Selection of a series and everything after it depend on a valid
                            ' alignment id.
                            If Ali.HorOid.IsValid Then
                                Dim Ser As String = ComSections.ChooseSeriesName(Ali.HorOid)
                                If Ser.IsValid Then
                                    '
                                    '   Get the Distance Point Tolerance
                                    '
                                    Dim Pdo As New PromptDistanceOptions(vbCrLf & "DS> Distance Tolerance:")
                                    Pdo.DefaultValue = RegGetValue("C3DTools",
                                                                   REGNAM,
                                                                   "DisTol",
                                                                   1.0)
                                    Dim Pdr As PromptDoubleResult = ActEdt.GetDistance(Pdo)
                                    If Pdr.Status = PromptStatus.OK Then
                                        RegPutValue("C3DTools",
                                                    REGNAM,
                                                    "DisTol",
                                                    Pdr.Value)

                                        ' Sample ObjectIds are keyed by a double, and the
                                        ' dictionary's order decides the order in which sample
                                        ' lines are tried.
                                        Dim SmpOids As Dictionary(Of Double, ObjectId) = ComSections.GetSampleIds(Ali.HorOid,
                                                                                                                  Ser,
                                                                                                                  False)
                                        If SmpOids.Count > 0 Then
                                            For Each Smp As KeyValuePair(Of Double, ObjectId) In SmpOids
                                                Dim Lcs As List(Of Point3d) = ComSections.GetSamplePoints(Smp.Value, False)
                                                ' Only the first and last sample vertices are used,
                                                ' so a bent sample line is treated as a straight
                                                ' chord between its ends.
                                                Dim Lsg As New Autodesk.AutoCAD.Geometry.LineSegment2d(
                                                    Lcs.First.To2D,
                                                    Lcs.Last.To2D)
                                                Using Lsg
                                                    For Each Pnt As SurveyPoint In Pids
                                                        ' The nearest point is searched on the segment in
                                                        ' plan, and it is clamped to the segment's ends.
                                                        Using Por As Autodesk.AutoCAD.Geometry.PointOnCurve2d = Lsg.GetClosestPointTo(Pnt.Location.To2D)
                                                            ' A point within tolerance of several sample lines
                                                            ' is moved by each in turn, measured each time from
                                                            ' its already moved location, and it is added to Ptr
                                                            ' once for every move.
                                                            If SupExtMath.Distance(Pnt.Location, Por.Point.To3D, False) <= Pdr.Value Then
                                                                Pnt.Location = New Autodesk.AutoCAD.Geometry.Point3d(
                                                                Por.Point.X,
                                                                Por.Point.Y,
                                                                Pnt.Elevation)
                                                                Ptr.Add(Pnt)
                                                            End If
                                                        End Using
                                                    Next
                                                End Using
                                            Next
                                        Else
                                            ' This message appears only when the series has no
                                            ' sample lines; an invalid alignment or series leaves
                                            ' no message.
                                            EchoString(ActEdt, "DS> No Sample Objects Found !!!")
                                        End If
                                    End If
                                End If
                            End If
                    End Select
                    '
                    '   Try Relocate the Points
                    '
                    If Not Points.Relocate(Ptr) Then
                        ' Relocate runs for every accepted method, even when Ptr is empty. A False
                        ' result only produces this warning, and the transaction is still
                        ' committed.
                        EchoString(ActEdt, "DS> One or more points were not moved !!!")
                    End If
                End If
            End If
            '
            '   Commit Changes
            '
            Tr.Commit()
        End Using

    End Sub

End Module
