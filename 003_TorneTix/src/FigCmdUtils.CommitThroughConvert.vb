' Provides three interactive drawing commands that work inside transactions on the active database
' and change nothing unless the transaction commits. Commit rebuilds fitted or splined 2D and 3D
' polylines as plain polylines that take over the original object ids, and turns feature line
' elevation points into PI points. Connect chains selected survey points, nearest first from a
' picked point, into one 3D polyline per description pattern, then turns each polyline into a
' feature line in a second transaction. Convert reads each selected curve as a vertex list through
' GenFigures.GetData and rebuilds it as the chosen kind of entity, copying properties and entity
' data. Convert stores the chosen kind in the registry and erases the converted sources when
' DELOBJ is above zero.
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.LayerManager
Imports Autodesk.AutoCAD.Internal
Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.Geometry

Partial Module FigCmdUtils


    ''' <summary>
    ''' Handles each selected entity by its runtime type; simple polylines and feature lines without
    ''' elevation points are left unchanged.
    ''' </summary>
    Public Sub Commit()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")

        Dim aTypVals As New List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue)
        ' Heavy 2D and 3D polylines share the POLYLINE start name, so both kinds pass this filter;
        ' lightweight polylines are LWPOLYLINE and are not offered.
        aTypVals.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Start, "AECC_FEATURE_LINE,POLYLINE"))
        Dim oSetFil As New Autodesk.AutoCAD.EditorInput.SelectionFilter(aTypVals.ToArray)
        Dim oPmptSSResult As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(oSetFil)
        If oPmptSSResult.Status = PromptStatus.OK Then
            Dim aObjectIds As New List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)
            Using trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                Dim oCurrentSpace As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                Dim aSelObjectIds() As Autodesk.AutoCAD.DatabaseServices.ObjectId
                aSelObjectIds = oPmptSSResult.Value.GetObjectIds
                Dim i As Integer = 0
                Do While i < aSelObjectIds.Length
                    Dim oObjectId As Autodesk.AutoCAD.DatabaseServices.ObjectId = aSelObjectIds(i)
                    ' Opened for write because a rebuilt polyline's original is erased and a
                    ' feature line is edited in place.
                    Dim oEntity As Autodesk.AutoCAD.DatabaseServices.Entity = oObjectId.GetObject(OpenMode.ForWrite)
                    If TypeOf oEntity Is Autodesk.AutoCAD.DatabaseServices.Polyline2d Then
                        Dim oPolyline2d As Autodesk.AutoCAD.DatabaseServices.Polyline2d = oEntity
                        ' PolyType 0 is the simple type, so only curve-fit, spline-fit or
                        ' otherwise smoothed polylines are rebuilt.
                        If Not oPolyline2d.PolyType = 0 Then
                            Dim aPts As New List(Of Autodesk.AutoCAD.Geometry.Point3d)
                            ' oObjectId is reused here as the vertex id; the outer loop advances
                            ' by the index i, so reusing it does not disturb the walk over the
                            ' selection.
                            For Each oObjectId In oPolyline2d
                                ' Erased vertices can remain in the vertex sequence and are
                                ' skipped.
                                If Not oObjectId.IsErased Then
                                    Dim oVertex2d As Autodesk.AutoCAD.DatabaseServices.Vertex2d = oObjectId.GetObject(OpenMode.ForRead)
                                    ' Spline frame control vertices are skipped, as for 3D polylines below.
                                    If Not oVertex2d.VertexType = Autodesk.AutoCAD.DatabaseServices.Vertex2dType.SplineControlVertex Then aPts.Add(oVertex2d.Position)
                                End If
                            Next
                            ' The new lightweight polyline takes the kept vertex positions in
                            ' their original order.
                            Dim oNewPolyline As Autodesk.AutoCAD.DatabaseServices.Polyline = SupExtBlockRec.AddLwPolyline(SupExtEditor.ActSpc, aPts, Nothing)
                            ' The object ids are exchanged, so the new polyline takes over the
                            ' original id and any references to it, while oPolyline2d still points
                            ' at the original object, which now holds the other id.
                            oNewPolyline.SwapIdWith(oPolyline2d.ObjectId, True, True)
                            ' Layer, color, linetype and the other common entity properties come
                            ' from the original.
                            oNewPolyline.SetPropertiesFrom(oPolyline2d)
                            oNewPolyline.Closed = oPolyline2d.Closed
                            oNewPolyline.XData = oEntity.XData
                            ' The original object is erased after the swap, so the drawing keeps
                            ' only the rebuilt polyline under the old id.
                            oPolyline2d.Erase()
                        End If
                    ElseIf TypeOf oEntity Is Autodesk.AutoCAD.DatabaseServices.Polyline3d Then
                        Dim oPolyline3d As Autodesk.AutoCAD.DatabaseServices.Polyline3d = oEntity
                        If Not oPolyline3d.PolyType = 0 Then
                            Dim aPts As New List(Of Point3d)
                            For Each oObjectId In oPolyline3d
                                If Not oObjectId.IsErased Then
                                    Dim oVertex3d As Autodesk.AutoCAD.DatabaseServices.PolylineVertex3d = oObjectId.GetObject(OpenMode.ForRead)
                                    ' Control vertices are spline frame points that do not lie on
                                    ' the curve, so only the fitted and simple vertices are kept.
                                    If Not oVertex3d.VertexType = Autodesk.AutoCAD.DatabaseServices.Vertex3dType.ControlVertex Then aPts.Add(oVertex3d.Position)
                                End If
                            Next
                            ' This follows the same rebuild-swap-erase flow as the 2D branch, but
                            ' produces a 3D polyline so the vertex elevations are kept.
                            Dim oNewPolyline As Autodesk.AutoCAD.DatabaseServices.Polyline3d = SupExtBlockRec.Add3dPolyline(SupExtEditor.ActSpc, aPts)
                            oNewPolyline.SwapIdWith(oPolyline3d.ObjectId, True, True)
                            oNewPolyline.SetPropertiesFrom(oPolyline3d)
                            oNewPolyline.Closed = oPolyline3d.Closed
                            oNewPolyline.XData = oEntity.XData
                            oPolyline3d.Erase()
                        End If
                    ElseIf TypeOf oEntity Is FeatureLine Then
                        Dim oFeatureLine As FeatureLine = oEntity
                        If oFeatureLine.ElevationPointsCount > 0 Then
                            ' The elevation points are copied into a collection first, so deleting
                            ' them from the feature line does not change the collection being
                            ' iterated.
                            Dim aPntCol As Point3dCollection = oFeatureLine.GetPoints(FeatureLinePointType.ElevationPoint)
                            For Each oPoint3d As Point3d In aPntCol
                                ' Each elevation point is removed and then inserted again as a PI
                                ' point at the same 3D location, so the line keeps its shape and
                                ' its elevations.
                                oFeatureLine.DeleteElevationPoint(oPoint3d)
                                oFeatureLine.InsertPIPoint(oPoint3d)
                            Next
                        End If
                    End If
                    ' The index is advanced by hand because the For Each loops above reuse
                    ' oObjectId.
                    i = i + 1
                Loop
                ' If an exception skips this commit, disposing the transaction aborts every
                ' rebuild and erase made in this run.
                trans.Commit()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Builds a 3D polyline for each description pattern by linking survey points nearest first,
    ''' then turns each polyline into a feature line.
    ''' </summary>
    Public Sub Connect()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim aPts As List(Of SurveyPoint) = Points.SelectPoints("")
        If aPts.Count > 0 Then
            Dim oPmptPntOpts As New Autodesk.AutoCAD.EditorInput.PromptPointOptions(vbCrLf & "DS> Pick Near Starting Point: ")
            Dim oPmptPntRes As Autodesk.AutoCAD.EditorInput.PromptPointResult = SupExtEditor.ActEdt.GetPoint(oPmptPntOpts)
            If oPmptPntRes.Status = PromptStatus.OK Then
                Dim sDscMtchs As New List(Of String)
                Dim oPmptStrOpts As New Autodesk.AutoCAD.EditorInput.PromptStringOptions(vbCrLf & "DS> Description Match(s):")
                Dim oPmptStrRes As Autodesk.AutoCAD.EditorInput.PromptResult = SupExtEditor.ActEdt.GetString(oPmptStrOpts)
                If oPmptStrRes.Status = PromptStatus.OK Then
                    ' The reply is split on commas, and each part is used inside "*...*" with
                    ' Like, so *, ?, # and [ ] keep their pattern meaning. "AB,CD" makes two
                    ' separate lines.
                    sDscMtchs.AddRange(oPmptStrRes.StringResult.Split(","c))
                Else
                    ' If the string prompt is cancelled, "?" is used; "*?*" matches any
                    ' description with at least one character.
                    sDscMtchs.Add("?")
                End If
                Dim aObjectIds As New List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)
                Using trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                    Dim oCurrentSpace As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                    Dim oPntNxt As Point3d
                    For Each sDscMtch As String In sDscMtchs
                        Dim aPtsMch As New List(Of Point3d)
                        ' Each pattern starts again from the picked point with its own used list,
                        ' so one survey point can appear in the lines of several patterns.
                        Dim oPnt As Point3d = oPmptPntRes.Value
                        Dim bEnded As Boolean = False
                        Dim aPtIdxsUsd As New List(Of Integer)
                        ' Each pass picks the closest unused matching point to the current
                        ' position and moves there. From (0,0) with matches at (5,0), (1,0) and
                        ' (3,0), the chain is (1,0), (3,0), (5,0). The walk ends when no unused
                        ' match is left.
                        While Not bEnded
                            Dim iNxtPtIdx As Integer = -1
                            Dim dLstDst As Double = Double.MaxValue
                            Dim iPtIdx As Integer
                            For iPtIdx = 0 To aPts.Count - 1
                                If Not aPtIdxsUsd.Contains(iPtIdx) Then
                                    Dim oPt As SurveyPoint = aPts(iPtIdx)
                                    If oPt.FullDescription Like "*" & sDscMtch & "*" Then
                                        Dim dNxtDst As Double = SupExtPoint3d.DistanceTo(oPnt, oPt.Location, False)
                                        ' The strict comparison keeps the lower index when two
                                        ' points are equally close.
                                        If dNxtDst < dLstDst Then
                                            oPntNxt = oPt.Location
                                            iNxtPtIdx = iPtIdx
                                            dLstDst = dNxtDst
                                        End If
                                    End If
                                End If
                            Next
                            If iNxtPtIdx > -1 Then
                                aPtIdxsUsd.Add(iNxtPtIdx)
                                aPtsMch.Add(oPntNxt)
                                oPnt = oPntNxt
                            Else
                                bEnded = True
                            End If
                        End While
                        ' A polyline needs at least two points, so a pattern that matches zero or
                        ' one point adds nothing.
                        If aPtsMch.Count > 1 Then
                            Using oPline3d = New Autodesk.AutoCAD.DatabaseServices.Polyline3d(Autodesk.AutoCAD.DatabaseServices.Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(aPtsMch), False)
                                oPline3d.SetDatabaseDefaults()
                                oCurrentSpace.AppendEntity(oPline3d)
                                trans.AddNewlyCreatedDBObject(oPline3d, True)
                                ' The ids are kept for the second transaction, because the wrapper
                                ' is disposed when the Using block ends.
                                aObjectIds.Add(oPline3d.ObjectId)
                            End Using
                        End If
                    Next
                    trans.Commit()
                End Using
                ' Feature lines are created in a separate transaction that starts only after the
                ' polylines have been committed.
                Using trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                    For Each oObjectId As ObjectId In aObjectIds
                        CivFeature.FeatureAdd(oObjectId, "Common", "Standard", Nothing)
                    Next
                    trans.Commit()
                End Using
            End If
        End If
    End Sub

    ''' <summary>
    ''' Converts each selected curve-like entity to the kind the user picks, with a read-only first
    ''' pass and a writing second pass.
    ''' </summary>
    Public Sub Convert()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' This registry key stores the last chosen target kind, which becomes the default the next
        ' time the command runs.
        Dim sRegPath As String = "FigCnvTyp"

        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")

        Dim aTypVals As New List(Of Autodesk.AutoCAD.DatabaseServices.TypedValue)
        ' The filter lets arcs, lines, all polyline kinds, splines, mlines, feature lines,
        ' corridor feature lines, catchments and survey figures be selected.
        aTypVals.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.Start, "ARC,AECC_AUTO_CORRIDOR_FEATURE_LINE,AECC_CATCHMENT,AECC_FEATURE_LINE,AECC_SVFIGURE,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim oSetFil As New Autodesk.AutoCAD.EditorInput.SelectionFilter(aTypVals.ToArray)
        Dim oPmptSSResult As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(oSetFil)
        If oPmptSSResult.Status = PromptStatus.OK Then
            Dim aTpsSel As New List(Of String)
            Dim aFigNames As New List(Of String)
            Dim oObjectIds As New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection(oPmptSSResult.Value.GetObjectIds)
            ' This read-only pass collects the existing feature line names, which are used later
            ' to avoid duplicates, and the type names for the message below.
            Using trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                For Each oObjectId As Autodesk.AutoCAD.DatabaseServices.ObjectId In oObjectIds
                    Dim oEntity As Autodesk.AutoCAD.DatabaseServices.Entity = trans.GetObject(oObjectId, OpenMode.ForRead)
                    If TypeOf oEntity Is FeatureLine Then
                        Dim oFeatureLine As FeatureLine = DirectCast(oEntity, FeatureLine)
                        If Not aFigNames.Contains(oFeatureLine.Name) Then aFigNames.Add(oFeatureLine.Name)
                    End If
                    DotNetSupp.GenStrings.CheckAdd(aTpsSel, DotNetSupp.GenStrings.SplitLast(oEntity.GetType.ToString, ""))
                Next
                trans.Commit()
            End Using
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Selected Types: " & DotNetSupp.GenStrings.Joined(aTpsSel, ","), True)
            Dim oPmptKeyOpts As New Autodesk.AutoCAD.EditorInput.PromptKeywordOptions(vbCrLf & "DS> Convert to ")
            oPmptKeyOpts.Keywords.Add("2dPoly")
            oPmptKeyOpts.Keywords.Add("3dPoly")
            oPmptKeyOpts.Keywords.Add("Featureline")
            oPmptKeyOpts.Keywords.Add("Mline")
            oPmptKeyOpts.Keywords.Add("Spline")
            ' The default is the stored choice, or "2dPoly" when nothing has been stored yet.
            oPmptKeyOpts.Keywords.Default = CStr(DotNetSupp.GenRegistry.RegGetValue("C3DTools", sRegPath, "CnvOpt", "2dPoly"))
            Dim oPmptKeyRes As Autodesk.AutoCAD.EditorInput.PromptResult = SupExtEditor.ActEdt.GetKeywords(oPmptKeyOpts)
            ' Both statuses are accepted, so either pressing Enter for the default or typing a
            ' keyword continues.
            If oPmptKeyRes.Status = PromptStatus.OK Or oPmptKeyRes.Status = PromptStatus.Keyword Then

                Dim aObjectIdsUsd As New List(Of Autodesk.AutoCAD.DatabaseServices.ObjectId)
                ' This value decides how densely arcs are split into points below.
                Dim dMidOrd As Double = MapDefault.GenMidOrd
                ' The choice is saved before any entity is converted.
                DotNetSupp.GenRegistry.RegPutValue("C3DTools", sRegPath, "CnvOpt", oPmptKeyRes.StringResult)
                Using trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction()
                    Dim oCurrentSpace As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                    For Each oObjectId As Autodesk.AutoCAD.DatabaseServices.ObjectId In oObjectIds
                        ' The id stays Null when the source is already the target kind, and
                        ' CopyData below still receives it.
                        Dim oObjectIdNew As ObjectId = ObjectId.Null
                        Dim oEntity As Autodesk.AutoCAD.DatabaseServices.Entity = trans.GetObject(oObjectId, OpenMode.ForWrite)
                        Dim aVtxList As List(Of Vertex3d) = GenFigures.GetData(oEntity)
                        Dim bClosed As Boolean

                        'convert arc to circular arc 3d
                        If oObjectId.ObjectClass.Name = "AcDbArc" Then
                            Dim oArc As Autodesk.AutoCAD.DatabaseServices.Arc = oEntity
                            ' The circle through the start, middle and end points reproduces the
                            ' arc in 3D.
                            Using oCirArc3d = New CircularArc3d(oArc.StartPoint, SupExtArc.MidPoint(oArc), oArc.EndPoint)
                                aVtxList = New List(Of Vertex3d)
                                aVtxList.Add(New Vertex3d(oCirArc3d.StartPoint))
                                For Each oPnt3d As Point3d In ExtCircularArc.Points(oCirArc3d, dMidOrd)
                                    aVtxList.Add(New Vertex3d(oPnt3d))
                                Next
                                aVtxList.Add(New Vertex3d(oCirArc3d.EndPoint))
                            End Using
                        End If

                        bClosed = SupExtEntity.IsClosed(oEntity)

                        ' The keyword is upper-cased so that it matches the Case labels whatever
                        ' case was typed.
                        Select Case oPmptKeyRes.StringResult.ToUpper
                            Case "2DPOLY"
                                ' In each case, a source that is already the target class is
                                ' neither rebuilt nor marked for erasure.
                                If Not oObjectId.ObjectClass.Name = "AcDbPolyline" Then
                                    Using oPoly As New Autodesk.AutoCAD.DatabaseServices.Polyline(aVtxList.Count)
                                        oPoly.SetPropertiesFrom(oEntity)
                                        For iVtx As Integer = 0 To aVtxList.Count - 1
                                            ' Z values are dropped by To2D, but bulges are kept,
                                            ' so arc segments from the vertex list stay arcs.
                                            oPoly.AddVertexAt(iVtx, SupExtPoint3d.To2D(aVtxList(iVtx).Point), aVtxList(iVtx).Bulge, 0.0, 0.0)
                                        Next
                                        oPoly.Closed = bClosed
                                        ' Plinegen makes the linetype pattern run continuously
                                        ' across vertices instead of restarting at each one.
                                        oPoly.Plinegen = True
                                        oCurrentSpace.AppendEntity(oPoly)
                                        trans.AddNewlyCreatedDBObject(oPoly, True)
                                        oObjectIdNew = oPoly.ObjectId
                                    End Using
                                    aObjectIdsUsd.Add(oObjectId)
                                End If
                            Case "3DPOLY"
                                If Not oObjectId.ObjectClass.Name = "AcDb3dPolyline" Then
                                    ' The 3D polyline is built from points only;
                                    ' GenFigures.SetData is applied after the polyline is in the
                                    ' database, using the same vertex list.
                                    Using opLn = New Autodesk.AutoCAD.DatabaseServices.Polyline3d(Autodesk.AutoCAD.DatabaseServices.Poly3dType.SimplePoly, Vertex3dList.ToCollection(aVtxList), bClosed)
                                        opLn.SetPropertiesFrom(oEntity)
                                        oCurrentSpace.AppendEntity(opLn)
                                        trans.AddNewlyCreatedDBObject(opLn, True)
                                        GenFigures.SetData(opLn, aVtxList)
                                        oObjectIdNew = opLn.ObjectId
                                    End Using
                                    aObjectIdsUsd.Add(oObjectId)
                                End If
                            Case "FEATURELINE"
                                If Not oObjectId.ObjectClass.Name = "AeccDbFeatureLine" Then
                                    ' A survey figure's name is offered for the new feature line
                                    ' only if no selected feature line already has that name.
                                    If oObjectId.ObjectClass.Name = "AeccDbSvFigure" Then
                                        Dim oSvFigure As SurveyFigure = oObjectId.GetObject(OpenMode.ForRead)
                                        If Not aFigNames.Contains(oSvFigure.Name) Then CivCommon.NewFeatureLineName = oSvFigure.Name
                                    End If
                                    Dim oObjectIdNew1 As ObjectId = CivFeature.FeatureAdd(aVtxList, "Common", "Basic", bClosed)
                                    Dim oFtLn As FeatureLine = oObjectIdNew1.GetObject(OpenMode.ForWrite)
                                    oFtLn.SetPropertiesFrom(oEntity)
                                    ' This default description is replaced by the figure's
                                    ' description and style when the source is a survey figure.
                                    oFtLn.Description = "Converted from Polyline"
                                    If oObjectId.ObjectClass.Name = "AeccDbSvFigure" Then
                                        Dim oSvFigure As SurveyFigure = oObjectId.GetObject(OpenMode.ForRead)
                                        oFtLn.Description = oSvFigure.Description
                                        oFtLn.StyleId = oSvFigure.StyleId
                                    End If
                                    oObjectIdNew = oFtLn.ObjectId
                                    ' The name is cleared so that later conversions in this loop
                                    ' do not reuse it.
                                    CivCommon.NewFeatureLineName = ""
                                    ' The new name is recorded so that a later figure with the
                                    ' same name is not given it again.
                                    aFigNames.Add(oFtLn.Name)
                                    aObjectIdsUsd.Add(oObjectId)
                                End If
                            Case "MLINE"
                                If Not oObjectId.ObjectClass.Name = "AcDbMline" Then
                                    Using oMLine = New Autodesk.AutoCAD.DatabaseServices.Mline()
                                        oMLine.SetPropertiesFrom(oEntity)
                                        ' The mline uses the drawing's current mline style and the
                                        ' CMLSCALE scale, with world Z as its normal.
                                        oMLine.Style = SupExtDatabase.ActDbs.CmlstyleID
                                        oMLine.Scale = CDbl(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("CMLSCALE"))
                                        oMLine.Normal = Vector3d.ZAxis
                                        For iVtx As Integer = 0 To aVtxList.Count - 1
                                            oMLine.AppendSegment(aVtxList(iVtx).Point)
                                        Next
                                        oMLine.IsClosed = bClosed
                                        oCurrentSpace.AppendEntity(oMLine)
                                        trans.AddNewlyCreatedDBObject(oMLine, True)
                                        oObjectIdNew = oMLine.ObjectId
                                    End Using
                                    aObjectIdsUsd.Add(oObjectId)
                                End If
                            Case "SPLINE"
                                If Not oObjectId.ObjectClass.Name = "AcDbSpline" Then
                                    ' The spline is fitted through the points with order 4 (cubic)
                                    ' and a fit tolerance of 0, so it passes through every vertex.
                                    Using oSplin As New Autodesk.AutoCAD.DatabaseServices.Spline(Vertex3dList.ToCollection(aVtxList), 4, 0.0)
                                        oSplin.SetPropertiesFrom(oEntity)
                                        oCurrentSpace.AppendEntity(oSplin)
                                        trans.AddNewlyCreatedDBObject(oSplin, True)
                                        oObjectIdNew = oSplin.ObjectId
                                    End Using
                                    aObjectIdsUsd.Add(oObjectId)
                                End If
                        End Select
                        ' This runs for every selected entity, including those skipped above,
                        ' whose new id is Null.
                        EntityData.CopyData(oObjectId, oObjectIdNew)

                    Next
                    ' With DELOBJ above zero, the converted sources are erased in the same
                    ' transaction; with zero they are kept next to the new entities.
                    If Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DELOBJ") > 0 Then SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, aObjectIdsUsd)
                    trans.Commit()
                End Using
            End If
        End If
    End Sub


End Module
