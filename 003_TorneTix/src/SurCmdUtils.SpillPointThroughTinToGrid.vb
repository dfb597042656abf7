' Three editor commands work against civil surfaces, and each wraps its database work in one
' transaction that is committed at the end. SpillPoint finds the lowest surface point inside a
' picked rectangle and steps contours upward from it until the highest closed contour around that
' point is known. It draws the contours as a red polyline group and shows temporary arrows
' wherever the ground falls away outside the final ring. SplitSolid turns a solid into triangles
' and builds separate TIN surfaces from those lying wholly above or wholly below an elevation.
' TinToGrid samples a TIN surface's triangles onto a regular grid over a snapped rectangle and
' writes the grid to a file.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Module SurCmdUtils
#Region "Commands"
    Public Sub SpillPoint()
        ' Clears earlier temporary drawing so only this run's markers, lines and arrows stay on
        ' screen.
        SupExtEditor.DrawClear(SupExtEditor.ActEdt)
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "") ' Remove extra help
        '
        Dim boolQuit As Boolean = False
        ' The tag names the registry section that holds this command's four settings between
        ' sessions.
        Dim commandTag As String = "SurPndSpl"
        ' The key is made once per command run, so the group created below and the optional report
        ' dialog at the end refer to the same name.
        Dim groupKey As String = DotNetSupp.GenDateTime.DateTimeKey(Nothing)
        '
        Dim intervalVal As Double = CDbl(DotNetSupp.GenRegistry.RegGetValue("C3DTools", commandTag, "ConInt", 0.5))
        Dim projectVal As Double = CDbl(DotNetSupp.GenRegistry.RegGetValue("C3DTools", commandTag, "PrjDis", 5.0))
        Dim densifyVal As Double = CDbl(DotNetSupp.GenRegistry.RegGetValue("C3DTools", commandTag, "DenVal", 0.0))
        Dim showreport As Boolean = CBool(DotNetSupp.GenRegistry.RegGetValue("C3DTools", commandTag, "ShoRep", False))
        '
        While boolQuit = False
            '
            SupExtEditor.EchoString(SupExtEditor.ActEdt, String.Format("DS> Interval:{0}, Project:{1}, Densify:{2}, Report:{3}",
                                                          intervalVal.ToString("0.0"),
                                                          projectVal.ToString("0.0"),
                                                          densifyVal.ToString("0.0"),
                                                          showreport), True)
            ' Loop rule: a keyword changes one setting and prompts again, a completed corner pick
            ' runs the analysis and ends the loop, and Cancel ends it. An Enter at the first
            ' prompt matches no branch, so the prompt simply repeats.
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Define Rectangle Enclosing Potential Low Point ...", True)
            Dim pntoptFirst As New PromptPointOptions(vbCrLf & "DS> First Corner:")
            pntoptFirst.Keywords.Add("Densify")
            pntoptFirst.Keywords.Add("Interval")
            pntoptFirst.Keywords.Add("Project")
            pntoptFirst.Keywords.Add("Report")
            ' AllowNone makes Enter return None instead of re-prompting inside GetPoint, which the
            ' loop condition then handles.
            pntoptFirst.AllowNone = True
            '
            Dim pntresFirst As PromptPointResult = SupExtEditor.ActEdt.GetPoint(pntoptFirst)
            If pntresFirst.Status = PromptStatus.OK Then
                Dim pntoptOther As New PromptCornerOptions(vbCrLf & "DS> Other Corner:", pntresFirst.Value)
                Dim pntresOther As PromptPointResult = SupExtEditor.ActEdt.GetCorner(pntoptOther)
                If pntresOther.Status = PromptStatus.OK Then
                    ' Adding both corners grows the box, so the result is the same whichever
                    ' corner the user picks first.
                    Dim newExts As New Extents3d
                    newExts.AddPoint(pntresFirst.Value)
                    newExts.AddPoint(pntresOther.Value)
                    '
                    Using myT As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        Dim tmpSelInf As Surfaces.SurfaceInfo = Surfaces.EditorSelect
                        If tmpSelInf.ValRes = True Then
                            ' Only surface points inside the picked rectangle are examined, and
                            ' the first item HighLow returns is taken as the starting low point.
                            Dim tmpPnts As List(Of Point3d) = Surfaces.GetPoints(tmpSelInf.SurNam, newExts)
                            Dim tmpHL As List(Of Point3d) = SupExtPoint3d.HighLow(tmpPnts)
                            Dim lowPnt As Point3d = tmpHL.Item(0)
                            '
                            SupExtEditor.DrawTriangle(SupExtEditor.ActEdt, lowPnt, 4)
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Lowest Point (" & SupExtPoint3d.ToStringXYZ(lowPnt, "0.00") & ") Shown ...", True)
                            '
                            Dim pntoptDepCen As New PromptPointOptions(vbLf & "DS> Depression Center (Enter to Use Point Shown):")
                            pntoptDepCen.AllowNone = True
                            Dim pntresDepCen As PromptPointResult = SupExtEditor.ActEdt.GetPoint(pntoptDepCen)
                            ' Enter (None) keeps the computed low point. A pick instead replaces X
                            ' and Y and takes the surface elevation at that spot, so the contour
                            ' search starts from the picked location.
                            If pntresDepCen.Status = PromptStatus.None Or pntresDepCen.Status = PromptStatus.OK Then
                                ' If we pick a location use the elevation at that location, rather than that of the low point
                                ' as an initial location
                                If pntresDepCen.Status = PromptStatus.OK Then
                                    Dim selectedElev As Double = Surfaces.ElevAtPoint(pntresDepCen.Value, tmpSelInf.SurNam)
                                    lowPnt = New Point3d(pntresDepCen.Value.X, pntresDepCen.Value.Y, selectedElev)
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, vbLf & "DS> Picked Point Elevation:" & selectedElev.ToString("0.00"), True)
                                End If
                                '
                                Dim startTime As Date = Now
                                ' curveLst keeps contours that did not enclose the center, for a
                                ' later containment check. fullLst holds every ring to be drawn
                                ' and starts with a tiny four-point ring, 0.01 around the center,
                                ' so the bottom of the depression is marked.
                                Dim curveLst As New List(Of List(Of Point3d))
                                Dim fullLst As New List(Of List(Of Point3d))
                                Dim initCirc As New List(Of Point3d)
                                initCirc.Add(SupExtPoint3d.North(lowPnt, 0.01))
                                initCirc.Add(SupExtPoint3d.East(lowPnt, 0.01))
                                initCirc.Add(SupExtPoint3d.South(lowPnt, 0.01))
                                initCirc.Add(SupExtPoint3d.West(lowPnt, 0.01))
                                fullLst.Add(initCirc)
                                ' lowElev ends up as the elevation of the last contour found to
                                ' enclose the center. The drawing step below uses it to pick which
                                ' rings get outlet analysis.
                                Dim lowElev As Double = Double.MinValue
                                '
                                Dim surExts As Extents3d = Surfaces.Extents(tmpSelInf.SurNam)
                                Dim minElev As Double = surExts.MinPoint.Z
                                Dim maxElev As Double = surExts.MaxPoint.Z
                                '
                                Dim begElev As Double = DotNetSupp.GenDouble.RoundBy(lowPnt.Z, intervalVal)
                                ' At each level, closed contours that enclose the center are kept
                                ' and raise lowElev; all others are set aside. An empty level ends
                                ' the pass only above the starting level, so a start level with no
                                ' contours does not stop the search.
                                For i = begElev To maxElev Step intervalVal
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Primary Evaluation:" & i.ToString("0.00"), False)
                                    Dim tmpCurve As List(Of List(Of Point3d)) = Surfaces.Contours(tmpSelInf.SurNam, i)
                                    If tmpCurve.Count > 0 Then
                                        For Each isCurve As List(Of Point3d) In tmpCurve
                                            Dim isResolved As Boolean = False
                                            If SupExtPoint3d.IsClosed(isCurve) = True Then
                                                If SupExtPoint3d.Encloses(isCurve, lowPnt) = True Then
                                                    fullLst.Add(isCurve)
                                                    lowElev = i
                                                    isResolved = True
                                                End If
                                            End If
                                            If isResolved = False Then curveLst.Add(isCurve)
                                        Next
                                    Else
                                        If i > begElev Then
                                            Exit For
                                        End If
                                    End If
                                Next
                                '
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Primary Evaluation Complete", True)
                                ' Resolved final contour
                                Dim lastCurve As New List(Of Point3d)
                                ' Reanalyze contours at every .01 after final elev
                                For i = lowElev + 0.01 To maxElev Step 0.01
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Secondary Evaluation: " & i.ToString("0.00"), False)
                                    Dim isFinished As Boolean = False
                                    Dim tmpCurve As List(Of List(Of Point3d)) = Surfaces.Contours(tmpSelInf.SurNam, i)
                                    If tmpCurve.Count > 0 Then
                                        For Each inLst As List(Of Point3d) In tmpCurve
                                            If SupExtPoint3d.IsClosed(inLst) = True Then
                                                If SupExtPoint3d.Encloses(inLst, lowPnt) = True Then
                                                    ' A copy is stored, so later levels replace
                                                    ' lastCurve rather than share the contour list.
                                                    lastCurve = New List(Of Point3d)(inLst.ToArray)
                                                    lowElev = i
                                                End If
                                            End If
                                        Next
                                    Else
                                        isFinished = True
                                    End If
                                    If isFinished = True Then
                                        Exit For
                                    End If
                                Next
                                '
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Secondary Evaluation Complete", True)
                                ' When a final ring exists, set-aside closed contours lying inside
                                ' it, such as separate pits within the same basin, are drawn too.
                                ' The final ring is appended last.
                                If lastCurve.Count > 0 Then
                                    For Each unPnts As List(Of Point3d) In curveLst
                                        If SupExtPoint3d.IsClosed(unPnts) = True Then
                                            If SupExtPoint3d.Encloses(lastCurve, unPnts) = True Then
                                                fullLst.Add(unPnts)
                                            End If
                                        End If
                                    Next
                                    fullLst.Add(lastCurve)
                                End If
                                '
                                If fullLst.Count > 0 Then
                                    Dim grpIds As New List(Of ObjectId)
                                    For Each isPnts As List(Of Point3d) In fullLst
                                        'Draw calc'd spillway
                                        isPnts = SupExtPoint3d.Closed(isPnts, False, 0.00000001)
                                        If SupExtPoint3d.Clockwise(isPnts) = False Then isPnts.Reverse()
                                        ' Every drawn ring is collected for the group so the whole
                                        ' result can be selected or reported as one set.
                                        Dim newSpillway As Polyline = SupExtBlockRec.AddPolylineX(SupExtEditor.ActSpc, isPnts, Nothing)
                                        newSpillway.Closed = True
                                        grpIds.Add(newSpillway.ObjectId)
                                        newSpillway.ColorIndex = 1
                                        '
                                        If isPnts.Item(0).Z.Equals(lowElev) Then
                                            ' The ring was made clockwise above, so this flag is
                                            ' the opposite of that orientation test. It is
                                            ' computed before densifying and passed to Bisectors
                                            ' as its orientation argument.
                                            Dim useClockWise As Boolean = Not SupExtPoint3d.Clockwise(isPnts)
                                            ' A densify value of zero skips densifying. Any other
                                            ' value is passed to Densified before the bisectors
                                            ' are built.
                                            If Not densifyVal.Equals(0.0) Then isPnts = SupExtPoint3d.Densified(isPnts, densifyVal)
                                            ' Bisectors is given the project distance and
                                            ' orientation. The end point of each returned segment
                                            ' is then tested against the ring.
                                            Dim bisList As List(Of Segment) = SupExtPoint3d.Bisectors(isPnts, projectVal, useClockWise)
                                            Dim curExt As Extents3d = SupExtPoint3d.Extents(isPnts)
                                            For Each isSeg As Segment In bisList
                                                ' Segment ends that fall inside the ring are
                                                ' ignored. Ends outside it take the surface
                                                ' elevation, and a negative slope from start to end
                                                ' means the ground drops away there, so a line and
                                                ' an arrow pointing along it mark a possible outlet.
                                                If Not SupExtMath.PntInPoly(isSeg.EndPnt, curExt, isPnts, False) Then
                                                    Dim isElev As Double = Surfaces.ElevAtPoint(isSeg.EndPnt, tmpSelInf.SurNam)
                                                    SupExtPoint3d.SetElevAbsolute(isSeg.EndPnt, isElev)
                                                    If isSeg.Slope < 0.0 Then
                                                        SupExtEditor.DrawLine(SupExtEditor.ActEdt, isSeg.BegPnt, isSeg.EndPnt, 7)
                                                        SupExtEditor.DrawArrow(SupExtEditor.ActEdt, isSeg.EndPnt, SupExtMath.Azimuth(isSeg.BegPnt, isSeg.EndPnt), 2)
                                                    End If
                                                End If
                                            Next
                                        End If
                                    Next
                                    '
                                    Dim newGroupsDict As DBDictionary = SupExtDatabase.ActDbs.GroupDictionaryId.GetObject(OpenMode.ForWrite)
                                    Using newGroup As New Group(String.Concat("Added: ", Now.ToString), True)
                                        ' The entry key is DSCG_ plus the run key; that run key is
                                        ' also handed to the report dialog.
                                        newGroupsDict.SetAt(String.Concat("DSCG_", groupKey), newGroup)
                                        ' The group is registered with the transaction before its
                                        ' members are appended, since entity ids go into a group
                                        ' that is already in the database.
                                        myT.AddNewlyCreatedDBObject(newGroup, True)
                                        SupExtGroup.AddObjectIds(newGroup, grpIds.ToArray)
                                    End Using
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, vbLf & "DS> PolyContour Group: " & groupKey, True)
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, vbLf & "DS> Final Elevation: " & lowElev.ToString("0.00"), True)
                                End If
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total Processing Time ... " & Now.Subtract(startTime).TotalSeconds.ToString("0.0000 Seconds"), True)
                                DotNetSupp.GenSystem.DoEvents()
                            End If
                        Else
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Selecting Surface !!!", True)
                        End If
                        myT.Commit()
                    End Using
                End If
                ' Any pass through the corner branch ends the loop, including one where the second
                ' corner was cancelled.
                boolQuit = True
            ElseIf pntresFirst.Status = PromptStatus.Keyword Then
                ' Each keyword prompt writes its new value to the registry at once, so later runs
                ' start with it. Enter or Cancel leaves the value unchanged, because only an OK
                ' status updates it.
                Select Case pntresFirst.StringResult
                    Case "Densify"
                        Dim gapDblOptions As New PromptDoubleOptions(vbCrLf & "DS> Densify Final Contour:")
                        ' Zero is allowed here because zero means no densifying.
                        gapDblOptions.AllowZero = True
                        gapDblOptions.AllowNone = True
                        gapDblOptions.DefaultValue = densifyVal
                        Dim gapDblResults As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(gapDblOptions)
                        If gapDblResults.Status = PromptStatus.OK Then
                            densifyVal = CDbl(gapDblResults.Value)
                            DotNetSupp.GenRegistry.RegPutValue("C3DTools", commandTag, "DenVal", densifyVal)
                        End If
                    Case "Interval"
                        Dim gapDblOptions As New PromptDoubleOptions(vbCrLf & "DS> Standard Contour Interval:")
                        ' Zero is refused because the interval is the step of the first contour
                        ' pass, and a zero step would never advance.
                        gapDblOptions.AllowZero = False
                        gapDblOptions.AllowNone = True
                        gapDblOptions.DefaultValue = intervalVal
                        Dim gapDblResults As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(gapDblOptions)
                        If gapDblResults.Status = PromptStatus.OK Then
                            intervalVal = CDbl(gapDblResults.Value)
                            DotNetSupp.GenRegistry.RegPutValue("C3DTools", commandTag, "ConInt", intervalVal)
                        End If
                    Case "Project"
                        Dim projDblOptions As New PromptDoubleOptions(vbCrLf & "DS> Spillway Project Distance:")
                        ' Zero is allowed, and the value is passed straight to Bisectors as the
                        ' segment projection distance.
                        projDblOptions.AllowZero = True
                        projDblOptions.AllowNone = True
                        projDblOptions.DefaultValue = projectVal
                        Dim projDblResults As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(projDblOptions)
                        If projDblResults.Status = PromptStatus.OK Then
                            projectVal = CDbl(projDblResults.Value)
                            DotNetSupp.GenRegistry.RegPutValue("C3DTools", commandTag, "PrjDis", projectVal)
                        End If
                    Case "Report"
                        ' Report is a plain toggle with no prompt, and its new state is saved
                        ' right away.
                        showreport = Not showreport
                        DotNetSupp.GenRegistry.RegPutValue("C3DTools", commandTag, "ShoRep", showreport)
                End Select
            ElseIf pntresFirst.Status = PromptStatus.Cancel Then
                boolQuit = True
            End If
        End While
        ' Regen runs once after the loop ends, whether or not an analysis ran.
        SupExtEditor.ActEdt.Regen()
        ' The report dialog is given the run key. When no analysis ran in this call, no group
        ' carries that key.
        If showreport = True Then
            Using plVolDlg As New PlcVolumes
                plVolDlg.UseGrp = groupKey
                plVolDlg.ShowDialog()
            End Using
        End If
    End Sub
    ''' <summary>
    ''' SplitSolid prompts for one solid and one split elevation, then builds up to two TIN surfaces
    ''' named from a fresh key with -TOP and -BOT suffixes.
    ''' </summary>
    Public Sub SplitSolid()
        '
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "") ' Remove extra help
        '
        Dim promptSelect As New PromptEntityOptions(vbLf & "DS> Select Solid: ")
        promptSelect.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' Passing True to AddAllowedClass restricts the pick to Solid3d, matched exactly rather
        ' than by derived class.
        promptSelect.AddAllowedClass(GetType(Solid3d), True)
        Dim resultSelect As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(promptSelect)
        If resultSelect.Status = PromptStatus.OK Then
            Dim groupKey As String = DotNetSupp.GenDateTime.DateTimeKey(Nothing)
            Dim triHigh As New List(Of Triangle)
            Dim triLow As New List(Of Triangle)
            '
            Using myT As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                ' Model space is opened for write inside the transaction that QuickMakeTin runs
                ' within.
                Dim modSpaceBTR As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                Dim inputSolid As Solid3d = resultSelect.ObjectId.GetObject(OpenMode.ForRead)
                Dim promptDouble As New PromptDoubleOptions(vbCrLf & "DS> Split Elevation: ")
                ' The default split elevation is the vertical middle of the solid's bounding box,
                ' so Enter splits it at half height.
                promptDouble.DefaultValue = SupExtExtents3d.Center(inputSolid.GeometricExtents).Z
                Dim resultDouble As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(promptDouble)
                If resultDouble.Status = PromptStatus.OK Then
                    Dim tmpTris As List(Of Triangle) = SupExtSolid3d.ToTriangles(inputSolid)
                    ' Triangles with any part at or across the split elevation go to neither list.
                    ' With a split at 10, a triangle spanning 9.5 to 10.5 is dropped, and so is
                    ' one whose lowest point is exactly 10. Fewer than three triangles in total
                    ' produces nothing.
                    If tmpTris.Count >= 3 Then
                        For Each tmpTri As Triangle In tmpTris
                            If tmpTri.MinElev > resultDouble.Value Then
                                triHigh.Add(tmpTri)
                            ElseIf tmpTri.MaxElev < resultDouble.Value Then
                                triLow.Add(tmpTri)
                            End If
                        Next
                    End If
                End If
                ' Each surface is built only when it has triangles, and a message is shown only if
                ' QuickMakeTin reports success.
                If triHigh.Count > 0 Then
                    If Surfaces.QuickMakeTin(triHigh, groupKey & "-TOP") Then
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Top Surface [" & groupKey & "-TOP] Created", True)
                    End If
                End If
                If triLow.Count > 0 Then
                    If Surfaces.QuickMakeTin(triLow, groupKey & "-BOT") Then
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Bottom Surface [" & groupKey & "-BOT] Created", True)
                    End If
                End If
                myT.Commit()
            End Using
        End If
    End Sub
    ''' <summary>
    ''' TinToGrid accepts only a TIN-type surface. It asks for a grid interval, snaps the corner
    ''' picks to that interval, and writes the sampled grid in the format chosen by the save
    ''' dialog's filter.
    ''' </summary>
    Public Sub TinToGrid()
        '
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "") ' Remove extra help
        '
        'Set Registry Control Tag
        Dim commandTag As String = "SurTinGrd"
        '
        Using myT As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim surExt As Surfaces.SurfaceInfo = Surfaces.EditorSelect
            If surExt.ValRes = True Then
                If surExt.SurTyp = "TIN" Then
                    '
                    Dim intervalOptions As New PromptDoubleOptions(vbCrLf & "DS> Grid Interval: ")
                    intervalOptions.DefaultValue = CDbl(DotNetSupp.GenRegistry.RegGetValue("C3DTools", commandTag, "GrdInt", 5.0))
                    Dim intervalResults As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(intervalOptions)
                    If intervalResults.Status = PromptStatus.OK Then
                        ' The interval is saved as the next default as soon as it is accepted,
                        ' before any corner is picked.
                        DotNetSupp.GenRegistry.RegPutValue("C3DTools", commandTag, "GrdInt", intervalResults.Value)
                        'Get/Set Snap Variables
                        Dim oldSnpMod As Short = CShort(Core.Application.GetSystemVariable("SNAPMODE"))
                        Dim oldSnpUnt As Point2d = CType(Core.Application.GetSystemVariable("SNAPUNIT"), Point2d)
                        Core.Application.SetSystemVariable("SNAPMODE", CShort(1))
                        Core.Application.SetSystemVariable("SNAPUNIT", New Autodesk.AutoCAD.Geometry.Point2d(intervalResults.Value, intervalResults.Value))
                        If oldSnpMod = 0 Then SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> SnapMode Temporarily Turned On ...", True)
                        '
                        Dim pntoptFirst As New PromptPointOptions(vbCrLf & "DS> First Corner:")
                        Dim pntresFirst As PromptPointResult = SupExtEditor.ActEdt.GetPoint(pntoptFirst)
                        If pntresFirst.Status = PromptStatus.OK Then
                            Dim pntoptOther As New PromptCornerOptions(vbCrLf & "DS> Other Corner:", pntresFirst.Value)
                            Dim pntresOther As PromptPointResult = SupExtEditor.ActEdt.GetCorner(pntoptOther)
                            If pntresOther.Status = PromptStatus.OK Then
                                'Save Grid File Request
                                Using tmpSFD As New System.Windows.Forms.SaveFileDialog
                                    ' The filter list comes from the grid export formats.
                                    ' Whichever filter the user selects later decides the output
                                    ' option passed to SaveFile.
                                    tmpSFD.Filter = DotNetSupp.GenSystem.ExtFilters(GridSupport.GrdExportFilters)
                                    tmpSFD.Title = "Select Text File"
                                    If tmpSFD.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                                        Dim grdFname As String = tmpSFD.FileName
                                        '
                                        Dim newExts As New Extents3d
                                        newExts.AddPoint(pntresFirst.Value)
                                        newExts.AddPoint(pntresOther.Value)
                                        '
                                        Dim startTime As Date = Now
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Creating GridSurface File ... ", False)
                                        DotNetSupp.GenSystem.DoEvents()
                                        '
                                        Surfaces.Activate(surExt.SurNam)
                                        Dim ssrTris As List(Of Triangle) = Surfaces.GetTriangles(surExt.SurNam)
                                        ' The grid covers the picked rectangle at the chosen
                                        ' spacing and is named with a fresh date-time key.
                                        Dim gsaOut As New SurfaceModel.GridSurface(DotNetSupp.GenDateTime.DateTimeKey(Nothing), newExts, intervalResults.Value)
                                        For Each ssrTri As Triangle In ssrTris
                                            ' Every surface triangle is applied to the grid,
                                            ' including triangles entirely outside the rectangle.
                                            gsaOut.ApplyTriangle(ssrTri.PointA, ssrTri.PointB, ssrTri.PointC)
                                        Next
                                        Dim outOpt As Integer = GridSupport.GrdOutputOption(DotNetSupp.GenForms.FilterString(tmpSFD))
                                        ' IsValid is set just before saving, and EchoOutput is
                                        ' turned off, so SaveFile runs without its own echo and
                                        ' only the timing message below reports progress.
                                        gsaOut.IsValid = True
                                        gsaOut.EchoOutput = False
                                        gsaOut.SaveFile(grdFname, outOpt)
                                        gsaOut = Nothing
                                        Surfaces.Deactivate()
                                        '
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Creating GridSurface File ... " & Now.Subtract(startTime).TotalSeconds.ToString("0.000 Seconds"), True)
                                        DotNetSupp.GenSystem.DoEvents()
                                    End If
                                End Using
                            End If
                        End If
                        'Restore Snap Variables
                        Core.Application.SetSystemVariable("SNAPUNIT", oldSnpUnt)
                        ' Snap mode is restored last. This runs whenever an interval was accepted,
                        ' whatever happened with the corners or the file dialog.
                        Core.Application.SetSystemVariable("SNAPMODE", oldSnpMod)
                    End If
                End If
            End If
            myT.Commit()
        End Using
    End Sub
#End Region
End Module
