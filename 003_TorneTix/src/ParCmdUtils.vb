' Command handlers for Civil 3D parcel work. They break up line work and turn closed polylines and
' hatch boundaries into parcels named from the text inside them. Deed calls can be keyed in as a
' traverse that is also recorded as a replayable script. Other commands delete, rename, select,
' label and report parcels, draw parcel boundaries and setback outlines, and renumber line and
' curve table tags. Each public command drives the active editor through its own prompts inside
' transactions on the active drawing, and several keep their last answers in the registry as the
' next defaults. The tag commands share private helpers: TagOptGetExisting gathers the current tag
' numbers, TagOptSetObjects plans a renumber, and each renumber pass calls TagOptSetStart before
' TagOptRunCommand runs the tag edit command on the labels.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.ApplicationServices
Imports CivDbs = Autodesk.Civil.DatabaseServices
Imports DotNetSupp

Module ParCmdUtils

    ''' <summary>
    ''' Lets the user pick lines, arcs and lightweight polylines and hands their ids to
    ''' SupExtEntity.BreakupAll. It then reports how many objects came back and leaves exactly those
    ''' selected, so the result can go straight into another command.
    ''' </summary>
    Public Sub BreakAll()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        Dim tvl As New List(Of TypedValue)
        ' The DXF start filter takes a comma-separated list of entity type names, so anything else
        ' in the pick window is left out of the selection.
        tvl.Add(New TypedValue(DxfCode.Start, "LINE,ARC,LWPOLYLINE"))
        Dim flt As New SelectionFilter(tvl.ToArray())
        Dim psr As PromptSelectionResult = SupExtEditor.ActEdt().GetSelection(flt)
        ' A cancelled or empty pick ends the command without touching the drawing.
        If psr.Status = PromptStatus.OK Then
            Dim begTim As DateTime = Now
            Dim selOids As New List(Of ObjectId)(psr.Value.GetObjectIds())
            ' BreakupAll's result is cast to a list of ids, and the count and selection below come
            ' from that list, not from the original pick. The cast fails at run time if another
            ' collection type comes back.
            Dim remOids As List(Of ObjectId) = CType(SupExtEntity.BreakupAll(selOids, False), List(Of ObjectId))
            ' Elapsed time is the difference from begTim formatted to four decimals, for example
            ' 1.2345 Seconds.
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Total of (" & remOids.Count & ") Objects Remain ... " & Now.Subtract(begTim).TotalSeconds.ToString("0.0000 Seconds"), True)
            ' Pending window messages are pumped so the echo is painted before the selection
            ' changes.
            GenSystem.DoEvents()
            SupExtEditor.SetSelection(SupExtEditor.ActEdt(), remOids)
        End If
    End Sub

    ''' <summary>
    ''' Turns selected closed lightweight polylines, plus one boundary rebuilt from each selected
    ''' hatch, into parcels. Text and mtext in the same selection supply the names: the first
    ''' visible label lying inside a polyline names its parcel and is then erased with the polyline.
    ''' Polylines whose parcel cannot be created turn red, stay highlighted, move to the top of the
    ''' draw order and are listed at the end.
    ''' </summary>
    Public Sub Convert()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        SupExtEditor.ActEdt().WriteMessage(vbLf & "DS> Select Hatches, Polylines, and Mtext/Text ...")
        Dim tvl As New List(Of TypedValue)
        ' Text entities are picked only so they can act as labels; the conversion loop itself acts
        ' on polylines alone.
        tvl.Add(New TypedValue(DxfCode.Start, "HATCH,MTEXT,LWPOLYLINE,TEXT"))
        Dim flt As New SelectionFilter(tvl.ToArray())
        Dim psr As PromptSelectionResult = SupExtEditor.ActEdt().GetSelection(flt)
        If psr.Status = PromptStatus.OK Then
            Dim begTim As DateTime = Now
            ' bndOids collects boundaries recovered from hatches, and failOids collects polylines
            ' that did not produce a parcel.
            Dim bndOids As New List(Of ObjectId)
            Dim failOids As New List(Of ObjectId)
            Dim selOids As New List(Of ObjectId)(psr.Value.GetObjectIds())
            Dim acDb As Database = Application.DocumentManager.MdiActiveDocument.Database
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> PreProcessing Selected Objects ... ", False)
            GenSystem.DoEvents()
            ' First pass rebuilds hatch boundaries. It is committed before the second pass so the
            ' new polylines exist in the drawing when they are read back by id.
            Using tr As Transaction = acDb.TransactionManager.StartTransaction()
                For Each selOid As ObjectId In selOids
                    Dim selObj As Object = tr.GetObject(selOid, OpenMode.ForRead)
                    If TypeOf selObj Is Hatch Then
                        Dim hatObj As Hatch = DirectCast(selObj, Hatch)
                        ' CreateBoundaries returns the ids of the polylines it made for one hatch.
                        Dim hatBnds As List(Of ObjectId) = SupExtHatch.CreateBoundaries(hatObj)
                        ' Only a hatch that yields exactly one boundary becomes a parcel. When it
                        ' yields none or several, every boundary just made is erased again, so no
                        ' stray geometry is left behind.
                        If hatBnds.Count = 1 Then
                            bndOids.Add(hatBnds(0))
                        Else
                            SupExtDatabase.ObjectErase(acDb, hatBnds)
                        End If
                    End If
                Next
                tr.Commit()
            End Using
            ' Hatch boundaries join the end of the working list, so they go through the same
            ' naming and conversion as the picked polylines.
            For Each bndOid As ObjectId In bndOids
                selOids.Add(bndOid)
            Next
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> PreProcessing Selected Objects ... " & Now.Subtract(begTim).TotalSeconds.ToString("0.0000 Seconds"), True)
            GenSystem.DoEvents()
            Using tr As Transaction = acDb.TransactionManager.StartTransaction()
                ' Model space is opened for write only for the draw-order change applied to failed
                ' polylines at the end.
                Dim btr As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs(), OpenMode.ForWrite)
                ' Holds the names of the parcels that already exist; each parcel made below is
                ' added, so later names are checked against it too.
                Dim parNams As List(Of String) = Parcels.List()
                ' VisibleLabels turns the selected text into location, id and string records.
                ' Entries are removed as they are used, so one label can name only one parcel.
                Dim labLst As List(Of SupExtEditor.PntLabType) = SupExtEditor.VisibleLabels(selOids)
                SupExtEditor.SetStatus(SupExtEditor.ActEdt(), "0% Complete")
                GenSystem.DoEvents()
                Dim cnvTim As DateTime = Now
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Converting Polyline Objects ... ", False)
                GenSystem.DoEvents()
                ' Progress counts every selected id, not just polylines, so text and hatches also
                ' advance the percentage.
                Dim totCnt As Integer = selOids.Count
                Dim curPct As Integer
                Dim lstPct As Integer = 0
                Dim curCnt As Integer = 0
                For Each curOid As ObjectId In selOids
                    ' The DXF class name is read from the id itself, so objects of other types are
                    ' skipped without being opened.
                    If curOid.ObjectClass.DxfName = "LWPOLYLINE" Then
                        Dim plnObj As Polyline = DirectCast(curOid.GetObject(OpenMode.ForRead), Polyline)
                        ' SupExtEntity.Points supplies the vertex list for the point-in-polygon
                        ' test below; the second argument 0 is passed as-is.
                        Dim plnPnts As List(Of Point3d) = SupExtEntity.Points(plnObj, 0)
                        ' Fallback name when no label lies inside: the object id's text with its
                        ' parentheses stripped, so (2130) becomes 2130.
                        Dim parNam As String = curOid.ToString().Replace("(", "").Replace(")", "")
                        Dim labMatch As SupExtEditor.PntLabType = Nothing
                        For Each labItm As SupExtEditor.PntLabType In labLst
                            ' PntInPoly gets the polyline's geometric extents and vertices. The
                            ' first label found inside wins and the search stops, so with two
                            ' labels inside only the one earlier in labLst is used.
                            If SupExtMath.PntInPoly(labItm.PntLoc, plnObj.GeometricExtents, plnPnts, False) Then
                                labMatch = labItm
                                Exit For
                            End If
                        Next
                        ' labMatch is a structure, so when nothing matched it keeps default values
                        ' with a Nothing string; that is what tells a match from no match.
                        If labMatch.LabStr IsNot Nothing Then
                            ' Removing the match relies on PntLabType equality over location, id
                            ' and text.
                            labLst.Remove(labMatch)
                            parNam = labMatch.LabStr
                            ' Characters listed here are stripped, spaces included, so a label
                            ' reading LOT 12 becomes LOT12. Removing the bar also keeps the name
                            ' from clashing with the bar that joins site and parcel name.
                            parNam = GenStrings.RemoveChars(parNam, "<>/\:;=|,*?` ")
                            ' A name already in use is replaced by a fresh uppercase GUID instead
                            ' of failing the parcel; the fallback id name is not checked here.
                            If parNams.Contains(parNam) Then parNam = Guid.NewGuid().ToString().ToUpper()
                        End If
                        Dim parDsc As String = ""
                        ' The prefix always evaluates to Common|, so each parcel is requested
                        ' under the site Common. Site and parcel name are joined by a bar, the
                        ' same form used with Parcels.GetData elsewhere in this module.
                        Dim sitPfx As String = CStr(IIf(True, "Common|", ""))
                        ' AddPolyline returns an invalid id when no parcel was made, which sends
                        ' the polyline down the failure branch.
                        Dim parOid As ObjectId = Parcels.AddPolyline(sitPfx & parNam, plnObj.ObjectId, parDsc)
                        If parOid.IsValid Then
                            ' Recording the bare name keeps the duplicate check above working for
                            ' later polylines in the same run.
                            parNams.Add(parNam)
                            ' For each table name listed for the new parcel, the polyline's own
                            ' data in that table, if any, is copied onto the parcel as extended
                            ' data. This has to happen before the polyline is erased.
                            For Each tblNam As String In EntityData.TableList(parOid)
                                Dim datDic As Dictionary(Of String, String) = EntityData.GetDataDict(curOid, tblNam)
                                If datDic.Count > 0 Then Parcels.SetExtended(sitPfx & parNam, datDic, Nothing)
                            Next
                            ' The source polyline is erased only after a parcel was made; a failed
                            ' one stays in place.
                            SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs(), curOid)
                            ' A default structure from a no-match carries a null id, so only a
                            ' matched label is erased.
                            If labMatch.LabOid.IsValid Then SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs(), labMatch.LabOid)
                        Else
                            ' Color index 1 in the standard color table is red; together with the
                            ' highlight this marks failures on screen.
                            plnObj.ColorIndex = 1
                            plnObj.Highlight()
                            failOids.Add(curOid)
                        End If
                    End If
                    curCnt += 1
                    ' Percent complete is rounded to a whole number: 3 of 7 gives 42.86, shown as
                    ' 43. The status bar is rewritten only when that number changes.
                    curPct = CInt(curCnt / totCnt * 100)
                    If curPct <> lstPct Then
                        SupExtEditor.SetStatus(SupExtEditor.ActEdt(), curPct & "% Complete")
                        GenSystem.DoEvents()
                        lstPct = curPct
                        GenSystem.DoEvents()
                    End If
                Next
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Converting Polyline Objects ... " & Now.Subtract(cnvTim).TotalSeconds.ToString("0.0000 Seconds"), True)
                GenSystem.DoEvents()
                SupExtEditor.SetStatus(SupExtEditor.ActEdt(), "")
                GenSystem.DoEvents()
                ' Failed polylines are brought to the front of the draw order, and each one is
                ' echoed with its id.
                If failOids.Count > 0 Then
                    SupExtBlockRec.MoveToTop(btr, failOids)
                    For Each failOid As ObjectId In failOids
                        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> ObjectId " & SupExtObjectId.AsString(failOid) & " Failed To Produce Parcel !!!", True)
                    Next
                End If
                ' One commit covers every parcel, erasure and color change made in this pass.
                tr.Commit()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Keys in a traverse from deed calls: a start point, then courses given by bearing or azimuth
    ''' and distance, or curves given by two parameters, each drawn at once as a line or arc. Every
    ''' step is also recorded in a script line list that begins with ParDedInp, the parcel name and
    ''' the start point. That list can be saved as a .scr file beside the drawing. End reports
    ''' closure and saves, and Undo takes back the last segment with its entity and script lines.
    ''' </summary>
    Public Sub DeedEntry()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        ' totDis sums the segment lengths for the closure ratio, and segDis holds the distance of
        ' the course being entered.
        Dim totDis As Double = 0
        Dim segDis As Double = 0
        ' Records how many script lines each segment added, 2 for a course and 5 for a curve, so
        ' Undo knows how many to drop.
        Dim segCnt As New List(Of Integer)
        ' Holds the start point, then the end of each segment; the last entry is where the next
        ' segment begins.
        Dim pntLst As New List(Of Point3d)
        ' Ids of the drawn lines and arcs in entry order, used by Undo.
        Dim oidLst As New List(Of ObjectId)
        ' One point a segment, behind its end along its outgoing direction (a line's start, or
        ' back along an arc's end tangent), so a curve that follows turns from that direction.
        Dim bakLst As New List(Of Point3d)
        Dim scrLst As New List(Of String)(New String() {"ParDedInp"})
        ' The default parcel name is a key built from the current date and time, and the script
        ' file is named after the parcel.
        Dim parNam As String = GenDateTime.DateTimeKey(Nothing)
        Dim scrFil As String = SupExtEditor.DwgPath(SupExtEditor.ActEdt()) & parNam & ".scr"
        Dim pso As New PromptStringOptions(vbCrLf & "DS> Parcel Name: ")
        pso.DefaultValue = parNam
        Dim psr As PromptResult = SupExtEditor.ActEdt().GetString(pso)
        If psr.Status = PromptStatus.OK Then parNam = psr.StringResult
        ' The path is rebuilt so a typed name also renames the script; a cancelled name prompt
        ' keeps the default.
        scrFil = SupExtEditor.DwgPath(SupExtEditor.ActEdt()) & parNam & ".scr"
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Default Script [" & scrFil & "]", True)
        scrLst.Add(parNam)
        Dim ppo As New PromptPointOptions(vbCrLf & "DS> Starting Point: ")
        Dim ppr As PromptPointResult = SupExtEditor.ActEdt().GetPoint(ppo)
        ' Without a start point the command only clears transient graphics and ends.
        If ppr.Status = PromptStatus.OK Then
            Dim begPnt As Point3d = ppr.Value
            pntLst.Add(begPnt)
            Dim isDone As Boolean = False
            SupExtEditor.DrawDot(SupExtEditor.ActEdt(), pntLst(pntLst.Count - 1), 8)
            SupExtEditor.ActEdt().UpdateScreen()
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Output File [" & scrFil & "]", True)
            ' The start point is written as X,Y, the third script line after the command word and
            ' the parcel name.
            scrLst.Add(begPnt.X.ToString() & "," & begPnt.Y.ToString())
            Do While Not isDone
                Dim usrInp As String = ""
                ' Whether input is read as azimuth or bearing depends on the shared
                ' MapDefault.GenUseAzi switch; the prompt only tells the user which format is
                ' expected.
                Dim prmTxt As String = CStr(IIf(MapDefault.GenUseAzi, "DS> Azimuth (DDD.MMSS)", "DS> Bearing (QDD.MMSS)"))
                Dim pko As New PromptKeywordOptions(vbCrLf & prmTxt)
                pko.AllowNone = True
                ' Arbitrary input lets a bearing or azimuth be typed at the keyword prompt. Text
                ' that matches no keyword arrives in Case Else exactly as typed.
                pko.AllowArbitraryInput = True
                pko.Keywords.Add("Curve")
                ' End is offered only once at least two segments exist, since pntLst holds the
                ' start point plus one point per segment.
                If pntLst.Count > 2 Then pko.Keywords.Add("End")
                pko.Keywords.Add("File")
                pko.Keywords.Add("Save")
                pko.Keywords.Add("Undo")
                Dim pkr As PromptResult = SupExtEditor.ActEdt().GetKeywords(pko)
                If pkr.Status = PromptStatus.OK Then
                    usrInp = pkr.StringResult
                    Select Case usrInp
                        Case "Curve"
                            ' A curve needs an earlier segment, because its starting direction
                            ' comes from the last entry in bakLst.
                            If segCnt.Count > 0 Then
                                Dim tko As New PromptKeywordOptions(vbCrLf & "DS> Turning")
                                tko.Keywords.Add("Left")
                                tko.Keywords.Add("Right")
                                Dim tkr As PromptResult = SupExtEditor.ActEdt().GetKeywords(tko)
                                If tkr.Status = PromptStatus.OK Or tkr.Status = PromptStatus.Keyword Then
                                    Dim trnDir As String = tkr.StringResult
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), vbCrLf & "DS> Bulge, Chord, Delta, Length, Radius, Tangent", True)
                                    Dim mko As New PromptKeywordOptions(vbCrLf & "DS> Method")
                                    ' Each key selects the CircularArcBy builder named by its two
                                    ' letters, and Parameter One and Parameter Two are passed to
                                    ' it in that order.
                                    Dim mthLst As New List(Of String)(New String() {"BC", "CD", "CR", "DL", "DR", "DT", "LR", "RT"})
                                    For Each mthKey As String In mthLst
                                        mko.Keywords.Add(mthKey)
                                    Next
                                    ' Pressing Enter at the method prompt picks CR.
                                    mko.Keywords.Default = "CR"
                                    Dim mkr As PromptResult = SupExtEditor.ActEdt().GetKeywords(mko)
                                    If mkr.Status = PromptStatus.OK Then
                                        Dim p1o As New PromptDoubleOptions(vbCrLf & "DS> Parameter One:")
                                        Dim p1r As PromptDoubleResult = SupExtEditor.ActEdt().GetDouble(p1o)
                                        If p1r.Status = PromptStatus.OK Then
                                            Dim p2o As New PromptDoubleOptions(vbCrLf & "DS> Parameter Two:")
                                            Dim p2r As PromptDoubleResult = SupExtEditor.ActEdt().GetDouble(p2o)
                                            If p2r.Status = PromptStatus.OK Then
                                                Dim mthNam As String = mkr.StringResult
                                                Dim parOne As Double = p1r.Value
                                                Dim parTwo As Double = p2r.Value
                                                ' The arc starts at endPnt, and prvPnt lies behind it
                                                ' along the last segment's outgoing direction.
                                                Dim endPnt As Point3d = pntLst(pntLst.Count - 1)
                                                Dim prvPnt As Point3d = bakLst(bakLst.Count - 1)
                                                Dim arcGeo As New CircularArc3d()
                                                ' Angle parameters are typed as DDD.MMSS and passed
                                                ' through Dms2DD as text: the second value for CD,
                                                ' the first for DL, DR and DT. All other values are
                                                ' used as typed.
                                                Select Case mthNam
                                                    Case "BC"
                                                        ' Every builder receives the arc start, the back
                                                        ' point that fixes the incoming direction, both
                                                        ' parameters and the turn parsed from Left or Right.
                                                        arcGeo = CircularArcBy.BulgeChord(endPnt, prvPnt, parOne, parTwo, ExtCircularArc.TurnFromString(trnDir))
                                                    Case "CD"
                                                        parTwo = GenConvert.Dms2DD(parTwo.ToString())
                                                        arcGeo = CircularArcBy.ChordDelta(endPnt, prvPnt, parOne, parTwo, ExtCircularArc.TurnFromString(trnDir))
                                                    Case "CR"
                                                        arcGeo = CircularArcBy.ChordRadius(endPnt, prvPnt, parOne, parTwo, ExtCircularArc.TurnFromString(trnDir))
                                                    Case "DL"
                                                        parOne = GenConvert.Dms2DD(parOne.ToString())
                                                        arcGeo = CircularArcBy.DeltaLength(endPnt, prvPnt, parOne, parTwo, ExtCircularArc.TurnFromString(trnDir))
                                                    Case "DR"
                                                        parOne = GenConvert.Dms2DD(parOne.ToString())
                                                        arcGeo = CircularArcBy.DeltaRadius(endPnt, prvPnt, parOne, parTwo, ExtCircularArc.TurnFromString(trnDir))
                                                    Case "DT"
                                                        parOne = GenConvert.Dms2DD(parOne.ToString())
                                                        arcGeo = CircularArcBy.DeltaTangent(endPnt, prvPnt, parOne, parTwo, ExtCircularArc.TurnFromString(trnDir))
                                                    Case "LR"
                                                        arcGeo = CircularArcBy.LengthRadius(endPnt, prvPnt, parOne, parTwo, ExtCircularArc.TurnFromString(trnDir))
                                                    Case "RT"
                                                        arcGeo = CircularArcBy.RadiusTangent(endPnt, prvPnt, parOne, parTwo, ExtCircularArc.TurnFromString(trnDir))
                                                    Case Else
                                                        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Curve Parameter Mismatch, Contact AlreMex !!!", True)
                                                End Select
                                                ' Preview graphics are cleared before the arc is
                                                ' added to model space.
                                                SupExtEditor.DrawClear(SupExtEditor.ActEdt())
                                                Using tr As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
                                                    Dim btr As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs(), OpenMode.ForWrite)
                                                    Dim arcObj As Arc = SupExtBlockRec.AddArc(btr, arcGeo)
                                                    oidLst.Add(arcObj.ObjectId)
                                                    ' The arc's end becomes the next start point (taken
                                                    ' from arcGeo, as the host draws a right turn's arc
                                                    ' the other way round), and its length adds to the
                                                    ' total used for the closure ratio.
                                                    pntLst.Add(arcGeo.EndPoint)
                                                    ' Back point for a following curve: one unit from
                                                    ' the arc's end, at the radius azimuth turned by 270
                                                    ' for a right turn or 90 otherwise. With the centre
                                                    ' due south of the end (radius azimuth 0), a left
                                                    ' turn gives azimuth 90, a point one unit east,
                                                    ' behind a curve heading west at that spot.
                                                    bakLst.Add(SupExtMath.PntPolar(arcGeo.EndPoint, SupExtMath.Azimuth(arcGeo.Center, arcGeo.EndPoint) + CDbl(IIf(ExtCircularArc.TurnFromString(trnDir) = ExtCircularArc.TurnDirection.Right, 270, 90)), 1))
                                                    totDis += arcObj.Length
                                                    arcObj.Dispose()
                                                    tr.Commit()
                                                End Using
                                                SupExtEditor.DrawDot(SupExtEditor.ActEdt(), SupExtPoint3d.Last(pntLst), 8)
                                                SupExtEditor.ActEdt().UpdateScreen()
                                                ' Curve lines in the script are C, the turn's first
                                                ' letter, the method key and the two parameters,
                                                ' five lines in all to match segCnt.
                                                scrLst.Add("C")
                                                scrLst.Add(trnDir.Substring(0, 1))
                                                scrLst.Add(mthNam)
                                                ' Parameters are written as typed, angles in DDD.MMSS,
                                                ' since a replay converts them again.
                                                scrLst.Add(CStr(p1r.Value))
                                                scrLst.Add(CStr(p2r.Value))
                                                segCnt.Add(5)
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> First segment cannot be a curve !!!", True)
                            End If
                        Case "End"
                            ' E closes the recorded calls, followed by the closure figures as
                            ' comment lines starting with a semicolon.
                            scrLst.Add("E")
                            ' Closure is measured from the last point entered back to the start
                            ' point.
                            Dim cloAzi As Double = SupExtMath.Azimuth(pntLst(pntLst.Count - 1), pntLst(0))
                            Dim cloDis As Double = SupExtMath.Distance(pntLst(pntLst.Count - 1), pntLst(0), False)
                            ' Ratio of traverse length to misclosure. A 1000 total with a 0.05
                            ' misclosure gives 1/20000; one that shows as 0.0000 closes, 1/Infinity.
                            Dim cloRat As String = If(cloDis < 0.00005, "Infinity", CInt(totDis / cloDis).ToString())
                            Dim cloTxt As String = "CloAzi: " & GenFormat.FmtDmsAng(cloAzi, 0) & " CloDis: " & cloDis.ToString("n4")
                            Dim totTxt As String = "TotDis: " & totDis.ToString("n4") & " CloRat: 1/" & cloRat
                            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> " & cloTxt, True)
                            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> " & totTxt, True)
                            scrLst.Add("; " & cloTxt)
                            scrLst.Add("; " & totTxt)
                            ' The file is written only when nothing else has it open, for example
                            ' a script replay; the command ends either way.
                            If Not GenSystem.FileInUse(scrFil) Then
                                GenStrings.SaveFile(scrLst, scrFil)
                                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Output file created/updated.", True)
                            Else
                                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Output file locked, script running?", True)
                            End If
                            isDone = True
                        Case "File"
                            ' The dialog only chooses the path. The overwrite warning is off
                            ' because nothing is written until Save or End.
                            Using sfd As New System.Windows.Forms.SaveFileDialog()
                                sfd.Filter = "CAD Script Files (*.scr)|*.scr"
                                sfd.Title = "Specify Script File"
                                sfd.OverwritePrompt = False
                                sfd.FileName = scrFil
                                If sfd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                                    scrFil = sfd.FileName
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Output File [" & scrFil & "]", True)
                                End If
                            End Using
                        Case "Save"
                            ' Save writes the calls so far without ending the command and without
                            ' the in-use check that End makes.
                            GenStrings.SaveFile(scrLst, scrFil)
                        Case "Undo"
                            ' With nothing drawn, Undo does nothing, so the start point always
                            ' survives.
                            If oidLst.Count > 0 Then
                                Dim segNum As Integer = oidLst.Count
                                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Removing Segment " & segNum & " ... ", False)
                                SupExtEditor.DrawClear(SupExtEditor.ActEdt())
                                Using tr As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
                                    Dim segObj As Curve = DirectCast(tr.GetObject(oidLst(oidLst.Count - 1), OpenMode.ForWrite), Curve)
                                    ' Distance at the end parameter is the segment's full length,
                                    ' the amount its creation added to totDis.
                                    totDis -= segObj.GetDistanceAtParameter(segObj.EndParam)
                                    segObj.Erase()
                                    tr.Commit()
                                End Using
                                oidLst.RemoveAt(oidLst.Count - 1)
                                Dim remCnt As Integer = segCnt(segCnt.Count - 1)
                                ' Drops the script lines recorded for the last segment, then its
                                ' end and back points, so the next call starts from the previous point.
                                scrLst.RemoveRange(scrLst.Count - remCnt, remCnt)
                                segCnt.RemoveAt(segCnt.Count - 1)
                                pntLst.RemoveAt(pntLst.Count - 1)
                                bakLst.RemoveAt(bakLst.Count - 1)
                                ' The marker is redrawn on the point the next segment now starts
                                ' from.
                                SupExtEditor.DrawDot(SupExtEditor.ActEdt(), pntLst(pntLst.Count - 1), 8)
                                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Removing Segment " & segNum & " ... Done.", True)
                            End If
                        Case Else
                            ' Typed text becomes an azimuth in decimal degrees, read as DDD.MMSS
                            ' when azimuths are in use or as a quadrant bearing otherwise.
                            Dim segAzi As Double = CDbl(IIf(MapDefault.GenUseAzi, GenConvert.Dms2DD(usrInp), GenConvert.BrgQua2Az(usrInp)))
                            SupExtEditor.DrawClear(SupExtEditor.ActEdt())
                            ' A pointer from the current point along the entered direction
                            ' previews the course while the distance is asked.
                            SupExtEditor.DrawPointer(SupExtEditor.ActEdt(), pntLst(pntLst.Count - 1), segAzi, 8)
                            Dim dso As New PromptStringOptions(vbCrLf & "DS> Distance:")
                            Dim dsr As PromptResult = SupExtEditor.ActEdt().GetString(dso)
                            If dsr.Status = PromptStatus.OK Then
                                Dim disTxt As String = dsr.StringResult.ToUpper()
                                ' Plain numbers are used as typed. IsNumeric checks the original
                                ' text, while the parser below walks the uppercase copy, so marker
                                ' letters work in either case.
                                If IsNumeric(dsr.StringResult) Then
                                    segDis = GenStrings.ToDouble(disTxt)
                                Else
                                    Using tr As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
                                        Dim uniVal As Integer = Project.SystemDetails("").UniVal
                                        Dim curVal As String = ""
                                        Dim chnVal As String = ""
                                        Dim lnkVal As String = ""
                                        Dim rodVal As String = ""
                                        ' Non-numeric distances are read as numbers each closed by
                                        ' a marker letter. Characters build up until C, L or R
                                        ' hands them to that slot, so 3C12L puts 3 in the C slot
                                        ' and 12 in the L slot. Text after the last marker is
                                        ' ignored, and a repeated marker keeps only its last
                                        ' value.
                                        For chrIdx As Integer = 1 To disTxt.Length
                                            Dim curChr As String = disTxt.Substring(chrIdx - 1, 1)
                                            Select Case curChr
                                                Case "C"
                                                    chnVal = curVal
                                                    curVal = ""
                                                Case "L"
                                                    lnkVal = curVal
                                                    curVal = ""
                                                Case "R"
                                                    rodVal = curVal
                                                    curVal = ""
                                                Case Else
                                                    curVal &= curChr
                                            End Select
                                        Next
                                        segDis = 0
                                        ' Each filled slot is multiplied by SupExtUnits.UnitScale
                                        ' with its own code, -3, -4 or -5, and the project's unit
                                        ' value, and the products are summed.
                                        If GenStrings.IsValid(chnVal) Then segDis += GenStrings.ToDouble(chnVal) * SupExtUnits.UnitScale(-3, uniVal)
                                        If GenStrings.IsValid(lnkVal) Then segDis += GenStrings.ToDouble(lnkVal) * SupExtUnits.UnitScale(-4, uniVal)
                                        If GenStrings.IsValid(rodVal) Then segDis += GenStrings.ToDouble(rodVal) * SupExtUnits.UnitScale(-5, uniVal)
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Converted Distance: " & segDis.ToString("0.000"), True)
                                        tr.Commit()
                                    End Using
                                End If
                                SupExtEditor.DrawClear(SupExtEditor.ActEdt())
                                ' Course lines in the script are the bearing or azimuth text as
                                ' typed and the distance after any conversion, two lines to match
                                ' segCnt.
                                scrLst.Add(usrInp)
                                scrLst.Add(segDis.ToString())
                                segCnt.Add(2)
                                Using tr As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
                                    Dim btr As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs(), OpenMode.ForWrite)
                                    Dim linObj As New Line()
                                    linObj.SetDatabaseDefaults()
                                    linObj.StartPoint = pntLst(pntLst.Count - 1)
                                    ' The end point comes from the current point, the azimuth and
                                    ' the distance; the last argument, Double.MinValue, is passed
                                    ' as-is.
                                    linObj.EndPoint = SupExtMath.PntPolar(pntLst(pntLst.Count - 1), segAzi, segDis, Double.MinValue)
                                    btr.AppendEntity(linObj)
                                    tr.AddNewlyCreatedDBObject(linObj, True)
                                    oidLst.Add(linObj.ObjectId)
                                    pntLst.Add(linObj.EndPoint)
                                    bakLst.Add(linObj.StartPoint)
                                    linObj.Dispose()
                                    tr.Commit()
                                End Using
                                SupExtEditor.DrawDot(SupExtEditor.ActEdt(), pntLst(pntLst.Count - 1), 8)
                                ' The distance is added only after the line is drawn, so totDis
                                ' matches what is on screen.
                                totDis += segDis
                            Else
                                ' A distance prompt that does not return OK ends the whole
                                ' command; segments already drawn stay, and the script is not
                                ' written.
                                isDone = True
                            End If
                    End Select
                Else
                    ' Likewise, Enter or Esc at the course prompt ends the command without saving
                    ' and leaves drawn segments in place.
                    isDone = True
                End If
            Loop
        End If
        ' Transient graphics are cleared on every way out of the command.
        SupExtEditor.DrawClear(SupExtEditor.ActEdt())
    End Sub

    ''' <summary>
    ''' Deletes all selected parcels in one command run and reports how many were deleted.
    ''' </summary>
    Public Sub DeleteMulti()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        Dim acDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        ' The transaction opens before the prompt and is committed even when the pick is
        ' cancelled, in which case nothing has changed.
        Using tr As Transaction = acDb.TransactionManager.StartTransaction()
            SupExtEditor.ActEdt().WriteMessage(vbLf & "DS> Select Parcels ...")
            Dim tvl As New List(Of TypedValue)
            ' AECC_PARCEL is the DXF name that limits the pick to parcels.
            tvl.Add(New TypedValue(DxfCode.Start, "AECC_PARCEL"))
            Dim flt As New SelectionFilter(tvl.ToArray())
            Dim psr As PromptSelectionResult = SupExtEditor.ActEdt().GetSelection(flt)
            If psr.Status = PromptStatus.OK Then
                Dim delCnt As Integer = 0
                For Each parOid As ObjectId In psr.Value.GetObjectIds()
                    ' Each parcel is opened for write and erased, so the reported count equals the
                    ' number picked.
                    Dim parObj As CivDbs.Parcel = DirectCast(tr.GetObject(parOid, OpenMode.ForWrite), CivDbs.Parcel)
                    parObj.Erase()
                    delCnt += 1
                Next
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Total of (" & delCnt & ") Parcels Deleted", True)
            End If
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Adds each picked parcel's boundary to model space as a polyline, offset by a distance that
    ''' is remembered in the registry and offered as the next default; a zero distance draws the
    ''' boundary itself.
    ''' </summary>
    Public Sub DrawPolylines()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        Dim regKey As String = "ParDrwPol"
        SupExtEditor.ActEdt().WriteMessage(vbLf & "DS> Select Parcels ...")
        Dim tvl As New List(Of TypedValue)
        tvl.Add(New TypedValue(DxfCode.Start, "AECC_PARCEL"))
        Dim flt As New SelectionFilter(tvl.ToArray())
        Dim psr As PromptSelectionResult = SupExtEditor.ActEdt().GetSelection(flt)
        If psr.Status = PromptStatus.OK Then
            Dim pdo As New PromptDistanceOptions(vbCrLf & "DS> Offset Distance:")
            ' The first run defaults to 0.0.
            pdo.DefaultValue = CDbl(GenRegistry.RegGetValue("C3DTools", regKey, "OfsDis", 0.0))
            Dim pdr As PromptDoubleResult = SupExtEditor.ActEdt().GetDistance(pdo)
            If pdr.Status = PromptStatus.OK Then
                GenRegistry.RegPutValue("C3DTools", regKey, "OfsDis", pdr.Value)
                Using tr As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
                    Dim btr As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs(), OpenMode.ForWrite)
                    For Each parOid As ObjectId In psr.Value.GetObjectIds()
                        Dim parObj As CivDbs.Parcel = DirectCast(parOid.GetObject(OpenMode.ForRead), CivDbs.Parcel)
                        ' Parcels.GetData is looked up by site name and parcel name joined with a
                        ' bar, and its PlnObj is the polyline that gets added.
                        Dim parInf As Parcels.ParcelInfo = Parcels.GetData(CivCommon.SiteName(parObj) & "|" & parObj.Name, False)
                        Dim plnObj As Polyline = parInf.PlnObj
                        ' Any nonzero value, positive or negative, is offset; which side each sign
                        ' reaches depends on GetOffsetCurves and the boundary's direction.
                        If Not pdr.Value.Equals(0.0) Then
                            Dim ofsCol As DBObjectCollection = plnObj.GetOffsetCurves(pdr.Value)
                            ' When the offset does not come back as exactly one curve, the
                            ' un-offset boundary is drawn instead, with no message.
                            If ofsCol.Count = 1 Then plnObj = DirectCast(ofsCol(0), Polyline)
                        End If
                        btr.AppendEntity(plnObj)
                        tr.AddNewlyCreatedDBObject(plnObj, True)
                    Next
                    tr.Commit()
                End Using
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds segment labels to every picked parcel in one run of the ADDPARCELSEGMENTLABELS command.
    ''' Each parcel's area label point and the chosen direction are passed in, and the direction is
    ''' remembered for next time.
    ''' </summary>
    Public Sub LabelMulti()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        Dim civDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim acDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using tr As Transaction = acDb.TransactionManager.StartTransaction()
            SupExtEditor.ActEdt().WriteMessage(vbLf & "DS> Select Parcels ...")
            Dim tvl As New List(Of TypedValue)
            tvl.Add(New TypedValue(DxfCode.Start, "AECC_PARCEL"))
            Dim flt As New SelectionFilter(tvl.ToArray())
            Dim psr As PromptSelectionResult = SupExtEditor.ActEdt().GetSelection(flt)
            If psr.Status = PromptStatus.OK Then
                Dim pko As New PromptKeywordOptions(vbCrLf & "DS> Direction ")
                pko.Keywords.Add("CLockwise")
                pko.Keywords.Add("COunterclockwise")
                ' Defaults to the direction used last, or CLockwise on the first run.
                pko.Keywords.Default = CStr(GenRegistry.RegGetValue("C3DTools", "ParMulCmd", "LblDir", "CLockwise"))
                Dim pkr As PromptResult = SupExtEditor.ActEdt().GetKeywords(pko)
                If pkr.Status = PromptStatus.OK Then
                    GenRegistry.RegPutValue("C3DTools", "ParMulCmd", "LblDir", pkr.StringResult)
                    Dim oidCol As New ObjectIdCollection(psr.Value.GetObjectIds())
                    Dim parOids As New List(Of ObjectId)
                    Dim parPnts As New List(Of Point3d)
                    For Each oid As ObjectId In oidCol
                        Dim obj As Object = oid.GetObject(OpenMode.ForRead)
                        ' Only parcels are kept; each one's AreaLocation is the point handed to
                        ' the command to identify it.
                        If TypeOf obj Is CivDbs.Parcel Then
                            Dim parObj As CivDbs.Parcel = DirectCast(obj, CivDbs.Parcel)
                            parOids.Add(parObj.ObjectId)
                            parPnts.Add(parObj.AreaLocation)
                        End If
                    Next
                    If parPnts.Count > 0 Then
                        ' The parcel ids go to SupExtDatabase.ModelFloat before the command runs.
                        SupExtDatabase.ModelFloat(SupExtDatabase.ActDbs(), parOids)
                        ' A leading underscore makes the keyword, like the command name, the
                        ' English form regardless of the host's language.
                        Dim dirKey As String = "_" & pkr.StringResult
                        ' Command echo is off while the command runs and is set to 1 afterwards,
                        ' not to whatever it was before.
                        Application.SetSystemVariable("CMDECHO", 0)
                        Using rb As New ResultBuffer()
                            rb.Add(New TypedValue(CInt(LispDataType.Text), "_ADDPARCELSEGMENTLABELS"))
                            ' Input follows the command's own prompt order: one point and one
                            ' direction per parcel, then an empty string that ends it.
                            For Each parPnt As Point3d In parPnts
                                rb.Add(New TypedValue(CInt(LispDataType.Point3d), parPnt))
                                rb.Add(New TypedValue(CInt(LispDataType.Text), dirKey))
                            Next
                            rb.Add(New TypedValue(CInt(LispDataType.Text), ""))
                            Dim cmdRes As Integer = SupExtEditor.RunCommand(rb)
                        End Using
                        Application.SetSystemVariable("CMDECHO", 1)
                        ' Two escape characters are sent afterwards to cancel anything the command
                        ' may still be waiting for.
                        SupExtEditor.SendCommand(SupExtEditor.ActEdt(), ChrW(27) & ChrW(27), False, True, False)
                    End If
                End If
            End If
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Builds a setback outline for one parcel. The user picks where the front and rear boundary
    ''' pieces begin and end. Each of the four pieces (front, side, rear, side) is offset by its own
    ''' setback, trimmed where neighbours meet and joined into one closed polyline. The three
    ''' setbacks can be changed at the parcel prompt and are kept in the registry.
    ''' </summary>
    Public Sub SetbackOffsets()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        Dim regKey As String = "ParSetBak"
        ' Defaults on first use are 15 front, 5 side and 25 rear.
        Dim frtOfs As Double = CDbl(GenRegistry.RegGetValue("C3DTools", regKey, "FrtOfs", 15.0))
        Dim sidOfs As Double = CDbl(GenRegistry.RegGetValue("C3DTools", regKey, "SidOfs", 5.0))
        Dim bakOfs As Double = CDbl(GenRegistry.RegGetValue("C3DTools", regKey, "BakOfs", 25.0))
        Dim isDone As Boolean = False
        ' The loop repeats until a parcel has been fully processed or the parcel prompt is
        ' cancelled. A setback keyword or a cancelled corner pick returns to the parcel prompt.
        Do While Not isDone
            SupExtEditor.EchoString(SupExtEditor.ActEdt(), String.Format("DS> Front:{0}, Side:{1}, Rear:{2}", frtOfs.ToString("0.0"), sidOfs.ToString("0.0"), bakOfs.ToString("0.0")), True)
            Dim peo As New PromptEntityOptions(vbLf & "DS> Select Parcel: ")
            peo.SetRejectMessage(vbLf & "DS> Selection Error !")
            peo.Keywords.Add("Front")
            peo.Keywords.Add("Side")
            peo.Keywords.Add("Rear")
            ' The True argument asks for an exact class match, so only Parcel objects are
            ' accepted.
            peo.AddAllowedClass(GetType(CivDbs.Parcel), True)
            Dim per As PromptEntityResult = SupExtEditor.ActEdt().GetEntity(peo)
            If per.Status = PromptStatus.OK Then
                ' The user's object snap setting is saved so it can be restored after the corner
                ' picks, whatever their outcome.
                Dim osMode As Short = CShort(Application.GetSystemVariable("OSMODE"))
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Osnap set to EndPoint ...", True)
                ' Setting 1 snaps to endpoints only, so the picks land on boundary vertices.
                Application.SetSystemVariable("OSMODE", 1)
                Dim fbo As New PromptPointOptions(vbCrLf & "DS> Front Begins: ")
                ' Each corner prompt rubber-bands from the point where the parcel was picked.
                fbo.UseBasePoint = True
                fbo.BasePoint = per.PickedPoint
                Dim fbr As PromptPointResult = SupExtEditor.ActEdt().GetPoint(fbo)
                If fbr.Status = PromptStatus.OK Then
                    Dim feo As New PromptPointOptions(vbCrLf & "DS> Front Ends: ")
                    feo.UseBasePoint = True
                    feo.BasePoint = per.PickedPoint
                    Dim fer As PromptPointResult = SupExtEditor.ActEdt().GetPoint(feo)
                    If fer.Status = PromptStatus.OK Then
                        Dim rbo As New PromptPointOptions(vbCrLf & "DS> Rear Begins: ")
                        rbo.UseBasePoint = True
                        rbo.BasePoint = per.PickedPoint
                        Dim rbr As PromptPointResult = SupExtEditor.ActEdt().GetPoint(rbo)
                        If rbr.Status = PromptStatus.OK Then
                            Dim reo As New PromptPointOptions(vbCrLf & "DS> Rear Ends: ")
                            reo.UseBasePoint = True
                            reo.BasePoint = per.PickedPoint
                            Dim rer As PromptPointResult = SupExtEditor.ActEdt().GetPoint(reo)
                            If rer.Status = PromptStatus.OK Then
                                Dim parInf As Parcels.ParcelInfo
                                parInf = Nothing
                                Using tr As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
                                    Dim btr As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs(), OpenMode.ForWrite)
                                    Dim parObj As CivDbs.Parcel = DirectCast(per.ObjectId.GetObject(OpenMode.ForRead), CivDbs.Parcel)
                                    parInf = Parcels.GetData(CivCommon.SiteName(parObj) & "|" & parObj.Name, False)
                                    ' The boundary is made clockwise first, so every piece runs
                                    ' the same way round and one offset sign puts all four on the
                                    ' same side.
                                    If Not SupExtPolyline.Clockwise(parInf.PlnObj) Then SupExtPolyline.Reverse(parInf.PlnObj)
                                    Dim ofsLst As New List(Of Curve)
                                    Dim vtxLst As New List(Of Vertex3d)
                                    Dim vtxOrg As List(Of Vertex3d) = GenFigures.GetData(parInf.PlnObj)
                                    ' Break points run front begin, front end, rear begin, rear
                                    ' end and back to front begin. This cuts the boundary into
                                    ' four pieces: front, first side, rear, second side.
                                    Dim brkPnts As New List(Of Point3d)(New Point3d() {fbr.Value, fer.Value, rbr.Value, rer.Value, fbr.Value})
                                    ' Offsets line up with those pieces, with the side setback
                                    ' used for both sides.
                                    Dim ofsDis As New List(Of Double)(New Double() {frtOfs, sidOfs, bakOfs, sidOfs})
                                    For segIdx As Integer = 0 To brkPnts.Count - 2
                                        Dim segBeg As Point3d = brkPnts(segIdx + 0)
                                        Dim segEnd As Point3d = brkPnts(segIdx + 1)
                                        ' Each piece starts from a fresh copy of the boundary's
                                        ' vertices, handed to SetOrigin with the piece's start
                                        ' point before a temporary polyline is built from it.
                                        vtxLst = New List(Of Vertex3d)(vtxOrg)
                                        Vertex3dList.SetOrigin(vtxLst, segBeg)
                                        Using tmpPln As New Polyline()
                                            tmpPln.SetDatabaseDefaults()
                                            Dim splPnts As Point3dCollection
                                            For vtxIdx As Integer = 0 To vtxLst.Count - 1
                                                ' Vertices go in as 2D points with their bulges and
                                                ' zero widths.
                                                tmpPln.AddVertexAt(vtxIdx, SupExtPoint3d.To2D(vtxLst(vtxIdx).Point), vtxLst(vtxIdx).Bulge, 0, 0)
                                            Next
                                            splPnts = New Point3dCollection()
                                            splPnts.Add(segBeg)
                                            splPnts.Add(segEnd)
                                            ' The first curve from splitting at the piece's start
                                            ' and end points is taken as the piece.
                                            Using splCol As DBObjectCollection = tmpPln.GetSplitCurves(splPnts)
                                                ' When the split yields nothing, the piece is
                                                ' skipped; that leaves fewer than four offsets, and
                                                ' no outline is drawn.
                                                If splCol.Count > 0 Then
                                                    Using splCrv As Curve = DirectCast(splCol(0), Curve)
                                                        ' Only the first offset curve is used. It is cloned
                                                        ' so it outlives the disposal of the split and
                                                        ' offset objects.
                                                        Dim ofsCol As DBObjectCollection = splCrv.GetOffsetCurves(ofsDis(segIdx))
                                                        Using ofsCrv As Curve = DirectCast(ofsCol(0), Curve)
                                                            ofsLst.Add(DirectCast(ofsCrv.Clone(), Curve))
                                                        End Using
                                                    End Using
                                                    For Each tmpCrv As Curve In splCol
                                                        tmpCrv.Dispose()
                                                    Next
                                                End If
                                            End Using
                                        End Using
                                    Next
                                    ' The boundary polyline from GetData is released once all
                                    ' pieces are offset.
                                    parInf.PlnObj.Dispose()
                                    parInf = Nothing
                                    ' The outline is built only when all four pieces were offset.
                                    If ofsLst.Count = 4 Then
                                        Dim frtCrv As Curve = ofsLst(0)
                                        Dim sd1Crv As Curve = ofsLst(1)
                                        Dim bakCrv As Curve = ofsLst(2)
                                        Dim sd2Crv As Curve = ofsLst(3)
                                        Dim newOids As New List(Of ObjectId)
                                        Dim frtSd1 As Point3d
                                        Dim sd2Frt As Point3d
                                        Dim sd1Bak As Point3d
                                        Dim bakSd2 As Point3d
                                        Dim intPnts As New Point3dCollection()
                                        ' Each neighbouring pair is intersected with both curves
                                        ' extended, so corners are found even when the offsets
                                        ' stop short of each other. With several crossings, the
                                        ' one nearest the first curve's end point is the corner.
                                        frtCrv.IntersectWith(sd1Crv, Intersect.ExtendBoth, intPnts, IntPtr.Zero, IntPtr.Zero)
                                        If intPnts.Count > 0 Then frtSd1 = SupExtPoint3d.ClosestTo(SupExtPntCollection.ToList3D(intPnts), frtCrv.EndPoint, 0)
                                        intPnts.Clear()
                                        sd1Crv.IntersectWith(bakCrv, Intersect.ExtendBoth, intPnts, IntPtr.Zero, IntPtr.Zero)
                                        If intPnts.Count > 0 Then sd1Bak = SupExtPoint3d.ClosestTo(SupExtPntCollection.ToList3D(intPnts), sd1Crv.EndPoint, 0)
                                        intPnts.Clear()
                                        bakCrv.IntersectWith(sd2Crv, Intersect.ExtendBoth, intPnts, IntPtr.Zero, IntPtr.Zero)
                                        If intPnts.Count > 0 Then bakSd2 = SupExtPoint3d.ClosestTo(SupExtPntCollection.ToList3D(intPnts), bakCrv.EndPoint, 0)
                                        intPnts.Clear()
                                        sd2Crv.IntersectWith(frtCrv, Intersect.ExtendBoth, intPnts, IntPtr.Zero, IntPtr.Zero)
                                        If intPnts.Count > 0 Then sd2Frt = SupExtPoint3d.ClosestTo(SupExtPntCollection.ToList3D(intPnts), sd2Crv.EndPoint, 0)
                                        Dim crvIdx As Integer = 0
                                        ' Each offset curve gets its two corners in travel order:
                                        ' front from the second side's corner to the first side's,
                                        ' then the first side, the rear and the second side.
                                        Dim pntPairs As New List(Of SupExtPoint3d.Point3dPair)
                                        pntPairs.Add(New SupExtPoint3d.Point3dPair(sd2Frt, frtSd1))
                                        pntPairs.Add(New SupExtPoint3d.Point3dPair(frtSd1, sd1Bak))
                                        pntPairs.Add(New SupExtPoint3d.Point3dPair(sd1Bak, bakSd2))
                                        pntPairs.Add(New SupExtPoint3d.Point3dPair(bakSd2, sd2Frt))
                                        For Each pntPair As SupExtPoint3d.Point3dPair In pntPairs
                                            ' Corners are projected onto the extended curve and
                                            ' then ordered by parameter, because the split points
                                            ' must ascend along the curve.
                                            pntPair.Item1 = ofsLst(crvIdx).GetClosestPointTo(pntPair.Item1, True)
                                            pntPair.Item2 = ofsLst(crvIdx).GetClosestPointTo(pntPair.Item2, True)
                                            Dim prmBeg As Double = ofsLst(crvIdx).GetParameterAtPoint(pntPair.Item1)
                                            Dim prmEnd As Double = ofsLst(crvIdx).GetParameterAtPoint(pntPair.Item2)
                                            Dim trmPnts As New Point3dCollection()
                                            If prmEnd > prmBeg Then
                                                trmPnts.Add(pntPair.Item1)
                                                trmPnts.Add(pntPair.Item2)
                                            Else
                                                trmPnts.Add(pntPair.Item2)
                                                trmPnts.Add(pntPair.Item1)
                                            End If
                                            Using trmCol As DBObjectCollection = ofsLst(crvIdx).GetSplitCurves(trmPnts)
                                                For Each trmCrv As Curve In trmCol
                                                    ' Of the split pieces, only the one that starts at
                                                    ' the first split point and ends at the second,
                                                    ' compared with Equals, is added to model space.
                                                    If trmCrv.StartPoint.Equals(trmPnts(0)) Then
                                                        If trmCrv.EndPoint.Equals(trmPnts(1)) Then
                                                            newOids.Add(btr.AppendEntity(trmCrv))
                                                            tr.AddNewlyCreatedDBObject(trmCrv, True)
                                                        End If
                                                    End If
                                                Next
                                            End Using
                                            crvIdx += 1
                                        Next
                                        ' The first trimmed curve absorbs the others through
                                        ' JoinEntities. The indexes it returns identify the pieces
                                        ' joined into it, and those are erased.
                                        Dim jnEnt As Entity = DirectCast(newOids(0).GetObject(OpenMode.ForRead), Entity)
                                        newOids.RemoveAt(0)
                                        Dim jnLst As New List(Of Entity)
                                        For Each newOid As ObjectId In newOids
                                            jnLst.Add(DirectCast(newOid.GetObject(OpenMode.ForRead), Entity))
                                        Next
                                        Dim jnIdxs As IntegerCollection = jnEnt.JoinEntities(jnLst.ToArray())
                                        For jnIdx As Integer = 0 To jnIdxs.Count - 1
                                            Dim ersEnt As Entity = jnLst(jnIdxs(jnIdx))
                                            ersEnt.[Erase]()
                                        Next
                                        ' The joined entity is treated as a polyline and closed to
                                        ' form the outline.
                                        Dim bndPln As Polyline = DirectCast(jnEnt, Polyline)
                                        bndPln.Closed = True
                                    End If
                                    tr.Commit()
                                End Using
                                ' One parcel per run: once a full set of corner picks has been
                                ' made, the command ends.
                                isDone = True
                            End If
                        End If
                    End If
                End If
                ' OSMODE is restored after every parcel pick, whether or not all four corners were
                ' given.
                Application.SetSystemVariable("OSMODE", osMode)
            ElseIf per.Status = PromptStatus.Keyword Then
                ' A keyword at the parcel prompt changes one setback, stores it, and returns to
                ' the prompt, which then shows the new values.
                Select Case per.StringResult
                    Case "Front"
                        Dim fdo As New PromptDistanceOptions(vbCrLf & "DS> Front Setback:")
                        Dim fdr As PromptDoubleResult = SupExtEditor.ActEdt().GetDistance(fdo)
                        If fdr.Status = PromptStatus.OK Then
                            frtOfs = fdr.Value
                            GenRegistry.RegPutValue("C3DTools", regKey, "FrtOfs", frtOfs)
                        End If
                    Case "Side"
                        Dim sdo As New PromptDistanceOptions(vbCrLf & "DS> Side Setback:")
                        Dim sdr As PromptDoubleResult = SupExtEditor.ActEdt().GetDistance(sdo)
                        If sdr.Status = PromptStatus.OK Then
                            sidOfs = sdr.Value
                            GenRegistry.RegPutValue("C3DTools", regKey, "SidOfs", sidOfs)
                        End If
                    Case "Rear"
                        Dim rdo As New PromptDistanceOptions(vbCrLf & "DS> Rear Setback:")
                        Dim rdr As PromptDoubleResult = SupExtEditor.ActEdt().GetDistance(rdo)
                        If rdr.Status = PromptStatus.OK Then
                            bakOfs = rdr.Value
                            GenRegistry.RegPutValue("C3DTools", regKey, "BakOfs", bakOfs)
                        End If
                End Select
            ElseIf per.Status = PromptStatus.Cancel Then
                isDone = True
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Replaces text in the names of the picked parcels.
    ''' </summary>
    Public Sub RenameMulti()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        Dim civDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim acDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using tr As Transaction = acDb.TransactionManager.StartTransaction()
            SupExtEditor.ActEdt().WriteMessage(vbLf & "DS> Select Parcels ...")
            Dim tvl As New List(Of TypedValue)
            tvl.Add(New TypedValue(DxfCode.Start, "AECC_PARCEL"))
            Dim flt As New SelectionFilter(tvl.ToArray())
            Dim psr As PromptSelectionResult = SupExtEditor.ActEdt().GetSelection(flt)
            If psr.Status = PromptStatus.OK Then
                Dim fso As New PromptStringOptions(vbCrLf & "DS> Find String: ")
                ' Spaces are allowed so the search and replacement text can contain them.
                fso.AllowSpaces = True
                Dim fsr As PromptResult = SupExtEditor.ActEdt().GetString(fso)
                ' An empty search string stops the command. The replacement may be empty, which
                ' deletes the found text.
                If fsr.Status = PromptStatus.OK AndAlso fsr.StringResult <> "" Then
                    Dim rso As New PromptStringOptions(vbCrLf & "DS> Replacement: ")
                    rso.AllowSpaces = True
                    Dim rsr As PromptResult = SupExtEditor.ActEdt().GetString(rso)
                    If rsr.Status = PromptStatus.OK Then
                        For Each parOid As ObjectId In psr.Value.GetObjectIds()
                            Dim parObj As CivDbs.Parcel = DirectCast(tr.GetObject(parOid, OpenMode.ForWrite), CivDbs.Parcel)
                            ' String.Replace is case-sensitive and changes every occurrence, so
                            ' finding LOT and replacing with Lot turns LOT12 into Lot12.
                            parObj.Name = parObj.Name.Replace(fsr.StringResult, rsr.StringResult)
                        Next
                    End If
                End If
            End If
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Selects parcels by area range, or by matching the parcel or site name against a VB Like
    ''' pattern, and makes them the current selection. The option chosen is remembered.
    ''' </summary>
    Public Sub SelectMulti()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        Dim civDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim acDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using tr As Transaction = acDb.TransactionManager.StartTransaction()
            Dim parLst As List(Of Parcels.ParcelInfo) = Parcels.Details()
            Dim pko As New PromptKeywordOptions(vbCrLf & "DS> Option ")
            pko.Keywords.Add("Area")
            pko.Keywords.Add("Name")
            pko.Keywords.Add("Site")
            pko.Keywords.Default = CStr(GenRegistry.RegGetValue("C3DTools", "ParMulCmd", "SelOpt", "Area"))
            Dim pkr As PromptResult = SupExtEditor.ActEdt().GetKeywords(pko)
            If pkr.Status = PromptStatus.OK Then
                GenRegistry.RegPutValue("C3DTools", "ParMulCmd", "SelOpt", pkr.StringResult)
                Dim selCol As New ObjectIdCollection()
                Select Case pkr.StringResult.ToUpper()
                    Case "AREA"
                        ' The range defaults to the smallest and largest area among all parcels
                        ' from Parcels.Details; with no parcels the defaults stay at
                        ' Double.MaxValue and Double.MinValue.
                        Dim minAre As Double = Double.MaxValue
                        Dim maxAre As Double = Double.MinValue
                        For Each parInf As Parcels.ParcelInfo In parLst
                            minAre = Math.Min(minAre, parInf.AreVal)
                            maxAre = Math.Max(maxAre, parInf.AreVal)
                        Next
                        Dim mno As New PromptDoubleOptions(vbCrLf & "DS> Minimum:")
                        mno.AllowZero = True
                        mno.DefaultValue = minAre
                        Dim mnr As PromptDoubleResult = SupExtEditor.ActEdt().GetDouble(mno)
                        If mnr.Status = PromptStatus.OK Then
                            Dim mxo As New PromptDoubleOptions(vbCrLf & "DS> Maximum:")
                            ' A zero maximum is refused, while the minimum may be zero.
                            mxo.AllowZero = False
                            mxo.DefaultValue = maxAre
                            Dim mxr As PromptDoubleResult = SupExtEditor.ActEdt().GetDouble(mxo)
                            If mxr.Status = PromptStatus.OK Then
                                For Each parInf As Parcels.ParcelInfo In parLst
                                    ' GenDouble.Between decides whether an area falls in the
                                    ' range, with both bounds passed as typed.
                                    If GenDouble.Between(parInf.AreVal, mnr.Value, mxr.Value) Then selCol.Add(parInf.ObjOid)
                                Next
                            End If
                        End If
                    Case "NAME"
                        Dim nmo As New PromptStringOptions(vbCrLf & "DS> Match:")
                        Dim nmr As PromptResult = SupExtEditor.ActEdt().GetString(nmo)
                        If nmr.Status = PromptStatus.OK Then
                            For Each parInf As Parcels.ParcelInfo In parLst
                                ' In Like patterns, * matches any run of characters, ? one
                                ' character, # one digit and [...] a set, so LOT* matches LOT12.
                                If parInf.ParNam Like nmr.StringResult Then selCol.Add(parInf.ObjOid)
                            Next
                        End If
                    Case "SITE"
                        Dim sto As New PromptStringOptions(vbCrLf & "DS> Match:")
                        Dim str As PromptResult = SupExtEditor.ActEdt().GetString(sto)
                        If str.Status = PromptStatus.OK Then
                            For Each parInf As Parcels.ParcelInfo In parLst
                                If parInf.SitNam Like str.StringResult Then selCol.Add(parInf.ObjOid)
                            Next
                        End If
                End Select
                ' The selection is set only when something matched; otherwise a message says no
                ' parcel qualified.
                If selCol.Count > 0 Then
                    SupExtEditor.SetSelection(SupExtEditor.ActEdt(), SupExtObjectId.ToList(selCol))
                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Total of (" & selCol.Count & ") Parcels Selected", True)
                Else
                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> No Qualifying Parcels Found !!!", True)
                End If
            End If
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Fills a grid with one row per site, followed by one row per parcel in it with its area and
    ''' description, and hands the grid to SupExtDataGrid.PromptOutput.
    ''' </summary>
    Public Sub SiteReport()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        Using dgv As New System.Windows.Forms.DataGridView()
            dgv.AllowUserToAddRows = False
            dgv.RowHeadersVisible = False
            dgv.Columns.Add("COL000", "Site")
            dgv.Columns.Add("COL001", "Parcel")
            dgv.Columns.Add("COL002", "Area")
            dgv.Columns.Add("COL003", "Description")
            dgv.Tag = "Site Area Report"
            Using tr As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
                Dim civDoc As CivilDocument = CivilApplication.ActiveDocument
                For Each sitOid As ObjectId In civDoc.GetSiteIds()
                    Dim sitObj As CivDbs.Site = DirectCast(tr.GetObject(sitOid, OpenMode.ForRead), CivDbs.Site)
                    ' Sites whose name starts with { or ends with } are left out of the report.
                    If Not sitObj.Name.StartsWith("{") AndAlso Not sitObj.Name.EndsWith("}") Then
                        Dim sitRow As Integer = dgv.Rows.Add()
                        dgv(0, sitRow).Value = sitObj.Name
                        Dim parNams As New List(Of String)
                        ' Area and description are keyed by parcel name so the rows can follow the
                        ' sorted name list. A site with two parcels of the same name fails on Add.
                        Dim parDat As New Dictionary(Of String, Tuple(Of Double, String))
                        Dim parOids As ObjectIdCollection = sitObj.GetParcelIds()
                        For Each parOid As ObjectId In parOids
                            Dim parObj As CivDbs.Parcel = DirectCast(parOid.GetObject(OpenMode.ForRead), CivDbs.Parcel)
                            parNams.Add(parObj.Name)
                            parDat.Add(parObj.Name, Tuple.Create(parObj.Area, parObj.Description))
                        Next
                        ' SortNumericAlpha orders the names in place before rows are added.
                        GenStrings.SortNumericAlpha(parNams)
                        For Each parNam As String In parNams
                            Dim parRow As Integer = dgv.Rows.Add()
                            dgv(1, parRow).Value = parNam
                            dgv(2, parRow).Value = parDat(parNam).Item1
                            dgv(3, parRow).Value = parDat(parNam).Item2
                        Next
                    End If
                Next
                tr.Commit()
            End Using
            ' Output is shown after the transaction has committed, and the grid is disposed when
            ' the Using block ends.
            SupExtDataGrid.PromptOutput(dgv)
        End Using
    End Sub

    ''' <summary>
    ''' Menu for renumbering the C and L table tags on general segment labels. The active mode,
    ''' Curve or Line, picks the tag letter; the mode and the last option are kept in the registry,
    ''' and the loop runs until eXit or Esc. Auto, Chain and Set renumber through TagOptSetObjects.
    ''' Backup copies tag numbers and label positions to the clipboard, Restore reapplies them to
    ''' the nearest labels, and List shows the tags in a grid.
    ''' </summary>
    Public Sub TagOptions()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        Dim regKey As String = "ParTagOpt"
        Dim actMod As String = CStr(GenRegistry.RegGetValue("C3DTools", regKey, "ActMod", "Curve"))
        Dim isDone As Boolean = False
        Do While Not isDone
            Dim pko As New PromptKeywordOptions(vbCrLf & "(" & actMod & " Mode) Option: ")
            pko.AllowNone = True
            pko.Keywords.Add("Auto")
            pko.Keywords.Add("Chain")
            pko.Keywords.Add("Backup")
            pko.Keywords.Add("List")
            pko.Keywords.Add("Mode")
            pko.Keywords.Add("Restore")
            pko.Keywords.Add("Set")
            pko.Keywords.Add("eXit")
            ' The last option chosen becomes the default, so Enter repeats it.
            pko.Keywords.Default = CStr(GenRegistry.RegGetValue("C3DTools", regKey, "PriOpt", "Set"))
            Dim pkr As PromptResult = SupExtEditor.ActEdt().GetKeywords(pko)
            If pkr.Status = PromptStatus.OK Then
                GenRegistry.RegPutValue("C3DTools", regKey, "PriOpt", pkr.StringResult)
                Select Case pkr.StringResult
                    Case "Auto"
                        Dim lblPnts As New List(Of Point3d)
                        Dim lblOids As New Dictionary(Of Point3d, ObjectId)
                        ' Auto renumbers every existing tag of the active mode from 1, in the
                        ' order SortOrdered gives their label points.
                        Dim oldLbls As Dictionary(Of ObjectId, Tuple(Of Integer, Integer)) = TagOptGetExisting(actMod)
                        Using tr As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
                            For Each oldLbl As KeyValuePair(Of ObjectId, Tuple(Of Integer, Integer)) In oldLbls
                                Dim lblOid As ObjectId = oldLbl.Key
                                Dim lblObj As CivDbs.GeneralSegmentLabel = DirectCast(lblOid.GetObject(OpenMode.ForRead), CivDbs.GeneralSegmentLabel)
                                Dim lblInf As Tuple(Of String, Point3d, Double) = CivCommon.AeccLabelInfo(lblObj)
                                If lblInf IsNot Nothing Then
                                    ' Points are rounded to 5 decimals to serve as dictionary
                                    ' keys; two labels at the same rounded point would make Add
                                    ' fail.
                                    Dim lblPnt As Point3d = SupExtPoint3d.Rounded(lblInf.Item2, 5)
                                    lblOids.Add(lblPnt, oldLbl.Key)
                                    lblPnts.Add(lblPnt)
                                End If
                            Next
                            If lblPnts.Count > 0 Then
                                SupExtPoint3d.SortOrdered(lblPnts)
                                Dim srtOids As New List(Of ObjectId)
                                For Each srtPnt As Point3d In lblPnts
                                    srtOids.Add(lblOids(srtPnt))
                                Next
                                ' Numbering starts at 1.
                                TagOptSetObjects(actMod, srtOids, 1)
                            End If
                            tr.Commit()
                        End Using
                    Case "Backup"
                        Dim tvl As New List(Of TypedValue)
                        tvl.Add(New TypedValue(DxfCode.Start, "AECC_GENERAL_SEGMENT_LABEL"))
                        ' Backup reads every general segment label in the drawing, not just a
                        ' selection.
                        Dim psr As PromptSelectionResult = SupExtEditor.ActEdt().SelectAll(New SelectionFilter(tvl.ToArray()))
                        If psr.Value IsNot Nothing Then
                            Dim crvTags As New SortedDictionary(Of String, String)
                            Dim linTags As New SortedDictionary(Of String, String)
                            Using tr As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
                                Dim civDoc As CivilDocument = CivilApplication.ActiveDocument
                                For Each lblOid As ObjectId In psr.Value.GetObjectIds()
                                    Dim lblObj As CivDbs.GeneralSegmentLabel = DirectCast(lblOid.GetObject(OpenMode.ForRead), CivDbs.GeneralSegmentLabel)
                                    Dim lblInf As Tuple(Of String, Point3d, Double) = CivCommon.AeccLabelInfo(lblObj)
                                    If lblInf IsNot Nothing Then
                                        Dim lblTxt As String = lblInf.Item1
                                        ' Only label text of C or L followed by digits is backed
                                        ' up, with the label location rounded to 5 decimals.
                                        If lblTxt.StartsWith("C") OrElse lblTxt.StartsWith("L") Then
                                            Dim lblPnt As Point3d = SupExtPoint3d.Rounded(lblObj.LabelLocation, 5)
                                            Dim lblTyp As String = lblTxt.Substring(0, 1)
                                            Dim lblNum As String = lblTxt.Substring(1)
                                            If GenStrings.AllIntegers(lblNum) Then
                                                Dim tagNum As Integer = GenStrings.ToInteger(lblNum)
                                                Dim pntTxt As String = lblPnt.X.ToString() & "," & lblPnt.Y.ToString()
                                                If lblTyp = "C" Then
                                                    ' Numbers are padded to five digits so the sorted
                                                    ' dictionary orders them numerically: C7 becomes key
                                                    ' 00007 and sorts before 00012. A repeated number
                                                    ' fails on Add.
                                                    crvTags.Add(tagNum.ToString("00000"), pntTxt)
                                                ElseIf lblTyp = "L" Then
                                                    linTags.Add(tagNum.ToString("00000"), pntTxt)
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                                tr.Commit()
                            End Using
                            ' Clipboard layout is a header line, then C: with the count, the curve
                            ' entries as number|x,y, then L: with its count and the line entries,
                            ' all joined by CRLF.
                            Dim bakLst As New List(Of String)
                            bakLst.Add("AlreMex Tag Backup")
                            bakLst.Add("C:" & crvTags.Count)
                            For Each crvTag As KeyValuePair(Of String, String) In crvTags
                                bakLst.Add(crvTag.Key & "|" & crvTag.Value)
                            Next
                            bakLst.Add("L:" & linTags.Count)
                            For Each linTag As KeyValuePair(Of String, String) In linTags
                                bakLst.Add(linTag.Key & "|" & linTag.Value)
                            Next
                            System.Windows.Forms.Clipboard.SetText(GenStrings.Joined(bakLst, vbCrLf))
                            ' The next prompt offers Restore as its default.
                            GenRegistry.RegPutValue("C3DTools", regKey, "PriOpt", "Restore")
                            MsgBox("Tag Data Backed Up to Clipboard", MsgBoxStyle.Information)
                        End If
                    Case "Chain"
                        Dim tvl As New List(Of TypedValue)
                        tvl.Add(New TypedValue(DxfCode.Start, "AECC_GENERAL_SEGMENT_LABEL"))
                        Dim flt As New SelectionFilter(tvl.ToArray())
                        ' psr.Value is Nothing when the pick gives no objects, and that is the
                        ' test used here instead of the status.
                        Dim psr As PromptSelectionResult = SupExtEditor.ActEdt().GetSelection(New SelectionFilter(tvl.ToArray()))
                        If psr.Value IsNot Nothing Then
                            Dim ppo As New PromptPointOptions(vbCrLf & "DS> Pick Near Beginning:")
                            Dim ppr As PromptPointResult = SupExtEditor.ActEdt().GetPoint(ppo)
                            If ppr.Status = PromptStatus.OK Then
                                Dim pio As New PromptIntegerOptions(vbCrLf & "DS> Starting " & actMod & " Label:")
                                pio.AllowZero = False
                                pio.AllowNegative = False
                                pio.DefaultValue = 1
                                Dim pir As PromptIntegerResult = SupExtEditor.ActEdt().GetInteger(pio)
                                If pir.Status = PromptStatus.OK Then
                                    Dim lblPnts As New List(Of Point3d)
                                    Dim lblOids As New Dictionary(Of Point3d, ObjectId)
                                    Using SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
                                        For Each lblOid As ObjectId In psr.Value.GetObjectIds()
                                            Dim tagTxt As String = ""
                                            Dim lblObj As CivDbs.GeneralSegmentLabel = DirectCast(lblOid.GetObject(OpenMode.ForRead), CivDbs.GeneralSegmentLabel)
                                            ' A label counts only when its Table Tag text
                                            ' component has an override starting with the mode's
                                            ' letter and its displayed text starts with the same
                                            ' letter.
                                            For Each cmpOid As ObjectId In lblObj.GetTextComponentIds()
                                                Dim cmpObj As CivDbs.Styles.LabelStyleTextComponent = DirectCast(cmpOid.GetObject(OpenMode.ForRead), CivDbs.Styles.LabelStyleTextComponent)
                                                If cmpObj.Name = "Table Tag" Then
                                                    tagTxt = lblObj.GetTextComponentOverride(cmpOid)
                                                    Exit For
                                                End If
                                            Next
                                            If tagTxt.StartsWith(actMod.Substring(0, 1)) Then
                                                Dim lblInf As Tuple(Of String, Point3d, Double) = CivCommon.AeccLabelInfo(lblObj)
                                                If lblInf IsNot Nothing Then
                                                    If lblInf.Item1.StartsWith(actMod.Substring(0, 1)) Then
                                                        Dim lblPnt As Point3d = SupExtPoint3d.Rounded(lblInf.Item2, 5)
                                                        lblOids.Add(lblPnt, lblOid)
                                                        lblPnts.Add(lblPnt)
                                                    End If
                                                End If
                                            End If
                                        Next
                                    End Using
                                    ' The label nearest the picked point starts the chain, and
                                    ' SortChain orders the rest from there.
                                    Dim begPnt As Point3d = SupExtPoint3d.Rounded(SupExtPoint3d.ClosestTo(lblPnts, ppr.Value, 0), 5)
                                    SupExtPoint3d.SortChain(lblPnts, begPnt)
                                    ' With a debugger attached, the chain order is drawn as lines
                                    ' for checking.
                                    If Debugger.IsAttached Then SupExtEditor.DrawLines(SupExtEditor.ActEdt(), lblPnts, 4)
                                    Dim srtOids As New List(Of ObjectId)
                                    For Each srtPnt As Point3d In lblPnts
                                        srtOids.Add(lblOids(srtPnt))
                                    Next
                                    ' Numbering starts at the number entered and follows the chain
                                    ' order.
                                    TagOptSetObjects(actMod, srtOids, pir.Value)
                                End If
                            End If
                        End If
                    Case "List"
                        Dim tvl As New List(Of TypedValue)
                        tvl.Add(New TypedValue(DxfCode.Start, "AECC_GENERAL_SEGMENT_LABEL"))
                        Dim flt As New SelectionFilter(tvl.ToArray())
                        Dim psr As PromptSelectionResult = SupExtEditor.ActEdt().GetSelection(New SelectionFilter(tvl.ToArray()))
                        If psr.Value IsNot Nothing Then
                            Dim lblDat As New SortedDictionary(Of String, Tuple(Of String, Point3d, ObjectId))
                            Using SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
                                For Each lblOid As ObjectId In psr.Value.GetObjectIds()
                                    Dim tagTxt As String = ""
                                    Dim lblObj As CivDbs.GeneralSegmentLabel = DirectCast(lblOid.GetObject(OpenMode.ForRead), CivDbs.GeneralSegmentLabel)
                                    For Each cmpOid As ObjectId In lblObj.GetTextComponentIds()
                                        Dim cmpObj As CivDbs.Styles.LabelStyleTextComponent = DirectCast(cmpOid.GetObject(OpenMode.ForRead), CivDbs.Styles.LabelStyleTextComponent)
                                        If cmpObj.Name = "Table Tag" Then
                                            tagTxt = lblObj.GetTextComponentOverride(cmpOid)
                                            Exit For
                                        End If
                                    Next
                                    ' List takes labels of either letter whose Table Tag override
                                    ' and displayed text both start with C or L.
                                    If tagTxt.StartsWith("C") OrElse tagTxt.StartsWith("L") Then
                                        Dim lblTxt As String = CivCommon.AeccLabelText(lblObj)
                                        If lblTxt.StartsWith("C") OrElse lblTxt.StartsWith("L") Then
                                            Dim lblPnt As Point3d = lblObj.LabelLocation
                                            Dim refOid As ObjectId = lblObj.FeatureId
                                            Dim lblTyp As String = lblTxt.Substring(0, 1)
                                            Dim lblNum As Integer = GenStrings.ToInteger(lblTxt.Substring(1))
                                            ' The key is the letter, the five-digit number, the
                                            ' hex handle and the id text separated by bars. Rows
                                            ' therefore sort by letter, then number, and two
                                            ' labels with the same tag still get distinct keys.
                                            lblDat.Add(lblTyp & lblNum.ToString("00000") & "|" & lblOid.Handle.Value.ToString("X") & "|" & SupExtObjectId.AsString(lblOid), Tuple.Create(lblTxt, lblPnt, refOid))
                                        End If
                                    End If
                                Next
                            End Using
                            If lblDat.Count > 0 Then
                                Using dgv As New System.Windows.Forms.DataGridView()
                                    dgv.AllowUserToAddRows = False
                                    dgv.RowHeadersVisible = False
                                    dgv.Columns.Add("COL000", "Label")
                                    dgv.Columns.Add("COL001", "Handle")
                                    dgv.Columns.Add("COL002", "LblOid")
                                    dgv.Columns.Add("COL003", "Northing")
                                    dgv.Columns.Add("COL004", "Easting")
                                    dgv.Columns.Add("COL005", "RefOid")
                                    dgv.Columns.Add("COL006", "RefObj")
                                    dgv.Tag = "Segment Label List"
                                    For Each lblEnt As KeyValuePair(Of String, Tuple(Of String, Point3d, ObjectId)) In lblDat
                                        Dim rowIdx As Integer = dgv.Rows.Add()
                                        ' The handle and id columns are read back from the key's
                                        ' second and third parts.
                                        Dim keyLst As New List(Of String)(lblEnt.Key.Split("|"c))
                                        dgv(0, rowIdx).Value = lblEnt.Value.Item1
                                        dgv(1, rowIdx).Value = keyLst(1)
                                        dgv(2, rowIdx).Value = keyLst(2)
                                        dgv(3, rowIdx).Value = lblEnt.Value.Item2.X.ToString("0.000")
                                        dgv(4, rowIdx).Value = lblEnt.Value.Item2.Y.ToString("0.000")
                                        dgv(5, rowIdx).Value = SupExtObjectId.AsString(lblEnt.Value.Item3)
                                        dgv(6, rowIdx).Value = lblEnt.Value.Item3.ObjectClass.Name
                                    Next
                                    SupExtDataGrid.PromptOutput(dgv)
                                End Using
                            End If
                        End If
                    Case "Mode"
                        ' Mode toggles between Curve and Line; it is saved only when the menu is
                        ' left.
                        actMod = CStr(IIf(actMod = "Curve", "Line", "Curve"))
                    Case "Restore"
                        If System.Windows.Forms.Clipboard.ContainsText() Then
                            Dim tvl As New List(Of TypedValue)
                            tvl.Add(New TypedValue(DxfCode.Start, "AECC_GENERAL_SEGMENT_LABEL"))
                            Dim psr As PromptSelectionResult = SupExtEditor.ActEdt().SelectAll(New SelectionFilter(tvl.ToArray()))
                            If psr.Value IsNot Nothing Then
                                ' Restore first gathers every current C and L tag, keyed by its 2D
                                ' location rounded to 5 decimals, along with the highest number of
                                ' each letter.
                                Dim maxCrv As Integer = Integer.MinValue
                                Dim maxLin As Integer = Integer.MinValue
                                Dim lblOids As New Dictionary(Of Point2d, ObjectId)
                                Using tr As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
                                    Dim civDoc As CivilDocument = CivilApplication.ActiveDocument
                                    For Each lblOid As ObjectId In psr.Value.GetObjectIds()
                                        Dim lblObj As CivDbs.GeneralSegmentLabel = DirectCast(lblOid.GetObject(OpenMode.ForRead), CivDbs.GeneralSegmentLabel)
                                        Dim lblInf As Tuple(Of String, Point3d, Double) = CivCommon.AeccLabelInfo(lblObj)
                                        If lblInf IsNot Nothing Then
                                            Dim lblTxt As String = lblInf.Item1
                                            If lblTxt.StartsWith("C") OrElse lblTxt.StartsWith("L") Then
                                                Dim lblPnt As Point3d = SupExtPoint3d.Rounded(lblInf.Item2, 5)
                                                Dim lblTyp As String = lblTxt.Substring(0, 1)
                                                Dim lblNum As String = lblTxt.Substring(1)
                                                If GenStrings.AllIntegers(lblNum) Then
                                                    lblOids.Add(SupExtPoint3d.To2D(lblPnt), lblOid)
                                                    If lblTyp = "C" Then
                                                        maxCrv = Math.Max(maxCrv, GenStrings.ToInteger(lblNum))
                                                    ElseIf lblTyp = "L" Then
                                                        maxLin = Math.Max(maxLin, GenStrings.ToInteger(lblNum))
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Next
                                    tr.Commit()
                                End Using
                                If lblOids.Count > 0 Then
                                    Dim curTyp As String = ""
                                    Dim crvOids As New List(Of ObjectId)
                                    Dim minCrv As Integer = Integer.MaxValue
                                    Dim linOids As New List(Of ObjectId)
                                    Dim minLin As Integer = Integer.MaxValue
                                    Dim clpTxt As String = System.Windows.Forms.Clipboard.GetText()
                                    ' Splitting on CR alone leaves the LF of each CRLF at the
                                    ' front of every following line. The header still compares
                                    ' cleanly, and in a count line such as LF C:3 the letter sits
                                    ' at index 1.
                                    Dim clpLst As New List(Of String)(clpTxt.Split(ControlChars.Cr))
                                    ' Without the expected header line the clipboard is not used,
                                    ' and a message says so.
                                    If clpLst(0) = "AlreMex Tag Backup" Then
                                        clpLst.RemoveAt(0)
                                        For Each clpLin As String In clpLst
                                            If clpLin.Contains(":") Then
                                                curTyp = clpLin.Substring(1, 1)
                                            Else
                                                ' Each entry is split at the bar into tag number and
                                                ' point, and the point at the comma into X and Y.
                                                Dim tagNum As String = GenStrings.SplitFirst(clpLin, "|")
                                                Dim pntTxt As String = GenStrings.SplitLast(clpLin, "|")
                                                Dim pntX As String = GenStrings.SplitFirst(pntTxt, ",")
                                                Dim pntY As String = GenStrings.SplitLast(pntTxt, ",")
                                                Dim nrsPnt As Point2d = Nothing
                                                Dim nrsOid As ObjectId = Nothing
                                                Dim nrsDis As Double = Double.MaxValue
                                                ' The current label closest to the backed-up point
                                                ' receives that entry's tag, and the lowest
                                                ' backed-up number of each letter becomes the
                                                ' restart point.
                                                For Each lblEnt As KeyValuePair(Of Point2d, ObjectId) In lblOids
                                                    Dim curDis As Double = lblEnt.Key.GetDistanceTo(New Point2d(CDbl(pntX), CDbl(pntY)))
                                                    If curDis < nrsDis Then
                                                        If curTyp = "C" Then
                                                            minCrv = Math.Min(minCrv, GenStrings.ToInteger(tagNum))
                                                        ElseIf curTyp = "L" Then
                                                            minLin = Math.Min(minLin, GenStrings.ToInteger(tagNum))
                                                        End If
                                                        nrsPnt = lblEnt.Key
                                                        nrsOid = lblEnt.Value
                                                        nrsDis = curDis
                                                    End If
                                                Next
                                                If curTyp = "C" Then
                                                    crvOids.Add(nrsOid)
                                                ElseIf curTyp = "L" Then
                                                    linOids.Add(nrsOid)
                                                End If
                                            End If
                                        Next
                                        ' Each letter gets two passes. The matched labels are
                                        ' first numbered from one above the highest current
                                        ' number, clearing the old range, then from the lowest
                                        ' backed-up number in backup order. With curve tags up to
                                        ' 9 in use and a backup of 3, 4, 5, the first pass starts
                                        ' at 10 and the second at 3.
                                        If crvOids.Count > 0 Then
                                            TagOptSetStart("Curve", maxCrv + 1)
                                            Dim tmpRes As Integer = TagOptRunCommand(crvOids)
                                            TagOptSetStart("Curve", minCrv + 0)
                                            Dim newRes As Integer = TagOptRunCommand(crvOids)
                                        End If
                                        If linOids.Count > 0 Then
                                            TagOptSetStart("Line", maxLin + 1)
                                            Dim tmpRes As Integer = TagOptRunCommand(linOids)
                                            TagOptSetStart("Line", minLin + 0)
                                            Dim newRes As Integer = TagOptRunCommand(linOids)
                                        End If
                                    Else
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Clipboard Does Not Contain Tag Backup Info !!!", True)
                                    End If
                                Else
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> No Existing Line/Curve Tags Found !!!", True)
                                End If
                            End If
                        Else
                            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Clipboard Does Not Contain Text", True)
                        End If
                    Case "Set"
                        Dim tvl As New List(Of TypedValue)
                        tvl.Add(New TypedValue(DxfCode.Start, "AECC_GENERAL_SEGMENT_LABEL"))
                        Dim flt As New SelectionFilter(tvl.ToArray())
                        Dim psr As PromptSelectionResult = SupExtEditor.ActEdt().GetSelection(flt)
                        If psr.Status = PromptStatus.OK Then
                            ' Set renumbers the picked labels of the active mode from the entered
                            ' number.
                            Dim pio As New PromptIntegerOptions(vbCrLf & "DS> Starting " & actMod & " Label:")
                            pio.AllowZero = False
                            pio.AllowNegative = False
                            pio.DefaultValue = 1
                            Dim pir As PromptIntegerResult = SupExtEditor.ActEdt().GetInteger(pio)
                            If pir.Status = PromptStatus.OK Then
                                Dim selOids As New List(Of ObjectId)
                                Using SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
                                    ' Walking the SelectedObject entries keeps the order of the
                                    ' selection set, and that order is the numbering order.
                                    For Each selObj As SelectedObject In psr.Value
                                        Dim tagTxt As String = ""
                                        Dim lblObj As CivDbs.GeneralSegmentLabel = DirectCast(selObj.ObjectId.GetObject(OpenMode.ForRead), CivDbs.GeneralSegmentLabel)
                                        For Each cmpOid As ObjectId In lblObj.GetTextComponentIds()
                                            Dim cmpObj As CivDbs.Styles.LabelStyleTextComponent = DirectCast(cmpOid.GetObject(OpenMode.ForRead), CivDbs.Styles.LabelStyleTextComponent)
                                            If cmpObj.Name = "Table Tag" Then
                                                tagTxt = lblObj.GetTextComponentOverride(cmpOid)
                                                Exit For
                                            End If
                                        Next
                                        ' This is the same Table Tag and text test as Chain,
                                        ' without reordering by position.
                                        If tagTxt.StartsWith(actMod.Substring(0, 1)) Then
                                            Dim lblTxt As String = CivCommon.AeccLabelText(lblObj)
                                            If lblTxt.StartsWith(actMod.Substring(0, 1)) Then selOids.Add(selObj.ObjectId)
                                        End If
                                    Next
                                End Using
                                TagOptSetObjects(actMod, selOids, pir.Value)
                            End If
                        End If
                    Case "eXit"
                        isDone = True
                End Select
            ElseIf pkr.Status = PromptStatus.Cancel Then
                isDone = True
            End If
        Loop
        ' The mode is stored on every exit so the next run starts in it.
        GenRegistry.RegPutValue("C3DTools", regKey, "ActMod", actMod)
    End Sub

    ''' <summary>
    ''' Renumbers OidLst consecutively from BegNum without clashing with other tags of the same
    ''' letter. It plans the new numbers, moves existing labels whose old number falls inside the
    ''' new range above the highest number in use, then numbers OidLst. Example: with tags 1 to 6
    ''' and the labels tagged 5 and 6 given BegNum 1, the range is 1 to 2. Labels 1 and 2 go to 7
    ''' and 8, then 5 and 6 become 1 and 2.
    ''' </summary>
    Private Sub TagOptSetObjects(ByVal ActMod As String, ByVal OidLst As List(Of ObjectId), ByVal BegNum As Integer)
        Dim curNum As Integer = BegNum
        Dim minNum As Integer = Integer.MaxValue
        Dim maxNum As Integer = Integer.MinValue
        ' Every passed id must be among the existing tags of this mode, or the dictionary lookup
        ' below throws.
        Dim oldLbls As Dictionary(Of ObjectId, Tuple(Of Integer, Integer)) = TagOptGetExisting(ActMod)
        For Each lblOid As ObjectId In OidLst
            Dim oldTag As Tuple(Of Integer, Integer) = oldLbls(lblOid)
            ' Item2 records the planned number; only the smallest and largest planned numbers are
            ' used afterwards.
            oldLbls(lblOid) = Tuple.Create(oldTag.Item1, curNum)
            minNum = Math.Min(minNum, curNum)
            maxNum = Math.Max(maxNum, curNum)
            curNum += 1
        Next
        Dim topNum As Integer = 0
        Dim tmpOids As New List(Of ObjectId)
        For Each oldLbl As KeyValuePair(Of ObjectId, Tuple(Of Integer, Integer)) In oldLbls
            ' Any label whose current number lies in the planned range, including ones in OidLst,
            ' is moved out of the way first.
            If oldLbl.Value.Item1 >= minNum AndAlso oldLbl.Value.Item1 <= maxNum Then tmpOids.Add(oldLbl.Key)
            topNum = Math.Max(topNum, oldLbl.Value.Item1)
        Next
        ' topNum + 1 is above every number in use, so the temporary pass cannot clash.
        TagOptSetStart(ActMod, topNum + 1)
        Dim tmpRes As Integer = TagOptRunCommand(tmpOids)
        TagOptSetStart(ActMod, BegNum)
        Dim newRes As Integer = TagOptRunCommand(OidLst)
    End Sub

    ''' <summary>
    ''' Collects every general segment label whose text is the mode's letter followed only by
    ''' digits, mapping its id to its tag number twice. The second copy is the slot TagOptSetObjects
    ''' overwrites with the planned number. Elapsed time is echoed.
    ''' </summary>
    Private Function TagOptGetExisting(ByVal ActMod As String) As Dictionary(Of ObjectId, Tuple(Of Integer, Integer))
        Dim begTim As DateTime = Now
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Collecting Old Labels ... ", False)
        GenSystem.DoEvents()
        Dim oldLbls As New Dictionary(Of ObjectId, Tuple(Of Integer, Integer))
        Dim tvl As New List(Of TypedValue)
        tvl.Add(New TypedValue(DxfCode.Start, "AECC_GENERAL_SEGMENT_LABEL"))
        Dim psr As PromptSelectionResult = SupExtEditor.ActEdt().SelectAll(New SelectionFilter(tvl.ToArray()))
        If psr.Value IsNot Nothing Then
            Using tr As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
                Dim civDoc As CivilDocument = CivilApplication.ActiveDocument
                For Each lblOid As ObjectId In psr.Value.GetObjectIds()
                    Dim lblObj As CivDbs.GeneralSegmentLabel = DirectCast(lblOid.GetObject(OpenMode.ForRead), CivDbs.GeneralSegmentLabel)
                    Dim lblTxt As String = CivCommon.AeccLabelText(lblObj)
                    ' Only the first letter of ActMod matters: C for Curve and L for Line.
                    If lblTxt.StartsWith(ActMod.Substring(0, 1)) Then
                        Dim lblTyp As String = lblTxt.Substring(0, 1)
                        Dim lblNum As String = lblTxt.Substring(1)
                        If GenStrings.AllIntegers(lblNum) Then
                            Dim tagNum As Integer = GenStrings.ToInteger(lblNum)
                            oldLbls.Add(lblOid, Tuple.Create(tagNum, tagNum))
                        End If
                    End If
                Next
                tr.Commit()
            End Using
        End If
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Collecting Old Labels ... " & Now.Subtract(begTim).TotalSeconds.ToString("0.0000 Seconds"), True)
        GenSystem.DoEvents()
        Return oldLbls
    End Function

    ''' <summary>
    ''' Runs the EditTagNumbers command on the given labels with command echo off and returns
    ''' RunCommand's result. The numbers follow whatever starting number TagOptSetStart last wrote.
    ''' </summary>
    Private Function TagOptRunCommand(ByVal OidLst As List(Of ObjectId)) As Integer
        Dim cmdRes As Integer = 0
        Application.SetSystemVariable("CMDECHO", 0)
        Using rb As New ResultBuffer()
            rb.Add(New TypedValue(CInt(LispDataType.Text), "_EditTagNumbers"))
            For Each lblOid As ObjectId In OidLst
                rb.Add(New TypedValue(CInt(LispDataType.ObjectId), lblOid))
            Next
            ' The empty string ends object selection for the command.
            rb.Add(New TypedValue(CInt(LispDataType.Text), ""))
            cmdRes = SupExtEditor.RunCommand(rb)
        End Using
        ' Echo is set back to 1 afterwards.
        Application.SetSystemVariable("CMDECHO", 1)
        Return cmdRes
    End Function

    ''' <summary>
    ''' Writes the renumbering start for curve or line tags into the drawing's tag settings; any
    ''' other mode string changes nothing. It must run before each TagOptRunCommand pass.
    ''' </summary>
    Private Sub TagOptSetStart(ByVal ActMod As String, ByVal SetVal As Integer)
        Using tr As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
            Dim civDoc As CivilDocument = CivilApplication.ActiveDocument
            Dim tagSet As Autodesk.Civil.Settings.SettingsTag = civDoc.Settings.TagSettings
            If ActMod = "Curve" Then
                tagSet.Renumbering.CurvesStartingNumber = SetVal
            ElseIf ActMod = "Line" Then
                tagSet.Renumbering.LinesStartingNumber = SetVal
            End If
            tr.Commit()
        End Using
    End Sub

End Module
