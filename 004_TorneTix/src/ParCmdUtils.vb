' Provides the interactive parcel commands for a Civil 3D drawing. They break up linework, turn
' polylines and hatches into parcels, and record a deed traverse as a script file. They also draw
' parcel outlines and setback outlines, batch-label, rename, select and report parcels, and
' renumber line and curve tags on general segment labels. Each command prompts through the active
' editor, opens its own transactions, and several keep their last answers under the "C3DTools"
' registry key. Commands built on parcel outlines fetch them through Parcels.GetData with a
' "site|name" key. The tag commands route through TagOptSetObjects, which uses TagOptGetExisting
' to read current numbers, then pairs TagOptSetStart with TagOptRunCommand so the start number is
' stored in the drawing's tag settings just before each renumbering command run.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.Civil.Settings
Imports DotNetSupp
Imports System.Windows.Forms
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application

Module ParCmdUtils
    ''' <summary>
    ''' Lets the user pick lines, arcs and lightweight polylines and hands their ids to
    ''' SupExtEntity.BreakupAll. It then reports how many objects the call returned and how long it
    ''' took, and leaves those returned ids selected.
    ''' </summary>
    Sub BreakAll()

        SetCommandHelp(ActEdt, "")

        'allows user to make the selection
        Dim Filter As SelectionFilter
        Dim FilVal As New List(Of TypedValue)
        ' A DXF start code takes a comma-separated list of type names, so this one TypedValue
        ' limits the pick to all three entity types at once.
        FilVal.Add(New TypedValue(DxfCode.Start, "LINE,ARC,LWPOLYLINE"))
        Filter = New SelectionFilter(FilVal.ToArray)

        Dim SelRes As PromptSelectionResult = ActEdt.GetSelection(Filter)
        ' The empty Then with Else Return leaves the command on any status other than OK, so a
        ' cancelled or empty pick does nothing.
        If SelRes.Status = PromptStatus.OK Then Else Return

        'processing
        Dim FncBeg As Date = Now

        ' The ids are copied into a List because BreakupAll takes a List rather than the array
        ' returned by GetObjectIds.
        Dim OidLst As New List(Of ObjectId)(SelRes.Value.GetObjectIds)

        ' The count echoed and the final selection both come from the returned list, so the
        ' message reports what exists after the break, not how many objects were picked.
        Dim BrkLst As List(Of ObjectId) = SupExtEntity.BreakupAll(OidLst, False)

        EchoString(ActEdt, "DS> Total of (" & BrkLst.Count & ") Objects Remain ... " & Now.Subtract(FncBeg).TotalSeconds.ToString("0.0000 Seconds"), True)
        ' DoEvents gives the command line a chance to repaint the message before the selection
        ' changes; the same pairing of echo or status with DoEvents recurs through the module.
        GenSystem.DoEvents()

        ' Leaves the resulting objects selected so the user can act on them right after the
        ' command.
        SetSelection(ActEdt, BrkLst)

    End Sub

    ''' <summary>
    ''' Converts picked polylines, and single-loop hatch boundaries, into parcels named from text
    ''' labels lying inside them. The first transaction only builds hatch boundaries. The second
    ''' transaction names each polyline, creates its parcel, copies its table data and erases the
    ''' source polyline and its label. Polylines that fail to become parcels are marked, brought to
    ''' the top of the draw order and reported by id.
    ''' </summary>
    Sub Convert()

        SetCommandHelp(ActEdt, "")
        ActEdt.WriteMessage(vbLf & "DS> Select Hatches, Polylines, and Mtext/Text ...")

        '//setup the filter here

        Dim Filter As SelectionFilter
        Dim FilVal As New List(Of TypedValue)
        ' Text and mtext are part of the pick so SupExtEditor.VisibleLabels can draw parcel names
        ' from them; hatches are there to be turned into boundary polylines.
        FilVal.Add(New TypedValue(DxfCode.Start, "HATCH,MTEXT,LWPOLYLINE,TEXT"))
        Filter = New SelectionFilter(FilVal.ToArray)

        Dim SelRes As PromptSelectionResult = ActEdt.GetSelection(Filter)
        If SelRes.Status = PromptStatus.OK Then Else Return

        Dim FncBeg As Date = Now

        Dim HatOid As New List(Of ObjectId)
        Dim BryOid As New List(Of ObjectId)
        ' OidSel holds the whole pick, text and hatches included. It feeds both the label lookup
        ' and the main loop, where non-polyline entries only advance the progress counter.
        Dim OidSel As List(Of ObjectId) = New List(Of ObjectId)(SelRes.Value.GetObjectIds)

        Dim DbsAct As Database = Application.DocumentManager.MdiActiveDocument.Database

        EchoString(ActEdt, "DS> PreProcessing Selected Objects ... ", False)
        GenSystem.DoEvents()

        ' This first pass opens every picked entity for read just to find hatches; boundary
        ' polylines are created by SupExtHatch.CreateBoundaries, and the pass is committed before
        ' the ids are used.
        Using Transaction As Transaction = DbsAct.TransactionManager.StartTransaction()

            For Each EntOid As ObjectId In OidSel

                Dim Entity = Transaction.GetObject(EntOid, OpenMode.ForRead)
                If (TypeOf (Entity) Is Hatch) Then

                    Dim AHatch As Hatch = CType(Entity, Hatch)

                    Dim BndOid As List(Of ObjectId) = SupExtHatch.CreateBoundaries(AHatch)
                    ' Only a hatch that yields exactly one boundary contributes a parcel
                    ' candidate. If CreateBoundaries returns, say, two ids, both are erased again
                    ' and that hatch adds nothing, so no stray boundary linework is left behind.
                    If BndOid.Count = 1 Then
                        HatOid.Add(BndOid(0))
                    Else
                        SupExtDatabase.ObjectErase(DbsAct, BndOid)
                    End If

                End If

            Next

            Transaction.Commit()

        End Using

        ' The new boundary ids are appended after the first transaction commits, so the second
        ' pass treats them like any polyline the user picked; the hatches themselves stay in
        ' OidSel but are skipped by the polyline test.
        For Each Boundary As ObjectId In HatOid
            OidSel.Add(Boundary)
        Next

        EchoString(ActEdt, "DS> PreProcessing Selected Objects ... " & Now.Subtract(FncBeg).TotalSeconds.ToString("0.0000 Seconds"), True)
        GenSystem.DoEvents()

        Dim TabBrd As BlockTableRecord

        Using Transaction As Transaction = DbsAct.TransactionManager.StartTransaction()

            ' Model space is opened for write here; within this method it is only needed at the
            ' end to reorder the draw order of the failed polylines.
            TabBrd = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

            ' ParNam starts with the parcel names Parcels.List returns and gains each name added
            ' in this run, so a label repeated later in the same run is still detected as a
            ' duplicate.
            Dim ParNam As List(Of String) = Parcels.List

            ' Each label can name at most one parcel: a matched label is removed from LabVsb, so
            ' later polylines only test the labels still left.
            Dim LabVsb As List(Of SupExtEditor.PntLabType) = SupExtEditor.VisibleLabels(OidSel)

            SetStatus(ActEdt, "0% Complete")
            GenSystem.DoEvents()

            Dim ProNow As Date = Now

            EchoString(ActEdt, "DS> Converting Polyline Objects ... ", False)
            GenSystem.DoEvents()

            ' EndTot counts every selected id, not only polylines, and ProPct is an Integer, so
            ' the quotient is rounded on assignment; for example 3 of 7 gives 42.857 and shows as
            ' 43%. Since ProOld starts at 0, the status is written only when the rounded
            ' percentage changes, at most about a hundred updates however large the pick.
            Dim EndTot As Integer = OidSel.Count
            Dim EndRun As Integer = 0
            Dim ProPct As Integer
            Dim ProOld As Integer

            For Each BryId As ObjectId In OidSel

                ' The class name is read from the ObjectId, so entities that are not lightweight
                ' polylines are never opened in this loop.
                If BryId.ObjectClass.DxfName = "LWPOLYLINE" Then

                    Dim ThkPln As Polyline = BryId.GetObject(OpenMode.ForRead)
                    ' The polyline's vertex points, together with its geometric extents, are what
                    ' PntInPoly tests each label location against.
                    Dim BryPnt As List(Of Point3d) = SupExtEntity.Points(ThkPln, 0)

                    ' Default name when no label falls inside: the ObjectId text with its
                    ' parentheses stripped, so an id text of (42) gives the name 42.
                    Dim ParLab As String = BryId.ToString.Replace("(", "").Replace(")", "")
                    Dim ParLon As SupExtEditor.PntLabType = Nothing
                    For Each LabVs As SupExtEditor.PntLabType In LabVsb
                        ' The first label found inside the polygon wins and the search stops; any
                        ' other labels inside the same polygon stay in the pool.
                        If SupExtMath.PntInPoly(LabVs.PntLoc, ThkPln.GeometricExtents, BryPnt, False) Then
                            ParLon = LabVs
                            Exit For
                        End If
                    Next

                    ' A matched label is consumed, cleaned and checked against names already in
                    ' use. If the cleaned name is taken, a new uppercase GUID replaces it, so two
                    ' labels that both read Lot 12 give one parcel named Lot12 and one named by a
                    ' GUID.
                    If ParLon.LabStr IsNot Nothing Then
                        LabVsb.Remove(ParLon)
                        ParLab = ParLon.LabStr
                        ' The listed characters and the space are stripped, so a label reading Lot
                        ' 12/A becomes Lot12A.
                        ParLab = GenStrings.RemoveChars(ParLab, "<>/\:;=|,*?`" & " ")
                        If ParNam.Contains(ParLab) Then ParLab = Guid.NewGuid.ToString.ToUpper 'unique parcel name

                    End If

                    Dim ObjPth As String = ""
                    ' IIf(True, ...) always yields "Common|", so every parcel key passed on has
                    ' the site|name form that DrawPolylines and SetbackOffsets build for
                    ' Parcels.GetData, with site Common. ParNam stores only the bare name without
                    ' this prefix.
                    Dim KeyPth As String = IIf(True, "Common|", "")
                    Dim ParOid As ObjectId = Parcels.AddPolyline(KeyPth & ParLab, ThkPln.ObjectId, ObjPth)
                    ' An invalid id from AddPolyline is the failure signal that sends the polyline
                    ' to the problem list in the Else branch.
                    If ParOid.IsValid Then

                        ParNam.Add(ParLab)

                        ' For every table name listed for the new parcel, data is read from the
                        ' source polyline and copied to the parcel through SetExtended under the
                        ' same key; empty tables are skipped. This must run before the source
                        ' polyline is erased below.
                        For Each TblNam As String In EntityData.TableList(ParOid)
                            Dim DatTbl As Dictionary(Of String, String) = EntityData.GetDataDict(BryId, TblNam)

                            If DatTbl.Count > 0 Then
                                Parcels.SetExtended(KeyPth & ParLab, DatTbl, Nothing)
                            End If

                        Next

                        ' Once the parcel exists, both the source polyline and the label text that
                        ' named it are erased, so the drawing keeps only the parcel.
                        SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, BryId)
                        SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, ParLon.LabOid)

                    Else

                        'changes colors so that its easier to see the problem polylines
                        ThkPln.ColorIndex = 1
                        ' Highlighting plus the red colour marks the polyline on screen, and the
                        ' id is kept so it can be raised in draw order and reported after the
                        ' loop.
                        ThkPln.Highlight()
                        BryOid.Add(BryId)

                    End If

                End If

                EndRun += 1
                ProPct = EndRun / EndTot * 100

                If ProPct <> ProOld Then
                    SetStatus(ActEdt, ProPct & "% Complete")
                    GenSystem.DoEvents()

                    ProOld = ProPct
                    GenSystem.DoEvents()

                End If

            Next

            EchoString(ActEdt, "DS> Converting Polyline Objects ... " & Now.Subtract(ProNow).TotalSeconds.ToString("0.0000 Seconds"), True)
            GenSystem.DoEvents()

            SetStatus(ActEdt, "")
            GenSystem.DoEvents()

            ' Failed polylines are moved to the top of the model space draw order so other objects
            ' do not hide them, and each one is echoed by id for the user to inspect.
            If BryOid.Count > 0 Then
                SupExtBlockRec.MoveToTop(TabBrd, BryOid)

                For Each BryId As ObjectId In BryOid
                    EchoString(ActEdt, "DS> ObjectId " & SupExtObjectId.AsString(BryId) & " Failed To Produce Parcel !!!", True)
                Next
            End If

            ' One commit covers every parcel creation, erasure and colour change made in this
            ' pass.
            Transaction.Commit()

        End Using

    End Sub

    ''' <summary>
    ''' Lets the user enter a deed traverse course by course, drawing each line or arc and building
    ''' a script of the entries. PntLst holds the vertices, ObjOid the drawn entities, VerLst how
    ''' many script entries each course added, and ScrLst the script lines. PntLst therefore always
    ''' has one more entry than ObjOid and VerLst, and Undo pops one of each together. End reports
    ''' closure and writes the script file.
    ''' </summary>
    Sub DeedEntry()

        SetCommandHelp(ActEdt, "")

        Dim PntLst As New List(Of Point3d)
        Dim VerLst As New List(Of Integer)
        Dim ObjOid As New List(Of ObjectId)

        ' The script begins with ParDedInp, followed by the parcel name, the start point and then
        ' each course's entries in the order they were entered.
        Dim ScrLst As New List(Of String)({"ParDedInp"})

        ' The date-time key serves as both the default parcel name and the default script file
        ' name; ScrFil is rebuilt after the name prompt, so a typed name renames the file too.
        Dim DwgNam As String = GenDateTime.DateTimeKey(Nothing)

        Dim ScrFil As String = SupExtEditor.DwgPath(SupExtEditor.ActEdt) & DwgNam & ".scr"

        Dim OptNam As New PromptStringOptions(vbCrLf & "DS> Parcel Name: ")
        OptNam.DefaultValue = DwgNam
        Dim ResNam As PromptResult = SupExtEditor.ActEdt.GetString(OptNam)
        ' A cancelled or empty name prompt keeps the date-time key as the name.
        If ResNam.Status = PromptStatus.OK Then
            DwgNam = ResNam.StringResult
        End If

        Dim ScrPth As String = SupExtEditor.DwgPath(SupExtEditor.ActEdt)
        ScrFil = ScrPth & DwgNam & ".scr"

        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Default Script [" & ScrFil & "]", True)

        ScrLst.Add(DwgNam)

        Dim OptPnt As New PromptPointOptions(vbCrLf & "DS> Starting Point: ")
        Dim ResPnt As PromptPointResult = SupExtEditor.ActEdt.GetPoint(OptPnt)

        ' If no start point is given, nothing is drawn and only the transient graphics are cleared
        ' at the end.
        If ResPnt.Status = PromptStatus.OK Then

            Dim LenTot As Double = 0.0
            Dim PntEnd As Point3d = ResPnt.Value
            Dim IsDon As Boolean = False

            PntLst.Add(PntEnd)

            IsDon = False

            SupExtEditor.DrawDot(ActEdt, PntLst(PntLst.Count - 1), 8)
            SupExtEditor.ActEdt.UpdateScreen()

            EchoString(ActEdt, "DS> Output File [" & ScrFil & "]", True)
            ' The start point is written as X,Y with default number formatting; Z is not recorded.
            ScrLst.Add(PntEnd.X.ToString & "," & PntEnd.Y.ToString)

            Do While IsDon = False

                Dim ResKey As String = ""
                ' The prompt wording follows MapDefault.GenUseAzi, and the same flag later selects
                ' the parser in Case Else, so typed text must match the displayed format.
                Dim AziStr As String = IIf(MapDefault.GenUseAzi, "DS> Azimuth (DDD.MMSS)", "DS> Bearing (QDD.MMSS)")
                Dim AziPrm As New PromptKeywordOptions(vbCrLf & AziStr)

                AziPrm.AllowNone = True
                ' With arbitrary input allowed, a typed bearing or azimuth comes back with status
                ' OK as StringResult and falls through to Case Else, while a keyword comes back as
                ' its own name.
                AziPrm.AllowArbitraryInput = True
                AziPrm.Keywords.Add("Curve")

                ' End is offered only once PntLst holds at least three points, that is after two
                ' courses.
                If PntLst.Count > 2 Then
                    AziPrm.Keywords.Add("End")
                End If

                AziPrm.Keywords.Add("File")
                AziPrm.Keywords.Add("Save")
                AziPrm.Keywords.Add("Undo")

                ' AllowNone means Enter alone returns a non-OK status, which ends entry at the
                ' outer Else without saving the script.
                Dim AziRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(AziPrm)
                If AziRes.Status = PromptStatus.OK Then
                    ResKey = AziRes.StringResult
                    Select Case ResKey

                        Case "Curve"

                            ' The arc builders take the last two points in PntLst, so a curve
                            ' needs a course before it; VerLst.Count > 0 guarantees PntLst has at
                            ' least two entries.
                            If VerLst.Count > 0 Then

                                Dim TurPrm As New PromptKeywordOptions(vbCrLf & "DS> Turning")
                                TurPrm.Keywords.Add("Left")
                                TurPrm.Keywords.Add("Right")

                                Dim TurRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(TurPrm)
                                ' Either status is accepted, so a picked Left or Right keyword
                                ' continues into the method prompt.
                                If TurRes.Status = PromptStatus.OK Or TurRes.Status = PromptStatus.Keyword Then
                                    Dim TurVal As String = TurRes.StringResult

                                    Dim CrvKey As String
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, vbCrLf & "DS> Bulge, Chord, Delta, Length, Radius, Tangent", True)
                                    Dim CrvPrm As New PromptKeywordOptions(vbCrLf & "DS> Method")

                                    ' Each method code names the two quantities it needs, in the
                                    ' order Parameter One and Parameter Two are asked: BC is bulge
                                    ' then chord, CD chord then delta, CR chord then radius, DL
                                    ' delta then length, DR delta then radius, DT delta then
                                    ' tangent, LR length then radius, RT radius then tangent. CR
                                    ' is the default.
                                    Dim SelSet As List(Of String) = New List(Of String)({"BC", "CD", "CR", "DL", "DR", "DT", "LR", "RT"})
                                    For Each SelStr As String In SelSet
                                        CrvPrm.Keywords.Add(SelStr)
                                    Next
                                    CrvPrm.Keywords.Default = "CR"

                                    Dim CrvRes = SupExtEditor.ActEdt.GetKeywords(CrvPrm)
                                    If CrvRes.Status = PromptStatus.OK Then

                                        'gets the first parameter for the curve
                                        Dim PmtOne As New PromptDoubleOptions(vbCrLf & "DS> Parameter One:")
                                        Dim ResOne As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(PmtOne)
                                        If ResOne.Status = PromptStatus.OK Then

                                            'gets the second parameter for the curve
                                            Dim PmtTwo As New PromptDoubleOptions(vbCrLf & "DS> Parameter Two:")
                                            Dim ResTwo As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(PmtTwo)
                                            If ResTwo.Status = PromptStatus.OK Then

                                                CrvKey = CrvRes.StringResult
                                                Dim CrvOne As Double = ResOne.Value
                                                Dim CrvTwo As Double = ResTwo.Value

                                                Dim CrvEnd As Point3d = PntLst(PntLst.Count - 1)
                                                Dim CrvBeg As Point3d = PntLst(PntLst.Count - 2)

                                                Dim CirArc As New CircularArc3d

                                                Select Case CrvKey
                                                    Case "BC"
                                                        CirArc = CircularArcBy.BulgeChord(CrvEnd, CrvBeg, CrvOne, CrvTwo, ExtCircularArc.TurnFromString(TurVal))
                                                    Case "CD"

                                                        ' Delta values go through GenConvert.Dms2DD before
                                                        ' use, and the converted value, not the typed one,
                                                        ' is what the script records below.
                                                        CrvTwo = GenConvert.Dms2DD(CrvTwo.ToString)
                                                        CirArc = CircularArcBy.ChordDelta(CrvEnd, CrvBeg, CrvOne, CrvTwo, ExtCircularArc.TurnFromString(TurVal))

                                                    Case "CR"
                                                        CirArc = CircularArcBy.ChordRadius(CrvEnd, CrvBeg, CrvOne, CrvTwo, ExtCircularArc.TurnFromString(TurVal))

                                                    Case "DL"
                                                        CrvOne = GenConvert.Dms2DD(CrvOne.ToString)
                                                        CirArc = CircularArcBy.DeltaLength(CrvEnd, CrvBeg, CrvOne, CrvTwo, ExtCircularArc.TurnFromString(TurVal))

                                                    Case "DR"
                                                        CrvOne = GenConvert.Dms2DD(CrvOne.ToString)
                                                        CirArc = CircularArcBy.DeltaRadius(CrvEnd, CrvBeg, CrvOne, CrvTwo, ExtCircularArc.TurnFromString(TurVal))

                                                    Case "DT"
                                                        CrvOne = GenConvert.Dms2DD(CrvOne.ToString)
                                                        ' DT has no builder of its own: the radius is
                                                        ' derived as R = T / tan(Δ/2), where CrvOne * π /
                                                        ' 360 is half the delta in radians. For Δ = 90 and T
                                                        ' = 100, tan(45°) = 1 gives R = 100, which
                                                        ' DeltaRadius then uses. The script still records
                                                        ' the tangent.
                                                        CirArc = CircularArcBy.DeltaRadius(CrvEnd, CrvBeg, CrvOne, CrvTwo / Math.Tan(CrvOne * Math.PI / 360.0), ExtCircularArc.TurnFromString(TurVal))

                                                    Case "LR"
                                                        CirArc = CircularArcBy.LengthRadius(CrvEnd, CrvBeg, CrvOne, CrvTwo, ExtCircularArc.TurnFromString(TurVal))

                                                    Case "RT"
                                                        CirArc = CircularArcBy.RadiusTangent(CrvEnd, CrvBeg, CrvOne, CrvTwo, ExtCircularArc.TurnFromString(TurVal))

                                                    Case Else
                                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Curve Parameter Mismatch, Contact AlreMex !!!", True)

                                                End Select

                                                SupExtEditor.DrawClear(SupExtEditor.ActEdt)

                                                ' Each arc is added in its own committed
                                                ' transaction, so the course stays in the drawing
                                                ' and Undo can later erase it by id. The arc's end
                                                ' point becomes the next vertex, and its length is
                                                ' added to the traverse total used for closure.
                                                Using Transaction As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                                                    Dim BlkRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                                                    Dim Arc = SupExtBlockRec.AddArc(BlkRec, CirArc)

                                                    ObjOid.Add(Arc.ObjectId)

                                                    PntLst.Add(Arc.EndPoint)
                                                    LenTot += Arc.Length

                                                    Arc.Dispose()
                                                    Transaction.Commit()
                                                End Using

                                                SupExtEditor.DrawDot(ActEdt, SupExtPoint3d.Last(PntLst), 8)
                                                SupExtEditor.ActEdt.UpdateScreen()

                                                ' A curve course adds five script entries: C, the
                                                ' first letter of Left or Right, the method code and
                                                ' both values. VerLst records 5 so Undo can remove
                                                ' exactly these.
                                                ScrLst.Add("C")
                                                ScrLst.Add(TurVal.Substring(0, 1))
                                                ScrLst.Add(CrvKey)
                                                ScrLst.Add(CrvOne)
                                                ScrLst.Add(CrvTwo)

                                                VerLst.Add(5)

                                            End If

                                        End If

                                    End If

                                End If

                            Else
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> First segment cannot be a curve !!!", True)

                            End If

                        Case "End"

                            ScrLst.Add("E")

                            ' Closure is measured from the last vertex back to the first. The
                            ' ratio is LenTot divided by the misclosure, converted to Integer; for
                            ' 1000 units travelled and a 0.05 misclosure it reads 1/20000, and a
                            ' misclosure under 0.00005 is shown as 1/0.
                            Dim CloAzi As Double = SupExtMath.Azimuth(PntLst(PntLst.Count - 1), PntLst(0))
                            Dim CloDis As Double = SupExtMath.Distance(PntLst(PntLst.Count - 1), PntLst(0), False)
                            Dim CloRat As Integer = If(CloDis >= 0.00005, LenTot / CloDis, 0)

                            Dim CloStr As String = "CloAzi: " & GenFormat.FmtDmsAng(CloAzi, 0) & " CloDis: " & CloDis.ToString("n4")
                            Dim MapStr As String = "TotDis: " & LenTot.ToString("n4") & " CloRat: 1/" & CloRat.ToString

                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> " & CloStr, True)
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> " & MapStr, True)

                            ' The closure and total lines are added to the script after E,
                            ' prefixed with "; ".
                            ScrLst.Add("; " & CloStr)
                            ScrLst.Add("; " & MapStr)

                            ' If the script file is in use, nothing is written, but the loop still
                            ' ends.
                            If GenSystem.FileInUse(ScrFil) Then
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Output file locked, script running?", True)
                            Else
                                GenStrings.SaveFile(ScrLst, ScrFil)
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Output file created/updated.", True)

                            End If

                            IsDon = True

                        ' Picks another output file. Overwrite confirmation is off because the
                        ' same file is rewritten on every Save or End.
                        Case "File"

                            Using SveDlg As New SaveFileDialog()

                                SveDlg.Filter = "CAD Script Files (*.scr)|*.scr"
                                SveDlg.Title = "Specify Script File"

                                SveDlg.OverwritePrompt = False
                                SveDlg.FileName = ScrFil

                                Dim DlgRes As DialogResult = SveDlg.ShowDialog()
                                If DlgRes = Windows.Forms.DialogResult.OK Then
                                    ScrFil = SveDlg.FileName
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Output File [" & ScrFil & "]", True)
                                End If

                            End Using

                        ' Save writes all entries so far and keeps the entry loop running.
                        Case "Save"

                            GenStrings.SaveFile(ScrLst, ScrFil)

                        ' Undo removes the newest course: it erases the entity and subtracts its
                        ' full length, measured to EndParam. It then drops the script entries that
                        ' course added, using its VerLst count, and drops its end vertex. When no
                        ' course exists nothing is removed, so the start point always stays.
                        Case "Undo"

                            If ObjOid.Count > 0 Then

                                Dim SegCur As Integer = ObjOid.Count

                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Removing Segment " & SegCur & " ... ", False)
                                SupExtEditor.DrawClear(SupExtEditor.ActEdt)

                                'erases the entity and list values
                                Using Transaction As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                                    Dim SegCrv As Curve = Transaction.GetObject(ObjOid(ObjOid.Count - 1), OpenMode.ForWrite)
                                    LenTot -= SegCrv.GetDistanceAtParameter(SegCrv.EndParam)
                                    SegCrv.Erase()
                                    Transaction.Commit()
                                End Using
                                ObjOid.RemoveAt(ObjOid.Count - 1)
                                Dim CmdCur As Integer = VerLst(VerLst.Count - 1)
                                ' For a line course ScrLst ends with its direction and distance,
                                ' and VerLst holds 2, so RemoveRange takes those last two entries;
                                ' a curve removes five.
                                ScrLst.RemoveRange(ScrLst.Count - CmdCur, CmdCur)
                                VerLst.RemoveAt(VerLst.Count - 1)
                                PntLst.RemoveAt(PntLst.Count - 1)

                                SupExtEditor.DrawDot(ActEdt, PntLst(PntLst.Count - 1), 8)

                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Removing Segment " & SegCur & " ... Done.", True)

                            End If

                        Case Else

                            ' The raw text is read as a DDD.MMSS azimuth or a quadrant bearing,
                            ' depending on the same flag as the prompt, and the result drives both
                            ' the pointer graphic and the new line.
                            Dim DirVal As Double = IIf(MapDefault.GenUseAzi, GenConvert.Dms2DD(ResKey), GenConvert.BrgQua2Az(ResKey))

                            SupExtEditor.DrawClear(SupExtEditor.ActEdt)
                            SupExtEditor.DrawPointer(SupExtEditor.ActEdt, PntLst(PntLst.Count - 1), DirVal, 8)

                            Dim DisPrm As New PromptStringOptions(vbCrLf & "DS> Distance:")
                            ' Distance is read as a string so it can be a plain number or the
                            ' lettered form handled below.
                            Dim DisRes As PromptResult = SupExtEditor.ActEdt.GetString(DisPrm)

                            If DisRes.Status = PromptStatus.OK Then

                                Dim DisVal As Double
                                Dim NewStr As String = DisRes.StringResult.ToUpper

                                ' IsNumeric is tested on the original text; anything it rejects is
                                ' parsed as lettered parts.
                                If IsNumeric(DisRes.StringResult) Then
                                    DisVal = GenStrings.ToDouble(NewStr)
                                Else

                                    Using Transaction As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                                        Dim DwgVal As Integer = Project.SystemDetails("").UniVal

                                        Dim CurVal As String = ""

                                        Dim DatFrt As String = ""
                                        Dim DatSid As String = ""
                                        Dim DatRer As String = ""

                                        ' Characters accumulate until C, L or R, which stores the
                                        ' text gathered so far as that part and starts again. For
                                        ' example, 3C12L5R gives front 3, side 12 and rear 5. Text
                                        ' after the last letter is dropped, and input is
                                        ' uppercased first, so lowercase letters work.
                                        For Ctr As Integer = 1 To NewStr.Length
                                            Select Case NewStr.Substring(Ctr - 1, 1)

                                                Case "C"
                                                    DatFrt = CurVal
                                                    CurVal = ""
                                                Case "L"
                                                    DatSid = CurVal
                                                    CurVal = ""
                                                Case "R"
                                                    DatRer = CurVal
                                                    CurVal = ""
                                                Case Else
                                                    CurVal &= NewStr.Substring(Ctr - 1, 1)
                                            End Select
                                        Next Ctr

                                        ' Each present part is multiplied by SupExtUnits.UnitScale
                                        ' with its own first argument and the drawing's unit value
                                        ' from Project.SystemDetails, and the products are summed
                                        ' into one distance.
                                        DisVal = 0

                                        If GenStrings.IsValid(DatFrt) Then
                                            DisVal += (GenStrings.ToDouble(DatFrt) * SupExtUnits.UnitScale(-3, DwgVal))
                                        End If

                                        If GenStrings.IsValid(DatSid) Then
                                            DisVal += (GenStrings.ToDouble(DatSid) * SupExtUnits.UnitScale(-4, DwgVal))
                                        End If

                                        If GenStrings.IsValid(DatRer) Then
                                            DisVal += (GenStrings.ToDouble(DatRer) * SupExtUnits.UnitScale(-5, DwgVal))
                                        End If

                                        EchoString(ActEdt, "DS> Converted Distance: " & DisVal.ToString("0.000"), True)

                                        Transaction.Commit()
                                    End Using

                                End If

                                SupExtEditor.DrawClear(SupExtEditor.ActEdt)

                                ' A line course records the direction text exactly as typed plus
                                ' the converted distance, so the script keeps the user's bearing
                                ' format. VerLst records 2 to match.
                                ScrLst.Add(ResKey)
                                ScrLst.Add(DisVal.ToString)
                                VerLst.Add(2)

                                Using Transaction As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                                    Dim TabBrd As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

                                    Dim LinAxs As New Line
                                    LinAxs.SetDatabaseDefaults()

                                    LinAxs.StartPoint = PntLst(PntLst.Count - 1)
                                    ' The end point is computed with PntPolar from the current
                                    ' last vertex along DirVal for DisVal.
                                    LinAxs.EndPoint = SupExtMath.PntPolar(PntLst(PntLst.Count - 1), DirVal, DisVal, Double.MinValue)

                                    TabBrd.AppendEntity(LinAxs)
                                    Transaction.AddNewlyCreatedDBObject(LinAxs, True)

                                    ObjOid.Add(LinAxs.ObjectId)

                                    '//adds additional points
                                    PntLst.Add(LinAxs.EndPoint)
                                    LinAxs.Dispose()

                                    Transaction.Commit()

                                End Using

                                SupExtEditor.DrawDot(ActEdt, PntLst(PntLst.Count - 1), 8)

                                LenTot += DisVal

                            Else
                                ' Cancelling the distance ends the whole traverse, not just the
                                ' course, and the script is not written.
                                IsDon = True

                            End If

                    End Select

                Else
                    IsDon = True

                End If

            Loop

        End If

        ' Clears the transient dots and pointers however the entry loop ended.
        SupExtEditor.DrawClear(SupExtEditor.ActEdt)

    End Sub

    Sub DeleteMulti()

    End Sub

    ''' <summary>
    ''' Appends a polyline for each picked parcel, taken from Parcels.GetData under its site|name
    ''' key. The polyline is offset when a non-zero distance is entered, and the distance is
    ''' remembered in the registry.
    ''' </summary>
    Sub DrawPolylines()

        SetCommandHelp(ActEdt, "")

        Dim RegKey As String = "ParDrwPol"

        'allows user to make the selection
        ActEdt.WriteMessage(vbLf & "DS> Select Parcels ...")

        Dim Filter As SelectionFilter
        Dim FilVal As New List(Of TypedValue)
        FilVal.Add(New TypedValue(DxfCode.Start, "AECC_PARCEL"))
        Filter = New SelectionFilter(FilVal.ToArray)

        Dim SelRes As PromptSelectionResult = ActEdt.GetSelection(Filter)
        If SelRes.Status = PromptStatus.OK Then Else Return

        Dim OfsPrm As New PromptDistanceOptions(vbCrLf & "DS> Offset Distance:")
        ' The default offset is the last value saved, or 0.0 the first time.
        OfsPrm.DefaultValue = CDbl(GenRegistry.RegGetValue("C3DTools", RegKey, "OfsDis", 0.0))

        Dim OfsRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(OfsPrm)
        If OfsRes.Status = PromptStatus.OK Then
            GenRegistry.RegPutValue("C3DTools", RegKey, "OfsDis", OfsRes.Value)
        Else
            Return
        End If

        'processing
        Using Transaction As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

            Dim TabBrd As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

            Dim ParDat As Parcels.ParcelInfo

            Dim CivPar As Parcel

            For Each ParOid As ObjectId In SelRes.Value.GetObjectIds

                CivPar = ParOid.GetObject(OpenMode.ForRead)
                ' The key is the parcel's site name, a pipe and the parcel name, the same form
                ' Convert passes when it creates parcels.
                ParDat = Parcels.GetData(CivCommon.SiteName(CivPar) & "|" & CivPar.Name, False)

                Dim PlnObj As Polyline = ParDat.PlnObj

                ' A zero offset appends the outline as returned. A non-zero offset is used only
                ' when GetOffsetCurves returns exactly one curve; otherwise the unoffset outline
                ' is appended instead.
                If Not OfsRes.Value.Equals(0) Then
                    Dim offset_curves As DBObjectCollection = PlnObj.GetOffsetCurves(OfsRes.Value)

                    If offset_curves.Count = 1 Then
                        PlnObj = offset_curves(0)
                    End If

                End If

                TabBrd.AppendEntity(PlnObj)
                Transaction.AddNewlyCreatedDBObject(PlnObj, True)

            Next

            Transaction.Commit()

        End Using

    End Sub

    ''' <summary>
    ''' Selects parcels and runs the parcel segment labelling command once, feeding each parcel's
    ''' area label location with the chosen direction. The parcels are moved forward with ModelFloat
    ''' first. Command echo is turned off for the run, and two escapes are sent afterwards to end
    ''' the command's remaining prompt, as in the transcript below.
    ''' </summary>
    Sub LabelMulti()

        SetCommandHelp(ActEdt, "")

        ' Get the current document and database, and start a transaction
        Dim DocCiv As CivilDocument = CivilApplication.ActiveDocument

        Dim DbsAct As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using Transaction As Transaction = DbsAct.TransactionManager.StartTransaction()

            'COMMAND: _ADDPARCELSEGMENTLABELS
            'Enter an option [Add/Update]: A 
            'Enter parcel segment direction [CLockwise/COunterclockwise]: C
            'Specify near side location: 590.5779i,583.9161i 
            'Enter segment label location offset <0.0000>: 30871p,26796p
            'Specify near side location or [Angle/Back]: 585.3664i,409.6896i
            'Specify near side location or [Angle/Back]: 
            'Enter an option [Add/Range/Remove]: *Cancel*

            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Parcels ...")

            '//setup the filter here

            Dim Filter As SelectionFilter
            Dim FilVal As New List(Of TypedValue)
            FilVal.Add(New TypedValue(DxfCode.Start, "AECC_PARCEL"))
            Filter = New SelectionFilter(FilVal.ToArray)

            Dim SelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(Filter)

            If SelRes.Status = PromptStatus.OK Then

                'Get the Direction
                Dim OptPrm As New PromptKeywordOptions(vbCrLf & "DS> Direction ")
                OptPrm.Keywords.Add("CLockwise")
                OptPrm.Keywords.Add("COunterclockwise")
                ' The default direction is whichever was chosen last, stored under ParMulCmd in
                ' the registry.
                OptPrm.Keywords.Default = GenRegistry.RegGetValue("C3DTools", "ParMulCmd", "LblDir", "CLockwise")

                Dim OptRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(OptPrm)
                If OptRes.Status = PromptStatus.OK Then

                    GenRegistry.RegPutValue("C3DTools", "ParMulCmd", "LblDir", OptRes.StringResult)

                    Dim GetOid As New ObjectIdCollection(SelRes.Value.GetObjectIds)
                    Dim ParOid As New List(Of ObjectId)
                    Dim PnePnt As New List(Of Point3d)

                    For Each AnOid As ObjectId In GetOid

                        Dim AnObj As Object = AnOid.GetObject(OpenMode.ForRead)
                        ' Only objects that are Parcel instances contribute, and ParOid and PnePnt
                        ' are filled together, so their entries stay paired by index.
                        If TypeOf AnObj Is Parcel Then

                            Dim CivPar As Parcel = CType(AnObj, Parcel)

                            ParOid.Add(CivPar.ObjectId)
                            PnePnt.Add(CivPar.AreaLocation)

                        End If

                    Next

                    If PnePnt.Count > 0 Then

                        SupExtDatabase.ModelFloat(SupExtDatabase.ActDbs, ParOid)

                        ' The leading underscore passes the keyword in its global form, so it is
                        ' understood regardless of the language of the installed product.
                        Dim LblDir As String = "_" & OptRes.StringResult

                        Application.SetSystemVariable("CMDECHO", 0)
                        Using Result As New ResultBuffer
                            Result.Add(New TypedValue(5005, "_ADDPARCELSEGMENTLABELS"))

                            ' For each parcel the buffer gets its area label point followed by the
                            ' direction keyword, in the same order the parcels were read.
                            For Each PntLoc As Point3d In PnePnt
                                Result.Add(New TypedValue(5009, PntLoc))
                                Result.Add(New TypedValue(5005, LblDir))
                            Next

                            Result.Add(New TypedValue(5005, ""))

                            Dim RetVal As Integer = SupExtEditor.RunCommand(Result)
                        End Using

                        Application.SetSystemVariable("CMDECHO", 1)
                        ' Two escapes close whatever prompt the labelling command is still waiting
                        ' on.
                        SendCommand(SupExtEditor.ActEdt, Chr(27) & Chr(27), False, True, False)

                    End If

                End If

            End If

            Transaction.Commit()

        End Using

    End Sub

    ''' <summary>
    ''' Builds a setback outline inside a picked parcel, using front, side and rear distances that
    ''' are saved in the registry (defaults 15, 5 and 25). The user picks front begin and end and
    ''' rear begin and end with endpoint snap forced on. Each of the four spans between those points
    ''' is offset by its setback, and the offset curves are trimmed at their corners and joined into
    ''' one closed polyline. The loop repeats until a parcel is fully processed or the prompt is
    ''' cancelled; keywords change a distance.
    ''' </summary>
    Sub SetbackOffsets()

        SetCommandHelp(ActEdt, "")

        Dim BakOfs As Double
        Dim FrtOfs As Double
        Dim IsDon As Boolean
        Dim RegKey As String = "ParSetBak"

        FrtOfs = CDbl(GenRegistry.RegGetValue("C3DTools", RegKey, "FrtOfs", 15.0))
        Dim SidOfs As Double = CDbl(GenRegistry.RegGetValue("C3DTools", RegKey, "SidOfs", 5.0))
        BakOfs = CDbl(GenRegistry.RegGetValue("C3DTools", RegKey, "BakOfs", 25.0))

        IsDon = False

        Do While IsDon = False

            ' Echoed each time round the loop, so the user sees the current distances after
            ' changing one.
            EchoString(ActEdt, String.Format("DS> Front:{0}, Side:{1}, Rear:{2}", FrtOfs.ToString("0.0"), SidOfs.ToString("0.0"), BakOfs.ToString("0.0")), True)

            Dim EntPrm As New PromptEntityOptions(vbLf & "DS> Select Parcel: ")
            EntPrm.SetRejectMessage(vbLf & "DS> Selection Error !")
            EntPrm.Keywords.Add("Front")
            EntPrm.Keywords.Add("Side")
            EntPrm.Keywords.Add("Rear")
            EntPrm.AddAllowedClass(GetType(Parcel), True)

            Dim EntRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(EntPrm)

            If EntRes.Status = PromptStatus.OK Then

                ' The current OSMODE is saved before forcing it to 1, the endpoint snap named in
                ' the echo, and is restored after the point prompts however they end.
                Dim OsnMod As Short = CShort(Application.GetSystemVariable("OSMODE"))
                EchoString(ActEdt, "DS> Osnap set to EndPoint ...", True)
                Application.SetSystemVariable("OSMODE", 1)

                Dim FbgPrm As New PromptPointOptions(vbCrLf & "DS> Front Begins: ")
                FbgPrm.UseBasePoint = True
                ' Each point prompt rubber-bands from the point where the parcel was picked.
                FbgPrm.BasePoint = EntRes.PickedPoint
                Dim FbgRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(FbgPrm)

                If FbgRes.Status = PromptStatus.OK Then

                    Dim FenPrm As New PromptPointOptions(vbCrLf & "DS> Front Ends: ")
                    FenPrm.UseBasePoint = True
                    FenPrm.BasePoint = EntRes.PickedPoint
                    Dim FenRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(FenPrm)

                    If FenRes.Status = PromptStatus.OK Then

                        Dim RbgPrm As New PromptPointOptions(vbCrLf & "DS> Rear Begins: ")
                        RbgPrm.UseBasePoint = True
                        RbgPrm.BasePoint = EntRes.PickedPoint
                        Dim RbgRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(RbgPrm)

                        If RbgRes.Status = PromptStatus.OK Then

                            Dim RenPrm As New PromptPointOptions(vbCrLf & "DS> Rear Ends: ")
                            RenPrm.UseBasePoint = True
                            RenPrm.BasePoint = EntRes.PickedPoint
                            Dim RenRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(RenPrm)

                            If RenRes.Status = PromptStatus.OK Then

                                Dim ParDat As Parcels.ParcelInfo = Nothing

                                Using Transaction As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                                    Dim TabBrd As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

                                    Dim CivPar As Parcel = EntRes.ObjectId.GetObject(OpenMode.ForRead)
                                    ParDat = Parcels.GetData(CivCommon.SiteName(CivPar) & "|" & CivPar.Name, False)

                                    ' Making the outline clockwise fixes the direction of every
                                    ' span, so each offset goes to the same side of the outline.
                                    If Not SupExtPolyline.Clockwise(ParDat.PlnObj) Then
                                        SupExtPolyline.Reverse(ParDat.PlnObj)
                                    End If

                                    Dim OfsCrv As New List(Of Curve)
                                    Dim VtxLst As New List(Of Vertex3d)
                                    Dim VtxOrg As List(Of Vertex3d) = GenFigures.GetData(ParDat.PlnObj)

                                    ' FbgRes is repeated at the end so the list gives four spans:
                                    ' front begin to front end, front end to rear begin, rear
                                    ' begin to rear end, and rear end back to front begin. OfsLst
                                    ' pairs each span with front, side, rear and side distances;
                                    ' for example Ctr = 1 is front end to rear begin with SidOfs.
                                    Dim PntLst As New List(Of Point3d)({FbgRes.Value, FenRes.Value, RbgRes.Value, RenRes.Value, FbgRes.Value})
                                    Dim OfsLst As New List(Of Double)({FrtOfs, SidOfs, BakOfs, SidOfs})

                                    For Ctr As Integer = 0 To PntLst.Count - 2

                                        Dim PntBeg As Point3d = PntLst(Ctr + 0)
                                        Dim PntEnd As Point3d = PntLst(Ctr + 1)

                                        ' Each span starts from a fresh copy of the original
                                        ' vertices, re-based with Vertex3dList.SetOrigin at the
                                        ' span's start point before the temporary polyline is
                                        ' built.
                                        VtxLst = New List(Of Vertex3d)(VtxOrg)
                                        Vertex3dList.SetOrigin(VtxLst, PntBeg)

                                        Using TmpPln As New Polyline

                                            TmpPln.SetDatabaseDefaults()

                                            For VtxIdx As Integer = 0 To VtxLst.Count - 1
                                                ' Vertices go in as 2D points with their bulges, so
                                                ' arc segments of the parcel survive into the
                                                ' temporary polyline.
                                                TmpPln.AddVertexAt(VtxIdx, SupExtPoint3d.To2D(VtxLst(VtxIdx).Point), VtxLst(VtxIdx).Bulge, 0, 0)
                                            Next

                                            Dim SplPnt As New Point3dCollection
                                            SplPnt.Add(PntBeg)
                                            SplPnt.Add(PntEnd)

                                            Using SplCrv As DBObjectCollection = TmpPln.GetSplitCurves(SplPnt)

                                                ' Only the first split piece is offset, by its
                                                ' span's distance. A span that yields no pieces adds
                                                ' no curve, and then the Count = 4 test below skips
                                                ' building the outline.
                                                If SplCrv.Count > 0 Then

                                                    Using FstCrv As Curve = SplCrv(0)
                                                        Dim OfsObj As DBObjectCollection = FstCrv.GetOffsetCurves(OfsLst(Ctr))
                                                        Using OfsOne As Curve = OfsObj(0)
                                                            ' A clone is kept because the offset result and the
                                                            ' split pieces are disposed when their Using blocks
                                                            ' end.
                                                            OfsCrv.Add(CType(OfsOne.Clone(), Curve))
                                                        End Using
                                                    End Using

                                                    For Each SplObj As Curve In SplCrv
                                                        SplObj.Dispose()
                                                    Next

                                                End If

                                            End Using

                                        End Using

                                    Next

                                    ' The outline from GetData is disposed here, once all four
                                    ' spans have been offset from it.
                                    ParDat.PlnObj.Dispose()
                                    ParDat = Nothing

                                    If OfsCrv.Count = 4 Then

                                        Dim CrvFrt As Curve = OfsCrv(0)
                                        Dim CrvSd1 As Curve = OfsCrv(1)
                                        Dim CrvRer As Curve = OfsCrv(2)
                                        Dim CrvSd2 As Curve = OfsCrv(3)

                                        Dim NewOid As New List(Of ObjectId)
                                        Dim IntPnt As New Point3dCollection

                                        Dim CnrFrt As Point3d
                                        Dim CnrSd1 As Point3d
                                        Dim CnrRer As Point3d
                                        Dim CnrSd2 As Point3d

                                        ' Neighbouring offset curves are intersected with both
                                        ' extended; where several intersections exist, the one
                                        ' closest to the first curve's end point becomes the
                                        ' corner. The same rule repeats for all four corner pairs.
                                        CrvFrt.IntersectWith(CrvSd1, Intersect.ExtendBoth, IntPnt, IntPtr.Zero, IntPtr.Zero)
                                        If IntPnt.Count > 0 Then
                                            CnrFrt = SupExtPoint3d.ClosestTo(SupExtPntCollection.ToList3D(IntPnt), CrvFrt.EndPoint, 0)
                                        End If

                                        IntPnt.Clear()
                                        CrvSd1.IntersectWith(CrvRer, Intersect.ExtendBoth, IntPnt, IntPtr.Zero, IntPtr.Zero)
                                        If IntPnt.Count > 0 Then
                                            CnrSd1 = SupExtPoint3d.ClosestTo(SupExtPntCollection.ToList3D(IntPnt), CrvSd1.EndPoint, 0)
                                        End If

                                        IntPnt.Clear()
                                        CrvRer.IntersectWith(CrvSd2, Intersect.ExtendBoth, IntPnt, IntPtr.Zero, IntPtr.Zero)
                                        If IntPnt.Count > 0 Then
                                            CnrRer = SupExtPoint3d.ClosestTo(SupExtPntCollection.ToList3D(IntPnt), CrvRer.EndPoint, 0)
                                        End If

                                        IntPnt.Clear()
                                        CrvSd2.IntersectWith(CrvFrt, Intersect.ExtendBoth, IntPnt, IntPtr.Zero, IntPtr.Zero)
                                        If IntPnt.Count > 0 Then
                                            CnrSd2 = SupExtPoint3d.ClosestTo(SupExtPntCollection.ToList3D(IntPnt), CrvSd2.EndPoint, 0)
                                        End If

                                        ' Each offset curve is trimmed between the corners at its
                                        ' two ends. The front runs from the side-two/front corner
                                        ' to the front/side-one corner, and so on round, with
                                        ' SegIdx walking the curves in the same order as PntPar.
                                        Dim SegIdx As Integer = 0
                                        Dim PntPar As New List(Of SupExtPoint3d.Point3dPair)
                                        PntPar.Add(New SupExtPoint3d.Point3dPair(CnrSd2, CnrFrt))
                                        PntPar.Add(New SupExtPoint3d.Point3dPair(CnrFrt, CnrSd1))
                                        PntPar.Add(New SupExtPoint3d.Point3dPair(CnrSd1, CnrRer))
                                        PntPar.Add(New SupExtPoint3d.Point3dPair(CnrRer, CnrSd2))

                                        For Each PntTwo As SupExtPoint3d.Point3dPair In PntPar

                                            ' The corners are snapped onto the curve, extended if
                                            ' needed, and ordered by parameter so the split points
                                            ' run in the curve's own direction.
                                            PntTwo.Item1 = OfsCrv(SegIdx).GetClosestPointTo(PntTwo.Item1, True)
                                            PntTwo.Item2 = OfsCrv(SegIdx).GetClosestPointTo(PntTwo.Item2, True)

                                            Dim ParOne As Double = OfsCrv(SegIdx).GetParameterAtPoint(PntTwo.Item1)
                                            Dim ParTwo As Double = OfsCrv(SegIdx).GetParameterAtPoint(PntTwo.Item2)

                                            Dim SplPnt As New Point3dCollection
                                            If ParTwo > ParOne Then
                                                SplPnt.Add(PntTwo.Item1)
                                                SplPnt.Add(PntTwo.Item2)
                                            Else
                                                SplPnt.Add(PntTwo.Item2)
                                                SplPnt.Add(PntTwo.Item1)
                                            End If

                                            Using SplCrv As DBObjectCollection = OfsCrv(SegIdx).GetSplitCurves(SplPnt)

                                                For Each SplObj As Curve In SplCrv
                                                    ' Points are compared exactly, so only the piece
                                                    ' that starts at the first split point and ends at
                                                    ' the second is added to model space.
                                                    If SplObj.StartPoint.Equals(SplPnt(0)) Then
                                                        If SplObj.EndPoint.Equals(SplPnt(1)) Then
                                                            NewOid.Add(TabBrd.AppendEntity(SplObj))
                                                            Transaction.AddNewlyCreatedDBObject(SplObj, True)
                                                        End If
                                                    End If
                                                Next

                                            End Using

                                            SegIdx += 1

                                        Next

                                        ' The first added piece is the base. The remaining pieces
                                        ' are joined into it, and JoinEntities returns the indices
                                        ' in EntLst of those that merged, which are erased because
                                        ' their geometry now lives in the base.
                                        Dim FstEnt As Autodesk.AutoCAD.DatabaseServices.Entity = NewOid(0).GetObject(OpenMode.ForRead)
                                        NewOid.RemoveAt(0)

                                        Dim EntLst As New List(Of Autodesk.AutoCAD.DatabaseServices.Entity)
                                        For Each EntOid As ObjectId In NewOid
                                            EntLst.Add(EntOid.GetObject(OpenMode.ForRead))
                                        Next

                                        Dim JoiIdx As IntegerCollection = FstEnt.JoinEntities(EntLst.ToArray)

                                        For JoiCtr As Integer = 0 To JoiIdx.Count - 1
                                            Dim JoiEnt As Autodesk.AutoCAD.DatabaseServices.Entity = EntLst(JoiIdx(JoiCtr))
                                            JoiEnt.Erase()
                                        Next

                                        ' The joined base is treated as a Polyline and closed so
                                        ' the setback forms a closed outline.
                                        Dim NewPln As Polyline = FstEnt
                                        NewPln.Closed = True

                                    End If

                                    Transaction.Commit()

                                End Using

                                ' IsDon is set only after all four points were given; cancelling
                                ' any point prompt returns to the parcel prompt.
                                IsDon = True

                            End If

                        End If

                    End If

                End If

                Application.SetSystemVariable("OSMODE", OsnMod)

            ElseIf EntRes.Status = PromptStatus.Keyword Then

                ' A keyword updates one setback and saves it at once, and the loop then redisplays
                ' the values and asks for a parcel again.
                Select Case EntRes.StringResult

                    Case "Front"

                        Dim FrtPrm As New PromptDistanceOptions(vbCrLf & "DS> Front Setback:")
                        Dim FrtRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(FrtPrm)
                        If FrtRes.Status = PromptStatus.OK Then
                            FrtOfs = FrtRes.Value
                            GenRegistry.RegPutValue("C3DTools", RegKey, "FrtOfs", FrtOfs)
                        End If

                    Case "Side"

                        Dim SidPrm As New PromptDistanceOptions(vbCrLf & "DS> Side Setback:")
                        Dim SidRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(SidPrm)
                        If SidRes.Status = PromptStatus.OK Then
                            SidOfs = SidRes.Value
                            GenRegistry.RegPutValue("C3DTools", RegKey, "SidOfs", SidOfs)
                        End If

                    Case "Rear"

                        Dim BakPrm As New PromptDistanceOptions(vbCrLf & "DS> Rear Setback:")
                        Dim BakRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(BakPrm)
                        If BakRes.Status = PromptStatus.OK Then
                            BakOfs = BakRes.Value
                            GenRegistry.RegPutValue("C3DTools", RegKey, "BakOfs", BakOfs)
                        End If

                End Select

            ElseIf EntRes.Status = PromptStatus.Cancel Then

                IsDon = True

            End If

        Loop

    End Sub

    ''' <summary>
    ''' Replaces text in the names of all selected parcels. The replacement is a plain,
    ''' case-sensitive String.Replace of every occurrence. An empty find string is refused, but the
    ''' replacement may be empty, so finding Lot and replacing with nothing turns Lot 12 into " 12".
    ''' </summary>
    Sub RenameMulti()

        SetCommandHelp(ActEdt, "")

        '// Get the current document and database, and start a transaction

        Dim DocCiv As CivilDocument = CivilApplication.ActiveDocument
        Dim DbsAct As Database = Application.DocumentManager.MdiActiveDocument.Database

        ' One transaction spans the prompts and is committed even when a prompt is cancelled, in
        ' which case nothing has changed.
        Using DbsTrx As Transaction = DbsAct.TransactionManager.StartTransaction()

            'allows selection from the pick prompt
            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Parcels ...")

            '//setup the filter here

            Dim Filter As SelectionFilter
            Dim FilVal As New List(Of TypedValue)
            FilVal.Add(New TypedValue(DxfCode.Start, "AECC_PARCEL"))
            Filter = New SelectionFilter(FilVal.ToArray)

            Dim SelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(Filter)

            If SelRes.Status = PromptStatus.OK Then

                Dim FndPrm As New PromptStringOptions(vbCrLf & "DS> Find String: ")
                FndPrm.AllowSpaces = True

                Dim FndRes As PromptResult = SupExtEditor.ActEdt.GetString(FndPrm)

                If FndRes.Status = PromptStatus.OK AndAlso FndRes.StringResult <> "" Then

                    Dim RepPrm As New PromptStringOptions(vbCrLf & "DS> Replacement: ")
                    RepPrm.AllowSpaces = True
                    Dim RepRes As PromptResult = SupExtEditor.ActEdt.GetString(RepPrm)
                    If RepRes.Status = PromptStatus.OK Then

                        Dim GetPar As Parcel

                        For Each PrcOid As ObjectId In SelRes.Value.GetObjectIds

                            GetPar = DbsTrx.GetObject(PrcOid, OpenMode.ForWrite)

                            GetPar.Name = GetPar.Name.Replace(FndRes.StringResult, RepRes.StringResult)
                        Next

                    End If

                End If

            End If

            DbsTrx.Commit()

        End Using

    End Sub

    ''' <summary>
    ''' Builds a selection of parcels from Parcels.Details by area range, or by matching the parcel
    ''' or site name against a VB Like pattern. The chosen option is remembered as the next default.
    ''' </summary>
    Sub SelectMulti()

        SetCommandHelp(ActEdt, "")

        Dim DocCiv As CivilDocument = CivilApplication.ActiveDocument
        Dim DbsAct As Database = Application.DocumentManager.MdiActiveDocument.Database

        Using DbsTrx As Transaction = DbsAct.TransactionManager.StartTransaction()

            Dim ParLst As List(Of Parcels.ParcelInfo) = Parcels.Details

            Dim OptPrm As New PromptKeywordOptions(vbCrLf & "DS> Option ")
            OptPrm.Keywords.Add("Area")
            OptPrm.Keywords.Add("Name")
            OptPrm.Keywords.Add("Site")
            OptPrm.Keywords.Default = GenRegistry.RegGetValue("C3DTools", "ParMulCmd", "SelOpt", "Area")

            Dim OptRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(OptPrm)
            If OptRes.Status = PromptStatus.OK Then

                GenRegistry.RegPutValue("C3DTools", "ParMulCmd", "SelOpt", OptRes.StringResult)

                Dim SelOid As New ObjectIdCollection
                Dim AreMin As Double
                Dim AreMax As Double

                Select Case OptRes.StringResult.ToUpper

                    Case "AREA"

                        ' The smallest and largest areas are found only to serve as prompt
                        ' defaults; with no parcels these defaults stay at Double.MaxValue and
                        ' Double.MinValue.
                        AreMin = Double.MaxValue
                        AreMax = Double.MinValue

                        For Each _ParInf As Parcels.ParcelInfo In ParLst
                            AreMin = Math.Min(AreMin, _ParInf.AreVal)
                            AreMax = Math.Max(AreMax, _ParInf.AreVal)
                        Next

                        Dim MinPrm As New PromptDoubleOptions(vbCrLf & "DS> Minimum:")
                        MinPrm.AllowZero = True
                        MinPrm.DefaultValue = AreMin

                        Dim MinRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(MinPrm)
                        If MinRes.Status = PromptStatus.OK Then

                            Dim MaxPrm As New PromptDoubleOptions(vbCrLf & "DS> Maximum:")
                            MaxPrm.AllowZero = False
                            MaxPrm.DefaultValue = AreMax

                            Dim MaxRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(MaxPrm)
                            If MaxRes.Status = PromptStatus.OK Then

                                For Each _ParInf As Parcels.ParcelInfo In ParLst
                                    ' Parcels are tested against the two entered values, not the
                                    ' computed extremes, so typing narrower limits filters the
                                    ' list.
                                    If GenDouble.Between(_ParInf.AreVal, MinRes.Value, MaxRes.Value) Then
                                        SelOid.Add(_ParInf.ObjOid)
                                    End If
                                Next

                            End If

                        End If

                    Case "NAME"

                        Dim MtcPrm As New PromptStringOptions(vbCrLf & "DS> Match:")
                        Dim MtcRes As PromptResult = SupExtEditor.ActEdt.GetString(MtcPrm)
                        If MtcRes.Status = PromptStatus.OK Then

                            For Each _ParInf As Parcels.ParcelInfo In ParLst
                                ' Like uses VB wildcards (*, ?, #, [...]); for example Lot*
                                ' matches Lot12, and under the default binary comparison case
                                ' matters.
                                If _ParInf.ParNam Like MtcRes.StringResult Then SelOid.Add(_ParInf.ObjOid)
                            Next

                        End If

                    Case "SITE"

                        Dim MtcPrm As New PromptStringOptions(vbCrLf & "DS> Match:")
                        Dim MtcRes As PromptResult = SupExtEditor.ActEdt.GetString(MtcPrm)
                        If MtcRes.Status = PromptStatus.OK Then

                            For Each _ParInf As Parcels.ParcelInfo In ParLst
                                If _ParInf.SitNam Like MtcRes.StringResult Then SelOid.Add(_ParInf.ObjOid)
                            Next

                        End If

                End Select

                ' When nothing qualifies, the current selection is left unchanged and only a
                ' message is shown.
                If SelOid.Count > 0 Then

                    SetSelection(ActEdt, SupExtObjectId.ToList(SelOid))
                    EchoString(ActEdt, "DS> Total of (" & SelOid.Count & ") Parcels Selected", True)

                Else
                    EchoString(ActEdt, "DS> No Qualifying Parcels Found !!!", True)

                End If

            End If

            DbsTrx.Commit()

        End Using

    End Sub

    ''' <summary>
    ''' Builds a grid with one row per site followed by rows for its parcels, giving each parcel's
    ''' name, area and description in numeric-alpha name order, and shows it with
    ''' SupExtDataGrid.PromptOutput. Sites whose names begin with { or end with } are left out.
    ''' </summary>
    Sub SiteReport()

        SetCommandHelp(ActEdt, "")

        Using ResTbl As New DataGridView

            ResTbl.AllowUserToAddRows = False
            ResTbl.RowHeadersVisible = False

            ResTbl.Columns.Add("COL000", "Site")
            ResTbl.Columns.Add("COL001", "Parcel")
            ResTbl.Columns.Add("COL002", "Area")
            ResTbl.Columns.Add("COL003", "Description")

            ResTbl.Tag = "Site Area Report"

            Dim RowIdx As Integer

            Using Transaction As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                Dim GetSit As Site
                Dim SitOid As ObjectId
                Dim DocCiv As CivilDocument = CivilApplication.ActiveDocument

                For Each SitNew As ObjectId In DocCiv.GetSiteIds

                    SitOid = SitNew
                    GetSit = Transaction.GetObject(SitOid, OpenMode.ForRead)

                    If GetSit.Name.StartsWith("{") Then Continue For
                    If GetSit.Name.EndsWith("}") Then Continue For

                    RowIdx = ResTbl.Rows.Add

                    ' The site row fills only the Site column; parcel rows below it fill only the
                    ' other three columns, so the grid reads as grouped by site.
                    ResTbl.Item(0, RowIdx).Value = GetSit.Name

                    Dim ParInf As Parcel
                    Dim PrcOid As ObjectId

                    Dim ParLst As New List(Of String)
                    Dim ParHsh As New Dictionary(Of String, Tuple(Of Double, String))

                    For Each PrcNew As ObjectId In GetSit.GetParcelIds

                        PrcOid = PrcNew
                        ParInf = PrcOid.GetObject(OpenMode.ForRead)

                        ParLst.Add(ParInf.Name)
                        ' Parcel data is keyed by name so it can be found after the names are
                        ' sorted; Dictionary.Add throws if two parcels in one site share a name.
                        ParHsh.Add(ParInf.Name, Tuple.Create(Of Double, String)(ParInf.Area, ParInf.Description))

                    Next

                    ' The sort decides row order only; area and description are then looked up by
                    ' name from ParHsh.
                    GenStrings.SortNumericAlpha(ParLst)

                    For Each ParNam As String In ParLst

                        RowIdx = ResTbl.Rows.Add

                        ResTbl.Item(1, RowIdx).Value = ParNam
                        ResTbl.Item(2, RowIdx).Value = ParHsh.Item(ParNam).Item1
                        ResTbl.Item(3, RowIdx).Value = ParHsh.Item(ParNam).Item2

                    Next

                Next

                Transaction.Commit()
            End Using

            SupExtDataGrid.PromptOutput(ResTbl)

        End Using

    End Sub

    ''' <summary>
    ''' Runs a menu loop for renumbering curve or line tags on general segment labels, with ActMod
    ''' selecting which kind, Curve or Line. Auto, Chain and Set each decide an order of labels and
    ''' hand it to TagOptSetObjects. Backup and Restore move tag positions and numbers through the
    ''' clipboard, and List shows the tags in a grid. The last option and the mode are saved to the
    ''' registry.
    ''' </summary>
    Sub TagOptions()

        SetCommandHelp(ActEdt, "")

        Dim RegKey As String = "ParTagOpt"

        Dim ActMod As String = GenRegistry.RegGetValue("C3DTools", RegKey, "ActMod", "Curve")
        Dim ProDon As Boolean = False

        Do Until ProDon = True

            Dim OptPrm As New PromptKeywordOptions(vbCrLf & "(" & ActMod & " Mode) Option: ")
            OptPrm.AllowNone = True
            OptPrm.Keywords.Add("Auto")
            OptPrm.Keywords.Add("Chain")
            OptPrm.Keywords.Add("Backup")
            OptPrm.Keywords.Add("List")
            OptPrm.Keywords.Add("Mode")
            OptPrm.Keywords.Add("Restore")
            OptPrm.Keywords.Add("Set")
            OptPrm.Keywords.Add("eXit")
            ' The default option is the one chosen last; Backup overrides this by storing Restore
            ' as the next default.
            OptPrm.Keywords.Default = GenRegistry.RegGetValue("C3DTools", RegKey, "PriOpt", "Set")

            Dim OptRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(OptPrm)

            If OptRes.Status = PromptStatus.OK Then

                GenRegistry.RegPutValue("C3DTools", RegKey, "PriOpt", OptRes.StringResult)

                Select Case OptRes.StringResult

                    ' Auto renumbers every existing tag of the current mode from 1, ordering
                    ' labels by their label points as sorted by SupExtPoint3d.SortOrdered.
                    Case "Auto"

                        'we renumber all the old labels by their current order numbers

                        Dim PntPri As New List(Of Point3d)
                        Dim PntOid As New Dictionary(Of Point3d, ObjectId)

                        Dim OldDat As Dictionary(Of ObjectId, Tuple(Of Integer, Integer)) = TagOptGetExisting(ActMod)
                        Using Transaction As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            Dim OldInf As GeneralSegmentLabel
                            Dim OldInf2 As Tuple(Of String, Point3d, Double)
                            Dim OldPnt As Point3d

                            For Each OldLbl In OldDat

                                OldInf = OldLbl.Key.GetObject(OpenMode.ForRead)
                                OldInf2 = CivCommon.AeccLabelInfo(OldInf)

                                If OldInf2 Is Nothing Then

                                Else

                                    ' Points are rounded to five places before serving as
                                    ' dictionary keys; two labels at the same rounded point would
                                    ' throw on Add.
                                    OldPnt = SupExtPoint3d.Rounded(OldInf2.Item2, 5)

                                    PntOid.Add(OldPnt, OldLbl.Key)
                                    PntPri.Add(OldPnt)

                                End If

                            Next

                            If PntPri.Count > 0 Then

                                SupExtPoint3d.SortOrdered(PntPri)

                                Dim NewOid As New List(Of ObjectId)

                                For Each CurPnt As Point3d In PntPri
                                    NewOid.Add(PntOid.Item(CurPnt))
                                Next

                                ' Numbering starts at 1 and follows the sorted point order, which
                                ' the sorted ids in NewOid preserve.
                                TagOptSetObjects(ActMod, NewOid, 1)

                            End If

                            Transaction.Commit()

                        End Using

                    ' Backup reads every segment label whose info text is C or L followed by
                    ' digits. It keys each one by its number padded to five digits, so a
                    ' SortedDictionary orders them numerically, and stores its rounded label
                    ' location as X,Y. A tag number repeated within one type throws on Add.
                    Case "Backup"

                        Dim TagBak As New List(Of TypedValue)
                        TagBak.Add(New TypedValue(0, "AECC_GENERAL_SEGMENT_LABEL"))

                        Dim SelRes As PromptSelectionResult = SupExtEditor.ActEdt.SelectAll(New SelectionFilter(TagBak.ToArray))
                        If SelRes.Value Is Nothing Then Continue Do

                        Dim CurInf As GeneralSegmentLabel
                        Dim DatInf As Tuple(Of String, Point3d, Double)
                        Dim PntLoc As Point3d
                        Dim LblTyp As String

                        Dim DatTxt As New SortedDictionary(Of String, String)
                        Dim DatLin As New SortedDictionary(Of String, String)

                        Using DbsTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                            Dim DocCiv As CivilDocument = CivilApplication.ActiveDocument

                            For Each CurLbl As ObjectId In SelRes.Value.GetObjectIds

                                CurInf = CurLbl.GetObject(OpenMode.ForRead)
                                DatInf = CivCommon.AeccLabelInfo(CurInf)

                                If DatInf Is Nothing Then Continue For

                                LblTyp = DatInf.Item1
                                If Not (LblTyp.StartsWith("C") OrElse LblTyp.StartsWith("L")) Then
                                    Continue For
                                End If

                                PntLoc = SupExtPoint3d.Rounded(CurInf.LabelLocation, 5)
                                Dim TagTyp As String = LblTyp.Substring(0, 1)
                                Dim TagNum As String = LblTyp.Substring(1)
                                Dim LocStr As String

                                If GenStrings.AllIntegers(TagNum) Then

                                    Dim TagVal As Integer = GenStrings.ToInteger(TagNum)
                                    LocStr = PntLoc.X.ToString & "," & PntLoc.Y.ToString

                                    Select Case TagTyp
                                        Case "C"
                                            DatTxt.Add(TagVal.ToString("00000"), LocStr)
                                        Case "L"
                                            DatLin.Add(TagVal.ToString("00000"), LocStr)
                                    End Select

                                End If
                            Next

                            DbsTrx.Commit()

                        End Using

                        ' The clipboard text is a header line, then C:count with one number|x,y
                        ' line per curve tag, then L:count with the line tags, for example
                        ' 00012|105.25,220.5.
                        Dim DatStr As New List(Of String)
                        DatStr.Add("AlreMex Tag Backup")

                        DatStr.Add("C:" & DatTxt.Count)
                        For Each TagDat As KeyValuePair(Of String, String) In DatTxt
                            DatStr.Add(TagDat.Key & "|" & TagDat.Value)
                        Next

                        DatStr.Add("L:" & DatLin.Count)
                        For Each TagDat As KeyValuePair(Of String, String) In DatLin
                            DatStr.Add(TagDat.Key & "|" & TagDat.Value)
                        Next

                        Windows.Forms.Clipboard.SetText(GenStrings.Joined(DatStr, vbCrLf))
                        GenRegistry.RegPutValue("C3DTools", RegKey, "PriOpt", "Restore")

                        MsgBox("Tag Data Backed Up to Clipboard", MsgBoxStyle.Information)

                    ' Chain numbers the selected labels of the current mode in chain order,
                    ' starting from the label closest to a picked point and counting up from the
                    ' entered number.
                    Case "Chain"

                        'user selects labels
                        Dim SelLst As New List(Of TypedValue)
                        SelLst.Add(New TypedValue(DxfCode.Start, "AECC_GENERAL_SEGMENT_LABEL"))

                        Dim SelFil As New SelectionFilter(SelLst.ToArray)
                        Dim SelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(New SelectionFilter(SelLst.ToArray))
                        'if it doesn't contain previous results, then result is null
                        If SelRes.Value Is Nothing Then

                            'nothing selected, do nothing
                            Continue Do

                        End If

                        'user selects a point that represents a starting point for the data
                        Dim PntPri As New PromptPointOptions(vbCrLf & "DS> Pick Near Beginning:")

                        Dim PntRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(PntPri)
                        If PntRes.Status = PromptStatus.OK Then Else Continue Do

                        'starting value
                        Dim NumPrm As New PromptIntegerOptions(vbCrLf & "DS> Starting " & ActMod & " Label:")
                        NumPrm.AllowZero = False
                        NumPrm.AllowNegative = False
                        NumPrm.DefaultValue = 1

                        Dim NumRes As PromptIntegerResult = SupExtEditor.ActEdt.GetInteger(NumPrm)
                        If NumRes.Status = PromptStatus.OK Then Else Continue Do

                        Dim ChnLst As New List(Of Point3d)
                        Dim RefHsh As New Dictionary(Of Point3d, ObjectId)

                        Using Transaction As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                            For Each LblOid As ObjectId In SelRes.Value.GetObjectIds

                                Dim LblTyp As String = ""
                                Dim CurInf As GeneralSegmentLabel = LblOid.GetObject(OpenMode.ForRead)

                                'first we check if it's a Line
                                For Each TxtOid As ObjectId In CurInf.GetTextComponentIds
                                    Dim TxtOvr As LabelStyleTextComponent = TxtOid.GetObject(OpenMode.ForRead)
                                    If TxtOvr.Name = "Table Tag" Then
                                        LblTyp = CurInf.GetTextComponentOverride(TxtOid)
                                        Exit For
                                    End If
                                Next
                                ' The tag text is read from the override on the text component
                                ' named Table Tag and must start with the mode's letter; the label
                                ' info must also start with it before the label joins the chain.
                                If Not LblTyp.StartsWith(ActMod.Substring(0, 1)) Then
                                    Continue For
                                End If

                                Dim DatInf As Tuple(Of String, Point3d, Double) = CivCommon.AeccLabelInfo(CurInf)
                                If DatInf Is Nothing Then
                                    Continue For

                                ElseIf DatInf.Item1.StartsWith(ActMod.Substring(0, 1)) Then
                                    Dim LblPnt As Point3d = SupExtPoint3d.Rounded(DatInf.Item2, 5)
                                    ' Rounded points key both the chain list and the lookup, and
                                    ' the starting point below is rounded the same way so it
                                    ' matches one of these keys.
                                    RefHsh.Add(LblPnt, LblOid)
                                    ChnLst.Add(LblPnt)

                                End If
                            Next

                        End Using

                        'sorts the point cloud
                        Dim FstPnt As Point3d = SupExtPoint3d.Rounded(SupExtPoint3d.ClosestTo(ChnLst, PntRes.Value, 0), 5)
                        ' SortChain reorders ChnLst in place from FstPnt, and the ids are then
                        ' read back through RefHsh in that order.
                        SupExtPoint3d.SortChain(ChnLst, FstPnt)

                        If System.Diagnostics.Debugger.IsAttached Then
                            ' While a debugger is attached, the chain order is drawn as lines for
                            ' inspection.
                            SupExtEditor.DrawLines(SupExtEditor.ActEdt, ChnLst, 4)
                        End If

                        'creates the final object list
                        Dim ObjDat As New List(Of ObjectId)
                        For Each LblPnt As Point3d In ChnLst
                            ObjDat.Add(RefHsh(LblPnt))
                        Next
                        TagOptSetObjects(ActMod, ObjDat, NumRes.Value)

                    ' List shows the chosen C and L labels in a grid. Rows sort by a key made of
                    ' the tag letter, the number padded to five digits, the handle in hex and the
                    ' id text. Two labels with the same tag number therefore get separate rows
                    ' that sort next to each other.
                    Case "List"

                        Dim TagBak As New List(Of TypedValue)
                        TagBak.Add(New TypedValue(0, "AECC_GENERAL_SEGMENT_LABEL"))

                        Dim SelFil As New SelectionFilter(TagBak.ToArray)
                        Dim SelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(New SelectionFilter(TagBak.ToArray))
                        If SelRes.Value Is Nothing Then Continue Do

                        Dim LstInf As New SortedDictionary(Of String, Tuple(Of String, Point3d, ObjectId))

                        Using DbsTrx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                            For Each LblOid As ObjectId In SelRes.Value.GetObjectIds

                                Dim LblTyp As String = ""

                                Dim CurInf As GeneralSegmentLabel = LblOid.GetObject(OpenMode.ForRead)

                                'first we check if it's a Line
                                For Each TxtOid As ObjectId In CurInf.GetTextComponentIds
                                    Dim TxtOvr As LabelStyleTextComponent = TxtOid.GetObject(OpenMode.ForRead)
                                    If TxtOvr.Name = "Table Tag" Then
                                        LblTyp = CurInf.GetTextComponentOverride(TxtOid)
                                        Exit For
                                    End If
                                Next

                                If Not (LblTyp.StartsWith("C") OrElse LblTyp.StartsWith("L")) Then
                                    Continue For
                                End If

                                'gets to find out what it is
                                Dim LblKey As String = CivCommon.AeccLabelText(CurInf)

                                If Not (LblKey.StartsWith("C") OrElse LblKey.StartsWith("L")) Then
                                    Continue For
                                End If

                                Dim LblPnt As Point3d = CurInf.LabelLocation
                                Dim LblRef As ObjectId = CurInf.FeatureId

                                '//this is so we can assign any type of tag to a parcel
                                Dim LblTag As String = LblKey.Substring(0, 1)
                                ' The text after the first letter is read as the number, so C7
                                ' becomes 7 and the key starts C00007.
                                Dim LblNum As Integer = GenStrings.ToInteger(LblKey.Substring(1))

                                LstInf.Add(LblTag & LblNum.ToString("00000") & "|" & LblOid.Handle.Value.ToString("X") & "|" & SupExtObjectId.AsString(LblOid), Tuple.Create(Of String, Point3d, ObjectId)(LblKey, LblPnt, LblRef))

                            Next

                        End Using

                        If LstInf.Count > 0 Then

                            Using TxtPrv As New DataGridView

                                TxtPrv.AllowUserToAddRows = False
                                TxtPrv.RowHeadersVisible = False

                                TxtPrv.Columns.Add("COL000", "Label")
                                TxtPrv.Columns.Add("COL001", "Handle")
                                TxtPrv.Columns.Add("COL002", "LblOid")
                                TxtPrv.Columns.Add("COL003", "Northing")
                                TxtPrv.Columns.Add("COL004", "Easting")
                                TxtPrv.Columns.Add("COL005", "RefOid")
                                TxtPrv.Columns.Add("COL006", "RefObj")

                                TxtPrv.Tag = "Segment Label List"

                                Dim RowIdx As Integer

                                For Each LblDat As KeyValuePair(Of String, Tuple(Of String, Point3d, ObjectId)) In LstInf

                                    RowIdx = TxtPrv.Rows.Add
                                    ' The handle and id columns are recovered by splitting the
                                    ' sort key on the pipe character.
                                    Dim RowVal As List(Of String) = New List(Of String)(LblDat.Key.Split("|"c))

                                    TxtPrv(0, RowIdx).Value = LblDat.Value.Item1
                                    TxtPrv(1, RowIdx).Value = RowVal(1)
                                    TxtPrv(2, RowIdx).Value = RowVal(2)
                                    TxtPrv(3, RowIdx).Value = LblDat.Value.Item2.X.ToString("0.000")
                                    TxtPrv(4, RowIdx).Value = LblDat.Value.Item2.Y.ToString("0.000")
                                    TxtPrv(5, RowIdx).Value = SupExtObjectId.AsString(LblDat.Value.Item3)
                                    TxtPrv(6, RowIdx).Value = LblDat.Value.Item3.ObjectClass.Name

                                Next

                                SupExtDataGrid.PromptOutput(TxtPrv)

                            End Using

                        End If

                    Case "Mode"

                        ' Switches between the two modes; the new mode is saved when the loop
                        ' exits.
                        ActMod = IIf(ActMod = "Curve", "Line", "Curve")

                    ' Restore maps each backed-up tag position to the nearest existing label of
                    ' its type and renumbers those labels. It first gives them numbers starting
                    ' one above the current highest tag of that type, then renumbers them again
                    ' starting from the smallest backed-up number, in backup file order.
                    Case "Restore"

                        If Not Windows.Forms.Clipboard.ContainsText Then
                            EchoString(ActEdt, "DS> Clipboard Does Not Contain Text", True)
                            Continue Do
                        End If

                        'User selects labels
                        Dim RngLst As New List(Of TypedValue)
                        RngLst.Add(New TypedValue(0, "AECC_GENERAL_SEGMENT_LABEL"))

                        Dim RngRes As PromptSelectionResult = SupExtEditor.ActEdt.SelectAll(New SelectionFilter(RngLst.ToArray))
                        If RngRes.Value Is Nothing Then Continue Do

                        Dim BegLft As Integer = Integer.MinValue
                        Dim BegRgt As Integer = Integer.MinValue
                        Dim TagHsh As New Dictionary(Of Point2d, ObjectId)
                        Dim NamLst As List(Of String)

                        Using Transaction As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                            Dim DocCiv As CivilDocument = CivilApplication.ActiveDocument
                            Dim TagInf As GeneralSegmentLabel
                            Dim CurInf As Tuple(Of String, Point3d, Double)
                            Dim PntLoc As Point3d
                            Dim LblTyp As String

                            For Each LblOid As ObjectId In RngRes.Value.GetObjectIds

                                TagInf = LblOid.GetObject(OpenMode.ForRead)
                                CurInf = CivCommon.AeccLabelInfo(TagInf)

                                If CurInf Is Nothing Then Continue For

                                LblTyp = CurInf.Item1
                                If Not (LblTyp.StartsWith("C") OrElse LblTyp.StartsWith("L")) Then
                                    Continue For
                                End If

                                PntLoc = SupExtPoint3d.Rounded(CurInf.Item2, 5)
                                Dim TagTyp As String = LblTyp.Substring(0, 1)
                                Dim TagNum As String = LblTyp.Substring(1)

                                If GenStrings.AllIntegers(TagNum) Then

                                    TagHsh.Add(SupExtPoint3d.To2D(PntLoc), LblOid)

                                    Select Case TagTyp
                                        Case "C"
                                            ' BegLft tracks the highest current curve number and
                                            ' BegRgt the highest line number; they give the first
                                            ' pass its starting point.
                                            BegLft = Math.Max(BegLft, GenStrings.ToInteger(TagNum))
                                        Case "L"
                                            BegRgt = Math.Max(BegRgt, GenStrings.ToInteger(TagNum))
                                    End Select

                                End If

                            Next

                            Transaction.Commit()

                        End Using

                        If Not TagHsh.Count > 0 Then
                            EchoString(ActEdt, "DS> No Existing Line/Curve Tags Found !!!", True)
                            Continue Do
                        End If

                        Dim TagPrt As String = ""
                        Dim ObjLst As New List(Of ObjectId)
                        Dim ObjMin1 As Integer = Integer.MaxValue
                        Dim ObjLin As New List(Of ObjectId)
                        Dim ObjMin2 As Integer = Integer.MaxValue

                        Dim ClpTxt As String = Windows.Forms.Clipboard.GetText
                        ' Splitting on carriage return alone leaves the line feed at the start of
                        ' every later line. That is why Substring(1, 1) on a section line such as
                        ' C:3 yields C, skipping the leading line feed.
                        NamLst = New List(Of String)(ClpTxt.Split(vbCr))

                        If NamLst(0) = "AlreMex Tag Backup" Then
                            NamLst.RemoveAt(0)
                        Else
                            EchoString(ActEdt, "DS> Clipboard Does Not Contain Tag Backup Info !!!", True)
                            Continue Do
                        End If

                        For Each Ctr As String In NamLst

                            If Ctr.Contains(":") Then

                                '//we set which tag we are going around
                                TagPrt = Ctr.Substring(1, 1)

                            Else

                                Dim SvePnt As Point2d = Nothing
                                Dim SveOid As ObjectId = Nothing
                                Dim SveDis As Double = Double.MaxValue

                                ' Each entry splits on the pipe into the tag number and an X,Y
                                ' pair, which is compared with every stored label position.
                                Dim NmPnt As String = GenStrings.SplitFirst(Ctr, "|")
                                Dim NmSve As String = GenStrings.SplitLast(Ctr, "|")
                                Dim NmXvl As String = GenStrings.SplitFirst(NmSve, ",")
                                Dim NmYvl As String = GenStrings.SplitLast(NmSve, ",")

                                For Each Inc As KeyValuePair(Of Point2d, ObjectId) In TagHsh
                                    Dim GetDis As Double = Inc.Key.GetDistanceTo(New Point2d(CDbl(NmXvl), CDbl(NmYvl)))

                                    If GetDis < SveDis Then

                                        ' ObjMin1 and ObjMin2 end up as the smallest backed-up
                                        ' curve and line numbers, which become the start of the
                                        ' second renumbering pass.
                                        If TagPrt = "C" Then
                                            ObjMin1 = Math.Min(ObjMin1, GenStrings.ToInteger(NmPnt))
                                        ElseIf TagPrt = "L" Then
                                            ObjMin2 = Math.Min(ObjMin2, GenStrings.ToInteger(NmPnt))
                                        End If

                                        SvePnt = Inc.Key
                                        SveOid = Inc.Value
                                        SveDis = GetDis

                                    End If
                                Next

                                ' Each backup entry contributes its nearest label to the list for
                                ' its type, so list order follows the backup file order.
                                Select Case TagPrt
                                    Case "C"
                                        ObjLst.Add(SveOid)
                                    Case "L"
                                        ObjLin.Add(SveOid)
                                End Select

                            End If

                        Next

                        If ObjLst.Count > 0 Then
                            TagOptSetStart("Curve", BegLft + 1)
                            Dim RetVal As Integer = TagOptRunCommand(ObjLst)
                            TagOptSetStart("Curve", ObjMin1 + 0)
                            RetVal = TagOptRunCommand(ObjLst)
                        End If

                        If ObjLin.Count > 0 Then
                            TagOptSetStart("Line", BegRgt + 1)
                            Dim RetVal As Integer = TagOptRunCommand(ObjLin)
                            TagOptSetStart("Line", ObjMin2 + 0)
                            RetVal = TagOptRunCommand(ObjLin)
                        End If

                    ' Set numbers the selected labels of the current mode in selection order from
                    ' the entered start; both the Table Tag override and the label text must start
                    ' with the mode letter.
                    Case "Set"

                        'user selects labels
                        Dim SetVal As New List(Of TypedValue)
                        SetVal.Add(New TypedValue(0, "AECC_GENERAL_SEGMENT_LABEL"))

                        Dim SetSel As SelectionFilter = New SelectionFilter(SetVal.ToArray)
                        Dim SetRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SetSel)
                        If SetRes.Status = PromptStatus.OK Then Else Continue Do

                        'starting value
                        Dim NumPrm As New PromptIntegerOptions(vbCrLf & "DS> Starting " & ActMod & " Label:")
                        NumPrm.AllowZero = False
                        NumPrm.AllowNegative = False
                        NumPrm.DefaultValue = 1

                        Dim NumRes As PromptIntegerResult = SupExtEditor.ActEdt.GetInteger(NumPrm)
                        If NumRes.Status = PromptStatus.OK Then Else Continue Do

                        Dim ObjOid As New List(Of ObjectId)

                        Using Transaction As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                            For Each SetLbl As SelectedObject In SetRes.Value

                                Dim CurInf As GeneralSegmentLabel = SetLbl.ObjectId.GetObject(OpenMode.ForRead)
                                Dim LblTyp As String = ""

                                For Each TxtOid As ObjectId In CurInf.GetTextComponentIds
                                    Dim TxtOvr As LabelStyleTextComponent = TxtOid.GetObject(OpenMode.ForRead)
                                    If TxtOvr.Name = "Table Tag" Then
                                        LblTyp = CurInf.GetTextComponentOverride(TxtOid)
                                        Exit For
                                    End If
                                Next

                                If Not LblTyp.StartsWith(ActMod.Substring(0, 1)) Then
                                    Continue For
                                End If

                                Dim LblNam As String = CivCommon.AeccLabelText(CurInf)
                                If Not LblNam.StartsWith(ActMod.Substring(0, 1)) Then
                                    Continue For
                                End If

                                ObjOid.Add(SetLbl.ObjectId)

                            Next

                        End Using

                        TagOptSetObjects(ActMod, ObjOid, NumRes.Value)

                    Case "eXit"

                        ProDon = True

                End Select

            ElseIf OptRes.Status = PromptStatus.Cancel Then

                ProDon = True

            End If

        Loop

        ' The mode is written back only when the loop ends, so the next run opens in the same
        ' mode.
        GenRegistry.RegPutValue("C3DTools", RegKey, "ActMod", ActMod)

    End Sub

    ''' <summary>
    ''' Renumbers OidLst consecutively from BegNum without clashing with other tags. Every label
    ''' that already holds a number in the target range is first renumbered to start above the
    ''' current highest number, then the chosen labels are renumbered from BegNum. Example: tags 1
    ''' to 5 exist and the labels tagged 4 and 5 are chosen to start at 1; the target range is 1 to
    ''' 2, so labels 1 and 2 are run with start 6 first, then the chosen pair with start 1.
    ''' </summary>
    Private Sub TagOptSetObjects(ByVal ActMod As String, ByVal OidLst As List(Of ObjectId), ByVal BegNum As Integer)

        Dim LftNum As Integer
        Dim RgtNum As Integer

        Dim NumCtr As Integer = BegNum
        Dim MinNum As Integer = Integer.MaxValue
        Dim MaxNum As Integer = Integer.MinValue

        Dim OldDat As Dictionary(Of ObjectId, Tuple(Of Integer, Integer)) = TagOptGetExisting(ActMod)

        For Each LblNew As ObjectId In OidLst
            ' Every id in OidLst must be among the labels TagOptGetExisting found for this mode;
            ' otherwise the dictionary lookup throws.
            Dim LblTmp As Tuple(Of Integer, Integer) = OldDat.Item(LblNew)
            OldDat.Item(LblNew) = Tuple.Create(Of Integer, Integer)(LblTmp.Item1, NumCtr)
            MinNum = Math.Min(MinNum, NumCtr)
            MaxNum = Math.Max(MaxNum, NumCtr)
            NumCtr += 1
        Next

        Dim CurMax As Integer = 0

        Dim OldLst As New List(Of ObjectId)
        For Each OldInf As KeyValuePair(Of ObjectId, Tuple(Of Integer, Integer)) In OldDat

            ' A label counts as in the way when its current number lies between MinNum and MaxNum
            ' inclusive; CurMax covers all existing labels of the mode.
            If OldInf.Value.Item1 >= MinNum Then
                If OldInf.Value.Item1 <= MaxNum Then
                    OldLst.Add(OldInf.Key)
                End If
            End If

            CurMax = Math.Max(CurMax, OldInf.Value.Item1)

        Next

        TagOptSetStart(ActMod, CurMax + 1)
        LftNum = TagOptRunCommand(OldLst)

        TagOptSetStart(ActMod, BegNum)
        RgtNum = TagOptRunCommand(OidLst)

    End Sub

    ''' <summary>
    ''' Collects every general segment label in the drawing whose label text is the mode's letter
    ''' followed only by digits, and maps its id to its number twice. For example, C12 in Curve mode
    ''' gives (12, 12), while C12a or L3 are left out.
    ''' </summary>
    Private Function TagOptGetExisting(ByVal ActMod As String) As Dictionary(Of ObjectId, Tuple(Of Integer, Integer))

        Dim BegFnc As Date = Now

        EchoString(ActEdt, "DS> Collecting Old Labels ... ", False)
        GenSystem.DoEvents()

        Dim ExiDat As Dictionary(Of ObjectId, Tuple(Of Integer, Integer)) = New Dictionary(Of ObjectId, Tuple(Of Integer, Integer))

        Dim SelVal As New List(Of TypedValue)
        SelVal.Add(New TypedValue(0, "AECC_GENERAL_SEGMENT_LABEL"))

        Dim SelOld As PromptSelectionResult = SupExtEditor.ActEdt.SelectAll(New SelectionFilter(SelVal.ToArray))
        If SelOld.Value IsNot Nothing Then

            Dim OldInf As GeneralSegmentLabel
            Dim PreVal As String
            Dim TagTyp As String
            Dim PstVal As String

            Using Transaction As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                Dim DocCiv As CivilDocument = CivilApplication.ActiveDocument

                For Each LblOid As ObjectId In SelOld.Value.GetObjectIds

                    OldInf = LblOid.GetObject(OpenMode.ForRead)
                    PreVal = CivCommon.AeccLabelText(OldInf)

                    If Not PreVal.StartsWith(ActMod.Substring(0, 1)) Then
                        Continue For
                    End If

                    TagTyp = PreVal.Substring(0, 1)
                    PstVal = PreVal.Substring(1)

                    If GenStrings.AllIntegers(PstVal) Then
                        Dim NewNum As Integer = GenStrings.ToInteger(PstVal)
                        ExiDat.Add(LblOid, Tuple.Create(NewNum, NewNum))
                    End If
                Next

                Transaction.Commit()

            End Using

        End If

        EchoString(ActEdt, "DS> Collecting Old Labels ... " & Now.Subtract(BegFnc).TotalSeconds.ToString("0.0000 Seconds"), True)
        GenSystem.DoEvents()

        Return ExiDat

    End Function

    ''' <summary>
    ''' Runs the tag-number edit command on the given labels with command echo turned off, restores
    ''' echo, and returns the value from SupExtEditor.RunCommand.
    ''' </summary>
    Private Function TagOptRunCommand(ByVal OidLst As List(Of ObjectId)) As Integer

        Dim RetVal As Integer = 0

        Application.SetSystemVariable("CMDECHO", 0)
        Using ResBuf As New ResultBuffer
            ResBuf.Add(New TypedValue(5005, "_EditTagNumbers"))
            For Each LblOid As ObjectId In OidLst

                ' Each label id is added in list order, so the command receives the labels in the
                ' order the caller sorted them.
                ResBuf.Add(New TypedValue(5006, LblOid))
            Next
            ResBuf.Add(New TypedValue(5005, ""))

            RetVal = SupExtEditor.RunCommand(ResBuf)
        End Using

        Application.SetSystemVariable("CMDECHO", 1)

        Return RetVal

    End Function

    ''' <summary>
    ''' Stores the starting number for curves or lines in the drawing's tag renumbering settings;
    ''' any other mode string changes nothing. The transaction is committed here so the value is
    ''' already set when TagOptRunCommand is called next.
    ''' </summary>
    Private Sub TagOptSetStart(ActMod As String, SetVal As Integer)
        Using Transaction As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

            Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument

            Dim SetLab As SettingsTag = CivDoc.Settings.TagSettings

            If ActMod = "Curve" Then
                SetLab.Renumbering.CurvesStartingNumber = SetVal
            ElseIf ActMod = "Line" Then
                SetLab.Renumbering.LinesStartingNumber = SetVal
            End If

            Transaction.Commit()

        End Using

    End Sub

End Module
