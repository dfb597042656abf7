' Three editor commands work on Civil 3D TIN surfaces, each inside its own transaction that is
' committed on every path. The first measures separations between two surfaces along the primary
' surface's triangle normals, drawing each measured segment and reporting average, minimum and
' maximum. The second merges all triangles of one surface into outline polylines in model space,
' using integer polygon union. The third handles contour label groups: listing their properties in
' a grid, exporting their label lines to a text file, reading such a file back, or building new
' groups from the points of selected entities.
Imports System.Globalization
Imports System.IO
Imports System.Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.DatabaseServices

Imports GsDouble = DotNetSupp.GenDouble
Imports GsRegistry = DotNetSupp.GenRegistry
Imports GsString = DotNetSupp.GenStrings
Imports GsSystem = DotNetSupp.GenSystem

Imports System.Windows.Forms



Partial Module SurCmdUtils


#Region "Common"

    ''' <summary>
    ''' Module-level field, so whatever it holds persists between command invocations for as long as
    ''' the module stays loaded.
    ''' </summary>
    Private VisDic As New Dictionary(Of String, Dictionary(Of ObjectId, ObjectId)) '(Alignment ObjectId, Visualization Polyline ObjectId)

#End Region

#Region "Command - Average Offset"
    ''' <summary>
    ''' Samples one point per primary triangle, vertex A, and probes along that triangle's normal
    ''' toward the secondary surface. The hit is refined against the secondary triangle found at the
    ''' same point, and its distance is collected. A vertex that is PointA of several triangles is
    ''' sampled once for each of them, so it weighs more in the average.
    ''' </summary>
    Public Sub AverageOffset()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim ComNam As String = "SurAvgOfs"

        ' All surface and triangle reads run inside this transaction; it is committed even when
        ' either selection is abandoned.
        Using TR As Transaction =
            SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Primary Surface ...", True)

            Dim PriSurInf As Surfaces.SurfaceInfo = Surfaces.EditorSelect
            ' When ValRes is not True, every later step is skipped and only the commit runs.
            If PriSurInf.ValRes = True Then
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Secondary Surface ...", True)
                Dim SecSurInf As Surfaces.SurfaceInfo = Surfaces.EditorSelect
                If SecSurInf.ValRes = True Then

                    ' The surface is resolved again by name rather than by the selection's object
                    ' id.
                    Dim PriSurOid As ObjectId = Surfaces.GetObjectId(PriSurInf.SurNam)
                    Dim PriSur As TinSurface = PriSurOid.GetObject(OpenMode.ForRead)
                    Dim SecSur As TinSurface =
                        Surfaces.GetObjectId(SecSurInf.SurNam).GetObject(OpenMode.ForRead)

                    If PriSur IsNot Nothing AndAlso SecSur IsNot Nothing Then
                        ' The start time is used only to report how long triangle extraction took.
                        Dim StartTime As Date = Now
                        Dim Dists As New List(Of Double)

                        'Obtain Triangles
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Obtaining Triangles ... ", False)
                        ' Gives the application a chance to show the echoed message before the
                        ' potentially long triangle extraction starts.
                        GsSystem.DoEvents()
                        Dim PriTriList As List(Of Triangle) = CivCommon.GetTrianglesBasic(PriSur)
                        Dim SecTriList As List(Of Triangle) = CivCommon.GetTrianglesBasic(SecSur)
                        SupExtEditor.EchoString(SupExtEditor.ActEdt,
                                                "DS> Obtaining Triangles ... " & 
                                                (Now.Subtract(StartTime).TotalSeconds.ToString("0.0000 Seconds")),
                                                True)
                        GsSystem.DoEvents()

                        Dim IntPnt As Point3d
                        Dim SecPntWrk As Point3d
                        Dim TriInd As Integer

                        For Each PriTri As Triangle In PriTriList

                            IntPnt = PriTri.PointA
                            ' Offsetting vertex A by the triangle's Normal vector gives a second
                            ' point; the two points fix the probe direction passed to the
                            ' intersection call.
                            SecPntWrk = IntPnt.Add(PriTri.Normal)
                            Dim SecPnt As Point3d = CivCommon.Intersection(SecSur, IntPnt, SecPntWrk)

                            ' A result of -1 means no secondary triangle was found at this point,
                            ' so primary points outside the secondary surface's coverage add no
                            ' sample.
                            TriInd = TriangleList.FindTriangleAt(SecTriList, IntPnt)
                            If TriInd > -1 Then
                                Dim SecTriWrk As Triangle = SecTriList(TriInd)
                                Dim SecPntItx As Point3d = SecTriWrk.Intersect(IntPnt, SecPnt)
                                ' Only valid intersection points are drawn and counted, so Dists
                                ' holds one entry per successful probe.
                                If SupExtPoint3d.IsValid(SecPntItx) = True Then
                                    SupExtEditor.DrawLine(SupExtEditor.ActEdt, IntPnt, SecPntItx, 1)
                                    Dists.Add(SupExtMath.Distance(IntPnt, SecPntItx, True))
                                End If
                            End If
                        Next PriTri

                        ' With no successful probes, nothing is passed to Average, Minimum or
                        ' Maximum and no statistics are printed.
                        If Dists.Count > 0 Then
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "Average: " & GsDouble.Average(Dists).ToString("0.000"), True)
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "Minimum: " & GsDouble.Minimum(Dists).ToString("0.000"), True)
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "Maximum: " & GsDouble.Maximum(Dists).ToString("0.000"), True)
                        End If

                        ' Only the local references are dropped; the surfaces stay owned by the
                        ' transaction.
                        PriSur = Nothing
                        SecSur = Nothing
                    End If
                End If
            End If

            TR.Commit()
        End Using

    End Sub
