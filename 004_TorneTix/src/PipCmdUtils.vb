' Provides Civil 3D pipe-network commands: building a 3D feature line along a chain of selected
' pipes, editing one pipe's invert or grade according to where it is picked, and resizing or
' regrading a selection. Connect and SegmentProps each take a pipe selection, ask one keyword
' option whose default is read from and saved back to the registry, and apply the result inside a
' single transaction. QuickEdit attaches PipeHoverCallBack to the editor's PointMonitor for the
' length of its pick loop. Both split a pipe into the same three zones by percentage of length, so
' the hover glyph and tooltip match what a pick there will edit. The handler must be removed and
' the transient graphics cleared when QuickEdit ends.
#Region "-------------------- Imports Section --------------------"

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices

#End Region

Public Module PipCmdUtils

#Region "-------------------- Connect Pipes --------------------"

    ''' <summary>
    ''' Builds one feature line through the selected pipes in connection order, with each vertex at
    ''' the elevation type the user picks. At least two pipes are required; fewer only echoes a
    ''' message. Any keyword prompt status other than OK ends the command with nothing created.
    ''' </summary>
    Public Sub Connect()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

        ' Get Pipes
        '-----------------------------------------------------------------------------------
        Dim pipsel As List(Of ObjectId) = ComPipes.PipesSelect(SupExtEditor.ActEdt)

        ' Process Pipes
        '-----------------------------------------------------------------------------------
        If pipsel.Count > 1 Then

            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Total of [" & pipsel.Count.ToString & "] pipes found.")

            ' Elevation Prompt
            '-------------------------------------------------------------------------------
            Dim siOpts As New PromptKeywordOptions(vbNewLine & "DS> Elevations:")

            ' The first letter of the chosen keyword is passed to ComPipes.Elevation, so the five
            ' keywords start with different letters, and any new keyword must keep that.
            siOpts.Keywords.Add("Bottom")
            siOpts.Keywords.Add("Center")
            siOpts.Keywords.Add("Invert")
            siOpts.Keywords.Add("Obvert")
            siOpts.Keywords.Add("Top")
            ' The last choice is stored under PipConFea/PriOpt and offered as the default, with
            ' Invert used when nothing is stored; it is saved again after an OK answer.
            siOpts.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "PipConFea",
                                                                         "PriOpt", "Invert")

            Dim siOptsRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(siOpts)

            If siOptsRes.Status = PromptStatus.OK Then

                Dim profVert As New List(Of Vertex3d)
                Dim ptFid As ObjectId = ObjectId.Null
                Dim [cType] As String = siOptsRes.StringResult.Substring(0, 1)

                DotNetSupp.GenRegistry.RegPutValue("C3DTools", "PipConFea", "PriOpt", siOptsRes.StringResult)

                Dim currTr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                Using currTr

                    ' Add Pipes To List
                    '-----------------------------------------------------------------------
                    Dim srPnts As New List(Of Point3d)
                    ' Each pipe's ends are passed through a 2D point so the segments describe plan
                    ' geometry only, with a zero bulge; direction is not checked here.
                    Dim segList As New List(Of Segment)

                    For cC = 0 To pipsel.Count - 1

                        Dim tPip As Pipe = pipsel(cC).GetObject(OpenMode.ForRead)

                        segList.Add(New Segment(SupExtPoint2d.To3D(SupExtPoint3d.To2D(tPip.StartPoint)),
                                                SupExtPoint2d.To3D(SupExtPoint3d.To2D(tPip.EndPoint)), 0))

                        SupExtPoint3d.CheckAdd(srPnts, tPip.StartPoint)
                        SupExtPoint3d.CheckAdd(srPnts, tPip.EndPoint)

                    Next

                    ' Sort Pipes
                    '-----------------------------------------------------------------------
                    Dim tPSix As List(Of Point3d) = SegmentList.JoinVectors(segList)(0)

                    ' The first point list from JoinVectors is walked pairwise, and each
                    ' consecutive pair is matched back to a pipe in plan. Example: a list A, B, C,
                    ' D gives the base segments A–B, B–C and C–D in that order, so the vertices
                    ' follow the chain rather than the selection order.
                    For cP = 0 To tPSix.Count - 2

                        Dim baseSeg As New Segment(tPSix(cP), tPSix(cP + 1))

                        For rC = 0 To pipsel.Count - 1

                            ' Each pipe is read again with its begin and end points set separately
                            ' to the chosen elevation type, and it keeps its bulge so curved pipes
                            ' keep their arc.
                            Dim tPip As Pipe = pipsel(rC).GetObject(OpenMode.ForRead)

                            Dim octp1 As Point3d = tPip.StartPoint
                            SupExtPoint3d.SetElevAbsolute(octp1, ComPipes.Elevation(tPip, "B", [cType]))

                            Dim octp2 As Point3d = tPip.EndPoint
                            SupExtPoint3d.SetElevAbsolute(octp2, ComPipes.Elevation(tPip, "E", [cType]))

                            Dim curSeg As New Segment(octp1, octp2, ComPipes.Bulge(tPip))
                            ' Compare2d returning 1 is treated as a same-direction match with the
                            ' base pair and -1 as a reversed match. A reversed pipe is flipped so
                            ' that its begin point sits at the earlier chain point. Any other
                            ' value leaves this pipe unused for this pair.
                            Dim compState As Integer = baseSeg.Compare2d(curSeg)

                            If compState = -1 Then
                                curSeg = curSeg.Reversed
                                compState = 1
                            End If

                            If compState = 1 Then

                                ' The first matched pipe seeds the list with its begin point.
                                ' Later pipes add only their end point, because their begin shares
                                ' the plan location of the previous end.
                                If profVert.Count = 0 Then profVert.Add(New Vertex3d(curSeg.BegPnt, curSeg.BulFac))

                                ' Uses exact Double equality, so any difference at all between
                                ' this begin elevation and the previous end adds a vertex offset
                                ' by 0.0001. Example: an end at 100.20 meeting a begin at 100.05
                                ' produces both elevations at the joint, which puts the step into
                                ' the line.
                                If Not CDbl(curSeg.BegPnt.Z).Equals(CDbl(profVert(profVert.Count - 1).Point.Z)) Then

                                    ' Add Nudged Vertex
                                    '---------------------------------------------------------------------------
                                    profVert.Add(New Vertex3d(SupExtPoint3d.Nudged(curSeg.BegPnt, 0.0001), 0.0))

                                End If

                                ' Add Connection Vertex
                                '-------------------------------------------------------------------------------
                                profVert.Add(New Vertex3d(curSeg.EndPnt, curSeg.BulFac))

                                ' Only the first pipe that matches a pair is used; a second pipe
                                ' over the same plan segment is ignored.
                                Exit For

                            End If
                        Next

                    Next

                    ptFid = CivFeature.FeatureAdd(profVert, "", "", False)

                    currTr.Commit()

                End Using

            End If

        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Insufficient number of pipes selected !!!", True)
        End If

    End Sub

#End Region

#Region "-------------------- Quick Edit Pipes --------------------"

    ''' <summary>
    ''' Repeatedly lets the user pick a pipe in plan or in a profile view and edits it according to
    ''' the pick position. Under 15% of its length it edits the begin invert, from 15% to 85% the
    ''' grade, and past 85% the end invert. Each pick runs and commits in its own transaction.
    ''' Structures at the pipe's ends have their sumps lowered when the edited pipe drops below
    ''' them.
    ''' </summary>
    Public Sub QuickEdit()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

        ' Monitor Hover Over
        '-------------------------------------------------------------------------------------------
        AddHandler Core.Application.DocumentManager.MdiActiveDocument.Editor.PointMonitor, AddressOf PipeHoverCallBack

        SupExtEditor.ActEdt().TurnForcedPickOn()
        Try

        Dim exitPrc As Boolean = False
        ' The loop repeats until a selection prompt returns anything other than OK; the hover
        ' handler is removed once the loop ends, normally or through an error.
        While Not exitPrc

            Dim pipSelOpts As New PromptEntityOptions(vbLf & "DS> Select Pipe At Desired Position:")

            pipSelOpts.SetRejectMessage(vbLf & "DS> Selection Error !")
            ' True allows derived classes as well, so both pipes and their profile view drawings
            ' can be picked.
            pipSelOpts.AddAllowedClass(GetType(ProfileViewPart), True)
            pipSelOpts.AddAllowedClass(GetType(Pipe), True)

            Dim pipSelResult As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(pipSelOpts)

            If pipSelResult.Status = PromptStatus.OK Then

                Dim pipID As ObjectId = pipSelResult.ObjectId
                Dim pipPnt As Point3d = pipSelResult.PickedPoint
                Dim currDbs As Database = Core.Application.DocumentManager.MdiActiveDocument.Database

                Using currTr As Transaction = currDbs.TransactionManager.StartTransaction

                    Dim ent As Entity = pipID.GetObject(OpenMode.ForRead)
                    Dim enTyp As String = DotNetSupp.GenStrings.SplitLast(ent.GetType.Name, "")

                    If enTyp = "Pipe" Or enTyp = "ProfileViewPart" Then

                        ' Get position in Pipe
                        '-------------------------------------------------------------------
                        Dim pipPerc As Double = 0.0
                        Dim tmpPip As Pipe = Nothing

                        If enTyp = "Pipe" Then

                            tmpPip = ent
                            ' For a plan pick, the percentage is the plan distance from the pipe's
                            ' start to the picked point, divided by the 2D centre-to-centre
                            ' length. Example: a pick 30 units from the start of a 100-unit pipe
                            ' gives 30, which is the grade zone.
                            pipPerc = SupExtMath.Distance(tmpPip.StartPoint, pipPnt, False) / tmpPip.Length2DCenterToCenter * 100

                        Else

                            Dim pVew As ProfileViewPart = ent
                            Dim pMod As Entity = pVew.ModelPartId.GetObject(OpenMode.ForRead)

                            ' Profile view parts whose model part is not a pipe leave tmpPip as
                            ' Nothing, so such a pick changes nothing.
                            If DotNetSupp.GenStrings.SplitLast(pMod.GetType.Name, "") = "Pipe" Then

                                tmpPip = pMod

                                ' For a profile pick, the percentage is the horizontal offset of
                                ' the pick from the left edge of the part's extents, divided by
                                ' the extents width; the left edge is treated as the pipe's start.
                                Dim pExtnts As Extents3d = pVew.GeometricExtents,
                                    curLen As Double = pipPnt.X - pExtnts.MinPoint.X,
                                    totLen As Double = SupExtExtents3d.Width(pExtnts)

                                pipPerc = curLen / totLen * 100

                            End If

                        End If

                        ' Process Pipe
                        '----------------------------------------------------------------------------
                        If Not tmpPip Is Nothing Then

                            ' Reopened for write within the same transaction, so StartPoint,
                            ' EndPoint and the slope setters can be assigned.
                            tmpPip.UpgradeOpen()

                            ' The original centre elevations are kept so a type 101 structure can
                            ' have its sump shifted by exactly how far the pipe end moved. pipGrd
                            ' is the current grade in percent, passed through Inverted when the
                            ' end is lower than the start, and it is offered as the prompt
                            ' default.
                            Dim pipChg As Boolean = False,
                                ipStar As Double = tmpPip.StartPoint.Z,
                                ipStop As Double = tmpPip.EndPoint.Z,
                                pipGrd As Double = tmpPip.Slope * 100

                            If tmpPip.EndPoint.Z < tmpPip.StartPoint.Z Then pipGrd = DotNetSupp.GenDouble.Inverted(pipGrd)

                            ' Rounding to one decimal makes values such as 14.96 land in a zone
                            ' (15.0) rather than fall between the ranges. A percentage outside 0
                            ' to 100 matches no case, so nothing is changed.
                            Select Case Math.Round(pipPerc, 1)

                                Case 0.0 To 14.9

                                    Dim siOpts As New PromptDoubleOptions(vbNewLine & "DS> Begin Invert:")

                                    ' An invert is the centreline elevation less half the inner
                                    ' height, and the entered value is converted back the same
                                    ' way. Example: with an inner height of 1.0, a new invert of
                                    ' 99.0 sets the start centre to 99.5.
                                    siOpts.DefaultValue = tmpPip.StartPoint.Z - tmpPip.InnerHeight * 0.5

                                    Dim siOptsRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(siOpts)

                                    If siOptsRes.Status = PromptStatus.OK Then

                                        Dim ptValu As Double = siOptsRes.Value + tmpPip.InnerHeight * 0.5

                                        tmpPip.StartPoint =
                                                New Point3d(tmpPip.StartPoint.X, tmpPip.StartPoint.Y, ptValu)

                                        pipChg = True

                                    End If

                                Case 15.0 To 85.0

                                    ' A pick before the middle holds the start elevation and moves
                                    ' the end; a pick at or past 50% holds the end instead.
                                    Dim sPnt As String = IIf(Math.Round(pipPerc, 1) < 50.0, "Start", "End")

                                    Dim siOpts As New PromptDoubleOptions(vbNewLine & "DS> Overall Grade (Hold " & sPnt & "):")

                                    siOpts.DefaultValue = pipGrd

                                    Dim siOptsRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(siOpts)

                                    If siOptsRes.Status = PromptStatus.OK Then

                                        ' The prompt takes a percentage, and DivideBy turns 2.0
                                        ' into the 0.02 ratio matching tmpPip.Slope, which is
                                        ' shown times 100 elsewhere.
                                        Dim ptValu As Double = DotNetSupp.GenDouble.DivideBy(siOptsRes.Value, 100)

                                        If Math.Round(pipPerc, 1) < 50.0 Then

                                            tmpPip.SetSlopeHoldStart(ptValu)
                                            pipChg = True

                                        Else

                                            tmpPip.SetSlopeHoldEnd(ptValu)
                                            pipChg = True

                                        End If

                                    End If

                                Case 85.1 To 100.0

                                    Dim siOpts As New PromptDoubleOptions(vbNewLine & "DS> Ending Invert:")

                                    siOpts.DefaultValue = tmpPip.EndPoint.Z - tmpPip.InnerHeight * 0.5

                                    Dim siOptsRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(siOpts)

                                    If siOptsRes.Status = PromptStatus.OK Then

                                        Dim ptValu As Double = siOptsRes.Value + tmpPip.InnerHeight * 0.5

                                        tmpPip.EndPoint =
                                                New Point3d(tmpPip.EndPoint.X, tmpPip.EndPoint.Y, ptValu)

                                        pipChg = True

                                    End If

                            End Select

                            ' Structure checks run only after an accepted edit, and they use the
                            ' pipe's new elevations.
                            If pipChg Then

                                ' Check Start Structure
                                '-------------------------------------------------------------------------
                                If tmpPip.StartStructureId.IsValid Then

                                    Dim tStrID As ObjectId = tmpPip.StartStructureId,
                                        tStrtu As [Structure] = tStrID.GetObject(OpenMode.ForWrite)

                                    ' A pipe top above the rim only produces a warning; the
                                    ' structure is not changed.
                                    If ComPipes.StartTop(tmpPip) > tStrtu.RimElevation Then
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt(),
                                                "DS> Warning: Pipe start higher than starting structure rim !!!", True)
                                    End If

                                    ' A pipe bottom below the sump lowers the sump. For part types
                                    ' other than 101 the sump goes to the pipe bottom less the
                                    ' floor thickness, with the thickness ignored for type 103.
                                    ' For type 101 the sump moves by the change in the start
                                    ' centre. Example: a start centre moved from 100.0 to 99.4
                                    ' with a sump of 98.0 gives 97.4.
                                    If ComPipes.StartBottom(tmpPip) < tStrtu.SumpElevation Then

                                        If tStrtu.PartType <> CType(101, PartType) Then

                                            Dim tfThic As Double = 0.0
                                            If tStrtu.PartType <> CType(103, PartType) Then tfThic = tStrtu.FloorThickness
                                            tStrtu.SumpElevation = ComPipes.StartBottom(tmpPip) - tfThic

                                        Else

                                            tStrtu.SumpElevation = tStrtu.SumpElevation + (tmpPip.StartPoint.Z - ipStar)

                                        End If

                                        SupExtEditor.EchoString(SupExtEditor.ActEdt(),
                                                "DS> Pipe start lower than begin structure, sump lowered !!!", True)

                                    End If

                                End If

                                ' Check End Structure
                                '-------------------------------------------------------------------------
                                If tmpPip.EndStructureId.IsValid Then

                                    Dim endStrtu As [Structure] = tmpPip.EndStructureId.GetObject(OpenMode.ForWrite)

                                    If ComPipes.EndTop(tmpPip) > endStrtu.RimElevation Then
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt(),
                                                "DS> Warning: Pipe end higher than ending structure rim !!!", True)
                                    End If

                                    ' The end structure follows the same rules, using the end
                                    ' elevation saved before the edit.
                                    If ComPipes.EndBottom(tmpPip) < endStrtu.SumpElevation Then

                                        If endStrtu.PartType <> CType(101, PartType) Then

                                            Dim tfThic As Double = 0.0
                                            If endStrtu.PartType <> CType(103, PartType) Then tfThic = endStrtu.FloorThickness
                                            endStrtu.SumpElevation = ComPipes.EndBottom(tmpPip) - tfThic

                                        Else

                                            endStrtu.SumpElevation = endStrtu.SumpElevation + (tmpPip.EndPoint.Z - ipStop)

                                        End If

                                        SupExtEditor.EchoString(SupExtEditor.ActEdt(),
                                                "DS> Pipe End lower than begin structure, sump lowered !!!", True)

                                    End If

                                End If

                            End If

                        End If

                    End If

                    ' Commits even when nothing changed, so every pick's edit is kept whatever
                    ' happens on later picks.
                    currTr.Commit()

                End Using

            Else
                exitPrc = True
            End If
        End While

        Finally
        ' Runs whether the loop ends by a cancel or by an exception, so the editor is not left
        ' with forced pick on, leftover glyphs or a live handler.
        SupExtEditor.ActEdt().TurnForcedPickOff()
        SupExtEditor.DrawClear(SupExtEditor.ActEdt())
        RemoveHandler Core.Application.DocumentManager.MdiActiveDocument.Editor.PointMonitor, AddressOf PipeHoverCallBack
        End Try

    End Sub

