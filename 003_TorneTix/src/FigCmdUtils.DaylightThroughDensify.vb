' Figure editing commands, each driven by editor prompts and run inside database transactions on
' the active drawing. The daylight command turns an open curve into a list of vertices and builds
' one offset segment per vertex with SupExtPoint3d.Bisectors. It slopes each segment's end up or
' down and clips it where it meets a chosen surface, then joins the ends into a 3D polyline and
' hands it to CivFeature.FeatureAdd. The vertex delete and densify commands read and rewrite a
' figure's vertex list through GenFigures.GetData and SetData, and the label command erases
' general segment labels whose FeatureId is one of the selected objects. Daylight and densify
' settings persist in the registry under C3DTools between runs.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports TorneTix.Alignments
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil.DatabaseServices

Partial Module FigCmdUtils

    ''' <summary>
    ''' Loops on a figure prompt whose keywords change the settings; the loop ends only on Cancel or
    ''' after one figure has been picked, whether or not a daylight line was built.
    ''' </summary>
    Public Sub Daylight()

        SupExtEditor.DrawClear(SupExtEditor.ActEdt)
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        'Command Inputs
        Dim CmdEnd As Boolean = False
        ' Registry subkey under C3DTools that holds this command's five settings.
        Dim CmdSno As String = "FigDrwDay"

        'Local Variables
        Dim End_Obj As ObjectId = ObjectId.Null
        ' Cut and fill slopes are percentages; they are divided by 100 when applied, so 25 means a
        ' rise of 0.25 per unit of offset.
        Dim Cut_Slp As Double = CDbl(DotNetSupp.GenRegistry.RegGetValue("C3DTools", CmdSno, "CutSlp", 25.0#))
        Dim Fil_Slp As Double = CDbl(DotNetSupp.GenRegistry.RegGetValue("C3DTools", CmdSno, "FilSlp", 25.0#))
        ' A densify value of exactly 0 means the figure's own points are used unchanged.
        Dim Den_Val As Double = CDbl(DotNetSupp.GenRegistry.RegGetValue("C3DTools", CmdSno, "DenVal", 0.0#))
        ' Holds "None", "Up" or "Down"; only "None" lets the surface decide between cut and fill.
        Dim Ove_Tag As String = CStr(DotNetSupp.GenRegistry.RegGetValue("C3DTools", CmdSno, "OvrDir", "None"))
        Dim Prj_Tag As String = CStr(DotNetSupp.GenRegistry.RegGetValue("C3DTools", CmdSno, "PrjLin", "Yes"))

        'Get Figure
        While CmdEnd = False

            ' Echoes the current settings on every pass, so a keyword change shows up before the
            ' next prompt.
            SupExtEditor.EchoString(SupExtEditor.ActEdt, String.Format("DS> Cut:{0}, Fill:{1}, Densify:{2}, Override:{3}, Projections:{4}", _
                                            Cut_Slp.ToString("0.0000"), Fil_Slp.ToString("0.0000"), Den_Val.ToString("0.00"), Ove_Tag, Prj_Tag), True)
            Dim GetEnt As New PromptEntityOptions(vbCrLf & "DS> Open Figure:")
            GetEnt.Keywords.Add("Cut")
            GetEnt.Keywords.Add("Fill")
            GetEnt.Keywords.Add("Densify")
            GetEnt.Keywords.Add("Override")
            GetEnt.Keywords.Add("Projections")
            ' With AllowNone, pressing Enter returns PromptStatus.None, which no branch below
            ' handles, so the loop simply prompts again.
            GetEnt.AllowNone = True
            GetEnt.SetRejectMessage(vbCrLf & "DS> Select a curve figure.")
            ' False turns off exact matching, so any type derived from Curve is accepted.
            GetEnt.AddAllowedClass(GetType(Curve), False)

            'Figures only
            Dim FilterList As New List(Of TypedValue)
            FilterList.Add(New TypedValue(CInt(DxfCode.Start), "ARC,AECC_AUTO_CORRIDOR_FEATURE_LINE,AECC_CATCHMENT,AECC_FEATURE_LINE,AECC_SVFIGURE,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
            Dim Sel_Res As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(GetEnt)
            If Sel_Res.Status = PromptStatus.OK Then
                ' One transaction covers surface selection, geometry building, the polyline and
                ' the projection group; it is committed at the end even when the surface or figure
                ' is rejected.
                Using Acad_Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Dim MdlSpc_Rec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

                    'Get Surface
                    Dim Sur_Inf As Surfaces.SurfaceInfo = Surfaces.EditorSelect()
                    ' If the surface selection fails, nothing is built but the transaction still
                    ' commits and the command ends.
                    If Sur_Inf.ValRes Then
                        Dim DumFeature As Curve = CType(Sel_Res.ObjectId.GetObject(OpenMode.ForWrite), Curve)
                        ' Geometry is worked on a clone so the figure is not changed; the Using
                        ' block disposes the clone, which is never added to the database.
                        Using DumCurve As Curve = DumFeature.Clone
                            ' Closed curves are rejected with a message, and the command still
                            ' ends.
                            If Not DumCurve.Closed Then
                                Dim DumVerts As New List(Of Point3d)
                                ' The undensified points are kept so that projection lines can be
                                ' limited to the figure's own vertices further down.
                                Dim CurPnts As List(Of Point3d) = SupExtCurve.Points(DumCurve)
                                If Den_Val = 0.0# Then
                                    'Not Densified
                                    DumVerts.AddRange(CurPnts.ToArray)
                                Else
                                    'Densify
                                    DumVerts = SupExtCurve.Densified(DumCurve, Den_Val)
                                End If

                                'Get Side Using Figure
                                Dim GetSid As New PromptPointOptions(vbCrLf & "DS> Pick Side:")
                                ' The picked point sets both the side and the offset width.
                                Dim SidRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(GetSid)
                                If SidRes.Status = PromptStatus.OK Then
                                    Dim StartTime As DateTime = Now
                                    Dim LinDis As Double
                                    Dim LinOff As Double
                                    ' LinOff's sign tells the side: a negative offset is reported
                                    ' as Left, any other as Right.
                                    SupExtCurve.PointDistOffset(DumCurve, SidRes.Value, LinDis, LinOff)
                                    Dim SidTag As String = IIf(LinOff < 0.0#, "Left", "Right")
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> [" & SidTag & "] Building ... ", False)

                                    'Start Point

                                    'Create Initial Offset Distance
                                    Dim StaDis As Double = SupExtMath.Distance(DumVerts(0), SidRes.Value, False)

                                    'Get Bisector Lines
                                    Dim End_IDs As New List(Of ObjectId)

                                    ' The last argument is True when the pick lies on the right,
                                    ' which tells Bisectors which side to offset toward.
                                    Dim SegLst As List(Of Segment) = SupExtPoint3d.Bisectors(DumVerts, StaDis, LinOff > 0.0#)

                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> [" & SidTag & "] Building, Projecting ... ", False)

                                    'Project Segment End To Surface
                                    Dim ProLst As New List(Of Segment)
                                    For Each DumSeg As Segment In SegLst
                                        Dim BegPnt As Point3d = DumSeg.BegPnt
                                        Dim EndPnt As Point3d = DumSeg.EndPnt

                                        ' The end's new elevation starts from the Z that Bisectors
                                        ' gave the segment end.
                                        Dim RelEle As Double = EndPnt.Z
                                        If Ove_Tag = "None" Then
                                            'Along Profile
                                            Dim CurSur As Double = Surfaces.ElevAtPoint(DumSeg.BegPnt, Sur_Inf.SurNam)

                                            'Offset End 
                                            If CurSur > -32767.0# Then

                                                ' Surface above the segment start means cut: with
                                                ' StaDis 10 and Cut_Slp 25 the end rises by 10 *
                                                ' 0.25 = 2.5; otherwise fill lowers it by StaDis *
                                                ' Fil_Slp / 100. A surface value of -32767 or below
                                                ' leaves the Z unchanged.
                                                If CurSur > DumSeg.BegPnt.Z Then
                                                    'Cut
                                                    RelEle += (StaDis * (Cut_Slp / 100.0#))
                                                Else
                                                    'Fill
                                                    RelEle -= (StaDis * (Fil_Slp / 100.0#))
                                                End If
                                            End If
                                        ElseIf Ove_Tag = "Up" Then
                                            ' Up and Down force the cut or fill slope without
                                            ' reading the surface elevation.
                                            RelEle += (StaDis * (Cut_Slp / 100.0#))
                                        ElseIf Ove_Tag = "Down" Then
                                            RelEle -= (StaDis * (Fil_Slp / 100.0#))
                                        End If

                                        ' Applies the sloped elevation to EndPnt before it is used
                                        ' as the far end of the surface intersection test.
                                        SupExtPoint3d.SetElevAbsolute(EndPnt, RelEle)

                                        'Make Sure Surface Is Max Elevation
                                        Dim DumInt As Point3d = Surfaces.Intersection(Sur_Inf.SurNam, BegPnt, EndPnt)

                                        ' A default Point3d means no intersection was found; only
                                        ' when one is found does the segment end move to where the
                                        ' sloped line meets the surface.
                                        If Not DumInt.Equals(New Point3d) Then
                                            DumSeg.EndPnt = DumInt
                                        End If

                                        ' Segments are kept in Bisectors order, which later sets
                                        ' the vertex order of the daylight polyline.
                                        ProLst.Add(DumSeg)

                                    Next

                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> [" & SidTag & "] Building, Projecting, Edging ... ", False)

                                    'Edge Segment End Points, Curve
                                    Dim EdgPnts As New List(Of Point3d)
                                    For Each DumSeg As Segment In ProLst
                                        ' Contains uses exact point equality, so only segments
                                        ' starting on one of the figure's own points get a
                                        ' projection line; segments from densified points do not.
                                        If Prj_Tag = "Yes" And CurPnts.Contains(DumSeg.BegPnt) Then
                                            Dim DumID As ObjectId = SupExtBlockRec.AddLine(MdlSpc_Rec, DumSeg.BegPnt, DumSeg.EndPnt)
                                            End_IDs.Add(DumID)
                                        End If

                                        ' Every segment contributes its end to the edge, densified
                                        ' ones included.
                                        EdgPnts.Add(DumSeg.EndPnt)
                                    Next

                                    'End Points
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> [" & SidTag & "] Building, Projecting, Edging, Drawing ... ", False)

                                    ' The edge points are already in order along the figure, one per
                                    ' vertex, so they are not sorted.

                                    Using DayPl3D As Polyline3d = New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(EdgPnts), False)
                                        ' Defaults are set first and then overridden by the
                                        ' figure's properties on the next line.
                                        DayPl3D.SetDatabaseDefaults()

                                        ' The new polyline takes its entity properties from the
                                        ' cloned figure.
                                        DayPl3D.SetPropertiesFrom(DumCurve)

                                        MdlSpc_Rec.AppendEntity(DayPl3D)
                                        Acad_Trans.AddNewlyCreatedDBObject(DayPl3D, True)

                                        ' The ObjectId is kept because the later step runs after
                                        ' this transaction has committed.
                                        End_Obj = DayPl3D.ObjectId

                                    End Using

                                    ' Projection lines are grouped only when the option is on and
                                    ' at least one line was drawn.
                                    If Prj_Tag = "Yes" AndAlso End_IDs.Count > 0 Then
                                        ' The group's dictionary key comes from DotNetSupp's
                                        ' date-time key.
                                        Dim GroTag As String = DotNetSupp.GenDateTime.DateTimeKey(Nothing)
                                        Dim SpcDic As DBDictionary = CType(SupExtDatabase.ActDbs.GroupDictionaryId.GetObject(OpenMode.ForWrite), DBDictionary)
                                        Dim NewGro As New Group("Added: " & Format(Now, ""), True)
                                        ' The group goes into the group dictionary before it is
                                        ' registered with the transaction, and lines are appended
                                        ' only after both.
                                        SpcDic.SetAt(GroTag, NewGro)
                                        Acad_Trans.AddNewlyCreatedDBObject(NewGro, True)

                                        NewGro.Append(SupExtObjectId.ToCollection(End_IDs))

                                    End If

                                    ' Reports the elapsed time since the side was picked.
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> [" & SidTag & "] Building, Projecting, Edging, Drawing ... " & Now.Subtract(StartTime).TotalSeconds.ToString("0.0000 Seconds"), True)
                                    ' Lets the application process pending events before the loop
                                    ' exits.
                                    DotNetSupp.GenSystem.DoEvents()

                                End If
                            Else
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Selected Figure Closed !!!", True)
                            End If
                        End Using
                    Else
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Error Selecting Surface !!!", True)
                    End If
                    Acad_Trans.Commit()
                End Using

                ' End_Obj stays Null unless the daylight polyline was created, so failed paths
                ' skip this step.
                If End_Obj.IsValid Then
                    Using Acad_Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        ' Runs in its own transaction after the first commit, so the polyline is
                        ' already in the database.
                        CivFeature.FeatureAdd(End_Obj, "", "Standard", Nothing)
                        Acad_Trans.Commit()
                    End Using
                End If

                ' Any completed figure selection ends the command; to daylight another figure the
                ' command is run again.
                CmdEnd = True

            ElseIf Sel_Res.Status = PromptStatus.Keyword Then

                ' Each keyword updates one setting and saves it to the registry, then the loop
                ' prompts again with the new values shown.
                Select Case Sel_Res.StringResult
                    Case "Cut"
                        ' The slope is saved only when GetSlope returns True.
                        If ComSupport.GetSlope(SupExtEditor.ActEdt, "Cut Value", Cut_Slp) Then
                            DotNetSupp.GenRegistry.RegPutValue("C3DTools", CmdSno, "CutSlp", Cut_Slp)
                        End If
                    Case "Fill"
                        If ComSupport.GetSlope(SupExtEditor.ActEdt, "Fill Value", Fil_Slp) Then
                            DotNetSupp.GenRegistry.RegPutValue("C3DTools", CmdSno, "FilSlp", Fil_Slp)
                        End If
                    Case "Densify"
                        Dim GetDen As New PromptDoubleOptions(vbCrLf & "DS> Densify Target:")
                        ' Zero is allowed because it is the value that turns densifying off.
                        GetDen.AllowZero = True
                        GetDen.AllowNone = True
                        ' Offering the current value as default lets Enter keep it.
                        GetDen.DefaultValue = Den_Val
                        Dim DenVal As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(GetDen)
                        If DenVal.Status = PromptStatus.OK Then
                            Den_Val = DenVal.Value
                            DotNetSupp.GenRegistry.RegPutValue("C3DTools", CmdSno, "DenVal", Den_Val)
                        End If
                    Case "Override" 'Project End
                        Dim GetAng As New PromptKeywordOptions(vbCrLf & "DS> Override:")
                        GetAng.Keywords.Add("Up")
                        GetAng.Keywords.Add("Down")
                        GetAng.Keywords.Add("None")
                        ' The current override is the default, so Enter keeps it.
                        GetAng.Keywords.Default = Ove_Tag
                        GetAng.AllowNone = True
                        Dim SlpRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(GetAng)
                        ' Both OK (default taken) and Keyword (a choice typed) are accepted as a
                        ' new value.
                        If SlpRes.Status = CInt(PromptStatus.OK) Or SlpRes.Status = CInt(PromptStatus.Keyword) Then
                            Ove_Tag = SlpRes.StringResult
                            DotNetSupp.GenRegistry.RegPutValue("C3DTools", CmdSno, "OvrDir", Ove_Tag)
                        End If
                    Case "Projections"
                        ' Flips between "Yes" and "No" with no further prompt.
                        Prj_Tag = IIf(Prj_Tag = "Yes", "No", "Yes")
                        'Add to group or not
                        DotNetSupp.GenRegistry.RegPutValue("C3DTools", CmdSno, "PrjLin", Prj_Tag)
                End Select

            ElseIf Sel_Res.Status = PromptStatus.Cancel Then
                ' Cancel leaves the loop without building anything.
                CmdEnd = True
            End If
        End While
    End Sub

    ''' <summary>
    ''' Ends when VertexFigure yields Nothing or when the point prompt returns anything but OK, and
    ''' then reports how many vertices were removed.
    ''' </summary>
    Public Sub Delete()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        ' Each picked point removes the figure vertex nearest to it in plan; Enter ends.
        Dim FigRes As PromptEntityResult = VertexFigure()
        If FigRes Is Nothing Then Exit Sub
        Dim DelCnt As Integer = 0
        Do
            Dim PntRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(New PromptPointOptions(vbCrLf & "DS> Vertex to Delete:"))
            If PntRes.Status <> PromptStatus.OK Then Exit Do
            ' Each deletion has its own transaction, so every removal is committed before the next
            ' pick.
            Using ComTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim FigEnt As Autodesk.AutoCAD.DatabaseServices.Entity = FigRes.ObjectId.GetObject(OpenMode.ForWrite)
                ' The vertex list is read again on each pass, so it reflects earlier deletions.
                Dim FigVtx As List(Of Vertex3d) = GenFigures.GetData(FigEnt)
                ' A figure with two vertices refuses further deletion and the loop keeps
                ' prompting.
                If FigVtx.Count > 2 Then
                    ' VertexNearest returns the index of the vertex to remove; the shortened list
                    ' is written back whole.
                    FigVtx.RemoveAt(VertexNearest(FigVtx, PntRes.Value))
                    GenFigures.SetData(FigEnt, FigVtx)
                    DelCnt += 1
                Else
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> A Figure Keeps At Least Two Vertices !!!", True)
                End If
                ComTrans.Commit()
            End Using
        Loop
        ' The count includes only removals that actually happened, not refused picks.
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Vertices Deleted: " & CStr(DelCnt), True)
    End Sub

    ''' <summary>
    ''' Deletes Common Figure Labels ( General Segment Labels Only )
    ''' </summary>
    ''' <remarks>
    ''' <para>TorneTix.FigCmdUtils.DeleteLabels()</para>
    ''' </remarks>
    Public Sub DeleteLabels()

        'Update Command Help
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        'Select Figures

        'Build selection set filter list object
        Dim FilterList As New List(Of TypedValue)

        'Only figures
        FilterList.Add(New TypedValue(CInt(DxfCode.Start), "ARC,AECC_AUTO_CORRIDOR_FEATURE_LINE,AECC_CATCHMENT,AECC_FEATURE_LINE,AECC_SVFIGURE,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))

        'Build selection set filter object
        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")

        ' Only the listed DXF entity types can be picked as figures.
        Dim DumFil As New SelectionFilter(FilterList.ToArray)

        'Get selection set
        Dim CurSet As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(DumFil)
        ' Anything but OK from the selection ends the command silently.
        If CurSet.Status = PromptStatus.OK Then

            Dim LabFilter As New List(Of TypedValue)
            LabFilter.Add(New TypedValue(CInt(DxfCode.Start), "AECC_GENERAL_SEGMENT_LABEL"))
            Dim LabFil As New SelectionFilter(LabFilter.ToArray)

            'Get All Labels
            Dim LabSet As PromptSelectionResult = SupExtEditor.ActEdt.SelectAll(New SelectionFilter(LabFilter.ToArray))

            ' SelectAll leaves Value as Nothing when the drawing has no general segment labels.
            If Not IsNothing(LabSet.Value) Then

                ' Selected ids are copied into a list so each label's FeatureId can be matched
                ' with Contains.
                Dim FigIds As New List(Of ObjectId)

                Using ComTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    For Each CurFea As ObjectId In CurSet.Value.GetObjectIds
                        FigIds.Add(CurFea)
                    Next

                    ' Every general segment label in the drawing is scanned, not only those near
                    ' the selected figures.
                    For Each CurLab As ObjectId In LabSet.Value.GetObjectIds
                        Dim DumLab As GeneralSegmentLabel = CType(CurLab.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.GeneralSegmentLabel)
                        ' A label is erased only when the object it is attached to is one of the
                        ' selected objects; other labels stay.
                        If FigIds.Contains(DumLab.FeatureId) Then
                            DumLab.Erase()
                        End If
                    Next

                    ComTrans.Commit()
                End Using

            Else
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No General Segment Labels Found !!!", True)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Densifies the selected figures
    ''' </summary>
    ''' <remarks>
    ''' <para>Densifies the selected figures</para>
    ''' <para>TorneTix.FigCmdUtils.Densify()</para>
    ''' </remarks>
    Public Sub Densify()

        'Update Command Help
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        ' Each vertex is rebuilt from its point alone, which is why arc segments are lost.
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Warning: Removes arc segments in selected figures !!!", True)

        'Select Figures
        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")

        Dim FilterList As New List(Of TypedValue)

        'Only figures
        FilterList.Add(New TypedValue(CInt(DxfCode.Start), "ARC,AECC_AUTO_CORRIDOR_FEATURE_LINE,AECC_CATCHMENT,AECC_FEATURE_LINE,AECC_SVFIGURE,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))

        'Build selection set filter object
        Dim DumFil As New SelectionFilter(FilterList.ToArray)

        'Get selection set
        Dim CurSet As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(DumFil)
        If CurSet.Status = PromptStatus.OK Then
            Dim GetDen As New PromptDistanceOptions(vbCrLf & "DS> Target Distance:")

            ' The spacing default is kept under its own registry subkey, separate from the
            ' daylight settings.
            GetDen.DefaultValue = CDbl(DotNetSupp.GenRegistry.RegGetValue("C3DTools", "FigVtxDen", "MeaDis", 10.0#))
            Dim DenVal As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(GetDen)
            If DenVal.Status = PromptStatus.OK Then
                ' The spacing is saved before any figure is changed.
                DotNetSupp.GenRegistry.RegPutValue("C3DTools", "FigVtxDen", "MeaDis", DenVal.Value)
                Using ComTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    Dim MdlSpc_Rec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                    For Each CurFeaId As ObjectId In CurSet.Value.GetObjectIds
                        ' Selected objects that are not curves are skipped; their distance
                        ' measurements are needed below.
                        Dim FigOff As Curve = TryCast(CurFeaId.GetObject(OpenMode.ForRead), Curve)
                        If FigOff Is Nothing Then Continue For
                        ' The same object is reopened for write as an Entity, the type GenFigures
                        ' reads and writes.
                        Dim FigEnt As Autodesk.AutoCAD.DatabaseServices.Entity = DirectCast(CurFeaId.GetObject(OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.Entity)
                        ' Keys are distances along the curve, so the dictionary keeps vertices
                        ' sorted from start to end and ignores a second point at the same
                        ' distance.
                        Dim VerLst As New SortedDictionary(Of Double, Vertex3d)
                        For Each CurCor As Vertex3d In GenFigures.GetData(FigEnt)
                            ' Only existing vertices with a parameter of at least zero on the
                            ' curve are kept.
                            Dim DumDis As Double = FigOff.GetParameterAtPoint(CurCor.Point)
                            If DumDis >= 0.0# Then
                                Dim DistOn As Double = FigOff.GetDistAtPoint(CurCor.Point)
                                ' When two existing vertices sit at the same distance, the first
                                ' one read is kept.
                                If Not VerLst.ContainsKey(DistOn) Then
                                    VerLst.Add(DistOn, New Vertex3d(CurCor.Point))
                                End If
                            End If
                        Next

                        ' New points at the target spacing come from SupExtEntity.Points.
                        For Each CurPnt As Point3d In SupExtEntity.Points(FigEnt, DenVal.Value)
                            Dim DumDis As Double = FigOff.GetDistAtPoint(CurPnt)
                            ' A new point whose distance exactly equals an existing one is
                            ' dropped, so the original vertex is kept there.
                            If Not VerLst.ContainsKey(DumDis) Then
                                VerLst.Add(DumDis, New Vertex3d(CurPnt))
                            End If
                        Next

                        'Update Figure
                        Dim NewCors As New List(Of Vertex3d)(VerLst.Count)
                        ' Ascending keys give the new order; if the curve has vertices at 0 and 25
                        ' and Points returns points at 10 and 20, the result is 0, 10, 20, 25.
                        For Each CurItm As KeyValuePair(Of Double, Vertex3d) In VerLst
                            NewCors.Add(CurItm.Value)
                        Next

                        ' The figure's vertex list is replaced as a whole by the merged, sorted
                        ' one.
                        GenFigures.SetData(FigEnt, NewCors)

                    Next
                    ' One commit covers all selected figures.
                    ComTrans.Commit()
                End Using
            End If
        End If
    End Sub

End Module
