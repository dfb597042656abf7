' Provides Civil 3D alignment commands that convert drawing geometry to alignments and back, build
' alignments from polylines with chosen styles, merge several alignments into one primary, place
' and move station-offset labels, and work COGO points against an alignment's station and offset.
' Each public Sub is a standalone command: it prompts through the active editor, opens a
' transaction on the active database, does its station and offset math through the Alignments,
' Points and SupExt helper modules, and commits. Last answers persist across runs as registry
' values under "C3DTools", keyed by a per-command sub key. COGO points are tied to an alignment by
' "DSCT_UPDATE" xdata holding the tag "SO1" and the alignment handle. PointStaOfs writes that
' link, JoinMulti re-targets it to the primary alignment, and both then pass the points to
' AppCommand.ObjectUpdate. The private FindEntity maps a drawing point to the alignment sub-entity
' at its station, and JoinMulti uses it when recreating labels.
Imports DotNetSupp
Imports System.Drawing
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil

''' <summary>
''' Holds no module-level fields, so every command keeps its state in locals, the registry or
''' drawing xdata, and commands can run in any order.
''' </summary>
Module AliCmdUtils

#Region "CreatePolys"
    ''' <summary>
    ''' Turns selected lines, arcs, polylines and feature lines into alignments. The base name
    ''' defaults to a date-time key and the begin station to its last stored value. Each entity gets
    ''' a sequential name such as "Base-001", and its vertices and layer are collected in one
    ''' read-only transaction. Alignments are created from the vertex lists afterwards, then moved
    ''' onto their source entity's layer, and the sources are erased when DELOBJ asks for it.
    ''' </summary>
    Public Sub ConvertEnts()
        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

        Dim MthNam As String

        ' Registry sub key under "C3DTools" that separates this command's remembered values from
        ' the other commands' values.
        MthNam = "AliCnvEnt"

        Dim prStrOp As New PromptStringOptions(vbCrLf + "DS> Base Name:")
        ' The default base name comes from GenDateTime.DateTimeKey, so pressing Enter accepts a
        ' generated prefix instead of requiring typed text.
        prStrOp.DefaultValue = GenDateTime.DateTimeKey(Nothing)
        Dim prStrRs As PromptResult
        prStrRs = SupExtEditor.ActEdt.GetString(prStrOp)

        If prStrRs.Status <> PromptStatus.OK Then Exit Sub

        Dim prDblOp As New PromptDoubleOptions(vbCrLf + "DS> Begin Station:")
        ' On the first run the registry has no value, and the fallback 0.0 becomes the default
        ' begin station. CDbl converts whatever type the registry returns.
        prDblOp.DefaultValue = CDbl(GenRegistry.RegGetValue("C3DTools", MthNam, "StaVal", 0.0))
        Dim prDblRs As PromptDoubleResult
        prDblRs = SupExtEditor.ActEdt.GetDouble(prDblOp)

        ' Cancelling here exits before the registry is written or anything is selected.
        If prDblRs.Status <> PromptStatus.OK Then Exit Sub

        ' Count starts at 1, so the first name gets the suffix "001". The "000" format pads to
        ' three digits: base "RD" gives "RD-001", "RD-002" and so on, and the 1000th entity gives
        ' "RD-1000".
        Dim Count As Integer = 1
        Dim PntLst As New List(Of ObjectId)
        ' Maps each generated name to the vertex list of its source entity. The loop further down
        ' creates one alignment per entry.
        Dim PolLst As New Dictionary(Of String, List(Of Vertex3d))
        ' Holds, per generated name, a list of (horizontal distance, elevation) pairs. It is
        ' filled only for 3D polylines and feature lines.
        Dim StaLst As New Dictionary(Of String, List(Of Point2d))
        Dim BasNam As String = prStrRs.StringResult + "-" & Count.ToString("000")
        ' Remembers each source entity's layer under its generated name, so the new alignment can
        ' be put on that layer after creation.
        Dim LayDic As New Dictionary(Of String, ObjectId)
        ' Collects the name and ObjectId returned for each created alignment. It drives the
        ' layer-restore pass.
        Dim ColLst As New List(Of KeyValuePair(Of String, ObjectId))

        ' The begin station is saved before the selection prompt, so it is remembered even if the
        ' selection is then cancelled.
        GenRegistry.RegPutValue("C3DTools", MthNam, "StaVal", prDblRs.Value)

        Dim TpdLst As New List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue)
        ' The DXF start code takes a comma-separated list of entity type names. Only these five
        ' types can be picked.
        TpdLst.Add(New TypedValue(CInt(DxfCode.Start), "AECC_FEATURE_LINE,ARC,LINE,LWPOLYLINE,POLYLINE"))
        Dim SSFil As New SelectionFilter(TpdLst.ToArray)
        Dim SSPmt As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SSFil)
        ' If the selection is cancelled or empty, PolLst stays empty. The creation loop and the
        ' layer pass then do nothing, and an empty list is passed to ObjectErase.
        If SSPmt.Status = PromptStatus.OK Then
            Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                For Each POid As ObjectId In SSPmt.Value.GetObjectIds
                    Using PEnt As Autodesk.AutoCAD.DatabaseServices.Entity = POid.GetObject(OpenMode.ForRead)
                        Dim VerLst As List(Of Vertex3d)
                        VerLst = GenFigures.GetData(PEnt)

                        ' Dictionary.Add throws on a duplicate key. The keys stay unique because
                        ' Count is incremented once per entity before the next name is built.
                        PolLst.Add(BasNam, VerLst)
                        LayDic.Add(BasNam, PEnt.LayerId)

                        ' Profile data is taken only from 3D polylines and feature lines, whose
                        ' vertices carry elevations. Lines, arcs and lightweight polylines skip
                        ' this block.
                        If POid.ObjectClass.DxfName.ToUpper = "POLYLINE" Or
                            POid.ObjectClass.DxfName.ToUpper = "AECC_FEATURE_LINE" Then
                            Using PCrv As Curve = PEnt

                                ' Builds a temporary 2D lightweight polyline with the same
                                ' vertices and bulges. Distances measured along it are horizontal
                                ' lengths, while the original curve still supplies the 3D point
                                ' and its Z.
                                Using PPol As New Polyline(VerLst.Count)
                                    For Inx As Integer = 0 To VerLst.Count - 1
                                        Call PPol.AddVertexAt(Inx, SupExtPoint3d.To2D(VerLst(Inx).Point), VerLst(Inx).Bulge, 0.0, 0.0)
                                    Next

                                    Dim StaOfsLst As New List(Of Point2d)
                                    ' Steps the parameter by whole units from start to end, which
                                    ' lands on each vertex of the flattened polyline. Four
                                    ' vertices give parameters 0, 1, 2 and 3, so four pairs. Each
                                    ' pair is the 2D distance at that parameter and the Z of the
                                    ' original curve at the same parameter, which requires the
                                    ' original curve's parameters to match the vertex indices.
                                    For Idx As Double = PPol.StartParam To PPol.EndParam
                                        Dim PtbPar As Point2d = PPol.GetPointAtParameter(Idx)
                                        Dim PtbPnt As Point3d = PCrv.GetPointAtParameter(Idx)
                                        Dim PtbDis As Double = PPol.GetDistanceAtParameter(Idx)
                                        StaOfsLst.Add(New Point2d(PtbDis, PtbPnt.Z))
                                    Next
                                    StaLst.Add(BasNam, StaOfsLst)
                                End Using
                            End Using
                        End If

                        ' The counter advances for every selected entity, including those without
                        ' profile data, so the number suffixes follow selection order.
                        Count += 1
                        BasNam = prStrRs.StringResult + "-" & Count.ToString("000")
                        ' Records the source id so it can be erased once the alignments exist.
                        PntLst.Add(PEnt.ObjectId)
                    End Using
                Next
                ' The transaction only read objects; committing ends it normally.
                Trans.Commit()
            End Using
        End If

        For Each Entry As KeyValuePair(Of String, List(Of Vertex3d)) In PolLst
            ' Creates one alignment per collected vertex list. The generated name is passed as the
            ' alignment name and the stored begin station as its start station.
            Dim Inf As Alignments.AlignInfo = Alignments.CreateFromPoly(Entry.Value, Entry.Key, prDblRs.Value, Nothing)
            ' The name returned in AlignInfo, not the requested key, is what the layer lookup
            ' below uses.
            ColLst.Add(New KeyValuePair(Of String, ObjectId)(Inf.AliNam, Inf.HorOid))
        Next

        '------------- Restore the Entity Layer ---------------------
        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            For Each Entry As KeyValuePair(Of String, ObjectId) In ColLst
                ' Skips entries whose creation returned a null or invalid id.
                If Entry.Value.IsValid Then
                    Using PEnt As Autodesk.AutoCAD.DatabaseServices.Entity = Entry.Value.GetObject(OpenMode.ForWrite)
                        ' Looks up the source layer by the returned alignment name. The indexer
                        ' throws KeyNotFoundException unless that name equals the key that was
                        ' requested at creation.
                        PEnt.LayerId = LayDic(Entry.Key)
                    End Using
                End If
            Next

            ' Follows AutoCAD's DELOBJ convention: a value above zero means source objects are
            ' deleted after use, and 0 keeps them. The sources are erased inside this transaction,
            ' so they are removed only when it commits.
            If Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DELOBJ") > 0 Then
                Call SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, PntLst)
            End If
            Trans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Selects alignments and adds a polyline copy of each one's horizontal geometry to model
    ''' space, as produced by Alignments.GetPolyLine, then reports how many were added.
    ''' </summary>
    Public Sub CreatePolys()
        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

        Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Alignments to process ...", True)
        Dim InpLst As List(Of ObjectId) = Alignments.SelectAlignments()

        ' An empty selection skips the transaction and the report entirely.
        If InpLst.Count > 0 Then
            Dim Count As Integer = 0
            Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                ' The target is always model space, opened for write, whatever space is current.
                Dim curSpaceBTR As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                For Each Alid As ObjectId In InpLst
                    Dim OutPol As Polyline = Alignments.GetPolyLine(Alid)
                    ' Alignments for which no polyline could be produced are skipped and not
                    ' counted.
                    If OutPol IsNot Nothing Then
                        ' Gives the new polyline the database's current layer, color, linetype and
                        ' similar defaults before it is appended.
                        OutPol.SetDatabaseDefaults()
                        curSpaceBTR.AppendEntity(OutPol)
                        ' Registers the new object with the transaction, so it is committed or
                        ' discarded together with the transaction.
                        Trans.AddNewlyCreatedDBObject(OutPol, True)
                        Count += 1
                    End If
                Next
                Trans.Commit()
            End Using
            ' The total counts only polylines that were actually appended.
            Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & CStr(Count) & ") Polylines added to drawing.", True)
        End If
    End Sub

#End Region

#Region "GenCommand"
    ''' <summary>
    ''' Converts selected polylines and feature lines into alignments. The user picks an alignment
    ''' style and a label set style from sorted lists. Each source gets a new alignment named from
    ''' its handle and placed on its layer, with one fixed line or fixed curve per segment, and the
    ''' source is then erased.
    ''' </summary>
    Public Sub GenCommand()
        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

        Dim TyvLst As New List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue)
        TyvLst.Add(New TypedValue(CInt(DxfCode.Start), "AECC_FEATURE_LINE,LWPOLYLINE,POLYLINE"))
        Dim SelFil As New SelectionFilter(TyvLst.ToArray)
        Dim SelPmt As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SelFil)

        If SelPmt.Status = PromptStatus.OK Then
            Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim StyNamAli As String = ""
                Dim StyNamLab As String = ""

                Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument

                Dim AliNamLst As New List(Of String)
                ' Style names are collected and sorted, so the number typed into ListSelect maps
                ' to a position in the sorted list, not in the document's collection.
                For Each AliOid As ObjectId In CivDoc.Styles.AlignmentStyles
                    Dim STyAli As AlignmentStyle = AliOid.GetObject(OpenMode.ForRead)
                    AliNamLst.Add(STyAli.Name)
                Next
                AliNamLst.Sort()
                Dim LabNamLst As New List(Of String)
                For Each LabOid As ObjectId In CivDoc.Styles.LabelSetStyles.AlignmentLabelSetStyles
                    Dim LabSty As AlignmentLabelSetStyle = LabOid.GetObject(OpenMode.ForWrite)
                    LabNamLst.Add(LabSty.Name)
                Next
                LabNamLst.Sort()

                Dim PmtInt As PromptIntegerResult = SupExtEditor.ListSelect(SupExtEditor.ActEdt(), AliNamLst, "Alignment Style")
                If PmtInt.Status = PromptStatus.OK Then
                    ' ListSelect returns a 1-based choice: a value of 1 selects the first sorted
                    ' name, at index 0.
                    StyNamAli = AliNamLst.Item(PmtInt.Value - 1)

                    ' The label set prompt comes only after an alignment style was chosen.
                    ' Cancelling either prompt creates nothing, but the transaction still commits.
                    PmtInt = SupExtEditor.ListSelect(SupExtEditor.ActEdt(), LabNamLst, "Label Set Style")
                    If PmtInt.Status = PromptStatus.OK Then
                        StyNamLab = LabNamLst.Item(PmtInt.Value - 1)

                        For Each PolOid As ObjectId In SelPmt.Value.GetObjectIds
                            ' Handles are unique within a drawing, so the names do not clash
                            ' between sources: handle 2A3 gives "ALI2A3".
                            Dim AliNam As String = "ALI" & PolOid.Handle.ToString
                            Dim LinPol As Autodesk.AutoCAD.DatabaseServices.Entity = PolOid.GetObject(OpenMode.ForWrite)

                            ' Creates the alignment with an empty site name argument, the source's
                            ' layer and the two chosen style names. The new alignment starts with
                            ' no entities.
                            Dim AliId As ObjectId = Alignment.Create(CivDoc, AliNam, "", LinPol.Layer, StyNamAli, StyNamLab)
                            Dim CogAli As Alignment = AliId.GetObject(OpenMode.ForWrite)

                            Dim CrvPol As Curve = PolOid.GetObject(OpenMode.ForRead)
                            ' GetData yields the vertices with their bulges. MidPoints yields one
                            ' point per segment, so Segmen(Idx) belongs to the segment between
                            ' vertex Idx and vertex Idx + 1.
                            Dim VerLst As List(Of Vertex3d) = GenFigures.GetData(CrvPol)
                            Dim Segmen As List(Of Point3d) = SupExtCurve.MidPoints(CrvPol)
                            ' With n vertices there are n - 1 segments, so the loop stops at index
                            ' n - 2 and always reads a vertex pair.
                            For Idx As Integer = 0 To VerLst.Count - 2
                                Dim Ver0 As Vertex3d = VerLst.Item(Idx + 0)
                                Dim Ver1 As Vertex3d = VerLst.Item(Idx + 1)
                                ' A zero bulge means a straight segment. Any other bulge is
                                ' rebuilt as an arc through the start vertex, the segment midpoint
                                ' and the end vertex.
                                If Ver0.Bulge = 0 Then
                                    CogAli.Entities.AddFixedLine(Ver0.Point, Ver1.Point)
                                Else
                                    ' Three points fix a circle, so the arc yields the radius.
                                    ' ExtCircularArc.Clockwise supplies the turning direction that
                                    ' AddFixedCurve needs.
                                    Using Arc As New CircularArc3d(Ver0.Point, Segmen(Idx), Ver1.Point)
                                        CogAli.Entities.AddFixedCurve(Arc.StartPoint, Arc.EndPoint, Arc.Radius, ExtCircularArc.Clockwise(Arc))
                                    End Using
                                End If
                            Next

                            ' The source is erased in the same transaction, so it disappears only
                            ' once the alignment has been built and the transaction commits.
                            LinPol.Erase()
                        Next
                    End If
                End If
                Trans.Commit()
            End Using
        End If
    End Sub
#End Region

#Region "JoinMulti"
    'This joins elements of one alignment with one or more other alignments in order to create one continuous alignment.

    Public Sub JoinMulti()
        ' Appends every line and arc of the selected secondary alignments to the chosen primary.
        ' Their station-offset, tangent and PI labels are recreated on the primary. PI labels
        ' numbered with "#" are renumbered. COGO points linked by "DSCT_UPDATE" xdata are
        ' re-pointed at the primary. Finally the secondaries are erased and the counts are
        ' reported.
        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        ' The copy loop further down handles only AlignmentArc and AlignmentLine. Any other
        ' sub-entity type of a secondary is not carried over.
        Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Warning: Currently Supports Fixed Curve & Line Segments Only !!!", True)

        Dim prEntOp As New PromptEntityOptions(vbLf + "DS> Primary Alignment: ")
        prEntOp.SetRejectMessage(vbLf + "DS> Selection Error !")
        ' Restricts the pick to Alignment objects. The second argument True means exact class
        ' match.
        prEntOp.AddAllowedClass(GetType(Alignment), True)
        Dim prEntRs As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(prEntOp)

        If prEntRs.Status <> PromptStatus.OK Then Exit Sub

        '------------------ Select Alignments To Be Joined To --------------------------
        Dim TypLst As New List(Of TypedValue)
        ' Filters the window selection to alignment entities by DXF name.
        TypLst.Add(New TypedValue(CType(DxfCode.Start, Integer), "AECC_ALIGNMENT"))

        Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Alignments to Join ...", True)
        Dim SelFil As New SelectionFilter(TypLst.ToArray)
        Dim SelPmt As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SelFil)

        If SelPmt.Status <> PromptStatus.OK Then Exit Sub

        Dim AliLst As New List(Of ObjectId)
        AliLst.AddRange(SelPmt.Value.GetObjectIds)

        ' The primary is removed from the list if the user also picked it. Otherwise it would be
        ' copied into itself and then erased with the secondaries.
        If AliLst.Contains(prEntRs.ObjectId) = True Then
            AliLst.Remove(prEntRs.ObjectId)
        End If

        '--------------------- Get Station Offset Label & Marker Styles ------------------
        Dim SegCnt As Integer
        ' Counts labels recreated on the primary, for the summary message.
        Dim LblCnt As Integer
        ' Counts COGO points whose xdata link was moved to the primary.
        Dim PntCnt As Integer
        ' For each new tangent label, records its new anchor location as BegPnt and the old
        ' label's anchor as EndPnt.
        Dim SegDic As New Dictionary(Of ObjectId, Segment)
        ' One transaction spans all merges, label copies, xdata edits and erasures, so nothing is
        ' committed unless the whole sequence finishes.
        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument
            ' Station-offset labels must be created with some style and marker. The first marker
            ' style and the first label style in these lists serve that purpose, and the old
            ' label's real styles are copied over right after creation.
            Dim MrkLst As New System.Collections.Generic.List(Of ObjectId)
            For Each MrkOid As ObjectId In CivDoc.Styles.MarkerStyles
                MrkLst.Add(MrkOid)
            Next
            Dim SOlLst As New System.Collections.Generic.List(Of ObjectId)
            For Each SotLab As ObjectId In CivDoc.Styles.LabelStyles.AlignmentLabelStyles.StationOffsetLabelStyles
                SOlLst.Add(SotLab)
            Next

            ' Set when a copied PI label carries the "#" override. It turns on the renumbering
            ' pass after all merges.
            Dim PntUpd As Boolean = False
            ' The primary is opened for write once, and every secondary's geometry and labels are
            ' added to this one object.
            Dim CogAli1 As Alignment = prEntRs.ObjectId.GetObject(OpenMode.ForWrite)
            For Each AliOid As ObjectId In AliLst
                Dim CogAli2 As Alignment = AliOid.GetObject(OpenMode.ForWrite)

                '------------------- Get Alignment Entity Data & Add ---------------------
                For Each AliEnt As Autodesk.Civil.DatabaseServices.AlignmentEntity In CogAli2.Entities
                    If (TypeOf AliEnt Is AlignmentArc) Then
                        Dim AliArc As AlignmentArc = AliEnt
                        CogAli1.Entities.AddFixedCurve(SupExtPoint2d.To3D(AliArc.StartPoint), SupExtPoint2d.To3D(AliArc.EndPoint), AliArc.Radius, AliArc.Clockwise)
                        ' Counts segments copied.
                        SegCnt += 1
                    ElseIf (TypeOf AliEnt Is AlignmentLine) Then
                        Dim AliLin As AlignmentLine = AliEnt
                        CogAli1.Entities.AddFixedLine(SupExtPoint2d.To3D(AliLin.StartPoint), SupExtPoint2d.To3D(AliLin.EndPoint))
                        SegCnt += 1
                    End If
                Next
                ' Update rebuilds the primary, so BaseCurve includes the segments just added.
                ' VerLst then gives the vertex order that PI numbers refer to.
                CogAli1.Update()
                Dim VerLst As List(Of Point3d) = SupExtCurve.Points(CogAli1.BaseCurve)

                '------------------- Get Alignment Labels & Add ---------------------
                Dim LblLst As ObjectIdCollection = CogAli2.GetAlignmentLabelIds
                ' Only three label kinds are rebuilt on the primary: station-offset, tangent and
                ' PI. Other label types of the secondary are not recreated.
                For Each LblObj As Object In LblLst
                    Dim LblOid As ObjectId = CType(LblObj, ObjectId)
                    Dim LblEnt As Autodesk.AutoCAD.DatabaseServices.Entity = LblOid.GetObject(OpenMode.ForRead)
                    If (TypeOf LblEnt Is StationOffsetLabel) Then
                        Dim SOsOld As StationOffsetLabel = LblEnt
                        Try
                            ' Creates the label on the primary at the old anchor's 2D location
                            ' with the placeholder styles. Properties, label location, style and
                            ' marker are then copied from the old label. If there is no style or
                            ' marker style at all, Item(0) throws inside this Try.
                            Dim SOsNew As StationOffsetLabel = CType(StationOffsetLabel.Create(CogAli1.ObjectId, SOlLst.Item(0), MrkLst.Item(0), SupExtPoint3d.To2D(SOsOld.AnchorInfo.Location)).GetObject(OpenMode.ForWrite), StationOffsetLabel)
                            SOsNew.SetPropertiesFrom(SOsOld)
                            SOsNew.LabelLocation = SOsOld.LabelLocation
                            SOsNew.StyleId = SOsOld.StyleId
                            SOsNew.AnchorMarkerStyleId = SOsOld.AnchorMarkerStyleId
                            LblCnt += 1
                        Catch ex As Exception
                            ' Any failure while recreating one station-offset label is reported
                            ' with its location, and the loop goes on with the next label.
                            Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Unable to recreate label at (" & SupExtPoint2d.ToStringXY(SOsOld.Location, "0.00") & ")", True)
                        End Try

                    ElseIf (TypeOf LblEnt Is AlignmentTangentLabel) Then
                        Dim TanOld As AlignmentTangentLabel = LblEnt
                        ' FindEntity locates the primary's sub-entity at the old label's anchor,
                        ' and the result is cast to AlignmentLine. If a non-line is found there,
                        ' the cast throws and, since nothing catches it, the command ends with the
                        ' transaction uncommitted.
                        Dim TanNew As AlignmentTangentLabel = CType(AlignmentTangentLabel.Create(CType(FindEntity(CogAli1, TanOld.AnchorInfo.Location), AlignmentLine), TanOld.StyleId).GetObject(OpenMode.ForWrite), AlignmentTangentLabel)

                        TanNew.SetPropertiesFrom(TanOld)
                        TanNew.StyleId = TanOld.StyleId
                        ' After copying properties, the label location and label are reset, so the
                        ' label takes its default position on the new tangent.
                        TanNew.ResetLocation()
                        TanNew.Reset()
                        LblCnt += 1

                        Dim Seglin As New Segment
                        Seglin.BegPnt = TanNew.AnchorInfo.Location
                        Seglin.EndPnt = TanOld.AnchorInfo.Location

                        ' Dictionary.Add throws on a duplicate key, but each new label has its own
                        ' ObjectId.
                        SegDic.Add(TanNew.ObjectId, Seglin)
                    ElseIf (TypeOf LblEnt Is AlignmentPILabel) Then
                        Dim PILabOld As AlignmentPILabel = LblEnt

                        ' Finds the primary's sub-entity under the old PI label's anchor. PI
                        ' labels can be created on lines and arcs only.
                        Dim AliEnt As AlignmentEntity = FindEntity(CogAli1, PILabOld.AnchorInfo.Location)
                        Dim PILabId As New ObjectId
                        ' For any other entity type PILabId stays a null id, so the IsValid check
                        ' skips the label.
                        Select Case AliEnt.EntityType
                            Case AlignmentEntityType.Line : PILabId = AlignmentPILabel.Create(CType(AliEnt, AlignmentLine), PILabOld.StyleId)
                            Case AlignmentEntityType.Arc : PILabId = AlignmentPILabel.Create(CType(AliEnt, AlignmentArc), PILabOld.StyleId)
                        End Select

                        If PILabId.IsValid = True Then
                            Dim PILabNew As AlignmentPILabel = PILabId.GetObject(OpenMode.ForWrite)
                            ' Reads the first text component of the new label. When its override
                            ' text is exactly "#", the label is numbered by the anchor's position
                            ' among the primary's vertices.
                            Dim TcId As ObjectId = PILabNew.GetTextComponentIds()(0)
                            Dim TxtStyle As LabelStyleTextComponent = TcId.GetObject(OpenMode.ForWrite)
                            If PILabNew.GetTextComponentOverride(TcId) = "#" Then
                                ' IndexOf needs the anchor to equal a vertex in VerLst. The anchor
                                ' at index 2 yields "#3", because numbering is 1-based. With no
                                ' match the override stays "#".
                                Dim PntIdx As Integer = VerLst.IndexOf(PILabOld.AnchorInfo.Location)
                                If PntIdx > -1 Then
                                    PILabNew.SetTextComponentOverride(TxtStyle.ObjectId, "#" & PntIdx + 1)
                                End If

                                ' Renumbering is requested even when no index was found, so the
                                ' pass after the loop can label any PI still without a label.
                                PntUpd = True
                            End If

                            LblCnt += 1
                        End If

                    End If
                Next
            Next
            ' A final Update so BaseCurve reflects every merged segment before the renumbering
            ' pass reads it.
            CogAli1.Update()

            '----------- Renumbering the Points -------------------------
            If PntUpd = True Then
                Dim LblId As ObjectId = ObjectId.Null

                ' Re-reads the vertices of the fully joined primary. VerLst keeps all vertices for
                ' numbering, while VerCpy becomes the list of interior vertices still without a PI
                ' label.
                Dim VerLst As List(Of Point3d) = SupExtCurve.Points(CogAli1.BaseCurve)
                Dim VerCpy As New List(Of Point3d)(VerLst.ToArray)
                ' The last vertex is removed before the first, so the first removal does not shift
                ' the index of the second. This leaves only interior vertices, the only candidates
                ' for PI labels.
                VerCpy.RemoveAt(VerLst.Count - 1)
                VerCpy.RemoveAt(0)

                Dim LblLst As ObjectIdCollection = CogAli1.GetAlignmentLabelIds
                For Each LblObj As Object In LblLst
                    Dim LblOid As ObjectId = CType(LblObj, ObjectId)
                    Dim LblEnt As Object = LblOid.GetObject(OpenMode.ForRead)
                    If TypeOf LblEnt Is AlignmentPILabel Then
                        Dim PILabOld As AlignmentPILabel = LblEnt
                        ' Every existing PI label removes its anchor from VerCpy. What remains are
                        ' interior vertices without a label.
                        If VerCpy.Contains(PILabOld.AnchorInfo.Location) Then
                            VerCpy.Remove(PILabOld.AnchorInfo.Location)
                        End If
                        ' The style of the first PI label found is reused for every label added
                        ' below.
                        If LblId.IsNull = True Then LblId = PILabOld.StyleId
                    End If
                Next

                ' Each unlabelled interior vertex gets a PI label on its line or arc, numbered the
                ' same way: its position in VerLst plus one, when the override is "#".
                If VerCpy.Count > 0 Then
                    For Each CrdPnt As Point3d In VerCpy
                        Dim AliEnt As AlignmentEntity = FindEntity(CogAli1, CrdPnt)
                        Dim PILac As New ObjectId
                        Select Case AliEnt.EntityType
                            Case AlignmentEntityType.Line : PILac = AlignmentPILabel.Create(CType(AliEnt, AlignmentLine), LblId)
                            Case AlignmentEntityType.Arc : PILac = AlignmentPILabel.Create(CType(AliEnt, AlignmentArc), LblId)
                        End Select

                        If PILac.IsValid = True Then
                            Dim PILab As AlignmentPILabel = PILac.GetObject(OpenMode.ForWrite)
                            Dim TcId As ObjectId = PILab.GetTextComponentIds()(0)
                            Dim TxtStyle As LabelStyleTextComponent = TcId.GetObject(OpenMode.ForWrite)
                            If PILab.GetTextComponentOverride(TcId) = "#" Then
                                Dim PntIdx As Integer = VerLst.IndexOf(CrdPnt)
                                If PntIdx > -1 Then
                                    PILab.SetTextComponentOverride(TxtStyle.ObjectId, "#" & PntIdx + 1)
                                End If
                            End If
                            LblCnt += 1
                        End If
                    Next
                End If
            End If

            '---------------------- Join Points ----------------------------------
            Dim DbObj As Database = SupExtDatabase.ActDbs

            ' Linked points exist only in drawings where the "DSCT_UPDATE" application name has
            ' been registered, which PointStaOfs does. Otherwise this step is skipped.
            If SupExtDatabase.HasAppId(DbObj, "DSCT_UPDATE") = True Then
                ' VB array bounds are inclusive, so FilArr(1) holds two filter values: entity type
                ' and xdata application.
                Dim FilArr(1) As TypedValue
                Dim COpLst As New List(Of ObjectId)

                ' Filters for COGO points carrying "DSCT_UPDATE" xdata. SelectAll searches the
                ' whole drawing without prompting.
                FilArr.SetValue(New TypedValue(CType(DxfCode.Start, Integer), "AECC_COGO_POINT"), 0)
                FilArr.SetValue(New TypedValue(CType(DxfCode.ExtendedDataRegAppName, Integer), "DSCT_UPDATE"), 1)
                Dim FilSel As New SelectionFilter(FilArr)
                Dim AllPmt As PromptSelectionResult = SupExtEditor.ActEdt.SelectAll(FilSel)
                If AllPmt.Status = PromptStatus.OK Then

                    For Each COpid As ObjectId In AllPmt.Value.GetObjectIds
                        ' The xdata array holds, in order, the application name, the tag and the
                        ' linked alignment's handle. Only entries tagged "SO1" whose handle
                        ' resolves to one of the secondaries are collected.
                        Dim COpXdt As System.Array = CType(COpid.GetObject(OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.Entity).GetXDataForApplication("DSCT_UPDATE").AsArray
                        If CType(CType(COpXdt(1), TypedValue).Value, String) = "SO1" Then
                            Dim AliOid As ObjectId = SupExtObjectId.ObjMix2Oid(CStr(CType(COpXdt(2), TypedValue).Value))
                            If AliLst.Contains(AliOid) = True Then
                                COpLst.Add(COpid)
                            End If
                        End If
                    Next

                    ' Each collected point gets new xdata with the same tag and the primary's
                    ' handle, replacing its "DSCT_UPDATE" data. The points are then passed to
                    ' ObjectUpdate.
                    If COpLst.Count > 0 Then
                        Using RbfObj As New ResultBuffer
                            RbfObj.Add(New TypedValue(CType(DxfCode.ExtendedDataRegAppName, Integer), "DSCT_UPDATE"))
                            RbfObj.Add(New TypedValue(CType(DxfCode.ExtendedDataAsciiString, Integer), "SO1"))
                            RbfObj.Add(New TypedValue(CType(DxfCode.ExtendedDataHandle, Integer), prEntRs.ObjectId.Handle))
                            For Each COpid As ObjectId In COpLst
                                Dim COpObj As Autodesk.AutoCAD.DatabaseServices.Entity = COpid.GetObject(OpenMode.ForWrite)
                                ' The same ResultBuffer is assigned to every point.
                                COpObj.XData = RbfObj
                                PntCnt += 1
                            Next
                        End Using

                        Call AppCommand.ObjectUpdate(COpLst)
                    End If
                End If
            End If

            '------------ Delete Moved Alignments --------------------
            Call SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, AliLst)

            Trans.Commit()
        End Using
        ' Reports the three counters, which add up over all secondaries.
        Call SupExtEditor.EchoString(SupExtEditor.ActEdt, String.Format("DS> {0} Segments, {1} Labels, {2} Points Moved To Primary !!!", SegCnt, LblCnt, PntCnt), True)
        Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "", True)
    End Sub
#End Region

#Region "LabelMove"

    ''' <summary>
    ''' Moves the selected station-offset labels relative to a chosen alignment. Offset mode places
    ''' each label at its own station but at a typed offset. Segment mode places each label where
    ''' the line square to the alignment at its station crosses a picked segment. The chosen mode
    ''' and offset are remembered in the registry.
    ''' </summary>
    Public Sub LabelMove()
        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

        Const MthNam As String = "AliLabMov"
        Dim AleInf As Alignments.AlignInfo = Alignments.SelectAlignment()
        If AleInf.HorOid.IsValid = True Then
            Dim LblLst As New Generic.List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue)
            Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Labels to Move ...", True)
            LblLst.Add(New TypedValue(CType(DxfCode.Start, Integer), "AECC_STATION_OFFSET_LABEL"))
            Dim LblFil As New SelectionFilter(LblLst.ToArray)
            Dim LblPmt As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(LblFil)
            If LblPmt.Status = PromptStatus.OK Then
                Dim PrcOpt As New PromptKeywordOptions(vbLf + "DS> Process Method: ")
                PrcOpt.Keywords.Add("Offset")
                PrcOpt.Keywords.Add("Segment")
                ' With a default keyword and AllowNone set, pressing Enter accepts the default.
                ' The status check below therefore accepts OK as well as Keyword.
                PrcOpt.AllowNone = True
                PrcOpt.Keywords.Default = CStr(GenRegistry.RegGetValue("C3DTools", MthNam, "PriOpt", "Offset"))
                Dim PrcPmt As PromptResult = SupExtEditor.ActEdt.GetKeywords(PrcOpt)
                If PrcPmt.Status = PromptStatus.OK Or PrcPmt.Status = PromptStatus.Keyword Then
                    ' The chosen mode is stored before the mode runs, so it becomes the default
                    ' next time even if the offset or segment prompt is cancelled.
                    GenRegistry.RegPutValue("C3DTools", MthNam, "PriOpt", PrcPmt.StringResult)
                    Select Case PrcPmt.StringResult
                        Case "Offset"
                            Dim PrsDblOp As New PromptDoubleOptions(vbCrLf + "DS> Offset:")
                            PrsDblOp.DefaultValue = CDbl(GenRegistry.RegGetValue("C3DTools", MthNam, "OfsVal", 100.0))
                            Dim PrsDblRs As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(PrsDblOp)
                            If PrsDblRs.Status <> PromptStatus.OK Then Exit Sub

                            GenRegistry.RegPutValue("C3DTools", MthNam, "OfsVal", PrsDblRs.Value)

                            Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                For Each LblOid As ObjectId In LblPmt.Value.GetObjectIds
                                    Dim Sofset As StationOffsetLabel = LblOid.GetObject(OpenMode.ForWrite)
                                    Dim LabStaOff As Double
                                    Dim LabOfs As Double
                                    ' StationOffset takes northing then easting and returns the
                                    ' anchor's station and offset. PointLocation then returns the
                                    ' northing and easting at that station and the typed offset.
                                    ' An anchor at station 250 with a typed offset of 100 ends up
                                    ' labelled at station 250, offset 100.
                                    If Alignments.StationOffset(AleInf.HorOid, Sofset.AnchorInfo.Location.Y, Sofset.AnchorInfo.Location.X, LabStaOff, LabOfs) = True Then
                                        Dim LocY As Double
                                        Dim LocX As Double
                                        If Alignments.PointLocation(AleInf.HorOid, LabStaOff, PrsDblRs.Value, LocY, LocX) = True Then
                                            ' The label position is reset before the new
                                            ' LabelLocation is set.
                                            Sofset.ResetLocation()
                                            Sofset.LabelLocation = New Point3d(LocX, LocY, 0.0)
                                        End If
                                    End If
                                Next
                                Trans.Commit()
                            End Using

                        Case "Segment"
                            Dim prEntOp As New PromptEntityOptions(vbLf + "DS> Select Segment: ")
                            prEntOp.SetRejectMessage(vbLf + "DS> Selection Error !")
                            Dim prEntRs As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(prEntOp)

                            If prEntRs.Status <> PromptStatus.OK Then Exit Sub

                            ' Snaps the pick to the nearest point on the chosen object, then snaps
                            ' from there to an endpoint and the midpoint. These two points define
                            ' the segment's direction, and both are converted from UCS to WCS.
                            Dim CrvPnt As Point3d = SupExtEditor.ActEdt.Snap("_NEA", prEntRs.PickedPoint)
                            Dim SegBeg As Point3d = SupExtEditor.ActEdt.Snap("_END", CrvPnt)
                            Dim SegEnd As Point3d = SupExtEditor.ActEdt.Snap("_MID", CrvPnt)
                            SegBeg = SupExtEditor.ConvertUCS2WCS(SupExtEditor.ActEdt, SegBeg)
                            SegEnd = SupExtEditor.ConvertUCS2WCS(SupExtEditor.ActEdt, SegEnd)

                            ' Projects from the endpoint through the midpoint by twice their
                            ' distance, which reaches the far end of a straight segment. For a
                            ' segment from (0,0) to (10,0), with (0,0) as the snapped end and
                            ' (5,0) as the midpoint, LinBeg is (10,0).
                            Dim LinBeg As Point3d = SupExtMath.PntPolar(SegBeg, SupExtMath.Azimuth(SegBeg, SegEnd), SupExtMath.Distance(SegBeg, SegEnd, False) * 2.0, Double.MinValue)
                            Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                For Each LblOid As ObjectId In LblPmt.Value.GetObjectIds
                                    Dim Sofset As StationOffsetLabel = LblOid.GetObject(OpenMode.ForWrite)

                                    Dim LabSta As Double
                                    Dim LabOfs As Double
                                    ' This mode measures from the label's Location, while Offset
                                    ' mode measures from AnchorInfo.Location.
                                    If Alignments.StationOffset(AleInf.HorOid, Sofset.Location.Y, Sofset.Location.X, LabSta, LabOfs) = True Then

                                        Dim BegX As Double
                                        Dim BegY As Double
                                        ' Points at offsets 0 and 1 at the same station give a
                                        ' line square to the alignment there.
                                        If Alignments.PointLocation(AleInf.HorOid, LabSta, 0.0, BegY, BegX) = True Then

                                            Dim PntBeg As New Point3d(BegX, BegY, 0.0)
                                            Dim EndX As Double
                                            Dim EndY As Double
                                            If Alignments.PointLocation(AleInf.HorOid, LabSta, 1.0, EndY, EndX) = True Then

                                                Dim PntEnd As New Point3d(EndX, EndY, 0.0)
                                                Dim LabPnt As Point3d = Nothing
                                                ' The label moves only when PntIntDirDir returns a
                                                ' positive result together with the crossing point
                                                ' of the segment's line and the perpendicular.
                                                ' Labels for which that test fails stay where they
                                                ' are.
                                                If SupExtMath.PntIntDirDir(LinBeg, SegBeg, PntBeg, PntEnd, LabPnt) > 0 Then
                                                    Sofset.ResetLocation()
                                                    Sofset.LabelLocation = LabPnt
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                                Trans.Commit()
                            End Using
                        Case Else
                            Exit Sub
                    End Select
                End If
            End If
        End If
    End Sub
#End Region

#Region "LabelStaOfs"

    ''' <summary>
    ''' Repeatedly gathers reference points (a single pick, the vertices of selected objects, COGO
    ''' points, freely picked points or the alignment's own vertices) and creates station-offset
    ''' labels on the chosen alignment for each batch. A label style and a marker style are chosen
    ''' per batch. In Leader mode each label is moved off its anchor. Typing the other mode's
    ''' keyword switches between Block and Leader mode, and the mode is remembered.
    ''' </summary>
    Public Sub LabelStaOfs()
        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

        Dim AliDat As Alignments.AlignInfo = Alignments.SelectAlignment()
        If AliDat.HorOid.IsValid = False Then Exit Sub

        ' The mode last used is read back, with "Block" as the first-run default.
        Dim PrcMod As String = CStr(GenRegistry.RegGetValue("C3DTools", "AliStaOfs", "PrcMod", "Block"))

        Dim EndCom As Boolean = False
        ' Each pass collects one batch of points, and a new RefLst is created per pass, so each
        ' batch is labelled on its own. Cancel or Enter at the main prompt ends the loop.
        While EndCom = False
            Dim RefLst As New List(Of Point3d)
            Dim PmpOpt As New PromptPointOptions(vbCrLf + "DS> {" + PrcMod + " Mode} Pick Point or:")
            ' Only the keyword of the other mode is offered. Choosing it falls through to Case
            ' Else, which switches and stores the mode.
            If PrcMod = "Block" Then PmpOpt.Keywords.Add("Leader")
            If PrcMod = "Leader" Then PmpOpt.Keywords.Add("Block")
            PmpOpt.Keywords.Add("Objects")
            PmpOpt.Keywords.Add("Points")
            PmpOpt.Keywords.Add("Random")
            PmpOpt.Keywords.Add("Vertices")
            PmpOpt.AllowNone = True
            Dim PmpPnt As PromptPointResult = SupExtEditor.ActEdt.GetPoint(PmpOpt)
            If PmpPnt.Status = PromptStatus.OK Then
                RefLst.Add(PmpPnt.Value)

                If PrcMod = "Leader" Then
                    Dim AneOpt As New PromptPointOptions(vbCrLf + "DS> Leader Second Point:")
                    AneOpt.UseBasePoint = True
                    AneOpt.BasePoint = PmpPnt.Value
                    Dim AnePnt As PromptPointResult = SupExtEditor.ActEdt.GetPoint(AneOpt)
                    If AnePnt.Status = PromptStatus.OK Then
                        Dim AnePnt2 As Point3d = AnePnt.Value
                    End If
                End If
            ElseIf PmpPnt.Status = PromptStatus.Keyword Then
                Select Case PmpPnt.StringResult
                    Case "Objects"
                        Dim SSPmt As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection()
                        If SSPmt.Status = PromptStatus.OK Then
                            Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                For Each SSoid As ObjectId In SSPmt.Value.GetObjectIds
                                    Dim TotObj As Autodesk.AutoCAD.DatabaseServices.Entity = SSoid.GetObject(OpenMode.ForRead)
                                    ' SupExtEntity.Points returns the points of each selected
                                    ' object, and all of them go into this batch.
                                    RefLst.AddRange(SupExtEntity.Points(TotObj, 0.0).ToArray)
                                Next
                            End Using
                        End If
                    Case "Points"
                        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Points ...", True)
                            Dim CopLst As List(Of SurveyPoint) = Points.SelectPoints("")
                            If CopLst.Count > 0 Then
                                For Each CoPnt As SurveyPoint In CopLst
                                    RefLst.Add(CoPnt.Location)
                                Next
                            End If
                            Trans.Commit()
                        End Using
                    Case "Random"
                        Dim EndLop As Boolean = False
                        While EndLop = False
                            Dim PmpPnt2 As PromptPointOptions = New PromptPointOptions(vbCrLf + "DS> Pick Point:")
                            PmpPnt2.AllowNone = True
                            Dim PrnPnt2 As PromptPointResult = SupExtEditor.ActEdt.GetPoint(PmpPnt2)
                            If PrnPnt2.Status = PromptStatus.OK Then
                                ' A point already picked in this batch is ignored, and each new
                                ' point is marked with a temporary dot. Enter or any non-OK result
                                ' ends the free picking.
                                If RefLst.Contains(PrnPnt2.Value) = False Then
                                    SupExtEditor.DrawDot(SupExtEditor.ActEdt, PrnPnt2.Value, 4)
                                    RefLst.Add(PrnPnt2.Value)
                                End If
                            Else
                                EndLop = True
                            End If
                        End While
                    Case "Vertices"
                        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            ' Uses the points of the alignment itself, found from AliDat.HorOid.
                            Dim cvRef As Autodesk.AutoCAD.DatabaseServices.Entity = AliDat.HorOid.GetObject(OpenMode.ForRead)
                            RefLst.AddRange(SupExtEntity.Points(cvRef, 0.0).ToArray)
                        End Using
                    Case Else
                        ' Reached only by the mode keyword, since every other keyword has its own
                        ' case. The new mode is saved at once.
                        PrcMod = PmpPnt.StringResult
                        GenRegistry.RegPutValue("C3DTools", "AliStaOfs", "PrcMod", PrcMod)
                End Select
            ElseIf PmpPnt.Status = PromptStatus.Cancel Then
                ' Cancel and Enter both end the command. RefLst is empty on these paths, so no
                ' labels are made.
                EndCom = True
            ElseIf PmpPnt.Status = PromptStatus.None Then
                EndCom = True
            End If

            If RefLst.Count > 0 Then
                ' Removes the temporary dots drawn during free picking before labels are created.
                SupExtEditor.DrawClear(SupExtEditor.ActEdt)
                Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument

                    Dim TxtStyList As New List(Of String)
                    Dim TxtStyDic As New Dictionary(Of String, ObjectId)
                    ' Style names are collected into a dictionary for the lookup and a sorted list
                    ' for display. The 1-based ListSelect result indexes the sorted list, and the
                    ' dictionary maps that name back to the style id.
                    For Each TxtStyOid As ObjectId In CivDoc.Styles.LabelStyles.AlignmentLabelStyles.StationOffsetLabelStyles
                        Dim TxtStyObj As LabelStyle = TxtStyOid.GetObject(OpenMode.ForRead)
                        TxtStyDic.Add(TxtStyObj.Name, TxtStyOid)
                        TxtStyList.Add(TxtStyObj.Name)
                    Next
                    TxtStyList.Sort()

                    Dim SymStyList As New List(Of String)
                    Dim SymStyDic As New Dictionary(Of String, ObjectId)
                    For Each SymStyOid As ObjectId In CivDoc.Styles.MarkerStyles
                        Dim SymSytObj As MarkerStyle = SymStyOid.GetObject(OpenMode.ForRead)
                        SymStyDic.Add(SymSytObj.Name, SymStyOid)
                        SymStyList.Add(SymSytObj.Name)
                    Next
                    SymStyList.Sort()

                    Dim TxtSelPmt As PromptIntegerResult = SupExtEditor.ListSelect(SupExtEditor.ActEdt(), TxtStyList, "Label Style")
                    If TxtSelPmt.Status = PromptStatus.OK Then
                        Dim SymSelPmt As PromptIntegerResult = SupExtEditor.ListSelect(SupExtEditor.ActEdt(), SymStyList, "Marker Style")
                        If SymSelPmt.Status = PromptStatus.OK Then
                            Dim TxtStyLay As ObjectId = TxtStyDic(TxtStyList.Item(TxtSelPmt.Value - 1))
                            Dim SymStyLay As ObjectId = SymStyDic(SymStyList.Item(SymSelPmt.Value - 1))

                            For Each RefPnt As Point3d In RefLst
                                Dim LabSta As Double
                                Dim LabOfs As Double
                                ' StationOffset acts as a filter: reference points for which it
                                ' returns False get no label. Its station and offset results are
                                ' not used further.
                                If Alignments.StationOffset(AliDat.HorOid, RefPnt.Y, RefPnt.X, LabSta, LabOfs) = True Then
                                    Dim LabId As ObjectId = StationOffsetLabel.Create(AliDat.HorOid, TxtStyLay, SymStyLay, SupExtPoint3d.To2D(RefPnt))
                                    If PrcMod = "Leader" Then
                                        Dim LabObj As StationOffsetLabel = LabId.GetObject(OpenMode.ForWrite)
                                        ' In Leader mode the label is moved from its anchor by the
                                        ' height of its own extents, with direction argument 45.0,
                                        ' so the label sits clear of the point.
                                        LabObj.LabelLocation = SupExtMath.PntPolar(RefPnt, 45.0, SupExtExtents3d.Height(LabObj.GeometricExtents), Double.MinValue)
                                    End If
                                End If
                            Next
                        End If
                    End If
                    Trans.Commit()
                End Using
            End If
        End While
    End Sub
