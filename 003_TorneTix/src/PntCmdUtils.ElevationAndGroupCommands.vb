' Two interactive commands edit survey points inside one transaction on the active database, which
' is committed when the command ends. Elevation selects points, reports their current elevation
' range and applies one of five methods: a fixed value, snapped objects, an offset from a
' reference point, a chosen surface, or a vertical shift. GroupCommands highlights, lists or
' purges point groups whose names match a wildcard pattern, or sorts selected points into groups
' named for their position relative to a surface. Each keyword chosen is written to the registry
' under "C3DTools" and read back as the next run's default.
Partial Public Module PntCmdUtils

    Public Sub Elevation()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        ' The transaction spans selection, prompts and edits and is committed unconditionally at
        ' the end, including when nothing was selected or a prompt was cancelled.
        Using myT As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim sPnt As List(Of SurveyPoint) = Points.SelectPoints("")
            If sPnt.Count > 0 Then
                ' Seeds are the opposite extremes, so the first point replaces both; points at
                ' 10.1 and 12.3 give the range "10.10 > 12.30".
                Dim minVal As Double = Double.MaxValue
                Dim maxVal As Double = Double.MinValue
                For Each eacPnt In sPnt
                    minVal = Math.Min(minVal, eacPnt.Elevation)
                    maxVal = Math.Max(maxVal, eacPnt.Elevation)
                Next
                Dim strRng As String = Format(minVal, "0.00") & " > " & Format(maxVal, "0.00")
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Range: " & strRng, True)

                'get option
                Dim prmOpt As New Autodesk.AutoCAD.EditorInput.PromptKeywordOptions(vbCrLf & "DS> Set Elevations:")
                prmOpt.Keywords.Add("Absolute")
                prmOpt.Keywords.Add("Objects")
                prmOpt.Keywords.Add("Relative")
                prmOpt.Keywords.Add("Surface")
                prmOpt.Keywords.Add("Vertical")
                ' With AllowNone, pressing Enter is accepted so the remembered default can be
                ' taken without typing it.
                prmOpt.AllowNone = True
                ' Falls back to "Vertical" when no earlier choice is stored.
                prmOpt.Keywords.Default = CStr(DotNetSupp.GenRegistry.RegGetValue("C3DTools", "PntEdtElv", "MthOpt", "Vertical"))
                Dim prmRes As Autodesk.AutoCAD.EditorInput.PromptResult = SupExtEditor.ActEdt.GetKeywords(prmOpt)
                ' Both OK and Keyword statuses are accepted so either way of answering reaches the
                ' method selection; anything else skips all edits.
                If prmRes.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK _
                    Or prmRes.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.Keyword Then
                    ' Stored before the method runs, so it becomes the default even if a later
                    ' prompt in that method is cancelled.
                    DotNetSupp.GenRegistry.RegPutValue("C3DTools", "PntEdtElv", "MthOpt", prmRes.StringResult)

                    Select Case prmRes.StringResult

                        Case "Absolute"
                            Dim prmOb As New Autodesk.AutoCAD.EditorInput.PromptDoubleOptions(vbCrLf & "DS> New Elevation:")
                            ' Every selected point gets the same elevation; cancelling leaves all
                            ' points unchanged.
                            Dim prmDb As Autodesk.AutoCAD.EditorInput.PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(prmOb)
                            If prmDb.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                                For Each eacPnt In sPnt
                                    Points.SetElevation(eacPnt, prmDb.Value)
                                Next eacPnt
                            End If

                        Case "Objects"
                            For Each eacPoint In sPnt
                                ' One snap prompt per point, starting at that point's location;
                                ' only the Z of the picked location is used, and its X and Y are
                                ' ignored.
                                Dim newPnt As Autodesk.AutoCAD.Geometry.Point3d = SupExtEditor.GetOsnap(SupExtEditor.ActEdt, eacPoint.Location, "", False)
                                ' If no valid point comes back, that point keeps its elevation and
                                ' the loop moves on to the next point.
                                If SupExtPoint3d.IsValid(newPnt) Then
                                    Points.SetElevation(eacPoint, newPnt.Z)
                                End If
                            Next eacPoint

                        Case "Relative"
                            'characterstics for elevation offset
                            Dim strOpt As String = CStr(DotNetSupp.GenRegistry.RegGetValue("C3DTools", "PntEdtElv", "RelOpt", "Grade"))
                            'set reference point
                            Dim pikPnt As Points.PickPoint = Points.SelectPoint("DS> Reference Point:", Nothing)
                            ' Without a valid reference point, no point is changed.
                            If pikPnt.ValPik Then
                                Dim pikDon As Boolean = False
                                ' Loops so a keyword answer switches the mode and asks again with
                                ' the new label; only an entered value or a cancel ends the loop.
                                While pikDon = False
                                    'ask elve characterstic
                                    Dim strGrd As String = ""
                                    Select Case strOpt
                                        Case "Grade" : strGrd = "Percent Grade"
                                        Case "Ratio" : strGrd = "Ratio To One"
                                        Case "Slope" : strGrd = "Degree of Slope"
                                        Case "Vertical" : strGrd = "Vertical Difference"
                                    End Select
                                    'get value
                                    Dim prmOp As New Autodesk.AutoCAD.EditorInput.PromptDoubleOptions(vbCrLf & "DS> " & strGrd & ":")
                                    prmOp.Keywords.Add("Grade")
                                    prmOp.Keywords.Add("Slope")
                                    prmOp.Keywords.Add("Ratio")
                                    prmOp.Keywords.Add("Vertical")
                                    prmOp.Keywords.Default = strOpt
                                    ' Rejecting zero also keeps the Ratio mode from dividing by
                                    ' zero; negative values are allowed and lower the points
                                    ' relative to the reference.
                                    prmOp.AllowZero = False
                                    Dim prmDb As Autodesk.AutoCAD.EditorInput.PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(prmOp)
                                    If prmDb.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.Keyword Then
                                        ' The keyword becomes the new mode and the loop asks
                                        ' again.
                                        strOpt = prmDb.StringResult
                                    ElseIf prmDb.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                                        'write out vertical
                                        For Each eacPnt In sPnt
                                            ' Each point's offset scales with its distance from
                                            ' the reference point, measured by DistanceTo with its
                                            ' third argument set to False.
                                            Dim locDis As Double = SupExtPoint3d.DistanceTo(pikPnt.PntLoc, eacPnt.Location, False)
                                            Dim vrtLoc As Double = pikPnt.PntLoc.Z
                                            Select Case strOpt
                                                ' Example with distance 50 and value 2: Grade adds
                                                ' 50*0.02 = 1.0, Ratio adds 50/2 = 25, Slope adds
                                                ' 50*tan(2°), and Vertical adds 2 whatever the
                                                ' distance.
                                                Case "Grade" : vrtLoc += locDis * (prmDb.Value / 100)
                                                Case "Ratio" : vrtLoc += locDis / prmDb.Value
                                                Case "Slope" : vrtLoc += locDis * Math.Tan(DotNetSupp.GenDouble.ToRadians(prmDb.Value))
                                                Case "Vertical" : vrtLoc += prmDb.Value
                                            End Select
                                            ' Points whose elevation already equals the computed
                                            ' value exactly are not rewritten.
                                            If eacPnt.Location.Z.Equals(vrtLoc) = False Then
                                                Points.SetElevation(eacPnt, vrtLoc)
                                            End If
                                        Next eacPnt
                                        'done option
                                        pikDon = True
                                    ElseIf prmDb.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.Cancel Then
                                        pikDon = True
                                    End If
                                End While

                            End If
                            ' Saved whether or not a reference point was picked, so the last mode
                            ' shown becomes the next default.
                            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "PntEdtElv", "RelOpt", strOpt)

                        Case "Surface"
                            'get names 
                            Dim namLst As New List(Of String)(SupExtDictionary.KeyArray(Surfaces.GetNameDict()))
                            If namLst.Count > 0 Then
                                Dim surNam As String = ""
                                ' The list and its prompt appear only when there is a choice to
                                ' make; a single surface is taken without asking.
                                If namLst.Count > 1 Then
                                    'list to current screen
                                    SupExtEditor.ShowTextScreen(SupExtEditor.ActEdt)
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "Defined Surfaces:", True)
                                    For idx As Integer = 1 To namLst.Count Step 1
                                        ' Numbering starts at 1 for display, so a typed number n
                                        ' maps to list index n - 1.
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, idx.ToString.PadLeft(3) & ". " & namLst(idx - 1), True)
                                    Next
                                    'set option
                                    Dim prmOp As New Autodesk.AutoCAD.EditorInput.PromptIntegerOptions(vbCrLf & "DS> Surface:")
                                    Dim prmDb As Autodesk.AutoCAD.EditorInput.PromptIntegerResult = SupExtEditor.ActEdt.GetInteger(prmOp)
                                    ' An out-of-range number or a cancel leaves surNam empty,
                                    ' which skips elevating below.
                                    If prmDb.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK _
                                        AndAlso prmDb.Value >= 1 AndAlso prmDb.Value <= namLst.Count Then
                                        surNam = namLst(prmDb.Value - 1)
                                    End If
                                Else
                                    surNam = namLst(0) : SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Only one surface, selection automatic.", True)
                                End If

                                'elevate
                                If DotNetSupp.GenStrings.IsValid(surNam) Then
                                    'get points 
                                    Dim surPts As New List(Of Autodesk.AutoCAD.Geometry.Point3d)
                                    For Each eacPnt In sPnt
                                        surPts.Add(eacPnt.Location)
                                    Next
                                    'elevate
                                    Surfaces.ElevatePoints(surPts, surNam)
                                    'assign
                                    For pIdx As Integer = 0 To sPnt.Count - 1 Step 1
                                        ' Pairing by index relies on surPts being built in the
                                        ' same order as sPnt and keeping that order through
                                        ' ElevatePoints.
                                        Points.SetElevation(sPnt(pIdx), surPts(pIdx).Z)
                                    Next
                                    ' The count reported is every selected point, including any
                                    ' whose elevation did not change.
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & surPts.Count & ") Points Updated.", True)
                                End If
                            Else
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Surfaces Defined !!!", True)
                            End If

                        Case "Vertical"
                            'set option
                            Dim prmOp As New Autodesk.AutoCAD.EditorInput.PromptDoubleOptions(vbCrLf & "DS> Vert Offset:")
                            ' Zero is rejected at the prompt because it would leave every point
                            ' where it is.
                            prmOp.AllowZero = False
                            Dim prmDb As Autodesk.AutoCAD.EditorInput.PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(prmOp)
                            If prmDb.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                                For Each eacPnt In sPnt
                                    ' The offset is added to each point's own current elevation,
                                    ' so the differences between the points are kept.
                                    Points.SetElevation(eacPnt, eacPnt.Elevation + prmDb.Value)
                                Next eacPnt
                            End If

                    End Select

                End If
            End If
            myT.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Unlike Elevation, this command starts its transaction only after a keyword has been
    ''' accepted.
    ''' </summary>
    Public Sub GroupCommands()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        'get option
        Dim regHme As String = "PntGrpCmd"
        Dim prmOpt As New Autodesk.AutoCAD.EditorInput.PromptKeywordOptions(vbCrLf & "DS> Option ")
        prmOpt.Keywords.Add("Highlight")
        prmOpt.Keywords.Add("Numbers")
        prmOpt.Keywords.Add("Purge")
        prmOpt.Keywords.Add("Surface")
        prmOpt.Keywords.Default = CStr(DotNetSupp.GenRegistry.RegGetValue("C3DTools", regHme, "PriOpt", "Numbers"))
        Dim prmRes As Autodesk.AutoCAD.EditorInput.PromptResult = SupExtEditor.ActEdt.GetKeywords(prmOpt)
        ' AllowNone is not set here, so only an OK status proceeds; a cancel leaves the stored
        ' default unchanged and does no work.
        If prmRes.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", regHme, "PriOpt", prmRes.StringResult)

            'strt transaction
            Using myT As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                'get which one
                Select Case prmRes.StringResult

                    Case "Highlight"
                        Dim hglLst As New List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)
                        Dim prmOb As New Autodesk.AutoCAD.EditorInput.PromptStringOptions(vbCrLf & "DS> Groups Matching:")
                        ' The default "*" matches every group name under Like.
                        prmOb.DefaultValue = "*"
                        Dim prmRv As Autodesk.AutoCAD.EditorInput.PromptResult = SupExtEditor.ActEdt.GetString(prmOb)
                        If prmRv.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                            Dim pikStr As String = prmRv.StringResult
                            For Each eacNam In Points.GroupNames
                                ' Both sides are upper-cased, so this match ignores case; Like
                                ' treats * ? # and [ ] in the entered text as pattern characters.
                                If eacNam.ToUpper Like pikStr.ToUpper Then
                                    Dim grpObs As List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId) = Points.GroupObjectIds(eacNam)
                                    For Each eacObj In grpObs
                                        ' Object ids from every matching group are gathered into
                                        ' one list, which then becomes the editor's selection.
                                        SupExtObjectId.CheckAdd(hglLst, eacObj)
                                    Next
                                End If
                            Next
                            'set
                            SupExtEditor.SetSelection(SupExtEditor.ActEdt, hglLst)
                        End If

                    Case "Numbers"
                        'get names
                        Dim prmOb As New Autodesk.AutoCAD.EditorInput.PromptStringOptions(vbCrLf & "DS> Groups Matching:")
                        prmOb.DefaultValue = "*"
                        Dim prmRv As Autodesk.AutoCAD.EditorInput.PromptResult = SupExtEditor.ActEdt.GetString(prmOb)
                        If prmRv.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                            Dim namLst As New List(Of String)
                            Dim pikStr As String = prmRv.StringResult
                            For Each eacNam In Points.GroupNames
                                ' Unlike Highlight, the names are not upper-cased here, so
                                ' matching follows the Like comparison mode as it stands.
                                If eacNam Like pikStr Then
                                    Dim rangeStr As String = Points.GroupRange(eacNam)
                                    ' A group with no points has no valid range string, so a
                                    ' placeholder is shown in its place.
                                    If DotNetSupp.GenStrings.IsValid(rangeStr) = False Then
                                        rangeStr = "(No Points)"
                                    End If
                                    namLst.Add("DS> " & eacNam & ": " & rangeStr)
                                End If
                            Next
                            ' Every line starts with the same "DS> " prefix, so the sort orders
                            ' the output by group name.
                            namLst.Sort()
                            For Each eacLine In namLst
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, eacLine, True)
                            Next
                        End If

                    Case "Purge"
                        'get names
                        Dim prmOb As New Autodesk.AutoCAD.EditorInput.PromptStringOptions(vbCrLf & "DS> Groups Matching:")
                        prmOb.DefaultValue = "*"
                        Dim prmRv As Autodesk.AutoCAD.EditorInput.PromptResult = SupExtEditor.ActEdt.GetString(prmOb)
                        If prmRv.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                            Dim pikStr As String = prmRv.StringResult
                            For Each eacNam In Points.GroupNames
                                ' With the default "*", every group returned by GroupNames is
                                ' deleted.
                                If eacNam Like pikStr Then
                                    Points.GroupDelete(eacNam)
                                End If
                            Next
                        End If

                    Case "Surface"
                        'get points
                        Dim pntLst As List(Of SurveyPoint) = Points.SelectPoints("")
                        If pntLst.Count > 0 Then
                            Dim surInf As Surfaces.SurfaceInfo = Surfaces.EditorSelect()
                            If surInf.ValRes Then
                                ' The drawing's decimal precision sets how close to the surface a
                                ' point must be to count as equal.
                                Dim decVal As Integer = SupExtEditor.Decimals(SupExtEditor.ActEdt)
                                ' The chosen surface is activated before any elevation is sampled
                                ' from it.
                                Surfaces.Activate(surInf.SurNam)
                                'assign names
                                Dim namDic As New Dictionary(Of String, List(Of String))
                                For Each eacPnt In pntLst
                                    'calc elevation difference
                                    Dim surNam As String = ""
                                    Dim locElv As Double = Surfaces.ElevAtPoint(eacPnt.Location, surInf.SurNam)
                                    Dim vrtDif As Double = DotNetSupp.GenDouble.Subtract(eacPnt.Elevation, locElv)
                                    ' Example with decVal 2 and a surface elevation of 10.000: a
                                    ' point at 10.004 rounds its difference to 0.00 and goes to
                                    ' "-EQUALS", a point at 10.02 goes to "-ABOVE", and one at
                                    ' 9.98 goes to "-BELOW".
                                    If DotNetSupp.GenDouble.RoundTo(vrtDif, decVal).Equals(0.0) Then
                                        surNam = surInf.SurNam & "-EQUALS"
                                    ElseIf vrtDif > 0 Then
                                        surNam = surInf.SurNam & "-ABOVE"
                                    ElseIf vrtDif < 0 Then
                                        surNam = surInf.SurNam & "-BELOW"
                                    End If
                                    ' Point identifiers are collected per group name, so each
                                    ' group is created and filled once.
                                    If namDic.ContainsKey(surNam) = False Then
                                        namDic.Add(surNam, New List(Of String)({eacPnt.Point}))
                                    Else
                                        namDic.Item(surNam).Add(eacPnt.Point)
                                    End If
                                Next
                                'assign
                                If namDic.Count > 0 Then
                                    For Each pairVal In namDic
                                        ' The group is created before its points are added, using
                                        ' each suffixed surface name as the group name.
                                        Points.GroupAdd(pairVal.Key)
                                        Points.GroupPointsAdd(pairVal.Key, pairVal.Value)
                                    Next
                                End If
                            End If
                        End If

                End Select

                'done
                myT.Commit()
            End Using
        End If

    End Sub

End Module