#End Region

#Region "Command - Surface Boundary"
    ''' <summary>
    ''' Clipper works only with integer coordinates, so each triangle is scaled by 10000 before the
    ''' union and divided back afterwards. This keeps four decimal places; for example X =
    ''' 1234.56789 becomes 12345678.9, CType rounds it to 12345679, and the vertex comes back as
    ''' 1234.5679.
    ''' </summary>
    Public Sub DrawBoundary()

        Dim BlkTblRcd As BlockTableRecord
        Dim Clp As ClipperLib.Clipper
        Dim Scale As Double

        Using TR As Transaction =
            SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            ' Model space is opened for write before selection, because result polylines are
            ' appended to it later in the same transaction.
            BlkTblRcd = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select Surface ...", True)

            Dim SurInf As Surfaces.SurfaceInfo = Surfaces.EditorSelect
            If SurInf.ValRes = True Then

                Dim ObjOid As ObjectId = SurInf.ObjOid
                Dim ObjObj As TinSurface = ObjOid.GetObject(OpenMode.ForRead)

                Scale = 10000

                Dim TriLst As List(Of Triangle) = CivCommon.GetTrianglesBasic(ObjObj)

                ' Constructed with init options 0, meaning no optional Clipper behaviour is
                ' enabled.
                Clp = New ClipperLib.Clipper(0)
                For Each Tri As Triangle In TriLst

                    Dim Pnts As New List(Of ClipperLib.IntPoint)
                    Pnts.Add(New ClipperLib.IntPoint(CType(Tri.PointA.X * Scale, Long), CType(Tri.PointA.Y * Scale, Long)))
                    Pnts.Add(New ClipperLib.IntPoint(CType(Tri.PointB.X * Scale, Long), CType(Tri.PointB.Y * Scale, Long)))
                    Pnts.Add(New ClipperLib.IntPoint(CType(Tri.PointC.X * Scale, Long), CType(Tri.PointC.Y * Scale, Long)))

                    ' Every triangle is a closed subject path and no clip paths are added, so the
                    ' union merges the subjects among themselves.
                    Clp.AddPath(Pnts,
                              ClipperLib.PolyType.ptSubject, True)
                Next Tri

                Dim ClpPnls As New List(Of List(Of ClipperLib.IntPoint))
                ' Adjacent triangles only share edges, so the even-odd union dissolves interior
                ' edges; the output can hold several outer outlines and hole outlines.
                Dim Success As Boolean = Clp.Execute(ClipperLib.ClipType.ctUnion,
                                                     ClpPnls,
                                                     ClipperLib.PolyFillType.pftEvenOdd)

                If Success = True AndAlso ClpPnls.Count > 0 Then
                    For Each Pnl As List(Of ClipperLib.IntPoint) In ClpPnls
                        Dim Pnts As New List(Of Point3d)
                        Dim Poly As New Polyline

                        For ndx As Integer = 0 To Pnl.Count - 1
                            ' Each vertex is inserted at its own index, so the order follows
                            ' Clipper's output; zero bulge and widths give straight, thin
                            ' segments.
                            Poly.AddVertexAt(ndx, New Point2d(Pnl(ndx).X / Scale, Pnl(ndx).Y / Scale), 0, 0, 0)
                        Next ndx
                        Poly.Closed = True

                        ' Polylines with negative Area are disposed explicitly because they never
                        ' became database-resident; the ones kept get database defaults before
                        ' being appended and registered with the transaction.
                        If Poly.Area >= 0 Then
                            Poly.SetDatabaseDefaults()
                            BlkTblRcd.AppendEntity(Poly)
                            TR.AddNewlyCreatedDBObject(Poly, True)
                        Else
                            Poly.Dispose()
                        End If
                    Next Pnl
                End If

                Clp = Nothing
                ObjObj = Nothing
            End If

            TR.Commit()
        End Using

    End Sub
