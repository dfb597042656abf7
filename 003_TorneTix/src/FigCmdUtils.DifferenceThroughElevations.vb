' Interactive AutoCAD commands that measure and set the elevations of linear figures: lines, arcs,
' polylines, splines, multilines and Civil 3D feature-line style objects. The flow is the same
' each time. The user picks figures, then a keyword or count whose last value is read from and
' written back to the registry under C3DTools, so it becomes the next default. Vertices are then
' read inside a transaction on the active database. Results are either reported (statistics, a
' table, temporary graphics) or written back to the figures as per-vertex elevation lists.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports System.Windows.Forms

Imports DotNetSupp

Partial Module FigCmdUtils

#Region "Commands"

    ''' <summary>
    ''' Compares each vertex of a primary figure with either a second figure or a surface.
    ''' </summary>
    Public Sub Difference()

        Call ActEdt.DrawClear()
        Call ActEdt.SetCommandHelp("")

        Dim strTitle As String = "FigDifCmd"

        Dim prNE1 As New PromptEntityOptions(vbCrLf & "DS> Select Primary Figure:")
        Call prNE1.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' The False argument allows subclasses of Curve as well, so polylines, arcs, splines and
        ' other curve-derived entities pass.
        Call prNE1.AddAllowedClass(GetType(Curve), False)

        Dim tv1 As New List(Of TypedValue)
        Call tv1.Add(New TypedValue(DxfCode.Start, "ARC,AECC_AUTO_CORRIDOR_FEATURE_LINE,AECC_CATCHMENT,AECC_FEATURE_LINE,AECC_SVFIGURE,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))

        Dim selRes1 As PromptEntityResult = ActEdt.GetEntity(prNE1)

        If selRes1.Status = PromptStatus.OK Then

            Dim KeyPrOpt As New PromptKeywordOptions(vbCrLf & "DS> Compare To:")
            KeyPrOpt.Keywords.Add("Figure")
            KeyPrOpt.Keywords.Add("Surface")
            ' The previously chosen mode becomes the default so Enter repeats it; Figure is the
            ' fallback passed in when nothing is stored.
            KeyPrOpt.Keywords.Default = RegGetValue("C3DTools", strTitle, "PrcMth", "Figure")

            Dim PrKRes As PromptResult = ActEdt.GetKeywords(KeyPrOpt)
            ' Keyword is accepted as well as OK, so both a typed keyword and the default count as
            ' a choice.
            If PrKRes.Status = PromptStatus.OK Or PrKRes.Status = PromptStatus.Keyword Then
                Call RegPutValue("C3DTools", strTitle, "PrcMth", PrKRes.StringResult)
                Select Case PrKRes.StringResult
                    Case "Figure"

                        Dim prNE2 As New PromptEntityOptions(vbCrLf & "DS> Select Secondary Figure:")
                        Call prNE2.SetRejectMessage(vbLf & "DS> Selection Error !")
                        Call prNE2.AddAllowedClass(GetType(Curve), False)

                        Dim tv12 As New List(Of TypedValue)
                        Call tv12.Add(New TypedValue(DxfCode.Start, "ARC,AECC_AUTO_CORRIDOR_FEATURE_LINE,AECC_CATCHMENT,AECC_FEATURE_LINE,AECC_SVFIGURE,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))

                        Dim selRes2 As PromptEntityResult = ActEdt.GetEntity(prNE2)
                        If selRes2.Status = PromptStatus.OK Then

                            ' devLis holds the 3D distance from each vertex to its match, and
                            ' difLis the absolute vertical gap. elvLis gets two entries per vertex
                            ' (primary and secondary Z), so 10 vertices give 20 elevations.
                            Dim difLis As New List(Of Double)
                            Dim devLis As New List(Of Double)
                            Dim elvLis As New List(Of Double)

                            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction

                                Dim curFig1 As Curve = selRes1.ObjectId.GetObject(OpenMode.ForWrite)
                                Dim curFig2 As Curve = selRes2.ObjectId.GetObject(OpenMode.ForWrite)

                                Dim fltFig1 As Curve = curFig1.Flattened
                                ' The secondary is flattened so its nearest point is found in
                                ' plan, ignoring elevation differences between the two figures.
                                Dim fltFig2 As Curve = curFig2.Flattened

                                Dim LstPts As List(Of Point3d) = curFig1.Points
                                For Each SrcPt As Point3d In LstPts

                                    ' The vertex is brought to plan with Flattened(0), and False
                                    ' keeps the search on the curve without extending it past its
                                    ' ends.
                                    Dim cPoint As Point3d = fltFig2.GetClosestPointTo(SrcPt.Flattened(0), False)

                                    ' The 3D secondary curve's point seen from above that plan
                                    ' point gives its elevation.
                                    Dim devPoint As Point3d = curFig2.GetClosestPointTo(cPoint, Vector3d.ZAxis, False)

                                    ' Only the vertical part goes into difLis, and as an absolute
                                    ' value: Z 102.40 against 101.95 gives 0.45 whichever figure
                                    ' is higher.
                                    devLis.Add(SrcPt.Distance(devPoint, False))
                                    difLis.Add(Math.Abs(SrcPt.Z - devPoint.Z))

                                    elvLis.Add(SrcPt.Z)
                                    elvLis.Add(devPoint.Z)

                                    ' Marks each vertex and its match on screen with a joining
                                    ' line and two dots, so large gaps can be spotted visually.
                                    Call ActEdt.DrawLine(SrcPt, devPoint, 1)
                                    Call ActEdt.DrawDot(SrcPt, 5)
                                    Call ActEdt.DrawDot(devPoint, 5)

                                Next

                                Trans.Commit()

                            End Using

                            Call ActEdt.EchoString(vbCrLf & "DS> Difference Results:", True)
                            ' Each summary line prints only when its list has values, so a figure
                            ' without points yields just the heading. All figures are rounded to
                            ' three decimals.
                            If devLis.Count > 0 Then Call ActEdt.EchoString(String.Format("DS> Deviation {0} Minimum, {1} Maximum, {2} Average, {3} Median", Minimum(devLis).ToString("0.000"), Maximum(devLis).ToString("0.000"), GenDouble.Average(devLis).ToString("0.000"), Median(devLis).ToString("0.000")), True)
                            If elvLis.Count > 0 Then Call ActEdt.EchoString(String.Format("DS> Elevation {0} Minimum, {1} Maximum, {2} Average, {3} Median", Minimum(elvLis).ToString("0.000"), Maximum(elvLis).ToString("0.000"), GenDouble.Average(elvLis).ToString("0.000"), Median(elvLis).ToString("0.000")), True)
                            If difLis.Count > 0 Then Call ActEdt.EchoString(String.Format("DS> VertDiffs {0} Minimum, {1} Maximum, {2} Average, {3} Median", Minimum(difLis).ToString("0.000"), Maximum(difLis).ToString("0.000"), GenDouble.Average(difLis).ToString("0.000"), Median(difLis).ToString("0.000")), True)

                        End If

                    Case "Surface"

                        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction

                            ' The surface is picked inside the transaction. When ValRes is false,
                            ' Commit is skipped and the transaction is disposed with nothing
                            ' written.
                            Dim SurInf As Surfaces.SurfaceInfo = Surfaces.EditorSelect

                            If SurInf.ValRes = True Then

                                Dim curFig As Curve = selRes1.ObjectId.GetObject(OpenMode.ForWrite)
                                Dim LstPts As List(Of Point3d) = curFig.Points

                                ' The grid serves as a result table; it is disposed once
                                ' PromptOutput returns.
                                Using EvaGrd As New DataGridView

                                    EvaGrd.AllowUserToAddRows = False
                                    EvaGrd.RowHeadersVisible = False

                                    Call EvaGrd.Columns.Add("COL000", "Station")
                                    Call EvaGrd.Columns.Add("COL001", "Northing")
                                    Call EvaGrd.Columns.Add("COL002", "Easting")
                                    Call EvaGrd.Columns.Add("COL003", "Figure")
                                    Call EvaGrd.Columns.Add("COL004", "Surface")
                                    Call EvaGrd.Columns.Add("COL005", "Difference")

                                    For Each SrcPt As Point3d In LstPts

                                        ' Station is the distance along the primary figure from
                                        ' its start to the vertex. On a straight three-leg line
                                        ' with 10-unit legs, the third vertex reads 20.00.
                                        Dim srcDis As Double = curFig.GetDistAtPoint(SrcPt)
                                        Dim surEle As Double = Surfaces.ElevAtPoint(SrcPt, SurInf.SurNam)

                                        ' Northing comes from Y and Easting from X. Station, plan
                                        ' coordinates and surface elevation get two decimals;
                                        ' figure elevation and difference get three.
                                        Call EvaGrd.Rows.Add(srcDis.ToString("0.00"), SrcPt.Y.ToString("0.00"), SrcPt.X.ToString("0.00"), SrcPt.Z.ToString("0.000"),
                                                            surEle.ToString("0.00"), GenDouble.Subtract(SrcPt.Z, surEle).ToString("0.000"))

                                    Next

                                    Call EvaGrd.PromptOutput()

                                End Using

                                Trans.Commit()

                            End If

                        End Using

                End Select
            End If

        End If

    End Sub

    ''' <summary>
    ''' Collects a figure, a reference line and a subdivide count, then derives the plan-area share
    ''' per part and the two directions square to the line.
    ''' </summary>
    Public Sub DivideNumber()

        Call ActEdt.SetCommandHelp("")

        Dim strTitle As String = "FigDivAre"

        Dim prNE1 As New PromptEntityOptions(vbCrLf & "DS> Select Figure: ")
        Dim tv1 As New List(Of TypedValue)
        Call tv1.Add(New TypedValue(DxfCode.Start, "ARC,AECC_AUTO_CORRIDOR_FEATURE_LINE,AECC_CATCHMENT,AECC_FEATURE_LINE,AECC_SVFIGURE,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))

        Dim selRes1 As PromptEntityResult = ActEdt.GetEntity(prNE1)

        If selRes1.Status = PromptStatus.OK Then

            Dim prNE2 As New PromptEntityOptions(vbLf & "DS> Select Line: ")
            Call prNE2.SetRejectMessage(vbLf & "DS> Selection Error !")
            ' True demands exactly the Line class, so polylines and other curves are refused with
            ' the reject message.
            Call prNE2.AddAllowedClass(GetType(Line), True)

            Dim selRes2 As PromptEntityResult = ActEdt.GetEntity(prNE2)

            If selRes2.Status = PromptStatus.OK Then

                Dim prIO As New PromptIntegerOptions(vbCrLf & "DS> Subdivide Count:")
                ' The last count from the registry is offered, with 5 on first use.
                prIO.DefaultValue = RegGetValue("C3DTools", strTitle, "DivCnt", 5)

                Dim prIR As PromptIntegerResult = ActEdt.GetInteger(prIO)

                If prIR.Status = PromptStatus.OK Then

                    Call RegPutValue("C3DTools", strTitle, "DivCnt", prIR.Value)

                    Dim poyId As ObjectId = selRes1.ObjectId
                    Dim linId As ObjectId = selRes2.ObjectId

                    Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction

                        Dim poyEnt As Entity = poyId.GetObject(OpenMode.ForRead)
                        Dim poyPts As List(Of Point3d) = poyEnt.Points(0)
                        Dim poyArea As Double = poyEnt.Area2D
                        ' Plan area and count go through DivideBy; for a plain division, an area
                        ' of 1200 over 5 parts gives 240 per part.
                        Dim divDou As Double = DivideBy(poyArea, prIR.Value.ToDouble())

                        Dim refLin As Line = linId.GetObject(OpenMode.ForWrite)
                        Dim linAzi As Double = refLin.StartPoint.Azimuth(refLin.EndPoint)

                        ' Adding 270 and 90 turns the line's azimuth to its left and right
                        ' perpendiculars: azimuth 30 gives 300 and 120. AzimuthNormal is applied
                        ' because sums such as 200 + 270 = 470 pass a full turn.
                        Dim lftAzi As Double = linAzi + 270
                        lftAzi = AzimuthNormal(lftAzi)

                        Dim rgtAzi As Double = linAzi + 90
                        rgtAzi = AzimuthNormal(rgtAzi)

                        Dim divPnt As Point3d
                        If divPnt.WhichSide(refLin.StartPoint, refLin.EndPoint) = -1 Then

                        End If

                        Trans.Commit()

                    End Using

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Rewrites the vertex elevations of every selected figure by one of five keyword methods,
    ''' remembered under FigElvOpt.
    ''' </summary>
    Public Sub Elevations()

        Call ActEdt.SetCommandHelp("")
        Call ActEdt.WriteMessage(vbLf & "DS> Select Figures ...")

        Dim tv1 As New List(Of TypedValue)
        Call tv1.Add(New TypedValue(DxfCode.Start, "ARC,AECC_AUTO_CORRIDOR_FEATURE_LINE,AECC_CATCHMENT,AECC_FEATURE_LINE,AECC_SVFIGURE,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"))

        ' This DXF start-name filter limits the window selection to the listed line, arc,
        ' polyline, multiline, spline and Civil 3D figure types.
        Dim prSF As New SelectionFilter(tv1.ToArray)
        Dim selRes As PromptSelectionResult = ActEdt.GetSelection(prSF)

        If selRes.Status = PromptStatus.OK Then

            Const strPrCnt As String = "FigElvOpt"

            Dim KeyPrOpt As New PromptKeywordOptions(vbCrLf & "DS> Method:")
            KeyPrOpt.Keywords.Add("Flatten")
            KeyPrOpt.Keywords.Add("Lower")
            KeyPrOpt.Keywords.Add("Points")
            KeyPrOpt.Keywords.Add("Raise")
            KeyPrOpt.Keywords.Add("Surface")
            KeyPrOpt.Keywords.Default = RegGetValue("C3DTools", strPrCnt, "PrcMth", "Flatten")

            Dim PrKRes As PromptResult = ActEdt.GetKeywords(KeyPrOpt)
            If PrKRes.Status = PromptStatus.OK Or PrKRes.Status = PromptStatus.Keyword Then
                Call RegPutValue("C3DTools", strPrCnt, "PrcMth", PrKRes.StringResult)
                Select Case PrKRes.StringResult
                    Case "Points"

                        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction

                            Call ActEdt.EchoString("DS> Collecting Points ... ", False)
                            ' All survey points are read once, before the loop. Every vertex is
                            ' then compared with every point, so work grows with vertex count
                            ' times point count.
                            Dim ptLis As List(Of SurveyPoint) = Points.GetAll
                            Call ActEdt.EchoString("DS> Collecting Points ... Done.", True)

                            For Each srcId As ObjectId In selRes.Value.GetObjectIds

                                Dim setFlg As Boolean = False
                                Dim srcEnt As Entity = Trans.GetObject(srcId, OpenMode.ForWrite)
                                Dim verLis As List(Of Vertex3d) = GenFigures.GetData(srcEnt)
                                For Each srcVer As Vertex3d In verLis
                                    For Each refPoi As SurveyPoint In ptLis
                                        ' A vertex matches only when easting equals X and northing
                                        ' equals Y, each within 1e-8. The loop doesn't stop at a
                                        ' match, so if several points share the spot, the last one
                                        ' in the list sets Z.
                                        If refPoi.Easting.FuzzEqual(srcVer.Point.X, 0.00000001) Then
                                            If refPoi.Northing.FuzzEqual(srcVer.Point.Y, 0.00000001) Then
                                                srcVer.Point = New Point3d(srcVer.Point.X, srcVer.Point.Y, refPoi.Elevation)
                                                setFlg = True
                                            End If
                                        End If
                                    Next
                                Next

                                ' setFlg leaves figures with no matching vertex untouched. A
                                ' figure with any match gets its whole list written back, and its
                                ' unmatched vertices keep their old Z.
                                If setFlg = True Then Call srcEnt.SetElevList(verLis.Elevations)

                            Next

                            Trans.Commit()

                        End Using

                    Case "Surface"

                        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction

                            Dim SurInf As Surfaces.SurfaceInfo = Surfaces.EditorSelect

                            If SurInf.ValRes = True Then

                                Dim SurPrOpt As New PromptKeywordOptions(vbCrLf & "DS> Elevation From:")
                                SurPrOpt.Keywords.Add("Average")
                                SurPrOpt.Keywords.Add("Centroid")
                                SurPrOpt.Keywords.Add("Vertices")
                                ' Centroid is the fallback sub-option when none is stored.
                                SurPrOpt.Keywords.Default = RegGetValue("C3DTools", strPrCnt, "SurOpt", "Centroid")

                                Dim SurKRes As PromptResult = ActEdt.GetKeywords(SurPrOpt)
                                If SurKRes.Status = PromptStatus.OK Or SurKRes.Status = PromptStatus.Keyword Then
                                    Call RegPutValue("C3DTools", strPrCnt, "SurOpt", SurKRes.StringResult)

                                    For Each memId As ObjectId In selRes.Value.GetObjectIds

                                        Dim memEnt As Entity = Trans.GetObject(memId, OpenMode.ForWrite)
                                        Dim verLis As List(Of Vertex3d) = GenFigures.GetData(memEnt)
                                        ' Whichever sub-option runs, this one value is applied to
                                        ' every vertex below, so the figure ends up level.
                                        Dim memEle As Double = 0

                                        Select Case SurKRes.StringResult
                                            Case "Average"
                                                Dim devLis As New List(Of Double)
                                                Dim verPts As New List(Of Point3d)(verLis.Points)
                                                ' Only surface points inside the figure's bounding
                                                ' box are fetched; each is kept when the vertex
                                                ' polygon encloses it, and their Z values are
                                                ' averaged.
                                                For Each actPoi As Point3d In Surfaces.GetPoints(SurInf.SurNam, memEnt.GeometricExtents)
                                                    If verPts.Encloses(actPoi) Then devLis.Add(actPoi.Z)
                                                Next
                                                memEle = GenDouble.Average(devLis)

                                            Case "Centroid"

                                                ' AlwaysInside asks for a centroid lying within the
                                                ' shape, so a C-shaped figure still samples the
                                                ' surface inside its outline.
                                                Dim refPoi As Point3d = verLis.Points.Centroid(SupExtPoint3d.CentroidMethod.AlwaysInside)
                                                memEle = Surfaces.ElevAtPoint(refPoi, SurInf.SurNam)

                                            Case "Vertices"

                                                ' The surface is sampled under each vertex and
                                                ' averaged: 100.2, 100.6 and 101.0 give 100.6.
                                                Dim devLis As New List(Of Double)
                                                For Each srcVer As Vertex3d In verLis
                                                    Dim srcEle As Double = Surfaces.ElevAtPoint(srcVer.Point, SurInf.SurNam)
                                                    devLis.Add(srcEle)
                                                Next
                                                memEle = GenDouble.Average(devLis)

                                        End Select

                                        For Each srcVer As Vertex3d In verLis
                                            srcVer.Point = New Point3d(srcVer.Point.X, srcVer.Point.Y, memEle)
                                        Next

                                        ' The adjusted vertex Z values are written back to the
                                        ' entity as an elevation list.
                                        Call memEnt.SetElevList(verLis.Elevations)

                                    Next

                                End If

                            End If

                            ' This Commit runs even when the surface pick or sub-option prompt was
                            ' cancelled; in that case no entity was changed.
                            Trans.Commit()

                        End Using

                    ' Points and Surface are handled above, so only Flatten, Lower and Raise reach
                    ' here, and each needs one value.
                    Case Else
                        Dim prDO As New PromptDoubleOptions(vbCrLf & "DS> Value:")
                        ' Zero and negative values are allowed, so Flatten can set elevation 0 or
                        ' below, and Lower with a negative value raises instead.
                        prDO.AllowZero = True
                        prDO.AllowNegative = True
                        prDO.AllowNone = True
                        prDO.DefaultValue = 0
                        Dim prDR As PromptDoubleResult = ActEdt.GetDouble(prDO)
                        If prDR.Status = PromptStatus.OK Then

                            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction

                                For Each memId As ObjectId In selRes.Value.GetObjectIds

                                    Dim memEnt As Entity = Trans.GetObject(memId, OpenMode.ForWrite)
                                    Dim verLis As List(Of Vertex3d) = GenFigures.GetData(memEnt)

                                    For Each srcVer As Vertex3d In verLis

                                        Dim offElv As Double = srcVer.Point.Z

                                        ' For a vertex at Z 100 and value 2.5, Flatten gives 2.5,
                                        ' Lower 97.5 and Raise 102.5.
                                        Select Case PrKRes.StringResult
                                            Case "Flatten" : offElv = prDR.Value
                                            Case "Lower" : offElv -= prDR.Value
                                            Case "Raise" : offElv += prDR.Value
                                        End Select

                                        srcVer.Point = New Point3d(srcVer.Point.X, srcVer.Point.Y, offElv)

                                    Next

                                    ' Every selected figure is rewritten here, even when the value
                                    ' leaves its elevations unchanged.
                                    Call memEnt.SetElevList(verLis.Elevations)

                                Next

                                Trans.Commit()

                            End Using

                        End If
                End Select

            End If

        End If

    End Sub

#End Region

End Module
