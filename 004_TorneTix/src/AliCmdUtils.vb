' Command bodies for Civil 3D alignment work: building alignments from lines, arcs, polylines and
' feature lines, turning alignments back into polylines, merging several alignments into one
' primary alignment, placing and moving station-offset labels, and projecting, rotating, snapping
' and tagging COGO points against an alignment. Each public Sub is a complete command that talks
' to the user through SupExtEditor.ActEdt and works inside transactions on ActDbs, and several
' keep their last answers under the "C3DTools" registry key in a per-command subkey. There is no
' module-level state. PointStaOfs writes "DSCT_UPDATE" xdata onto COGO points (app name, "SO1",
' alignment handle), and JoinMulti later finds that xdata and repoints it to the primary
' alignment. Station and coordinate conversions go through Alignments.StationOffset and
' Alignments.PointLocation, which take and return northing before easting. The private FindEntity
' maps a point to the alignment entity at its nearest station.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports DotNetSupp
Imports Entity = Autodesk.AutoCAD.DatabaseServices.Entity

Module AliCmdUtils

  '{==============================================================================}

  Public Sub ConvertEnts()

    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

    ' App names the registry subkey under "C3DTools" where this command keeps its begin-station
    ' default between runs.
    Dim App = "AliCnvEnt"
    Dim SymOps As New PromptStringOptions("" & vbCrLf & "DS> Base Name:")
    ' The suggested base name is whatever GenDateTime.DateTimeKey returns, so pressing Enter gives
    ' a name without typing one.
    SymOps.DefaultValue = GenDateTime.DateTimeKey(Nothing)
    Dim SymRes = SupExtEditor.ActEdt.GetString(SymOps)
    If SymRes.Status <> PromptStatus.OK Then Return
    Dim BasNam As String = SymRes.StringResult
    Dim StaOps As New PromptDoubleOptions("" & vbCrLf & "DS> Begin Station:")
    ' The last begin station used is read back from the registry, falling back to 0.00 on first
    ' use; it is stored again at the RegPutValue below only after this prompt succeeds.
    StaOps.DefaultValue = GenRegistry.RegGetValue("C3DTools", App, "StaVal", 0.00)
    Dim StaRes = SupExtEditor.ActEdt.GetDouble(StaOps)
    If StaRes.Status <> PromptStatus.OK Then Return
    Dim InitSta As Double = StaRes.Value

    ' Names are the base name plus a three-digit, one-based counter: base "ROAD" gives ROAD-001,
    ' ROAD-002 and so on, in selection order; from 1000 on the counter simply shows four digits.
    Dim Index As Integer = 1
    Dim TmpNam As String = BasNam & "-" & Index.ToString("000")

    Dim OidLst As New List(Of ObjectId)
    ' The three dictionaries share the generated name as key: AliPnt holds each entity's vertices
    ' with bulges, AliPar its distance/elevation trace, and LayDic its layer so the new alignment
    ' can be put on it afterwards.
    Dim AliPnt As New Dictionary(Of String, List(Of Vertex3d))
    Dim AliPar As New Dictionary(Of String, List(Of Point2d))
    Dim LayDic As New Dictionary(Of String, ObjectId)

    ' The station is saved before the selection prompt, so it is remembered even if the selection
    ' is then cancelled.
    GenRegistry.RegPutValue("C3DTools", App, "StaVal", StaRes.Value)

    Dim Filter As New List(Of TypedValue)
    ' The DXF start-name filter limits the pick to feature lines, arcs, lines, lightweight
    ' polylines and old-style polylines.
    Filter.Add(New TypedValue(DxfCode.Start, "AECC_FEATURE_LINE,ARC,LINE,LWPOLYLINE,POLYLINE"))
    Dim FilterList As New SelectionFilter(Filter.ToArray)
    Dim EntRes = SupExtEditor.ActEdt.GetSelection(FilterList)
    ' If the selection fails, the dictionaries stay empty, no alignment is created below, and the
    ' final transaction runs with nothing to relayer or erase.
    If EntRes.Status = PromptStatus.OK Then

      Using trans As Transaction = ActDbs.TransactionManager.StartTransaction

        For Each entId As ObjectId In EntRes.Value.GetObjectIds
          Using ent As Entity = entId.GetObject(OpenMode.ForRead)
            ' GenFigures.GetData turns the entity into a vertex list with bulges, which later
            ' feeds Alignments.CreateFromPoly.
            Dim vertlst As List(Of Vertex3d) = GenFigures.GetData(ent)
            ' Dictionary.Add throws on a duplicate key, which cannot happen here because the
            ' counter advances for every entity.
            AliPnt.Add(TmpNam, vertlst)
            LayDic.Add(TmpNam, ent.LayerId)
            ' Only old-style polylines and feature lines get an elevation trace; for arcs, lines
            ' and lightweight polylines AliPar gets no entry.
            If entId.ObjectClass.DxfName.ToUpper = "POLYLINE" Or entId.ObjectClass.DxfName.ToUpper = "AECC_FEATURE_LINE" Then
              ' Viewing the source as a Curve allows points to be evaluated at the same parameter
              ' values as the flat polyline.
              Using curve As Curve = ent
                ' A temporary lightweight polyline is built in memory from the flattened vertices
                ' and bulges and is never added to the database; it supplies horizontal distance
                ' along the path.
                Using pline3d As New Polyline(vertlst.Count)
                  For ii As Integer = 0 To vertlst.Count - 1
                    pline3d.AddVertexAt(ii, SupExtPoint3d.To2D(vertlst(ii).Point), vertlst(ii).Bulge, 0.0, 0.0)
                  Next ii
                  Dim trace As New List(Of Point2d)
                  ' The loop steps one parameter unit at a time, so on a polyline each step lands
                  ' on a vertex: four vertices give parameters 0, 1, 2 and 3 and four trace
                  ' points. This relies on the source curve's parameters also matching its vertex
                  ' indices.
                  For point As Double = pline3d.StartParam To pline3d.EndParam
                    Dim pnt3d As Point3d = pline3d.GetPointAtParameter(point)
                    ' Elevation is taken from the original 3D curve, because the flattened copy
                    ' lies in the XY plane.
                    Dim fl3d As Point3d = curve.GetPointAtParameter(point)
                    Dim dist As Double = pline3d.GetDistanceAtParameter(point)
                    ' Each trace point is (horizontal distance, elevation): a vertex 25 units
                    ' along the flat path at Z 102.5 becomes (25, 102.5).
                    trace.Add(New Point2d(dist, fl3d.Z))
                  Next
                  AliPar.Add(TmpNam, trace)
                End Using
              End Using
            End If

            ' The counter advances for every entity, traced or not, so names always follow
            ' selection order.
            Index += 1
            TmpNam = BasNam & "-" & Index.ToString("000")

            ' Source ids are collected so they can be erased at the end when DELOBJ asks for it.
            OidLst.Add(ent.ObjectId)
          End Using
        Next

        ' This transaction only reads, so committing just closes it.
        trans.Commit()

      End Using

    End If

    ' Pairs of alignment name and new alignment id, built outside any transaction by
    ' Alignments.CreateFromPoly.
    Dim OidDic As New List(Of KeyValuePair(Of String, ObjectId))
    For Each pair In AliPnt
      ' Each vertex list becomes an alignment named by its key and starting at the entered
      ' station; the returned AlignInfo gives the name and horizontal alignment id.
      Dim aliinf As AlignInfo = Alignments.CreateFromPoly(pair.Value, pair.Key, InitSta, Nothing)
      OidDic.Add(New KeyValuePair(Of String, ObjectId)(aliinf.AliNam, aliinf.HorOid))
    Next

    Using trans As Transaction = ActDbs.TransactionManager.StartTransaction

      For Each pair In OidDic
        ' Ids that are not valid, such as when an alignment was not created, are skipped rather
        ' than opened.
        If pair.Value.IsValid Then
          Using ent As Entity = pair.Value.GetObject(OpenMode.ForWrite)
            ' The layer is looked up by the name CreateFromPoly returned, so that name must come
            ' back equal to the generated key for the lookup to find it.
            ent.LayerId = LayDic(pair.Key)
          End Using
        End If
      Next

      ' Source objects are erased only when the DELOBJ system variable is above zero; zero or the
      ' negative prompting values keep them.
      If Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DELOBJ") > 0 Then SupExtDatabase.ObjectErase(ActDbs, OidLst)

      trans.Commit()

    End Using

  End Sub

  '{==============================================================================}

  Public Sub CreatePolys()

    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

    Dim App = "AliMakPol"

    ' The alignment selection that follows comes from Alignments.SelectAlignments, which returns a
    ' list of ids.
    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Alignments to process ...", True)
    Dim AliLst As List(Of ObjectId) = Alignments.SelectAlignments()

    ' An empty selection ends the command before any transaction starts.
    If AliLst.Count <= 0 Then Return

    Dim Count As Integer = 0

    Using trans As Transaction = ActDbs.TransactionManager.StartTransaction()

      ' Model space is opened for write once and receives every new polyline.
      Dim MS As BlockTableRecord = SupExtDatabase.ModelSpace(ActDbs, OpenMode.ForWrite)

      For Each alioid As ObjectId In AliLst

        ' Alignments.GetPolyLine returns a new polyline that is not yet in the database, or
        ' Nothing, and Nothing is skipped.
        Dim Poly As Polyline = Alignments.GetPolyLine(alioid)
        If Not Poly Is Nothing Then
          ' SetDatabaseDefaults gives the new polyline the drawing's current layer, color and
          ' similar settings before it is appended.
          Poly.SetDatabaseDefaults()
          MS.AppendEntity(Poly)
          ' Registering the new object with the transaction makes the commit keep it.
          trans.AddNewlyCreatedDBObject(Poly, True)
          ' Only polylines actually appended are counted, and the total is echoed after the
          ' commit.
          Count += 1
        End If

      Next

      trans.Commit()

    End Using

    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of (" & Count & ") Polylines added to drawing.", True)

  End Sub

  '{==============================================================================}

  Public Sub GenCommand()
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

    Dim Filter As New List(Of TypedValue)
    ' Unlike ConvertEnts, plain arcs and lines are not accepted here; the vertex-pair loop below
    ' needs polyline-style vertices.
    Filter.Add(New TypedValue(DxfCode.Start, "AECC_FEATURE_LINE,LWPOLYLINE,POLYLINE"))
    Dim FilterList As New SelectionFilter(Filter.ToArray)
    Dim PrmRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(FilterList)
    If PrmRes.Status <> PromptStatus.OK Then Return

    Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction

      Dim AliSty As String = ""
      Dim LabSty As String = ""

      Dim doc As CivilDocument = CivilApplication.ActiveDocument

      Dim AliStyLst As New List(Of String)
      ' All alignment style names are collected and sorted alphabetically, so the numbered list
      ' shown by ListSelect is in name order.
      For Each Oid As ObjectId In doc.Styles.AlignmentStyles
        Dim Ent As AlignmentStyle = Oid.GetObject(OpenMode.ForRead)
        AliStyLst.Add(Ent.Name)
      Next
      AliStyLst.Sort()

      Dim StaOfsLst As New List(Of String)
      ' Label set style names are gathered the same way for the second list.
      For Each Oid As ObjectId In doc.Styles.LabelSetStyles.AlignmentLabelSetStyles
        Dim Ent As AlignmentLabelSetStyle = Oid.GetObject(OpenMode.ForWrite)
        StaOfsLst.Add(Ent.Name)
      Next
      StaOfsLst.Sort()

      ' ListSelect returns a one-based choice, hence the minus one: picking 3 selects
      ' AliStyLst(2).
      Dim AliStyRes As PromptIntegerResult = SupExtEditor.ListSelect(SupExtEditor.ActEdt, AliStyLst, "Alignment Style")
      ' Cancelling either style prompt skips all alignment creation, and the commit then changes
      ' nothing.
      If AliStyRes.Status = PromptStatus.OK Then
        AliSty = AliStyLst(AliStyRes.Value - 1)
        Dim LabStyRes = SupExtEditor.ListSelect(SupExtEditor.ActEdt, StaOfsLst, "Label Set Style")
        If LabStyRes.Status = PromptStatus.OK Then
          LabSty = StaOfsLst(LabStyRes.Value - 1)

          For Each oid As ObjectId In PrmRes.Value.GetObjectIds

            ' Each alignment is named "ALI" plus the source object's handle, so handle 2A3F gives
            ' ALI2A3F; handles are unique within a drawing.
            Dim AliNam As String = "ALI" & oid.Handle.ToString
            Dim Ent1 As Entity = oid.GetObject(OpenMode.ForWrite)

            ' The alignment is created with an empty site name, on the source entity's layer, with
            ' the chosen alignment and label set styles.
            Dim AliOid As ObjectId = Alignment.Create(doc, AliNam, "", Ent1.Layer, AliSty, LabSty)
            Dim AliObj As Alignment = AliOid.GetObject(OpenMode.ForWrite)

            ' The same object is opened again as a Curve so vertices and segment midpoints can be
            ' read from it.
            Dim Ent2 As Curve = oid.GetObject(OpenMode.ForRead)
            Dim bulges As List(Of Vertex3d) = GenFigures.GetData(Ent2)
            ' SupExtCurve.MidPoints gives one point per segment, so MidPnt(ii) must belong to the
            ' segment running from vertex ii to vertex ii+1.
            Dim MidPnt As List(Of Point3d) = SupExtCurve.MidPoints(Ent2)

            ' Each pair of consecutive vertices becomes one fixed alignment entity, so n vertices
            ' give n-1 entities.
            For ii As Integer = 0 To bulges.Count - 2
              Dim vert1 As Vertex3d = bulges(ii + 0)
              Dim vert2 As Vertex3d = bulges(ii + 1)

              ' A zero bulge on the first vertex of a pair marks a straight segment, added as a
              ' fixed line between the two vertices.
              If vert1.Bulge = 0.0 Then
                AliObj.Entities.AddFixedLine(vert1.Point, vert2.Point)
              Else
                ' A curved segment is rebuilt as the arc through its start vertex, its midpoint
                ' and its end vertex, which yields the radius and turning direction the fixed
                ' curve needs.
                Using arc As New CircularArc3d(vert1.Point, MidPnt(ii), vert2.Point)
                  ' The turning direction comes from ExtCircularArc.Clockwise applied to the
                  ' three-point arc.
                  AliObj.Entities.AddFixedCurve(arc.StartPoint, arc.EndPoint, arc.Radius, ExtCircularArc.Clockwise(arc))
                End Using
              End If

            Next ii

            ' The source entity, opened for write above, is erased once its alignment has been
            ' built.
            Ent1.Erase()

          Next oid

        End If
      End If

      Trans.Commit()

    End Using


  End Sub

  '{==============================================================================}

  Public Sub JoinMulti()

    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

    ' Only alignment lines and arcs are copied across; any other entity type falls into the empty
    ' branch below and is left out.
    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Warning: Currently Supports Fixed Curve & Line Segments Only !!!", True)

    Dim PnoOps As New PromptEntityOptions("" & vbLf & "DS> Primary Alignment: ")
    PnoOps.SetRejectMessage("" & vbLf & "DS> Selection Error !")
    ' The primary pick accepts only Civil 3D alignments.
    PnoOps.AddAllowedClass(GetType(Alignment), True)
    Dim PnoRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(PnoOps)
    If PnoRes.Status <> PromptStatus.OK Then Return

    Dim Filter As New List(Of TypedValue)
    Filter.Add(New TypedValue(DxfCode.Start, "AECC_ALIGNMENT"))
    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Alignments to Join ...", True)
    Dim FilterList As New SelectionFilter(Filter.ToArray)
    Dim PrmRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(FilterList)
    If PrmRes.Status <> PromptStatus.OK Then Return

    Dim SecLst As List(Of ObjectId) = New List(Of ObjectId)(PrmRes.Value.GetObjectIds)
    ' The primary is taken out of the join list so it is neither copied into itself nor erased
    ' with the secondaries at the end.
    If SecLst.Contains(PnoRes.ObjectId) Then SecLst.Remove(PnoRes.ObjectId)

    ' Lookup records, for each recreated tangent label, its new anchor location and the old
    ' label's anchor location.
    Dim Lookup As New Dictionary(Of ObjectId, Segment)
    Dim SegCnt As Integer = 0
    Dim LabCnt As Integer = 0
    Dim PntCnt As Integer = 0

    Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction

      Dim doc As CivilDocument = CivilApplication.ActiveDocument
      ' All station-offset label styles and marker styles are collected, but only the first of
      ' each is used, as a placeholder when a label is created; the real style is copied from the
      ' old label right after.
      Dim StaOfsStyleList As New List(Of ObjectId)
      For Each Oid As ObjectId In doc.Styles.LabelStyles.AlignmentLabelStyles.StationOffsetLabelStyles
        StaOfsStyleList.Add(Oid)
      Next
      Dim MarkerStyleList As New List(Of ObjectId)
      For Each Oid As ObjectId In doc.Styles.MarkerStyles
        MarkerStyleList.Add(Oid)
      Next

      ' ModFlg turns on once any recreated PI label had a bare "#" text override, and it triggers
      ' the second pass after all secondaries are merged.
      Dim ModFlg As Boolean = False

      Dim PnoObj As Alignment = PnoRes.ObjectId.GetObject(OpenMode.ForWrite)
      For Each alioid As ObjectId In SecLst

        Dim SecObj As Alignment = alioid.GetObject(OpenMode.ForWrite)
        ' Each line and arc of a secondary is appended to the primary as a fixed entity, rebuilt
        ' from its 2D end points lifted to 3D; arcs keep their radius and direction.
        For Each entity As AlignmentEntity In SecObj.Entities
          If TypeOf entity Is AlignmentArc Then
            Dim aliarc As AlignmentArc = entity
            PnoObj.Entities.AddFixedCurve(SupExtPoint2d.To3D(aliarc.StartPoint), SupExtPoint2d.To3D(aliarc.EndPoint), aliarc.Radius, aliarc.Clockwise)
            SegCnt += 1
          ElseIf TypeOf entity Is AlignmentLine Then
            Dim aliline As AlignmentLine = entity
            PnoObj.Entities.AddFixedLine(SupExtPoint2d.To3D(aliline.StartPoint), SupExtPoint2d.To3D(aliline.EndPoint))
            SegCnt += 1
          Else
            Dim gribble As Integer = 0
          End If
        Next
        ' The primary is updated before its base curve is read, so the vertex list includes the
        ' segments just added.
        PnoObj.Update()

        ' BasPnt holds the primary's base-curve vertices and is used to number PI labels by vertex
        ' position.
        Dim BasPnt As List(Of Point3d) = SupExtCurve.Points(PnoObj.BaseCurve)

        Dim OldLab As ObjectIdCollection = SecObj.GetAlignmentLabelIds()

        For Each LabOid As ObjectId In OldLab
          Dim Labent As Entity = LabOid.GetObject(OpenMode.ForRead)
          If TypeOf Labent Is StationOffsetLabel Then
            Dim SofLab As StationOffsetLabel = Labent
            Try
              ' A new station-offset label is created on the primary at the old anchor location;
              ' properties, text location, style and marker style are then copied from the old
              ' label.
              Dim idSta As ObjectId = StationOffsetLabel.Create(PnoObj.ObjectId, StaOfsStyleList.Item(0), MarkerStyleList.Item(0), SupExtPoint3d.To2D(SofLab.AnchorInfo.Location))
              Dim SofNew As StationOffsetLabel = idSta.GetObject(OpenMode.ForWrite)
              SofNew.SetPropertiesFrom(SofLab)
              SofNew.LabelLocation = SofLab.LabelLocation
              SofNew.StyleId = SofLab.StyleId
              SofNew.AnchorMarkerStyleId = SofLab.AnchorMarkerStyleId
              LabCnt += 1
            Catch ex As Exception
              SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Unable to recreate label at (" & SupExtPoint2d.ToStringXY(SofLab.Location, "0.00") & ")", True)
            End Try
          ElseIf TypeOf Labent Is AlignmentTangentLabel Then
            Dim TanLab As AlignmentTangentLabel = Labent
            ' FindEntity picks the primary's entity at the station nearest the old label's anchor,
            ' which is where the tangent label is recreated.
            Dim aliEnt As AlignmentEntity = FindEntity(PnoObj, TanLab.AnchorInfo.Location)
            Dim idSta As ObjectId = AlignmentTangentLabel.Create(aliEnt, TanLab.StyleId)
            Dim TanNew As AlignmentTangentLabel = idSta.GetObject(OpenMode.ForWrite)
            TanNew.SetPropertiesFrom(TanLab)
            TanNew.StyleId = TanLab.StyleId
            ' ResetLocation and Reset return the new label to its default placement on the new
            ' entity instead of keeping the old offset.
            TanNew.ResetLocation()
            TanNew.Reset()
            LabCnt += 1
            Dim seg As New Segment
            seg.BegPnt = TanNew.AnchorInfo.Location
            seg.EndPnt = TanLab.AnchorInfo.Location
            ' Each new label has a fresh ObjectId, so the dictionary key cannot repeat.
            Lookup.Add(TanNew.ObjectId, seg)
          ElseIf TypeOf Labent Is AlignmentPILabel Then
            Dim InfLab As AlignmentPILabel = Labent
            Dim aliEnt As AlignmentEntity = FindEntity(PnoObj, InfLab.AnchorInfo.Location)
            Dim idSta As ObjectId = Nothing
            ' PI labels can only be created for arc or line entities; for any other type idSta
            ' stays the null ObjectId, fails IsValid and is skipped.
            Select Case aliEnt.EntityType
              Case AlignmentEntityType.Arc
                Dim aliarc As AlignmentArc = aliEnt
                Dim idSta1 As ObjectId = AlignmentPILabel.Create(aliarc, InfLab.StyleId)
                idSta = idSta1
              Case AlignmentEntityType.Line
                Dim aliLine As AlignmentLine = aliEnt
                idSta = AlignmentPILabel.Create(aliLine, InfLab.StyleId)
            End Select

            If idSta.IsValid Then
              Dim InfNew As AlignmentPILabel = idSta.GetObject(OpenMode.ForWrite)
              ' Only the first text component of the label style is examined.
              Dim idHdl As ObjectId = InfNew.GetTextComponentIds()(0)
              Dim stcShd As Styles.LabelStyleTextComponent = idHdl.GetObject(OpenMode.ForWrite)
              Dim ovrHdl As String = InfNew.GetTextComponentOverride(idHdl)
              ' A bare "#" override is replaced by "#" plus the one-based position of the old
              ' anchor among the primary's vertices: an anchor equal to BasPnt(4) becomes "#5".
              ' When no vertex matches, the override is left as it is.
              If ovrHdl = "#" Then
                Dim PntIdx As Integer = BasPnt.IndexOf(InfLab.AnchorInfo.Location)
                If PntIdx > -1 Then InfNew.SetTextComponentOverride(stcShd.ObjectId, "#" & (PntIdx + 1))
                ' The flag is set whenever a "#" override was seen, even if no vertex matched.
                ModFlg = True
              End If
              LabCnt += 1
            End If

          Else
            Dim gribble1 As Integer = 0
          End If
        Next

      Next

      ' A final update after all secondaries ensures the base curve read in the second pass is
      ' complete.
      PnoObj.Update()

      If ModFlg Then
        Dim PntOid As ObjectId = ObjectId.Null
        ' The second pass works from a fresh vertex list and labels only interior vertices, so the
        ' first and last points are dropped.
        Dim BasPnt As List(Of Point3d) = SupExtCurve.Points(PnoObj.BaseCurve)
        Dim BasLst As New List(Of Point3d)(BasPnt.ToArray)
        ' The last item is removed before the first so the index of the last item is still correct
        ' when it is used; this needs at least two vertices.
        BasLst.RemoveAt(BasPnt.Count - 1)
        BasLst.RemoveAt(0)
        Dim OldLab As ObjectIdCollection = PnoObj.GetAlignmentLabelIds()
        ' Every interior vertex that already has a PI label is struck from the list, and the style
        ' of the first PI label found becomes the style for any new ones.
        For Each LabOid As ObjectId In OldLab
          Dim Labent As Object = LabOid.GetObject(OpenMode.ForRead)
          If TypeOf Labent Is AlignmentPILabel Then
            Dim InfLab As AlignmentPILabel = Labent
            If BasLst.Contains(InfLab.AnchorInfo.Location) Then BasLst.Remove(InfLab.AnchorInfo.Location)
            If PntOid.IsNull Then PntOid = InfLab.StyleId
          End If
        Next
        ' The remaining unlabelled interior vertices each get a PI label on the entity at that
        ' vertex's station, numbered with the same "#" override rule as above.
        If BasLst.Count > 0 Then
          For Each NewPnt As Point3d In BasLst
            Dim aliEnt As AlignmentEntity = FindEntity(PnoObj, NewPnt)
            Dim idSta As ObjectId = Nothing
            Select Case aliEnt.EntityType
              Case AlignmentEntityType.Arc
                Dim aliarc As AlignmentArc = aliEnt
                Dim idSta1 As ObjectId = AlignmentPILabel.Create(aliarc, PntOid)
                idSta = idSta1
              Case AlignmentEntityType.Line
                Dim aliLine As AlignmentLine = aliEnt
                idSta = AlignmentPILabel.Create(aliLine, PntOid)
            End Select
            If idSta.IsValid Then
              Dim InfNew As AlignmentPILabel = idSta.GetObject(OpenMode.ForWrite)
              Dim idHdl As ObjectId = InfNew.GetTextComponentIds()(0)
              Dim stcShd As Styles.LabelStyleTextComponent = idHdl.GetObject(OpenMode.ForWrite)
              Dim ovrHdl As String = InfNew.GetTextComponentOverride(idHdl)
              If ovrHdl = "#" Then
                Dim PntIdx As Integer = BasPnt.IndexOf(NewPnt)
                If PntIdx > -1 Then InfNew.SetTextComponentOverride(stcShd.ObjectId, "#" & (PntIdx + 1))
              End If
              LabCnt += 1
            End If
          Next
        End If
      End If

      Dim curdbs As Database = ActDbs()
      ' The point search runs only when the "DSCT_UPDATE" registered application exists in the
      ' drawing.
      If SupExtDatabase.HasAppId(curdbs, "DSCT_UPDATE") Then
        ' ResLst(1) declares a two-element array: the object type filter and the xdata application
        ' filter.
        Dim ResLst(1) As TypedValue
        Dim SrcSet As New List(Of ObjectId)
        ResLst.SetValue(New TypedValue(DxfCode.Start, "AECC_COGO_POINT"), 0)
        ResLst.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSCT_UPDATE"), 1)
        Dim PntFlt As New SelectionFilter(ResLst)
        ' SelectAll finds every COGO point in the drawing that carries "DSCT_UPDATE" xdata,
        ' without asking the user.
        Dim PntRes As PromptSelectionResult = SupExtEditor.ActEdt.SelectAll(PntFlt)
        If PntRes.Status = PromptStatus.OK Then
          For Each Oid As ObjectId In PntRes.Value.GetObjectIds
            Dim Ent As Entity = Oid.GetObject(OpenMode.ForWrite)
            ' The xdata array is read by position: item 0 is the application name, item 1 the
            ' "SO1" tag, and item 2 the alignment handle, which is the layout PointStaOfs writes.
            Dim ResBuf() As TypedValue = Ent.GetXDataForApplication("DSCT_UPDATE").AsArray
            Dim ResAlg As String = CStr(ResBuf(1).Value)
            If ResAlg = "SO1" Then
              Dim ResHdl As String = CStr(ResBuf(2).Value)
              ' The stored handle is turned back into an ObjectId, and only points tied to one of
              ' the joined secondaries are collected.
              Dim ResOid As ObjectId = SupExtObjectId.ObjMix2Oid(ResHdl)
              If SecLst.Contains(ResOid) Then SrcSet.Add(Oid)
            End If
          Next
          If SrcSet.Count > 0 Then
            '* -------- REAPPLY EXTENDED DATA --------
            Using Rbf As New ResultBuffer
              Rbf.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSCT_UPDATE"))
              Rbf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "SO1"))
              Rbf.Add(New TypedValue(DxfCode.ExtendedDataHandle, PnoRes.ObjectId.Handle))
              For Each Oid As ObjectId In SrcSet
                Dim Ent As Entity = Oid.GetObject(OpenMode.ForWrite)
                ' One result buffer is reused for every point, replacing its "DSCT_UPDATE" xdata
                ' so the point now refers to the primary's handle.
                Ent.XData = Rbf
                PntCnt += 1
              Next
            End Using
            '* -------- REAPPLY EXTENDED DATA --------
            AppCommand.ObjectUpdate(SrcSet)
          End If
        End If
      End If

      ' Secondaries are erased last, after their segments, labels and points have been moved, and
      ' in the same transaction so everything commits together.
      SupExtDatabase.ObjectErase(ActDbs, SecLst)

      Trans.Commit()

    End Using

    ' The totals count copied segments, recreated labels and repointed COGO points.
    SupExtEditor.EchoString(SupExtEditor.ActEdt, String.Format("DS> {0} Segments, {1} Labels, {2} Points Moved To Primary !!!", SegCnt, LabCnt, PntCnt), True)
    SupExtEditor.EchoString(SupExtEditor.ActEdt, "", True)

  End Sub

  '{==============================================================================}

  Public Sub LabelMove()
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

    ' App names the registry subkey that remembers the chosen method and offset.
    Dim App = "AliLabMov"

    ' Alignments.SelectAlignment returns an AlignInfo, and an invalid HorOid means nothing was
    ' picked.
    Dim AliInf As AlignInfo = Alignments.SelectAlignment()
    If AliInf.HorOid.IsValid = False Then Return

    Dim Filter As New List(Of TypedValue)
    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Labels to Move ...", True)
    ' Only station-offset labels can be selected for moving.
    Filter.Add(New TypedValue(DxfCode.Start, "AECC_STATION_OFFSET_LABEL"))
    Dim SymFlt As New SelectionFilter(Filter.ToArray)
    Dim SymRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SymFlt)
    If SymRes.Status <> PromptStatus.OK Then Return

    Dim MovOps As New PromptKeywordOptions("" & vbLf & "DS> Process Method: ")
    MovOps.Keywords.Add("Offset")
    MovOps.Keywords.Add("Segment")
    MovOps.AllowNone = True
    ' The method offered by default is the one used last time, or "Offset" on first use.
    MovOps.Keywords.[Default] = CStr(GenRegistry.RegGetValue("C3DTools", App, "PriOpt", "Offset"))
    Dim MovRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(MovOps)

    ' Only an OK or keyword result continues, and the chosen word is saved as next time's default.
    If MovRes.Status <> PromptStatus.OK And MovRes.Status <> PromptStatus.Keyword Then Return
    GenRegistry.RegPutValue("C3DTools", App, "PriOpt", MovRes.StringResult)

    Select Case MovRes.StringResult
      Case "Offset"
        Dim OfsOps As New PromptDoubleOptions("" & vbCrLf & "DS> Offset:")
        ' The offset default is the last value used, or 100.00 on first use.
        OfsOps.DefaultValue = GenRegistry.RegGetValue("C3DTools", App, "OfsVal", 100.00)
        Dim OfsRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(OfsOps)
        If OfsRes.Status <> PromptStatus.OK Then Return
        GenRegistry.RegPutValue("C3DTools", App, "OfsVal", OfsRes.Value)

        Using trans As Transaction = ActDbs.TransactionManager.StartTransaction
          For Each OffOid As ObjectId In SymRes.Value.GetObjectIds
            Dim OffObj As StationOffsetLabel = OffOid.GetObject(OpenMode.ForWrite)
            Dim OldSta As Double
            Dim OldOfs As Double
            ' The label's anchor is projected onto the alignment; Alignments.StationOffset takes
            ' northing (Y) before easting (X) and returns station and offset.
            If Alignments.StationOffset(AliInf.HorOid, OffObj.AnchorInfo.Location.Y, OffObj.AnchorInfo.Location.X, OldSta, OldOfs) Then
              Dim NewNor As Double
              Dim NewEas As Double
              ' The label text is placed at the same station but the entered offset: an anchor at
              ' station 150 with offset 12 and an entry of 100 puts the text at station 150,
              ' offset 100.
              If Alignments.PointLocation(AliInf.HorOid, OldSta, OfsRes.Value, NewNor, NewEas) Then
                ' The location is reset before the new text position is assigned.
                OffObj.ResetLocation()
                OffObj.LabelLocation = New Point3d(NewEas, NewNor, 0.00)
              End If
            End If
          Next
          trans.Commit()
        End Using

      Case "Segment"
        Dim SegOps As New PromptEntityOptions("" & vbLf & "DS> Select Segment: ")
        SegOps.SetRejectMessage("" & vbLf & "DS> Selection Error !")
        Dim SegRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(SegOps)
        If SegRes.Status <> PromptStatus.OK Then Return
        ' The picked point is snapped to the nearest point on the chosen object, and from there to
        ' that segment's endpoint and midpoint, which give a base point and a direction.
        Dim InsPnt As Point3d = SupExtEditor.ActEdt.Snap("_NEA", SegRes.PickedPoint)
        Dim BasPnt As Point3d = SupExtEditor.ActEdt.Snap("_END", InsPnt)
        Dim DirPnt As Point3d = SupExtEditor.ActEdt.Snap("_MID", InsPnt)

        'DS> Convert to WCS
        BasPnt = SupExtEditor.ConvertUCS2WCS(SupExtEditor.ActEdt, BasPnt)
        ' Both snap results are converted from the current UCS to WCS so they match the alignment
        ' coordinates.
        DirPnt = SupExtEditor.ConvertUCS2WCS(SupExtEditor.ActEdt, DirPnt)

        'DS> Extend
        Dim RefPnt As Point3d = SupExtMath.PntPolar(BasPnt, SupExtMath.Azimuth(BasPnt, DirPnt), SupExtMath.Distance(BasPnt, DirPnt, False) * 2, Double.MinValue)

        ' RefPnt is the point on the segment's line at twice the base-to-midpoint distance from
        ' the base point, the segment's far end for a straight segment: base (0,0) and midpoint
        ' (5,0) give (10,0).
        Using trans As Transaction = ActDbs.TransactionManager.StartTransaction
          For Each OffOid As ObjectId In SymRes.Value.GetObjectIds
            Dim OffObj As StationOffsetLabel = OffOid.GetObject(OpenMode.ForWrite)
            Dim OldSta As Double
            Dim OldOfs As Double
            ' In this branch the label's Location, not its anchor, is projected to find its
            ' station.
            If Alignments.StationOffset(AliInf.HorOid, OffObj.Location.Y, OffObj.Location.X, OldSta, OldOfs) Then
              Dim SegEas As Double
              Dim SegNor As Double
              ' Points at offset 0 and offset 1 at the same station define the line crossing the
              ' alignment at that station.
              If Alignments.PointLocation(AliInf.HorOid, OldSta, 0, SegNor, SegEas) Then
                Dim TmpBeg As New Point3d(SegEas, SegNor, 0)
                Dim RetEas As Double
                Dim RetNor As Double
                If Alignments.PointLocation(AliInf.HorOid, OldSta, 1, RetNor, RetEas) Then
                  Dim TmpEnd As New Point3d(RetEas, RetNor, 0)
                  Dim NewPnt As New Point3d
                  ' The label is moved only when that crossing line meets the segment's line;
                  ' NewPnt receives the intersection, and a result above zero means one was found.
                  If SupExtMath.PntIntDirDir(RefPnt, BasPnt, TmpBeg, TmpEnd, NewPnt) > 0 Then
                    OffObj.ResetLocation()
                    OffObj.LabelLocation = NewPnt
                  End If
                End If
              End If
            End If
          Next
          trans.Commit()
        End Using
    End Select

  End Sub

  '{==============================================================================}

  Public Sub LabelStaOfs()
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

    Dim AliInf As AlignInfo = Alignments.SelectAlignment()
    If AliInf.HorOid.IsValid = False Then Return

    '* -------- IDENTIFY SETTINGS --------
    Dim OfsPnt As New Point3d
    Dim LabPnt As New List(Of Point3d)
    '* -------- IDENTIFY SETTINGS --------

    Dim PrcOpt As String = CStr(GenRegistry.RegGetValue("C3DTools", "AliStaOfs", "PrcMod", "Block"))
    Dim BrkFlg As Boolean = False

    ' The command keeps asking until the user presses Enter or cancels at the main prompt.
    While Not BrkFlg

      ' Both collections are reset each round so points are never labelled twice.
      OfsPnt = New Point3d
      LabPnt = New List(Of Point3d)
      Dim EntOps As New PromptPointOptions("" & vbCrLf & "DS> {" & PrcOpt & " Mode} Pick Point or:")
      ' Only the opposite mode is offered as a keyword, which lets the user switch between the
      ' two.
      If PrcOpt = "Block" Then EntOps.Keywords.Add("Leader")
      If PrcOpt = "Leader" Then EntOps.Keywords.Add("Block")
      EntOps.Keywords.Add("Objects")
      EntOps.Keywords.Add("Points")
      EntOps.Keywords.Add("Random")
      EntOps.Keywords.Add("Vertices")
      EntOps.AllowNone = True
      Dim EntRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(EntOps)
      If EntRes.Status = PromptStatus.OK Then
        LabPnt.Add(EntRes.Value)
        ' In Leader mode a second point chosen with a rubber band from the first becomes the label
        ' text location.
        If PrcOpt = "Leader" Then
          Dim ObjOps As New PromptPointOptions("" & vbCrLf & "DS> Leader Second Point:")
          ObjOps.UseBasePoint = True
          ObjOps.BasePoint = EntRes.Value
          Dim ObjRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(ObjOps)
          If ObjRes.Status = PromptStatus.OK Then
            OfsPnt = ObjRes.Value
          End If
        End If

      ElseIf EntRes.Status = PromptStatus.Keyword Then

        Select Case EntRes.StringResult
          Case "Objects"
            ' The Objects keyword accepts any entity and labels the points SupExtEntity.Points
            ' returns for it.
            Dim SelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection
            If SelRes.Status = PromptStatus.OK Then
              Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                For Each ObjOid As ObjectId In SelRes.Value.GetObjectIds
                  Dim Ent As Entity = ObjOid.GetObject(OpenMode.ForRead)
                  LabPnt.AddRange(SupExtEntity.Points(Ent, 0.0).ToArray)
                Next
              End Using
            End If
          Case "Points"
            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
              SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Points ...", True)
              ' The Points keyword labels the locations of the selected COGO points.
              Dim PntLst As List(Of SurveyPoint) = Points.SelectPoints("")
              If PntLst.Count > 0 Then
                For Each Pnt As SurveyPoint In PntLst
                  LabPnt.Add(Pnt.Location)
                Next
              End If
              Trans.Commit()
            End Using
          Case "Random"
            Dim PntBrk As Boolean = False
            ' The Random keyword collects picks until one is not OK; repeated points are ignored,
            ' and each new one is marked with a temporary dot of color 4.
            While Not PntBrk
              Dim PntOps As New PromptPointOptions("" & vbCrLf & "DS> Pick Point:")
              PntOps.AllowNone = True
              Dim PntRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(PntOps)
              If PntRes.Status = PromptStatus.OK Then
                If Not LabPnt.Contains(PntRes.Value) Then
                  SupExtEditor.DrawDot(SupExtEditor.ActEdt, PntRes.Value, 4)
                  LabPnt.Add(PntRes.Value)
                End If
              Else
                PntBrk = True
              End If
            End While
          Case "Vertices"
            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
              ' The Vertices keyword labels the points of the selected alignment itself.
              Dim CurEnt As Entity = AliInf.HorOid.GetObject(OpenMode.ForRead)
              LabPnt.AddRange(SupExtEntity.Points(CurEnt, 0.0).ToArray)
            End Using
          ' Any other keyword is the Block/Leader switch: it becomes the new mode and is saved to
          ' the registry.
          Case Else
            PrcOpt = EntRes.StringResult
            GenRegistry.RegPutValue("C3DTools", "AliStaOfs", "PrcMod", PrcOpt)
        End Select

      ElseIf EntRes.Status = PromptStatus.Cancel Then
        BrkFlg = True
      ElseIf EntRes.Status = PromptStatus.None Then
        BrkFlg = True
      End If

      ' The style prompts and label creation run only in rounds that gathered points.
      If LabPnt.Count > 0 Then
        ' Temporary dots from Random mode are cleared before labels are placed.
        SupExtEditor.DrawClear(SupExtEditor.ActEdt)

        Using trans As Transaction = ActDbs.TransactionManager.StartTransaction

          Dim doc As CivilDocument = CivilApplication.ActiveDocument
          Dim LabStyLst As New List(Of String)
          Dim LabStyDic As New Dictionary(Of String, ObjectId)
          For Each Oid As ObjectId In doc.Styles.LabelStyles.AlignmentLabelStyles.StationOffsetLabelStyles
            Dim Ent As LabelStyle = Oid.GetObject(OpenMode.ForRead)
            ' Names map back to style ids, and the lists are sorted so ListSelect shows them
            ' alphabetically.
            LabStyDic.Add(Ent.Name, Oid)
            LabStyLst.Add(Ent.Name)
          Next
          LabStyLst.Sort()

          Dim MrkStyLst As New List(Of String)
          Dim MrkStyDic As New Dictionary(Of String, ObjectId)
          For Each Oid As ObjectId In doc.Styles.MarkerStyles
            Dim Ent As MarkerStyle = Oid.GetObject(OpenMode.ForRead)
            MrkStyDic.Add(Ent.Name, Oid)
            MrkStyLst.Add(Ent.Name)
          Next
          MrkStyLst.Sort()

          Dim LabStyRes As PromptIntegerResult = SupExtEditor.ListSelect(SupExtEditor.ActEdt, LabStyLst, "Label Style")
          If LabStyRes.Status = PromptStatus.OK Then
            Dim MrkStyRes As PromptIntegerResult = SupExtEditor.ListSelect(SupExtEditor.ActEdt, MrkStyLst, "Marker Style")
            If MrkStyRes.Status = PromptStatus.OK Then
              ' ListSelect answers are one-based, so the chosen index is reduced by one before the
              ' name lookup.
              Dim LabSty As ObjectId = LabStyDic(LabStyLst(LabStyRes.Value - 1))
              Dim MrkSty As ObjectId = MrkStyDic(MrkStyLst(MrkStyRes.Value - 1))
              For Each CurPnt As Point3d In LabPnt
                Dim OldSta As Double
                Dim OldOfs As Double
                ' A label is created only for points that project onto the alignment; the station
                ' and offset themselves are not used.
                If Alignments.StationOffset(AliInf.HorOid, CurPnt.Y, CurPnt.X, OldSta, OldOfs) Then
                  Dim SofOid As ObjectId = StationOffsetLabel.Create(AliInf.HorOid, LabSty, MrkSty, SupExtPoint3d.To2D(CurPnt))
                  ' In Block mode the label keeps the location it was given at creation.
                  If PrcOpt = "Leader" Then
                    Dim SOfObj As StationOffsetLabel = SofOid.GetObject(OpenMode.ForWrite)
                    ' Leader mode moves the text to the picked leader second point. Without one it
                    ' moves the text from the anchor in direction 45, as PntPolar reads it, by the
                    ' label's extent height: height 2.5 places it 2.5 units away.
                    SOfObj.LabelLocation = If(OfsPnt.IsEqualTo(Point3d.Origin), SupExtMath.PntPolar(CurPnt, 45, SupExtExtents3d.Height(SOfObj.GeometricExtents), Double.MinValue), OfsPnt)
                  End If
                End If
              Next
            End If
          End If

          trans.Commit()

        End Using

      End If

    End While

  End Sub

  '{==============================================================================}

  Public Sub PointInverse()

    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

    Dim Detected As Boolean = False
    ' One transaction spans the whole interactive loop and is committed when the loop ends.
    Using trans As Transaction = ActDbs.TransactionManager.StartTransaction

      '* -------- SELECT ALIGNMENT --------
      Dim AliInf As AlignInfo = Alignments.SelectAlignment()
      If AliInf.HorOid.IsValid Then

        '* -------- IDENTIFY SETTINGS --------
        Dim BrkFlg As Boolean = False
        '* -------- IDENTIFY SETTINGS --------

        While Not BrkFlg

          ' Points.SelectPoint returns a PickPoint whose ValPik shows a valid pick, with PntLoc
          ' holding the location and PntNam the name that is echoed.
          Dim ActPnt As PickPoint = Points.SelectPoint("DS> First Point:", New Point3d)
          If ActPnt.ValPik Then
            Dim SecPnt As PickPoint = Points.SelectPoint("DS> Second Point:", New Point3d)
            If SecPnt.ValPik Then
              Dim BegSta As Double
              Dim BegOfs As Double
              Dim EndSta As Double
              Dim EndOfs As Double
              ' Both points are projected onto the alignment; if either projection fails, nothing
              ' is drawn or reported for that pair.
              If Alignments.StationOffset(AliInf.HorOid, ActPnt.PntLoc.Y, ActPnt.PntLoc.X, BegSta, BegOfs) Then
                If Alignments.StationOffset(AliInf.HorOid, SecPnt.PntLoc.Y, SecPnt.PntLoc.X, EndSta, EndOfs) Then
                  Dim BegEas As Double
                  Dim BegNor As Double
                  Dim EndEas As Double
                  Dim EndNor As Double
                  ' The foot points at offset zero on the alignment are what get drawn, not the
                  ' picked points.
                  If Alignments.PointLocation(AliInf.HorOid, BegSta, 0, BegNor, BegEas) Then
                    If Alignments.PointLocation(AliInf.HorOid, EndSta, 0, EndNor, EndEas) Then
                      Dim BegPnt As New Point3d(BegEas, BegNor, 0.00)
                      Dim EndPnt As New Point3d(EndEas, EndNor, 0.00)
                      ' The two foot points get dots of color 8 and are joined by a line of color
                      ' 4.
                      SupExtEditor.DrawDot(SupExtEditor.ActEdt, BegPnt, 8)
                      SupExtEditor.DrawDot(SupExtEditor.ActEdt, EndPnt, 8)
                      SupExtEditor.DrawLine(SupExtEditor.ActEdt, BegPnt, EndPnt, 4)

                      SupExtEditor.EchoString(SupExtEditor.ActEdt, String.Format("{0}  N:{1:F4}  E:{2:F4}  S:{3:F4}  O:{4:F4}", ActPnt.PntNam, ActPnt.PntLoc.Y, ActPnt.PntLoc.X, BegSta, BegOfs), True)
                      ' The station difference is second minus first: stations 120.5 and 185.25
                      ' print 64.7500, and the value is negative when the second point lies
                      ' earlier on the alignment.
                      SupExtEditor.EchoString(SupExtEditor.ActEdt, String.Format("     Station Difference: {0:F4}", EndSta - BegSta), True)
                      SupExtEditor.EchoString(SupExtEditor.ActEdt, String.Format("{0}  N:{1:F4}  E:{2:F4}  S:{3:F4}  O:{4:F4}", SecPnt.PntNam, SecPnt.PntLoc.Y, SecPnt.PntLoc.X, EndSta, EndOfs), True)

                    End If
                  End If
                End If
              End If
              ' Detected is set whenever both picks are valid, even if the projection failed, so
              ' temporary graphics are cleared at the end.
              Detected = True
            Else
              BrkFlg = True
            End If
          Else
            BrkFlg = True
          End If

        End While

      End If

      trans.Commit()

    End Using

    If Detected Then
      SupExtEditor.DrawClear(SupExtEditor.ActEdt)
    End If

  End Sub

  '{==============================================================================}

  Public Sub PointStaOfs()
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

    ' App names the registry subkey that keeps the Yes/No answers for strings and doubles.
    Dim App = "AliPntUdp"

    Dim AliOps As New PromptEntityOptions("" & vbLf & "DS> Select Alignment: ")
    AliOps.SetRejectMessage("" & vbLf & "DS> Selection Error !")
    AliOps.AddAllowedClass(GetType(Alignment), True)
    Dim AliRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(AliOps)
    If AliRes.Status = PromptStatus.OK Then

      Dim StrOps As New PromptKeywordOptions("" & vbLf & "DS> Add UDP Strings")
      StrOps.Keywords.Add("Yes")
      StrOps.Keywords.Add("No")
      StrOps.AllowNone = True
      ' String UDPs default to Yes and double UDPs to No on first use.
      StrOps.Keywords.[Default] = CStr(GenRegistry.RegGetValue("C3DTools", App, "AddStr", "Yes"))
      Dim StrRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(StrOps)
      If StrRes.Status = PromptStatus.OK Or StrRes.Status = PromptStatus.Keyword Then
        Dim DblOps As New PromptKeywordOptions("" & vbLf & "DS> Add UDP Doubles")
        DblOps.Keywords.Add("Yes")
        DblOps.Keywords.Add("No")
        DblOps.AllowNone = True
        DblOps.Keywords.[Default] = CStr(GenRegistry.RegGetValue("C3DTools", App, "AddDbl", "No"))
        Dim DblRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(DblOps)
        If DblRes.Status = PromptStatus.OK Or DblRes.Status = PromptStatus.Keyword Then

          ' With both answers No nothing changes, though the answers are still saved below.
          If StrRes.StringResult = "No" AndAlso DblRes.StringResult = "No" Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Strings nor Doubles, nothing to do!", True)
          Else

            Dim Alignmnet As ObjectId = AliRes.ObjectId
            Using trans As Transaction = ActDbs.TransactionManager.StartTransaction

              Dim Alignment As Autodesk.Civil.DatabaseServices.Alignment = Alignmnet.GetObject(OpenMode.ForRead)

              SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select AeccCogo Points ...", True)
              Dim PntLst As List(Of SurveyPoint) = Points.SelectPoints("")

              If PntLst.Count > 0 Then

                Dim CtgNam As String = "C3DTools.Alignment"
                Dim AliCtg As UDPClassification = Nothing
                ' The point UDP classification "C3DTools.Alignment" is created if missing, then
                ' fetched by name.
                Dim CtgCol As UDPClassificationCollection = UDPClassificationCollection.GetPointUDPClassifications(ActDbs)
                If CtgCol.Contains(CtgNam) = False Then CtgCol.Add(CtgNam)
                AliCtg = CtgCol(CtgNam)

                Dim StaStr As UDPString = Nothing
                Dim OfsStr As UDPString = Nothing
                Dim StaDbl As UDPDouble = Nothing
                Dim OfsDbl As UDPDouble = Nothing

                ' Existing UDPs are matched by exact name: "Station" and "Offset" as strings,
                ' "StaDbl" and "OfsDbl" as doubles.
                For udp As Integer = 0 To AliCtg.UDPs.Count - 1
                  Dim MyUDP As Autodesk.Civil.DatabaseServices.UDP = AliCtg.UDPs(udp)
                  Select Case MyUDP.Name
                    Case "Station" : StaStr = MyUDP
                    Case "Offset" : OfsStr = MyUDP
                    Case "StaDbl" : StaDbl = MyUDP
                    Case "OfsDbl" : OfsDbl = MyUDP
                  End Select
                Next

                '* -------- STATION STRING --------
                If StrRes.StringResult = "Yes" Then
                  ' Missing string UDPs are created only when strings were requested, with an
                  ' empty default.
                  If StaStr Is Nothing Then
                    Using infos As New Autodesk.Civil.DatabaseServices.AttributeTypeInfoString("Station")
                      infos.Description = ""
                      infos.DefaultValue = String.Empty
                      infos.UseDefaultValue = True
                      StaStr = AliCtg.CreateUDP(infos)
                    End Using
                  End If
                  If OfsStr Is Nothing Then
                    Using infos As New Autodesk.Civil.DatabaseServices.AttributeTypeInfoString("Offset")
                      infos.Description = ""
                      infos.DefaultValue = String.Empty
                      infos.UseDefaultValue = True
                      OfsStr = AliCtg.CreateUDP(infos)
                    End Using
                  End If
                End If
                '* -------- STATION STRING --------

                '* --------- STATION DOUBLE --------
                If DblRes.StringResult = "Yes" Then
                  ' Missing double UDPs are created only when doubles were requested, with a
                  ' default of 0.00.
                  If StaDbl Is Nothing Then
                    Using infos As New Autodesk.Civil.DatabaseServices.AttributeTypeInfoDouble("StaDbl")
                      infos.Description = ""
                      infos.DefaultValue = 0.00
                      infos.UseDefaultValue = True
                      StaDbl = AliCtg.CreateUDP(infos)
                    End Using
                  End If
                  If OfsDbl Is Nothing Then
                    Using infos As New Autodesk.Civil.DatabaseServices.AttributeTypeInfoDouble("OfsDbl")
                      infos.Description = ""
                      infos.DefaultValue = 0.00
                      infos.UseDefaultValue = True
                      OfsDbl = AliCtg.CreateUDP(infos)
                    End Using
                  End If
                End If
                '* --------- STATION DOUBLE --------

                Dim OidLst As New List(Of ObjectId)
                For Each PntObj As SurveyPoint In PntLst
                  Dim CurPnt As CogoPoint = PntObj.ObjectId.GetObject(OpenMode.ForWrite)
                  '* -------- STATION STRING --------
                  If StaStr Is Nothing = False AndAlso OfsStr Is Nothing = False Then
                    '* ----- RESTORE INITIAL STATES -----
                    CurPnt.SetUDPValue(StaStr, "")
                    CurPnt.SetUDPValue(OfsStr, "")
                  End If
                  '* -------- STATION DOUBLE --------
                  If StaDbl Is Nothing = False AndAlso OfsDbl Is Nothing = False Then
                    CurPnt.SetUDPValue(StaDbl, 0.00)
                    CurPnt.SetUDPValue(OfsDbl, 0.00)
                  End If
                  OidLst.Add(PntObj.ObjectId)
                Next

                '* -------- REAPPLY EXTENDED DATA --------
                Dim curdbs As Database = ActDbs()
                ' The application name is registered before xdata that names it is attached.
                SupExtDatabase.RegAppAdd(curdbs, "DSCT_UPDATE")
                Using Rbf As New ResultBuffer
                  ' The xdata layout is: application name, the "SO1" tag, then the alignment's
                  ' handle; JoinMulti reads these items by position.
                  Rbf.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSCT_UPDATE"))
                  Rbf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "SO1"))
                  Rbf.Add(New TypedValue(DxfCode.ExtendedDataHandle, Alignmnet.Handle))
                  For Each Oid As ObjectId In OidLst
                    Dim Ent As Entity = Oid.GetObject(OpenMode.ForWrite)
                    ' Assigning XData replaces this application's xdata on the point, so a point
                    ' tagged earlier now refers to the newly chosen alignment.
                    Ent.XData = Rbf
                  Next
                End Using
                '* -------- REAPPLY EXTENDED DATA --------

                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing (" & OidLst.Count & ") Points ...", True)
                ' The tagged points are handed to AppCommand.ObjectUpdate.
                AppCommand.ObjectUpdate(OidLst)

              End If
              trans.Commit()
            End Using

          End If

          '* -------- SAVE SETTINGS FOR NEXT --------
          GenRegistry.RegPutValue("C3DTools", App, "AddDbl", DblRes.StringResult)
          GenRegistry.RegPutValue("C3DTools", App, "AddStr", StrRes.StringResult)
          '* -------- SAVE SETTINGS FOR NEXT --------

        End If
      End If

    End If
  End Sub


  '{==============================================================================}

  Public Sub RotatePts()

    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

    ' A single transaction spans the point selection, the alignment prompt and all the rotations.
    Using trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

      SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Points ...", True)
      Dim PntLst As List(Of SurveyPoint) = Points.SelectPoints("")
      If PntLst.Count > 0 Then
        Dim AlignInf As AlignInfo = Alignments.SelectAlignment
        If AlignInf.HorOid.IsValid Then
          For Each PntObj As SurveyPoint In PntLst
            Dim StaVal As Double
            Dim OfsVal As Double
            ' Each point is projected onto the alignment; points that do not project keep their
            ' rotation.
            If Alignments.StationOffset(AlignInf.HorOid, PntObj.Northing, PntObj.Easting, StaVal, OfsVal) Then
              Dim PntEas As Double
              Dim PntNor As Double
              If Alignments.PointLocation(AlignInf.HorOid, StaVal, 0, PntNor, PntEas) Then
                Dim BasPnt As New Point3d(PntEas, PntNor, 0.00)
                ' Direction is sampled 0.001 station units ahead of or behind the point's station.
                Dim MinSta As Double = StaVal - 0.001
                Dim MaxSta As Double = StaVal + 0.001
                ' When the look-ahead station is still within EndSta, the azimuth from the foot
                ' point to the point 0.001 ahead sets the rotation, converted to a math angle by
                ' GenMath.Azimuth2Math.
                If MaxSta <= AlignInf.EndSta Then
                  Dim DirEas As Double
                  Dim DirNor As Double
                  If Alignments.PointLocation(AlignInf.HorOid, MaxSta, 0, DirNor, DirEas) Then
                    Dim DirPnt As New Point3d(DirEas, DirNor, 0.00)
                    Dim PntAzm As Double = SupExtMath.Azimuth(BasPnt, DirPnt)
                    Dim PntMth As Double = GenMath.Azimuth2Math(PntAzm)
                    Points.SetRotation(PntObj, PntMth)
                  End If
                Else
                  ' Near the end the point 0.001 behind is used and 180 is added, so the rotation
                  ' still faces up-station: with EndSta 500, a point at 499.9995 uses station
                  ' 499.9985. Points whose station is not above 0.002 are left unchanged.
                  If MinSta > 0.001 Then
                    Dim DirEas As Double
                    Dim DirNor As Double
                    If Alignments.PointLocation(AlignInf.HorOid, MinSta, 0, DirNor, DirEas) Then
                      Dim DirPnt As New Point3d(DirEas, DirNor, 0.00)
                      Dim PntAzm As Double = SupExtMath.Azimuth(BasPnt, DirPnt) + 180
                      Dim PntMth As Double = GenMath.Azimuth2Math(PntAzm)
                      Points.SetRotation(PntObj, PntMth)
                    End If
                  End If
                End If
              End If
            End If

          Next
        End If

      End If

      trans.Commit()
    End Using

  End Sub

  '{==============================================================================}

  Public Sub SnapPoints()

    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

    Dim AliInf As AlignInfo = Alignments.SelectAlignment()
    If AliInf.HorOid.IsValid = False Then Return

    Dim PntLst As List(Of SurveyPoint) = Points.SelectPoints("")
    If PntLst.Count <= 0 Then Return

    Dim OfsOps As New PromptDoubleOptions("" & vbCrLf & "DS> Offset:")
    ' With the default offset of 0, the points are moved onto the alignment itself.
    OfsOps.DefaultValue = 0
    Dim OfsRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(OfsOps)
    If OfsRes.Status <> PromptStatus.OK Then Return

    Using trans As Transaction = ActDbs.TransactionManager.StartTransaction
      Dim NewLst As New List(Of SurveyPoint)
      For Each PntObj As SurveyPoint In PntLst
        Dim OldSta As Double
        Dim OldOfs As Double
        ' Each point keeps its station and takes the entered offset; points that fail to project
        ' or locate are left untouched.
        If Alignments.StationOffset(AliInf.HorOid, PntObj.Northing, PntObj.Easting, OldSta, OldOfs) Then
          Dim NewNor As Double
          Dim NewEas As Double
          If Alignments.PointLocation(AliInf.HorOid, OldSta, OfsRes.Value, NewNor, NewEas) Then
            PntObj.Northing = NewNor
            PntObj.Easting = NewEas
            NewLst.Add(PntObj)
          End If
        End If
      Next
      ' Only the changed points are passed to Points.Relocate, and only when there are any.
      If NewLst.Count > 0 Then Points.Relocate(NewLst)
      trans.Commit()
    End Using

  End Sub

  '{==============================================================================}

  Public Sub StaOffTrans(ByVal NumDim As Short)

    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

    '* -------- SELECT ALIGNMENT --------
    Dim AliInf As AlignInfo = Alignments.SelectAlignment()
    If AliInf.HorOid.IsValid Then

      Dim StaOps As New PromptDoubleOptions("" & vbCrLf & "DS> Station:")
      ' The station prompt defaults to the alignment's begin station; the offset prompt has no
      ' default.
      StaOps.DefaultValue = AliInf.BegSta
      Dim StaRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(StaOps)
      If StaRes.Status <> PromptStatus.OK Then Return

      Dim OfsOps As New PromptDoubleOptions("" & vbCrLf & "DS> Offset:")
      Dim OfsRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(OfsOps)
      If OfsRes.Status <> PromptStatus.OK Then Return

      Using trans As Transaction = ActDbs.TransactionManager.StartTransaction
        Dim NorVal As Double
        Dim EasVal As Double
        If Alignments.PointLocation(AliInf.HorOid, StaRes.Value, OfsRes.Value, NorVal, EasVal) Then
          Dim ComStr As String = ""
          ' The point is sent as "easting,northing" followed by a carriage return, formatted with
          ' the invariant culture so the decimal separator is always a period: easting 1234.5 and
          ' northing 678.25 send "1234.5,678.25".
          ComStr = ComStr & EasVal.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & NorVal.ToString(System.Globalization.CultureInfo.InvariantCulture)
          ComStr = ComStr & vbCr
          SupExtEditor.SendCommand(SupExtEditor.ActEdt, ComStr, False, True, True)
        End If
        trans.Commit()
      End Using

    End If

  End Sub

  '{==============================================================================}

  Public Sub ZoomSta()

    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

    Dim AliInf As AlignInfo = Alignments.SelectAlignment()
    If AliInf.HorOid.IsValid = False Then Return

    '* -------- IDENTIFY SETTINGS --------
    Dim BrkFlg As Boolean = False
    '* -------- IDENTIFY SETTINGS --------

    While Not BrkFlg
      Dim ValOps As New PromptDoubleOptions("" & vbCrLf & "DS> Station:")
      ' Pressing Enter at the station prompt ends the loop.
      ValOps.AllowNone = True
      Dim ValRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(ValOps)
      If ValRes.Status = PromptStatus.OK Then

        ' Only stations within the alignment's begin and end stations are zoomed to; others
        ' produce the range message.
        If GenDouble.Between(ValRes.Value, AliInf.BegSta, AliInf.EndSta) Then
          Dim LabNor As Double = 0.00
          Dim LabEas As Double = 0.00
          Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            If Alignments.PointLocation(AliInf.HorOid, ValRes.Value, 0.00, LabNor, LabEas) Then
              Dim LabPnt As New Point3d(LabEas, LabNor, 0.00)
              ' The view is centered on the alignment point at that station and marked with
              ' GrMarker.
              SupExtEditor.ZoomCenter(SupExtEditor.ActEdt, LabPnt, 0.00)
              SupExtEditor.GrMarker(LabPnt, 1)
            End If
            Trans.Commit()
          End Using
        Else
          SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Station Outside Range (" & AliInf.BegSta.ToString("0.00") & " > " & AliInf.EndSta.ToString("0.00") & ")", True)
        End If
      Else
        BrkFlg = True
      End If
    End While

  End Sub

  '{==============================================================================}

  Private Function FindEntity(ByVal AliObj As Autodesk.Civil.DatabaseServices.Alignment, ByVal ChkPnt As Point3d) As AlignmentEntity

    ' The point is snapped to the closest point on the alignment without extending it, and the
    ' entity is found from that point's station.
    Dim raw3d As Point3d = AliObj.GetClosestPointTo(ChkPnt, False)
    Dim lnoff As Double
    Dim lnsta As Double
    ' Alignment.StationOffset takes easting before northing, the reverse of the Alignments helper
    ' used elsewhere in this module.
    AliObj.StationOffset(raw3d.X, raw3d.Y, lnsta, lnoff)
    Return AliObj.Entities.EntityAtStation(lnsta)

  End Function

End Module