#End Region

#Region "Command - Surface Contour Labels"
    ''' <summary>
    ''' Lets the user pick a surface and then one of four actions on its contour label groups. The
    ''' chosen keyword is stored in the registry under this command name, so the next run offers it
    ''' as the default, with Export passed as the fallback value.
    ''' </summary>
    Public Sub ContourLabels()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim ComNam As String = "SurConLab"

        Using TR As Transaction =
            SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            Dim SurInf As Surfaces.SurfaceInfo = Surfaces.EditorSelect

            If SurInf.ValRes = True Then

                ' The surface id is resolved once here, because both import paths create their new
                ' label groups on this surface.
                Dim SurOid As ObjectId = Surfaces.GetObjectId(SurInf.SurNam)

                Dim Optns As New PromptKeywordOptions(vbCrLf & "DS> Option:")
                Optns.Keywords.Add("Details")
                Optns.Keywords.Add("Export")
                Optns.Keywords.Add("Import")
                Optns.Keywords.Add("Objects")
                Optns.Keywords.Default = GsRegistry.RegGetValue("C3DTools", ComNam, "PrIOpt", "Export")
                Dim Rslt As PromptResult = SupExtEditor.ActEdt.GetKeywords(Optns)

                'Process output based on selection
                If Rslt.Status = PromptStatus.OK Then
                    ' Stored before dispatching, so the choice is remembered even if the chosen
                    ' action is later cancelled.
                    GsRegistry.RegPutValue("C3DTools", ComNam, "PrIOpt", Rslt.StringResult)
                    Select Case Rslt.StringResult
                        Case Is = "Details" 'User selected details

                            Dim TypVals As New List(Of TypedValue)
                            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Contour Labels ...")
                            ' Filtering on the DXF start name restricts the pick to contour label
                            ' group objects, so the later SurfaceContourLabelGroup casts match the
                            ' selection.
                            TypVals.Add(New TypedValue(DxfCode.Start, "AECC_SURFACE_CONTOUR_LABEL_GROUP"))
                            Dim SelFtr As New SelectionFilter(TypVals.ToArray)
                            Dim Rst As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SelFtr)

                            If Rst.Status = PromptStatus.OK Then
                                Dim SelOids As New List(Of ObjectId)(Rst.Value.GetObjectIds)

                                ' The grid only carries rows to the output prompt; the Finally
                                ' disposes it even if reading a label group throws.
                                Dim DtaGrd As New DataGridView
                                Try
                                    DtaGrd.AllowUserToAddRows = False
                                    DtaGrd.RowHeadersVisible = False
                                    DtaGrd.Columns.Add("COL001", "Field")
                                    DtaGrd.Columns.Add("COL002", "Value")
                                    DtaGrd.Tag = SurInf.SurNam & " Contour Labels"

                                    For Each SelOid As ObjectId In SelOids
                                        Dim ConLabGrp As SurfaceContourLabelGroup = SelOid.GetObject(OpenMode.ForRead)
                                        Dim Pnts As Point2dCollection = ConLabGrp.LabelLinePoints
                                        DtaGrd.Rows.Add("ObjectId:", SelOid.AsString)
                                        DtaGrd.Rows.Add("DisplayLine:", ConLabGrp.IsLabelLineVisible)
                                        DtaGrd.Rows.Add("Mask:", ConLabGrp.Mask)
                                        DtaGrd.Rows.Add("MajorLabels:", ConLabGrp.IsMajorContourLabelVisible)
                                        ' The style ids are converted to ObjectId and opened so
                                        ' the grid shows the style name rather than an id.
                                        DtaGrd.Rows.Add("MajorStyle:", CType(CType(ConLabGrp.MajorContourLabelStyleId, ObjectId).GetObject(OpenMode.ForRead), Styles.LabelStyle).Name)
                                        DtaGrd.Rows.Add("MinorLabels:", ConLabGrp.IsMinorContourLabelVisible)
                                        DtaGrd.Rows.Add("MinorStyle:", CType(CType(ConLabGrp.MinorContourLabelStyleId, ObjectId).GetObject(OpenMode.ForRead), Styles.LabelStyle).Name)
                                        DtaGrd.Rows.Add("UserLabels:", ConLabGrp.IsUserContourLabelVisible)
                                        DtaGrd.Rows.Add("UserStyle:", CType(CType(ConLabGrp.UserContourLabelStyleId, ObjectId).GetObject(OpenMode.ForRead), Styles.LabelStyle).Name)
                                        ' The count row is followed by one row per label-line
                                        ' vertex with two decimals, and a dashed row separates
                                        ' successive groups.
                                        DtaGrd.Rows.Add("Coords:", Pnts.Count)

                                        For Each Pnt As Point2d In Pnts
                                            DtaGrd.Rows.Add("", Pnt.X.ToString("0.00") & "," & Pnt.Y.ToString("0.00"))
                                        Next Pnt

                                        DtaGrd.Rows.Add("-------------", "---------------------------------------")
                                    Next SelOid

                                    SupExtDataGrid.PromptOutput(DtaGrd)
                                Finally
                                    If DtaGrd IsNot Nothing Then DtaGrd.Dispose()
                                End Try
                            End If

                        Case Is = "Export" 'User selected export

                            Dim TypVals As New List(Of TypedValue)
                            SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Contour Labels ...")
                            TypVals.Add(New TypedValue(DxfCode.Start, "AECC_SURFACE_CONTOUR_LABEL_GROUP"))
                            Dim SelFtr As New SelectionFilter(TypVals.ToArray)
                            Dim Rst As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SelFtr)

                            If Rst.Status = PromptStatus.OK Then
                                Dim SelOids As New List(Of ObjectId)(Rst.Value.GetObjectIds)

                                Dim Dlg As New SaveFileDialog
                                Try
                                    Dlg.Filter = "Contour Label Control Files (*.clc)|*.clc"
                                    Dlg.Title = "Designate Output File"
                                    If Dlg.ShowDialog = DialogResult.OK Then
                                        ' The file layout is a title line, the version "1.0", the
                                        ' group count, then for each group its vertex count
                                        ' followed by that many X,Y lines. For example, groups
                                        ' with 3 and 2 vertices give 3 + (1 + 3) + (1 + 2) = 10
                                        ' lines.
                                        Dim Sw As New StreamWriter(Dlg.FileName, False, Encoding.Default) 'Open file for writing ASCII (ANSI)
                                        Try
                                            Sw.WriteLine("Contour Label Definition")
                                            Sw.WriteLine("1.0")
                                            Sw.WriteLine(SelOids.Count)

                                            For Each SelOid As ObjectId In SelOids
                                                Dim ConLabGrp As SurfaceContourLabelGroup = SelOid.GetObject(OpenMode.ForRead)
                                                Dim Pnts As Point2dCollection = ConLabGrp.LabelLinePoints

                                                Sw.WriteLine(Pnts.Count)
                                                For Each Pnt As Point2d In Pnts
                                                    ' Invariant culture keeps '.' as the decimal
                                                    ' separator, so the comma between X and Y stays the
                                                    ' only comma on the line.
                                                    Sw.WriteLine(String.Format(CultureInfo.InvariantCulture, "{0},{1}", Pnt.X, Pnt.Y))
                                                Next Pnt
                                            Next SelOid
                                            ' Close flushes the data; the Dispose in Finally also
                                            ' releases the file when an exception interrupts
                                            ' writing.
                                            Sw.Close()
                                        Finally
                                            If Sw IsNot Nothing Then Sw.Dispose()
                                        End Try
                                    End If
                                Finally
                                    If Dlg IsNot Nothing Then Dlg.Dispose()
                                End Try
                            End If

                        Case Is = "Import" 'User selected import
                            Dim Dlg As New Windows.Forms.OpenFileDialog
                            Try
                                Dlg.Filter = "Contour Label Control Files (*.clc)|*.clc"
                                If Dlg.ShowDialog = DialogResult.OK Then
                                    Dim Imprt As Integer = 0
                                    Dim TryImp As Integer = 0
                                    ' Reading follows the export layout line by line; the title
                                    ' must match exactly, and the version line is read only to
                                    ' advance past it.
                                    Dim Sr As New StreamReader(Dlg.FileName, System.Text.Encoding.Default)
                                    Try
                                        Dim FirstLine As String = Sr.ReadLine
                                        If FirstLine = "Contour Label Definition" Then
                                            Dim Rvsn As String = Sr.ReadLine
                                            Dim RecCnt As Integer = GsString.ToInteger(Sr.ReadLine)
                                            For Cntr As Integer = 1 To RecCnt
                                                Dim VrtCnt As Integer = GsString.ToInteger(Sr.ReadLine)
                                                Dim Pnts As New List(Of Point2d)(VrtCnt)
                                                For ndx As Integer = 1 To VrtCnt
                                                    Dim PntLin As String = Sr.ReadLine
                                                    ' End of file stops the vertex loop early, so a
                                                    ' truncated record keeps only the points read so
                                                    ' far.
                                                    If PntLin Is Nothing Then Exit For
                                                    Dim PntCrd As List(Of String) = New List(Of String)(PntLin.Split(","c))
                                                    ' A line with fewer than two comma-separated fields
                                                    ' is skipped but still uses up one of the VrtCnt
                                                    ' reads.
                                                    If PntCrd.Count >= 2 Then Pnts.Add(New Point2d(GsString.ToDouble(PntCrd(0)), GsString.ToDouble(PntCrd(1))))
                                                Next ndx

                                                ' A label line needs at least two points; a failed
                                                ' Create is reported and skipped so later records
                                                ' still import.
                                                If Pnts.Count >= 2 Then
                                                    Try
                                                        Dim NewOid As ObjectId =
                                                            SurfaceContourLabelGroup.Create(SurOid, SupExtPoint2d.ToCollection(Pnts))
                                                        Imprt += 1
                                                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                                        SupExtEditor.EchoString(SupExtEditor.ActEdt, vbLf & "DS> Error Occurred: " & ex.Message, True)
                                                    End Try
                                                End If

                                                ' Counts every record attempted, including those
                                                ' skipped for too few points or failed creation.
                                                TryImp += 1
                                            Next Cntr
                                        End If
                                        Sr.Close()
                                    Finally
                                        If Sr IsNot Nothing Then Sr.Dispose()
                                    End Try 'Note that there is potential here that a partial file could get imported

                                    ' For example, a file declaring 3 records, one holding a
                                    ' single vertex and one whose Create throws, reports "(1) of
                                    ' (3) Records Created."
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, vbLf & "DS> (" & Imprt & ") of (" & TryImp & ") Records Created.", True)
                                End If

                            Finally
                                If Dlg IsNot Nothing Then Dlg.Dispose()
                            End Try
                        Case Is = "Objects" 'User selected objects
                            ' No filter is applied here, so any entity can be picked; its points
                            ' decide whether a label group can be built.
                            Dim Rst As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection
                            If Rst.Status = PromptStatus.OK Then
                                Dim ObjOids As New ObjectIdCollection(Rst.Value.GetObjectIds)
                                Dim TotCnt As Integer = 0
                                Dim ImpCnt As Integer = 0
                                For Each ObjOid As ObjectId In ObjOids
                                    Dim SelEnt As Autodesk.AutoCAD.DatabaseServices.Entity = ObjOid.GetObject(OpenMode.ForRead)
                                    ' Entities that yield fewer than two points are counted in
                                    ' TotCnt but produce no label group.
                                    Dim Pnts As List(Of Point3d) = SupExtEntity.Points(SelEnt, -1)
                                    If Pnts.Count >= 2 Then
                                        Try
                                            Dim NewOid As ObjectId =
                                                SurfaceContourLabelGroup.Create(SurOid, SupExtPoint2d.ToCollection(SupExtPoint3d.To2D(Pnts)))
                                            ImpCnt += 1
                                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                            SupExtEditor.EchoString(SupExtEditor.ActEdt, vbLf & "DS> Error Occurred: " & ex.Message, True)
                                        End Try
                                    End If
                                    TotCnt += 1
                                Next ObjOid

                                SupExtEditor.EchoString(SupExtEditor.ActEdt, vbLf & "DS> (" & ImpCnt & ") of (" & TotCnt & ") Records Created.", True)
                            End If
                    End Select
                End If
            End If

            ' Committed on every path, including cancelled prompts and dialogs.
            TR.Commit()
        End Using

    End Sub
#End Region

End Module
