' Adds Civil 3D surface commands that read TIN surfaces and contour label groups through a
' transaction on the active database. AverageOffset casts a short ray from each triangle of a
' primary surface toward a secondary surface and reports distance statistics. DrawBoundary merges
' the plan footprints of all triangles with Clipper and writes the outline rings to model space as
' closed polylines. ContourLabels lists, exports, imports or creates contour label groups on a
' chosen surface. The text file that Export writes is the same layout that Import reads: a header
' line, a version line, a group count, then for each group a point count followed by one "x,y"
' line per point.
Imports DotNetSupp
Imports System.Windows.Forms

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.Civil.Settings

Imports AeccDb = Autodesk.Aec.DatabaseServices

Partial Public Module SurCmdUtils

#Region "Surfaces"

    Private VisDic As New Dictionary(Of String, Dictionary(Of ObjectId, ObjectId))

#Region "Edit Tools"
    ''' <summary>
    ''' Measures the separation between two TIN surfaces. For every triangle of the primary surface,
    ''' it takes the centroid and checks the secondary triangle found at that position along the
    ''' primary normal. It then echoes the average, minimum and maximum of the distances it found.
    ''' </summary>
    Public Sub AverageOffset()
        Dim kwd As String = "SurAvgOfs"
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        ' One transaction covers the whole command, so every GetObject below is opened through it
        ' and released when it commits.
        Using tx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Primary Surface ...")
            Dim ed1 As Surfaces.SurfaceInfo = Surfaces.EditorSelect()
            If ed1.ValRes Then
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Secondary Surface ...")
                Dim ed2 As Surfaces.SurfaceInfo = Surfaces.EditorSelect()
                If ed2.ValRes Then
                    ' The surfaces are looked up again by the name returned from the selection, so
                    ' the ids used here come from Surfaces.GetObjectId.
                    Dim surOid1 As ObjectId = Surfaces.GetObjectId(ed1.SurNam)
                    Dim tinSur1 As TinSurface = surOid1.GetObject(OpenMode.ForRead)
                    Dim surOid2 As ObjectId = Surfaces.GetObjectId(ed2.SurNam)
                    Dim tinSur2 As TinSurface = surOid2.GetObject(OpenMode.ForRead)
                    If tinSur1 IsNot Nothing AndAlso tinSur2 IsNot Nothing Then

                        ' The start time is used only to report how long the triangle extraction
                        ' takes.
                        Dim timStr As DateTime = Now

                        Dim vrtDst As New List(Of Double)

                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Obtaining Triangles ... ", False)
                        ' Lets the echoed message appear before the potentially slow triangle
                        ' extraction blocks the UI.
                        GenSystem.DoEvents()
                        Dim tinTri1 As List(Of Triangle) = CivCommon.GetTrianglesBasic(tinSur1)
                        Dim tinTri2 As List(Of Triangle) = CivCommon.GetTrianglesBasic(tinSur2)
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Obtaining Triangles ... " & Now.Subtract(timStr).TotalSeconds.ToString("0.0000 Seconds"))
                        GenSystem.DoEvents()

                        For Each tin1 As Triangle In tinTri1
                            Dim pnt00 As Point3d = tin1.Centroid
                            ' pnt01 lies one normal length from the centroid. For example,
                            ' centroid (10,20,5) with normal (0,0,1) gives (10,20,6), which fixes
                            ' the direction of the ray.
                            Dim pnt01 As Point3d = pnt00.Add(tin1.Normal)
                            ' The point returned for tinSur2 along the centroid-normal line
                            ' becomes the far end of the segment that is tested against a single
                            ' secondary triangle below.
                            Dim pnt02 As Point3d = CivCommon.Intersection(tinSur2, pnt00, pnt01)

                            ' A negative index means no secondary triangle was found at the
                            ' centroid. Such primary triangles add nothing to the statistics.
                            Dim tin2idx = TriangleList.FindTriangleAt(tinTri2, pnt00)
                            If tin2idx > -1 Then
                                Dim tin2 As Triangle = tinTri2.Item(tin2idx)

                                ' Intersections that SupExtPoint3d.IsValid rejects are dropped, so
                                ' only real hits are drawn and measured.
                                Dim pntInt As Point3d = tin2.Intersect(pnt00, pnt02)
                                If SupExtPoint3d.IsValid(pntInt) Then
                                    ' Draws the measured segment with colour index 1 so each
                                    ' sampled offset can be seen in the drawing.
                                    SupExtEditor.DrawLine(SupExtEditor.ActEdt, pnt00, pntInt, 1)
                                    vrtDst.Add(SupExtMath.Distance(pnt00, pntInt))
                                End If

                            End If

                        Next

                        ' With no hits the list is empty, so the statistics are skipped and
                        ' nothing is reported.
                        If vrtDst.Count > 0 Then
                            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "Average: " & GenDouble.Average(vrtDst).ToString("0.000"))
                            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "Minimum: " & GenDouble.Minimum(vrtDst).ToString("0.000"))
                            SupExtEditor.EchoString(SupExtEditor.ActEdt(), "Maximum: " & GenDouble.Maximum(vrtDst).ToString("0.000"))
                        End If

                        tinSur1 = Nothing
                        tinSur2 = Nothing

                    End If
                End If
            End If
            ' Nothing is modified, but committing ends the transaction that owns the objects read
            ' above.
            tx.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Outlines a TIN surface in plan. Every triangle is projected to XY, scaled to integers, and
    ''' unioned by Clipper. Each resulting ring becomes a closed lightweight polyline in model
    ''' space.
    ''' </summary>
    Public Sub DrawBoundary()
        Using tx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim btrSpace As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Surface ...")
            Dim ed As Surfaces.SurfaceInfo = Surfaces.EditorSelect()
            If ed.ValRes Then
                Dim tinSur As TinSurface = ed.ObjOid.GetObject(OpenMode.ForRead)

                ' Clipper works on integer coordinates, so a factor of 10000 keeps four decimals.
                ' For example, X = 123.45678 becomes 1234568 and returns as 123.4568.
                Dim dimScl As Double = 10000

                Dim tinTri As List(Of Triangle) = CivCommon.GetTrianglesBasic(tinSur)
                Dim cliper As New ClipperLib.Clipper(0)

                For Each trian As Triangle In tinTri
                    Dim polPth As New List(Of ClipperLib.IntPoint)
                    polPth.Add(New ClipperLib.IntPoint(CLng(trian.PointA.X * dimScl), CLng(trian.PointA.Y * dimScl)))
                    polPth.Add(New ClipperLib.IntPoint(CLng(trian.PointB.X * dimScl), CLng(trian.PointB.Y * dimScl)))
                    polPth.Add(New ClipperLib.IntPoint(CLng(trian.PointC.X * dimScl), CLng(trian.PointC.Y * dimScl)))
                    ' Triangles are added as closed subject paths. Only their X and Y are used, so
                    ' the union is the plan footprint and elevations are lost.
                    cliper.AddPath(polPth, ClipperLib.PolyType.ptSubject, True)
                Next

                Dim resSub As New List(Of List(Of ClipperLib.IntPoint))

                ' TIN triangles meet only along edges, so under even-odd filling each covered
                ' point lies inside one triangle and the union yields the outer boundary. Any
                ' uncovered interior regions come back as additional rings.
                If cliper.Execute(ClipperLib.ClipType.ctUnion, resSub, ClipperLib.PolyFillType.pftEvenOdd) Then
                    If resSub.Count > 0 Then
                        For Each rsSub As List(Of ClipperLib.IntPoint) In resSub
                            Dim pntRes As New List(Of Point3d)


                            Dim polyLn As New Polyline
                            For pdx = 0 To rsSub.Count - 1
                                ' Dividing by dimScl restores drawing units. The vertices get zero
                                ' bulge and width, and the polyline keeps the default elevation.
                                polyLn.AddVertexAt(pdx, New Point2d((rsSub.Item(pdx).X / dimScl), (rsSub.Item(pdx).Y / dimScl)), 0.0, 0.0, 0.0)
                            Next
                            polyLn.Closed = True

                            If polyLn.Area >= 0 Then
                                polyLn.SetDatabaseDefaults()
                                btrSpace.AppendEntity(polyLn)
                                tx.AddNewlyCreatedDBObject(polyLn, True)
                            Else
                                ' A polyline that is not appended is not owned by the transaction
                                ' or database, so it has to be disposed here.
                                polyLn.Dispose()
                            End If
                        Next
                    End If
                End If
                cliper = Nothing

                tinSur = Nothing
                ' Commit happens only after a valid selection. Otherwise the Using block disposes
                ' the transaction without committing, and model space is left unchanged.
                tx.Commit()
            End If
        End Using
    End Sub