#End Region

#Region "-------------------- Pipe Segment Properties --------------------"

    ''' <summary>
    ''' Applies one change to every selected pipe: a resize by inner diameter, or a new slope that
    ''' holds either the begin or the end elevation. The option, the last diameter, the last slope
    ''' and the held end are stored in the registry as prompt defaults. All pipes change in one
    ''' transaction that is committed at the end.
    ''' </summary>
    Public Sub SegmentProps()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

        ' Get Pipes
        '-----------------------------------------------------------------------------------
        Dim pipsel As List(Of ObjectId) = ComPipes.PipesSelect(SupExtEditor.ActEdt)

        ' Process Pipes
        '-----------------------------------------------------------------------------------
        If pipsel.Count > 0 Then

            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Total of [" & pipsel.Count.ToString & "] pipes found.")

            ' Main Prompt
            '-------------------------------------------------------------------------------------------------
            Dim siOpts As New PromptKeywordOptions(vbNewLine & "DS> Option:")

            siOpts.Keywords.Add("Diameter")
            siOpts.Keywords.Add("Slope")
            siOpts.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "PipSegPrp",
                                                                            "PriOpt", "Diameter")

            Dim siOptsRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(siOpts)

            If siOptsRes.Status = PromptStatus.OK Then

                DotNetSupp.GenRegistry.RegPutValue("C3DTools", "PipSegPrp", "PriOpt", siOptsRes.StringResult)
                Dim currTr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                Using currTr

                    Select Case siOptsRes.StringResult.ToUpper

                        Case "DIAMETER"

                            Dim rsOpts As New PromptDoubleOptions(vbNewLine & "DS> New Diameter:")

                            ' The default is the last stored diameter, or 12.0 when none is
                            ' stored.
                            rsOpts.DefaultValue = CDbl(DotNetSupp.GenRegistry.RegGetValue("C3DTools", "PipSegPrp", "NewDia", 12.0))

                            Dim rsOptsRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(rsOpts)

                            If rsOptsRes.Status = PromptStatus.OK Then

                                For Each pipId As ObjectId In pipsel

                                    Dim tPip As Pipe = pipId.GetObject(OpenMode.ForWrite)

                                    ' Only pipes whose outer size exceeds the inner size are
                                    ' resized; all others are left as they are.
                                    If tPip.OuterDiameterOrWidth > tPip.InnerDiameterOrWidth Then

                                        ' A size that cannot be applied raises
                                        ' InvalidOperationException, and the loop stops at that
                                        ' pipe. Pipes already resized stay resized, because the
                                        ' transaction is still committed below.
                                        Try
                                            tPip.ResizeByInnerDiameterOrWidth(rsOptsRes.Value, False)
                                        Catch ex As InvalidOperationException

                                            MsgBox("An invalid operation error occurred, perhaps the" & vbNewLine &
                                                   "size specified is not available in the parts list?",
                                                   MsgBoxStyle.Exclamation, "C3D Tools")

                                            Exit For

                                        End Try

                                    End If

                                    ' Saved on each pass that completes. If the first pipe's
                                    ' resize fails, the new diameter is not remembered.
                                    DotNetSupp.GenRegistry.RegPutValue("C3DTools", "PipSegPrp", "NewDia", rsOptsRes.Value)

                                Next

                            End If

                        Case "SLOPE"

                            Dim rsOpts As New PromptDoubleOptions(vbNewLine & "DS> New Slope:")

                            ' The default is the last stored percentage, or 1.0 when none is
                            ' stored.
                            rsOpts.DefaultValue = CDbl(DotNetSupp.GenRegistry.RegGetValue("C3DTools", "PipSegPrp", "NewSlp", 1.0))

                            Dim rsOptsRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(rsOpts)

                            If rsOptsRes.Status = PromptStatus.OK Then

                                Dim pipOpts As New PromptKeywordOptions(vbNewLine & "DS> Option:")

                                pipOpts.Keywords.Add("Begin")
                                pipOpts.Keywords.Add("End")
                                pipOpts.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "PipSegPrp",
                                                                                                 "SlpFix", "Begin")

                                Dim pipOptsRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(pipOpts)

                                If pipOptsRes.Status = PromptStatus.OK Then

                                    ' The slope and the held end are saved before any pipe is
                                    ' changed, so they are remembered even if a setter later
                                    ' fails.
                                    DotNetSupp.GenRegistry.RegPutValue("C3DTools", "PipSegPrp", "NewSlp", rsOptsRes.Value)
                                    DotNetSupp.GenRegistry.RegPutValue("C3DTools", "PipSegPrp", "SlpFix", pipOptsRes.StringResult)

                                    ' Converts the percentage to a ratio, so 1.0 becomes 0.01.
                                    Dim rsNewSlp As Double = DotNetSupp.GenDouble.DivideBy(rsOptsRes.Value, 100)

                                    For Each pipId As ObjectId In pipsel

                                        Dim tPip As Pipe = pipId.GetObject(OpenMode.ForWrite)

                                        ' Begin holds each pipe's start elevation, and End holds
                                        ' its end elevation.
                                        If pipOptsRes.StringResult.StartsWith("B") Then

                                            tPip.SetSlopeHoldStart(rsNewSlp)

                                        Else

                                            tPip.SetSlopeHoldEnd(rsNewSlp)

                                        End If

                                    Next

                                End If

                            End If

                    End Select

                    currTr.Commit()

                End Using

            End If

        End If

    End Sub

