' Three editor commands work on figures (feature lines, survey figures, polylines and similar
' curves). Site backs up, copies, moves or restores the site membership of feature lines. Snap
' pulls figure vertices onto nearby survey points and can grade the vertices between them.
' Statistics either draws dimensions and markers on each figure or fills a grid report with
' per-figure measures. Each command filters the selection by DXF type name, prompts for options,
' then does all edits in one transaction that is committed at the end.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports DotNetSupp
Imports Entity = Autodesk.AutoCAD.DatabaseServices.Entity

Partial Friend Module FigCmdUtils

    ''' <summary>
    ''' The selection filter admits only feature lines, so Copy and Move can cast each selected
    ''' object straight to FeatureLine. Backup and Restore still test the type before casting.
    ''' </summary>
    Public Sub Site()

        SetCommandHelp(ActEdt, "")

        ActEdt.WriteMessage("" & vbLf & "DS> Select Figures ...")

        '***************************
        '*** Select the entities ***
        Dim TypeValues As New List(Of TypedValue)
        ' DxfCode.Start matches the entity's DXF type name, so only objects of this exact type
        ' reach the selection set.
        TypeValues.Add(New TypedValue(DxfCode.Start, "AECC_FEATURE_LINE"))
        Dim SelFilter As New SelectionFilter(TypeValues.ToArray)
        '*** Get the actual selection ***
        Dim SelResult As PromptSelectionResult = ActEdt.GetSelection(SelFilter)
        ' A cancelled prompt or an empty pick leaves before any prompt for an action or any
        ' transaction is started.
        If SelResult.Status <> PromptStatus.OK Then Exit Sub

        '*************************
        '*** Get the function ***
        Dim PTKO As New PromptKeywordOptions("" & vbCrLf & "DS> Option ")
        PTKO.Keywords.Add("Backup")
        PTKO.Keywords.Add("Copy")
        PTKO.Keywords.Add("Move")
        PTKO.Keywords.Add("Restore")
        ' No default keyword is set, so the user must type one of the four options. Escape returns
        ' a non-OK status and the command ends with nothing changed.
        Dim ENTRes As PromptResult = ActEdt.GetKeywords(PTKO)
        If ENTRes.Status <> PromptStatus.OK Then
            Exit Sub
        End If

        '*****************************
        '*** Get the selection set ***
        '*****************************
        Dim SelSet As SelectionSet = SelResult.Value

        '*************************************
        '*** Start the transaction manager ***
        Dim DocDbs As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        ' One transaction covers every branch. The Id.GetObject calls below open objects through
        ' this top transaction, so they must stay inside this Using block.
        Using ActTrx As Transaction = DocDbs.TransactionManager.StartTransaction
            ' Upper-casing makes the Case labels match however the keyword text comes back.
            Select Case ENTRes.StringResult.ToUpper
                Case "BACKUP"
                    ' Restore reads the backup under the same application name, so the two
                    ' literals must stay identical or restored lines will find no record.
                    Dim AppIdNam As String = "DSGM_FEASITBAK"
                    '*** AppId ***
                    Dim ActDbs2 As Database = ActDbs()
                    ' The application name is registered in the database before any record is
                    ' written under it.
                    RegAppAdd(ActDbs2, AppIdNam)
                    For Each Id In SelSet.GetObjectIds
                        Dim Ent As Entity = Id.GetObject(OpenMode.ForWrite)
                        If TypeOf Ent Is FeatureLine Then
                            Dim Fla As FeatureLine = Ent
                            Dim ObjId As ObjectId = Fla.SiteId
                            ' Only feature lines that belong to a site get a backup record. A
                            ' feature line with no site yields an invalid SiteId and is skipped.
                            If ObjId.IsValid Then
                                Using rbf As New ResultBuffer
                                    ' A handle is stored rather than the ObjectId because handles
                                    ' persist with the drawing while ObjectIds change each
                                    ' session. Restore converts item 0 back into an ObjectId.
                                    rbf.Add(New TypedValue(DxfCode.Handle, ObjId.Handle))
                                    SupExtEntity.XRecordSet(Fla, AppIdNam, rbf)
                                End Using
                            End If
                        End If
                    Next
                ' Copy leaves each original in its current site and places a duplicate in the
                ' chosen site.
                Case "COPY"
                    '******************************
                    '*** Select the target site ***
                    Dim SiteNameIdCol As New Dictionary(Of String, ObjectId)
                    ' Both dictionaries are keyed by site name. Dictionary.Add throws if two sites
                    ' share a name, which would abort the command before anything moves.
                    Dim SiteNameDescCol As New Dictionary(Of String, String)
                    Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument
                    For Each Id As ObjectId In CivDoc.GetSiteIds
                        Dim Sit As Autodesk.Civil.DatabaseServices.Site = ActTrx.GetObject(Id, OpenMode.ForRead)
                        SiteNameDescCol.Add(Sit.Name, Sit.Description)
                        SiteNameIdCol.Add(Sit.Name, Sit.ObjectId)
                    Next
                    ' SelectItem lists names with their descriptions. A zero-length result is
                    ' treated as no choice, and the branch then does nothing.
                    Dim SelStr As String = SelectItem("Select Site", SiteNameDescCol, False)
                    If SelStr.Length > 0 Then
                        Dim SiteId As ObjectId = SiteNameIdCol.Item(SelStr)
                        For Each Id In SelSet.GetObjectIds
                            Dim Fte As FeatureLine = Id.GetObject(OpenMode.ForWrite)
                            ' The duplicate is created first and then moved, so the target site
                            ' receives the new object while the selected line stays where it was.
                            Dim NewId As ObjectId = SupExtEntity.Copy(Fte, Nothing)
                            FeatureLine.MoveToSite(NewId, SiteId)
                        Next
                    End If
                ' Move builds the same site list as Copy but relocates the selected feature lines
                ' themselves, creating no copies.
                Case "MOVE"
                    '******************************
                    '*** Select the target site ***
                    Dim SiteNameIdCol As New Dictionary(Of String, ObjectId)
                    Dim SiteNameDescCol As New Dictionary(Of String, String)
                    Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument

                    For Each Id As ObjectId In CivDoc.GetSiteIds
                        Dim Sit As Autodesk.Civil.DatabaseServices.Site = ActTrx.GetObject(Id, OpenMode.ForRead)
                        SiteNameDescCol.Add(Sit.Name, Sit.Description)
                        SiteNameIdCol.Add(Sit.Name, Sit.ObjectId)
                    Next
                    Dim SelStr As String = SelectItem("Select Site", SiteNameDescCol, False)
                    If SelStr.Length > 0 Then
                        Dim SiteId As ObjectId = SiteNameIdCol.Item(SelStr)
                        For Each Id In SelSet.GetObjectIds
                            ' MoveToSite is given the object id directly, so the entity does not
                            ' need to be opened here.
                            FeatureLine.MoveToSite(Id, SiteId)
                        Next
                    End If
                ' Restore only runs if the application name is registered in the drawing, which
                ' Backup does on its first use.
                Case "RESTORE"
                    Dim AppIdNam As String = "DSGM_FEASITBAK"
                    '*** AppId ***
                    If HasAppId(ActDbs(), AppIdNam) Then
                        Dim PTKO1 As New PromptKeywordOptions("" & vbCrLf & "DS> Delete Backup Information ")
                        PTKO1.Keywords.Add("Yes")
                        PTKO1.Keywords.Add("No")
                        ' The default is No, so pressing Enter keeps the backup record on each
                        ' line after the restore.
                        PTKO1.Keywords.Default = "No"
                        Dim ENTRes1 As PromptResult = ActEdt.GetKeywords(PTKO1)
                        ' Accepting the default with Enter also returns OK, so the restore still
                        ' proceeds.
                        If ENTRes1.Status = PromptStatus.OK Then
                            '*** This gets a bit tricky ***
                            '*** We need to move the figure back to the site ***
                            For Each Id In SelSet.GetObjectIds
                                Dim Ent As Entity = Id.GetObject(OpenMode.ForWrite)
                                If TypeOf Ent Is FeatureLine Then
                                    Dim Fla As FeatureLine = Ent
                                    ' The record holds the site handle written by Backup at index
                                    ' 0. It is turned back into the ObjectId of the original site.
                                    Dim ResBuf As ResultBuffer = SupExtEntity.XRecordGet(Fla, AppIdNam)
                                    Dim ObjId As ObjectId = SupExtResultBuffer.GetObjectId(ResBuf, 0)
                                    FeatureLine.MoveToSite(Id, ObjId)
                                    If ENTRes1.StringResult = "Yes" Then
                                        ' Assigning XData that holds only the application name is
                                        ' the AutoCAD way to remove that application's extended
                                        ' data from the entity.
                                        Fla.XData = New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, AppIdNam))
                                    End If
                                End If
                            Next
                        End If
                    End If
            End Select
            ' The count is the size of the selection, not the number of lines actually changed.
            ' For example, Backup on 5 lines where 2 have no site still reports 5 objects
            ' processed.
            EchoString(ActEdt, "DS> " & ENTRes.StringResult & " method complete, " & SelResult.Value.GetObjectIds.Length & " objects processed.", True)
            '*** Save the new objects to the database ***
            ActTrx.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Snap reads its tolerance and grade option from the history store and offers them as
    ''' defaults. It finds the nearest survey point for each vertex, and snaps the vertex when that
    ''' point is within tolerance. It can then grade the vertices between snapped ones and rewrites
    ''' only those figures that had at least one vertex snapped.
    ''' </summary>
    Public Sub Snap()

        SetCommandHelp(ActEdt, "")

        '*****************************************
        '*** History data field key application ***
        Const HstKeyApp As String = "FigSnpPts"

        '*******************************
        '*** Read the history fields ***
        Dim HstTolVal As Double = RegGetValue("C3DTools", HstKeyApp, "TolVal", 0.01)
        ' The defaults 0.01 and "No" apply when no history value has been saved yet.
        Dim HstGrdOpt As String = RegGetValue("C3DTools", HstKeyApp, "GrdOpt", "No")

        '*************************************
        '*** Start the transaction manager ***
        Dim CurDbs As Database = ActDbs()
        Using ActTrx As Transaction = CurDbs.TransactionManager.StartTransaction

            '*******************************************
            '*** Get the figure geometry back ........
            ActEdt.WriteMessage("" & vbLf & "DS> Select Figures ...")

            '*** Select the entities ***
            Dim TypeValues As New List(Of TypedValue)
            ' The DXF type filter accepts a comma-separated list, so a single TypedValue admits
            ' all these curve and figure types.
            TypeValues.Add(New TypedValue(DxfCode.Start, "ARC,AECC_AUTO_CORRIDOR_FEATURE_LINE,AECC_CATCHMENT,AECC_FEATURE_LINE,AECC_SVFIGURE,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
            Dim SelFilter As New SelectionFilter(TypeValues.ToArray)

            '*** Get the actual selection ***
            Dim SelResult As PromptSelectionResult = ActEdt.GetSelection(SelFilter)
            ' Exit Sub here disposes the transaction without Commit, which aborts it; nothing has
            ' been modified at this point.
            If SelResult.Status <> PromptStatus.OK Then Exit Sub

            '*** Get the tolerance ***
            Dim PrmDstOpt As New PromptDistanceOptions("" & vbCrLf & "DS> Snap Tolerance:")
            ' Zero is allowed, and with the inclusive test below a zero tolerance snaps only
            ' vertices that sit exactly on a survey point.
            PrmDstOpt.AllowZero = True
            PrmDstOpt.DefaultValue = HstTolVal
            Dim PrmDstRes As PromptDoubleResult = ActEdt.GetDistance(PrmDstOpt)
            If PrmDstRes.Status <> PromptStatus.OK Then Exit Sub

            '*** Option to grade the remaining points ***
            Dim PrmKeyOpt As New PromptKeywordOptions("" & vbCrLf & "DS> Grade Remaining Points:")
            PrmKeyOpt.Keywords.Add("Yes")
            PrmKeyOpt.Keywords.Add("No")
            PrmKeyOpt.Keywords.Default = HstGrdOpt
            Dim PrmKeyRes As PromptResult = ActEdt.GetKeywords(PrmKeyOpt)
            ' A typed keyword can come back as Keyword instead of OK, so both statuses count as a
            ' valid answer.
            If PrmKeyRes.Status <> PromptStatus.OK And PrmKeyRes.Status <> PromptStatus.Keyword Then Exit Sub

            '**************************************
            '*** Update the history fields ........
            Call RegPutValue("C3DTools", HstKeyApp, "TolVal", PrmDstRes.Value)
            Call RegPutValue("C3DTools", HstKeyApp, "GrdOpt", PrmKeyRes.StringResult)

            '****************************************
            '*** Process every entity in selection ***
            For Each MyPair As ObjectId In SelResult.Value.GetObjectIds
                Dim VtxChg As Boolean = False
                Dim Figure As Entity = ActTrx.GetObject(MyPair, OpenMode.ForWrite)
                ' The search box is grown by 1.1 times the tolerance so that survey points within
                ' tolerance of a vertex on the box edge are still fetched. For example, a
                ' tolerance of 0.5 passes 0.55 to ExpandBy.
                Dim FigExt As Extents3d = ExpandBy(Figure.GeometricExtents, PrmDstRes.Value * 1.1)
                '*********************************************
                '*** Get the survey points near the figure ***
                Dim SurPtsLst As List(Of SurveyPoint) = Points.GetCrossing(FigExt)
                '*** Get the list of vertices ***
                Dim VtxLst As List(Of Vertex3d) = GenFigures.GetData(Figure)
                Dim SnpIdx As New List(Of Integer)
                For Each FigPt In VtxLst
                    Dim SurPnt As Point3d = Nothing
                    ' Starting at Double.MaxValue means that, when no survey points were found,
                    ' the test below fails and the vertex is left alone.
                    Dim SurDst As Double = Double.MaxValue
                    For Each SurPtr In SurPtsLst
                        '*** Find the closest point ***
                        Dim SurPtrDst As Double = SupExtPoint3d.DistanceTo(FigPt.Point, SurPtr.Location, False)
                        ' The strict less-than test keeps the first point found when two points
                        ' are equally near.
                        If SurPtrDst < SurDst Then
                            SurPnt = SurPtr.Location
                            SurDst = SurPtrDst
                        End If
                    Next
                    ' The comparison is inclusive. With a tolerance of 0.5, a nearest point at
                    ' exactly 0.5 snaps, while one at 0.51 does not.
                    If SurDst <= PrmDstRes.Value Then
                        ' FigPt refers to the element in VtxLst, so setting its point changes the
                        ' list that SetData later writes back.
                        FigPt.Point = SurPnt
                        VtxChg = True
                        ' Vertices are visited in order, so SnpIdx holds snapped positions in
                        ' ascending order and each pair of neighbours brackets a run of unsnapped
                        ' vertices.
                        SnpIdx.Add(VtxLst.IndexOf(FigPt))
                    End If
                Next
                '*********************************
                '*** User wants to grade all: the vertices between two snapped ones by distance along the figure ...
                If PrmKeyRes.StringResult = "Yes" Then
                    Dim PntLst As List(Of Point3d) = VtxLst.Select(Function(Vtx) Vtx.Point).ToList()
                    For Idx = 1 To SnpIdx.Count - 1
                        PntLst.GradeAll(SnpIdx(Idx - 1), SnpIdx(Idx))
                    Next
                    ' The graded points are copied back into the vertex list by index, which
                    ' relies on PntLst keeping the same length and order as VtxLst.
                    For Idx = 0 To VtxLst.Count - 1
                        VtxLst(Idx).Point = PntLst(Idx)
                    Next
                End If
                '*********************************
                '*** Rewrite the figure if anything was fixed ...
                If VtxChg Then Call GenFigures.SetData(Figure, VtxLst)
            Next

            '*** Save the new objects to the database ***
            ActTrx.Commit()

        End Using

    End Sub

    ''' <summary>
    ''' Statistics takes the selected figures and one option. Label draws one annotation per figure
    ''' inside a transaction, using the label type last chosen as the default. Report computes size,
    ''' gap, segment and centroid values for each figure into a grid that is shown after the
    ''' transaction commits. The keyword eXit matches neither branch and ends the command, although
    ''' it is still stored as the next default.
    ''' </summary>
    Public Sub Statistics()

        SetCommandHelp(ActEdt, "")

        '*****************************************
        '*** History data field key application ***
        Const HstKeyApp As String = "FigExtInf"

        ActEdt.WriteMessage("" & vbLf & "DS> Select Figures ...")

        '*** Select the entities ***
        Dim TypeValues As New List(Of TypedValue)
        TypeValues.Add(New TypedValue(DxfCode.Start, "ARC,AECC_AUTO_CORRIDOR_FEATURE_LINE,AECC_CATCHMENT,AECC_FEATURE_LINE,AECC_SVFIGURE,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim SelFilter As New SelectionFilter(TypeValues.ToArray)

        '*** Get the actual selection ***
        Dim SelResult As PromptSelectionResult = ActEdt.GetSelection(SelFilter)
        If SelResult.Status <> PromptStatus.OK Then Exit Sub

        '*******************************
        '*** Get the preferred option ***
        Dim PrmKeyOpt As New PromptKeywordOptions("" & vbCrLf & "DS> Option:")
        PrmKeyOpt.Keywords.Add("Label")
        PrmKeyOpt.Keywords.Add("Report")
        PrmKeyOpt.Keywords.Add("eXit")
        ' The last primary option chosen becomes the default, falling back to Report when no
        ' history exists.
        PrmKeyOpt.Keywords.Default = RegGetValue("C3DTools", HstKeyApp, "PriOpt", "Report")
        Dim PrmKeyRes As PromptResult = ActEdt.GetKeywords(PrmKeyOpt)
        ' Unlike Snap, only an OK status continues here.
        If PrmKeyRes.Status <> PromptStatus.OK Then Exit Sub

        '*** Accumulate the object ids ***
        Dim ObjIdLst As New List(Of ObjectId)(SelResult.Value.GetObjectIds)

        '*************************************
        '*** Update the history field ........
        Call RegPutValue("C3DTools", HstKeyApp, "PriOpt", PrmKeyRes.StringResult)

        Select Case PrmKeyRes.StringResult
            Case "Label"
                '***************************************
                '*** Get the preferred label content ***
                Dim HstLabOpt As String = RegGetValue("C3DTools", HstKeyApp, "SecOpt", "Gapmax")
                Dim PrmKeyOpt1 As New PromptKeywordOptions("" & vbCrLf & "DS> Label:")
                PrmKeyOpt1.Keywords.Add("boxHgt")
                PrmKeyOpt1.Keywords.Add("boxWid")
                PrmKeyOpt1.Keywords.Add("Ctrpnt")
                PrmKeyOpt1.Keywords.Add("Gapmax")
                PrmKeyOpt1.Keywords.Add("segMin")
                PrmKeyOpt1.Keywords.Add("Segmax")
                PrmKeyOpt1.Keywords.Default = HstLabOpt
                Dim PrmKeyRes1 As PromptResult = ActEdt.GetKeywords(PrmKeyOpt1)
                If PrmKeyRes1.Status <> PromptStatus.OK Then Exit Sub

                '*** The current text size ***
                Dim TxtSiz As Double = TextSize(ActEdt())

                '*************************************
                '*** Update the history field ........
                Call RegPutValue("C3DTools", HstKeyApp, "SecOpt", PrmKeyRes1.StringResult)

                '*************************************
                '*** Start the transaction manager ***
                Using ActTrx As Transaction = ActDbs().TransactionManager.StartTransaction
                    '*************************
                    '*** The model storage ***
                    Dim MdlBlkRec As BlockTableRecord = ModelSpace(ActDbs(), OpenMode.ForWrite)

                    '******************************
                    '*** Initialise a progress ***
                    Call ProgressInit(ActEdt, "Processing:", ObjIdLst.Count)

                    ' Each figure gets exactly one annotation of the chosen kind, and the progress
                    ' meter advances once per figure.
                    For Each OjbId In ObjIdLst

                        '*** Get some other basic info ***
                        Dim Ent As Entity = OjbId.GetObject(OpenMode.ForRead)
                        Dim FigNam As String = GenFigures.GetNameDesc(Ent).Item1
                        Dim VtxLst As List(Of Point3d) = Vertex3dList.Points(GenFigures.GetData(Ent))
                        Dim FigExt As Extents3d = Ent.GeometricExtents

                        Select Case PrmKeyRes1.StringResult
                            Case "boxHgt"
                                ' The height dimension sits to the east of the box's right edge,
                                ' offset by five text heights. With a text size of 2.5, it is
                                ' drawn 12.5 units to the east.
                                Call AddDimAli(MdlBlkRec, FigExt.LowerRight.East(TxtSiz * 5), FigExt.UpperRight.East(TxtSiz * 5), "")
                            Case "boxWid"
                                ' The width dimension sits below the box's bottom edge, offset by
                                ' one text height.
                                Call AddDimAli(MdlBlkRec, FigExt.LowerLeft.South(TxtSiz), FigExt.LowerRight.South(TxtSiz), "")
                            Case "Ctrpnt"
                                ' This centroid method keeps the point inside the figure. A marker
                                ' is placed there with the figure name and its XYZ coordinates at
                                ' three decimals.
                                Dim VtxCnt As Point3d = VtxLst.Centroid(SupExtPoint3d.CentroidMethod.AlwaysInside)
                                Dim WrkVtx As Point3d = New Point3d(VtxCnt.X, VtxCnt.Y, VtxCnt.Z)
                                Dim MkrDat As New GeoMarker.MarkerData With
                                {.InsPnt = WrkVtx,
                                .TxtStr = FigNam,
                                .NotStr = VtxCnt.ToStringXYZ("F3")}
                                Dim MkrRef As ObjectId = GeoMarker.Add(MkrDat)
                                Dim MkrEnt As Entity = MkrRef.GetObject(OpenMode.ForWrite)
                            Case "Gapmax"
                                ' An argument of 1 asks for the widest gap and -1 for the
                                ' narrowest, matching the GapMax and GapMin report columns.
                                Dim GapPntPr As SupExtPoint3d.Point3dPair = GenFigures.FigGapMinMax(OjbId, 1)
                                Dim GapDimAl As AlignedDimension = AddDimAli(MdlBlkRec, GapPntPr.Item1, GapPntPr.Item2, "")
                                ' Dimse1 and Dimse2 suppress both extension lines, so only the
                                ' dimension line spans the measured pair.
                                GapDimAl.Dimse1 = True
                                GapDimAl.Dimse2 = True
                            Case "segMin"
                                ' An argument of -1 selects the shortest segment, while the Segmax
                                ' case passes 1 for the longest.
                                Dim SegPntPr As SupExtPoint3d.Point3dPair = GenFigures.FigSegMinMax(OjbId, -1)
                                Dim GapDimAl As AlignedDimension = AddDimAli(MdlBlkRec, SegPntPr.Item1, SegPntPr.Item2, "")
                                GapDimAl.Dimse1 = True
                                GapDimAl.Dimse2 = True
                            Case "Segmax"
                                Dim SegPntPr As SupExtPoint3d.Point3dPair = GenFigures.FigSegMinMax(OjbId, 1)
                                Dim GapDimAl As AlignedDimension = AddDimAli(MdlBlkRec, SegPntPr.Item1, SegPntPr.Item2, "")
                                GapDimAl.Dimse1 = True
                                GapDimAl.Dimse2 = True
                        End Select

                        '*** Progress bp ***
                        Call ProgressBump(ActEdt)

                    Next

                    Call ProgressStop(ActEdt)

                    '*************************************
                    '*** End the transaction manager ***
                    ActTrx.Commit()

                End Using

            Case "Report"

                '***********************
                '*** The report grid ***
                Using DgrVew As New System.Windows.Forms.DataGridView
                    DgrVew.AllowUserToAddRows = False
                    DgrVew.RowHeadersVisible = False
                    DgrVew.Columns.Add("COL000", "FigNam")
                    DgrVew.Columns.Add("COL001", "VtxCnt")
                    DgrVew.Columns.Add("COL002", "ClkWis")
                    DgrVew.Columns.Add("COL003", "BoxWid")
                    DgrVew.Columns.Add("COL004", "BoxHgt")
                    DgrVew.Columns.Add("COL005", "GapMin")
                    DgrVew.Columns.Add("COL006", "GapMax")
                    DgrVew.Columns.Add("COL007", "SegMin")
                    DgrVew.Columns.Add("COL008", "SegMax")
                    DgrVew.Columns.Add("COL009", "CtrPnt")
                    Using ActTrx As Transaction = ActDbs().TransactionManager.StartTransaction
                        '*************************
                        '*** The model storage ***
                        Dim MdlBlkRec As BlockTableRecord = ModelSpace(ActDbs(), OpenMode.ForWrite)

                        '******************************
                        '*** Initialise a progress ***
                        Call ProgressInit(ActEdt, "Processing:", ObjIdLst.Count)

                        For Each Id In ObjIdLst

                            '*** Get some other basic info ***
                            Dim Ent As Entity = Id.GetObject(OpenMode.ForRead)
                            Dim FigNam As String = GenFigures.GetNameDesc(Ent).Item1
                            Dim VtxLst As List(Of Point3d) = Vertex3dList.Points(GenFigures.GetData(Ent))
                            Dim FigExt As Extents3d = Ent.GeometricExtents
                            ' Each measure is called once with -1 and once with 1 to fill the Min
                            ' and Max columns, and the 2D distance of each point pair is formatted
                            ' to three decimals.
                            Dim GapMin As String = GenFigures.FigGapMinMax(Id, -1).Distance2D.ToString("F3")
                            Dim GapMax As String = GenFigures.FigGapMinMax(Id, 1).Distance2D.ToString("F3")
                            Dim SegMin As String = GenFigures.FigSegMinMax(Id, -1).Distance2D.ToString("F3")
                            Dim SegMax As String = GenFigures.FigSegMinMax(Id, 1).Distance2D.ToString("F3")
                            Dim FigCen As String = VtxLst.Centroid(SupExtPoint3d.CentroidMethod.AlwaysInside).ToStringXYZ("F3")
                            ' The values are passed in the same order as the columns added above,
                            ' so any new column must be added in both places.
                            DgrVew.Rows.Add(FigNam,
                                            VtxLst.Count,
                                            VtxLst.Clockwise,
                                            FigExt.Width.ToString("F3"),
                                            FigExt.Height.ToString("F3"),
                                            GapMin,
                                            GapMax,
                                            SegMin,
                                            SegMax,
                                            FigCen)

                            '*** Progress bp ***
                            Call ProgressBump(ActEdt)
                        Next

                        Call ProgressStop(ActEdt)

                        '*************************************
                        '*** End the transaction manager ***
                        ActTrx.Commit()

                    End Using

                    ' The grid is shown only after the transaction has committed, so no database
                    ' objects are held open while it is displayed.
                    Call PromptOutput(DgrVew)

                End Using
        End Select

    End Sub

End Module
