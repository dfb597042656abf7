' Creates and edits Civil 3D COGO points from interactive prompts. It places offset points left
' and right of stations along a picked line, places points at distances along a line with
' interpolated elevations, and places a single point at a percent grade. It also renumbers point
' sets and sets point rotation from nearby geometry. The creation commands share one path: two
' picks through Points.SelectPoint give a begin and an end location, new SurveyPoint objects
' numbered "<Auto>" are gathered in a list, and the whole list goes to Points.Add once inside a
' transaction. When Points.Add returns a shorter list than it was given, the command reports a
' creation error. Several prompts read their defaults from C3DTools registry values and write the
' user's answer back, so the last answer is offered again next time.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices

Partial Public Module PntCmdUtils

    ''' <summary>
    ''' Repeats a station-and-offset cycle until the horizontal distance prompt gets no number. Each
    ''' station can yield zero, one or two points, and every one of them takes the station's
    ''' elevation.
    ''' </summary>
    Public Sub Offset()

        Dim edt As Editor = SupExtEditor.ActEdt
        SupExtEditor.SetCommandHelp(edt, "")

        ' Commit runs on every path, including cancelled picks. The new points are written only
        ' after the loop ends, inside this transaction.
        Using ts As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            Dim S As Points.PickPoint = Points.SelectPoint("DS> Begin Point:", Nothing)
            If S.ValPik = True Then

                ' The begin location is passed to the second pick. If either pick is not valid,
                ' the command ends without prompting further.
                Dim E As Points.PickPoint = Points.SelectPoint("DS> Ending Point:", S.PntLoc)
                If E.ValPik = True Then

                    ' Direction and distances are computed once per command. Every station below
                    ' is measured from the begin point along this azimuth.
                    Dim az_ As Double = SupExtMath.Azimuth(S.PntLoc, E.PntLoc)
                    Dim hz_ As Double = SupExtMath.Distance(S.PntLoc, E.PntLoc, True)
                    Dim hf_ As Double = SupExtMath.Distance(S.PntLoc, E.PntLoc, False)
                    ' Elevation difference, end minus begin. In this command it is only echoed,
                    ' because offset points use the station elevation.
                    Dim vt_ As Double = E.PntLoc.Z - S.PntLoc.Z

                    ' Echo shows both point names, then S (the distance computed with the True
                    ' flag), H (computed with the False flag) and V, each with three decimals.
                    SupExtEditor.EchoString(edt, "(" & S.PntNam & ">" & E.PntNam & ")  S:" & hz_.ToString("0.000") & "  H:" & hf_.ToString("0.000") & "  V:" & vt_.ToString("0.000"), True)

                    Dim plst_ As New List(Of SurveyPoint)
                    Dim done_ As Boolean = False
                    SupExtEditor.DrawClear(edt)
                    ' Each pass handles one station. plst_ keeps growing across passes and is
                    ' written only once the loop exits.
                    Do While done_ = False

                        Dim hzPdo As PromptDistanceOptions = New PromptDistanceOptions(vbCrLf & "DS> Horizontal Distance:")
                        ' AllowNone lets Enter return a non-OK status, which is the normal way out
                        ' of the loop.
                        hzPdo.AllowNone = True
                        hzPdo.UseBasePoint = True
                        hzPdo.BasePoint = S.PntLoc

                        Dim Pdr As PromptDoubleResult = edt.GetDistance(hzPdo)
                        If Pdr.Status = PromptStatus.OK Then

                            ' Station point: for a typed 30, mP lies 30 units from the begin point
                            ' in the begin-to-end direction. Its Z comes from PntPolar and is
                            ' reused for both offsets.
                            Dim mP As Point3d = SupExtMath.PntPolar(S.PntLoc, az_, Pdr.Value, Double.MinValue)
                            ' Temporary graphics with color -1. Each GrDraw, GrMarker and GrArrow
                            ' call in a pass is issued twice with identical arguments, so a change
                            ' to one call must be matched in its partner.
                            SupExtEditor.GrDraw(S.PntLoc, mP, -1, False)

                            ' pAz points from the station back to the begin point, so pAz + 90 and
                            ' pAz + 270 are the two perpendiculars used for the left and right
                            ' offsets.
                            Dim pAz As Double = SupExtMath.Azimuth(mP, S.PntLoc)
                            SupExtEditor.GrMarker(mP, -1)
                            SupExtEditor.GrArrow(mP, pAz + 90, -1)

                            Dim LftdPdo As PromptDistanceOptions = New PromptDistanceOptions(vbCrLf & "DS> Left Offset:")
                            LftdPdo.AllowNone = True
                            LftdPdo.UseBasePoint = True
                            ' Basing the offset prompt at the station lets the distance also be
                            ' picked on screen from mP.
                            LftdPdo.BasePoint = mP

                            Dim lPdr As PromptDoubleResult = edt.GetDistance(LftdPdo)
                            ' Enter or cancel here skips the left point, but the right offset
                            ' prompt still follows.
                            If lPdr.Status = PromptStatus.OK Then

                                ' Left point at pAz + 90 from the station and the typed distance.
                                ' For example, a back azimuth of 45 gives a direction of 135.
                                Dim lP As Point3d = SupExtMath.PntPolar(mP, pAz + 90, lPdr.Value, Double.MinValue)
                                Dim lSP As New SurveyPoint
                                ' "<Auto>" is the number handed to Points.Add. Elevation is the
                                ' station's Z, not interpolated along the offset.
                                lSP.Point = "<Auto>"
                                lSP.Northing = lP.Y
                                lSP.Easting = lP.X
                                lSP.Elevation = mP.Z
                                lSP.RawDescription = ""
                                ' Dots of size 10 mark accepted offsets and remain until DrawClear
                                ' after the loop.
                                SupExtEditor.DrawDot(edt, lSP.Location, 10)
                                plst_.Add(lSP)

                            End If

                            ' Second issue of the left marker and arrow, pairing the earlier
                            ' calls, then the right-hand marker and arrow at pAz + 270.
                            SupExtEditor.GrMarker(mP, -1)
                            SupExtEditor.GrArrow(mP, pAz + 90, -1)
                            SupExtEditor.GrMarker(mP, -1)
                            SupExtEditor.GrArrow(mP, pAz + 270, -1)

                            Dim rtdPdo As PromptDistanceOptions = New PromptDistanceOptions(vbCrLf & "DS> Right Offset:")
                            rtdPdo.AllowNone = True
                            rtdPdo.UseBasePoint = True
                            rtdPdo.BasePoint = mP

                            Dim rPdr As PromptDoubleResult = edt.GetDistance(rtdPdo)
                            If rPdr.Status = PromptStatus.OK Then

                                ' Right point mirrors the left one on the other perpendicular.
                                Dim rP As Point3d = SupExtMath.PntPolar(mP, pAz + 270, rPdr.Value, Double.MinValue)
                                Dim rSP As New SurveyPoint
                                rSP.Point = "<Auto>"
                                rSP.Northing = rP.Y
                                rSP.Easting = rP.X
                                rSP.Elevation = mP.Z
                                rSP.RawDescription = ""
                                SupExtEditor.DrawDot(edt, rSP.Location, 10)
                                plst_.Add(rSP)

                            End If

                            ' These three calls pair the right-hand marker, the arrow and the
                            ' station line issued earlier in this pass.
                            SupExtEditor.GrMarker(mP, -1)
                            SupExtEditor.GrArrow(mP, pAz + 270, -1)
                            SupExtEditor.GrDraw(S.PntLoc, mP, -1, False)

                        Else

                            ' A non-OK horizontal distance (Enter, Esc or invalid input) ends
                            ' station entry.
                            done_ = True

                        End If

                    Loop
                    ' Clears dots and markers before the points are written.
                    SupExtEditor.DrawClear(edt)

                    Dim nPr As Integer
                    ' Points.Add gets the whole batch, which is an empty list when no offset was
                    ' entered. The returned list holds the points actually created.
                    Dim nPnts As List(Of SurveyPoint) = Points.Add(plst_, True, "")
                    nPr = nPnts.Count
                    ' Fewer points created than requested gives one combined message. Which points
                    ' failed is not reported.
                    If nPr < plst_.Count Then
                        SupExtEditor.EchoString(edt, "DS> Error Creating One or More Points !!!", True)
                    End If

                End If
            End If

            ts.Commit()
        End Using

    End Sub
    ''' <summary>
    ''' Places points at typed distances along the begin-to-end line. Each gets an elevation
    ''' interpolated from the two picks and a description naming both picks and the distance.
    ''' </summary>
    Public Sub OnLine()

        SupExtEditor.DrawClear(SupExtEditor.ActEdt)
        Dim edt As Editor = SupExtEditor.ActEdt
        SupExtEditor.SetCommandHelp(edt, "")

        Using ts As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            Dim S As Points.PickPoint = Points.SelectPoint("DS> Begin Point:", Nothing)
            If S.ValPik = True Then

                Dim E As Points.PickPoint = Points.SelectPoint("DS> Ending Point:", S.PntLoc)
                If E.ValPik = True Then

                    Dim az_ As Double = SupExtMath.Azimuth(S.PntLoc, E.PntLoc)
                    Dim hz_ As Double = SupExtMath.Distance(S.PntLoc, E.PntLoc, True)
                    Dim hf_ As Double = SupExtMath.Distance(S.PntLoc, E.PntLoc, False)
                    Dim vt_ As Double = E.PntLoc.Z - S.PntLoc.Z

                    SupExtEditor.EchoString(edt, "(" & S.PntNam & ">" & E.PntNam & ")  S:" & hz_.ToString("0.000") & "  H:" & hf_.ToString("0.000") & "  V:" & vt_.ToString("0.000"), True)

                    ' The reference line, the triangle at the begin and the arrow at the end stay
                    ' on screen while distances are entered. They are cleared only after the
                    ' transaction.
                    SupExtEditor.DrawLine(SupExtEditor.ActEdt, S.PntLoc, E.PntLoc, 7)
                    SupExtEditor.DrawTriangle(edt, S.PntLoc, 8)
                    SupExtEditor.DrawArrow(edt, E.PntLoc, az_, 8)

                    Dim plst_ As New List(Of SurveyPoint)
                    Dim done_ As Boolean = False
                    Do While done_ = False

                        Dim hzPdo As PromptDistanceOptions = New PromptDistanceOptions(vbCrLf & "DS> Horizontal Distance:")
                        hzPdo.AllowNone = True
                        hzPdo.UseBasePoint = True
                        ' Base point is flattened to Z 0, so a distance picked on screen is
                        ' measured in plan from the begin point.
                        hzPdo.BasePoint = New Point3d(S.PntLoc.X, S.PntLoc.Y, 0)

                        Dim Pdr As PromptDoubleResult = edt.GetDistance(hzPdo)
                        If Pdr.Status = PromptStatus.OK Then

                            ' P lies the typed distance from the begin point along the
                            ' begin-to-end azimuth.
                            Dim P As Point3d = SupExtMath.PntPolar(S.PntLoc, az_, Pdr.Value, Double.MinValue)

                            Dim SP As New SurveyPoint
                            SP.Point = "<Auto>"
                            SP.Northing = P.Y
                            SP.Easting = P.X
                            ' Elevation adds the rise prorated over the distance computed with the
                            ' False flag. With vt_ 2.0, hf_ 50.0 and a typed 25, the point gets
                            ' P.Z + 1.0. Distances past the end point extend the same grade.
                            SP.Elevation = P.Z + vt_ * (Pdr.Value / hf_)
                            SP.RawDescription = S.PntNam & ":" & E.PntNam & "@" & Pdr.Value.ToString("0.00")

                            SupExtEditor.DrawDot(edt, SP.Location, 8)
                            ' UpdateScreen shows each dot at once, before the next prompt.
                            edt.UpdateScreen()

                            plst_.Add(SP)

                        Else

                            done_ = True

                        End If

                    Loop

                    Dim nPr As Integer
                    ' Same batch write and count check as the offset command. All points from the
                    ' session are written together after the loop.
                    Dim nPnts As List(Of SurveyPoint) = Points.Add(plst_, True, "")
                    nPr = nPnts.Count
                    If nPr < plst_.Count Then
                        SupExtEditor.EchoString(edt, "DS> Error Creating One or More Points !!!", True)
                    End If

                End If
            End If

            ts.Commit()
        End Using

        SupExtEditor.DrawClear(SupExtEditor.ActEdt)

    End Sub
    ''' <summary>
    ''' Creates one point at the end pick's plan position, with an elevation that follows a percent
    ''' grade from the begin pick.
    ''' </summary>
    Public Sub OnSlope()

        Dim edt As Editor = SupExtEditor.ActEdt
        SupExtEditor.SetCommandHelp(edt, "")

        Using ts As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            Dim S As Points.PickPoint = Points.SelectPoint("DS> Begin Point:", Nothing)
            If S.ValPik = True Then

                Dim E As Points.PickPoint = Points.SelectPoint("DS> Ending Point:", S.PntLoc)
                If E.ValPik = True Then

                    ' The line, the midpoint arrow and the end dot show the direction the grade
                    ' runs from. All are cleared after the transaction.
                    SupExtEditor.DrawLine(edt, S.PntLoc, E.PntLoc, 4)
                    SupExtEditor.DrawArrow(edt, SupExtPoint3d.HalfWayTo(S.PntLoc, E.PntLoc), SupExtMath.Azimuth(S.PntLoc, E.PntLoc), 7)
                    SupExtEditor.DrawDot(edt, E.PntLoc, 5)

                    Dim Pdo As PromptDoubleOptions = New PromptDoubleOptions(vbCrLf & "DS> Percent Slope:")
                    ' Zero is refused. The default comes from the PerSlp registry value and falls
                    ' back to 10.0 when none is stored.
                    Pdo.AllowZero = False
                    Pdo.DefaultValue = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "AppGenSet", "PerSlp", 10.0)
                    Pdo.UseDefaultValue = True
                    Dim Pdr As PromptDoubleResult = edt.GetDouble(Pdo)
                    If Pdr.Status = PromptStatus.OK Then

                        ' The slope is saved only after an OK answer, so a cancelled prompt leaves
                        ' the previous default in place.
                        DotNetSupp.GenRegistry.RegPutValue("C3DTools", "AppGenSet", "PerSlp", Pdr.Value)

                        ' Grade is applied as a percent over the distance computed with the False
                        ' flag. Begin Z 100.0, length 40.0 and 5 give 100.0 + 40.0 × 0.05 = 102.0,
                        ' and the sign of the entry carries into the rise.
                        Dim Lngth As Double = SupExtMath.Distance(S.PntLoc, E.PntLoc, False)
                        Dim SP As New SurveyPoint
                        SP.Point = "<Auto>"
                        ' Plan position is copied from the end pick; only the elevation is
                        ' replaced below.
                        SP.Location = E.PntLoc
                        SupExtPoint3d.SetElevAbsolute(SP.Location, S.PntLoc.Z + Lngth * (Pdr.Value / 100))
                        ' A one-element list lets the same Points.Add call and count check serve a
                        ' single point.
                        Dim spL As New List(Of SurveyPoint)(New SurveyPoint() {SP})
                        Dim nPr As Integer
                        Dim nPnts As List(Of SurveyPoint) = Points.Add(spL, True, "")
                        nPr = nPnts.Count
                        If nPr < spL.Count Then
                            SupExtEditor.EchoString(edt, "DS> Error Creating One or More Points !!!", True)
                        End If

                    End If

                End If
            End If

            ts.Commit()
        End Using

        SupExtEditor.DrawClear(SupExtEditor.ActEdt)

    End Sub

    ''' <summary>
    ''' Renumbers COGO points in two stages. The four options only build a map from point id to
    ''' target number. That map is then applied through the collection, with every changed point
    ''' first moved above the current highest number.
    ''' </summary>
    Public Sub Renumber()

        Dim edt As Editor = SupExtEditor.ActEdt
        SupExtEditor.SetCommandHelp(edt, "")

        ' cPts is enumerated for the All option and for the maximum search, and is also used for
        ' SetPointNumber, SetPointName and Contains.
        Dim cPts As CogoPointCollection = CivilApplication.ActiveDocument.CogoPoints

        Dim pKO As PromptKeywordOptions _
            = New PromptKeywordOptions(vbCrLf & "DS> Renumber Option ")
        pKO.Keywords.Add("All")
        pKO.Keywords.Add("Database")
        pKO.Keywords.Add("Increment")
        pKO.Keywords.Add("Sequential")
        ' All is the default keyword. The result is uppercased before the case test below.
        pKO.Keywords.Default = "All"

        Dim pKR As PromptResult = edt.GetKeywords(pKO)
        If pKR.Status = PromptStatus.OK Then

            Dim nPtD As New Dictionary(Of ObjectId, UInteger)

            Using ts As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                Select Case pKR.StringResult.ToUpper

                    Case "ALL", "DATABASE"

                        Dim pIO As PromptIntegerOptions _
                            = New PromptIntegerOptions(vbCrLf & "DS> Starting Number: ")
                        ' The starting number must be positive, and Enter takes the default of 1.
                        pIO.AllowZero = False
                        pIO.AllowNegative = False
                        pIO.DefaultValue = 1
                        pIO.UseDefaultValue = True

                        Dim pIR As PromptIntegerResult = edt.GetInteger(pIO)
                        If pIR.Status = PromptStatus.OK Then

                            Dim nPnt As Integer = pIR.Value

                            If pKR.StringResult.ToUpper = "ALL" Then
                                ' All: points get consecutive numbers in the collection's
                                ' enumeration order. For example, start 100 over three points
                                ' gives 100, 101 and 102.
                                For Each pntId As ObjectId In cPts
                                    nPtD.Add(pntId, nPnt)
                                    nPnt += 1
                                Next
                            ElseIf pKR.StringResult.ToUpper = "DATABASE" Then

                                Dim filList(0) As TypedValue
                                filList.SetValue(New TypedValue(DxfCode.Start, "AECC_COGO_POINT"), 0)

                                ' Database: every COGO point entity is selected by its DXF start
                                ' name. The id list is reversed before numbering, so the last id
                                ' the selection returned gets the starting number.
                                Dim selRes As PromptSelectionResult = edt.SelectAll(New SelectionFilter(filList))
                                ' When nothing matches, no targets are added and the rename stage
                                ' is skipped.
                                If selRes.Value IsNot Nothing Then
                                    Dim selPntIds As New List(Of ObjectId)
                                    For Each pntId As ObjectId In selRes.Value.GetObjectIds
                                        selPntIds.Add(pntId)
                                    Next
                                    selPntIds.Reverse()

                                    For Each pntId As ObjectId In selPntIds
                                        nPtD.Add(pntId, nPnt)
                                        nPnt += 1
                                    Next
                                End If

                            End If

                        End If

                    Case "INCREMENT"

                        edt.WriteMessage(vbLf & "DS> Select AeccCogo Points ...")

                        Dim filList(0) As TypedValue
                        filList.SetValue(New TypedValue(DxfCode.Start, "AECC_COGO_POINT"), 0)

                        ' Increment and Sequential work on a user selection, filtered to the same
                        ' entity type.
                        Dim selRes As PromptSelectionResult = edt.GetSelection(New SelectionFilter(filList))
                        If selRes.Status = PromptStatus.OK Then

                            Dim selIDs As ObjectIdCollection = New ObjectIdCollection(selRes.Value.GetObjectIds)

                            Dim pIO As PromptIntegerOptions _
                                = New PromptIntegerOptions(vbCrLf & "DS> Amount to add (- to subtract): ")
                            pIO.AllowZero = False
                            ' Negative amounts subtract. Zero is refused both by the prompt and by
                            ' the check below.
                            pIO.AllowNegative = True

                            Dim pIR As PromptIntegerResult = edt.GetInteger(pIO)
                            If pIR.Status = PromptStatus.OK Then

                                Dim intv As Integer = pIR.Value

                                If intv <> 0 Then

                                    For Each selId As ObjectId In selIDs

                                        Dim pcp As CogoPoint = selId.GetObject(OpenMode.ForRead)

                                        ' Target example: point 12 with amount -5 becomes 7. A
                                        ' result of zero or less is reported, and that point is
                                        ' left out of the map.
                                        Dim i As Integer = pcp.PointNumber + intv

                                        If i > 0 Then
                                            nPtD.Add(selId, i)
                                        Else
                                            SupExtEditor.EchoString(edt, "DS> Cannot Renumber (" & pcp.PointNumber & ") To (" & i & ")", True)
                                        End If

                                    Next

                                End If

                            End If

                        End If

                    Case "SEQUENTIAL"

                        edt.WriteMessage(vbLf & "DS> Select AeccCogo Points ...")

                        Dim filList(0) As TypedValue
                        filList.SetValue(New TypedValue(DxfCode.Start, "AECC_COGO_POINT"), 0)

                        Dim selRes As PromptSelectionResult = edt.GetSelection(New SelectionFilter(filList))
                        If selRes.Status = PromptStatus.OK Then

                            Dim selIDs As ObjectIdCollection = New ObjectIdCollection(selRes.Value.GetObjectIds)

                            Dim pIO As PromptIntegerOptions _
                                = New PromptIntegerOptions(vbCrLf & "DS> Starting Number: ")
                            pIO.AllowZero = False
                            pIO.AllowNegative = False
                            pIO.DefaultValue = 1
                            pIO.UseDefaultValue = True

                            Dim pIR As PromptIntegerResult = edt.GetInteger(pIO)
                            If pIR.Status = PromptStatus.OK Then

                                Dim nPnt As Integer = pIR.Value

                                ' Sequential numbering follows the order of the selection set,
                                ' starting at the typed number.
                                For Each selId As ObjectId In selIDs

                                    nPtD.Add(selId, nPnt)
                                    nPnt += 1

                                Next

                            End If

                        End If

                End Select

                ' Past here, nothing runs unless at least one target was collected. The
                ' transaction is still committed and the drawing regenerated either way.
                If nPtD.Count > 0 Then

                    Dim pKO2 As PromptKeywordOptions _
                        = New PromptKeywordOptions(vbCrLf & "DS> Display Changes ")
                    pKO2.Keywords.Add("Yes")
                    pKO2.Keywords.Add("No")
                    ' The Yes/No default for listing renames is read from, and saved back to, the
                    ' RenDis registry value.
                    pKO2.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "PntMulCmd", "RenDis", "No")

                    Dim pKR2 As PromptResult = edt.GetKeywords(pKO2)
                    If pKR2.Status = PromptStatus.OK Then

                        DotNetSupp.GenRegistry.RegPutValue("C3DTools", "PntMulCmd", "RenDis", pKR2.StringResult)

                        ' ecc only controls the per-point success messages; refusals are echoed
                        ' regardless.
                        Dim ecc As Boolean = IIf(pKR2.StringResult = "Yes", True, False)

                        ' Highest point number currently in use across all points, not only the
                        ' selected ones.
                        Dim maxNum As Integer = 0
                        For Each pntId As ObjectId In cPts
                            Dim pcp As CogoPoint = pntId.GetObject(OpenMode.ForRead)
                            maxNum = Math.Max(maxNum, pcp.PointNumber)
                        Next
                        ' Temporary numbers start one above that maximum, so they cannot match any
                        ' existing number.
                        Dim nextNum As UInteger = maxNum + 1

                        ' nPtM keeps old and new numbers only for points whose number actually
                        ' changes. Points already at their target are skipped entirely.
                        Dim nPtM As New Dictionary(Of ObjectId, Tuple(Of UInteger, UInteger))
                        For Each pntIdNum As KeyValuePair(Of ObjectId, UInteger) In nPtD

                            Dim pntId As ObjectId = pntIdNum.Key
                            Dim pcp As CogoPoint = pntId.GetObject(OpenMode.ForRead)

                            Dim ptNum As UInteger = pcp.PointNumber
                            Dim newNum As UInteger = pntIdNum.Value
                            If ptNum <> newNum Then
                                nPtM.Add(pntIdNum.Key, Tuple.Create(Of UInteger, UInteger)(ptNum, newNum))
                            End If

                        Next
                        nPtD.Clear()

                        ' First pass moves each changing point onto a fresh temporary number,
                        ' freeing all of their old numbers. Without it, shifting 1, 2 and 3 by +1
                        ' would find 2 and 3 still taken.
                        For Each pntIdNum As KeyValuePair(Of ObjectId, Tuple(Of UInteger, UInteger)) In nPtM
                            Dim pntId As ObjectId = pntIdNum.Key
                            cPts.SetPointNumber(pntId, nextNum)
                            nextNum += 1
                        Next

                        ' Second pass: with 1, 2 and 3 parked at 4, 5 and 6, point 1 gets 2, point
                        ' 2 gets 3, and point 3 gets 4 because point 1 has already left it. A
                        ' target held by a point outside the map is refused, and that point keeps
                        ' its temporary number.
                        For Each pntIdNum As KeyValuePair(Of ObjectId, Tuple(Of UInteger, UInteger)) In nPtM
                            Dim oldNum As UInteger = pntIdNum.Value.Item1
                            Dim newNum As UInteger = pntIdNum.Value.Item2
                            If Not cPts.Contains(newNum) Then
                                cPts.SetPointNumber(pntIdNum.Key, newNum)
                                ' The point name is set to the same number as text.
                                cPts.SetPointName(pntIdNum.Key, newNum.ToString)
                                If ecc = True Then
                                    SupExtEditor.EchoString(edt, "DS> Point (" & oldNum & ") Renamed To (" & newNum & ")", True)
                                End If
                            Else
                                SupExtEditor.EchoString(edt, "DS> Cannot Renumber (" & oldNum & ") To (" & newNum & ")", True)
                            End If
                        Next

                    End If

                End If
                ts.Commit()
            End Using
            ' Regen runs after the commit, so the display reflects the committed numbers.
            edt.Regen()

        End If

    End Sub
    ''' <summary>
    ''' Sets each selected point's rotation from the direction of nearby geometry plus a relative
    ''' angle. Rotation is only changed when the snap prompt is answered Yes.
    ''' </summary>
    Public Sub Rotate()

        Dim edt As Editor = SupExtEditor.ActEdt
        SupExtEditor.SetCommandHelp(edt, "")
        ' Here ecc is the registry section name for this command's saved answers.
        Dim ecc As String = "PntEdtRot"

        Using ts As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            SupExtEditor.EchoString(edt, "DS> Select Points ...", True)
            Dim sL As List(Of SurveyPoint) = Points.SelectPoints("")
            If sL.Count > 0 Then

                Dim pKO As PromptKeywordOptions _
                    = New PromptKeywordOptions(vbCrLf & "DS> Snap Rotate To Geometry:")
                pKO.Keywords.Add("Yes")
                pKO.Keywords.Add("No")
                pKO.AllowNone = True
                ' The default comes from the SnpGeo registry value and falls back to No.
                pKO.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ecc, "SnpGeo", "No")

                Dim pKR As PromptResult = edt.GetKeywords(pKO)
                If pKR.Status = PromptStatus.OK Then

                    Dim pDO As PromptDoubleOptions _
                        = New PromptDoubleOptions(vbCrLf & "DS> Relative Rotation Angle:")
                    ' The relative angle is in degrees, because it is added to the AngleMath
                    ' result before the conversion to radians.
                    pDO.DefaultValue = 0.0

                    Dim pDR As PromptDoubleResult = edt.GetDouble(pDO)
                    If pDR.Status = PromptStatus.OK Then

                        ' The snap answer is saved only once the angle prompt is accepted.
                        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ecc, "SnpGeo", pKR.StringResult)

                        For Each sP As SurveyPoint In sL
                            ' Each point's entity is opened for write inside the transaction,
                            ' whichever answer was given.
                            Dim ent As Entity = sP.ObjectId.GetObject(OpenMode.ForWrite)
                            If pKR.StringResult = "Yes" Then
                                ' A nearest snap from the point's location finds a spot on nearby
                                ' geometry. An endpoint snap from that spot gives a second one,
                                ' and the angle between the two is taken as the geometry
                                ' direction.
                                Dim s1 As Point3d = edt.Snap("_NEA", sP.Location)
                                Dim s2 As Point3d = edt.Snap("_END", s1)
                                Dim xA As Double = SupExtMath.AngleMath(s1, s2)
                                ' Example: geometry at 30 with a relative angle of 90 gives a
                                ' rotation of 120 degrees, which is passed to SetRotation in
                                ' radians.
                                xA += pDR.Value
                                Points.SetRotation(sP, DotNetSupp.GenDouble.ToRadians(xA))
                            End If
                        Next

                    End If

                End If

            End If

            ' Commit keeps the rotations set above; it runs even when the selection is empty or a
            ' prompt is cancelled.
            ts.Commit()
        End Using

    End Sub

End Module