#End Region
#End Region

#Region "Surface Labels"

    ''' <summary>
    ''' Works with contour label groups on a selected surface. The user chooses one of four options:
    ''' show group details in a grid, export label line points to a file, import such a file as new
    ''' groups, or build groups from the vertices of selected entities.
    ''' </summary>
    Public Sub ContourLabels()
        Dim kwd As String = "SurConLab"
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Using tx As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim ed As Surfaces.SurfaceInfo = Surfaces.EditorSelect()
            If ed.ValRes Then
                Dim surOid As ObjectId = Surfaces.GetObjectId(ed.SurNam)

                Dim pOpts As PromptKeywordOptions = New PromptKeywordOptions(vbCrLf & "DS> Option:")
                pOpts.Keywords.Add("Details")
                pOpts.Keywords.Add("Export")
                pOpts.Keywords.Add("Import")
                pOpts.Keywords.Add("Objects")
                ' The default option is read from the registry under C3DTools/SurConLab/PrIOpt and
                ' falls back to Export. The choice is stored after a successful prompt, so the
                ' next run offers the last option used.
                pOpts.Keywords.Default = GenRegistry.RegGetValue("C3DTools", kwd, "PrIOpt", "Export")

                Dim pRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(pOpts)
                If pRes.Status = PromptStatus.OK Then
                    GenRegistry.RegPutValue("C3DTools", kwd, "PrIOpt", pRes.StringResult)
                    Select Case pRes.StringResult
                        Case "Details"
                            Dim type As New List(Of TypedValue)
                            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Contour Labels ...")
                            ' The DXF start-name filter limits the selection to contour label
                            ' group entities, so the casts below receive only that type.
                            type.Add(New TypedValue(DxfCode.Start, "AECC_SURFACE_CONTOUR_LABEL_GROUP"))
                            Dim opts As New SelectionFilter(type.ToArray)
                            Dim pRez As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(opts)
                            If pRez.Status = PromptStatus.OK Then
                                Dim cntLab As New List(Of ObjectId)(pRez.Value.GetObjectIds)
                                Using dgView As New DataGridView
                                    dgView.AllowUserToAddRows = False
                                    dgView.RowHeadersVisible = False
                                    dgView.Columns.Add("COL001", "Field")
                                    dgView.Columns.Add("COL002", "Value")
                                    ' The grid's Tag carries a title built from the surface name
                                    ' for the output display.
                                    dgView.Tag = ed.SurNam & " Contour Labels"

                                    For Each itm As ObjectId In cntLab
                                        Dim contLabel As SurfaceContourLabelGroup = itm.GetObject(OpenMode.ForRead)
                                        Dim labPoint As point2dcollection = contLabel.LabelLinePoints

                                        dgView.Rows.Add("ObjectId:", SupExtObjectId.AsString(itm))
                                        dgView.Rows.Add("DisplayLine:", contLabel.IsLabelLineVisible)
                                        dgView.Rows.Add("Mask:", contLabel.Mask)
                                        dgView.Rows.Add("MajorLabels:", contLabel.IsMajorContourLabelVisible)
                                        ' Style names come from casting each style id to
                                        ' LabelStyle. Each group adds ten fixed rows, one row per
                                        ' label point and a separator row, so a group with three
                                        ' points fills fourteen rows.
                                        dgView.Rows.Add("MajorStyle:", CType(contLabel.MajorContourLabelStyleId.getobject(OpenMode.ForRead), LabelStyle).Name)
                                        dgView.Rows.Add("MinorLabels:", contLabel.IsMinorContourLabelVisible)
                                        dgView.Rows.Add("MinorStyle:", CType(contLabel.MinorContourLabelStyleId.getobject(OpenMode.ForRead), LabelStyle).Name)
                                        dgView.Rows.Add("UserLabels:", contLabel.IsUserContourLabelVisible)
                                        dgView.Rows.Add("UserStyle:", CType(contLabel.UserContourLabelStyleId.getobject(OpenMode.ForRead), LabelStyle).Name)

                                        dgView.Rows.Add("Coords:", labPoint.Count)
                                        For Each lbPnt As Point2d In labPoint
                                            dgView.Rows.Add("", lbPnt.X.ToString("0.00") & "," & lbPnt.Y.ToString("0.00"))
                                        Next
                                        dgView.Rows.Add("-------------", "---------------------------------------")
                                    Next

                                    ' The grid is shown before the Using block disposes it, so it
                                    ' must be fully populated at this point.
                                    SupExtDataGrid.PromptOutput(dgView)
                                End Using
                            End If
                        Case "Export"

                            Dim type As New List(Of TypedValue)
                            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Contour Labels ...")
                            type.Add(New TypedValue(DxfCode.Start, "AECC_SURFACE_CONTOUR_LABEL_GROUP"))
                            Dim opts As New SelectionFilter(type.ToArray)
                            Dim pRez As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(opts)
                            If pRez.Status = PromptStatus.OK Then
                                Dim cntLab As New List(Of ObjectId)(pRez.Value.GetObjectIds)
                                Using dlgSve As New SaveFileDialog
                                    dlgSve.Filter = "Contour Label Control Files (*.clc)|*.clc"
                                    dlgSve.Title = "Designate Output File"
                                    If dlgSve.ShowDialog() = Windows.Forms.DialogResult.OK Then
                                        ' The file is overwritten rather than appended to and uses
                                        ' the system default encoding, the same encoding Import
                                        ' reads with.
                                        Using fleStr As New IO.StreamWriter(dlgSve.FileName, False, System.Text.Encoding.Default)
                                            ' The header line, version and group count are written
                                            ' first, and Import depends on this order. The header
                                            ' text must match exactly for Import to accept the
                                            ' file.
                                            fleStr.WriteLine("Contour Label Definition")
                                            fleStr.WriteLine("1.0")
                                            fleStr.WriteLine(cntLab.Count)
                                            For Each itm As ObjectId In cntLab
                                                Dim contLabel As SurfaceContourLabelGroup = itm.GetObject(OpenMode.ForRead)
                                                Dim labPoint As point2dcollection = contLabel.LabelLinePoints

                                                fleStr.WriteLine(labPoint.Count)
                                                For Each lbPnt As Point2d In labPoint
                                                    ' Invariant culture keeps the decimal separator as a
                                                    ' dot, so the comma only separates fields. For
                                                    ' example, (1500.25, 320.5) is written as
                                                    ' "1500.25,320.5".
                                                    fleStr.WriteLine(String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0},{1}", lbPnt.X, lbPnt.Y))
                                                Next
                                            Next
                                            fleStr.Close()
                                        End Using
                                    End If
                                End Using
                            End If

                        Case "Import"
                            ' pSuccess counts groups actually created, and tCount counts every
                            ' group record read, including skipped or failed ones.
                            Dim pSuccess As Integer = 0
                            Dim tCount As Integer = 0
                            Using oldFile As New OpenFileDialog
                                oldFile.Filter = "Contour Label Control Files (*.clc)|*.clc"
                                If oldFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
                                    Using fleStr As New IO.StreamReader(oldFile.FileName, System.Text.Encoding.Default)
                                        Dim Header1 As String = fleStr.ReadLine()
                                        ' A file whose first line is not the exact header is not
                                        ' processed, and the message then reports 0 of 0.
                                        If Header1 = "Contour Label Definition" Then
                                            ' The version line is read only to move past it; its
                                            ' value is not checked.
                                            Dim Header2 As String = fleStr.ReadLine()
                                            Dim lnCunt As Integer = GenStrings.ToInteger(fleStr.ReadLine())
                                            For LDX = 1 To lnCunt
                                                Dim ptCunt As Integer = GenStrings.ToInteger(fleStr.ReadLine())
                                                ' The point count only sets the list capacity. The
                                                ' points actually kept are those that parse.
                                                Dim ptBunc As New List(Of Point2d)(ptCunt)
                                                For PDX = 1 To ptCunt
                                                    Dim lnVals As String = fleStr.ReadLine()
                                                    ' At end of file the current group stops reading
                                                    ' points early and keeps the points it already has.
                                                    If lnVals Is Nothing Then Exit For
                                                    Dim spStrs As New List(Of String)(lnVals.Split(","c))
                                                    ' Lines with fewer than two fields are skipped, and
                                                    ' anything after the second field is ignored.
                                                    If spStrs.Count >= 2 Then ptBunc.Add(New Point2d(GenStrings.ToDouble(spStrs.Item(0)), GenStrings.ToDouble(spStrs.Item(1))))
                                                Next
                                                ' A group needs at least two points to define a
                                                ' label line. Shorter groups are counted in tCount
                                                ' but not created.
                                                If ptBunc.Count >= 2 Then
                                                    Try
                                                        ' New groups are attached to the surface chosen at
                                                        ' the start, whichever surface the file was exported
                                                        ' from.
                                                        Dim entId As ObjectId = SurfaceContourLabelGroup.Create(surOid, SupExtPoint2d.ToCollection(ptBunc))
                                                        pSuccess += 1
                                                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, vbLf & "DS> Error Occurred: " & ex.Message)
                                                    End Try
                                                End If
                                                tCount += 1
                                            Next
                                        End If
                                        fleStr.Close()
                                    End Using
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, vbLf & "DS> (" & pSuccess & ") of (" & tCount & ") Records Created.")
                                End If
                            End Using
                        Case "Objects"
                            Dim pSuccess As Integer = 0
                            Dim tCount As Integer = 0
                            ' There is no selection filter here. Any entity that yields at least
                            ' two points becomes a label line.
                            Dim pSel As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection
                            If pSel.Status = PromptStatus.OK Then
                                Dim entIds As New ObjectIdCollection(pSel.Value.GetObjectIds)
                                For Each id As ObjectId In entIds
                                    Dim curEnt As Entity = id.GetObject(OpenMode.ForRead)
                                    Dim plnPts As List(Of Point3d) = SupExtEntity.Points(curEnt, -1.0)
                                    If plnPts.Count >= 2 Then
                                        Try
                                            ' Z values are dropped with To2D because label line
                                            ' points are two-dimensional.
                                            Dim grpId As ObjectId = SurfaceContourLabelGroup.Create(surOid, SupExtPoint2d.ToCollection(SupExtPoint3d.To2D(plnPts)))
                                            pSuccess += 1
                                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                            SupExtEditor.EchoString(SupExtEditor.ActEdt, vbLf & "DS> Error Occurred: " & ex.Message)
                                        End Try
                                    End If
                                    ' Every selected entity is counted, including those with too
                                    ' few points, so the reported total matches the selection
                                    ' size.
                                    tCount += 1
                                Next
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, vbLf & "DS> (" & pSuccess & ") of (" & tCount & ") Records Created.")
                            End If
                    End Select
                End If
            End If
            ' Committing makes the groups created by Import or Objects permanent. Details and
            ' Export only read.
            tx.Commit()
        End Using

    End Sub



#End Region

End Module