#End Region

#Region "PointInverse"
    ''' <summary>
    ''' Reports two picked points against an alignment. For each it prints name, northing, easting,
    ''' station and offset, and between them the station difference. Each point's foot on the
    ''' alignment (offset 0) is marked with temporary dots joined by a line. Stations 120.5 and
    ''' 180.25 print a difference of 59.75. Picking repeats until either pick is declined.
    ''' </summary>
    Public Sub PointInverse()
        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

        Dim Graphic As Boolean = False
        ' One transaction spans the whole picking loop. If the alignment selection fails, Exit Sub
        ' disposes it uncommitted.
        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim AleInf As Alignments.AlignInfo = Alignments.SelectAlignment()
            If AleInf.HorOid.IsValid = False Then Exit Sub

            Dim EndLop As Boolean = False
            While EndLop = False
                Dim PntBeg As Points.PickPoint = Points.SelectPoint("DS> First Point:", Nothing)
                If PntBeg.ValPik = True Then
                    Dim PntEnd As Points.PickPoint = Points.SelectPoint("DS> Second Point:", Nothing)
                    If PntEnd.ValPik = True Then
                        Dim StaBeg As Double
                        Dim OffBeg As Double
                        Dim StaEnd As Double
                        Dim OffEnd As Double
                        If Alignments.StationOffset(AleInf.HorOid, PntBeg.PntLoc.Y, PntBeg.PntLoc.X, StaBeg, OffBeg) = True Then
                            If Alignments.StationOffset(AleInf.HorOid, PntEnd.PntLoc.Y, PntEnd.PntLoc.X, StaEnd, OffEnd) = True Then

                                Dim BegX As Double
                                Dim BegY As Double
                                Dim EndX As Double
                                Dim EndY As Double
                                ' Offset 0 at each station gives the point on the alignment
                                ' itself, and the dots and the line are drawn there, not at the
                                ' picked points.
                                If Alignments.PointLocation(AleInf.HorOid, StaBeg, 0.0, BegY, BegX) = True Then
                                    If Alignments.PointLocation(AleInf.HorOid, StaEnd, 0.0, EndY, EndX) = True Then

                                        Dim PntBeg2 As New Point3d(BegX, BegY, 0.0)
                                        Dim PntEnd2 As New Point3d(EndX, EndY, 0.0)

                                        Call SupExtEditor.DrawDot(SupExtEditor.ActEdt, PntBeg2, 8)
                                        Call SupExtEditor.DrawDot(SupExtEditor.ActEdt, PntEnd2, 8)
                                        Call SupExtEditor.DrawLine(SupExtEditor.ActEdt, PntBeg2, PntEnd2, 4)

                                        Call SupExtEditor.EchoString(SupExtEditor.ActEdt, String.Format("{0}  N:{1:F4}  E:{2:F4}  S:{3:F4}  O:{4:F4}", PntBeg.PntNam, PntBeg.PntLoc.Y, PntBeg.PntLoc.X, StaBeg, OffBeg), True)
                                        ' The difference is end minus start, so it is negative
                                        ' when the second point lies at a lower station.
                                        Call SupExtEditor.EchoString(SupExtEditor.ActEdt, String.Format("     Station Difference: {0:F4}", StaEnd - StaBeg), True)
                                        Call SupExtEditor.EchoString(SupExtEditor.ActEdt, String.Format("{0}  N:{1:F4}  E:{2:F4}  S:{3:F4}  O:{4:F4}", PntEnd.PntNam, PntEnd.PntLoc.Y, PntEnd.PntLoc.X, StaEnd, OffEnd), True)
                                    End If
                                End If
                            End If
                        End If
                        ' Set after any pair of valid picks, even if the station math failed, so
                        ' the temporary graphics are cleared when the loop ends.
                        Graphic = True
                    Else
                        EndLop = True
                    End If
                Else
                    EndLop = True
                End If
            End While
            Trans.Commit()

            If Graphic = True Then
                SupExtEditor.DrawClear(SupExtEditor.ActEdt)
            End If
        End Using
    End Sub