#End Region

#Region "-------------------- Pipe Hover Handler --------------------"

    ''' <summary>
    ''' Called by the PointMonitor on each cursor move while QuickEdit runs. For the first pipe,
    ''' profile view part or structure under the cursor, it shows a glyph for the zone a pick there
    ''' would edit and a tooltip with the invert, grade or structure elevations. It only reads the
    ''' drawing, and any error is echoed instead of leaving the event.
    ''' </summary>
    Private Sub PipeHoverCallBack(ByVal sender As Object,
                                  ByVal e As Autodesk.AutoCAD.EditorInput.PointMonitorEventArgs)

        ' Set once a tooltip is produced; while it stays False, the old glyph is cleared and the
        ' tooltip is emptied at the end.
        Dim dsPaneActive As Boolean = False

        ' ---------------------------------------------------------------------------------
        ' Begin Try - End Catch
        Try

            ' Get Selected Entities
            '---------------------------------------------------------------------
            Dim ents() As Autodesk.AutoCAD.DatabaseServices.FullSubentityPath = e.Context.GetPickedEntities

            If ents.Length > 0 Then

                Dim currDoc As Document = SupExtEditor.ActEdt.Document

                ' This transaction is disposed without a commit; every object in it is opened for
                ' read.
                Using currDoc.TransactionManager.StartTransaction

                    Dim pipID As ObjectId = ObjectId.Null

                    ' The first picked entity of a handled type is used and any others under the
                    ' cursor are ignored. GetObjectIds(0) takes the top-level entity of each
                    ' subentity path.
                    For cC As Integer = 0 To (ents.Length - 1)

                        Dim ent As Autodesk.AutoCAD.DatabaseServices.FullSubentityPath = ents(cC),
                            entID As ObjectId = ent.GetObjectIds(0),
                            tEnt As Autodesk.AutoCAD.DatabaseServices.Entity = entID.GetObject(OpenMode.ForRead),
                            enTyp As String = DotNetSupp.GenStrings.SplitLast(tEnt.GetType.Name, "")

                        If enTyp = "Pipe" Or enTyp = "ProfileViewPart" Or enTyp = "Structure" Then

                            pipID = entID : Exit For

                        End If

                    Next

                    If pipID.IsValid Then

                        Dim pipEnt As Entity = pipID.GetObject(OpenMode.ForRead),
                            pFTyp As String = DotNetSupp.GenStrings.SplitLast(pipEnt.GetType.Name, "")

                        Dim pipPerc As Double = 0.0, pipAzim As Double

                        If pFTyp = "Pipe" Or pFTyp = "ProfileViewPart" Then

                            Dim tmpPip As Pipe = Nothing

                            If pFTyp = "Pipe" Then

                                tmpPip = pipEnt

                                ' Uses the same plan percentage and zone bounds as QuickEdit, so
                                ' the glyph matches what a pick here will edit.
                                pipPerc = SupExtMath.Distance(tmpPip.StartPoint, e.Context.RawPoint, False) / tmpPip.Length2DCenterToCenter * 100

                                ' Clears the previous glyph before drawing, so only one glyph is
                                ' shown at a time.
                                SupExtEditor.DrawClear(SupExtEditor.ActEdt)

                                Select Case Math.Round(pipPerc, 1)

                                    Case 0.0 To 14.9

                                        SupExtEditor.DrawTriangle(SupExtEditor.ActEdt, tmpPip.StartPoint, 10)

                                    Case 15.0 To 85.0

                                        Dim pGrd As Double = tmpPip.Slope * 100

                                        ' The arrow sits at the midpoint, and its azimuth is
                                        ' turned 180 degrees when the end is lower than the start,
                                        ' so its direction depends on which end is lower. A grade
                                        ' of exactly zero draws a dot instead.
                                        pipAzim = SupExtMath.Azimuth(tmpPip.EndPoint, tmpPip.StartPoint)

                                        Dim ipHalf As Point3d = SupExtPoint3d.HalfWayTo(tmpPip.StartPoint, tmpPip.EndPoint)

                                        If tmpPip.EndPoint.Z < tmpPip.StartPoint.Z Then

                                            pGrd = DotNetSupp.GenDouble.Inverted(pGrd)
                                            pipAzim = pipAzim + 180.0

                                        End If

                                        If pGrd = 0.0 Then

                                            SupExtEditor.DrawDot(SupExtEditor.ActEdt, ipHalf, 12)

                                        Else

                                            SupExtEditor.DrawArrow(SupExtEditor.ActEdt, ipHalf, pipAzim, 10)

                                        End If


                                    Case 85.1 To 100.0

                                        SupExtEditor.DrawTriangle(SupExtEditor.ActEdt, tmpPip.EndPoint, 10)

                                End Select

                            Else

                                ' A profile view part is handled only when its model part is a
                                ' pipe, and it uses the same left-edge percentage as QuickEdit.
                                Dim pVew As ProfileViewPart = pipEnt
                                Dim pMod As Entity = pVew.ModelPartId.GetObject(OpenMode.ForRead)

                                If DotNetSupp.GenStrings.SplitLast(pMod.GetType.Name, "") = "Pipe" Then

                                    tmpPip = pMod

                                    Dim pExtnts As Extents3d = pVew.GeometricExtents,
                                        curLen As Double = e.Context.RawPoint.X - pExtnts.MinPoint.X,
                                        totLen As Double = SupExtExtents3d.Width(pExtnts)

                                    pipPerc = curLen / totLen * 100

                                    SupExtEditor.DrawClear(SupExtEditor.ActEdt)

                                    ' rHght is the pipe's rise, sRade is the drawn extents height
                                    ' per unit of rise, and vOffs is half the outer height at that
                                    ' scale. Example: extents 10 high for a rise of 2 give a scale
                                    ' of 5, so an outer height of 1.0 becomes 2.5. For a flat pipe
                                    ' the Double division gives infinity, but that case uses the
                                    ' centre Y and never vOffs.
                                    Dim rHght As Double = tmpPip.EndPoint.Z - tmpPip.StartPoint.Z,
                                        sRade As Double = (SupExtExtents3d.Height(pExtnts) / rHght),
                                        vOffs As Double = Math.Abs(tmpPip.OuterHeight * 0.5 * sRade)

                                    Dim tPntA As Point3d,
                                        tPntB As Point3d

                                    ' A and B mark the left and right ends of the pipe centre in
                                    ' the view. For a falling pipe, A sits vOffs below the top
                                    ' edge and B sits vOffs above the bottom edge; for a rising
                                    ' pipe it is the reverse.
                                    tPntA = New Point3d(pExtnts.MinPoint.X, SupExtExtents3d.Center(pExtnts).Y, 0)

                                    If rHght < 0.0 Then

                                        tPntA = New Point3d(pExtnts.MinPoint.X, pExtnts.MaxPoint.Y - vOffs, 0)

                                    ElseIf rHght > 0.0 Then

                                        tPntA = New Point3d(pExtnts.MinPoint.X, pExtnts.MinPoint.Y + vOffs, 0)

                                    End If

                                    tPntB = New Point3d(pExtnts.MaxPoint.X, SupExtExtents3d.Center(pExtnts).Y, 0)

                                    If rHght < 0.0 Then

                                        tPntB = New Point3d(pExtnts.MaxPoint.X, pExtnts.MinPoint.Y + vOffs, 0)

                                    ElseIf rHght > 0.0 Then

                                        tPntB = New Point3d(pExtnts.MaxPoint.X, pExtnts.MaxPoint.Y - vOffs, 0)

                                    End If

                                    Select Case Math.Round(pipPerc, 1)

                                        Case 0.0 To 14.9

                                            SupExtEditor.DrawTriangle(SupExtEditor.ActEdt, tPntA, 10)

                                        Case 15.0 To 85.0

                                            Dim pGrd As Double = tmpPip.Slope * 100

                                            ' The arrow runs along the line between A and B and is
                                            ' turned 180 degrees for a falling pipe; a flat pipe
                                            ' gets a dot. The direction is chosen from rHght.
                                            pipAzim = SupExtMath.Azimuth(tPntB, tPntA)

                                            Dim ipHalf As Point3d = SupExtPoint3d.HalfWayTo(tPntA, tPntB)

                                            If rHght = 0.0 Then

                                                SupExtEditor.DrawDot(SupExtEditor.ActEdt, ipHalf, 12)

                                            ElseIf rHght < 0 Then

                                                pipAzim = pipAzim + 180.0
                                                SupExtEditor.DrawArrow(SupExtEditor.ActEdt, ipHalf, pipAzim, 10)

                                            ElseIf rHght > 0 Then

                                                SupExtEditor.DrawArrow(SupExtEditor.ActEdt, ipHalf, pipAzim, 10)

                                            End If

                                        Case 85.1 To 100.0

                                            SupExtEditor.DrawTriangle(SupExtEditor.ActEdt, tPntB, 10)

                                    End Select

                                End If

                            End If

                            If Not tmpPip Is Nothing Then

                                Dim pToStr As String = ""

                                ' The tooltip zones mirror the glyph zones, and inverts use the
                                ' same centre-less-half-inner-height rule as QuickEdit. The
                                ' "0.00%" format multiplies the slope ratio by 100, so 0.0125
                                ' shows as 1.25%.
                                Select Case Math.Round(pipPerc, 1)

                                    Case 0.0 To 14.9

                                        pToStr = "Invert: " & Format(tmpPip.StartPoint.Z - tmpPip.InnerHeight * 0.5, "0.00")

                                    Case 15.0 To 85.0

                                        pToStr = "Grade: " & tmpPip.Slope.ToString("0.00%")

                                    Case 85.1 To 100.0

                                        pToStr = "Invert: " & Format(tmpPip.EndPoint.Z - tmpPip.InnerHeight * 0.5, "0.00")

                                End Select

                                e.AppendToolTipText(pToStr)

                                dsPaneActive = True

                            End If

                        ElseIf pFTyp = "Structure" Then

                            ' Structures get a four-line tooltip of name, rim, sump and
                            ' rim-to-sump height, separated by vbCr, and no glyph is drawn for
                            ' them.
                            Dim sToStr As String = ""
                            Dim strtu As [Structure] = pipID.GetObject(OpenMode.ForRead)

                            sToStr = sToStr & "Name: " & strtu.Name & vbCr
                            sToStr = sToStr & "Rim: " & strtu.RimElevation.ToString("0.00") & vbCr
                            sToStr = sToStr & "Sump: " & strtu.SumpElevation.ToString("0.00") & vbCr
                            sToStr = sToStr & "Height: " & strtu.RimToSumpHeight.ToString("0.00")

                            e.AppendToolTipText(sToStr)

                            dsPaneActive = True

                        End If

                    End If

                End Using

            End If

        Catch ex As Exception
            ' Any failure inside the handler is echoed together with its stack trace, so the
            ' exception does not leave the monitor event.
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), ex.Message & ex.StackTrace, True)
        End Try
        '
        ' End Main Try Block/End Catch section
        ' -----------------------------------------------------------------------------------------------
        If Not dsPaneActive Then

            ' When nothing was shown on this move, the previous glyph is cleared and an empty
            ' tooltip is appended.
            SupExtEditor.DrawClear(SupExtEditor.ActEdt())
            e.AppendToolTipText("")

        End If

    End Sub

#End Region

End Module
