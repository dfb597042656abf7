' Provides five drawing commands that read a user selection and write new geometry or extended
' data into model space: a least-squares line through entity points, a merged outline around
' chains of points, two-way links between survey points and arcs or lines kept in XData, a
' centreline between two polylines, and Thiessen polygons for survey points inside a boundary.
' Every command prompts through SupExtEditor.ActEdt, reads objects inside transactions started on
' SupExtDatabase.ActDbs, and appends what it creates to the model space block record. Several
' commands read their last answer back from the registry under "C3DTools" as the next default and
' write the new answer there. The Thiessen command runs a chain of separate transactions in which
' later steps rely on object ids, point lists and the boundary area gathered by earlier ones.
Option Strict Off
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DocAcad = Autodesk.AutoCAD.ApplicationServices.Core
Imports DocAecc = Autodesk.Aec.ApplicationServices
Imports DocAecp = Autodesk.Aec.PropertyData.DatabaseServices
Imports SysAcad = Autodesk.AutoCAD
Imports DocMap3d = Autodesk.Gis.Map
Imports System.Runtime.InteropServices

''' <summary>
''' Holds only public Subs and no module-level fields, so every command keeps its whole state in
''' locals for one run and nothing carries over between calls except registry values.
''' </summary>
Module DrwCmdUtils

    ''' <summary>
    ''' Pools the points of all selected entities and draws one two-vertex polyline through them.
    ''' With exactly two points it joins them directly; with more it fits a least-squares line in a
    ''' rotated frame and rotates the fitted ends back. With fewer than two points both ends stay at
    ''' the Point3d default, the origin, so the test before drawing skips the polyline.
    ''' </summary>
    Public Sub BestFitLine()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        SupExtEditor.ActEdt.WriteMessage(vbLf + "DS> Select Objects ...")
        Dim aPrmSelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection
        If aPrmSelRes.Status = PromptStatus.OK Then
            Dim aPnt3dEnd As Point3d = Nothing
            Dim aPnt3dStr As Point3d = Nothing
            Dim aLys3d As New List(Of Point3d)
            Using aTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim aBlkRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                Dim aNxtOid As ObjectId
                For Each aNxtOid In aPrmSelRes.Value.GetObjectIds
                    Dim aEntity As Entity = aTrans.GetObject(aNxtOid, OpenMode.ForRead)
                    ' Points from every entity are added to one list, so the fit treats the whole
                    ' selection as a single cloud rather than fitting each entity on its own.
                    aLys3d.AddRange(SupExtEntity.Points(aEntity, 0))
                Next
                If aLys3d.Count = 2 Then
                    aPnt3dStr = aLys3d.Item(0)
                    aPnt3dEnd = aLys3d.Item(1)
                ElseIf aLys3d.Count > 2 Then
                    Dim aRotAng As Double = 0
                    ' The list is sorted in place and aLysOrd refers to that same list, not a
                    ' copy; after sorting, its first and last entries define the chord whose
                    ' azimuth sets the rotation, and its first entry is the pivot for both
                    ' rotations.
                    SupExtPoint3d.SortOrdered(aLys3d)
                    Dim aLysOrd As List(Of Point3d) = aLys3d
                    'Determine the rotation angle
                    Dim dAngInf As Double = SupExtMath.Azimuth(aLysOrd.Item(0), aLysOrd.Item(aLysOrd.Count - 1))
                    ' Select Case takes the first range that matches, so boundary azimuths fall
                    ' into the lower case: 90 gives 0, 180 gives -90 and 270 gives -180. Other
                    ' examples: azimuth 30 gives 60, 120 gives -30, 200 gives -110 and 300 gives
                    ' 150. An azimuth outside 0 to 360 matches no case and leaves the angle at 0.
                    Select Case dAngInf
                        Case 0 To 90
                            aRotAng = 90 - dAngInf
                        Case 90 To 180
                            aRotAng = -(dAngInf - 90)
                        Case 180 To 270
                            aRotAng = -(90 + (dAngInf - 180))
                        Case 270 To 360
                            aRotAng = 360 - dAngInf + 90
                    End Select
                    'Rotate all the points to vertical.
                    Dim aPnt3dRot As List(Of Point3d) _
                        = SupExtPoint3d.Rotated(aLysOrd, aLysOrd.Item(0), aRotAng)
                    ''Get the rotated min and max coords
                    Dim aPnt3dMin As Point3d
                    Dim aPnt3dMax As Point3d
                    ' PntExtents fills the min and max points by reference from the rotated list;
                    ' only their X values are used below, as the span over which the fitted line
                    ' is evaluated.
                    SupExtMath.PntExtents(aPnt3dRot, aPnt3dMin, aPnt3dMax)
                    'Do the LSM all with X representing the depth which is horizontal.
                    Dim dSumX As Double = 0
                    Dim dSumY As Double = 0
                    Dim dSumXY As Double = 0
                    Dim dSumXX As Double = 0
                    ' Accumulates ΣX, ΣY, ΣXY and ΣXX over the rotated points, the four sums
                    ' needed for the normal equations of y = m·x + b.
                    For Each aPntNxt As Point3d In aPnt3dRot
                        dSumX = dSumX + aPntNxt.X
                        dSumY = dSumY + aPntNxt.Y
                        dSumXY = dSumXY + (aPntNxt.X * aPntNxt.Y)
                        dSumXX = dSumXX + (aPntNxt.X * aPntNxt.X)
                    Next
                    ' Slope m = (n·ΣXY − ΣX·ΣY) / (n·ΣXX − (ΣX)²) and intercept b = (ΣY − m·ΣX) /
                    ' n. For rotated points (0,0), (1,1), (2,2): n = 3, ΣX = ΣY = 3, ΣXY = ΣXX =
                    ' 5, so m = (15 − 9) / (15 − 9) = 1 and b = (3 − 3) / 3 = 0. The denominator
                    ' is zero when every rotated X is equal, so the fit needs some spread in X.
                    Dim dM As Double = ((DotNetSupp.GenInteger.ToDouble(aPnt3dRot.Count) * dSumXY) - (dSumX * dSumY)) / ((aPnt3dRot.Count * dSumXX) - (dSumX * dSumX))
                    Dim dB As Double = (dSumY - (dM * dSumX)) / aPnt3dRot.Count
                    ' The fitted line is evaluated only at the smallest and largest rotated X, so
                    ' the drawn line spans exactly the X extent of the data in the rotated frame;
                    ' Z is set to 0 for both ends.
                    Dim dY0 As Double = dM * aPnt3dMin.X + dB
                    Dim dY1 As Double = dM * aPnt3dMax.X + dB
                    Dim aPnt3dBfl As New List(Of Point3d)
                    aPnt3dBfl.Add(New Point3d(aPnt3dMin.X, dY0, 0))
                    aPnt3dBfl.Add(New Point3d(aPnt3dMax.X, dY1, 0))
                    'Rotate the BestFit Points back to the original configuration.
                    Dim aPnt3dBfo As List(Of Point3d) = SupExtPoint3d.Rotated(aPnt3dBfl, aLysOrd.Item(0), -aRotAng)
                    aPnt3dStr = aPnt3dBfo.Item(0)
                    aPnt3dEnd = aPnt3dBfo.Item(aPnt3dBfo.Count - 1)
                End If
                ' A default Point3d equals the origin, so this test is what suppresses drawing
                ' when fewer than two points were collected; an end that really lands on the
                ' origin is skipped the same way.
                If aPnt3dStr.Equals(Point3d.Origin) = False _
                AndAlso aPnt3dEnd.Equals(Point3d.Origin) = False Then
                    Dim aPlnLin As New Polyline(2)
                    aPlnLin.SetDatabaseDefaults()
                    ' To2D drops Z, so the line is built as a flat polyline with no bulge and no
                    ' width at either vertex.
                    aPlnLin.AddVertexAt(0, SupExtPoint3d.To2D(aPnt3dStr), 0, 0, 0)
                    aPlnLin.AddVertexAt(1, SupExtPoint3d.To2D(aPnt3dEnd), 0, 0, 0)
                    aBlkRec.AppendEntity(aPlnLin)
                    aTrans.AddNewlyCreatedDBObject(aPlnLin, True)
                End If
                ' The commit runs even when nothing was appended, which ends the transaction
                ' without changes; an exception before it leaves the Using to dispose the
                ' transaction uncommitted.
                aTrans.Commit()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Builds one outline around the points of each selected entity at a prompted distance d: a
    ''' circle at every point and a rectangle along every step between consecutive points, all
    ''' united into one region and turned back into polylines. The temporary circles and rectangles
    ''' are erased once the region has been built from them.
    ''' </summary>
    Public Sub BufferZone()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        SupExtEditor.ActEdt.WriteMessage(vbLf + "DS> Select Objects ...")
        Dim aPrmSelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection

        If aPrmSelRes.Status = PromptStatus.OK Then
            Dim aPrmDst As New PromptDistanceOptions(vbCrLf + "DS> Offset Distance:")
            ' The suggested distance is the current TEXTSIZE system variable, read each time the
            ' command runs.
            aPrmDst.DefaultValue = CDbl(DocAcad.Application.GetSystemVariable("TEXTSIZE"))
            Dim aPrmDblRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(aPrmDst)
            If aPrmDblRes.Status = PromptStatus.OK Then
                Dim aArray As New List(Of ObjectId)
                Using aTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    'Create the rings
                    Dim aBlkRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                    Dim aNxtOid As ObjectId
                    For Each aNxtOid In aPrmSelRes.Value.GetObjectIds
                        Dim aEnt As Entity = aTrans.GetObject(aNxtOid, OpenMode.ForRead)
                        Dim aP3dLst As List(Of Point3d) = SupExtEntity.Points(aEnt, 0)
                        ' Declared inside the entity loop, so rectangles only join consecutive
                        ' points of the same entity. The origin stands for no previous point yet,
                        ' and a point lying exactly on the origin is treated the same way.
                        Dim aP3dPrv As Point3d = Point3d.Origin
                        For Each aP3dNxt As Point3d In aP3dLst
                            Dim aPlnRng As New Polyline(2)
                            aPlnRng.SetDatabaseDefaults()
                            ' Two vertices with bulge 1 each are two half arcs, so the closed
                            ' polyline is a full circle of radius d around the point. For d = 2 at
                            ' (10,5) the vertices are (8,5) and (12,5).
                            aPlnRng.AddVertexAt(0, _
                                                New Point2d(aP3dNxt.X - aPrmDblRes.Value, aP3dNxt.Y), _
                                                1, 0, 0)
                            aPlnRng.AddVertexAt(1, _
                                                New Point2d(aP3dNxt.X + aPrmDblRes.Value, aP3dNxt.Y), _
                                                1, 0, 0)
                            aPlnRng.Closed = True
                            aBlkRec.AppendEntity(aPlnRng)
                            aTrans.AddNewlyCreatedDBObject(aPlnRng, True)
                            ' Every temporary circle and rectangle id is kept here so they can all
                            ' be gathered for the region and erased afterwards in one call.
                            aArray.Add(aPlnRng.ObjectId)
                            If aP3dPrv.Equals(Point3d.Origin) = False Then
                                Dim aPlnSeg As New Polyline(4)
                                aPlnSeg.SetDatabaseDefaults()
                                ' Both ends are offset perpendicular to the step azimuth, at +270
                                ' and +90 degrees, by d, giving a rectangle of width 2d whose
                                ' short sides pass through the two points and match the diameters
                                ' of the circles there, so the union has no gaps.
                                Dim aAziSeg As Double = SupExtMath.Azimuth(aP3dPrv, aP3dNxt)
                                aPlnSeg.AddVertexAt(0, SupExtPoint3d.To2D(SupExtMath.PntPolar(aP3dPrv, aAziSeg + 270, aPrmDblRes.Value, Double.MinValue)), 0, 0, 0)
                                aPlnSeg.AddVertexAt(1, SupExtPoint3d.To2D(SupExtMath.PntPolar(aP3dNxt, aAziSeg + 270, aPrmDblRes.Value, Double.MinValue)), 0, 0, 0)
                                aPlnSeg.AddVertexAt(2, SupExtPoint3d.To2D(SupExtMath.PntPolar(aP3dNxt, aAziSeg + 90, aPrmDblRes.Value, Double.MinValue)), 0, 0, 0)
                                aPlnSeg.AddVertexAt(3, SupExtPoint3d.To2D(SupExtMath.PntPolar(aP3dPrv, aAziSeg + 90, aPrmDblRes.Value, Double.MinValue)), 0, 0, 0)
                                aPlnSeg.Closed = True
                                aBlkRec.AppendEntity(aPlnSeg)
                                aTrans.AddNewlyCreatedDBObject(aPlnSeg, True)
                                aArray.Add(aPlnSeg.ObjectId)
                            End If
                            aP3dPrv = aP3dNxt
                        Next
                    Next
                    'Create the region
                    Dim aDboCol As New DBObjectCollection
                    Dim aOidNxt As ObjectId
                    For Each aOidNxt In aArray
                        Dim aEntNxt As Entity = aTrans.GetObject(aOidNxt, OpenMode.ForRead)
                        aDboCol.Add(aEntNxt)
                    Next
                    ' CreateFromCurves returns one region per closed curve; the first becomes the
                    ' base and each later one is united into it and disposed, since after the
                    ' union only aRegPrm is added to the database. With a single region the loop
                    ' does not run.
                    Dim aCurCol As DBObjectCollection _
                        = Region.CreateFromCurves(aDboCol)
                    Dim aRegPrm As Region = aCurCol.Item(0)
                    aRegPrm.SetDatabaseDefaults()
                    For i As Integer = 1 To aCurCol.Count - 1
                        aRegPrm.BooleanOperation(BooleanOperationType.BoolUnite, aCurCol(i))
                        aCurCol(i).Dispose()
                    Next
                    aBlkRec.AppendEntity(aRegPrm)
                    aTrans.AddNewlyCreatedDBObject(aRegPrm, True)
                    ' The temporary curves are erased by id while the transaction is still open,
                    ' after the region no longer needs them.
                    SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, aArray)
                    ' The united region is converted to polylines that are appended to model
                    ' space, and the region itself is then erased, so after the commit only these
                    ' polylines remain.
                    Dim aPlnCol As DBObjectCollection = SupExtRegion.ToPolylines(aRegPrm)
                    Dim aEntPrm As Entity
                    For Each aEntPrm In aPlnCol
                        aBlkRec.AppendEntity(aEntPrm)
                        aTrans.AddNewlyCreatedDBObject(aEntPrm, True)
                    Next
                    aRegPrm.Erase()
                    aTrans.Commit()
                End Using
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps two-way links in XData between arcs or lines and the survey points at their ends: the
    ''' curve stores point handles under DSCT_UPDATE and each point stores the handles of its linked
    ''' curves under DSCS_LNKGEOUPD. Create writes both sides, Edit Remove clears a record from
    ''' either side, and Update hands linked curves to AppCommand.ObjectUpdate.
    ''' </summary>
    Public Sub LinkedGeom()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Const CsPrmOpt = "PriOpt"
        Dim sRegApp As String = "DrwLnkGeo"
        Dim sPriOpt As String
        Dim aPrmKeyWor As New PromptKeywordOptions(vbNewLine + "DS> Option: ")
        aPrmKeyWor.Keywords.Add("Create")
        aPrmKeyWor.Keywords.Add("Edit")
        aPrmKeyWor.Keywords.Add("Update")
        ' The option saved under "C3DTools", sRegApp and PriOpt on the last run is offered as the
        ' default, with "Create" used when nothing is stored yet.
        aPrmKeyWor.Keywords.Default = _
            CStr(DotNetSupp.GenRegistry.RegGetValue("C3DTools", sRegApp, CsPrmOpt, "Create"))
        Dim aPrmRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(aPrmKeyWor)
        ' An accepted choice can come back as OK or Keyword, so both are taken; the choice is
        ' saved to the registry before it is acted on, even if a later prompt is cancelled.
        If aPrmRes.Status = PromptStatus.OK _
        Or aPrmRes.Status = PromptStatus.Keyword Then
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", sRegApp, CsPrmOpt, aPrmRes.StringResult)
            sPriOpt = aPrmRes.StringResult
            Select Case sPriOpt
                Case "Create"
                    Dim aPrmKeyWor2 As New PromptKeywordOptions(vbNewLine + "DS> Create: ")
                    aPrmKeyWor2.Keywords.Add("Arc")
                    aPrmKeyWor2.Keywords.Add("Line")
                    aPrmKeyWor2.Keywords.Add("Existing")
                    aPrmKeyWor2.Keywords.Default = CStr(DotNetSupp.GenRegistry.RegGetValue("C3DTools", sRegApp, "MakOpt", "Existing"))
                    Dim aPrmRes2 As PromptResult = SupExtEditor.ActEdt.GetKeywords(aPrmKeyWor2)
                    If aPrmRes2.Status = PromptStatus.OK _
                    Or aPrmRes2.Status = PromptStatus.Keyword Then
                        DotNetSupp.GenRegistry.RegPutValue("C3DTools", sRegApp, "MakOpt", aPrmRes2.StringResult)
                        Select Case aPrmRes2.StringResult
                            Case "Arc"
                            Case "Line"
                            Case "Existing"
                                Dim aTypVal As New List(Of TypedValue)
                                aTypVal.Add(New TypedValue(DxfCode.Start, "ARC,LINE"))
                                Dim aSelFlt As New SelectionFilter(aTypVal.ToArray)
                                ' The DXF start filter lets the user pick only ARC and LINE
                                ' entities for linking.
                                Dim aPrmSelRes3 As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(aSelFlt)
                                If aPrmSelRes3.Status = PromptStatus.OK Then
                                    ' AppSupport.AppUpdAct is True for the whole time the links
                                    ' are written and is set back to False only after the commit.
                                    AppSupport.AppUpdAct = True
                                    Using aTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                        Dim aNxtOid As ObjectId
                                        ' All survey points are fetched once and scanned again for
                                        ' every selected curve, so the work grows with curves
                                        ' times points.
                                        Dim aLysWpf As List(Of SurveyPoint) = Points.GetAll
                                        For Each aNxtOid In aPrmSelRes3.Value.GetObjectIds
                                            Dim aOidStr As ObjectId = Nothing
                                            Dim aOidEnd As ObjectId = Nothing
                                            Dim aOidMid As ObjectId = Nothing
                                            ' Start and end are matched by rounding both locations
                                            ' to 4 decimals and comparing X and Y only, so
                                            ' elevation is ignored; when several points match, the
                                            ' last in the list wins. A point that matched an end
                                            ' is never tried as the middle point.
                                            If aNxtOid.ObjectClass.Name = "AcDbArc" Then
                                                Using aArc As Arc = aNxtOid.GetObject(OpenMode.ForWrite)
                                                    Dim aP3dStr As Point3d = aArc.StartPoint
                                                    Dim aP3dEnd As Point3d = aArc.EndPoint
                                                    For Each aSvpNxt As SurveyPoint In aLysWpf
                                                        If SupExtPoint3d.To2D(SupExtPoint3d.Rounded(aSvpNxt.Location, 4)).Equals(SupExtPoint3d.To2D(SupExtPoint3d.Rounded(aP3dStr, 4))) Then
                                                            aOidStr = aSvpNxt.ObjectId
                                                        ElseIf SupExtPoint3d.To2D(SupExtPoint3d.Rounded(aSvpNxt.Location, 4)).Equals(SupExtPoint3d.To2D(SupExtPoint3d.Rounded(aP3dEnd, 4))) Then
                                                            aOidEnd = aSvpNxt.ObjectId
                                                        Else
                                                            ' Only the first other point lying within 0.0001 of
                                                            ' the arc, measured to its closest point on the
                                                            ' unextended arc, becomes the middle point; later
                                                            ' candidates are ignored once one is set.
                                                            If aOidMid.IsNull Then
                                                                Dim aP3dOcp As Point3d = _
                                                                    aArc.GetClosestPointTo(aSvpNxt.Location, False)
                                                                Dim aLenBtw As Double = SupExtMath.Distance(aP3dOcp, aSvpNxt.Location, False)
                                                                If aLenBtw < 0.0001 Then
                                                                    aOidMid = aSvpNxt.ObjectId
                                                                End If
                                                            End If
                                                        End If
                                                    Next
                                                    ' The app name is registered before XData is written
                                                    ' under it. An arc's record is "PLG", "SAC", then
                                                    ' the start, middle and end handles in that order.
                                                    SupExtDatabase.RegAppAdd(SupExtDatabase.ActDbs, "DSCT_UPDATE")
                                                    Using aResBuf As New ResultBuffer
                                                        aResBuf.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSCT_UPDATE"))
                                                        aResBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "PLG"))
                                                        aResBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "SAC"))
                                                        aResBuf.Add(New TypedValue(DxfCode.ExtendedDataHandle, aOidStr.Handle))
                                                        aResBuf.Add(New TypedValue(DxfCode.ExtendedDataHandle, aOidMid.Handle))
                                                        aResBuf.Add(New TypedValue(DxfCode.ExtendedDataHandle, aOidEnd.Handle))
                                                        aArc.XData = aResBuf
                                                    End Using
                                                End Using
                                            ElseIf aNxtOid.ObjectClass.Name = "AcDbLine" Then
                                                Using aLin As Line = aNxtOid.GetObject(OpenMode.ForWrite)
                                                    Dim aP3dStr As Point3d = aLin.StartPoint
                                                    Dim aP3dEnd As Point3d = aLin.EndPoint
                                                    For Each aSvpNxt As SurveyPoint In aLysWpf
                                                        If SupExtPoint3d.To2D(SupExtPoint3d.Rounded(aSvpNxt.Location, 4)).Equals(SupExtPoint3d.To2D(SupExtPoint3d.Rounded(aP3dStr, 4))) Then
                                                            aOidStr = aSvpNxt.ObjectId
                                                        ElseIf SupExtPoint3d.To2D(SupExtPoint3d.Rounded(aSvpNxt.Location, 4)).Equals(SupExtPoint3d.To2D(SupExtPoint3d.Rounded(aP3dEnd, 4))) Then
                                                            aOidEnd = aSvpNxt.ObjectId
                                                        End If
                                                    Next
                                                    ' A line's record is "PLG" followed by the start and
                                                    ' end handles only, with no "SAC" and no middle
                                                    ' handle.
                                                    SupExtDatabase.RegAppAdd(SupExtDatabase.ActDbs, "DSCT_UPDATE")
                                                    Using aResBuf As New ResultBuffer
                                                        aResBuf.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSCT_UPDATE"))
                                                        aResBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "PLG"))
                                                        aResBuf.Add(New TypedValue(DxfCode.ExtendedDataHandle, aOidStr.Handle))
                                                        aResBuf.Add(New TypedValue(DxfCode.ExtendedDataHandle, aOidEnd.Handle))
                                                        aLin.XData = aResBuf
                                                    End Using
                                                End Using
                                            End If

                                            ' Each found point, with Null ids skipped because they
                                            ' fail IsValid, has its existing DSCS_LNKGEOUPD
                                            ' handles read, this curve added through CheckAdd, and
                                            ' the whole list written back, so one point can carry
                                            ' links to several curves.
                                            Dim aOidLst As New List(Of ObjectId)({aOidStr, aOidMid, aOidEnd})
                                            For Each aOidPnt As ObjectId In aOidLst
                                                If aOidPnt.IsValid Then
                                                    Dim aOidFlt As New List(Of ObjectId)
                                                    Dim aEntNxt As Entity = aOidPnt.GetObject(OpenMode.ForWrite)
                                                    ' GetXDataForApplication returns Nothing when the
                                                    ' point has no record under that app, in which case
                                                    ' the list starts with just this curve.
                                                    If aEntNxt.GetXDataForApplication("DSCS_LNKGEOUPD") IsNot Nothing Then
                                                        Using aResBuf As ResultBuffer = aEntNxt.GetXDataForApplication("DSCS_LNKGEOUPD")
                                                            For Each aTypVal2 As TypedValue In aResBuf
                                                                If aTypVal2.TypeCode = DxfCode.ExtendedDataHandle Then
                                                                    ' Stored handles are turned back into ids with
                                                                    ' ObjMix2Oid and merged through CheckAdd before the
                                                                    ' current curve is added.
                                                                    SupExtObjectId.CheckAdd(aOidFlt, SupExtObjectId.ObjMix2Oid(aTypVal2.Value))
                                                                End If
                                                            Next
                                                        End Using
                                                    End If
                                                    SupExtObjectId.CheckAdd(aOidFlt, aNxtOid)
                                                    SupExtDatabase.RegAppAdd(SupExtDatabase.ActDbs, "DSCS_LNKGEOUPD")
                                                    Using aResBuf As New ResultBuffer
                                                        aResBuf.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSCS_LNKGEOUPD"))
                                                        For Each aOidNxt As ObjectId In aOidFlt
                                                            aResBuf.Add(New TypedValue(DxfCode.ExtendedDataHandle, aOidNxt.Handle))
                                                        Next
                                                        ' Assigning XData under this app name replaces the
                                                        ' point's previous record for that app with the
                                                        ' merged list.
                                                        aEntNxt.XData = aResBuf
                                                    End Using
                                                End If
                                            Next
                                        Next
                                        aTrans.Commit()
                                    End Using
                                    AppSupport.AppUpdAct = False
                                End If
                        End Select
                    End If
                Case "Edit"
                    Dim aPrmKeyEdt As New PromptKeywordOptions(vbNewLine + "DS> Edit: ")
                    aPrmKeyEdt.Keywords.Add("Remove")
                    aPrmKeyEdt.Keywords.Default = CStr(DotNetSupp.GenRegistry.RegGetValue("C3DTools", sRegApp, "EdtOpt", "Remove"))
                    Dim aPrmRes2 As PromptResult = SupExtEditor.ActEdt.GetKeywords(aPrmKeyEdt)
                    If aPrmRes2.Status = PromptStatus.OK _
                    Or aPrmRes2.Status = PromptStatus.Keyword Then
                        DotNetSupp.GenRegistry.RegPutValue("C3DTools", sRegApp, "EdtOpt", aPrmRes2.StringResult)
                        Select Case aPrmRes2.StringResult
                            Case "Remove"
                                Dim aTypVal As New List(Of TypedValue)
                                ' Only ARC, LINE or AECC_COGO_POINT entities that carry XData
                                ' under either app can be picked; the Operator pair brackets the
                                ' two app names as an OR.
                                aTypVal.Add(New TypedValue(DxfCode.Start, "ARC,LINE,AECC_COGO_POINT"))
                                aTypVal.Add(New TypedValue(DxfCode.Operator, "<OR"))
                                aTypVal.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSCS_LNKGEOUPD"))
                                aTypVal.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSCT_UPDATE"))
                                aTypVal.Add(New TypedValue(DxfCode.Operator, "OR>"))
                                Dim aSelFlt As New SelectionFilter(aTypVal.ToArray)
                                Dim aPrmSelRes3 As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(aSelFlt)
                                If aPrmSelRes3.Status = PromptStatus.OK Then
                                    Using aTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                        For Each aOidNxt As ObjectId In aPrmSelRes3.Value.GetObjectIds
                                            Dim aEntNxt As Entity = aOidNxt.GetObject(OpenMode.ForWrite)
                                            ' Assigning a buffer that holds only the app name
                                            ' deletes that app's XData. DSCS_LNKGEOUPD is checked
                                            ' first, so an entity holding both records loses only
                                            ' that one on this run; the partner objects of a link
                                            ' keep their own records.
                                            If aEntNxt.GetXDataForApplication("DSCS_LNKGEOUPD") IsNot Nothing Then
                                                aEntNxt.XData = _
                                                    New ResultBuffer(New TypedValue() _
                                                                         {New TypedValue(DxfCode.ExtendedDataRegAppName, "DSCS_LNKGEOUPD")})
                                            ElseIf aEntNxt.GetXDataForApplication("DSCT_UPDATE") IsNot Nothing Then
                                                aEntNxt.XData = _
                                                    New ResultBuffer(New TypedValue() _
                                                                         {New TypedValue(DxfCode.ExtendedDataRegAppName, "DSCT_UPDATE")})
                                            End If
                                        Next
                                        aTrans.Commit()
                                    End Using
                                End If
                        End Select
                    End If
                ' Only arcs and lines carrying DSCT_UPDATE XData can be picked; their ids are
                ' passed to AppCommand.ObjectUpdate while a transaction is open, and it is
                ' committed afterwards.
                Case "Update"

                    Dim aTypValLst As New List(Of TypedValue)
                    aTypValLst.Add(New TypedValue(DxfCode.Start, "ARC,LINE"))
                    aTypValLst.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSCT_UPDATE"))
                    Dim aSelFlt As New SelectionFilter(aTypValLst.ToArray)
                    Dim aPrmSelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(aSelFlt)
                    If aPrmSelRes.Status = PromptStatus.OK Then
                        Using aTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            Dim aOidLst As New List(Of ObjectId)(aPrmSelRes.Value.GetObjectIds)
                            AppCommand.ObjectUpdate(aOidLst)
                            aTrans.Commit()
                        End Using
                    End If
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Draws a centreline between exactly two selected lightweight polylines, either by pairing
    ''' evenly spaced stations along both and joining their midpoints, or by contouring a TIN built
    ''' from copies of the two lines set to different elevations.
    ''' </summary>
    Public Sub PolylineMidway()
        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Two Polylines ...")
        Dim aFltTvs As New List(Of TypedValue)
        aFltTvs.Add(New TypedValue(DxfCode.Start, "LWPOLYLINE"))
        Dim aFlt As New SelectionFilter(aFltTvs.ToArray)
        Dim aPsr As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(aFlt)
        If aPsr.Status = PromptStatus.OK Then
            Dim aOidLst As New List(Of ObjectId)(aPsr.Value.GetObjectIds)
            ' Any selection other than exactly two polylines only echoes a message and creates
            ' nothing.
            If aOidLst.Count = 2 Then

                Dim aPkoRes As New PromptKeywordOptions(vbNewLine & "DS> Method ")
                aPkoRes.Keywords.Add("Sampling")
                aPkoRes.Keywords.Add("Triangulation")
                aPkoRes.Keywords.Default = _
                    CStr(DotNetSupp.GenRegistry.RegGetValue("C3DTools", "DrwPlnMid", "PriOpt", "Sampling"))
                Dim aKwrRes As PromptResult = SupExtEditor.ActEdt().GetKeywords(aPkoRes)

                If aKwrRes.Status = PromptStatus.OK Or aKwrRes.Status = PromptStatus.Keyword Then
                    DotNetSupp.GenRegistry.RegPutValue("C3DTools", "DrwPlnMid", "PriOpt", aKwrRes.StringResult)
                    Select Case aKwrRes.StringResult
                        Case "Sampling"
                            ' The number of divisions N defaults to 100; the prompt puts no lower
                            ' bound on it.
                            Dim aPioRes As New PromptIntegerOptions(vbNewLine & "DS> Number of Divisions:")
                            aPioRes.DefaultValue = 100
                            Dim aPirRes As PromptIntegerResult = SupExtEditor.ActEdt.GetInteger(aPioRes)
                            If aPirRes.Status = PromptStatus.OK Then
                                Dim iCtlNmb As Integer = aPirRes.Value
                                Using aTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                    Dim aBlkRec As BlockTableRecord = _
                                        SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                                    Dim aPlnLin0 As Polyline = aOidLst.Item(0).GetObject(OpenMode.ForRead)
                                    Dim aPlnLin1 As Polyline = aOidLst.Item(1).GetObject(OpenMode.ForRead)
                                    Dim dLenPln0 As Double = aPlnLin0.Length
                                    ' Each polyline gets its own spacing, its length over N, so
                                    ' both yield N + 1 stations at 0, L/N, ..., L and the i-th
                                    ' stations match by fraction of length. For L = 50 and N = 5
                                    ' the distances are 0, 10, 20, 30, 40, 50. With N of 0 or less
                                    ' the loop does not run and only the two ends are used.
                                    Dim dGapPlnLin0 As Double = dLenPln0 / DotNetSupp.GenInteger.ToDouble(iCtlNmb)
                                    Dim aLatDstLst0 As New List(Of Double)
                                    aLatDstLst0.Add(0)
                                    For iLatStp As Integer = 1 To iCtlNmb - 1
                                        aLatDstLst0.Add(dGapPlnLin0 * iLatStp)
                                    Next
                                    ' The full length is appended directly rather than N times the
                                    ' spacing, so the last station is exactly at the polyline's
                                    ' end.
                                    aLatDstLst0.Add(dLenPln0)
                                    Dim aPnt3dLst0 As List(Of Point3d) = SupExtCurve.PointsAtDist(aPlnLin0, aLatDstLst0)

                                    Dim dLenPln1 As Double = aPlnLin1.Length
                                    Dim dGapPlnLin1 As Double = dLenPln1 / DotNetSupp.GenInteger.ToDouble(iCtlNmb)
                                    Dim aLatDstLst1 As New List(Of Double)
                                    aLatDstLst1.Add(0)
                                    For iLatStp As Integer = 1 To iCtlNmb - 1
                                        aLatDstLst1.Add(dGapPlnLin1 * iLatStp)
                                    Next
                                    aLatDstLst1.Add(dLenPln1)
                                    Dim aPnt3dLst1 As List(Of Point3d) = SupExtCurve.PointsAtDist(aPlnLin1, aLatDstLst1)

                                    ' If the second polyline's start is farther from the first's
                                    ' start than its own end is, it runs the other way, so its
                                    ' stations are reversed to pair start with start.
                                    If SupExtMath.Distance(aPnt3dLst0(0), aPnt3dLst1(0), False) > SupExtMath.Distance(aPnt3dLst0(0), aPnt3dLst1(aPnt3dLst1.Count - 1), False) Then
                                        aPnt3dLst1.Reverse()
                                    End If

                                    Dim aPnt3dMid As New List(Of Point3d)
                                    For iStp As Integer = 0 To aPnt3dLst0.Count - 1
                                        ' Each pair of stations with the same index gives one
                                        ' midpoint, so the centreline has as many vertices as the
                                        ' first list has stations.
                                        aPnt3dMid.Add(SupExtPoint3d.HalfWayTo(aPnt3dLst0.Item(iStp), aPnt3dLst1.Item(iStp)))
                                    Next
                                    Dim aPlnCtl As New Polyline(aPnt3dMid.Count)
                                    aPlnCtl.SetDatabaseDefaults()
                                    For Each aP3dNxt As Point3d In aPnt3dMid
                                        ' Vertices are appended at NumberOfVertices, keeping
                                        ' station order; Z is dropped by To2D.
                                        aPlnCtl.AddVertexAt(aPlnCtl.NumberOfVertices, SupExtPoint3d.To2D(aP3dNxt), 0, 0, 0)
                                    Next
                                    aBlkRec.AppendEntity(aPlnCtl)
                                    aTrans.AddNewlyCreatedDBObject(aPlnCtl, True)
                                    aTrans.Commit()
                                End Using
                            End If
                        ' Builds the centreline as the zero contour of a surface that runs from
                        ' the first polyline at one elevation to the second at another.
                        Case "Triangulation"
                            Dim aPntExt As New List(Of Point3d)
                            Using aTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                Dim aBlkRec As BlockTableRecord = _
                                    SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                                Dim aPlnLin0 As Polyline = aOidLst.Item(0).GetObject(OpenMode.ForRead)
                                Dim aPlnLin1 As Polyline = aOidLst.Item(1).GetObject(OpenMode.ForRead)
                                ' Clones carry the changed elevations, so the selected polylines
                                ' keep theirs; the clones are never added to the database and are
                                ' disposed by the Using blocks.
                                Using aClnPln0 As Polyline = aPlnLin0.Clone
                                    Using aClnPln1 As Polyline = aPlnLin1.Clone
                                        ' With the lines at -1 and +1, each triangle that spans
                                        ' both slopes linearly from one to the other, so the
                                        ' contour at 0 runs halfway between them.
                                        aClnPln0.Elevation = -1
                                        aClnPln1.Elevation = 1
                                        aPntExt.AddRange(SupExtEntity.Points(aClnPln0, -1).ToArray)
                                        aPntExt.AddRange(SupExtEntity.Points(aClnPln1, -1).ToArray)

                                    End Using
                                End Using
                                Dim aTinSrf As New SurfaceModel.TinSurface
                                aTinSrf.SetPoints(aPntExt)
                                aTinSrf.Build(False)
                                ' New Double(0) {} is a one-element array holding 0, so only the
                                ' zero contour is requested.
                                Dim aEvnLst As New List(Of Double)(New Double(0) {})
                                ' Each contour comes back as its own point list and is drawn as a
                                ' separate polyline, so a broken contour gives several polylines.
                                Dim a2dCtlRng As List(Of List(Of Point3d)) = aTinSrf.Contours(aEvnLst, Nothing)
                                For Each aLis3d As List(Of Point3d) In a2dCtlRng
                                    Dim aPlnCtl As New Polyline(aLis3d.Count)
                                    aPlnCtl.SetDatabaseDefaults()
                                    For Each aP3dNxt As Point3d In aLis3d
                                        aPlnCtl.AddVertexAt(aPlnCtl.NumberOfVertices, SupExtPoint3d.To2D(aP3dNxt), 0, 0, 0)
                                    Next
                                    aBlkRec.AppendEntity(aPlnCtl)
                                    aTrans.AddNewlyCreatedDBObject(aPlnCtl, True)
                                Next
                                aTinSrf = Nothing
                                aTrans.Commit()
                            End Using
                    End Select
                End If
            Else
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "Incorrect Number Selected!", True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds Thiessen cells for survey points inside a picked boundary polyline: it triangulates
    ''' the points, draws Voronoi edges as lines clipped or extended to the boundary, traces closed
    ''' areas from seed points, links each traced polygon to a survey point through XData and can
    ''' report areas. Four Yes/No switches control extension, polygon drawing, reporting and
    ''' trimming.
    ''' </summary>
    Public Sub ThiessenPolygons()

        SupExtEditor.DrawClear(SupExtEditor.ActEdt)

        Dim sCmdKey As String = "DrwThePol"
        Dim lExit As Boolean = False
        Dim aPlnBnd As ObjectId = ObjectId.Null
        ' The four switches start from stored registry values; toggles in the prompt loop only
        ' change these locals, which are written back only after a boundary and at least one point
        ' have been chosen.
        Dim sDrwPol As String = CStr(DotNetSupp.GenRegistry.RegGetValue("C3DTools", sCmdKey, "DrwPol", "No"))
        Dim sExtSeg As String = CStr(DotNetSupp.GenRegistry.RegGetValue("C3DTools", sCmdKey, "ExtSeg", "Yes"))
        Dim sGenRep As String = CStr(DotNetSupp.GenRegistry.RegGetValue("C3DTools", sCmdKey, "GenRep", "No"))
        Dim sTrmSeg As String = CStr(DotNetSupp.GenRegistry.RegGetValue("C3DTools", sCmdKey, "TrmSeg", "Yes"))
        ' Loops until a polyline is picked or the prompt is cancelled; a keyword flips one switch
        ' between Yes and No and the prompt repeats with the updated echo line. Any other status
        ' also repeats the prompt.
        While Not lExit
            SupExtEditor.EchoString(SupExtEditor.ActEdt, _
                                    String.Format("DS> Extend [{0}], Polygons [{1}], Report [{2}], Trim [{3}]", sExtSeg, sDrwPol, sGenRep, sTrmSeg), True)
            Dim aPrmEnt As New PromptEntityOptions(vbCrLf + "DS> Boundary Polyline: ")
            aPrmEnt.SetRejectMessage(vbCrLf + "DS> Select a polyline.")
            ' Passing True makes this an exact match, so only the Polyline class itself is
            ' accepted and not classes derived from it.
            aPrmEnt.AddAllowedClass(GetType(Polyline), True)
            aPrmEnt.Keywords.Add("Extend")
            aPrmEnt.Keywords.Add("Polygons")
            aPrmEnt.Keywords.Add("Report")
            aPrmEnt.Keywords.Add("Trim")
            Dim aPrmRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(aPrmEnt)
            If aPrmRes.Status = PromptStatus.Keyword Then
                Select Case aPrmRes.StringResult
                    Case "Extend"
                        sExtSeg = CStr(IIf(sExtSeg = "Yes", "No", "Yes"))
                    Case "Polygons"
                        sDrwPol = CStr(IIf(sDrwPol = "Yes", "No", "Yes"))
                    Case "Report"
                        sGenRep = CStr(IIf(sGenRep = "Yes", "No", "Yes"))
                    Case "Trim"
                        sTrmSeg = CStr(IIf(sTrmSeg = "Yes", "No", "Yes"))
                End Select
            ElseIf aPrmRes.Status = PromptStatus.OK Then
                aPlnBnd = aPrmRes.ObjectId
                lExit = True
            ElseIf aPrmRes.Status = PromptStatus.Cancel Then
                lExit = True
            End If
        End While

        ' A cancelled prompt leaves aPlnBnd as ObjectId.Null, which fails IsValid and ends the
        ' command with nothing saved.
        If aPlnBnd.IsValid Then

            Dim aWpfLst As List(Of SurveyPoint) = Nothing
            ' The points are selected while this transaction is open; the returned list is used
            ' after the commit.
            Using aTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                'Make the list of points
                aWpfLst = Points.SelectPoints("")
                aTrans.Commit()
            End Using
            If aWpfLst.Count > 0 Then

                'Start of Thiessen generation
                Dim dAutPerBnd As Double = 0
                Dim aP3dLstBnd As New List(Of Point3d)
                Dim aOidLstPln As New List(Of ObjectId)
                DotNetSupp.GenRegistry.RegPutValue("C3DTools", sCmdKey, "DrwPol", sDrwPol)
                DotNetSupp.GenRegistry.RegPutValue("C3DTools", sCmdKey, "ExtSeg", sExtSeg)
                DotNetSupp.GenRegistry.RegPutValue("C3DTools", sCmdKey, "GenRep", sGenRep)
                DotNetSupp.GenRegistry.RegPutValue("C3DTools", sCmdKey, "TrmSeg", sTrmSeg)
                'Create all the polylines by blocks
                Dim aSegLstThe As List(Of Segment) = Nothing
                Dim aTriLst As List(Of Triangle) = Nothing
                ' Locations are taken in the same order as aWpfLst; they feed the triangulation
                ' and later serve as the first seeds for tracing.
                Dim aP3dLstSvp As List(Of Point3d) = PointList.Locations(aWpfLst)
                Using aTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    'Get the boundary polyline.
                    Dim aBlkRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                    Dim aPlnBndExs As Polyline = aPlnBnd.GetObject(OpenMode.ForRead)
                    ' The boundary's area is kept for choosing the inward offset and for the
                    ' report's percentages and area difference.
                    dAutPerBnd = aPlnBndExs.Area
                    ' The flattened copy supplies the vertex list used by every Encloses test and
                    ' is the curve that trimmed lines are intersected with; it is disposed at the
                    ' end of this Using block.
                    Using aPlnBndFlt As Curve = SupExtCurve.Flattened(aPlnBndExs)
                        aP3dLstBnd = SupExtCurve.Points(aPlnBndFlt)

                        'Make a triangulation and the thiessen polygons
                        aTriLst = Triangulation.Triangulate(aP3dLstSvp, False)
                        'Draw the triangles
                        aSegLstThe = New List(Of Segment)
                        ' Each triangle contributes its three edges through SegmentList.CheckAdd;
                        ' these edges are drawn with DrawLine and reused later to match points
                        ' outside the boundary to polygons.
                        For Each aTri As Triangle In aTriLst
                            SegmentList.CheckAdd(aSegLstThe, New Segment(aTri.PointA, aTri.PointB))
                            SegmentList.CheckAdd(aSegLstThe, New Segment(aTri.PointB, aTri.PointC))
                            SegmentList.CheckAdd(aSegLstThe, New Segment(aTri.PointC, aTri.PointA))
                        Next
                        For Each aSegThe As Segment In aSegLstThe
                            SupExtEditor.DrawLine(SupExtEditor.ActEdt, aSegThe.BegPnt, aSegThe.EndPnt, 8)
                        Next
                        Dim aSegLstVor As List(Of Segment) = TriangleList.Voronoi(aTriLst, 4)
                        'Flip the polygons inward if they are outside the boundary.
                        For Each aSegVor As Segment In aSegLstVor
                            ' Reversing a segment that starts outside and ends inside makes BegPnt
                            ' the inside end, which the clipping below relies on because it
                            ' measures distance and azimuth from BegPnt.
                            If (SupExtPoint3d.Encloses(aP3dLstBnd, aSegVor.BegPnt) = False) _
                            AndAlso (SupExtPoint3d.Encloses(aP3dLstBnd, aSegVor.EndPnt) = True) Then
                                aSegVor.Reverse()
                            End If
                        Next
                        'Draw all the polygons
                        For Each aSegVor As Segment In aSegLstVor
                            ' Segments with both ends outside the boundary are skipped and produce
                            ' no line.
                            If SupExtPoint3d.Encloses(aP3dLstBnd, aSegVor.BegPnt) _
                            OrElse SupExtPoint3d.Encloses(aP3dLstBnd, aSegVor.EndPnt) Then
                                Dim aP3dCol As New Point3dCollection
                                ' Each kept segment is first added as a real Line so that
                                ' IntersectWith can be called on it and its end moved.
                                Dim aLinNew As Line = _
                                    SupExtBlockRec.AddLine(aBlkRec, aSegVor.BegPnt, aSegVor.EndPnt).GetObject(OpenMode.ForWrite)
                                ' A segment with EndInd of -1 is extended only when Extend is Yes,
                                ' intersecting the boundary with the line extended. Otherwise,
                                ' when Trim is Yes and the segment leaves the boundary, the line
                                ' is extended to meet the flattened boundary.
                                If aSegVor.EndInd = -1 Then
                                    If sExtSeg = "Yes" Then aPlnBndExs.IntersectWith(aLinNew, Intersect.ExtendArgument, aP3dCol, IntPtr.Zero, IntPtr.Zero)
                                Else
                                    If sTrmSeg = "Yes" Then
                                        If SupExtPoint3d.Encloses(aP3dLstBnd, aSegVor.BegPnt) = True _
                                        And SupExtPoint3d.Encloses(aP3dLstBnd, aSegVor.EndPnt) = False Then
                                            aLinNew.IntersectWith(aPlnBndFlt, Intersect.ExtendThis, aP3dCol, IntPtr.Zero, IntPtr.Zero)
                                        End If
                                    End If
                                End If
                                ' Crossings are sorted by distance from BegPnt and the nearest one
                                ' in the segment's own direction, same azimuth within 1e-8,
                                ' becomes the new end. From (0,0) towards (10,0) with crossings at
                                ' (-4,0) and (6,0), (-4,0) has the opposite azimuth, so the end
                                ' moves to (6,0). With no crossing the line keeps its end.
                                If aP3dCol.Count > 0 Then
                                    Dim aP3dLst As List(Of Point3d) = SupExtPntCollection.ToList3D(aP3dCol)
                                    SupExtPoint3d.SortByDist(aP3dLst, aSegVor.BegPnt)
                                    For Each aP3dNxt As Point3d In aP3dLst
                                        Dim iSegAzm As Double = SupExtMath.Azimuth(aSegVor.BegPnt, aP3dNxt)
                                        Dim iLinAzm As Double = SupExtMath.Azimuth(aSegVor.BegPnt, aSegVor.EndPnt)
                                        If DotNetSupp.GenDouble.FuzzEqual(iSegAzm, iLinAzm, 0.00000001) Then
                                            aLinNew.EndPoint = aP3dNxt
                                            Exit For
                                        End If
                                    Next
                                End If
                                ' Every Voronoi line id is kept so that all of them can be erased
                                ' once the cells have been traced.
                                aOidLstPln.Add(aLinNew.ObjectId)
                            End If
                        Next
                    End Using
                    aTrans.Commit()
                End Using 'End of Thiessen or Voronoi diagram

                'Do the polygons polylines on the drawing or just do a report.
                If sDrwPol = "Yes" Then

                    'Hide all the view elements to increase speed.
                    Dim aOidLstPly As New List(Of ObjectId)
                    ' Points are set invisible in their own committed transaction, so they stay
                    ' hidden through every TraceBoundary call until the later transaction makes
                    ' the same list visible again.
                    Using aTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        For Each aWpfNxt As SurveyPoint In aWpfLst
                            Dim aEntNxt As Entity = aWpfNxt.ObjectId.GetObject(OpenMode.ForWrite)
                            aEntNxt.Visible = False
                        Next
                        aTrans.Commit()
                    End Using

                    ' Points outside the boundary are collected for the edge-midpoint matching
                    ' below, and any such point triggers the extra seeds from the inward offset.
                    Dim lLapOutFlg As Boolean = False
                    Dim aWpfOtbLst As New List(Of SurveyPoint)
                    For Each aSvpNxt As SurveyPoint In aWpfLst
                        If (SupExtPoint3d.Encloses(aP3dLstBnd, aSvpNxt.Location) = False) Then
                            aWpfOtbLst.Add(aSvpNxt)
                            lLapOutFlg = True
                        End If
                    Next

                    Dim aP3dLstOut As New List(Of Point3d)
                    If lLapOutFlg = True Then

                        'Set the curve offset zone large enough to get all pnts in the zone.
                        Dim dSrtDst As Double = 2

                        'Make sure to offset in the right location and a short distance to locate LAP points
                        Using aTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            Dim aBlkRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                            Dim aPlnBndExs As Polyline = aPlnBnd.GetObject(OpenMode.ForRead)
                            ' The offset sign follows the boundary's winding through Clockwise,
                            ' and only an offset polyline with less area than the boundary is
                            ' used, so the seeds come from the inside copy. No Commit is called,
                            ' so the appended offset curves are rolled back when the transaction
                            ' is disposed and only the collected points remain.
                            Dim dOffVal As Double = CDbl(IIf(SupExtPoint3d.Clockwise(aP3dLstBnd), dSrtDst, DotNetSupp.GenDouble.Inverted(dSrtDst)))
                            Dim aDboOff As DBObjectCollection = aPlnBndExs.GetOffsetCurves(dOffVal)
                            For Each aDboPrm As DBObject In aDboOff
                                aBlkRec.AppendEntity(aDboPrm)
                                aTrans.AddNewlyCreatedDBObject(aDboPrm, True)
                                Dim aEntOff As Entity = aDboPrm.ObjectId.GetObject(OpenMode.ForWrite)
                                Dim aPlnOff As Polyline = TryCast(aEntOff, Polyline)
                                If aPlnOff IsNot Nothing Then
                                    If aPlnOff.Area < dAutPerBnd Then
                                        aP3dLstOut = SupExtEntity.Points(aPlnOff, dSrtDst)
                                    End If
                                End If
                            Next
                        End Using
                    End If
                    'Update the window extents
                    Dim aExt3d As Extents3d = SupExtPoint3d.Extents(aP3dLstBnd)
                    ' The view is zoomed to the boundary extents before tracing, and ZoomPrevious
                    ' restores the earlier view once tracing is done.
                    SupExtEditor.ZoomWindow(SupExtEditor.ActEdt, aExt3d.MinPoint, aExt3d.MaxPoint, 0.05F)

                    ' CMDECHO 0 and NOMUTT 1 silence command echo and prompts while tracing; they
                    ' are set back to 1 and 0 afterwards.
                    DocAcad.Application.SetSystemVariable("CMDECHO", 0)
                    DocAcad.Application.SetSystemVariable("NOMUTT", 1)

                    ' Seeds are every survey location followed by the inside-offset points, if any
                    ' were collected.
                    Dim aP3dLst As New List(Of Point3d)
                    aP3dLst.AddRange(aP3dLstSvp.ToArray)
                    aP3dLst.AddRange(aP3dLstOut.ToArray)

                    Dim dTimStr As Date = Now
                    Dim aExtLst As New List(Of Extents3d)
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Determining Polyline Areas ... ", False)
                    DotNetSupp.GenSystem.DoEvents()
                    Using aTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        Dim aBlkRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                        For Each aP3dNxt As Point3d In aP3dLst
                            ' TraceBoundary with False, no island detection, returns the closed
                            ' area around each seed as regions or polylines; regions are converted
                            ' to polylines and then disposed.
                            Dim aDboCol As DBObjectCollection = SupExtEditor.ActEdt.TraceBoundary(aP3dNxt, False)
                            For Each aDboNxt As DBObject In aDboCol
                                If TypeOf aDboNxt Is Region Then
                                    Dim aRgn As Region = aDboNxt
                                    Dim aDboPly As DBObjectCollection = SupExtRegion.ToPolylines(aRgn)
                                    For Each aPly As Polyline In aDboPly
                                        ' Several seeds can trace the same cell, so a polyline
                                        ' whose GeometricExtents equal an already added one is
                                        ' disposed instead of being appended.
                                        If aExtLst.Contains(aPly.GeometricExtents) = False Then
                                            aBlkRec.AppendEntity(aPly)
                                            aTrans.AddNewlyCreatedDBObject(aPly, True)
                                            aExtLst.Add(aPly.GeometricExtents)
                                            aOidLstPly.Add(aPly.ObjectId)
                                        Else
                                            aPly.Dispose()
                                        End If
                                    Next
                                    aRgn.Dispose()
                                ElseIf TypeOf aDboNxt Is Polyline Then
                                    Dim aPly As Polyline = aDboNxt
                                    If aExtLst.Contains(aPly.GeometricExtents) = False Then
                                        aBlkRec.AppendEntity(aPly)
                                        aTrans.AddNewlyCreatedDBObject(aPly, True)
                                        aExtLst.Add(aPly.GeometricExtents)
                                        aOidLstPly.Add(aPly.ObjectId)
                                    Else
                                        aPly.Dispose()
                                    End If
                                End If
                            Next
                        Next
                        aTrans.Commit()
                    End Using
                    ' The elapsed time since dTimStr is echoed in seconds with four decimals.
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Determining Polyline Areas ... " + Now.Subtract(dTimStr).TotalSeconds.ToString("0.0000 Seconds"), True)
                    DotNetSupp.GenSystem.DoEvents()

                    'Unhide all the points in the view.
                    SupExtEditor.ZoomPrevious(SupExtEditor.ActEdt)
                    DocAcad.Application.SetSystemVariable("NOMUTT", 0)
                    DocAcad.Application.SetSystemVariable("CMDECHO", 1)
                    Using aTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        For Each aWpfNxt As SurveyPoint In aWpfLst
                            Dim aEntNxt As Entity = aWpfNxt.ObjectId.GetObject(OpenMode.ForWrite)
                            aEntNxt.Visible = True
                        Next
                        'Clean up everything without deleting the points.
                        SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, aOidLstPln)
                        aTrans.Commit()
                    End Using

                    'Make the relationship between the polylines and the points.
                    Dim aOidLstLap As New List(Of ObjectId)
                    Using aTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                        ' Each traced polygon is linked to the first survey point in aWpfLst that
                        ' it encloses.
                        For Each aOidNxt As ObjectId In aOidLstPly

                            Dim aWpfFnd As SurveyPoint = Nothing
                            Dim aEntNxt As Polyline = aOidNxt.GetObject(OpenMode.ForWrite)
                            Dim aP3dLstFnd As List(Of Point3d) = SupExtCurve.Points(aEntNxt)
                            'Search through the existing points to see if they are surveypoint inside the polygon.
                            For Each aSvpNxt As SurveyPoint In aWpfLst
                                If SupExtPoint3d.Encloses(aP3dLstFnd, aSvpNxt.Location) = True Then
                                    aWpfFnd = aSvpNxt
                                    Exit For
                                End If
                            Next
                            'If the surveypoint is not inside then look for search all the segments for one close to the point extract.
                            If aWpfFnd Is Nothing Then
                                For Each aSvpNxt As SurveyPoint In aWpfOtbLst
                                    Dim aSegLst As New List(Of Segment)
                                    For Each aSegThe As Segment In aSegLstThe
                                        If SupExtPoint3d.FuzzEquals(aSegThe.BegPnt, aSvpNxt.Location, True) = True Then
                                            aSegLst.Add(aSegThe)
                                        ElseIf SupExtPoint3d.FuzzEquals(aSegThe.EndPnt, aSvpNxt.Location, True) = True Then
                                            aSegLst.Add(aSegThe.Reversed)
                                        End If
                                    Next
                                    Dim aP3dFni0 As Point3d = Nothing
                                    Dim lFinFoundFlg As Boolean = False
                                    For Each aSegRay As Segment In aSegLst
                                        For iStp As Integer = 0 To aP3dLstFnd.Count - 2
                                            Dim aP3dFni1 As Point3d = aP3dLstFnd.Item(iStp + 0)
                                            Dim aP3dFni2 As Point3d = aP3dLstFnd.Item(iStp + 1)
                                            ' PntIntDirDir writes the crossing point into aP3dFni0
                                            ' by reference, and only a result above zero is
                                            ' treated as a crossing.
                                            Dim dFiniInt As Double = SupExtMath.PntIntDirDir(aSegRay.BegPnt, aSegRay.EndPnt, aP3dFni1, aP3dFni2, aP3dFni0)
                                            If dFiniInt > 0 Then
                                                Dim aP3dCen As Point3d = SupExtPoint3d.HalfWayTo(aSegRay.BegPnt, aSegRay.EndPnt)
                                                If SupExtPoint3d.FuzzEquals(aP3dFni0, aP3dCen, True) = True Then
                                                    aWpfFnd = aSvpNxt
                                                    lFinFoundFlg = True
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                        If lFinFoundFlg = True Then Exit For
                                    Next
                                    ' The first outside point that matches ends the search for
                                    ' this polygon.
                                    If aWpfFnd IsNot Nothing Then
                                        Exit For
                                    End If
                                Next
                            End If

                            'If a point was found then create an XData Relationship with the polyline.
                            If aWpfFnd IsNot Nothing Then
                                ' The record holds the point's id, number, location to two
                                ' decimals and raw description, then each Extended pair;
                                ' Dictionary.Add throws if an Extended key repeats ObjectId,
                                ' PointNum, Location or Describe.
                                Dim asRelDic As New Dictionary(Of String, String)
                                asRelDic.Add("ObjectId", SupExtObjectId.AsString(aWpfFnd.ObjectId))
                                asRelDic.Add("PointNum", aWpfFnd.Point)
                                asRelDic.Add("Location", SupExtPoint3d.ToStringXYZ(aWpfFnd.Location, "0.00"))
                                asRelDic.Add("Describe", aWpfFnd.RawDescription)
                                For Each aKvpNxt As KeyValuePair(Of String, String) In aWpfFnd.Extended
                                    asRelDic.Add(aKvpNxt.Key, aKvpNxt.Value)
                                Next
                                ' Only polygons that received a record are listed in aOidLstLap,
                                ' and the report reads back just these.
                                SupExtEntity.SetExtended(aEntNxt, asRelDic, "DSMW_XDATA")
                                aOidLstLap.Add(aOidNxt)
                                'Make sure the surveypoint is removed from the list of points that need to be checked.
                                If aWpfOtbLst.Contains(aWpfFnd) = True Then
                                    ' A matched outside point is removed so that later polygons
                                    ' cannot claim it again; points inside the boundary are
                                    ' matched only by enclosure and are not removed.
                                    aWpfOtbLst.Remove(aWpfFnd)
                                End If
                            End If
                        Next

                        aTrans.Commit()
                    End Using

                    ' Builds a grid with one row per linked polygon, sorts it by point, then
                    ' appends total, boundary area and difference rows.
                    If sGenRep = "Yes" Then
                        Dim dPltAwgTotSum As Double = 0
                        Using aDtaGrd As New System.Windows.Forms.DataGridView
                            aDtaGrd.AllowUserToAddRows = False
                            aDtaGrd.RowHeadersVisible = False
                            aDtaGrd.Columns.Add("COL000", "Point")
                            aDtaGrd.Columns.Add("COL001", "Area")
                            aDtaGrd.Columns.Add("COL002", "Percent")
                            aDtaGrd.Columns.Add("COL003", "Description")

                            ' Column 0 is right-aligned, and columns 1 and 2, Area and Percent,
                            ' show three decimals.
                            aDtaGrd.Columns("COL000").DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight

                            For i As Integer = 1 To 2
                                aDtaGrd.Columns(i).DefaultCellStyle.Format = "N3"
                                aDtaGrd.Columns(i).DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
                            Next
                            aDtaGrd.Tag = "Thiessen Polygons Report"

                            ' This transaction only serves the reads of the linked polygons and
                            ' their XData and is disposed without a commit.
                            Using (SupExtDatabase.ActDbs.TransactionManager.StartTransaction)
                                For Each aOidNxt As ObjectId In aOidLstLap
                                    Dim aEntNxt As Polyline = aOidNxt.GetObject(OpenMode.ForRead)
                                    Dim aDicNxt As Dictionary(Of String, String) = _
                                       SupExtEntity.GetExtended(aEntNxt, "DSMW_XDATA")
                                    Dim iAddRow As Integer = aDtaGrd.Rows.Add()
                                    ' Numeric point numbers are stored as Integer so that they
                                    ' sort by value; any other point number stays as text.
                                    If IsNumeric(aDicNxt.Item("PointNum")) Then
                                        aDtaGrd.Item("COL000", iAddRow).Value = DotNetSupp.GenStrings.ToInteger(aDicNxt.Item("PointNum"))
                                    Else
                                        aDtaGrd.Item("COL000", iAddRow).Value = aDicNxt.Item("PointNum")
                                    End If
                                    aDtaGrd.Item("COL001", iAddRow).Value = aEntNxt.Area
                                    ' Percent is the polygon's area over the boundary area times
                                    ' 100; a cell of area 250 in a boundary of area 1000 shows
                                    ' 25.000.
                                    aDtaGrd.Item("COL002", iAddRow).Value _
                                        = DotNetSupp.GenDouble.MultiplyBy(DotNetSupp.GenDouble.DivideBy(aEntNxt.Area, dAutPerBnd), 100)
                                    aDtaGrd.Item("COL003", iAddRow).Value = aDicNxt.Item("Describe")
                                    ' Only linked polygons are summed, so traced cells without a
                                    ' record are left out of the total.
                                    dPltAwgTotSum += aEntNxt.Area
                                Next
                            End Using

                            ' When exactly one of the two compared cells holds an Integer, the
                            ' Integer sorts first; otherwise Handled stays False and the grid's
                            ' own comparison decides.
                            AddHandler aDtaGrd.SortCompare, _
                                Sub(sender As Object, e As System.Windows.Forms.DataGridViewSortCompareEventArgs)
                                    If (TypeOf e.CellValue1 Is Integer) Xor (TypeOf e.CellValue2 Is Integer) Then
                                        e.SortResult = If(TypeOf e.CellValue1 Is Integer, -1, 1)
                                        e.Handled = True
                                    End If
                                End Sub
                            aDtaGrd.Sort(aDtaGrd.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
                            ' The three summary rows are added after sorting so they stay at the
                            ' bottom: the sum of linked areas, the boundary area, and the sum
                            ' minus the boundary area.
                            aDtaGrd.Rows.Add("", dPltAwgTotSum, "", "Total of Rows")
                            aDtaGrd.Rows.Add("", dAutPerBnd, "", "Polyline Area")
                            aDtaGrd.Rows.Add("", DotNetSupp.GenDouble.Subtract(dPltAwgTotSum, dAutPerBnd), "", "Area Difference")
                            ' The grid is passed to PromptOutput while it is still alive, and the
                            ' Using disposes it once that call returns.
                            SupExtDataGrid.PromptOutput(aDtaGrd)
                        End Using

                    End If

                End If
                'End the pnts in polygons.
            End If
            'End if a polyline is traced or selected
        End If

    End Sub

End Module
