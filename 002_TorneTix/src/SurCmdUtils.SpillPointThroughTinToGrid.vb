' Provides three interactive surface commands, each of which runs inside its own transaction and
' commits it at the end. SpillPoint loops on a corner prompt whose keywords edit four settings
' saved in the registry. It then gathers nested closed contours around a low point, draws them as
' closed polylines in one new group, and marks projected segments that have negative slope.
' SplitSolid sorts a solid's triangles above and below an elevation into two new TIN surfaces.
' TinToGrid applies a TIN's triangles to a grid over a snapped window and writes the grid to a
' file chosen in a save dialog.
Partial Public Module SurCmdUtils

#Region "Spill Point"
    ''' <summary>
    ''' Runs a prompt loop until a rectangle is fully picked or the user cancels, then does the
    ''' contour and spill analysis for that rectangle. Keyword answers only change settings and
    ''' repeat the prompt.
    ''' </summary>
    Public Sub SpillPoint()
        Call SupExtEditor.DrawClear(SupExtEditor.ActEdt)
        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim blnDone As Boolean = False
        'variables
        Dim strID As String = "SurPndSpl"
        ' One key per run: it names the group dictionary entry near the end and is also passed to
        ' the report dialog as UseGrp, so the two match.
        Dim strDteTme As String = DotNetSupp.GenDateTime.DateTimeKey(Nothing)
        ' The settings are read under the command id with defaults 0.5, 5.0, 0 and False. The
        ' keyword branches below write them back, so changes persist to later runs.
        Dim dblConInt As Double = DotNetSupp.GenRegistry.RegGetValue("C3DTools", strID, "ConInt", 0.5) 'Hidden
        Dim dblPrjDis As Double = DotNetSupp.GenRegistry.RegGetValue("C3DTools", strID, "PrjDis", 5.0) 'Hidden
        ' A densify value of 0 means the final contour is used as is (checked before the bisectors
        ' are built).
        Dim dblDenVal As Double = DotNetSupp.GenRegistry.RegGetValue("C3DTools", strID, "DenVal", 0.0) 'Hidden
        Dim blnRepOut As Boolean = DotNetSupp.GenRegistry.RegGetValue("C3DTools", strID, "ShoRep", False) 'Hidden
        'loop
        Do Until blnDone = True
            'communicate values
            Call SupExtEditor.EchoString(SupExtEditor.ActEdt, String.Format("DS> Interval:{0}, " _
                                        & "Project:{1}, Densify:{2}, Report:{3}", _
                                        dblConInt.ToString("0.0"), _
                                        dblPrjDis.ToString("0.0"), _
                                        dblDenVal.ToString("0.0"), _
                                        blnRepOut), True)
            'get area ... show pick for reference a center point if available
            Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Define Rectangle Enclosing Potential Low Point ...", True)
            '- get first corner
            Dim pntOptBeg As New Autodesk.AutoCAD.EditorInput.PromptPointOptions(vbCrLf & "DS> First Corner:")
            ' A typed keyword returns Keyword status and is handled in the Select Case below. The
            ' loop then echoes the updated settings and asks for the first corner again.
            pntOptBeg.Keywords.Add("Densify")
            pntOptBeg.Keywords.Add("Interval")
            pntOptBeg.Keywords.Add("Project")
            pntOptBeg.Keywords.Add("Report")
            ' Pressing Enter returns None, which matches none of the three branches below, so
            ' blnDone stays False and the prompt repeats. Only a picked corner or Cancel ends the
            ' loop.
            pntOptBeg.AllowNone = True
            Dim pntResBeg As Autodesk.AutoCAD.EditorInput.PromptPointResult = SupExtEditor.ActEdt.GetPoint(pntOptBeg)
            If pntResBeg.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                '-- get second corner
                Dim ptOrBn As New Autodesk.AutoCAD.EditorInput.PromptCornerOptions(vbCrLf & "DS> Other Corner:", pntResBeg.Value)
                ' The rubber-band corner prompt is anchored at the first pick; any status other
                ' than OK skips all processing, but the command still ends.
                Dim pntResEnd As Autodesk.AutoCAD.EditorInput.PromptPointResult = SupExtEditor.ActEdt.GetCorner(ptOrBn)
                If pntResEnd.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                    '--- assign picked area
                    Dim extArea As New Autodesk.AutoCAD.DatabaseServices.Extents3d
                    ' Adding both corners to an empty Extents3d gives a proper min/max box
                    ' whatever the pick order.
                    extArea.AddPoint(pntResBeg.Value)
                    extArea.AddPoint(pntResEnd.Value)
                    '--- transaction
                    Using TsmNow As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        'get surface
                        Dim surInf As Surfaces.SurfaceInfo = Surfaces.EditorSelect()
                        ' The first element that SupExtPoint3d.HighLow returns for the surface
                        ' points inside the box becomes the depression point. It is marked with a
                        ' triangle and echoed to two decimals.
                        If surInf.ValRes = True Then
                            'get lowest surface point in picked area
                            Dim pnt3dPnd As Autodesk.AutoCAD.Geometry.Point3d = SupExtPoint3d.HighLow(Surfaces.GetPoints(surInf.SurNam, extArea))(0)
                            'mark lowest point in drawing
                            Call SupExtEditor.DrawTriangle(SupExtEditor.ActEdt, pnt3dPnd, 4)
                            Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Lowest Point (" _
                                                         & SupExtPoint3d.ToStringXYZ(pnt3dPnd, "0.00") _
                                                         & ") Shown ...", True)
                            'specify depression center if needed for odd shape surfaces in ground plane
                            Dim ptOptCen As New Autodesk.AutoCAD.EditorInput.PromptPointOptions(vbLf & "DS> Depression Center (Enter to Use Point Shown):")
                            ' Enter (None) keeps the shown point. A pick replaces it with the
                            ' picked XY at the surface elevation there. Any other status, such as
                            ' Cancel, skips the whole analysis.
                            ptOptCen.AllowNone = True
                            Dim ptResCen As Autodesk.AutoCAD.EditorInput.PromptPointResult = SupExtEditor.ActEdt.GetPoint(ptOptCen)
                            If ptResCen.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.None Or ptResCen.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                                'assign results
                                If ptResCen.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                                    'assign face elev
                                    Dim dblFacElv As Double = Surfaces.ElevAtPoint(ptResCen.Value, surInf.SurNam)
                                    ' The Z comes from the surface, not from the pick, so later
                                    ' contour levels start from real ground at that spot.
                                    pnt3dPnd = New Autodesk.AutoCAD.Geometry.Point3d(ptResCen.Value.X, ptResCen.Value.Y, dblFacElv)
                                    Call SupExtEditor.EchoString(SupExtEditor.ActEdt, vbLf & "DS> Picked Point Elevation:" & dblFacElv.ToString("0.00"), True)
                                End If
                                ' The start time is taken here so the reported processing time
                                ' covers only the contour work, not the prompts.
                                Dim dteBeg As DateTime = DateAndTime.Now
                                'get contours using primary interval up to surface high pnt
                                Dim lst3dPnts As New List(Of List(Of Autodesk.AutoCAD.Geometry.Point3d))
                                ' Rings to draw. It is seeded with a small four-point diamond 0.01
                                ' north, east, south and west of the depression point, so it is
                                ' never empty.
                                Dim lst3dPlys As New List(Of List(Of Autodesk.AutoCAD.Geometry.Point3d))
                                Dim lst3dPnt As New List(Of Autodesk.AutoCAD.Geometry.Point3d)
                                lst3dPnt.Add(SupExtPoint3d.North(pnt3dPnd, 0.01))
                                lst3dPnt.Add(SupExtPoint3d.East(pnt3dPnd, 0.01))
                                lst3dPnt.Add(SupExtPoint3d.South(pnt3dPnd, 0.01))
                                lst3dPnt.Add(SupExtPoint3d.West(pnt3dPnd, 0.01))
                                lst3dPlys.Add(lst3dPnt)
                                'set loop
                                Dim dblLowLev As Double = Double.MinValue
                                Dim extSurExt As Autodesk.AutoCAD.DatabaseServices.Extents3d = Surfaces.Extents(surInf.SurNam)
                                Dim dblMinEle As Double = extSurExt.MinPoint.Z
                                Dim dblMaxEle As Double = extSurExt.MaxPoint.Z
                                ' The coarse scan starts at the point's elevation rounded by the
                                ' interval. For example, with interval 0.5, a RoundBy result of
                                ' 101.5 and a surface top of 103.2, the loop below visits 101.5,
                                ' 102.0, 102.5 and 103.0.
                                Dim dblBegEle As Double = DotNetSupp.GenDouble.RoundBy(pnt3dPnd.Z, dblConInt)
                                'evaluate main contour interval
                                For dblEleVal As Double = dblBegEle To dblMaxEle Step dblConInt
                                    'communicate current extraction
                                    Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Primary Evaluation:" _
                                                                & dblEleVal.ToString("0.00"), False)
                                    'get contours
                                    Dim cont3dPnts As List(Of List(Of Autodesk.AutoCAD.Geometry.Point3d)) = Surfaces.Contours(surInf.SurNam, dblEleVal)
                                    If cont3dPnts.Count > 0 Then
                                        'evaluate if depression center is unencumbered by current contours
                                        For Each lst3dPnts_A As List(Of Autodesk.AutoCAD.Geometry.Point3d) In cont3dPnts
                                            Dim sucDepCen As Boolean = False
                                            'if closed and encloses point use contour as possible solution
                                            If SupExtPoint3d.IsClosed(lst3dPnts_A) = True Then
                                                If SupExtPoint3d.Encloses(lst3dPnts_A, pnt3dPnd) = True Then
                                                    lst3dPlys.Add(lst3dPnts_A)
                                                    dblLowLev = dblEleVal
                                                    sucDepCen = True
                                                End If
                                            End If
                                            'if not as expected then put in various list
                                            If sucDepCen = False Then
                                                ' Open contours and closed ones that miss the point
                                                ' land here, for the containment test against the
                                                ' final ring.
                                                lst3dPnts.Add(lst3dPnts_A)
                                            End If
                                        Next
                                    Else
                                        ' An empty level stops the scan only above the start
                                        ' level. An empty start level, as when the start rounds
                                        ' above the local ground, just moves on to the next step.
                                        If dblEleVal > dblBegEle Then Exit For
                                    End If
                                Next
                                Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Primary Evaluation Complete", True)
                                ' Holds the final rim ring from the fine scan; it stays empty if
                                ' no level in that scan finds an enclosing contour.
                                Dim lst3dConOut As New List(Of Autodesk.AutoCAD.Geometry.Point3d)
                                'evaluate secondary contour interval if any oval extension applies
                                For dblEleVal As Double = (dblLowLev + 0.01) To dblMaxEle Step 0.01
                                    ' The fine scan steps 0.01 above dblLowLev, for example
                                    ' 102.01, 102.02 and so on after a coarse result of 102.0. It
                                    ' raises dblLowLev at each level that still has an enclosing
                                    ' closed contour.
                                    Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Secondary Evaluation: " _
                                                                & dblEleVal.ToString("0.00"), False)
                                    ' The flag is set only when a level returns no contours at
                                    ' all. Levels with contours but none enclosing the point do
                                    ' not stop the scan, which otherwise runs to the surface
                                    ' maximum.
                                    Dim sucConInt As Boolean = False
                                    'get contours at secondary level
                                    Dim cont3dPnts As List(Of List(Of Autodesk.AutoCAD.Geometry.Point3d)) = Surfaces.Contours(surInf.SurNam, dblEleVal)
                                    If cont3dPnts.Count > 0 Then
                                        'get largest close boundary that encloses pnt3dPnd
                                        For Each lst3dPnts_B As List(Of Autodesk.AutoCAD.Geometry.Point3d) In cont3dPnts
                                            If SupExtPoint3d.IsClosed(lst3dPnts_B) = True Then
                                                If SupExtPoint3d.Encloses(lst3dPnts_B, pnt3dPnd) = True Then
                                                    ' A new list is built from the array, so the ring
                                                    ' kept is the last enclosing closed contour found at
                                                    ' the highest such level.
                                                    lst3dConOut = New List(Of Autodesk.AutoCAD.Geometry.Point3d)(lst3dPnts_B.ToArray)
                                                    dblLowLev = dblEleVal
                                                End If
                                            End If
                                        Next
                                    Else
                                        sucConInt = True
                                    End If
                                    '-- quit at break
                                    If sucConInt = True Then Exit For
                                Next
                                Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Secondary Evaluation Complete", True)
                                'add lstCon3d_Out
                                If lst3dConOut.Count > 0 Then
                                    ' Rejected coarse contours that are closed and lie inside the
                                    ' final ring are drawn too; the final ring itself is added
                                    ' last.
                                    For Each lstCon3d In lst3dPnts
                                        If SupExtPoint3d.IsClosed(lstCon3d) = True Then
                                            If SupExtPoint3d.Encloses(lst3dConOut, lstCon3d) Then
                                                lst3dPlys.Add(lstCon3d)
                                            End If
                                        End If
                                    Next
                                    lst3dPlys.Add(lst3dConOut)
                                End If
                                'create polylines
                                If lst3dPlys.Count > 0 Then
                                    Dim lstPlyIDs As New List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)
                                    For Each lstCon3d In lst3dPlys
                                        'format pnts
                                        lstCon3d = SupExtPoint3d.Closed(lstCon3d, False, 0.00000001)
                                        If Not SupExtPoint3d.Clockwise(lstCon3d) Then lstCon3d.Reverse()
                                        'create polyline
                                        Dim plyOut As Autodesk.AutoCAD.DatabaseServices.Polyline = SupExtBlockRec.AddPolylineX(SupExtEditor.ActSpc, lstCon3d, Nothing)
                                        plyOut.Closed = True
                                        lstPlyIDs.Add(plyOut.ObjectId)
                                        ' ColorIndex 1 is red in the AutoCAD color index.
                                        plyOut.ColorIndex = 1
                                        'evaluate for depressed polygon
                                        If lstCon3d(0).Z.Equals(dblLowLev) Then
                                            'calculate spill points
                                            Dim blnReverse As Boolean = Not (SupExtPoint3d.Clockwise(lstCon3d))
                                            If Not (dblDenVal.Equals(0.0)) Then
                                                ' Densification changes only the point list used for
                                                ' bisectors and the inside test; the polyline was
                                                ' already built from the undensified ring.
                                                lstCon3d = SupExtPoint3d.Densified(lstCon3d, dblDenVal)
                                            End If
                                            ' Bisector segments are projected dblPrjDis from the
                                            ' ring's vertices, with the winding flag choosing
                                            ' their side.
                                            Dim lstSegItms As List(Of Segment) = SupExtPoint3d.Bisectors(lstCon3d, dblPrjDis, blnReverse)
                                            ' The ring's extents are computed once and reused in
                                            ' every point-in-polygon test below.
                                            Dim extPlyExt As Autodesk.AutoCAD.DatabaseServices.Extents3d = SupExtPoint3d.Extents(lstCon3d)
                                            'evaluate spill points ... end point of segment assigned surface elevation
                                            For Each segItm_A As Segment In lstSegItms
                                                'if end point is outside polygon then evaluate
                                                If SupExtMath.PntInPoly(segItm_A.EndPnt, extPlyExt, lstCon3d, False) = False Then
                                                    ' Endpoints that fall inside the ring are skipped.
                                                    ' Outside endpoints are moved to the surface
                                                    ' elevation before the slope test, so the slope
                                                    ' reflects real ground at the projected spot.
                                                    Dim dblMEle As Double = Surfaces.ElevAtPoint(segItm_A.EndPnt, surInf.SurNam)
                                                    SupExtPoint3d.SetElevAbsolute(segItm_A.EndPnt, dblMEle)
                                                    'draw lines going away from depression
                                                    If segItm_A.Slope < 0.0 Then
                                                        ' Segments with negative slope are drawn with color
                                                        ' 7 and get a color 2 arrow at the endpoint,
                                                        ' pointing along the azimuth from the ring toward
                                                        ' the endpoint.
                                                        Call SupExtEditor.DrawLine(SupExtEditor.ActEdt, segItm_A.BegPnt, segItm_A.EndPnt, 7)
                                                        Call SupExtEditor.DrawArrow(SupExtEditor.ActEdt, segItm_A.EndPnt, SupExtMath.Azimuth(segItm_A.BegPnt, segItm_A.EndPnt), 2)
                                                    End If
                                                End If
                                            Next
                                        End If
                                    Next
                                    'create group with polylines
                                    Dim dicGrpClp As Autodesk.AutoCAD.DatabaseServices.DBDictionary = _
                                        SupExtDatabase.ActDbs.GroupDictionaryId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                                    ' The group is created selectable, with a description stamped
                                    ' with the current time. It is stored under DSCG_ plus the run
                                    ' key and registered with the transaction before the polyline
                                    ' ids are appended.
                                    Using objGrp As New Autodesk.AutoCAD.DatabaseServices.Group(("Added: " _
                                                        & DateAndTime.Now.ToString()), True)
                                        dicGrpClp.SetAt(("DSCG_" & strDteTme), objGrp)
                                        TsmNow.AddNewlyCreatedDBObject(objGrp, True)
                                        SupExtGroup.AddObjectIds(objGrp, lstPlyIDs.ToArray)
                                    End Using
                                    Call SupExtEditor.EchoString(SupExtEditor.ActEdt, vbLf & "DS> PolyContour Group: " & strDteTme, True)
                                    ' The echoed final elevation is the rim level dblLowLev after
                                    ' both scans.
                                    Call SupExtEditor.EchoString(SupExtEditor.ActEdt, vbLf & "DS> Final Elevation: " & dblLowLev.ToString("0.00"), True)
                                End If
                                Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total Processing Time ... " _
                                                             & DateAndTime.Now.Subtract(dteBeg).TotalSeconds.ToString("0.0000 Seconds"), True)
                                ' DoEvents lets the command line show the echoed text before
                                ' control returns to the prompt loop.
                                DotNetSupp.GenSystem.DoEvents()
                            End If
                        Else
                            'communicate error
                            Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Selecting Surface !!!", True)
                        End If
                        ' The commit runs whatever the outcome, so a failed surface pick or a
                        ' cancelled center prompt still ends the transaction cleanly.
                        Call TsmNow.Commit()
                    End Using
                End If
                ' Any successful first corner ends the loop, even if the second corner or later
                ' prompts were cancelled.
                blnDone = True
            ElseIf pntResBeg.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.Keyword Then
                ' Each value prompt offers the current setting as its default. Only an OK result
                ' stores and persists a new value, so Enter or Cancel keeps the old one.
                Select Case pntResBeg.StringResult
                    Case "Densify"
                        Dim dblOptDen As New Autodesk.AutoCAD.EditorInput.PromptDoubleOptions(vbCrLf & "DS> Densify Final Contour:")
                        ' Zero is allowed here because 0 switches densification off.
                        dblOptDen.AllowZero = True
                        dblOptDen.AllowNone = True
                        dblOptDen.DefaultValue = dblDenVal
                        Dim dblResDen As Autodesk.AutoCAD.EditorInput.PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(dblOptDen)
                        If dblResDen.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                            dblDenVal = dblResDen.Value
                            DotNetSupp.GenRegistry.RegPutValue("C3DTools", strID, "DenVal", dblDenVal)
                        End If
                    Case "Interval"
                        Dim dblOptInt As New Autodesk.AutoCAD.EditorInput.PromptDoubleOptions(vbCrLf & "DS> Standard Contour Interval:")
                        ' Zero is refused because this value is the step of the coarse contour
                        ' loop.
                        dblOptInt.AllowZero = False
                        dblOptInt.AllowNone = True
                        dblOptInt.DefaultValue = dblConInt
                        Dim dblResInt As Autodesk.AutoCAD.EditorInput.PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(dblOptInt)
                        If dblResInt.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                            dblConInt = dblResInt.Value
                            DotNetSupp.GenRegistry.RegPutValue("C3DTools", strID, "ConInt", dblConInt)
                        End If
                    Case "Project"
                        Dim dblOptPrj As New Autodesk.AutoCAD.EditorInput.PromptDoubleOptions(vbCrLf & "DS> Spillway Project Distance:")
                        ' Zero is accepted for the projection distance.
                        dblOptPrj.AllowZero = True
                        dblOptPrj.AllowNone = True
                        dblOptPrj.DefaultValue = dblPrjDis
                        Dim dblResPrj As Autodesk.AutoCAD.EditorInput.PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(dblOptPrj)
                        If dblResPrj.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                            dblPrjDis = dblResPrj.Value
                            DotNetSupp.GenRegistry.RegPutValue("C3DTools", strID, "PrjDis", dblPrjDis)
                        End If
                    Case "Report"
                        ' Report needs no prompt: each time it is chosen, the flag flips and is
                        ' saved at once.
                        blnRepOut = Not (blnRepOut)
                        DotNetSupp.GenRegistry.RegPutValue("C3DTools", strID, "ShoRep", blnRepOut)
                End Select
            ElseIf pntResBeg.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.Cancel Then
                blnDone = True
            End If
        Loop
        ' The regen runs once, after the loop ends, whether or not any analysis was done.
        Call SupExtEditor.ActEdt.Regen()
        'show groups if specified
        If blnRepOut = True Then
            ' The report dialog gets this run's key and opens whenever the flag is on, even if the
            ' run was cancelled and no group was created.
            Using objPlcVols As New PlcVolumes
                objPlcVols.UseGrp = strDteTme
                objPlcVols.ShowDialog()
            End Using
        End If
    End Sub
#End Region

#Region "Split Solid..."

    ''' <summary>
    ''' Splits a picked 3D solid at an elevation by sorting its triangles, then builds a TOP surface
    ''' from the triangles wholly above and a BOT surface from those wholly below. Both surface
    ''' names share one timestamp key.
    ''' </summary>
    Sub SplitSolid()
        'workflow
        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim solInf As Autodesk.AutoCAD.EditorInput.PromptEntityOptions = New Autodesk.AutoCAD.EditorInput.PromptEntityOptions(vbLf & "DS> Select Solid: ")
        solInf.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' Passing True makes the filter accept only exact Solid3d objects.
        solInf.AddAllowedClass(GetType(Autodesk.AutoCAD.DatabaseServices.Solid3d), True)
        Dim solRes As Autodesk.AutoCAD.EditorInput.PromptEntityResult = SupExtEditor.ActEdt.GetEntity(solInf)
        If solRes.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            Dim strMdName As String = DotNetSupp.GenDateTime.DateTimeKey(Nothing)
            Dim lstTriABV As New List(Of Triangle)
            Dim lstTriBLW As New List(Of Triangle)
            'transaction
            Using TsmNow As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                ' Model space is opened for write within the transaction; the returned object is
                ' not kept.
                SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                'get solid object to split
                Dim soiObj As Autodesk.AutoCAD.DatabaseServices.Solid3d = solRes.ObjectId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                'get split elevation
                Dim dblOptVal As New Autodesk.AutoCAD.EditorInput.PromptDoubleOptions(vbCrLf & "DS> Split Elevation: ")
                ' The default split is the Z of the solid's extents center, so Enter splits at
                ' mid-height.
                dblOptVal.DefaultValue = SupExtExtents3d.Center(soiObj.GeometricExtents).Z
                Dim dblResVal As Autodesk.AutoCAD.EditorInput.PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(dblOptVal)
                If dblResVal.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                    'get triangles
                    Dim lstTri As List(Of Triangle) = SupExtSolid3d.ToTriangles(soiObj)
                    ' Fewer than three triangles leaves both lists empty, so no surface is made.
                    If lstTri.Count >= 3 Then
                        'evaluate triangles
                        For Each triItm As Triangle In lstTri
                            ' Both tests are strict, so triangles that cross or touch the split
                            ' are dropped. For example, with a split at 10, a triangle spanning 9
                            ' to 11 or 10 to 12 goes to neither list.
                            If triItm.MinElev > dblResVal.Value Then
                                lstTriABV.Add(triItm)
                            ElseIf triItm.MaxElev < dblResVal.Value Then
                                lstTriBLW.Add(triItm)
                            End If
                        Next
                    End If
                End If
                'add triangles
                If lstTriABV.Count > 0 Then
                    ' Each surface is attempted only if its list has triangles, and a message is
                    ' echoed only when QuickMakeTin returns True.
                    If Surfaces.QuickMakeTin(lstTriABV, strMdName & "-TOP") = True Then
                        Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Top Surface [" & strMdName & "-TOP] Created", True)
                    End If
                End If
                If lstTriBLW.Count > 0 Then
                    If Surfaces.QuickMakeTin(lstTriBLW, (strMdName & ("-BOT"))) = True Then
                        Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Bottom Surface [" & strMdName & "-BOT] Created", True)
                    End If
                End If
                ' The commit also runs when the elevation prompt is cancelled; nothing was added
                ' in that case.
                TsmNow.Commit()
            End Using
        End If
    End Sub
