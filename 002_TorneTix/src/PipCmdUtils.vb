' Provides three interactive Civil 3D pipe commands and the hover preview that one of them uses.
' Connect chains the selected pipes by plan position and builds a feature line through them. Each
' vertex takes the chosen elevation at a pipe end, and the line steps wherever adjoining pipe ends
' differ in height. QuickEdit loops over picks on a pipe or its profile-view part and edits the
' start invert, the grade or the end invert depending on where along the pipe the pick falls, then
' adjusts connected structure sumps. SegmentProps applies one diameter or one slope to every
' selected pipe. PipeHoverCallBack is attached to the editor's PointMonitor only while QuickEdit
' runs and previews the same start, middle and end bands, so the percentage bands in both places
' must stay identical; the last choices of each command persist in registry values under C3DTools.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Entity = Autodesk.AutoCAD.DatabaseServices.Entity

Public Module PipCmdUtils
    ''' <summary>
    ''' Needs at least two pipes; a smaller selection only echoes a message. All pipes are read, and
    ''' the feature line is created, inside one transaction that commits at the end.
    ''' </summary>
    Sub Connect()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim pipIdColPip As List(Of ObjectId) = ComPipes.PipesSelect(SupExtEditor.ActEdt)

        If pipIdColPip.Count > 1 Then
            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Total of [" & pipIdColPip.Count.ToString & "] pipes found.")
            ' The default keyword is the last one stored in the registry, falling back to "Invert"
            ' the first time.
            Dim optStr As New PromptKeywordOptions("" & vbCrLf & "DS> Elevations:")
            optStr.Keywords.Add("Bottom")
            optStr.Keywords.Add("Center")
            optStr.Keywords.Add("Invert")
            optStr.Keywords.Add("Obvert")
            optStr.Keywords.Add("Top")
            optStr.Keywords.Default =
                CStr(DotNetSupp.GenRegistry.RegGetValue("C3DTools",
                                             "PipConFea",
                                             "PriOpt",
                                             "Invert"))
            Dim pipStr As PromptResult = SupExtEditor.ActEdt.GetKeywords(optStr)
            If pipStr.Status = PromptStatus.OK Then

                Dim pllPnt As New List(Of Vertex3d)
                Dim prmPipIdB As ObjectId = ObjectId.Null
                ' Only the first letter of the keyword reaches ComPipes.Elevation, so the keywords
                ' must keep distinct initials (B, C, I, O, T); the choice is saved to the registry
                ' only after an OK reply.
                Dim typCon As String = pipStr.StringResult.Substring(0, 1)
                DotNetSupp.GenRegistry.RegPutValue("C3DTools",
                                        "PipConFea",
                                        "PriOpt",
                                        pipStr.StringResult)

                Using pipTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Dim pntColBeg As New List(Of Point3d)
                    Dim segColAll As New List(Of Segment)
                    For iteNum1 As Integer = 0 To pipIdColPip.Count - 1
                        Dim pipTmp As Pipe = pipIdColPip(iteNum1).GetObject(OpenMode.ForRead)
                        ' Each pipe is flattened to 2D with zero bulge so JoinVectors chains the
                        ' pipes purely by plan position; bulge only comes back later, when the
                        ' elevated segment is built.
                        segColAll.Add(
                            New Segment(SupExtPoint2d.To3D(SupExtPoint3d.To2D(pipTmp.StartPoint)),
                                        SupExtPoint2d.To3D(SupExtPoint3d.To2D(pipTmp.EndPoint)),
                                        0))
                        SupExtPoint3d.CheckAdd(pntColBeg, pipTmp.StartPoint)
                        SupExtPoint3d.CheckAdd(pntColBeg, pipTmp.EndPoint)
                    Next
                    ' Only the first chain returned by JoinVectors is used, so selected pipes not
                    ' connected to it add nothing; the order of its points fixes the order of the
                    ' feature line vertices.
                    Dim pntColSrc As List(Of Point3d) = SegmentList.JoinVectors(segColAll).Item(0)

                    ' Each consecutive pair of chain points is one plan span, and all selected
                    ' pipes are searched for the one lying on it.
                    For iteNum2 As Integer = 0 To pntColSrc.Count - 2
                        Dim segReg As New Segment(pntColSrc.Item(iteNum2), pntColSrc.Item(iteNum2 + 1))

                        For iteNum3 As Integer = 0 To pipIdColPip.Count - 1
                            Dim pipTmp As Pipe = pipIdColPip(iteNum3).GetObject(OpenMode.ForRead)
                            Dim pnt3dStr As Point3d = pipTmp.StartPoint
                            ' The start end is evaluated with "B" and the end with "E", both at
                            ' the chosen level type; the resulting 3D segment keeps the pipe's own
                            ' bulge.
                            SupExtPoint3d.SetElevAbsolute(pnt3dStr, ComPipes.Elevation(pipTmp, "B", typCon))
                            Dim pnt3dEnd As Point3d = pipTmp.EndPoint
                            SupExtPoint3d.SetElevAbsolute(pnt3dEnd, ComPipes.Elevation(pipTmp, "E", typCon))
                            Dim segPrj As New Segment(pnt3dStr, pnt3dEnd, ComPipes.Bulge(pipTmp))
                            ' Compare2d gives 1 for the same direction and -1 for the opposite
                            ' one; reversing makes elevations follow the chain rather than the
                            ' pipe's drawing direction. For example, a pipe drawn from B back to A
                            ' on a chain running A→B is flipped so that its A-end elevation comes
                            ' first.
                            Dim intPat As Integer = segReg.Compare2d(segPrj)
                            If intPat = -1 Then
                                segPrj = segPrj.Reversed
                                intPat = 1
                            End If
                            If intPat = 1 Then
                                ' Only the first matched pipe adds its own start vertex; every
                                ' later pipe relies on the previous end vertex already standing at
                                ' the shared point.
                                If pllPnt.Count = 0 Then pllPnt.Add(New Vertex3d(segPrj.BegPnt, segPrj.BulFac))
                                ' The Z values are compared exactly. If the previous pipe ended at
                                ' 100.00 and this one starts at 99.80 at the same structure, an
                                ' extra zero-bulge vertex at 99.80, moved by Nudged with 0.0001,
                                ' is inserted so the line shows a near-vertical drop rather than a
                                ' sloped run. Any difference at all, even rounding noise, adds
                                ' such a vertex.
                                If Not segPrj.BegPnt.Z.Equals(pllPnt(pllPnt.Count - 1).Point.Z) Then
                                    pllPnt.Add(New Vertex3d(SupExtPoint3d.Nudged(segPrj.BegPnt, 0.0001), 0))
                                End If
                                pllPnt.Add(New Vertex3d(segPrj.EndPnt, segPrj.BulFac))
                                ' The search stops at the first matching pipe, so a span is added
                                ' at most once.
                                Exit For
                            End If
                        Next
                    Next

                    ' A span with no matching pipe adds no vertices, so the line runs straight
                    ' from the last vertex to the next matched pipe's end.
                    CivFeature.FeatureAdd(pllPnt, "", "", False)

                    pipTrx.Commit()
                End Using

            End If
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Insufficient number of pipes selected !!!", True)
        End If

    End Sub

    ''' <summary>
    ''' The loop ends when the pick prompt returns anything but OK. Each successful pick commits its
    ''' own transaction, so earlier edits stay even when a later prompt is cancelled.
    ''' </summary>
    Sub QuickEdit()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' The hover handler is attached before the Try; the Finally removes it, turns forced
        ' picking off and clears drawn markers even if an exception leaves the loop.
        AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.PointMonitor,
            AddressOf PipeHoverCallBack

        Try
        ' Forced picking lets the point monitor report the entities under the cursor, which the
        ' hover callback depends on.
        SupExtEditor.ActEdt.TurnForcedPickOn()
        Dim intBrk As Boolean = False
        Do Until intBrk

            Dim sekOpt As New PromptEntityOptions(vbLf & "DS> Select Pipe At Desired Position:")
            sekOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
            ' The exact-match class filters limit picks to profile-view parts and pipes.
            sekOpt.AddAllowedClass(GetType(ProfileViewPart), True)
            sekOpt.AddAllowedClass(GetType(Pipe), True)
            Dim pipDat As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(sekOpt)

            If pipDat.Status = PromptStatus.OK Then

                Dim pipIdB As ObjectId = pipDat.ObjectId
                Dim seePnt As Point3d = pipDat.PickedPoint

                Using pipTrx As Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
                    Dim pipSel As Entity = pipIdB.GetObject(OpenMode.ForRead)
                    ' Any other type name skips the edit, but the transaction still commits.
                    Dim strObj As String = DotNetSupp.GenStrings.SplitLast(pipSel.GetType.Name, "")

                    If strObj = "Pipe" Or strObj = "ProfileViewPart" Then

                        Dim dblPer As Double = 0
                        Dim pipBjc As Pipe = Nothing

                        If strObj = "Pipe" Then

                            pipBjc = pipSel
                            ' The pick position is expressed as a percentage of the pipe's 2D
                            ' center-to-center length, measured from the start point. A pipe 200
                            ' long picked 150 from its start gives 75%. A pick beyond either end
                            ' can give a value above 100, which matches no Case and changes
                            ' nothing.
                            dblPer = SupExtMath.Distance(pipBjc.StartPoint, seePnt, False) / pipBjc.Length2DCenterToCenter * 100

                        Else

                            Dim pipPve As ProfileViewPart = pipSel
                            Dim pipEnt As Entity = pipPve.ModelPartId.GetObject(OpenMode.ForRead)

                            If DotNetSupp.GenStrings.SplitLast(pipEnt.GetType.Name, "") = "Pipe" Then
                                pipBjc = pipEnt
                                Dim extBox As Extents3d = pipPve.GeometricExtents
                                ' In a profile view the percentage runs across the part's extents
                                ' from the left edge (minimum X). The left edge is treated as the
                                ' pipe's start.
                                dblPer = ((seePnt.X - extBox.MinPoint.X) / SupExtExtents3d.Width(extBox)) * 100
                            End If

                        End If

                        If pipBjc IsNot Nothing Then

                            ' The pipe is upgraded to write only once a pipe is known to be
                            ' picked.
                            pipBjc.UpgradeOpen()
                            Dim blnMDf As Boolean = False
                            ' These Z values are captured before any edit so the catch basin
                            ' branch can later shift sumps by the exact change.
                            Dim dblZStr As Double = pipBjc.StartPoint.Z
                            Dim dblZEnd As Double = pipBjc.EndPoint.Z
                            ' The grade in percent becomes the default of the grade prompt; when
                            ' the end is lower than the start, it is passed through Inverted
                            ' first.
                            Dim dblGra As Double = pipBjc.Slope * 100
                            If pipBjc.EndPoint.Z < pipBjc.StartPoint.Z Then
                                dblGra = DotNetSupp.GenDouble.Inverted(dblGra)
                            End If

                            ' The bands apply to the value rounded to one decimal, which closes
                            ' the gaps between them. 14.94 becomes 14.9 (begin invert), 14.96
                            ' becomes 15.0 (grade), and 85.06 becomes 85.1 (end invert).
                            Select Case CDbl(Math.Round(dblPer, 1))
                                Case 0 To 14.9

                                    Dim dblLvlOpt As New PromptDoubleOptions("" & vbCrLf & "DS> Begin Invert:")
                                    ' The invert is the centerline Z minus half the inner height,
                                    ' and the entered value is turned back into a centerline Z.
                                    ' With a centerline at 101.00 and an inner height of 1.00, the
                                    ' default is 100.50, and entering 100.20 sets the start Z to
                                    ' 100.70.
                                    dblLvlOpt.DefaultValue = pipBjc.StartPoint.Z - (pipBjc.InnerHeight * 0.5)
                                    Dim dblLvl As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(dblLvlOpt)
                                    If dblLvl.Status = PromptStatus.OK Then
                                        Dim dblZVal As Double = dblLvl.Value + (pipBjc.InnerHeight * 0.5)
                                        pipBjc.StartPoint = New Point3d(pipBjc.StartPoint.X, pipBjc.StartPoint.Y, dblZVal)
                                        blnMDf = True
                                    End If

                                Case 15 To 85

                                    ' The end nearer the pick stays fixed: a pick at 30% holds the
                                    ' start and moves the end, while a pick at 70% holds the end.
                                    Dim txtRef As String = CStr(IIf(Math.Round(dblPer, 1) < 50, "Start", "End"))
                                    Dim dblSlpOpt As New PromptDoubleOptions("" & vbCrLf & "DS> Overall Grade (Hold " & txtRef & "):")
                                    dblSlpOpt.DefaultValue = dblGra
                                    Dim dblSlp As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(dblSlpOpt)
                                    If dblSlp.Status = PromptStatus.OK Then
                                        ' The entered percent is passed through DivideBy with 100
                                        ' before being applied as a slope.
                                        Dim dblSlpFin As Double = DotNetSupp.GenDouble.DivideBy(dblSlp.Value, 100)
                                        If Math.Round(dblPer, 1) < 50 Then
                                            pipBjc.SetSlopeHoldStart(dblSlpFin)
                                            blnMDf = True
                                        Else
                                            pipBjc.SetSlopeHoldEnd(dblSlpFin)
                                            blnMDf = True
                                        End If
                                    End If

                                Case 85.1 To 100

                                    Dim dblLvlOpt As New PromptDoubleOptions("" & vbCrLf & "DS> Ending Invert:")
                                    dblLvlOpt.DefaultValue = pipBjc.EndPoint.Z - (pipBjc.InnerHeight * 0.5)
                                    Dim dblLvl As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(dblLvlOpt)
                                    If dblLvl.Status = PromptStatus.OK Then
                                        Dim dblZVal As Double = dblLvl.Value + (pipBjc.InnerHeight * 0.5)
                                        pipBjc.EndPoint = New Point3d(pipBjc.EndPoint.X, pipBjc.EndPoint.Y, dblZVal)
                                        blnMDf = True
                                    End If

                            End Select

                            ' Structures are checked only after a change. Each end is handled on
                            ' its own, and an end without a valid structure id is skipped.
                            If blnMDf = True Then
                                If pipBjc.StartStructureId.IsValid Then
                                    Dim strBeg As [Structure] = pipBjc.StartStructureId.GetObject(OpenMode.ForWrite)
                                    ' A pipe top above the rim only produces a warning; the rim is
                                    ' left unchanged.
                                    If ComPipes.StartTop(pipBjc) > strBeg.RimElevation Then
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Warning: Pipe start higher than starting structure rim !!!", True)
                                    End If
                                    ' When the pipe bottom falls below the sump, most structures
                                    ' get sump = pipe bottom minus floor thickness, and sanitary
                                    ' rim drops use zero thickness. Circular catch basins instead
                                    ' shift the sump by the pipe's own start movement, so a start
                                    ' lowered 0.30 lowers the sump 0.30. A hold-end grade edit
                                    ' moves the start too, so it can trigger this branch.
                                    If ComPipes.StartBottom(pipBjc) < strBeg.SumpElevation Then
                                        If strBeg.PartType <> PartType.StandardStormCircularCatchbasin Then
                                            Dim dblThk As Double = 0
                                            If strBeg.PartType <> PartType.StandardSanitaryRimDrop Then
                                                dblThk = strBeg.FloorThickness
                                            End If
                                            strBeg.SumpElevation = ComPipes.StartBottom(pipBjc) - dblThk
                                        Else
                                            strBeg.SumpElevation += (pipBjc.StartPoint.Z - dblZStr)
                                        End If
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Pipe start lower than begin structure, sump lowered !!!", True)
                                    End If
                                End If

                                ' Mirrors the start-structure logic with EndTop, EndBottom and the
                                ' change in end Z.
                                If pipBjc.EndStructureId.IsValid Then
                                    Dim strFin As [Structure] = pipBjc.EndStructureId.GetObject(OpenMode.ForWrite)
                                    If ComPipes.EndTop(pipBjc) > strFin.RimElevation Then
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Warning: Pipe end higher than ending structure rim !!!", True)
                                    End If
                                    If ComPipes.EndBottom(pipBjc) < strFin.SumpElevation Then
                                        If strFin.PartType <> PartType.StandardStormCircularCatchbasin Then
                                            Dim dblThk As Double = 0
                                            If strFin.PartType <> PartType.StandardSanitaryRimDrop Then
                                                dblThk = strFin.FloorThickness
                                            End If
                                            strFin.SumpElevation = ComPipes.EndBottom(pipBjc) - dblThk
                                        Else
                                            strFin.SumpElevation += (pipBjc.EndPoint.Z - dblZEnd)
                                        End If
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Pipe End lower than begin structure, sump lowered !!!", True)
                                    End If
                                End If
                            End If

                        End If

                    End If

                    ' The transaction commits even when nothing was changed.
                    pipTrx.Commit()
                End Using

            Else
                ' Any non-OK status, such as a cancel or an empty reply, ends the loop.
                intBrk = True
            End If

        Loop

        Finally
        SupExtEditor.ActEdt.TurnForcedPickOff()
        SupExtEditor.DrawClear(SupExtEditor.ActEdt)
        RemoveHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.PointMonitor,
            AddressOf PipeHoverCallBack
        End Try

    End Sub

    ''' <summary>
    ''' An empty selection does nothing and gives no message. Each branch writes every pipe inside
    ''' one transaction that commits at the end.
    ''' </summary>
    Sub SegmentProps()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim pipIdColPip As List(Of ObjectId) = ComPipes.PipesSelect(SupExtEditor.ActEdt)

        If pipIdColPip.Count > 0 Then
            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Total of [" & pipIdColPip.Count.ToString & "] pipes found.")
            Dim optStr As New PromptKeywordOptions("" & vbCrLf & "DS> Option:")
            optStr.Keywords.Add("Diameter")
            optStr.Keywords.Add("Slope")
            ' The default is the last stored option, or "Diameter" the first time.
            optStr.Keywords.Default =
                CStr(DotNetSupp.GenRegistry.RegGetValue("C3DTools",
                                             "PipSegPrp",
                                             "PriOpt",
                                             "Diameter"))
            Dim pipStr As PromptResult = SupExtEditor.ActEdt.GetKeywords(optStr)
            If pipStr.Status = PromptStatus.OK Then
                DotNetSupp.GenRegistry.RegPutValue("C3DTools",
                                        "PipSegPrp",
                                        "PriOpt",
                                        pipStr.StringResult)
                Using pipTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Select Case pipStr.StringResult.ToUpper
                        Case "DIAMETER"

                            Dim dblDiaOpt As New PromptDoubleOptions("" & vbCrLf & "DS> New Diameter:")
                            ' The default diameter is the last one stored, or 12.0 when none is
                            ' stored.
                            dblDiaOpt.DefaultValue =
                                CDbl(DotNetSupp.GenRegistry.RegGetValue("C3DTools",
                                                             "PipSegPrp",
                                                             "NewDia",
                                                             12.0))
                            Dim dblDia As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(dblDiaOpt)
                            If dblDia.Status = PromptStatus.OK Then
                                For Each pipIdCur As ObjectId In pipIdColPip
                                    Dim pipBjc As Pipe = pipIdCur.GetObject(OpenMode.ForWrite)
                                    ' A pipe whose outer size is not larger than its inner size is
                                    ' skipped without a message.
                                    If pipBjc.OuterDiameterOrWidth > pipBjc.InnerDiameterOrWidth Then
                                        Try
                                            pipBjc.ResizeByInnerDiameterOrWidth(dblDia.Value, False)
                                        Catch ex As InvalidOperationException
                                            MsgBox("An invalid operation error occurred, perhaps the" & vbCrLf & _
                                                "size specified is not available in the parts list?", _
                                                MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, _
                                                "C3D Tools")
                                            ' Exit Select leaves the whole Select on the first
                                            ' failure, so the remaining pipes are untouched. Pipes
                                            ' resized earlier keep their new size because the
                                            ' Commit below still runs.
                                            Exit Select
                                        End Try
                                    End If
                                    ' The diameter is stored on every pass that does not fail, so
                                    ' a failure on the first pipe leaves the old default in place.
                                    DotNetSupp.GenRegistry.RegPutValue("C3DTools",
                                                            "PipSegPrp",
                                                            "NewDia",
                                                            dblDia.Value)
                                Next
                            End If

                        Case "SLOPE"

                            Dim dblSlpOpt As New PromptDoubleOptions("" & vbCrLf & "DS> New Slope:")
                            ' The default is the last stored slope in percent, or 1.0 when none is
                            ' stored.
                            dblSlpOpt.DefaultValue =
                                CDbl(DotNetSupp.GenRegistry.RegGetValue("C3DTools",
                                                             "PipSegPrp",
                                                             "NewSlp",
                                                             1.0))
                            Dim dblSlp As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(dblSlpOpt)
                            If dblSlp.Status = PromptStatus.OK Then

                                Dim optStr2 As New PromptKeywordOptions("" & vbCrLf & "DS> Option:")
                                optStr2.Keywords.Add("Begin")
                                optStr2.Keywords.Add("End")
                                optStr2.Keywords.Default =
                                    CStr(DotNetSupp.GenRegistry.RegGetValue("C3DTools",
                                             "PipSegPrp",
                                             "SlpFix",
                                             "Begin"))
                                Dim pipStr2 As PromptResult = SupExtEditor.ActEdt.GetKeywords(optStr2)
                                If pipStr2.Status = PromptStatus.OK Then
                                    ' The slope and the Begin/End choice are stored only once both
                                    ' prompts are answered.
                                    DotNetSupp.GenRegistry.RegPutValue("C3DTools",
                                                            "PipSegPrp",
                                                            "NewSlp",
                                                            dblSlp.Value)
                                    DotNetSupp.GenRegistry.RegPutValue("C3DTools",
                                                            "PipSegPrp",
                                                            "SlpFix",
                                                            pipStr2.StringResult)
                                    Dim dblSlpFix As Double = DotNetSupp.GenDouble.DivideBy(dblSlp.Value, 100)
                                    For Each pipIdCur As ObjectId In pipIdColPip
                                        Dim pipBjc As Pipe = pipIdCur.GetObject(OpenMode.ForWrite)
                                        ' Begin holds the start elevation; any other keyword holds
                                        ' the end.
                                        If pipStr2.StringResult.StartsWith("B") Then
                                            pipBjc.SetSlopeHoldStart(dblSlpFix)
                                        Else
                                            pipBjc.SetSlopeHoldEnd(dblSlpFix)
                                        End If
                                    Next
                                End If

                            End If

                    End Select
                    pipTrx.Commit()
                End Using
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs on every cursor move while QuickEdit is active. It only draws transient markers and
    ''' sets tooltip text. Its transaction is never committed, so disposal rolls it back and no
    ''' database object is changed.
    ''' </summary>
    Private Sub PipeHoverCallBack(ByVal sender As Object, ByVal e As PointMonitorEventArgs)

        Dim blnFnd As Boolean = False

        Try

            Dim ptrEnt As FullSubentityPath() = e.Context.GetPickedEntities()
            If ptrEnt.Length > 0 Then
                Using cadTrx As Transaction = SupExtEditor.ActEdt.Document.TransactionManager.StartTransaction
                    Dim pipBjc As ObjectId = ObjectId.Null
                    For iteNum1 As Integer = 0 To ptrEnt.Length - 1
                        Dim ptrCur As FullSubentityPath = ptrEnt(iteNum1)
                        ' Only the first object id of each picked path is tested, and the first
                        ' one typed Pipe, ProfileViewPart or Structure is used.
                        Dim objIdCur As ObjectId = ptrCur.GetObjectIds()(0)
                        Dim strObj As String = DotNetSupp.GenStrings.SplitLast(CType(objIdCur.GetObject(OpenMode.ForRead),
                                                                                     Entity).GetType.Name, "")
                        If strObj = "Pipe" Or strObj = "ProfileViewPart" Or strObj = "Structure" Then
                            pipBjc = objIdCur
                            Exit For
                        End If
                    Next
                    If pipBjc.IsValid Then
                        Dim pipEnt As Entity = pipBjc.GetObject(OpenMode.ForRead)
                        Dim strObj As String = DotNetSupp.GenStrings.SplitLast(pipEnt.GetType.Name, "")
                        Dim dblPer As Double = 0
                        If strObj = "Pipe" Or strObj = "ProfileViewPart" Then
                            Dim pipDat As Pipe = Nothing
                            If strObj = "Pipe" Then
                                pipDat = pipEnt
                                ' Uses the same percentage and bands as QuickEdit, so the marker
                                ' shows the edit a click would make; earlier markers are cleared
                                ' before drawing.
                                dblPer = SupExtMath.Distance(pipDat.StartPoint, e.Context.RawPoint, False) / pipDat.Length2DCenterToCenter * 100
                                SupExtEditor.DrawClear(SupExtEditor.ActEdt)

                                Select Case CDbl(Math.Round(dblPer, 1))
                                    Case 0 To 14.9
                                        SupExtEditor.DrawTriangle(SupExtEditor.ActEdt, pipDat.StartPoint, 10)
                                    Case 15 To 85
                                        Dim dblGra As Double = pipDat.Slope * 100
                                        ' The arrow angle is turned 180 degrees when the end is
                                        ' lower than the start; a zero grade shows a dot instead
                                        ' of an arrow.
                                        Dim dblAng As Double = SupExtMath.Azimuth(pipDat.EndPoint, pipDat.StartPoint)
                                        Dim seeMid As Point3d = SupExtPoint3d.HalfWayTo(pipDat.StartPoint, pipDat.EndPoint)
                                        If pipDat.EndPoint.Z < pipDat.StartPoint.Z Then
                                            dblGra = DotNetSupp.GenDouble.Inverted(dblGra)
                                            dblAng += 180
                                        End If
                                        If dblGra = 0 Then
                                            SupExtEditor.DrawDot(SupExtEditor.ActEdt, seeMid, 12)
                                        Else
                                            SupExtEditor.DrawArrow(SupExtEditor.ActEdt, seeMid, dblAng, 10)
                                        End If
                                    Case 85.1 To 100
                                        SupExtEditor.DrawTriangle(SupExtEditor.ActEdt, pipDat.EndPoint, 10)
                                End Select
                            Else
                                Dim pipPve As ProfileViewPart = pipEnt
                                Dim pipEnp As Entity = pipPve.ModelPartId.GetObject(OpenMode.ForRead)
                                If DotNetSupp.GenStrings.SplitLast(pipEnp.GetType.Name, "") = "Pipe" Then
                                    pipDat = pipEnp
                                    Dim extBox As Extents3d = pipPve.GeometricExtents
                                    dblPer = ((e.Context.RawPoint.X - extBox.MinPoint.X) / SupExtExtents3d.Width(extBox)) * 100
                                    SupExtEditor.DrawClear(SupExtEditor.ActEdt)
                                    ' The view's vertical scale is estimated as the extents height
                                    ' divided by the elevation change. Half the outer height,
                                    ' scaled by it, pulls the end markers in from the top and
                                    ' bottom edges. An extents height of 5, an elevation change of
                                    ' -1 and an outer height of 1 give a factor of -5 and an
                                    ' offset of 2.5.
                                    Dim dblZDif As Double = pipDat.EndPoint.Z - pipDat.StartPoint.Z
                                    Dim dblFac As Double = SupExtExtents3d.Height(extBox) / dblZDif
                                    Dim dblOfs As Double = Math.Abs((pipDat.OuterHeight * 0.5) * dblFac)
                                    ' For a flat pipe the factor divides by zero, which yields
                                    ' infinity rather than an exception; both markers then stay at
                                    ' the vertical center and the offset is never used. A falling
                                    ' pipe puts the start marker near the top left and the end
                                    ' near the bottom right, and a rising pipe the reverse.
                                    Dim seePnt1 As New Point3d(extBox.MinPoint.X, SupExtExtents3d.Center(extBox).Y, 0)
                                    If dblZDif < 0 Then
                                        seePnt1 = New Point3d(extBox.MinPoint.X, extBox.MaxPoint.Y - dblOfs, 0)
                                    ElseIf dblZDif > 0 Then
                                        seePnt1 = New Point3d(extBox.MinPoint.X, extBox.MinPoint.Y + dblOfs, 0)
                                    End If
                                    Dim seePnt2 As New Point3d(extBox.MaxPoint.X, SupExtExtents3d.Center(extBox).Y, 0)
                                    If dblZDif < 0 Then
                                        seePnt2 = New Point3d(extBox.MaxPoint.X, extBox.MinPoint.Y + dblOfs, 0)
                                    ElseIf dblZDif > 0 Then
                                        seePnt2 = New Point3d(extBox.MaxPoint.X, extBox.MaxPoint.Y - dblOfs, 0)
                                    End If
                                    Select Case CDbl(Math.Round(dblPer, 1))
                                        Case 0 To 14.9
                                            SupExtEditor.DrawTriangle(SupExtEditor.ActEdt, seePnt1, 10)
                                        Case 15 To 85
                                            Dim dblGra As Double = pipDat.Slope
                                            ' The 180-degree turn depends on the sign of the
                                            ' elevation change, matching the marker placement
                                            ' above.
                                            Dim dblAng As Double = SupExtMath.Azimuth(seePnt2, seePnt1)
                                            Dim seeMid As Point3d = SupExtPoint3d.HalfWayTo(seePnt1, seePnt2)
                                            If dblZDif = 0 Then
                                                SupExtEditor.DrawDot(SupExtEditor.ActEdt, seeMid, 12)
                                            ElseIf dblZDif < 0 Then
                                                dblAng += 180
                                                SupExtEditor.DrawArrow(SupExtEditor.ActEdt, seeMid, dblAng, 10)
                                            ElseIf dblZDif > 0 Then
                                                SupExtEditor.DrawArrow(SupExtEditor.ActEdt, seeMid, dblAng, 10)
                                            End If
                                        Case 85.1 To 100
                                            SupExtEditor.DrawTriangle(SupExtEditor.ActEdt, seePnt2, 10)
                                    End Select
                                End If
                            End If
                            ' For a Pipe, a position outside 0–100 gives an empty text but still
                            ' counts as found, so the clearing at the end is skipped. The "0.00%"
                            ' format multiplies the slope by 100, and the inverts use the same
                            ' half-inner-height rule as QuickEdit.
                            If pipDat IsNot Nothing Then
                                Dim strMsg As String = ""
                                Select Case CDbl(Math.Round(dblPer, 1))
                                    Case 0 To 14.9
                                        strMsg = "Invert: " & Format(pipDat.StartPoint.Z - (pipDat.InnerHeight * 0.5), "0.00")
                                    Case 15 To 85
                                        strMsg = "Grade: " & pipDat.Slope.ToString("0.00%")
                                    Case 85.1 To 100
                                        strMsg = "Invert: " & Format(pipDat.EndPoint.Z - (pipDat.InnerHeight * 0.5), "0.00")
                                End Select
                                e.AppendToolTipText(strMsg)
                                blnFnd = True
                            End If
                        ElseIf strObj = "Structure" Then
                            Dim strMsg As String = ""
                            Dim seeStr As [Structure] = pipBjc.GetObject(OpenMode.ForRead)
                            ' The structure tooltip gives four lines separated by vbCr: name, rim,
                            ' sump and rim-to-sump height, each with two decimals.
                            strMsg &= "Name: " & seeStr.Name & vbCr
                            strMsg &= "Rim: " & seeStr.RimElevation.ToString("0.00") & vbCr
                            strMsg &= "Sump: " & seeStr.SumpElevation.ToString("0.00") & vbCr
                            strMsg &= "Height: " & seeStr.RimToSumpHeight.ToString("0.00")
                            e.AppendToolTipText(strMsg)
                            blnFnd = True
                        End If
                    End If
                End Using
            End If

        Catch ex As Exception
            ' Errors are only echoed, with their message and stack trace, so they stay inside the
            ' event handler; execution then falls through to the clearing below.
            SupExtEditor.EchoString(SupExtEditor.ActEdt, ex.Message & ex.StackTrace, True)
        End Try

        'none found, clear
        If Not blnFnd Then
            ' When nothing relevant is under the cursor, the markers and tooltip left from the
            ' previous move are cleared.
            SupExtEditor.DrawClear(SupExtEditor.ActEdt)
            e.AppendToolTipText("")
        End If

    End Sub

End Module
