' Editor commands that work on selected linework: one slides a side of a closed figure until it
' reaches a target area, one audits figures for closure, duplicate, self-intersection and region
' problems, one breaks figures at distances, elevations, surface crossings or vertices, and one
' closes figures. Each command prompts through SupExtEditor.ActEdt and filters its selection by
' DXF entity names. Each one saves its last option or value with DotNetSupp.GenRegistry, and that
' value is the default the next time the command runs. Vertex data is read with GenFigures.GetData
' and then written back with GenFigures.SetData or passed to SupExtEntity.Break, all inside
' transactions on the active database.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports AecPropDataMgd = Autodesk.Aec.PropertyData.DatabaseServices


Partial Module FigCmdUtils


    ''' <summary>
    ''' Reshapes a closed figure to reach a typed target area. The two edges next to the picked
    ''' segment are lengthened or shortened by the same amount along their own directions, and the
    ''' search repeats until the area matches the target.
    ''' </summary>
    Public Sub AreaSlide()

        ' Clears glyphs left by an earlier run before this run draws new ones.
        SupExtEditor.DrawClear(SupExtEditor.ActEdt)

        Dim PtoPrm As New PromptEntityOptions(vbCrLf & "Select Segment:")
        Dim PerRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(PtoPrm)

        If PerRes.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            Using Tri As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim Poly As Entity = PerRes.ObjectId.GetObject(OpenMode.ForRead)
                ' The vertex list is changed only in memory, and it is written back to the entity
                ' only when the search converges.
                Dim Verts As List(Of Vertex3d) = GenFigures.GetData(Poly)
                Dim Crv As Curve = TryCast(Poly, Curve)
                ' An entity that is not a curve gives Nothing from TryCast, so it gets the same
                ' "not closed" message as an open curve.
                If Crv IsNot Nothing AndAlso Crv.Closed Then
                    Dim CurAra As Double = Vertex3dList.Area(Verts)
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Current Area: " & CurAra.ToString("N4"), True)
                    ' First Segment
                    Dim ter As Integer = 0
                    Dim ito As Boolean = False
                    ' Vertices tis(1) and tis(2) are the ones that move. They slide along the
                    ' edges that start at the fixed vertices tis(0) and tis(3).
                    Dim tis As List(Of Integer) = SupExtCurve.SegmentKeys(Crv, PerRes.PickedPoint)
                    ' The azimuths and the starting lengths are taken once. Each pass rebuilds the
                    ' moved points from them, so increm is an offset from the original lengths and
                    ' not a sum of earlier moves.
                    Dim ang1 As Double = SupExtMath.Azimuth(Verts(tis(0)).Point, Verts(tis(1)).Point)
                    Dim ang2 As Double = SupExtMath.Azimuth(Verts(tis(3)).Point, Verts(tis(2)).Point)
                    Dim len1 As Double = SupExtMath.Distance(Verts(tis(0)).Point, Verts(tis(1)).Point, False)
                    Dim len2 As Double = SupExtMath.Distance(Verts(tis(3)).Point, Verts(tis(2)).Point, False)
                    ' The glyphs show dots on all four vertices and two-way pointers on the two
                    ' moving vertices, which marks the slide directions.
                    If MapDefault.DisGlyTog Then
                        SupExtEditor.DrawDot(SupExtEditor.ActEdt, Verts(tis(0)).Point, 8)
                        SupExtEditor.DrawPointer(SupExtEditor.ActEdt, Verts(tis(1)).Point, ang1, 8)
                        SupExtEditor.DrawPointer(SupExtEditor.ActEdt, Verts(tis(1)).Point, ang1 + 180D, 8)
                        SupExtEditor.DrawDot(SupExtEditor.ActEdt, Verts(tis(1)).Point, 8)
                        SupExtEditor.DrawDot(SupExtEditor.ActEdt, Verts(tis(3)).Point, 8)
                        SupExtEditor.DrawPointer(SupExtEditor.ActEdt, Verts(tis(2)).Point, ang2, 8)
                        SupExtEditor.DrawPointer(SupExtEditor.ActEdt, Verts(tis(2)).Point, ang2 + 180D, 8)
                        SupExtEditor.DrawDot(SupExtEditor.ActEdt, Verts(tis(2)).Point, 8)
                    End If
                    ' Target Area
                    Dim EntLen As New PromptDoubleOptions(vbCrLf & "DS> Target Area:")
                    ' The last target is stored under C3DTools/FigAraSld/TarVal. Until a value has
                    ' been saved, the default is 43560.0.
                    EntLen.DefaultValue = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "FigAraSld", "TarVal", 43560.0)
                    Dim PRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(EntLen)
                    If PRes.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                        DotNetSupp.GenRegistry.RegPutValue("C3DTools", "FigAraSld", "TarVal", PRes.Value)
                        Dim varvar As Double
                        Dim difpos As Double
                        Dim difneg As Double
                        ' The first step is 0.5% of the gap to the target, and it is negative when
                        ' the area must shrink. Example: a current area of 1000 and a target of
                        ' 1100 give increm = 100 * 0.005 = 0.5.
                        Dim increm As Double = (PRes.Value - CurAra) * 0.005
                        Dim doning As Boolean = IIf(CurAra < PRes.Value, True, False)
                        ' The search stops after 100000 passes. If it has not converged by then,
                        ' the edited vertex list is thrown away.
                        For n = 1 To 100000
                            Verts(tis(1)).Point = SupExtMath.PntPolar(Verts(tis(0)).Point, ang1, len1 + increm, Double.MinValue)
                            Verts(tis(2)).Point = SupExtMath.PntPolar(Verts(tis(3)).Point, ang2, len2 + increm, Double.MinValue)
                            varvar = Vertex3dList.Area(Verts)
                            difpos = Math.Abs(varvar - PRes.Value)
                            ' Each correction is one thousandth of the current area error, so the
                            ' steps get smaller near the target. Example: with increm 0.5 the area
                            ' becomes 1050, the error is 50, difneg is 0.05, and increm becomes
                            ' 0.55.
                            difneg = Math.Abs(difpos / 1000.0)
                            ' A match within 0.001 of the target sets ito and ends the search.
                            If DotNetSupp.GenDouble.FuzzEqual(varvar, PRes.Value, 0.001) Then
                                ito = True
                                Exit For
                            End If
                            If varvar < PRes.Value Then
                                increm += difneg
                                doning = True
                            ElseIf varvar > PRes.Value Then
                                increm -= difneg
                                doning = False
                            End If
                            ' ter is only increased on passes that miss, because the pass that
                            ' converges exits first. The reported count is therefore one less than
                            ' the number of area checks.
                            ter += 1
                        Next
                        If ito Then
                            ' The message shows the final area and the percent difference from the
                            ' target returned by GenDouble.Variance.
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Final Area " & varvar.ToString("0.0000") & " (" & DotNetSupp.GenDouble.Variance(varvar, PRes.Value).ToString("0.00") & "% Variance) in " & ter & " Iterations", True)
                            GenFigures.SetData(Poly, Verts)
                        Else
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Sliding Side Area Failed!", True)
                        End If
                    End If
                Else
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Selected Object Is Not Closed !!!", True)
                End If
                ' The commit runs on every path, including the failure messages. Those paths never
                ' reach SetData, so the entity stays unchanged.
                Tri.Commit()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Checks each selected figure for the chosen problems and collects a label for every problem
    ''' it finds. After the transaction, it writes those labels as transient text at the center of
    ''' each faulty figure.
    ''' </summary>
    Public Sub Audit()

        SupExtEditor.DrawClear(SupExtEditor.ActEdt)
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim tvs As New List(Of TypedValue)
        tvs.Add(New TypedValue(DxfCode.Start, "ARC,AECC_AUTO_CORRIDOR_FEATURE_LINE,AECC_CATCHMENT,AECC_FEATURE_LINE,AECC_SVFIGURE,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim sfs As New SelectionFilter(tvs.ToArray)
        Dim perr As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(sfs)

        If perr.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            Dim pkop As New PromptKeywordOptions(vbCrLf & "DS> Option:")
            pkop.Keywords.Add("All")
            pkop.Keywords.Add("Closing")
            pkop.Keywords.Add("Duplicates")
            pkop.Keywords.Add("Intersects")
            pkop.Keywords.Add("Region")
            ' The option is stored under C3DTools/FigGeoAud/PriOpt, and "All" is the first
            ' default.
            pkop.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "FigGeoAud", "PriOpt", "All")
            Dim res As PromptResult = SupExtEditor.ActEdt.GetKeywords(pkop)
            ' Both OK and Keyword statuses are accepted, so taking the default and typing a
            ' keyword both go ahead.
            If res.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Or res.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.Keyword Then
                DotNetSupp.GenRegistry.RegPutValue("C3DTools", "FigGeoAud", "PriOpt", res.StringResult)
                Dim resval As String = res.StringResult
                ' Each problem is stored as a label and a copy of the entity's extents, so the
                ' markers can be drawn after the transaction has closed.
                Dim errs As New List(Of KeyValuePair(Of String, Extents3d))
                Using Tri As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    For Each Fig As ObjectId In perr.Value.GetObjectIds
                        Dim selprob As Boolean = False
                        Dim Ent As Entity = Fig.GetObject(OpenMode.ForRead)
                        ' Vers feeds the closing and duplicate tests. pnts, taken from
                        ' SupExtEntity.Points, feeds the segment intersection test.
                        Dim Vers As List(Of Vertex3d) = GenFigures.GetData(Ent)
                        Dim pnts As List(Of Point3d) = SupExtEntity.Points(Ent, -1.0)
                        If resval = "All" Or resval = "Closing" Then
                            ' A figure is flagged only when it is not closed and
                            ' Vertex3dList.ClosesBad also reports its vertex list.
                            If Not SupExtEntity.IsClosed(Ent) And Vertex3dList.ClosesBad(Vers) Then
                                errs.Add(New KeyValuePair(Of String, Extents3d)("Improperly\PClosed\PFigure", Ent.GeometricExtents))
                            End If
                        End If

                        If resval = "All" Or resval = "Duplicates" Then
                            If Vertex3dList.HasDuplicates(Vers) Then
                                errs.Add(New KeyValuePair(Of String, Extents3d)("Duplicate\PVertices\PDetected", Ent.GeometricExtents))
                            End If
                        End If

                        If resval = "All" Or resval = "Intersects" Then
                            Dim intnew As Point3d = Point3d.Origin
                            ' PntIntDirDir result codes 1, 3 and 4 count as crossings, and any
                            ' other code is ignored.
                            Dim intarr As New List(Of Integer)({1, 3, 4})
                            ' Every segment is checked against every segment, itself included, so
                            ' the work grows with the square of the point count.
                            For i = 0 To pnts.Count - 2
                                Dim pt1 As Point3d = pnts(i + 0)
                                Dim pt2 As Point3d = pnts(i + 1)
                                For j = 0 To pnts.Count - 2
                                    Dim pt3 As Point3d = pnts(j + 0)
                                    Dim pt4 As Point3d = pnts(j + 1)
                                    Dim directions As Integer = SupExtMath.PntIntDirDir(pt1, pt2, pt3, pt4, intnew)
                                    If intarr.Contains(directions) Then
                                        ' Code 1 is always flagged. Codes 3 and 4 are skipped when
                                        ' the two segments join end to start (pt2 = pt3 or pt1 =
                                        ' pt4), so the shared vertex of neighbouring segments does
                                        ' not count as an intersection.
                                        If directions = 1 Then
                                            SupExtEditor.DrawDot(SupExtEditor.ActEdt, intnew, 10)
                                            selprob = True
                                        ElseIf directions = 3 Or directions = 4 Then
                                            If Not pt2.Equals(pt3) Then
                                                If Not pt1.Equals(pt4) Then
                                                    SupExtEditor.DrawDot(SupExtEditor.ActEdt, intnew, 10)
                                                    selprob = True
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                            Next
                            ' However many dots are drawn, a figure gets only one
                            ' self-intersection label.
                            If selprob Then
                                errs.Add(New KeyValuePair(Of String, Extents3d)("Self\PIntersecting\PFigure", Ent.GeometricExtents))
                            End If
                        End If

                        If resval = "All" Or resval = "Region" Then
                            ' The entity is passed on its own to Region.CreateFromCurves, and only
                            ' a runtime exception counts as a failure. Regions that are created
                            ' are never added to the database, so they are disposed right away.
                            Dim objects As New DBObjectCollection
                            objects.Add(Ent)
                            Try
                                Dim newrgns As DBObjectCollection
                                newrgns = Autodesk.AutoCAD.DatabaseServices.Region.CreateFromCurves(objects)
                                For Each rgn As DBObject In newrgns
                                    rgn.Dispose()
                                Next
                                newrgns.Dispose()
                            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                errs.Add(New KeyValuePair(Of String, Extents3d)("Region\PCheck\PFailed", Ent.GeometricExtents))
                            End Try
                        End If
                    Next
                    Tri.Commit()
                End Using
                If errs.Count > 0 Then
                    For Each errp As KeyValuePair(Of String, Extents3d) In errs
                        ' Labels are placed at the center of the entity's geometric extents, with
                        ' the database's Textsize as the text height.
                        SupExtEditor.DrawText(SupExtEditor.ActEdt, SupExtExtents3d.Center(errp.Value), errp.Key, SupExtDatabase.ActDbs.Textsize, 0.0, 1)
                    Next
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Use the GMCLEAR command to remove markers.", True)
                Else
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No errors detected in selected geometry.", True)
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Splits each selected figure at points found by the chosen method, which is even distance, a
    ''' crossing elevation, a surface crossing or every vertex. The points go to SupExtEntity.Break.
    ''' </summary>
    Public Sub Break()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim tvs As New List(Of TypedValue)
        tvs.Add(New TypedValue(DxfCode.Start, "ARC,AECC_AUTO_CORRIDOR_FEATURE_LINE,AECC_CATCHMENT,AECC_FEATURE_LINE,AECC_SVFIGURE,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim sfs As New SelectionFilter(tvs.ToArray)
        Dim perr As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(sfs)
        If perr.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            Dim opts As New PromptKeywordOptions(vbCrLf & "DS> Option:")
            opts.Keywords.Add("Distance")
            opts.Keywords.Add("Elevation")
            opts.Keywords.Add("Surface")
            opts.Keywords.Add("Vertices")
            ' The option is stored under C3DTools/FigBrkElv/PriOpt, and "Elevation" is the first
            ' default.
            opts.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "FigBrkElv", "PriOpt", "Elevation")

            Dim res As PromptResult = SupExtEditor.ActEdt.GetKeywords(opts)
            If res.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Or res.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.Keyword Then
                DotNetSupp.GenRegistry.RegPutValue("C3DTools", "FigBrkElv", "PriOpt", res.StringResult)
                Select Case res.StringResult
                    Case "Distance"
                        Dim opdoub As New PromptDoubleOptions(vbCrLf & "DS> Break Distance:")
                        ' Zero is refused because it would make the For loop below step by zero.
                        opdoub.AllowZero = False
                        Dim pidoub As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(opdoub)
                        If pidoub.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                            ' Each figure gets its own transaction, so earlier figures are
                            ' committed before later ones are processed.
                            For Each Fig As ObjectId In perr.Value.GetObjectIds
                                Dim bkpts As New List(Of Point3d)
                                Using Tri As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                    Dim Ent As Entity = Fig.GetObject(OpenMode.ForRead)
                                    Dim Crv As Curve = TryCast(Ent, Curve)
                                    If Crv IsNot Nothing Then
                                        ' Break points fall at each multiple of the distance,
                                        ' starting at one step from the start and stopping at the
                                        ' 2D length, so the start point itself is not included.
                                        ' Example: a step of 25 and a length of 60 give points at
                                        ' 25 and 50. A negative step gives no points.
                                        For var = pidoub.Value To SupExtCurve.Length2D(Crv) Step pidoub.Value
                                            bkpts.Add(Crv.GetPointAtDist(var))
                                        Next
                                    End If
                                    ' Break is still called when the list is empty, as happens for
                                    ' entities that are not curves.
                                    SupExtEntity.Break(Ent, bkpts, True)
                                    Tri.Commit()
                                End Using
                            Next
                        End If
                    Case "Elevation"
                        Dim opdoub As New PromptDoubleOptions(vbCrLf & "DS> Break Elevation:")
                        Dim pidoub As PromptDoubleResult = SupExtEditor.ActEdt.GetDouble(opdoub)
                        If pidoub.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                            For Each Fig As ObjectId In perr.Value.GetObjectIds
                                Dim bkpts As New List(Of Point3d)
                                Using Tri As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                                    Dim Ent As Entity = Fig.GetObject(OpenMode.ForRead)
                                    Dim Verts As List(Of Vertex3d) = GenFigures.GetData(Ent)
                                    Dim pnts As List(Of Point3d) = Vertex3dList.Points(Verts)
                                    ' Figures that SupExtPoint3d.IsFlat reports as flat get no
                                    ' break points.
                                    If Not SupExtPoint3d.IsFlat(pnts, -1) Then
                                        If SupExtEntity.IsClosed(Ent) Then
                                            ' For a closed figure, the first point is added again
                                            ' at the end so the closing segment is tested too.
                                            pnts.Add(pnts(0))
                                        End If
                                        For i = 0 To pnts.Count - 2
                                            Dim pt1 As Point3d = pnts(i + 0)
                                            Dim pt2 As Point3d = pnts(i + 1)
                                            ' A segment whose end elevations bracket the typed
                                            ' value gets a break point on the segment, at the
                                            ' distance from pt1 that DistOnLine returns.
                                            If DotNetSupp.GenDouble.Between(pidoub.Value, pt1.Z, pt2.Z) Then
                                                Dim dist As Double = SupExtPoint3d.DistOnLine(pt1, pt2, pidoub.Value)
                                                Dim pnto As Point3d = SupExtMath.PntOnLine(pt1, pt2, dist)
                                                bkpts.Add(pnto)
                                            End If
                                        Next
                                    End If
                                    SupExtEntity.Break(Ent, bkpts, True)
                                    Tri.Commit()
                                End Using
                            Next
                        End If
                    Case "Surface"
                        Dim bkpts As New List(Of Point3d)
                        ' All figures share one transaction and one surface choice.
                        Using Tri As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            Dim srinf As Surfaces.SurfaceInfo = Surfaces.EditorSelect
                            ' If no valid surface is chosen, nothing is broken, but the
                            ' transaction still commits.
                            If srinf.ValRes Then
                                For Each plyid As ObjectId In perr.Value.GetObjectIds
                                    bkpts = New List(Of Point3d)
                                    Dim ent As Entity = plyid.GetObject(OpenMode.ForRead)
                                    Dim edt As List(Of Vertex3d) = GenFigures.GetData(ent)
                                    Dim pnt As List(Of Point3d) = Vertex3dList.Points(edt)
                                    ' Only segments between consecutive listed vertices are tested
                                    ' here. Unlike the Elevation option, no closing segment is
                                    ' added for closed figures.
                                    For i = 0 To pnt.Count - 2
                                        Dim pt1 As Point3d = pnt(i + 0)
                                        Dim pt2 As Point3d = pnt(i + 1)
                                        Dim pt3 As Point3d = Surfaces.Intersection(srinf.SurNam, pt1, pt2)
                                        ' Segments that return no valid intersection with the
                                        ' surface add no point.
                                        If SupExtPoint3d.IsValid(pt3) Then
                                            bkpts.Add(pt3)
                                        End If
                                    Next
                                    SupExtEntity.Break(ent, bkpts, True)
                                Next
                            End If
                            Tri.Commit()
                        End Using
                    Case "Vertices"
                        Using Tri As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            For Each plyid As ObjectId In perr.Value.GetObjectIds
                                Dim ent As Entity = plyid.GetObject(OpenMode.ForRead)
                                Dim edt As List(Of Vertex3d) = GenFigures.GetData(ent)
                                Dim pnt As List(Of Point3d) = Vertex3dList.Points(edt)
                                ' Every vertex is passed as a break point.
                                SupExtEntity.Break(ent, pnt, True)
                            Next
                            Tri.Commit()
                        End Using
                End Select
            End If
        End If

    End Sub


    ''' <summary>
    ''' Closes each selected figure in one shared transaction. The figure is closed in Building or
    ''' Standard mode, as chosen.
    ''' </summary>
    Public Sub Close()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")
        Dim tvs As New List(Of TypedValue)
        ' This filter accepts fewer entity types than Audit and Break, with no arcs, lines,
        ' catchments or survey figures.
        tvs.Add(New TypedValue(DxfCode.Start, "AECC_FEATURE_LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))
        Dim sfs As New SelectionFilter(tvs.ToArray)
        Dim perr As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(sfs)
        If perr.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            Dim pkop As New PromptKeywordOptions(vbCrLf & "DS> Close Option ")
            pkop.Keywords.Add("Building")
            pkop.Keywords.Add("Standard")
            ' The mode is stored under C3DTools/FigEdtCls/ClsOpt, and "Standard" is the first
            ' default.
            pkop.Keywords.Default = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "FigEdtCls", "ClsOpt", "Standard")
            Dim punt As PromptResult = SupExtEditor.ActEdt.GetKeywords(pkop)
            If punt.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Or punt.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.Keyword Then
                DotNetSupp.GenRegistry.RegPutValue("C3DTools", "FigEdtCls", "ClsOpt", punt.StringResult)
                Using Tri As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
                    For Each plyid As ObjectId In perr.Value.GetObjectIds
                        ' The second argument is True only when Building was chosen.
                        GenFigures.FigClose(plyid, punt.StringResult = "Building")
                    Next
                    Tri.Commit()
                End Using
            End If
        End If

    End Sub

End Module