#End Region

#Region "TIN To GridSurface..."
    ''' <summary>
    ''' Converts a TIN surface into a grid file. The grid interval doubles as a temporary snap unit,
    ''' so the window corners fall on grid steps. Every surface triangle is applied to the grid, and
    ''' the result is saved in the format picked through the dialog's filter.
    ''' </summary>
    Sub TinToGrid()
        'commands
        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        'variables
        Dim strID As String = "SurTinGrd"
        'select surface
        Using TsmNow As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim surInf As Surfaces.SurfaceInfo = Surfaces.EditorSelect()
            If surInf.ValRes = True Then
                'verify tin
                If surInf.SurTyp = "TIN" Then
                    'get interval
                    Dim optInt As New Autodesk.AutoCAD.EditorInput.PromptDoubleOptions(vbCrLf & "DS> Grid Interval: ")
                    ' The last interval used is the default, and any accepted value is saved for
                    ' next time.
                    optInt.DefaultValue = DotNetSupp.GenRegistry.RegGetValue("C3DTools", strID, "GrdInt", 5.0)
                    Dim resInt As Autodesk.AutoCAD.EditorInput.PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(optInt)
                    If resInt.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                        'register interval
                        DotNetSupp.GenRegistry.RegPutValue("C3DTools", strID, "GrdInt", resInt.Value)
                        'save snap mode status
                        Dim shtSnp As Short = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("SNAPMODE")
                        ' SNAPMODE and SNAPUNIT are captured before the changes so that both can
                        ' be restored after the picks and export, whatever the corner or dialog
                        ' results.
                        Dim pntUnt As Autodesk.AutoCAD.Geometry.Point2d = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("SNAPUNIT")
                        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("SNAPMODE", CType(1, Short))
                        ' With snap on and the unit set to the interval in both X and Y, for
                        ' example 5.0, the picked corners land on 5-unit snap steps.
                        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("SNAPUNIT", New Autodesk.AutoCAD.Geometry.Point2d(resInt.Value, resInt.Value))
                        ' The message appears only when snap was off before; if it was already on,
                        ' only its unit changes.
                        If shtSnp = 0 Then
                            Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> SnapMode Temporarily Turned On ...", True)
                        End If
                        'pick window beg
                        Dim ptOptBeg As New Autodesk.AutoCAD.EditorInput.PromptPointOptions(vbCrLf & "DS> First Corner:")
                        Dim ptResBeg As Autodesk.AutoCAD.EditorInput.PromptPointResult = SupExtEditor.ActEdt.GetPoint(ptOptBeg)
                        If ptResBeg.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                            'pick window end
                            Dim ptOptEnd As New Autodesk.AutoCAD.EditorInput.PromptCornerOptions(vbCrLf & "DS> Other Corner:", ptResBeg.Value)
                            Dim ptResEnd As Autodesk.AutoCAD.EditorInput.PromptPointResult = SupExtEditor.ActEdt.GetCorner(ptOptEnd)
                            If ptResEnd.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                                'define save file
                                Using dlgSav As New Windows.Forms.SaveFileDialog
                                    ' The filter list and, later, the output format both come from
                                    ' GridSupport, so the chosen filter decides the file format.
                                    dlgSav.Filter = DotNetSupp.GenSystem.ExtFilters(GridSupport.GrdExportFilters)
                                    dlgSav.Title = "Select Text File"
                                    If dlgSav.ShowDialog = Windows.Forms.DialogResult.OK Then
                                        Dim strFileName As String = dlgSav.FileName
                                        'assign total extents
                                        Dim extTotExt As New Autodesk.AutoCAD.DatabaseServices.Extents3d
                                        ' The grid's extents are the box spanned by the two
                                        ' snapped corners, with the picks in any order.
                                        extTotExt.AddPoint(ptResBeg.Value)
                                        extTotExt.AddPoint(ptResEnd.Value)
                                        'define start of calculations
                                        Dim dteBeg As DateTime = DateAndTime.Now
                                        Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Creating GridSurface File ... ", False)
                                        ' DoEvents flushes the echoed text before the long
                                        ' triangle pass.
                                        DotNetSupp.GenSystem.DoEvents()
                                        'activate surface
                                        Call Surfaces.Activate(surInf.SurNam)
                                        'get surface triangles
                                        Dim lst3dTris As List(Of Triangle) = Surfaces.GetTriangles(surInf.SurNam)
                                        'create grid surface
                                        Dim gridOut As New GridSurface(DotNetSupp.GenDateTime.DateTimeKey(Nothing), extTotExt, resInt.Value)
                                        'apply triangle to gridsurface
                                        For Each triItm As Triangle In lst3dTris
                                            ' Every triangle of the surface is applied, including
                                            ' those outside the window; the grid object handles
                                            ' any clipping to its extents.
                                            gridOut.ApplyTriangle(triItm.PointA, triItm.PointB, triItm.PointC)
                                        Next
                                        'save grid surface along with report properties
                                        Dim intFilInd As Integer = GridSupport.GrdOutputOption(DotNetSupp.GenForms.FilterString(dlgSav))
                                        ' IsValid and EchoOutput are set just before SaveFile, and
                                        ' intFilInd is the format index derived from the selected
                                        ' filter.
                                        gridOut.IsValid = True
                                        gridOut.EchoOutput = False
                                        gridOut.SaveFile(strFileName, intFilInd)
                                        ' The grid reference is released before the surface is
                                        ' deactivated and the elapsed time is echoed.
                                        gridOut = Nothing
                                        'restore surface active state
                                        Call Surfaces.Deactivate()
                                        'communicate time
                                        Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Creating GridSurface File ... " & _
                                                        DateAndTime.Now.Subtract(dteBeg).TotalSeconds.ToString("0.000 Seconds"), True)
                                        DotNetSupp.GenSystem.DoEvents()
                                    End If
                                End Using
                            End If
                        End If
                        'turn snapmode to original setting
                        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("SNAPUNIT", pntUnt)
                        ' SNAPUNIT is restored first and then SNAPMODE, back to the values
                        ' captured before the picks.
                        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("SNAPMODE", shtSnp)
                    End If
                End If
            End If
            ' The transaction is read-only in effect; it is committed on every path, including a
            ' failed selection.
            Call TsmNow.Commit()
        End Using
    End Sub
#End Region

End Module