#End Region

#Region "PointStaOfs"
    ''' <summary>
    ''' Prepares COGO points to carry their station and offset on a chosen alignment. The user
    ''' chooses string UDPs, double UDPs or both (defaults remembered), and the points'
    ''' "C3DTools.Alignment" classification gets the missing properties. Their values are blanked
    ''' and each point gets "DSCT_UPDATE" xdata naming the alignment. The points are then handed to
    ''' AppCommand.ObjectUpdate.
    ''' </summary>
    Public Sub PointStaOfs()
        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

        Dim MthNam As String = "AliPntUdp"

        Dim prEntOp As New PromptEntityOptions(vbLf + "DS> Select Alignment: ")
        prEntOp.SetRejectMessage(vbLf + "DS> Selection Error !")
        prEntOp.AddAllowedClass(GetType(Alignment), True)
        Dim prEntRs As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(prEntOp)
        If prEntRs.Status <> PromptStatus.OK Then Exit Sub

        Dim PrkStrOp As New PromptKeywordOptions(vbLf + "DS> Add UDP Strings")
        PrkStrOp.Keywords.Add("Yes")
        PrkStrOp.Keywords.Add("No")
        PrkStrOp.AllowNone = True
        ' The registry holds the last Yes/No answer, and "Yes" for strings is the first-run
        ' default.
        PrkStrOp.Keywords.Default = CStr(GenRegistry.RegGetValue("C3DTools", MthNam, "AddStr", "Yes"))
        Dim PrkStrRs As PromptResult = SupExtEditor.ActEdt.GetKeywords(PrkStrOp)
        If PrkStrRs.Status = PromptStatus.OK Or PrkStrRs.Status = PromptStatus.Keyword Then

            Dim PrkDblOp As New PromptKeywordOptions(vbLf + "DS> Add UDP Doubles")
            PrkDblOp.Keywords.Add("Yes")
            PrkDblOp.Keywords.Add("No")
            PrkDblOp.AllowNone = True
            ' Doubles default to "No" on the first run.
            PrkDblOp.Keywords.Default = CStr(GenRegistry.RegGetValue("C3DTools", MthNam, "AddDbl", "No"))
            Dim PrkDblRs As PromptResult = SupExtEditor.ActEdt.GetKeywords(PrkDblOp)
            If PrkDblRs.Status = PromptStatus.OK Or PrkDblRs.Status = PromptStatus.Keyword Then
                ' With both answers "No" no property would be written, so only a message is shown.
                ' The answers are still saved afterwards.
                If PrkStrRs.StringResult = "No" AndAlso PrkDblRs.StringResult = "No" Then
                    Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Strings nor Doubles, nothing to do!", True)
                Else
                    Dim AliOid As ObjectId = prEntRs.ObjectId
                    Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        Dim CogAli As Alignment = AliOid.GetObject(OpenMode.ForRead)

                        Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select AeccCogo Points ...", True)
                        Dim CopLst As List(Of SurveyPoint) = Points.SelectPoints("")
                        If CopLst.Count > 0 Then
                            Dim PrcGrp As String = "C3DTools.Alignment"
                            Dim PntUdp As Autodesk.Civil.DatabaseServices.UDPClassification = Nothing

                            ' Point UDP classifications live in the database. The named
                            ' classification is added if it is missing, then fetched by name.
                            Dim PntUdpCol As Autodesk.Civil.DatabaseServices.UDPClassificationCollection = Autodesk.Civil.DatabaseServices.UDPClassificationCollection.GetPointUDPClassifications(SupExtDatabase.ActDbs)
                            If PntUdpCol.Contains(PrcGrp) = False Then
                                PntUdpCol.Add(PrcGrp)
                            End If
                            PntUdp = PntUdpCol(PrcGrp)

                            Dim StaUdpStr As Autodesk.Civil.DatabaseServices.UDPString = Nothing
                            Dim OffUdpStr As Autodesk.Civil.DatabaseServices.UDPString = Nothing

                            Dim StaUdpDbl As Autodesk.Civil.DatabaseServices.UDPDouble = Nothing
                            Dim OffUdpDbl As Autodesk.Civil.DatabaseServices.UDPDouble = Nothing

                            ' Existing properties are found by exact name, and each is cast to the
                            ' type this command creates under that name.
                            For Inx As Integer = 0 To PntUdp.UDPs.Count - 1
                                Dim udp As Autodesk.Civil.DatabaseServices.UDP = PntUdp.UDPs(Inx)
                                If udp.Name = "Station" Then
                                    StaUdpStr = CType(udp, Autodesk.Civil.DatabaseServices.UDPString)
                                ElseIf udp.Name = "Offset" Then
                                    OffUdpStr = CType(udp, Autodesk.Civil.DatabaseServices.UDPString)
                                ElseIf udp.Name = "StaDbl" Then
                                    StaUdpDbl = CType(udp, Autodesk.Civil.DatabaseServices.UDPDouble)
                                ElseIf udp.Name = "OfsDbl" Then
                                    OffUdpDbl = CType(udp, Autodesk.Civil.DatabaseServices.UDPDouble)
                                End If
                            Next

                            If PrkStrRs.StringResult = "Yes" Then
                                ' A property is created only when the user asked for its kind and
                                ' no property of that name exists yet.
                                If StaUdpStr Is Nothing Then
                                    Using UdpTyp As New Autodesk.Civil.DatabaseServices.AttributeTypeInfoString("Station")
                                        UdpTyp.Description = ""
                                        UdpTyp.DefaultValue = String.Empty
                                        UdpTyp.UseDefaultValue = True
                                        StaUdpStr = PntUdp.CreateUDP(UdpTyp)
                                    End Using
                                End If
                                If OffUdpStr Is Nothing Then
                                    Using UdpTyp As New Autodesk.Civil.DatabaseServices.AttributeTypeInfoString("Offset")
                                        UdpTyp.Description = ""
                                        UdpTyp.DefaultValue = String.Empty
                                        UdpTyp.UseDefaultValue = True
                                        OffUdpStr = PntUdp.CreateUDP(UdpTyp)
                                    End Using
                                End If
                            End If

                            If PrkDblRs.StringResult = "Yes" Then
                                If StaUdpDbl Is Nothing Then
                                    Using UdpTyp As New AttributeTypeInfoDouble("StaDbl")
                                        UdpTyp.Description = ""
                                        UdpTyp.DefaultValue = 0.0
                                        UdpTyp.UseDefaultValue = True
                                        StaUdpDbl = PntUdp.CreateUDP(UdpTyp)
                                    End Using
                                End If
                                If OffUdpDbl Is Nothing Then
                                    Using UdpTyp As New AttributeTypeInfoDouble("OfsDbl")
                                        UdpTyp.Description = ""
                                        UdpTyp.DefaultValue = 0.0
                                        UdpTyp.UseDefaultValue = True
                                        OffUdpDbl = PntUdp.CreateUDP(UdpTyp)
                                    End Using
                                End If
                            End If

                            Dim CopOid As New List(Of ObjectId)

                            For Each SurPnt As SurveyPoint In CopLst
                                Dim CpObj As CogoPoint = SurPnt.ObjectId.GetObject(OpenMode.ForWrite)

                                ' A pair is reset only when both of its properties exist. A pair
                                ' found in the classification is reset even if the user answered
                                ' No for that kind.
                                If StaUdpStr IsNot Nothing AndAlso OffUdpStr IsNot Nothing Then
                                    Call CpObj.SetUDPValue(StaUdpStr, "")
                                    Call CpObj.SetUDPValue(OffUdpStr, "")
                                End If

                                If StaUdpDbl IsNot Nothing AndAlso OffUdpDbl IsNot Nothing Then
                                    Call CpObj.SetUDPValue(StaUdpDbl, 0.0)
                                    Call CpObj.SetUDPValue(OffUdpDbl, 0.0)
                                End If

                                Call CopOid.Add(SurPnt.ObjectId)

                            Next

                            ' The application name must be registered in the database before xdata
                            ' can use it.
                            Call SupExtDatabase.RegAppAdd(SupExtDatabase.ActDbs, "DSCT_UPDATE")
                            Using RbfObj As New ResultBuffer
                                RbfObj.Add(New TypedValue(CType(DxfCode.ExtendedDataRegAppName, Integer), "DSCT_UPDATE"))
                                RbfObj.Add(New TypedValue(CType(DxfCode.ExtendedDataAsciiString, Integer), "SO1"))
                                ' The alignment's handle is stored in the xdata, so JoinMulti can
                                ' find these points later and re-target them.
                                RbfObj.Add(New TypedValue(CType(DxfCode.ExtendedDataHandle, Integer), AliOid.Handle))
                                For Each COpid As ObjectId In CopOid
                                    Dim COpObj As Autodesk.AutoCAD.DatabaseServices.Entity = COpid.GetObject(OpenMode.ForWrite)
                                    ' The same buffer is assigned to each point, replacing its
                                    ' "DSCT_UPDATE" xdata.
                                    COpObj.XData = RbfObj
                                Next
                            End Using

                            Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing (" & CStr(CopOid.Count) & ") Points ...", True)
                            ' ObjectUpdate receives every processed point and runs inside this
                            ' command's transaction.
                            Call AppCommand.ObjectUpdate(CopOid)

                        End If
                        Trans.Commit()
                    End Using
                End If

                ' Both answers are saved only after both prompts were accepted, whether or not
                ' points were processed.
                Call GenRegistry.RegPutValue("C3DTools", MthNam, "AddDbl", PrkDblRs.StringResult)
                Call GenRegistry.RegPutValue("C3DTools", MthNam, "AddStr", PrkStrRs.StringResult)
            End If
        End If
    End Sub
#End Region

#Region "RotatePts"
    ''' <summary>
    ''' Sets each selected COGO point's rotation along the alignment direction at the point's
    ''' station. The direction is sampled from the point on the alignment to a second point 0.001
    ''' further along. Near the end, the sample is taken 0.001 back instead and turned by 180 so it
    ''' still points forward.
    ''' </summary>
    Public Sub RotatePts()
        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Points ...", True)
            Dim CopLst As List(Of SurveyPoint) = Points.SelectPoints("")
            If CopLst.Count > 0 Then
                Dim AleInf As Alignments.AlignInfo = Alignments.SelectAlignment()
                If AleInf.HorOid.IsValid = True Then
                    For Each CoPnt As SurveyPoint In CopLst
                        Dim LabSta As Double
                        Dim LabOfs As Double
                        If Alignments.StationOffset(AleInf.HorOid, CoPnt.Northing, CoPnt.Easting, LabSta, LabOfs) = True Then
                            Dim BegX As Double
                            Dim BegY As Double
                            If Alignments.PointLocation(AleInf.HorOid, LabSta, 0.0, BegY, BegX) = True Then
                                Dim PntBeg As New Point3d(BegX, BegY, 0.0)

                                ' The 0.001 step is small enough that the chord between the
                                ' samples follows the tangent direction even on curves.
                                Dim StaBac As Double = LabSta - 0.001
                                Dim StaFwd As Double = LabSta + 0.001
                                ' If the forward sample would pass EndSta, the backward one is
                                ' used. For an alignment ending at 500, a point at 499.9995 is
                                ' sampled at 499.9985 instead.
                                If StaFwd <= AleInf.EndSta Then
                                    Dim EndX As Double
                                    Dim EndY As Double
                                    If Alignments.PointLocation(AleInf.HorOid, StaFwd, 0.0, EndY, EndX) = True Then
                                        Dim PntEnd As New Point3d(EndX, EndY, 0.0)

                                        ' SupExtMath.Azimuth measures from the alignment point to
                                        ' the forward sample, and GenMath.Azimuth2Math converts
                                        ' that into the angle passed to Points.SetRotation.
                                        Dim Rotate As Double = GenMath.Azimuth2Math(SupExtMath.Azimuth(PntBeg, PntEnd))

                                        Call Points.SetRotation(CoPnt, Rotate)
                                    End If
                                Else
                                    ' The backward sample is used only when its station is above
                                    ' 0.001. Points failing both tests keep their rotation.
                                    If StaBac > 0.001 Then
                                        Dim EndX As Double
                                        Dim EndY As Double
                                        If Alignments.PointLocation(AleInf.HorOid, StaBac, 0.0, EndY, EndX) = True Then
                                            Dim PntEnd As New Point3d(EndX, EndY, 0.0)

                                            ' The backward sample lies behind the point, so 180 is
                                            ' added to the azimuth to turn it to the forward
                                            ' direction.
                                            Dim Rotate As Double = GenMath.Azimuth2Math(SupExtMath.Azimuth(PntBeg, PntEnd) + 180)

                                            Call Points.SetRotation(CoPnt, Rotate)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            End If
            Trans.Commit()
        End Using
    End Sub
#End Region

#Region "SnapPoints"
    ''' <summary>
    ''' Moves COGO points onto a line parallel to an alignment. Each point keeps its station but
    ''' gets the typed offset, so the default 0 drops points onto the alignment itself. Only points
    ''' whose station and new location could be computed are relocated.
    ''' </summary>
    Public Sub SnapPoints()
        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

        Dim AleInf As Alignments.AlignInfo = Alignments.SelectAlignment()
        If AleInf.HorOid.IsValid = False Then Exit Sub

        Dim CoPntLst As List(Of SurveyPoint) = Points.SelectPoints("")
        If CoPntLst.Count <= 0 Then Exit Sub

        Dim OffPmtOpt As New PromptDoubleOptions(vbCrLf + "DS> Offset:")
        OffPmtOpt.DefaultValue = 0.0
        Dim OffPmtRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(OffPmtOpt)
        If OffPmtRes.Status <> PromptStatus.OK Then Exit Sub

        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim SurLst As New List(Of SurveyPoint)
            For Each CopPnt As SurveyPoint In CoPntLst
                Dim LabSta As Double
                Dim LabOfs As Double

                If Alignments.StationOffset(AleInf.HorOid, CopPnt.Northing, CopPnt.Easting, LabSta, LabOfs) = True Then
                    Dim NewY As Double
                    Dim NewX As Double
                    If Alignments.PointLocation(AleInf.HorOid, LabSta, OffPmtRes.Value, NewY, NewX) = True Then
                        ' New coordinates are set on the SurveyPoint objects first.
                        ' Points.Relocate then applies them as one batch.
                        CopPnt.Northing = NewY
                        CopPnt.Easting = NewX
                        SurLst.Add(CopPnt)
                    End If
                End If
            Next
            If SurLst.Count > 0 Then
                Call Points.Relocate(SurLst)
            End If
            Trans.Commit()
        End Using
    End Sub
