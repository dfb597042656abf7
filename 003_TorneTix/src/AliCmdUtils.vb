' Implements Civil 3D alignment commands: turning curves into alignments and alignments into
' polylines, merging alignments into one, creating and moving station-offset labels, and
' measuring, rotating, snapping or tagging COGO points by station and offset. Each command prompts
' through SupExtEditor, reads and stores its defaults in the registry under "C3DTools" plus its
' own key, and does its database work inside transactions on SupExtDatabase.ActDbs. Station and
' offset come from Alignments.StationOffset (northing before easting) and turn back into
' coordinates through Alignments.PointLocation. PointStaOfs tags points with DSCT_UPDATE xdata
' holding "SO1" and an alignment handle, and JoinMulti rewrites that xdata to point at its primary
' alignment.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Entity = Autodesk.AutoCAD.DatabaseServices.Entity

''' <summary>
''' The module has no fields, so nothing carries over between commands except the registry defaults
''' each one reads and writes.
''' </summary>
Friend Module AliCmdUtils

#Region "Alignment Commands"
    ''' <summary>
    ''' Turns selected lines, arcs, polylines and feature lines into alignments. Each alignment is
    ''' named from a base name plus a three-digit counter, starts at the entered station and is
    ''' moved onto its source curve's layer. The source curves are erased only when DELOBJ is above
    ''' zero.
    ''' </summary>
    Public Sub ConvertEnts()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim RegKey As String = "AliCnvEnt"

        ' The default base name comes from DotNetSupp.GenDateTime.DateTimeKey, so pressing Enter
        ' gives a run-specific name without typing one.
        Dim ResStr As PromptStringOptions = New PromptStringOptions(vbNewLine & "DS> Base Name:") With {.DefaultValue = DotNetSupp.GenDateTime.DateTimeKey(Nothing)}
        Dim ResStrPmt As PromptResult = SupExtEditor.ActEdt.GetString(ResStr)
        If ResStrPmt.Status <> PromptStatus.OK Then Exit Sub

        ' The begin-station default is the value stored by the previous run, or 0.0 the first
        ' time.
        Dim ResStaVal As PromptDoubleOptions = New PromptDoubleOptions(vbNewLine & "DS> Begin Station:") With {.DefaultValue = CDbl(DotNetSupp.GenRegistry.RegGetValue("C3DTools", RegKey, "StaVal", 0.0))}
        Dim StaValPmt As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(ResStaVal)
        If StaValPmt.Status <> PromptStatus.OK Then Exit Sub

        Dim AliCnt As Integer = 1
        Dim AliIds As List(Of ObjectId) = New List(Of ObjectId)
        Dim SegDat As Dictionary(Of String, List(Of Vertex3d)) = New Dictionary(Of String, List(Of Vertex3d))
        Dim SegPnt As Dictionary(Of String, List(Of Point2d)) = New Dictionary(Of String, List(Of Point2d))
        ' Names run base-001, base-002 and so on. With base "RD" and three curves selected they
        ' become RD-001, RD-002 and RD-003; the "000" format pads to three digits only, so a
        ' thousandth curve gives RD-1000.
        Dim HorNam As String = (ResStrPmt.StringResult + "-") & AliCnt.ToString("000")
        ' Maps each alignment name to the layer of the curve it came from, so the layer can be
        ' applied once the alignments exist.
        Dim HorLay As Dictionary(Of String, ObjectId) = New Dictionary(Of String, ObjectId)

        Dim AliInf As List(Of KeyValuePair(Of String, ObjectId)) = New List(Of KeyValuePair(Of String, ObjectId))
        ' The station is stored before the selection is made, so it is remembered even if the
        ' selection is cancelled.
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", RegKey, "StaVal", StaValPmt.Value)
        Dim FltTyp As List(Of TypedValue) = New List(Of TypedValue)
        FltTyp.Add(New TypedValue(DxfCode.Start, "AECC_FEATURE_LINE,ARC,LINE,LWPOLYLINE,POLYLINE"))
        Dim CrvFlt As SelectionFilter = New SelectionFilter(FltTyp.ToArray)
        ' On a cancelled selection SegDat stays empty, so the create and relayer steps further
        ' down do nothing.
        Dim CrvVal As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(CrvFlt)
        If CrvVal.Status = PromptStatus.OK Then
            Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim AliObj As ObjectId() = CrvVal.Value.GetObjectIds()
                For I As Integer = 0 To (AliObj.Length - 1)
                    Dim OidId As ObjectId = AliObj(I)
                    Using CrvObj As Entity = OidId.GetObject(OpenMode.ForRead)
                        ' GetData supplies the curve's vertices with their bulge values, which is
                        ' the form CreateFromPoly consumes later.
                        Dim SegVal As List(Of Vertex3d) = GenFigures.GetData(CrvObj)
                        ' A closed curve ends on its start again, so its closing side is kept.
                        If CType(CrvObj, Curve).Closed Then SegVal.Add(New Vertex3d(SegVal(0).Point))
                        ' Dictionary.Add throws on a repeated key. The counter advanced after
                        ' every curve keeps each key distinct.
                        SegDat.Add(HorNam, SegVal)
                        HorLay.Add(HorNam, CrvObj.LayerId)

                        If (OidId.ObjectClass.DxfName.ToUpper = "POLYLINE") Or (OidId.ObjectClass.DxfName.ToUpper = "AECC_FEATURE_LINE") Then
                            Using PolCrv As Curve = CType(CrvObj, Curve)
                                Using HorPli As Polyline = New Polyline(SegVal.Count)
                                    For J As Integer = 0 To (SegVal.Count - 1)
                                        HorPli.AddVertexAt(J, SupExtPoint3d.To2D(SegVal(J).Point), SegVal(J).Bulge, 0.0, 0.0)
                                    Next J

                                    Dim VerDat As List(Of Point2d) = New List(Of Point2d)
                                    For K As Double = HorPli.StartParam To HorPli.EndParam
                                        Dim HorPnt As Point3d = HorPli.GetPointAtParameter(K)
                                        Dim VerPnt As Point3d = PolCrv.GetPointAtParameter(K)
                                        Dim SegDis As Double = HorPli.GetDistanceAtParameter(K)
                                        VerDat.Add(New Point2d(SegDis, VerPnt.Z))
                                    Next K

                                    SegPnt.Add(HorNam, VerDat)
                                End Using
                            End Using
                        End If

                        ' The counter advances once per processed curve, so names follow selection
                        ' order.
                        AliCnt += 1
                        HorNam = (ResStrPmt.StringResult + "-") & AliCnt.ToString("000")

                        ' Collected for the DELOBJ erase at the end of the command.
                        AliIds.Add(CrvObj.ObjectId)
                    End Using
                Next I
                ' All curves are read and this transaction is committed before any alignment is
                ' created, because CreateFromPoly is called outside it.
                Trn.Commit()
            End Using
        End If

        For Each Lin As KeyValuePair(Of String, List(Of Vertex3d)) In SegDat
            ' Each entry becomes one alignment starting at the entered station. The returned
            ' AliNam and HorOid are kept so the layer can be looked up by name in the next step.
            Dim NewAli As Alignments.AlignInfo = Alignments.CreateFromPoly(Lin.Value, Lin.Key, StaValPmt.Value, Nothing)
            AliInf.Add(New KeyValuePair(Of String, ObjectId)(NewAli.AliNam, NewAli.HorOid))
        Next Lin

        Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            For Each Lin As KeyValuePair(Of String, ObjectId) In AliInf
                ' An entry whose alignment id is not valid is skipped, so only alignments that
                ' exist get a layer.
                If Lin.Value.IsValid Then
                    Using HorObj As Entity = Lin.Value.GetObject(OpenMode.ForWrite)
                        ' HorLay.Item throws when the key is absent, so the returned AliNam has to
                        ' match the name passed to CreateFromPoly.
                        HorObj.LayerId = HorLay.Item(Lin.Key)
                    End Using
                End If
            Next Lin

            ' DELOBJ decides whether the source curves survive: only a value above zero erases all
            ' of them; zero or less keeps them.
            If Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DELOBJ") > 0 Then
                SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, AliIds)
            End If
            Trn.Commit()
        End Using

    End Sub
    ''' <summary>
    ''' Adds one polyline to model space for each selected alignment and reports how many were
    ''' added.
    ''' </summary>
    Public Sub CreatePolys()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim RegKey As String = "AliMakPol"
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Alignments to process ...", True)
        ' An empty selection ends the command before any transaction starts.
        Dim AliIds As List(Of ObjectId) = Alignments.SelectAlignments()
        If AliIds.Count <= 0 Then Exit Sub

        Dim PolCnt As Integer = 0
        Using Tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim BtrObj As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

            For Each Obj As ObjectId In AliIds
                ' GetPolyLine may return Nothing. Such an alignment adds no polyline and is not
                ' counted.
                Dim NewPol As Polyline = Alignments.GetPolyLine(Obj)
                If Not NewPol Is Nothing Then
                    ' SetDatabaseDefaults gives the new polyline the drawing's current layer,
                    ' color and other defaults before it is appended.
                    NewPol.SetDatabaseDefaults()
                    BtrObj.AppendEntity(NewPol)
                    ' Registering the entity with the transaction makes the append part of the
                    ' commit below.
                    Tr.AddNewlyCreatedDBObject(NewPol, True)
                    PolCnt += 1
                End If
            Next Obj

            Tr.Commit()
        End Using

        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & CStr(PolCnt) & ") Polylines added to drawing.", True)
    End Sub
    ''' <summary>
    ''' Builds one alignment per selected polyline or feature line from that curve's own segments,
    ''' using the chosen alignment style and label set, and then erases the curve.
    ''' </summary>
    Public Sub GenCommand()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim LinLfs As List(Of TypedValue) = New List(Of TypedValue)
        LinLfs.Add(New TypedValue(DxfCode.Start, "AECC_FEATURE_LINE,LWPOLYLINE,POLYLINE"))
        Dim LinFlt As SelectionFilter = New SelectionFilter(LinLfs.ToArray)
        Dim LinSel As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(LinFlt)
        If LinSel.Status <> PromptStatus.OK Then Exit Sub

        Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim AliSty As String = ""
            Dim LblSty As String = ""

            Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument
            Dim StySetAli As List(Of String) = New List(Of String)
            ' Style names are collected and sorted, so the numbered list shown by ListSelect is
            ' alphabetical and the chosen number indexes that sorted list.
            For Each Stys As ObjectId In CivDoc.Styles.AlignmentStyles
                Dim StyObj As AlignmentStyle = CType(Stys.GetObject(OpenMode.ForRead), AlignmentStyle)
                StySetAli.Add(StyObj.Name)
            Next Stys
            StySetAli.Sort()

            Dim LblSetAli As List(Of String) = New List(Of String)
            For Each Sets As ObjectId In CivDoc.Styles.LabelSetStyles.AlignmentLabelSetStyles
                Dim SetObj As AlignmentLabelSetStyle = CType(Sets.GetObject(OpenMode.ForWrite), AlignmentLabelSetStyle)
                LblSetAli.Add(SetObj.Name)
            Next Sets
            LblSetAli.Sort()

            Dim ResAliStyl As PromptIntegerResult = SupExtEditor.ListSelect(SupExtEditor.ActEdt, StySetAli, "Alignment Style")
            If ResAliStyl.Status = PromptStatus.OK Then
                ' ListSelect returns a 1-based choice: picking 1 gives StySetAli(0).
                AliSty = StySetAli(ResAliStyl.Value - 1)

                Dim ResLblStyl As PromptIntegerResult = SupExtEditor.ListSelect(SupExtEditor.ActEdt, LblSetAli, "Label Set Style")
                If ResLblStyl.Status = PromptStatus.OK Then
                    LblSty = LblSetAli(ResLblStyl.Value - 1)

                    For Each EntOid As ObjectId In LinSel.Value.GetObjectIds()
                        ' The name is built from the source handle, for example handle 2A3 gives
                        ' "ALI2A3", so each source entity yields a different name.
                        Dim AliNam As String = "ALI" & EntOid.Handle.ToString
                        Dim CrvObj As Entity = CType(EntOid.GetObject(OpenMode.ForWrite), Entity)

                        ' The new alignment goes on the source entity's layer, with the style and
                        ' label set chosen above.
                        Dim AliOid As ObjectId = Autodesk.Civil.DatabaseServices.Alignment.Create(CivDoc, AliNam, "", CrvObj.Layer, AliSty, LblSty)
                        Dim NewAli As Alignment = CType(AliOid.GetObject(OpenMode.ForWrite), Alignment)

                        Dim CrvCrv As Curve = CType(EntOid.GetObject(OpenMode.ForRead), Curve)
                        Dim AliVer As List(Of Vertex3d) = GenFigures.GetData(CrvCrv)
                        ' Repeating the first vertex gives a closed curve's closing side its own
                        ' segment. A closed square then yields five vertices and four segments.
                        If CrvCrv.Closed Then AliVer.Add(New Vertex3d(AliVer(0).Point))
                        ' MidPoints gives one point per segment, indexed like the segment loop
                        ' below; it supplies the third point that defines each arc.
                        Dim PntLst As List(Of Point3d) = SupExtCurve.MidPoints(CrvCrv)
                        ' Each pair of consecutive vertices forms one segment, and the bulge of
                        ' the first vertex in the pair describes that segment.
                        For I As Integer = 0 To AliVer.Count - 2
                            Dim VerBeg As Vertex3d = AliVer(I + 0)
                            Dim VerEnd As Vertex3d = AliVer(I + 1)
                            ' A zero bulge means a straight side, which becomes a fixed line.
                            If VerBeg.Bulge = 0.0 Then
                                NewAli.Entities.AddFixedLine(VerBeg.Point, VerEnd.Point)
                            Else
                                ' The arc is rebuilt through its start point, its segment midpoint
                                ' and its end point, each passed through SupExtPoint3d.Flattened.
                                ' The three-point arc then gives the radius and, through
                                ' ExtCircularArc.Clockwise, the turn direction that AddFixedCurve
                                ' needs.
                                Using NewArc As CircularArc3d = New CircularArc3d(SupExtPoint3d.Flattened(VerBeg.Point), SupExtPoint3d.Flattened(PntLst(I)), SupExtPoint3d.Flattened(VerEnd.Point))
                                    NewAli.Entities.AddFixedCurve(NewArc.StartPoint, NewArc.EndPoint, NewArc.Radius, ExtCircularArc.Clockwise(NewArc))
                                End Using
                            End If
                        Next I

                        ' The source curve was opened ForWrite above so that it can be erased
                        ' here, after its alignment is built.
                        CrvObj.Erase()
                    Next EntOid
                End If
            End If
            ' The commit also runs when a style choice was cancelled, and in that case nothing has
            ' changed.
            Trn.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Moves the line and arc entities of the selected alignments onto a primary alignment and
    ''' recreates their station-offset, tangent and PI labels there. It then reassigns linked COGO
    ''' points to the primary and erases the alignments that were merged in.
    ''' </summary>
    Public Sub JoinMulti()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Warning: Currently Supports Fixed Curve & Line Segments Only !!!", True)

        Dim PriAli As PromptEntityOptions = New PromptEntityOptions(vbLf & "DS> Primary Alignment: ")
        PriAli.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' AddAllowedClass with exact match set to true accepts only Alignment entities.
        PriAli.AddAllowedClass(GetType(Alignment), True)
        Dim PriVal As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(PriAli)
        If PriVal.Status <> PromptStatus.OK Then Exit Sub

        Dim DatTyp As List(Of TypedValue) = New List(Of TypedValue)
        DatTyp.Add(New TypedValue(DxfCode.Start, "AECC_ALIGNMENT"))
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Alignments to Join ...", True)
        Dim CogPntFlt As SelectionFilter = New SelectionFilter(DatTyp.ToArray)
        Dim AliVal As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(CogPntFlt)
        If AliVal.Status <> PromptStatus.OK Then Exit Sub

        Dim TobMov As List(Of ObjectId) = New List(Of ObjectId)(AliVal.Value.GetObjectIds)
        ' Removing the primary stops it from being copied onto itself and from being erased at the
        ' end.
        If TobMov.Contains(PriVal.ObjectId) Then TobMov.Remove(PriVal.ObjectId)

        Dim SegMvd As Integer = 0
        Dim LabMvd As Integer = 0
        Dim PntMvd As Integer = 0
        Dim SegDic As Dictionary(Of ObjectId, Segment) = New Dictionary(Of ObjectId, Segment)
        Using Tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument

            Dim StaStySet As List(Of ObjectId) = New List(Of ObjectId)
            ' Recreated station-offset labels are created with the first style and first marker in
            ' these collections; each old label's own style and marker are copied onto them
            ' afterwards.
            For Each StyOid As ObjectId In CivDoc.Styles.LabelStyles.AlignmentLabelStyles.StationOffsetLabelStyles
                StaStySet.Add(StyOid)
            Next StyOid

            Dim SmbStySet As List(Of ObjectId) = New List(Of ObjectId)
            For Each StyOid As ObjectId In CivDoc.Styles.MarkerStyles
                SmbStySet.Add(StyOid)
            Next StyOid

            ' Set when a PI label carried the "#" text override. It triggers labelling of the
            ' primary's unlabelled PIs once all alignments are merged.
            Dim ChgVer As Boolean = False
            Dim PriAliOid As ObjectId = PriVal.ObjectId
            Dim PriAliObj As Alignment = CType(PriAliOid.GetObject(OpenMode.ForWrite), Alignment)
            For Each AliOid As ObjectId In TobMov
                Dim MovAliObj As Alignment = CType(AliOid.GetObject(OpenMode.ForWrite), Alignment)
                For Each EntObj As AlignmentEntity In MovAliObj.Entities
                    ' Arcs and lines are appended as fixed entities at their own start and end
                    ' points, and arcs also pass their radius and turn direction. Any other entity
                    ' type is skipped and not counted in SegMvd.
                    If TypeOf (EntObj) Is AlignmentArc Then
                        Dim MovArc As AlignmentArc = CType(EntObj, AlignmentArc)
                        PriAliObj.Entities.AddFixedCurve(SupExtPoint2d.To3D(MovArc.StartPoint), SupExtPoint2d.To3D(MovArc.EndPoint), MovArc.Radius, MovArc.Clockwise)
                        SegMvd += 1
                    ElseIf TypeOf (EntObj) Is AlignmentLine Then
                        Dim MovLin As AlignmentLine = CType(EntObj, AlignmentLine)
                        PriAliObj.Entities.AddFixedLine(SupExtPoint2d.To3D(MovLin.StartPoint), SupExtPoint2d.To3D(MovLin.EndPoint))
                        SegMvd += 1
                    Else
                        Dim CurSupp As Integer = 0
                    End If
                Next EntObj

                ' Updating the primary before its base curve is read lets the vertex list and
                ' FindEntity see the segments just added.
                PriAliObj.Update()

                ' Vertex list of the merged geometry, used to number PI labels by position.
                Dim SegVert As List(Of Point3d) = SupExtCurve.Points(PriAliObj.BaseCurve)
                Dim LabSet As ObjectIdCollection = MovAliObj.GetAlignmentLabelIds
                For Each LabOid As ObjectId In LabSet
                    Dim LabEnt As Entity = LabOid.GetObject(OpenMode.ForRead)
                    If TypeOf (LabEnt) Is StationOffsetLabel Then
                        Dim StaOfs As StationOffsetLabel = CType(LabEnt, StationOffsetLabel)
                        ' A failure while recreating a station-offset label is reported with the
                        ' label's location, and the loop goes on to the next label.
                        Try
                            ' StaStySet(0) and SmbStySet(0) throw when the drawing has no such
                            ' style, and the Try turns that into the same message.
                            Dim NewLab As ObjectId = StationOffsetLabel.Create(PriAliObj.ObjectId, StaStySet(0), SmbStySet(0), SupExtPoint3d.To2D(StaOfs.AnchorInfo.Location))
                            Dim StaObj As StationOffsetLabel = CType(NewLab.GetObject(OpenMode.ForWrite), StationOffsetLabel)
                            ' SetPropertiesFrom copies the general properties first. The location,
                            ' style and marker assigned after it replace whatever the create call
                            ' used.
                            StaObj.SetPropertiesFrom(StaOfs)

                            StaObj.LabelLocation = StaOfs.LabelLocation
                            StaObj.StyleId = StaOfs.StyleId
                            StaObj.AnchorMarkerStyleId = StaOfs.AnchorMarkerStyleId

                            LabMvd += 1
                        Catch Err As System.Exception
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Unable to recreate label at (" & SupExtPoint2d.ToStringXY(StaOfs.Location, "0.00") & ")", True)
                        End Try
                    ElseIf TypeOf (LabEnt) Is AlignmentTangentLabel Then
                        Dim TanLab As AlignmentTangentLabel = CType(LabEnt, AlignmentTangentLabel)
                        ' The old label's anchor point finds the primary segment now under it.
                        ' That segment is cast to AlignmentLine because a tangent label is created
                        ' on a line.
                        Dim SegObj As AlignmentLine = CType(FindEntity(PriAliObj, TanLab.AnchorInfo.Location), AlignmentLine)
                        Dim NewLab As ObjectId = AlignmentTangentLabel.Create(SegObj, TanLab.StyleId)
                        Dim TanObj As AlignmentTangentLabel = CType(NewLab.GetObject(OpenMode.ForWrite), AlignmentTangentLabel)
                        TanObj.SetPropertiesFrom(TanLab)
                        TanObj.StyleId = TanLab.StyleId
                        TanObj.ResetLocation()
                        TanObj.Reset()
                        LabMvd += 1
                        Dim SegDat As Segment = New Segment
                        SegDat.BegPnt = TanObj.AnchorInfo.Location
                        SegDat.EndPnt = TanLab.AnchorInfo.Location
                        SegDic.Add(TanObj.ObjectId, SegDat)
                    ElseIf TypeOf (LabEnt) Is AlignmentPILabel Then
                        Dim PiObj As AlignmentPILabel = CType(LabEnt, AlignmentPILabel)
                        ' FindEntity maps the PI anchor to the primary entity at that station.
                        ' Only arc and line entities get a new label; for any other type NewLab
                        ' stays Nothing, and IsValid then skips it.
                        Dim PntObj As AlignmentEntity = FindEntity(PriAliObj, PiObj.AnchorInfo.Location)
                        Dim NewLab As ObjectId = Nothing
                        Select Case PntObj.EntityType
                            Case AlignmentEntityType.Arc
                                Dim ArcObj As AlignmentArc = CType(PntObj, AlignmentArc)
                                NewLab = AlignmentPILabel.Create(ArcObj, PiObj.StyleId)
                            Case AlignmentEntityType.Line
                                Dim LinObj As AlignmentLine = CType(PntObj, AlignmentLine)
                                NewLab = AlignmentPILabel.Create(LinObj, PiObj.StyleId)
                        End Select

                        If NewLab.IsValid Then
                            Dim AliObj As AlignmentPILabel = CType(NewLab.GetObject(OpenMode.ForWrite), AlignmentPILabel)
                            ' Only the first text component of the new label is examined.
                            Dim LabSty As ObjectId = AliObj.GetTextComponentIds()(0)
                            Dim CmpObj As LabelStyleTextComponent = CType(LabSty.GetObject(OpenMode.ForWrite), LabelStyleTextComponent)
                            Dim TxtOvr As String = AliObj.GetTextComponentOverride(LabSty)
                            ' A "#" override is replaced with "#" plus the 1-based position of the
                            ' anchor among the primary's vertices: an anchor equal to SegVert(2)
                            ' becomes "#3". IndexOf needs exact point equality, so an anchor that
                            ' differs slightly gets no number but still sets ChgVer.
                            If TxtOvr = "#" Then
                                Dim VerIdx As Integer = SegVert.IndexOf(PiObj.AnchorInfo.Location)
                                If VerIdx > -1 Then
                                    AliObj.SetTextComponentOverride(CmpObj.ObjectId, "#" & CStr(VerIdx + 1))
                                End If
                                ChgVer = True
                            End If
                            LabMvd += 1
                        End If
                    Else
                        Dim CurSupp As Integer = 0
                    End If
                Next LabOid
            Next AliOid
            ' Final update after every alignment is merged, before the primary's vertices are read
            ' again.
            PriAliObj.Update()

            If ChgVer Then

                Dim StrId As ObjectId = ObjectId.Null
                Dim SegVert As List(Of Point3d) = SupExtCurve.Points(PriAliObj.BaseCurve)
                ' Starts from every vertex of the merged primary. The first and last are dropped
                ' because they are end points rather than PIs, which leaves the interior PIs.
                Dim DupVert As List(Of Point3d) = New List(Of Point3d)(SegVert.ToArray)

                ' The last entry is removed before entry 0 so the first removal does not shift the
                ' index of the second. Both removals need at least two vertices.
                DupVert.RemoveAt(SegVert.Count - 1)
                DupVert.RemoveAt(0)

                For Each LabOid As ObjectId In PriAliObj.GetAlignmentLabelIds
                    Dim LabEnt As Object = LabOid.GetObject(OpenMode.ForRead)
                    If TypeOf (LabEnt) Is AlignmentPILabel Then
                        Dim GotLab As AlignmentPILabel = CType(LabEnt, AlignmentPILabel)
                        ' Each existing PI label takes its vertex off the list, and the first PI
                        ' label met supplies the style for any new ones.
                        If DupVert.Contains(GotLab.AnchorInfo.Location) Then DupVert.Remove(GotLab.AnchorInfo.Location)
                        If StrId.IsNull Then StrId = GotLab.StyleId
                    End If
                Next LabOid

                ' Every interior vertex still without a PI label gets one, numbered in the same
                ' way as the moved labels.
                If DupVert.Count > 0 Then
                    For Each StaPnt As Point3d In DupVert
                        Dim PntObj As AlignmentEntity = FindEntity(PriAliObj, StaPnt)
                        Dim NewLab As ObjectId = Nothing
                        Select Case PntObj.EntityType
                            Case AlignmentEntityType.Arc
                                Dim ArcObj As AlignmentArc = CType(PntObj, AlignmentArc)
                                NewLab = AlignmentPILabel.Create(ArcObj, StrId)
                            Case AlignmentEntityType.Line
                                Dim LinObj As AlignmentLine = CType(PntObj, AlignmentLine)
                                NewLab = AlignmentPILabel.Create(LinObj, StrId)
                        End Select

                        If NewLab.IsValid Then
                            Dim LabObj As AlignmentPILabel = CType(NewLab.GetObject(OpenMode.ForWrite), AlignmentPILabel)
                            Dim LabSty As ObjectId = LabObj.GetTextComponentIds()(0)
                            Dim CmpObj As LabelStyleTextComponent = CType(LabSty.GetObject(OpenMode.ForWrite), LabelStyleTextComponent)
                            Dim TxtOvr As String = LabObj.GetTextComponentOverride(LabSty)
                            If TxtOvr = "#" Then
                                Dim VerIdx As Integer = SegVert.IndexOf(StaPnt)
                                If VerIdx > -1 Then
                                    LabObj.SetTextComponentOverride(CmpObj.ObjectId, "#" & CStr(VerIdx + 1))
                                End If
                            End If
                            LabMvd += 1
                        End If
                    Next StaPnt
                End If
            End If

            ' Only when the DSCT_UPDATE application is registered can a point carry the link
            ' written by PointStaOfs.
            If SupExtDatabase.HasAppId(SupExtDatabase.ActDbs, "DSCT_UPDATE") Then
                ' FltArg(1) declares two elements, 0 and 1: the object type and the xdata
                ' application.
                Dim FltArg(1) As TypedValue
                Dim ObjVal As List(Of ObjectId) = New List(Of ObjectId)
                FltArg.SetValue(New TypedValue(DxfCode.Start, "AECC_COGO_POINT"), 0)
                FltArg.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSCT_UPDATE"), 1)
                Dim FltXda As SelectionFilter = New SelectionFilter(FltArg)
                ' SelectAll searches the whole drawing, not just picked objects.
                Dim ResSet As PromptSelectionResult = SupExtEditor.ActEdt.SelectAll(FltXda)
                If ResSet.Status = PromptStatus.OK Then
                    For Each Obj As ObjectId In ResSet.Value.GetObjectIds()
                        Dim PntObj As Entity = CType(Obj.GetObject(OpenMode.ForWrite), Entity)
                        ' In this xdata, element 0 is the application name, element 1 the "SO1"
                        ' header and element 2 the stored alignment reference.
                        Dim ExdObj As Array = PntObj.GetXDataForApplication("DSCT_UPDATE").AsArray
                        Dim ExdHdr As String = CStr(CType(ExdObj(1), TypedValue).Value)
                        If ExdHdr = "SO1" Then
                            Dim ObjMix As String = CStr(CType(ExdObj(2), TypedValue).Value)
                            ' ObjMix2Oid turns the stored value back into an ObjectId so it can be
                            ' compared with the alignments being merged.
                            Dim ObjKey As ObjectId = SupExtObjectId.ObjMix2Oid(ObjMix)
                            If TobMov.Contains(ObjKey) Then
                                ObjVal.Add(Obj)
                            End If
                        End If
                    Next Obj

                    If ObjVal.Count > 0 Then
                        ' One buffer serves every matching point and names the primary's handle,
                        ' so all of those points now refer to the primary.
                        Using ResBuf As ResultBuffer = New ResultBuffer()
                            ResBuf.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSCT_UPDATE"))
                            ResBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "SO1"))
                            ResBuf.Add(New TypedValue(DxfCode.ExtendedDataHandle, PriVal.ObjectId.Handle))
                            For Each Oid As ObjectId In ObjVal
                                Dim EntObj As Entity = CType(Oid.GetObject(OpenMode.ForWrite), Entity)
                                ' Assigning XData replaces this application's data on the point,
                                ' so the old alignment reference is gone.
                                EntObj.XData = ResBuf
                                PntMvd += 1
                            Next Oid
                        End Using

                        ' The reassigned points are passed to AppCommand.ObjectUpdate inside the
                        ' same transaction.
                        AppCommand.ObjectUpdate(ObjVal)
                    End If
                End If
            End If

            ' The merged alignments are erased only after their segments, labels and points have
            ' been taken over.
            SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, TobMov)
            Tr.Commit()
        End Using
        SupExtEditor.EchoString(SupExtEditor.ActEdt, $"DS> {SegMvd} Segments, {LabMvd} Labels, {PntMvd} Points Moved To Primary !!!", True)
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "", True)
    End Sub
    ''' <summary>
    ''' Moves the text of the selected station-offset labels. One method places it at a fixed offset
    ''' from the alignment at each label's station; the other places it where the label's offset
    ''' line crosses a picked segment.
    ''' </summary>
    Public Sub LabelMove()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim RegKey As String = "AliLabMov"

        Dim AliSet As Alignments.AlignInfo = Alignments.SelectAlignment()
        If Not AliSet.HorOid.IsValid Then Exit Sub

        Dim LabLfs As List(Of TypedValue) = New List(Of TypedValue)
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Labels to Move ...", True)
        LabLfs.Add(New TypedValue(DxfCode.Start, "AECC_STATION_OFFSET_LABEL"))
        Dim LabFlt As SelectionFilter = New SelectionFilter(LabLfs.ToArray)
        Dim LabSel As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(LabFlt)
        If LabSel.Status <> PromptStatus.OK Then Exit Sub

        Dim PriKey As PromptKeywordOptions = New PromptKeywordOptions(vbLf & "DS> Process Method: ")
        PriKey.Keywords.Add("Offset")
        PriKey.Keywords.Add("Segment")
        PriKey.AllowNone = True
        ' The last method used becomes the default, and with AllowNone an Enter returns it.
        PriKey.Keywords.Default = CStr(DotNetSupp.GenRegistry.RegGetValue("C3DTools", RegKey, "PriOpt", "Offset"))
        Dim PriVal As PromptResult = SupExtEditor.ActEdt.GetKeywords(PriKey)
        If (PriVal.Status <> PromptStatus.OK) And (PriVal.Status <> PromptStatus.Keyword) Then Exit Sub
        ' The method is stored before it runs, so it is remembered even if a later prompt is
        ' cancelled.
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", RegKey, "PriOpt", PriVal.StringResult)

        Select Case PriVal.StringResult
            Case "Offset"
                Dim OfsVal As PromptDoubleOptions = New PromptDoubleOptions(vbNewLine & "DS> Offset:") With {.DefaultValue = CDbl(DotNetSupp.GenRegistry.RegGetValue("C3DTools", RegKey, "OfsVal", 100.0))}
                Dim OfsPmt As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(OfsVal)
                If OfsPmt.Status = PromptStatus.OK Then
                    DotNetSupp.GenRegistry.RegPutValue("C3DTools", RegKey, "OfsVal", OfsPmt.Value)
                    Using Tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        For Each EntOid As ObjectId In LabSel.Value.GetObjectIds()
                            Dim LabObj As StationOffsetLabel = CType(EntOid.GetObject(OpenMode.ForWrite), StationOffsetLabel)
                            ' The anchor does not move; only its station is used.
                            Dim LabPnt As Point3d = LabObj.AnchorInfo.Location
                            Dim LabSta As Double
                            Dim LabOff As Double
                            ' StationOffset takes northing (Y) before easting (X). A label whose
                            ' anchor has no station on the alignment is left as it is.
                            If Alignments.StationOffset(AliSet.HorOid, LabPnt.Y, LabPnt.X, LabSta, LabOff) Then
                                Dim PntNor As Double
                                Dim PntEst As Double
                                ' PointLocation returns northing and then easting, hence the
                                ' swapped order in the new point. Station 120 with offset 100 puts
                                ' the text 100 units from the alignment at station 120.
                                If Alignments.PointLocation(AliSet.HorOid, LabSta, OfsPmt.Value, PntNor, PntEst) Then
                                    LabObj.ResetLocation()
                                    LabObj.LabelLocation = New Point3d(PntEst, PntNor, 0.0)
                                End If
                            End If
                        Next EntOid
                        Tr.Commit()
                    End Using
                End If
            Case "Segment"
                Dim PntEnt As PromptEntityOptions = New PromptEntityOptions(vbLf & "DS> Select Segment: ")
                PntEnt.SetRejectMessage(vbLf & "DS> Selection Error !")
                Dim EntVal As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(PntEnt)
                If EntVal.Status <> PromptStatus.OK Then Exit Sub

                ' Snaps from the picked point: first to the nearest point on the entity, then to
                ' the endpoint and the midpoint found from it. This gives one end and the middle
                ' of the picked segment.
                Dim SegVrt As Point3d = SupExtEditor.ActEdt.Snap("_NEA", EntVal.PickedPoint)
                Dim SegSta As Point3d = SupExtEditor.ActEdt.Snap("_END", SegVrt)
                Dim SegEnd As Point3d = SupExtEditor.ActEdt.Snap("_MID", SegVrt)
                ' Snap results are in UCS, and only the two points used in the math are converted
                ' to WCS.
                SegSta = SupExtEditor.ConvertUCS2WCS(SupExtEditor.ActEdt, SegSta)
                SegEnd = SupExtEditor.ConvertUCS2WCS(SupExtEditor.ActEdt, SegEnd)
                ' Going from the endpoint toward the midpoint for twice their distance reaches the
                ' segment's far end: an end at (0,0) with a midpoint at (5,0) gives (10,0).
                Dim SegAzi As Point3d = SupExtMath.PntPolar(SegSta, SupExtMath.Azimuth(SegSta, SegEnd), SupExtMath.Distance(SegSta, SegEnd, False) * 2.0, Double.MinValue)

                Using Tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    For Each EntOid As ObjectId In LabSel.Value.GetObjectIds()
                        Dim LabObj As StationOffsetLabel = CType(EntOid.GetObject(OpenMode.ForWrite), StationOffsetLabel)
                        Dim LabSta As Double
                        Dim LabOff As Double
                        ' In this method the label's Location, not its anchor, gives the station.
                        If Alignments.StationOffset(AliSet.HorOid, LabObj.Location.Y, LabObj.Location.X, LabSta, LabOff) Then
                            Dim PntBeg As Double
                            Dim PntEst As Double
                            ' Offsets 0 and 1 at the same station give two points on the offset
                            ' line through the alignment at that station.
                            If Alignments.PointLocation(AliSet.HorOid, LabSta, 0.0, PntBeg, PntEst) Then
                                Dim BegPnt As Point3d = New Point3d(PntEst, PntBeg, 0.0)
                                If Alignments.PointLocation(AliSet.HorOid, LabSta, 1.0, PntBeg, PntEst) Then
                                    Dim EndPnt As Point3d = New Point3d(PntEst, PntBeg, 0.0)
                                    Dim LinInt As Point3d = Nothing
                                    ' The label moves to where the offset line crosses the
                                    ' segment's line. Only a positive return from PntIntDirDir
                                    ' moves it.
                                    If SupExtMath.PntIntDirDir(SegAzi, SegSta, BegPnt, EndPnt, LinInt) > 0 Then
                                        LabObj.ResetLocation()
                                        LabObj.LabelLocation = LinInt
                                    End If
                                End If
                            End If
                        End If
                    Next EntOid
                    Tr.Commit()
                End Using
        End Select
    End Sub
    ''' <summary>
    ''' Collects points from a pick, selected objects, COGO points, a series of random picks or the
    ''' alignment's own vertices. It then labels each point with a station-offset label on the
    ''' chosen alignment in Block or Leader mode, and repeats until Enter or Esc.
    ''' </summary>
    Public Sub LabelStaOfs()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim AliSet As Alignments.AlignInfo = Alignments.SelectAlignment()
        If Not AliSet.HorOid.IsValid Then Exit Sub
        ' The mode persists across runs, and "Block" is the default the first time.
        Dim PrcMod As String = CStr(DotNetSupp.GenRegistry.RegGetValue("C3DTools", "AliStaOfs", "PrcMod", "Block"))

        Dim EndFlg As Boolean = False
        While EndFlg = False
            Dim EndPnt As Point3d? = Nothing
            Dim PntVal As List(Of Point3d) = New List(Of Point3d)
            Dim LabPnt As PromptPointOptions = New PromptPointOptions(vbNewLine & "DS> {" & PrcMod & " Mode} Pick Point or:")
            ' Only the other mode is offered as a keyword, so choosing it switches modes.
            If PrcMod = "Block" Then LabPnt.Keywords.Add("Leader")
            If PrcMod = "Leader" Then LabPnt.Keywords.Add("Block")
            LabPnt.Keywords.Add("Objects")
            LabPnt.Keywords.Add("Points")
            LabPnt.Keywords.Add("Random")
            LabPnt.Keywords.Add("Vertices")
            LabPnt.AllowNone = True
            Dim StaPnt As PromptPointResult = SupExtEditor.ActEdt.GetPoint(LabPnt)
            If StaPnt.Status = PromptStatus.OK Then
                PntVal.Add(StaPnt.Value)
                ' A second point is asked for only after a single pick in Leader mode. EndPnt
                ' stays empty for every other way of collecting points, and also when that second
                ' prompt is cancelled.
                If PrcMod = "Leader" Then
                    Dim EndPmt As PromptPointOptions = New PromptPointOptions(vbNewLine & "DS> Leader Second Point:") With {.UseBasePoint = True, .BasePoint = StaPnt.Value}
                    Dim EndVal As PromptPointResult = SupExtEditor.ActEdt.GetPoint(EndPmt)
                    If EndVal.Status = PromptStatus.OK Then
                        EndPnt = EndVal.Value
                    End If
                End If
            ElseIf StaPnt.Status = PromptStatus.Keyword Then
                Select Case StaPnt.StringResult
                    Case "Objects"
                        Dim ObjVal As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection
                        If ObjVal.Status = PromptStatus.OK Then
                            Using Tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                For Each Obj As ObjectId In ObjVal.Value.GetObjectIds()
                                    Dim PntObj As Entity = CType(Obj.GetObject(OpenMode.ForRead), Entity)
                                    ' SupExtEntity.Points supplies the points of each selected
                                    ' entity, and every one of them is labelled.
                                    PntVal.AddRange(SupExtEntity.Points(PntObj, 0.0).ToArray)
                                Next Obj
                            End Using
                        End If
                    Case "Points"
                        Using Tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Points ...", True)
                            Dim SelPnt As List(Of SurveyPoint) = Points.SelectPoints("")
                            If SelPnt.Count > 0 Then
                                For Each PntObj As SurveyPoint In SelPnt
                                    PntVal.Add(PntObj.Location)
                                Next PntObj
                            End If
                            Tr.Commit()
                        End Using
                    Case "Random"
                        Dim ClsPmt As Boolean = False
                        While ClsPmt = False
                            Dim RndPnt As PromptPointOptions = New PromptPointOptions(vbNewLine & "DS> Pick Point:") With {.AllowNone = True}
                            Dim StaVal As PromptPointResult = SupExtEditor.ActEdt.GetPoint(RndPnt)
                            If StaVal.Status = PromptStatus.OK Then
                                ' A point already picked is ignored, so one location is not
                                ' labelled twice. A dot marks each accepted pick, and any result
                                ' other than a point ends the random picking.
                                If PntVal.Contains(StaVal.Value) = False Then
                                    SupExtEditor.DrawDot(SupExtEditor.ActEdt, StaVal.Value, 4)
                                    PntVal.Add(StaVal.Value)
                                End If
                            Else
                                ClsPmt = True
                            End If
                        End While
                    Case "Vertices"
                        Using Tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            Dim HorObj As Entity = AliSet.HorOid.GetObject(OpenMode.ForRead)
                            PntVal.AddRange(SupExtEntity.Points(HorObj, 0.0).ToArray)
                        End Using
                    ' The only keywords left here are the mode names. The new mode is saved, and
                    ' no points are collected this round.
                    Case Else
                        PrcMod = StaPnt.StringResult
                        DotNetSupp.GenRegistry.RegPutValue("C3DTools", "AliStaOfs", "PrcMod", PrcMod)
                End Select
            ElseIf StaPnt.Status = PromptStatus.Cancel Then
                EndFlg = True
            ElseIf StaPnt.Status = PromptStatus.None Then
                EndFlg = True
            End If

            ' A round with no points, such as a cancel, an Enter or a mode switch, skips the style
            ' prompts entirely.
            If PntVal.Count > 0 Then
                ' Clears the temporary dots left by random picking.
                SupExtEditor.DrawClear(SupExtEditor.ActEdt)
                Using Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument

                    Dim LabSty As List(Of String) = New List(Of String)
                    Dim DicSty As Dictionary(Of String, ObjectId) = New Dictionary(Of String, ObjectId)
                    ' These dictionaries map the names shown in the sorted lists back to style ids
                    ' once the user picks.
                    For Each Styles As ObjectId In CivDoc.Styles.LabelStyles.AlignmentLabelStyles.StationOffsetLabelStyles
                        Dim StyObj As LabelStyle = CType(Styles.GetObject(OpenMode.ForRead), LabelStyle)
                        DicSty.Add(StyObj.Name, Styles)
                        LabSty.Add(StyObj.Name)
                    Next Styles
                    LabSty.Sort()

                    Dim PntSty As List(Of String) = New List(Of String)
                    Dim DicPnt As Dictionary(Of String, ObjectId) = New Dictionary(Of String, ObjectId)
                    For Each Styles As ObjectId In CivDoc.Styles.MarkerStyles
                        Dim StyObj As MarkerStyle = CType(Styles.GetObject(OpenMode.ForRead), MarkerStyle)
                        DicPnt.Add(StyObj.Name, Styles)
                        PntSty.Add(StyObj.Name)
                    Next Styles
                    PntSty.Sort()

                    ' Styles are asked for again on every round. Cancelling either list labels
                    ' nothing in that round.
                    Dim LabSel As PromptIntegerResult = SupExtEditor.ListSelect(SupExtEditor.ActEdt, LabSty, "Label Style")
                    If LabSel.Status = PromptStatus.OK Then
                        Dim PntSel As PromptIntegerResult = SupExtEditor.ListSelect(SupExtEditor.ActEdt, PntSty, "Marker Style")
                        If PntSel.Status = PromptStatus.OK Then
                            ' Both choices are 1-based, so choice 1 selects the first name in
                            ' sorted order.
                            Dim LabStl As ObjectId = DicSty(LabSty(LabSel.Value - 1))
                            Dim PntStl As ObjectId = DicPnt(PntSty(PntSel.Value - 1))
                            For Each PntPos As Point3d In PntVal
                                Dim LabSta As Double
                                Dim LabOff As Double
                                ' A point that gets no station on the alignment is not labelled.
                                If Alignments.StationOffset(AliSet.HorOid, PntPos.Y, PntPos.X, LabSta, LabOff) Then
                                    Dim LabNew As ObjectId = StationOffsetLabel.Create(AliSet.HorOid, LabStl, PntStl, SupExtPoint3d.To2D(PntPos))
                                    If PrcMod = "Leader" Then
                                        Dim LabObj As StationOffsetLabel = CType(LabNew.GetObject(OpenMode.ForWrite), StationOffsetLabel)
                                        ' In Leader mode the text goes to the picked second point.
                                        ' Without one it is moved away from the point by the
                                        ' label's own height, along direction 45.0.
                                        If EndPnt.HasValue Then
                                            LabObj.LabelLocation = EndPnt.Value
                                        Else
                                            LabObj.LabelLocation = SupExtMath.PntPolar(PntPos, 45.0, SupExtExtents3d.Height(LabObj.GeometricExtents), Double.MinValue)
                                        End If
                                    End If
                                End If
                            Next PntPos
                        End If
                    End If

                    Trn.Commit()
                End Using
            End If
        End While
    End Sub
    ''' <summary>
    ''' Repeatedly takes two points and reports each one's northing, easting, station and offset
    ''' along with the station difference. It also draws their projections on the alignment, and it
    ''' stops when either pick is not made.
    ''' </summary>
    Public Sub PointInverse()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim MrkCln As Boolean = False
        ' One transaction spans the whole interactive loop; an early Exit Sub disposes it without
        ' committing.
        Using Tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim AliSet As Alignments.AlignInfo = Alignments.SelectAlignment()
            If Not AliSet.HorOid.IsValid Then Exit Sub

            Dim StpClc As Boolean = False
            While StpClc = False
                Dim FstPnt As Points.PickPoint = Points.SelectPoint("DS> First Point:", Nothing)
                If FstPnt.ValPik Then
                    Dim SndPnt As Points.PickPoint = Points.SelectPoint("DS> Second Point:", Nothing)
                    If SndPnt.ValPik Then
                        Dim FstSta As Double = Nothing
                        Dim FstOff As Double = Nothing
                        If Alignments.StationOffset(AliSet.HorOid, FstPnt.PntLoc.Y, FstPnt.PntLoc.X, FstSta, FstOff) Then
                            Dim SndSta As Double = Nothing
                            Dim SndOff As Double = Nothing
                            If Alignments.StationOffset(AliSet.HorOid, SndPnt.PntLoc.Y, SndPnt.PntLoc.X, SndSta, SndOff) Then
                                Dim NorOne As Double = Nothing
                                Dim EstOne As Double = Nothing
                                ' PointLocation at offset 0 gives the point on the alignment at
                                ' that station. Its fourth and fifth outputs are named in swapped
                                ' order here, and Point3d(NorOne, EstOne) swaps them back, so X
                                ' and Y come out as in the other commands.
                                If Alignments.PointLocation(AliSet.HorOid, FstSta, 0.0, EstOne, NorOne) Then
                                    Dim NorTwo As Double = Nothing
                                    Dim EstTwo As Double = Nothing
                                    If Alignments.PointLocation(AliSet.HorOid, SndSta, 0.0, EstTwo, NorTwo) Then
                                        Dim PntOne As Point3d = New Point3d(NorOne, EstOne, 0.0)
                                        Dim PntTwo As Point3d = New Point3d(NorTwo, EstTwo, 0.0)
                                        ' Temporary graphics: a dot at each projection and a line
                                        ' between the two.
                                        SupExtEditor.DrawDot(SupExtEditor.ActEdt, PntOne, 8)
                                        SupExtEditor.DrawDot(SupExtEditor.ActEdt, PntTwo, 8)
                                        SupExtEditor.DrawLine(SupExtEditor.ActEdt, PntOne, PntTwo, 4)
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, $"{FstPnt.PntNam}  N:{FstPnt.PntLoc.Y:F4}  E:{FstPnt.PntLoc.X:F4}  S:{FstSta:F4}  O:{FstOff:F4}", True)
                                        ' Second minus first: stations 100 and 250 print 150.0000,
                                        ' and a second point earlier on the alignment gives a
                                        ' negative value.
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, $"     Station Difference: {SndSta - FstSta:F4}", True)
                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, $"{SndPnt.PntNam}  N:{SndPnt.PntLoc.Y:F4}  E:{SndPnt.PntLoc.X:F4}  S:{SndSta:F4}  O:{SndOff:F4}", True)
                                    End If
                                End If
                            End If
                        End If
                        ' Set once any pair is picked, even when a station lookup fails, so the
                        ' drawing is cleared at the end.
                        MrkCln = True
                    Else
                        StpClc = True
                    End If
                Else
                    StpClc = True
                End If
            End While
            Tr.Commit()
        End Using

        ' Clearing happens only after the loop, so each pair's graphics stay visible while further
        ' pairs are picked.
        If MrkCln Then
            SupExtEditor.DrawClear(SupExtEditor.ActEdt)
        End If
    End Sub
    ''' <summary>
    ''' Links selected COGO points to an alignment. It makes sure the requested station and offset
    ''' user-defined properties exist in the C3DTools.Alignment classification and blanks them on
    ''' each point. It then tags the points with DSCT_UPDATE xdata naming the alignment and passes
    ''' them to AppCommand.ObjectUpdate.
    ''' </summary>
    Public Sub PointStaOfs()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim RegKey As String = "AliPntUdp"

        Dim AliEnt As PromptEntityOptions = New PromptEntityOptions(vbLf & "DS> Select Alignment: ")
        AliEnt.SetRejectMessage(vbLf & "DS> Selection Error !")
        AliEnt.AddAllowedClass(GetType(Alignment), True)
        Dim EntVal As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(AliEnt)
        If EntVal.Status <> PromptStatus.OK Then Exit Sub

        Dim AddStr As PromptKeywordOptions = New PromptKeywordOptions(vbLf & "DS> Add UDP Strings")
        AddStr.Keywords.Add("Yes")
        AddStr.Keywords.Add("No")
        AddStr.AllowNone = True
        ' Strings default to Yes and doubles to No the first time; later runs default to the last
        ' answers given.
        AddStr.Keywords.Default = CStr(DotNetSupp.GenRegistry.RegGetValue("C3DTools", RegKey, "AddStr", "Yes"))
        Dim StrVal As PromptResult = SupExtEditor.ActEdt.GetKeywords(AddStr)
        If (StrVal.Status <> PromptStatus.OK) And (StrVal.Status <> PromptStatus.Keyword) Then Exit Sub

        Dim AddDbl As PromptKeywordOptions = New PromptKeywordOptions(vbLf & "DS> Add UDP Doubles")
        AddDbl.Keywords.Add("Yes")
        AddDbl.Keywords.Add("No")
        AddDbl.AllowNone = True
        AddDbl.Keywords.Default = CStr(DotNetSupp.GenRegistry.RegGetValue("C3DTools", RegKey, "AddDbl", "No"))
        Dim DblVal As PromptResult = SupExtEditor.ActEdt.GetKeywords(AddDbl)
        If (DblVal.Status <> PromptStatus.OK) And (DblVal.Status <> PromptStatus.Keyword) Then Exit Sub

        ' When both answers are No nothing in the drawing changes, but the answers are still saved
        ' at the end.
        If (StrVal.StringResult = "No") AndAlso (DblVal.StringResult = "No") Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Strings nor Doubles, nothing to do!", True)
        Else
            Dim AliId As ObjectId = EntVal.ObjectId
            Using Tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim AliObj As Alignment = CType(AliId.GetObject(OpenMode.ForRead), Alignment)
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select AeccCogo Points ...", True)
                Dim CogPnt As List(Of SurveyPoint) = Points.SelectPoints("")
                If CogPnt.Count > 0 Then
                    Dim UdpCls As String = "C3DTools.Alignment"
                    Dim UdpVal As UDPClassification = Nothing
                    ' The classification is created on first use and looked up by name after that.
                    Dim UdpCol As UDPClassificationCollection = UDPClassificationCollection.GetPointUDPClassifications(SupExtDatabase.ActDbs)
                    If Not UdpCol.Contains(UdpCls) Then UdpCol.Add(UdpCls)
                    UdpVal = UdpCol.Item(UdpCls)
                    Dim UdpStaStr As UDPString = Nothing
                    Dim UdpOfsStr As UDPString = Nothing
                    Dim UdpStaDbl As UDPDouble = Nothing
                    Dim UdpOfsDbl As UDPDouble = Nothing
                    ' Existing properties are found by exact name: Station and Offset make up the
                    ' string pair, StaDbl and OfsDbl the double pair.
                    For ChkIdx As Integer = 0 To (UdpVal.UDPs.Count - 1)
                        Dim UdpFld As UDP = UdpVal.UDPs(ChkIdx)
                        If UdpFld.Name = "Station" Then
                            UdpStaStr = CType(UdpFld, UDPString)
                        ElseIf UdpFld.Name = "Offset" Then
                            UdpOfsStr = CType(UdpFld, UDPString)
                        ElseIf UdpFld.Name = "StaDbl" Then
                            UdpStaDbl = CType(UdpFld, UDPDouble)
                        ElseIf UdpFld.Name = "OfsDbl" Then
                            UdpOfsDbl = CType(UdpFld, UDPDouble)
                        End If
                    Next ChkIdx

                    If StrVal.StringResult = "Yes" Then
                        ' A property is created only when it was requested and is missing, so
                        ' reruns reuse the same fields.
                        If UdpStaStr Is Nothing Then
                            Using StrFld As AttributeTypeInfoString = New AttributeTypeInfoString("Station")
                                StrFld.Description = ""
                                StrFld.DefaultValue = String.Empty
                                StrFld.UseDefaultValue = True
                                UdpStaStr = UdpVal.CreateUDP(StrFld)
                            End Using
                        End If
                        If UdpOfsStr Is Nothing Then
                            Using StrFld As AttributeTypeInfoString = New AttributeTypeInfoString("Offset")
                                StrFld.Description = ""
                                StrFld.DefaultValue = String.Empty
                                StrFld.UseDefaultValue = True
                                UdpOfsStr = UdpVal.CreateUDP(StrFld)
                            End Using
                        End If
                    End If

                    If DblVal.StringResult = "Yes" Then
                        If UdpStaDbl Is Nothing Then
                            Using FldDbl As AttributeTypeInfoDouble = New AttributeTypeInfoDouble("StaDbl")
                                FldDbl.Description = ""
                                FldDbl.DefaultValue = 0.0
                                FldDbl.UseDefaultValue = True
                                UdpStaDbl = UdpVal.CreateUDP(FldDbl)
                            End Using
                        End If
                        If UdpOfsDbl Is Nothing Then
                            Using FldDbl As AttributeTypeInfoDouble = New AttributeTypeInfoDouble("OfsDbl")
                                FldDbl.Description = ""
                                FldDbl.DefaultValue = 0.0
                                FldDbl.UseDefaultValue = True
                                UdpOfsDbl = UdpVal.CreateUDP(FldDbl)
                            End Using
                        End If
                    End If

                    Dim Cogods As List(Of ObjectId) = New List(Of ObjectId)
                    For Each PntVer As SurveyPoint In CogPnt
                        Dim PntNew As CogoPoint = CType(PntVer.ObjectId.GetObject(OpenMode.ForWrite), CogoPoint)
                        ' Values are blanked only when both members of a pair exist. A pair
                        ' created in an earlier run is blanked as well, even when this run
                        ' answered No for it.
                        If (UdpStaStr IsNot Nothing) AndAlso (UdpOfsStr IsNot Nothing) Then
                            PntNew.SetUDPValue(UdpStaStr, "")
                            PntNew.SetUDPValue(UdpOfsStr, "")
                        End If
                        If (UdpStaDbl IsNot Nothing) AndAlso (UdpOfsDbl IsNot Nothing) Then
                            PntNew.SetUDPValue(UdpStaDbl, 0.0)
                            PntNew.SetUDPValue(UdpOfsDbl, 0.0)
                        End If
                        Cogods.Add(PntVer.ObjectId)
                    Next PntVer

                    ' The application name has to be registered in the drawing before xdata for it
                    ' can be attached.
                    SupExtDatabase.RegAppAdd(SupExtDatabase.ActDbs, "DSCT_UPDATE")
                    ' The buffer holds the application name, the "SO1" header and the alignment
                    ' handle, which is the layout JoinMulti reads back at elements 1 and 2.
                    Using XdaTyp As ResultBuffer = New ResultBuffer
                        XdaTyp.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSCT_UPDATE"))
                        XdaTyp.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "SO1"))
                        XdaTyp.Add(New TypedValue(DxfCode.ExtendedDataHandle, AliId.Handle))
                        For Each Oid As ObjectId In Cogods
                            Dim PntVer As Entity = CType(Oid.GetObject(OpenMode.ForWrite), Entity)
                            PntVer.XData = XdaTyp
                        Next Oid
                    End Using

                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing (" & CStr(Cogods.Count) & ") Points ...", True)
                    AppCommand.ObjectUpdate(Cogods)
                End If

                Tr.Commit()
            End Using
        End If
        ' The answers are saved after the work and also on the No/No path, but not when a prompt
        ' was cancelled.
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", RegKey, "AddDbl", DblVal.StringResult)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", RegKey, "AddStr", StrVal.StringResult)
    End Sub
    ''' <summary>
    ''' Rotates each selected COGO point to the alignment's direction at that point's station.
    ''' </summary>
    Public Sub RotatePts()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Using Tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Points ...", True)
            Dim SelPnt As List(Of SurveyPoint) = Points.SelectPoints("")
            ' An Exit Sub inside the Using disposes the transaction without committing it.
            If SelPnt.Count <= 0 Then Exit Sub
            Dim AliSet As Alignments.AlignInfo = Alignments.SelectAlignment()
            If Not AliSet.HorOid.IsValid Then Exit Sub

            For Each PntVer As SurveyPoint In SelPnt
                Dim PntSta As Double
                Dim PntOff As Double
                If Alignments.StationOffset(AliSet.HorOid, PntVer.Northing, PntVer.Easting, PntSta, PntOff) Then
                    Dim PntNor As Double
                    Dim PntEst As Double
                    ' Base point on the alignment at the point's station, offset 0.
                    If Alignments.PointLocation(AliSet.HorOid, PntSta, 0.0, PntNor, PntEst) Then
                        Dim PntBas As Point3d = New Point3d(PntEst, PntNor, 0.0)
                        ' A step of 0.001 in station on either side approximates the alignment's
                        ' direction at the point.
                        Dim StaBef As Double = PntSta - 0.001
                        Dim StaAft As Double = PntSta + 0.001
                        ' Normally the direction runs from the base toward the point 0.001 ahead,
                        ' so a point at station 50 looks at station 50.001.
                        If StaAft <= AliSet.EndSta Then
                            If Alignments.PointLocation(AliSet.HorOid, StaAft, 0.0, PntNor, PntEst) Then
                                Dim PntEnd As Point3d = New Point3d(PntEst, PntNor, 0.0)
                                Dim PntAzi As Double = SupExtMath.Azimuth(PntBas, PntEnd)
                                ' Azimuth2Math turns the azimuth into the angle form that
                                ' Points.SetRotation receives.
                                Dim PntMth As Double = DotNetSupp.GenMath.Azimuth2Math(PntAzi)
                                Points.SetRotation(PntVer, PntMth)
                            End If
                        Else
                            ' Past the ahead limit the point 0.001 behind is used, and 180 is
                            ' added so the direction still faces forward. This branch only rotates
                            ' when the station is above 0.002.
                            If StaBef > 0.001 Then
                                If Alignments.PointLocation(AliSet.HorOid, StaBef, 0.0, PntNor, PntEst) Then
                                    Dim PntEnd As Point3d = New Point3d(PntEst, PntNor, 0.0)
                                    Dim PntAzi As Double = SupExtMath.Azimuth(PntBas, PntEnd) + 180.0
                                    Dim PntMth As Double = DotNetSupp.GenMath.Azimuth2Math(PntAzi)
                                    Points.SetRotation(PntVer, PntMth)
                                End If
                            End If
                        End If
                    End If
                End If
            Next PntVer

            Tr.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Moves each selected COGO point onto the alignment at its own station and the entered offset;
    ''' offset 0 places it on the alignment.
    ''' </summary>
    Public Sub SnapPoints()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim AliSet As Alignments.AlignInfo = Alignments.SelectAlignment()
        If Not AliSet.HorOid.IsValid Then Exit Sub

        Dim SelPnt As List(Of SurveyPoint) = Points.SelectPoints("")
        If SelPnt.Count <= 0 Then Exit Sub

        Dim PntOfs As PromptDoubleOptions = New PromptDoubleOptions(vbNewLine & "DS> Offset:") With {.DefaultValue = 0.0}
        Dim OfsVal As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(PntOfs)
        If OfsVal.Status <> PromptStatus.OK Then Exit Sub

        Using Tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim SnpPnt As List(Of SurveyPoint) = New List(Of SurveyPoint)
            For Each PntVal As SurveyPoint In SelPnt
                Dim PntSta As Double
                Dim PntOff As Double
                If Alignments.StationOffset(AliSet.HorOid, PntVal.Northing, PntVal.Easting, PntSta, PntOff) Then
                    Dim PntNor As Double
                    Dim PntEst As Double
                    ' The new coordinates are written onto the SurveyPoint objects and those
                    ' points are passed to Points.Relocate. A point with no station is left out.
                    If Alignments.PointLocation(AliSet.HorOid, PntSta, OfsVal.Value, PntNor, PntEst) Then
                        PntVal.Northing = PntNor
                        PntVal.Easting = PntEst
                        SnpPnt.Add(PntVal)
                    End If
                End If
            Next PntVal

            If SnpPnt.Count > 0 Then
                Points.Relocate(SnpPnt)
            End If

            Tr.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Turns an entered station and offset into coordinates and sends them to the command line as
    ''' easting,northing followed by Enter, answering whatever point prompt is active.
    ''' </summary>
    Public Sub StaOffTrans(NumDim As Int16)
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim AliSet As Alignments.AlignInfo = Alignments.SelectAlignment()
        If Not AliSet.HorOid.IsValid Then Exit Sub

        ' The station prompt defaults to the alignment's begin station.
        Dim StaVal As PromptDoubleOptions = New PromptDoubleOptions(vbNewLine & "DS> Station:") With {.DefaultValue = AliSet.BegSta}
        Dim StaPmt As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(StaVal)
        If StaPmt.Status <> PromptStatus.OK Then Exit Sub

        Dim OfsVal As PromptDoubleOptions = New PromptDoubleOptions(vbNewLine & "DS> Offset:")
        Dim OfsPmt As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(OfsVal)
        If OfsPmt.Status <> PromptStatus.OK Then Exit Sub

        Using Tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim LblNorPnt As Double = Nothing
            Dim LblEstPnt As Double = Nothing
            If Alignments.PointLocation(AliSet.HorOid, StaPmt.Value, OfsPmt.Value, LblNorPnt, LblEstPnt) Then
                Dim SndCom As String = ""
                ' Invariant culture keeps a period as the decimal mark so the comma only separates
                ' the coordinates: easting 1000.5 and northing 2000.25 send "1000.5,2000.25".
                SndCom &= LblEstPnt.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & LblNorPnt.ToString(System.Globalization.CultureInfo.InvariantCulture)
                SndCom &= vbCr
                SupExtEditor.SendCommand(SupExtEditor.ActEdt, SndCom, False, True, True)
            End If
            Tr.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Repeatedly zooms to the alignment point at each entered station until Enter or Esc.
    ''' </summary>
    Public Sub ZoomSta()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim AliSet As Alignments.AlignInfo = Alignments.SelectAlignment()
        If Not AliSet.HorOid.IsValid Then Exit Sub

        Dim StpPrc As Boolean = False
        While StpPrc = False
            Dim StaKey As PromptDoubleOptions = New PromptDoubleOptions(vbNewLine & "DS> Station:") With {.AllowNone = True}
            Dim StaPmt As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(StaKey)
            If StaPmt.Status = PromptStatus.OK Then
                ' A station outside the alignment's begin and end stations is refused with the
                ' range shown, and the loop asks again.
                If DotNetSupp.GenDouble.Between(StaPmt.Value, AliSet.BegSta, AliSet.EndSta) Then
                    Dim LblNorPnt As Double = 0.0
                    Dim LblEstPnt As Double = 0.0
                    Using Tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        If Alignments.PointLocation(AliSet.HorOid, StaPmt.Value, 0.0, LblNorPnt, LblEstPnt) Then
                            Dim PntLoc As Point3d = New Point3d(LblEstPnt, LblNorPnt, 0.0)
                            SupExtEditor.ZoomCenter(SupExtEditor.ActEdt, PntLoc, 0.0)
                            ' Marks the zoomed point so the station is visible on screen.
                            SupExtEditor.GrMarker(PntLoc, 1)
                        End If
                        Tr.Commit()
                    End Using
                Else
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Station Outside Range (" & AliSet.BegSta.ToString("0.00") & " > " & AliSet.EndSta.ToString("0.00") & ")", True)
                End If
            Else
                StpPrc = True
            End If
        End While
    End Sub

    ''' <summary>
    ''' Returns the alignment entity under a point by projecting the point onto the alignment and
    ''' looking up the entity at the resulting station.
    ''' </summary>
    Private Function FindEntity(ByVal AliObj As Alignment, ByVal ChkPnt As Point3d) As AlignmentEntity
        Dim LblSta As Double
        Dim LblOff As Double
        ' Passing False means no extension past the alignment ends, so a point beyond an end
        ' projects onto that end.
        Dim PntLoc As Point3d = AliObj.GetClosestPointTo(ChkPnt, False)
        ' The Civil API takes easting and then northing here, the reverse of the
        ' Alignments.StationOffset helper used elsewhere; the offset is not used.
        AliObj.StationOffset(PntLoc.X, PntLoc.Y, LblSta, LblOff)
        Return AliObj.Entities.EntityAtStation(LblSta)
    End Function
#End Region

End Module
