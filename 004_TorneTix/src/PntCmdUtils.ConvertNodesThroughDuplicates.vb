' Three Civil 3D drawing commands share one pattern: each reads prompts through ActEdt, runs in a
' single transaction on ActDbs, and commits that transaction at the end. ConvertNodes turns
' selected circles, block inserts, points, position markers and surface elevation labels into
' survey points through Points.Add, and can erase the source entities. DrawLinear collects picked
' points through Points.SelectPoint and builds an arc, line, multiline, polyline or spline from
' them. Duplicates gives each selected survey point a text key and erases later points whose key
' repeats. The last-used prompt answers are kept in the registry under C3DTools so they become the
' next defaults.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors

Imports Autodesk.Civil
Imports Autodesk.Civil.DatabaseServices

Imports DotNetSupp

Partial Public Module PntCmdUtils

#Region "Convert Nodes"

    ''' <summary>
    ''' Derives a SurveyPoint from each selected entity, queues the entity ids beside the new
    ''' points, and passes all points to Points.Add in one call before committing.
    ''' </summary>
    Public Sub ConvertNodes()

        SetCommandHelp(ActEdt, "")
        ActEdt.WriteMessage(vbLf & "DS> Select Convertable Objects ...")
        '
        '----- must match object types with name conversions below
        '
        Dim StrFil As String = "CIRCLE,INSERT,POINT,POSITIONMARKER"
        ' The DXF names map to runtime class names tested below: INSERT to BlockReference, POINT
        ' to DBPoint, POSITIONMARKER to GeoPositionMarker, AECC_SURFACE_ELEVATION_LABEL to
        ' SurfaceElevationLabel.
        StrFil += ",AECC_SURFACE_ELEVATION_LABEL"
        '
        Dim ValFil As New List(Of TypedValue)
        ' DxfCode.Start filters on entity type name, and one comma-separated value matches any of
        ' the listed names.
        ValFil.Add(New TypedValue(DxfCode.Start, StrFil))
        Dim SsoFil As New SelectionFilter(ValFil.ToArray)
        Dim SetRes As PromptSelectionResult = ActEdt.GetSelection(SsoFil)
        '
        If SetRes.Status = PromptStatus.OK Then
            '
            ' must use list because all entities deleted
            '
            Dim NodOid As New List(Of ObjectId)
            '
            ' convert elements to survey points,
            ' base is used to capture z on surface elevation poly
            ' will only want to convert those points not based on a survey class
            '
            Dim NodBse As New List(Of SurveyPoint)
            '
            Using TrnAct As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim SetOid() As ObjectId = SetRes.Value.GetObjectIds
                For Each KntOid As ObjectId In SetOid
                    Dim SurPnt As New SurveyPoint
                    Dim ObjEnt As Autodesk.AutoCAD.DatabaseServices.Entity = CType(KntOid.GetObject(OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.Entity)
                    ' Matching is on the exact runtime class name, so an entity whose class name
                    ' is not listed keeps the default Location and is dropped by the origin check
                    ' below.
                    Select Case ObjEnt.GetType.Name
                        Case "BlockReference"
                            Dim BlkRef As BlockReference = CType(ObjEnt, BlockReference)
                            SurPnt.Location = BlkRef.Position
                        Case "Circle"
                            Dim KntCir As Circle = CType(ObjEnt, Circle)
                            SurPnt.Location = KntCir.Center
                        Case "DBPoint"
                            Dim DbsPnt As DBPoint = CType(ObjEnt, DBPoint)
                            SurPnt.Location = DbsPnt.Position
                        Case "GeoPositionMarker"
                            Dim GeoPos As GeoPositionMarker = CType(ObjEnt, GeoPositionMarker)
                            ' A marker supplies the point name from its text and the raw
                            ' description from its notes, along with the position.
                            SurPnt.Point = GeoPos.Text
                            SurPnt.Location = GeoPos.Position
                            SurPnt.RawDescription = GeoPos.Notes
                        Case "SurfaceElevationLabel"
                            Dim SurLbl As SurfaceElevationLabel = CType(ObjEnt, SurfaceElevationLabel)
                            Dim SurPceZ As Double = 0
                            ' The fallback elevation is the label's own Z, used only when its
                            ' extents have zero height; for example, extents from Z 12.5 to 12.5
                            ' give 12.5, otherwise the fallback stays 0.
                            If ObjEnt.GeometricExtents.MaxPoint.Z - _
                                ObjEnt.GeometricExtents.MinPoint.Z = 0 Then
                                SurPceZ = ObjEnt.GeometricExtents.MinPoint.Z
                            End If
                            Dim LblSur As ObjectId = SurLbl.FeatureId
                            Dim SurObj As Autodesk.Civil.DatabaseServices.Surface = TrnAct.GetObject(LblSur, OpenMode.ForRead)
                            ' The surface elevation at the label's XY replaces the fallback; if
                            ' the XY is off the surface, either caught exception leaves the
                            ' fallback in place.
                            Try
                                SurPceZ = SurObj.FindElevationAtXY( _
                                    SurLbl.Location.X, SurLbl.Location.Y)
                            Catch SurErr As Autodesk.Civil.PointNotOnEntityException
                            Catch ExpErr As System.ArgumentException
                            End Try
                            ' The owning surface's name becomes the point description.
                            SurPnt.RawDescription = SurObj.Name
                            SurPnt.Location = New Point3d(SurLbl.Location.X, SurLbl.Location.Y, SurPceZ)
                    End Select
                    ' New Point3d is the origin, so entities with no matching case are skipped,
                    ' and so is any entity located exactly at 0,0,0; skipped entities are neither
                    ' converted nor erased.
                    If Not SurPnt.Location.Equals(New Point3d) Then
                        NodBse.Add(SurPnt)
                        NodOid.Add(KntOid)
                    End If
                Next
                ' Source entities are erased only when DELOBJ is above zero, and inside the same
                ' transaction, so nothing takes effect until Commit.
                If Application.GetSystemVariable("DELOBJ") > 0 Then
                    ObjectErase(ActDbs, NodOid)
                End If
                Points.Add(NodBse, False, "")
                TrnAct.Commit()
            End Using
        End If

    End Sub

#End Region
#Region "Draw Linear"

    ''' <summary>
    ''' Prompts for an object type, gathers picks where each pick is offered the previous point as
    ''' its base, and adds the resulting entity.
    ''' </summary>
    Public Sub DrawLinear()

        SetCommandHelp(ActEdt, "")

        Using TrnAct As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim BlkRcd As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            Dim PrmOpt As New PromptKeywordOptions(vbCrLf & "DS> Object:")
            PrmOpt.Keywords.Add("Arc")
            PrmOpt.Keywords.Add("Line")
            PrmOpt.Keywords.Add("Multiline")
            PrmOpt.Keywords.Add("Polyline")
            PrmOpt.Keywords.Add("Spline")
            PrmOpt.Keywords.Default = _
                CStr(GenRegistry.RegGetValue("C3DTools", "PntDrwLin", "ObjTyp", "Line"))
            '
            Dim PrmRes As PromptResult = ActEdt.GetKeywords(PrmOpt)
            Select Case PrmRes.Status
                ' A typed keyword and an accepted default are handled alike; any other status
                ' skips straight to the commit.
                Case PromptStatus.OK, PromptStatus.Keyword
                    Dim ObjTyp As String = PrmRes.StringResult
                    GenRegistry.RegPutValue("C3DTools", "PntDrwLin", "ObjTyp", ObjTyp)
                    '
                    ' Arc
                    '
                    If ObjTyp = "Arc" Then
                        ' The picks are nested, so a failed pick at any stage leaves no arc
                        ' created.
                        Dim Fi3dArc As Points.PickPoint = Points.SelectPoint("DS> First Point:", Nothing)
                        If Fi3dArc.ValPik Then
                            Dim Se3dArc As Points.PickPoint = Points.SelectPoint("DS> Second Point:", Fi3dArc.PntLoc)
                            If Se3dArc.ValPik Then
                                Dim Th3dArc As Points.PickPoint = Points.SelectPoint("DS> Third Point:", Se3dArc.PntLoc)
                                If Th3dArc.ValPik Then
                                    Dim NewArc As New CircularArc3d(Fi3dArc.PntLoc, Se3dArc.PntLoc, Th3dArc.PntLoc)
                                    Dim ArcEnt As Autodesk.AutoCAD.DatabaseServices.Arc = AddArc(BlkRcd, NewArc)
                                End If
                            End If
                        End If
                        '
                        ' Line
                        '
                    ElseIf ObjTyp = "Line" Then
                        Dim Fi3dLin As Points.PickPoint = Points.SelectPoint("DS> First Point:", Nothing)
                        If Fi3dLin.ValPik Then
                            Dim Se3dLin As Points.PickPoint = Points.SelectPoint("DS> Second Point:", Fi3dLin.PntLoc)
                            If Se3dLin.ValPik Then
                                AddLine(ActSpc, Fi3dLin.PntLoc, Se3dLin.PntLoc)
                            End If
                        End If
                        '
                        ' Multiline, Polyline, Spline
                        '
                    Else
                        ' Points are collected until a pick is not valid; after each valid pick
                        ' the rubber-band preview is cleared and every segment so far is redrawn
                        ' in colour 7.
                        Dim PicBeg As Points.PickPoint = Points.SelectPoint("DS> Begin Point:", Nothing)
                        If PicBeg.ValPik Then
                            Dim BegPnt As List(Of Point3d) = New List(Of Point3d)({PicBeg.PntLoc})
                            Dim EndPnt As Boolean = False
                            While Not EndPnt
                                Dim PicPnt As Points.PickPoint = Points.SelectPoint("DS> Next Point:", BegPnt(BegPnt.Count - 1))
                                If PicPnt.ValPik Then
                                    BegPnt.Add(PicPnt.PntLoc)
                                    DrawClear(ActEdt)
                                    DrawLines(ActEdt, BegPnt, 7)
                                Else
                                    EndPnt = True
                                End If
                            End While
                            ' The preview is removed before the real entity is added.
                            DrawClear(ActEdt)
                            ' A lone begin point creates nothing; at least two points are needed.
                            If BegPnt.Count > 1 Then
                                ' With OSNAPZ set to 1, every point is moved to the current
                                ' ELEVATION value.
                                If Application.GetSystemVariable("OSNAPZ") = 1 Then
                                    SupExtPoint3d.Flatten(BegPnt, CDbl(Application.GetSystemVariable("ELEVATION")))
                                End If
                                Select Case ObjTyp
                                    Case "Multiline"
                                        AddMline(ActSpc, BegPnt)
                                    Case "Polyline"
                                        ' The polyline is lightweight when IsFlat reports the
                                        ' points flat, and a 3D polyline otherwise.
                                        If SupExtPoint3d.IsFlat(BegPnt, -1) Then
                                            AddLwPolyline(ActSpc, BegPnt, Nothing)
                                        Else
                                            Add3dPolyline(ActSpc, BegPnt)
                                        End If
                                    Case "Spline"
                                        AddSpline(ActSpc, BegPnt)
                                End Select
                            End If
                        End If
                    End If
            End Select
            ' Commits even after a cancel; in that case nothing was added.
            TrnAct.Commit()
        End Using

    End Sub

#End Region
#Region "Duplicates"

    ''' <summary>
    ''' Builds a key per point, sorts the records, and erases every record whose key equals that of
    ''' the first record in its run.
    ''' </summary>
    Public Sub Duplicates()

        SetCommandHelp(ActEdt, "")

        Using TrnAct As Transaction = ActDbs.TransactionManager.StartTransaction
            EchoString(ActEdt, "DS> Select Points to Evaluate ...", True)
            Dim PntSet As List(Of SurveyPoint) = Points.SelectPoints("")
            ' Requiring two or more points also guarantees that DupSet(0) exists below.
            If PntSet.Count > 1 Then
                EchoString(ActEdt, "DS> Total of (" & PntSet.Count.ToString & ") Points Selected.", True)
                Dim ValKey As New PromptKeywordOptions(vbCrLf & "DS> Descriptions Must Match:")
                ValKey.Keywords.Add("Yes")
                ValKey.Keywords.Add("No")
                ValKey.Keywords.Default = CStr(GenRegistry.RegGetValue("C3DTools", "PntEdtDup", "DesOpt", "Yes"))
                ValKey.AllowNone = True
                Dim ValRes As PromptResult = ActEdt.GetKeywords(ValKey)
                If ValRes.Status = PromptStatus.OK Then
                    Dim ElvKey As New PromptKeywordOptions(vbCrLf & "DS> Consider Elevation:")
                    ElvKey.Keywords.Add("Yes")
                    ElvKey.Keywords.Add("No")
                    ElvKey.Keywords.Default = CStr(GenRegistry.RegGetValue("C3DTools", "PntEdtDup", "ElvOpt", "Yes"))
                    Dim ElvRes As PromptResult = ActEdt.GetKeywords(ElvKey)
                    If ElvRes.Status = PromptStatus.OK Then
                        ' Both answers are saved only after both prompts return OK.
                        GenRegistry.RegPutValue("C3DTools", "PntEdtDup", "DesOpt", ValRes.StringResult)
                        GenRegistry.RegPutValue("C3DTools", "PntEdtDup", "ElvOpt", ElvRes.StringResult)
                        Dim Prec As Integer = CInt(Application.GetSystemVariable("LUPREC"))
                        ' LUPREC sets the rounding; with LUPREC 3 a northing of 1234.5678 formats
                        ' as 0000001234.568, so 1234.5681 gives the same text and counts as the
                        ' same coordinate.
                        Dim FmtStr As String = CStr(IIf(Prec = 0, "0000000000", "0000000000." & StrDup(Prec, "0")))
                        '
                        Dim DupSet As List(Of DupRecType) = New List(Of DupRecType)
                        For Each KntPnt As SurveyPoint In PntSet
                            Dim KeyStr As String = ""
                            If ElvRes.StringResult = "Yes" Then
                                ' The ¦ separator keeps fields apart; elevation is part of the key
                                ' only when the answer is Yes.
                                KeyStr = Format(KntPnt.Northing, FmtStr) & "¦" & _
                                    Format(KntPnt.Easting, FmtStr) & "¦" & Format(KntPnt.Elevation, FmtStr)
                            Else
                                KeyStr = Format(KntPnt.Northing, FmtStr) & "¦" & _
                                    Format(KntPnt.Easting, FmtStr)
                            End If
                            If ValRes.StringResult = "Yes" Then
                                ' The description is trimmed before it joins the key, so trailing
                                ' spaces do not stop a match.
                                KeyStr = KeyStr & "¦" & Trim(KntPnt.RawDescription)
                            End If
                            Dim QueRec As DupRecType = Nothing
                            QueRec.KeyStr = KeyStr
                            QueRec.PntOid = KntPnt.ObjectId
                            QueRec.PntNam = KntPnt.Point
                            DupSet.Add(QueRec)
                        Next
                        ' The scan below only catches duplicates that sit next to each other after
                        ' this sort by DupRecComp.
                        DupSet.Sort(AddressOf DupRecComp)
                        '
                        Dim DuplicateName As List(Of String) = New List(Of String)
                        Dim DupPnts As List(Of ObjectId) = New List(Of ObjectId)
                        ' FstRec holds the first record of the current run, so for sorted keys A,
                        ' A, A, B the second and third A are erased while the first A and B are
                        ' kept.
                        Dim FstRec As DupRecType = DupSet(0)
                        For Idx As Integer = 1 To DupSet.Count - 1
                            Dim KntRec As DupRecType = DupSet(Idx)
                            If KntRec.KeyStr = FstRec.KeyStr Then
                                DupPnts.Add(KntRec.PntOid)
                                DuplicateName.Add(KntRec.PntNam)
                            Else
                                FstRec = KntRec
                            End If
                        Next
                        ' Names of the erased points are reported through Points.RangeString
                        ' before ObjectErase runs.
                        If DupPnts.Count > 0 Then
                            EchoString(ActEdt, "DS> Removing Duplicates: " & Points.RangeString(DuplicateName), True)
                            ObjectErase(ActDbs, DupPnts)
                        Else
                            EchoString(ActEdt, "DS> No Qualifying Duplicates Found !!!" & Points.RangeString(DuplicateName), True)
                        End If
                    End If
                End If
            Else
                EchoString(ActEdt, "DS> Insufficient Number of Points to Compare !!!", True)
            End If
            ' Commits whether or not the prompts were completed; when nothing was erased, the
            ' transaction holds no changes.
            TrnAct.Commit()
        End Using

    End Sub

#End Region

End Module