#End Region

#Region "ZoomSta"
    ''' <summary>
    ''' Prompts for a station (default: the alignment's begin station) and an offset. The computed
    ''' point is sent to the command line as "X,Y" followed by a carriage return, so it answers
    ''' whatever point prompt is pending. NumDim is not read in this method.
    ''' </summary>
    Public Sub StaOffTrans(ByVal NumDim As Short)
        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")
        Dim AleInf As Alignments.AlignInfo = Alignments.SelectAlignment()
        If AleInf.HorOid.IsValid = True Then
            Dim StaPmtOpt As New PromptDoubleOptions(vbCrLf + "DS> Station:")
            StaPmtOpt.DefaultValue = AleInf.BegSta
            Dim StaPmtRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(StaPmtOpt)
            If StaPmtRes.Status = PromptStatus.OK Then
                Dim OffPmtOpt As New PromptDoubleOptions(vbCrLf + "DS> Offset:")
                Dim OffPmtRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(OffPmtOpt)
                If OffPmtRes.Status = PromptStatus.OK Then
                    Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        Dim CmdLin As Double
                        Dim CmdCol As Double
                        If Alignments.PointLocation(AleInf.HorOid, StaPmtRes.Value, OffPmtRes.Value, CmdLin, CmdCol) = True Then
                            Dim CmdStr As String = ""
                            ' Invariant culture keeps the decimal point as "." and the comma free
                            ' as the coordinate separator. Easting 1234.5 and northing 678.25 are
                            ' sent as "1234.5,678.25".
                            CmdStr = CmdStr & CmdCol.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & CmdLin.ToString(System.Globalization.CultureInfo.InvariantCulture)
                            CmdStr += vbCr
                            Call SupExtEditor.SendCommand(SupExtEditor.ActEdt, CmdStr, False, True, True)
                        End If
                        Trans.Commit()
                    End Using
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Repeatedly asks for a station. Stations within the alignment's range zoom the view to that
    ''' point on the alignment and mark it. Stations outside the range print the valid range. Enter
    ''' or cancel ends the loop.
    ''' </summary>
    Public Sub ZoomSta()
        Call SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt(), "")

        Dim AleDat As Alignments.AlignInfo = Alignments.SelectAlignment()
        If AleDat.HorOid.IsValid = True Then
            Dim EndLop As Boolean = False
            While EndLop = False
                Dim PmpPnt As New PromptDoubleOptions(vbCrLf + "DS> Station:")
                PmpPnt.AllowNone = True
                Dim PmpStr As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(PmpPnt)
                If PmpStr.Status = PromptStatus.OK Then
                    ' GenDouble.Between decides whether the station lies within the begin and end
                    ' stations, and outside stations never reach PointLocation.
                    If GenDouble.Between(PmpStr.Value, AleDat.BegSta, AleDat.EndSta) = True Then
                        Dim CmdLin As Double = 0.0
                        Dim CmdCol As Double = 0.0
                        Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                            If Alignments.PointLocation(AleDat.HorOid, PmpStr.Value, 0.0, CmdLin, CmdCol) = True Then
                                Dim PnzLoc As New Point3d(CmdCol, CmdLin, 0.0)
                                Call SupExtEditor.ZoomCenter(SupExtEditor.ActEdt, PnzLoc, 0.0)
                                Call SupExtEditor.GrMarker(PnzLoc, 1)
                            End If
                            Trans.Commit()
                        End Using
                    Else
                        Call SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Station Outside Range (" & AleDat.BegSta.ToString("0.00") & " > " & AleDat.EndSta.ToString("0.00") & ")", True)
                    End If
                Else
                    EndLop = True
                End If
            End While
        End If
    End Sub
#End Region

#Region "Private Functions"
    ''' <summary>
    ''' Returns the alignment sub-entity under a point. The point is first moved to the closest
    ''' point on the alignment, without extending it past its ends, and that point's station then
    ''' selects the entity. JoinMulti uses this to attach recreated tangent and PI labels to the
    ''' merged segments.
    ''' </summary>
    Private Function FindEntity(ByVal AliObj As Alignment, ByVal ChkPnt As Point3d) As AlignmentEntity
        Dim NewPnt As Point3d = CType(AliObj, Curve).GetClosestPointTo(ChkPnt, False)
        Dim XPos As Double
        Dim YPos As Double
        ' StationOffset takes easting then northing here, and writes the station into XPos and the
        ' offset into YPos. Only the station is used.
        AliObj.StationOffset(NewPnt.X, NewPnt.Y, XPos, YPos)
        Return AliObj.Entities.EntityAtStation(XPos)
    End Function
#End Region

End Module
