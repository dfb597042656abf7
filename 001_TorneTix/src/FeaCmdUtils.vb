' Adds a single feature-line editing command to Civil 3D, with keyword prompts leading to an
' import, an export, or one of several elevation-point edits on selected feature lines. Each
' branch collects its input first: keywords, a file dialog, selections and distances. It then
' makes every drawing change inside one transaction, which is committed only after all selected
' objects are processed. The last keyword and distance chosen at each prompt are stored under one
' registry key and offered as defaults next time. Export and Import share a line-based text
' format: a version line, then one block of lines per feature line.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports DotNetSupp

Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports System.Linq
Imports System.Globalization

Module FeaCmdUtils

  ''' <summary>
  ''' Each prompt ends the command on any status other than OK, so nothing is written to the drawing
  ''' until all prompts for the chosen branch have succeeded.
  ''' </summary>
  Public Sub EditCommands()
    Dim ed As Editor = SupExtEditor.ActEdt
    SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
    ' Registry subkey holding the remembered choices. PriOpt, ElvOpt and AppOpt hold keywords,
    ' DisInt holds the interval shared by Arcs, Increment and Surface, and OfsDis holds the offset
    ' distance.
    Dim regrt As String = "FeaEdtCmd"
    Dim pko1 As New PromptKeywordOptions(vbLf & "DS> Primary Option: ")
    pko1.Keywords.Add("Import")
    pko1.Keywords.Add("Elevation")
    pko1.Keywords.Add("eXport")
    pko1.AllowNone = True
    ' The remembered primary keyword becomes the prompt default, with Elevation offered when none
    ' is stored.
    pko1.Keywords.Default = GenRegistry.RegGetValue("C3DTools", regrt, "PriOpt", "Elevation")
    Dim pbr1 As PromptResult = ed.GetKeywords(pko1)
    If pbr1.Status <> PromptStatus.OK Then Exit Sub
    ' The choice is saved before its branch runs, so it is remembered even if a later prompt is
    ' cancelled.
    GenRegistry.RegPutValue("C3DTools", regrt, "PriOpt", pbr1.StringResult)

    Select Case pbr1.StringResult
      Case Is = "Import"
        Using fdi As New Windows.Forms.OpenFileDialog
          fdi.Filter = "FeatureLine Export Files (*.fef)|*.fef"
          fdi.Title = "Designate Export File"
          If fdi.ShowDialog <> DialogResult.OK Then Exit Sub
          ' The reader must consume lines in exactly the order Export writes them; a missing or
          ' extra line shifts every later field and makes the CBool, CInt or Double.Parse calls
          ' fail.
          Using rdr As New StreamReader(fdi.FileName, Encoding.Default)
            ' The version line is read only to move past it; its value is not checked.
            Dim vrsn As String = rdr.ReadLine
            Dim civdoc As CivilDocument = CivilApplication.ActiveDocument
            ' The whole file is imported in one transaction, so an exception on any record
            ' disposes it uncommitted and none of the file's feature lines are kept.
            Using tr As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
              ' Each pass reads one full record: seven header lines, a vertex count and its vertex
              ' lines, then an elevation-point count and its lines.
              While rdr.Peek >= 0
                Dim flnm As String = rdr.ReadLine
                Dim sitnm As String = rdr.ReadLine
                Dim stynm As String = rdr.ReadLine
                Dim dscnm As String = rdr.ReadLine
                Dim lynm As String = rdr.ReadLine
                Dim clrvl As String = rdr.ReadLine
                ' Export writes Boolean.ToString, so this reads back "True" or "False".
                Dim clsd As Boolean = CBool(rdr.ReadLine)
                Dim vctct As Integer = CInt(rdr.ReadLine)
                Dim vctlst As New List(Of Vertex3d)
                ' Each vertex line is "x,y,z,bulge", parsed with the invariant culture to match
                ' the invariant formatting used on export; a line with fewer than four fields
                ' raises an index error.
                For vctidx As Integer = 0 To vctct - 1
                  Dim ln As String = rdr.ReadLine
                  Dim args As New List(Of String)(ln.Split(","c))
                  Dim pnt As New Point3d(Double.Parse(args.Item(0), CultureInfo.InvariantCulture), Double.Parse(args.Item(1), CultureInfo.InvariantCulture), Double.Parse(args.Item(2), CultureInfo.InvariantCulture))
                  Dim vtx As New Vertex3d(pnt, Double.Parse(args.Item(3), CultureInfo.InvariantCulture))
                  vctlst.Add(vtx)
                Next
                ' Elevation-point lines are "x,y,z" with no bulge; a count of zero means no lines
                ' follow.
                Dim elvct As Integer = CInt(rdr.ReadLine)
                Dim elvlst As New List(Of Point3d)
                For elvcti As Integer = 0 To elvct - 1
                  Dim ln As String = rdr.ReadLine
                  Dim args As New List(Of String)(ln.Split(","c))
                  Dim elvpnt As New Point3d(Double.Parse(args.Item(0), CultureInfo.InvariantCulture), Double.Parse(args.Item(1), CultureInfo.InvariantCulture), Double.Parse(args.Item(2), CultureInfo.InvariantCulture))
                  elvlst.Add(elvpnt)
                Next
                '/// create featureline and add elevation points
                Dim styid As ObjectId = ObjectId.Null
                ' A named style missing from the drawing is created first, so the lookup on the
                ' next line cannot fail for that name.
                If GenStrings.IsValid(stynm) Then
                  If Not civdoc.Styles.FeatureLineStyles.Contains(stynm) Then civdoc.Styles.FeatureLineStyles.Add(stynm)
                  styid = civdoc.Styles.FeatureLineStyles(stynm)
                End If
                ' The feature line is built from the vertex list, then opened for write so its
                ' layer, color, style, name and description can be applied from the record.
                Dim fid As ObjectId = CivFeature.FeatureAdd(vctlst, sitnm, stynm, clsd)
                Dim fl As FeatureLine = fid.GetObject(OpenMode.ForWrite)
                ' The layer is added or reused by name through the helper before being assigned.
                fl.LayerId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs(), lynm, -1)
                fl.Color = SupExtColor.String2Color(clrvl)
                fl.StyleId = styid
                fl.Name = flnm
                fl.Description = dscnm
                ' Elevation points are inserted after the vertices exist, so each is placed on the
                ' newly built geometry.
                If elvct > 0 Then
                  For Each elvpnt As Point3d In elvlst
                    fl.InsertElevationPoint(elvpnt)
                  Next
                End If
              End While
              ' Commit happens only once the reader reaches end of file.
              tr.Commit()
            End Using
            rdr.Close()
          End Using
        End Using
      Case Is = "Elevation"
        Dim pko2 As New PromptKeywordOptions(vbLf & "DS> Elevation Option: ")
        pko2.Keywords.Add("Add")
        pko2.Keywords.Add("Compare")
        pko2.Keywords.Add("Remove")
        pko2.AllowNone = True
        ' Remove is the fallback elevation option when no earlier choice is stored.
        pko2.Keywords.Default = GenRegistry.RegGetValue("C3DTools", regrt, "ElvOpt", "Remove")
        Dim pbr2 As PromptResult = ed.GetKeywords(pko2)
        If pbr2.Status <> PromptStatus.OK Then Exit Sub
        GenRegistry.RegPutValue("C3DTools", regrt, "ElvOpt", pbr2.StringResult)
        Select Case pbr2.StringResult
          Case Is = "Add"
            Dim pko As New PromptKeywordOptions(vbLf & "DS> Add Option: ")
            pko.Keywords.Add("Arcs")
            pko.Keywords.Add("Crossing")
            pko.Keywords.Add("Increment")
            pko.Keywords.Add("Offset")
            pko.Keywords.Add("Surface")
            pko.AllowNone = True
            ' Increment is the fallback add option.
            pko.Keywords.Default = GenRegistry.RegGetValue("C3DTools", regrt, "AppOpt", "Increment")
            Dim res As PromptResult = ed.GetKeywords(pko)
            If res.Status <> PromptStatus.OK Then Exit Sub
            GenRegistry.RegPutValue("C3DTools", regrt, "AppOpt", res.StringResult)
            Select Case res.StringResult
              Case Is = "Arcs"
                ed.WriteMessage(vbLf & "DS> Select Featurelines ...")
                Dim pfilst As New List(Of TypedValue)
                ' The filter limits the selection to Civil 3D feature-line entities by their DXF
                ' name.
                pfilst.Add(New TypedValue(DxfCode.Start, "AECC_FEATURE_LINE"))
                Dim sf As New SelectionFilter(pfilst.ToArray)
                Dim pbr As PromptSelectionResult = ed.GetSelection(sf)
                If pbr.Status <> PromptStatus.OK Then Exit Sub
                Dim pdo As New PromptDistanceOptions(vbCrLf & "DS> Distance Interval:") With {.AllowZero = False, .AllowNegative = False}
                ' The interval prompt rejects zero and negative values, so the Step loops below
                ' always advance.
                pdo.DefaultValue = CDbl(GenRegistry.RegGetValue("C3DTools", regrt, "DisInt", 10.0))
                Dim pdr As PromptDoubleResult = ed.GetDistance(pdo)
                If pdr.Status <> PromptStatus.OK Then Exit Sub
                GenRegistry.RegPutValue("C3DTools", regrt, "DisInt", pdr.Value)
                Using tr As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
                  For Each fid As ObjectId In pbr.Value.GetObjectIds
                    Dim fl As FeatureLine = fid.GetObject(OpenMode.ForWrite)
                    Dim fldta As List(Of Vertex3d) = GenFigures.GetData(fl)
                    Dim flmidpnts As List(Of Point3d) = SupExtCurve.MidPoints(fl)
                    ' Walks segments by vertex pair; the midpoint list is indexed in step with the
                    ' vertices, one midpoint per segment.
                    For vtxidx As Integer = 0 To fldta.Count - 2
                      Dim svtx As Vertex3d = fldta(vtxidx + 0)
                      Dim evtx As Vertex3d = fldta(vtxidx + 1)
                      ' Straight segments (bulge 0) are skipped; only arc segments get points.
                      If svtx.Bulge = 0 Then Continue For
                      Dim sdst As Double = fl.GetDistAtPoint(svtx.Point)
                      ' The arc is rebuilt through start, midpoint and end so its plan length can
                      ' bound the loop.
                      Using car As New CircularArc3d(svtx.Point, flmidpnts(vtxidx), evtx.Point)
                        ' Points start one interval past the arc start and stop at least one
                        ' interval before its end. For example, an arc starting at distance 100
                        ' with length 35 and interval 10 gets points at 110 and 120, since the
                        ' limit is 125.
                        For dst As Double = (sdst + pdr.Value) To (sdst + ExtCircularArc.ArcLength2D(car) - pdr.Value) Step pdr.Value
                          Dim pnt As Point3d = fl.GetPointAtDist(dst)
                          ' The point is snapped onto the feature line before insertion.
                          Dim pnt2 As Point3d = fl.GetClosestPointTo(pnt, False)
                          ' A failed insertion is reported and skipped, so one bad point does not
                          ' stop the remaining points or feature lines.
                          Try
                            fl.InsertElevationPoint(pnt2)
                          Catch ex As Exception
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Unable to add point at (" & SupExtPoint3d.ToStringXYZ(pnt2, "0.00") & ")", True)
                          End Try
                        Next
                      End Using
                    Next
                  Next
                  tr.Commit()
                End Using
              Case Is = "Crossing"
                ed.WriteMessage(vbLf & "DS> Select Featurelines ...")
                Dim pfilst As New List(Of TypedValue)
                pfilst.Add(New TypedValue(DxfCode.Start, "AECC_FEATURE_LINE"))
                Dim sf As New SelectionFilter(pfilst.ToArray)
                Dim pbr As PromptSelectionResult = ed.GetSelection(sf)
                If pbr.Status <> PromptStatus.OK Then Exit Sub
                Using tr As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
                  For Each fid As ObjectId In pbr.Value.GetObjectIds
                    Dim fl As FeatureLine = fid.GetObject(OpenMode.ForWrite)
                    Dim flext As Extents3d = fl.GeometricExtents
                    Dim selst As New List(Of TypedValue)
                    ' The crossing window uses the feature line's bounding box, so it can gather
                    ' curves that lie inside the box without touching the line; those give no
                    ' intersections below.
                    selst.Add(New TypedValue(DxfCode.Start, SupExtCurve.CurveSelect))
                    Dim sf2 As New SelectionFilter(selst.ToArray)
                    ' A failed or empty window skips this feature line and goes on to the next.
                    Dim csw As PromptSelectionResult = ed.SelectCrossingWindow(flext.MinPoint, flext.MaxPoint, sf2)
                    If csw.Status <> PromptStatus.OK Then Continue For
                    Dim pntlst As New List(Of Point3d)
                    ' A flattened copy is intersected on the XY plane, so crossings are found in
                    ' plan regardless of elevation; the copy is disposed after use.
                    Using cb As Autodesk.AutoCAD.DatabaseServices.Curve = SupExtCurve.Flattened(fl)
                      Dim pln As New Plane(New Point3d(0, 0, 0), Vector3d.ZAxis)
                      For Each eid As ObjectId In csw.Value.GetObjectIds
                        Dim pnts As New Point3dCollection
                        cb.IntersectWith(eid.GetObject(OpenMode.ForRead), Intersect.ExtendNone, pln, pnts, IntPtr.Zero, IntPtr.Zero)
                        If pnts.Count > 0 Then
                          For Each pnt As Point3d In pnts
                            ' A crossing point shared by several curves is kept once, using
                            ' List.Contains equality.
                            If Not pntlst.Contains(pnt) Then pntlst.Add(pnt)
                          Next
                        End If
                      Next
                    End Using
                    If pntlst.Count > 0 Then
                      Dim vtxlst As List(Of Vertex3d) = GenFigures.GetData(fl)
                      Dim flmidpnts As List(Of Point3d) = SupExtCurve.MidPoints(fl)
                      For Each cpnt As Point3d In pntlst
                        ' Crossings come from the flattened copy, so each is mapped back to the
                        ' nearest point on the real feature line before insertion.
                        Dim pnt2 As Point3d = fl.GetClosestPointTo(cpnt, False)
                        Dim spos As Double = fl.GetDistAtPoint(pnt2)
                        Try
                          fl.InsertElevationPoint(pnt2)
                        Catch ex As Exception
                          SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Unable to add point at (" & SupExtPoint3d.ToStringXYZ(pnt2, "0.00") & ")", True)
                        End Try
                      Next
                    End If
                  Next
                  tr.Commit()
                End Using
              Case Is = "Increment"
                ed.WriteMessage(vbLf & "DS> Select Featurelines ...")
                Dim pfilst As New List(Of TypedValue)
                pfilst.Add(New TypedValue(DxfCode.Start, "AECC_FEATURE_LINE"))
                Dim sf As New SelectionFilter(pfilst.ToArray)
                Dim pbr As PromptSelectionResult = ed.GetSelection(sf)
                If pbr.Status <> PromptStatus.OK Then Exit Sub
                Dim pdo As New PromptDistanceOptions(vbCrLf & "DS> Distance Interval:") With {.AllowZero = False, .AllowNegative = False}
                pdo.DefaultValue = CDbl(GenRegistry.RegGetValue("C3DTools", regrt, "DisInt", 10.0))
                Dim pdr As PromptDoubleResult = ed.GetDistance(pdo)
                If pdr.Status <> PromptStatus.OK Then Exit Sub
                GenRegistry.RegPutValue("C3DTools", regrt, "DisInt", pdr.Value)
                Using tr As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
                  For Each fid As ObjectId In pbr.Value.GetObjectIds
                    Dim fl As FeatureLine = fid.GetObject(OpenMode.ForWrite)
                    Dim vtxlst As List(Of Vertex3d) = GenFigures.GetData(fl)
                    Dim flmidpnts As List(Of Point3d) = SupExtCurve.MidPoints(fl)
                    ' Sample points along the feature line at the chosen interval come from the
                    ' helper; each is snapped onto the line and inserted, with failures reported
                    ' and skipped.
                    Dim psl As List(Of Point3d) = SupExtEntity.Points(fl, pdr.Value)
                    For Each cpnt As Point3d In psl
                      Dim spos As Double = fl.GetDistAtPoint(cpnt)
                      Dim pnt2 As Point3d = fl.GetClosestPointTo(cpnt, False)
                      Try
                        fl.InsertElevationPoint(pnt2)
                      Catch ex As Exception
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Unable to add point at (" & SupExtPoint3d.ToStringXYZ(pnt2, "0.00") & ")", True)
                      End Try
                    Next
                  Next
                  tr.Commit()
                End Using
              Case Is = "Offset"
                ' A single 0.1 tolerance serves two purposes: how close a measured gap must be to
                ' the offset distance, and the minimum spacing between a new point and existing
                ' ones.
                Dim ofdst As Double = 0.1
                Dim pen As New PromptEntityOptions(vbCrLf & "DS> Source FeatureLine:")
                pen.SetRejectMessage(vbLf & "DS> Selection Error !")
                pen.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.FeatureLine), True)
                Dim per As PromptEntityResult = ed.GetEntity(pen)
                If per.Status <> PromptStatus.OK Then Exit Sub
                Dim pdo1 As New PromptDoubleOptions(vbCrLf & "DS> Offset Distance:") With {.DefaultValue = CDbl(GenRegistry.RegGetValue("C3DTools", regrt, "OfsDis", 10.0))}
                Dim pdr1 As PromptDoubleResult = ed.GetDouble(pdo1)
                If pdr1.Status <> PromptStatus.OK Then Exit Sub
                ed.WriteMessage(vbLf & "DS> Target Featurelines ...")
                Dim pfilst As New List(Of TypedValue)
                pfilst.Add(New TypedValue(DxfCode.Start, "AECC_FEATURE_LINE"))
                Dim sf As New SelectionFilter(pfilst.ToArray)
                Dim pbr As PromptSelectionResult = ed.GetSelection(sf)
                If pbr.Status <> PromptStatus.OK Then Exit Sub
                ' The offset is saved only after the target selection succeeds.
                GenRegistry.RegPutValue("C3DTools", regrt, "OfsDis", pdr1.Value)
                Using tr As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
                  Dim srcfl As FeatureLine = per.ObjectId.GetObject(OpenMode.ForRead)
                  Dim srcvpts As Point3dCollection = srcfl.GetPoints(Autodesk.Civil.FeatureLinePointType.PIPoint)
                  Dim srcspts As Point3dCollection = srcfl.GetPoints(Autodesk.Civil.FeatureLinePointType.ElevationPoint)
                  ' Starts as the source's elevation points and grows with each inserted target
                  ' point, so later candidates are spaced against both.
                  Dim srcspl As List(Of Point3d) = SupExtPntCollection.ToList3D(srcspts)
                  For Each flid As ObjectId In pbr.Value.GetObjectIds
                    Dim fl As FeatureLine = flid.GetObject(OpenMode.ForWrite)
                    For Each svpt As Point3d In srcspts
                      ' For each source elevation point, the nearest point on the target line is
                      ' found and its distance from the source measured.
                      Dim tarpt As Point3d = fl.GetClosestPointTo(svpt, False)
                      Dim tardst As Double = SupExtMath.Distance(tarpt, svpt, False)
                      ' Only targets at the offset distance qualify. With offset 10, a gap of
                      ' 10.05 matches, but 10.2 does not.
                      If GenDouble.FuzzEqual(tardst, pdr1.Value, ofdst) Then
                        ' A candidate within 0.1 of a source point or an earlier inserted point is
                        ' skipped, which prevents near-duplicates when several sources map to the
                        ' same spot.
                        Dim psetpt As Point3d = SupExtPoint3d.ClosestTo(srcspl, tarpt, 0)
                        Dim elvdst As Double = SupExtMath.Distance(psetpt, tarpt, False)
                        If elvdst > ofdst Then fl.InsertElevationPoint(tarpt) : srcspl.Add(tarpt)
                      End If
                    Next
                  Next
                  tr.Commit()
                End Using
              Case Is = "Surface"
                ed.WriteMessage(vbLf & "DS> Select Featurelines ...")
                Dim pfilst As New List(Of TypedValue)
                pfilst.Add(New TypedValue(DxfCode.Start, "AECC_FEATURE_LINE"))
                Dim sf As New SelectionFilter(pfilst.ToArray)
                Dim pbr As PromptSelectionResult = ed.GetSelection(sf)
                If pbr.Status <> PromptStatus.OK Then Exit Sub
                Dim pdo As New PromptDistanceOptions(vbCrLf & "DS> Distance Interval:") With {.AllowZero = False, .AllowNegative = False}
                pdo.DefaultValue = CDbl(GenRegistry.RegGetValue("C3DTools", regrt, "DisInt", 10.0))
                Dim pdr As PromptDoubleResult = ed.GetDistance(pdo)
                If pdr.Status <> PromptStatus.OK Then Exit Sub
                Dim pen As New PromptEntityOptions(vbLf & "DS> Select Surface: ")
                pen.SetRejectMessage(vbLf & "DS> Selection Error !")
                pen.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.TinSurface), True)
                pen.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.GridSurface), True)
                Dim per As PromptEntityResult = ed.GetEntity(pen)
                If per.Status <> PromptStatus.OK Then Exit Sub
                GenRegistry.RegPutValue("C3DTools", regrt, "DisInt", pdr.Value)
                Using tr As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
                  Dim sfc As Autodesk.Civil.DatabaseServices.Surface = per.ObjectId.GetObject(OpenMode.ForRead)
                  For Each fid As ObjectId In pbr.Value.GetObjectIds
                    Dim afl As FeatureLine = fid.GetObject(OpenMode.ForWrite)
                    Using crv As Autodesk.AutoCAD.DatabaseServices.Curve = SupExtCurve.Flattened(afl.BaseCurve)
                      ' Sampling starts one interval from the start of the flattened base curve. A
                      ' plan length of 25 with interval 10 gives distances 10 and 20; the end is
                      ' reached only when the length is an exact multiple.
                      For dst As Double = pdr.Value To SupExtCurve.Length2D(crv) Step pdr.Value
                        Dim pnt As Point3d = crv.GetPointAtDist(dst)
                        Dim pnt2 As Point3d = afl.GetClosestPointTo(pnt, False)
                        ' The surface is queried at the feature line's XY position under the
                        ' sampled point.
                        Dim elv As Double = sfc.FindElevationAtXY(pnt2.X, pnt2.Y)
                        Dim pnt3 As New Point3d(pnt2.X, pnt2.Y, elv)
                        ' The surface-height point is snapped back onto the feature line before
                        ' insertion.
                        Dim pnt4 As Point3d = afl.GetClosestPointTo(pnt3, False)
                        Try
                          afl.InsertElevationPoint(pnt4)
                        Catch ex As Exception
                          SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Unable to add point at (" & SupExtPoint3d.ToStringXYZ(pnt4, "0.00") & ")", True)
                        End Try
                      Next
                    End Using
                  Next
                  tr.Commit()
                End Using
            End Select
          Case Is = "Compare"
            ed.WriteMessage(vbLf & "DS> Select Featurelines ...")
            Dim pfilst As New List(Of TypedValue)
            pfilst.Add(New TypedValue(DxfCode.Start, "AECC_FEATURE_LINE"))
            Dim sf As New SelectionFilter(pfilst.ToArray)
            Dim pbr As PromptSelectionResult = ed.GetSelection(sf)
            If pbr.Status <> PromptStatus.OK Then Exit Sub
            Dim pen As New PromptEntityOptions(vbLf & "DS> Select Surface: ")
            pen.SetRejectMessage(vbLf & "DS> Selection Error !")
            pen.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.TinSurface), True)
            pen.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.GridSurface), True)
            Dim per As PromptEntityResult = ed.GetEntity(pen)
            If per.Status <> PromptStatus.OK Then Exit Sub
            ' Earlier temporary text is cleared first, so only this run's differences are shown.
            SupExtEditor.DrawClear(SupExtEditor.ActEdt)
            Dim txtsiz As Double = SupExtEditor.TextSize(SupExtEditor.ActEdt)
            Using tr As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
              Dim sfc As Autodesk.Civil.DatabaseServices.Surface = per.ObjectId.GetObject(OpenMode.ForRead)
              For Each fid As ObjectId In pbr.Value.GetObjectIds
                Dim afl As FeatureLine = fid.GetObject(OpenMode.ForWrite)
                Dim afpts As Point3dCollection = afl.GetPoints(Autodesk.Civil.FeatureLinePointType.AllPoints)
                For Each fp As Point3d In afpts
                  Dim elv As Double = sfc.FindElevationAtXY(fp.X, fp.Y)
                  ' Points within 1e-8 of the surface elevation are treated as matching and left
                  ' unlabelled.
                  If Not GenDouble.FuzzEqual(elv, fp.Z, 0.00000001) Then
                    ' Color 3 marks points below the surface and color 1 marks points above it.
                    Dim clr As Integer = IIf(elv > fp.Z, 3, 1)
                    ' The label shows surface elevation minus point elevation, placed three text
                    ' heights north and 1.5 east of the point at 45 degrees. A surface at 101.25
                    ' over a point at 100.00 gives "1.000"… specifically "1.250" in color 3.
                    SupExtEditor.DrawText(SupExtEditor.ActEdt, SupExtPoint3d.East(SupExtPoint3d.North(fp, txtsiz * 3.0), txtsiz * 1.5), GenDouble.Subtract(elv, fp.Z).ToString("0.000"), txtsiz, 45.0, clr)
                  End If
                Next
              Next
              tr.Commit()
            End Using
          Case Is = "Remove"
            ed.WriteMessage(vbLf & "DS> Select Featurelines ...")
            Dim pfilst As New List(Of TypedValue)
            pfilst.Add(New TypedValue(DxfCode.Start, "AECC_FEATURE_LINE"))
            Dim sf As New SelectionFilter(pfilst.ToArray)
            Dim pbr As PromptSelectionResult = ed.GetSelection(sf)
            If pbr.Status <> PromptStatus.OK Then Exit Sub
            Using tr As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
              For Each fid As ObjectId In pbr.Value.GetObjectIds
                Dim fl As FeatureLine = fid.GetObject(OpenMode.ForWrite)
                If fl.ElevationPointsCount > 0 Then
                  ' Positions are read into a collection before deleting, so the loop does not
                  ' walk a list that changes as points are removed.
                  Dim spnts As Point3dCollection = fl.GetPoints(Autodesk.Civil.FeatureLinePointType.ElevationPoint)
                  For Each spos As Point3d In spnts
                    fl.DeleteElevationPoint(spos)
                  Next
                End If
              Next
              tr.Commit()
            End Using
        End Select
      Case Is = "eXport"
        Using fdi As New Windows.Forms.SaveFileDialog
          fdi.Filter = "FeatureLine Export Files (*.fef)|*.fef"
          fdi.Title = "Designate Export File"
          ' While a debugger is attached, the overwrite confirmation is turned off so the same
          ' file can be rewritten without a prompt.
          If Debugger.IsAttached Then
            fdi.OverwritePrompt = False
          End If
          If fdi.ShowDialog <> DialogResult.OK Then Exit Sub
          SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Featurelines ...")
          Dim pfilst As New List(Of TypedValue)
          pfilst.Add(New TypedValue(DxfCode.Start, "AECC_FEATURE_LINE"))
          Dim sf As New SelectionFilter(pfilst.ToArray)
          Dim pbr As PromptSelectionResult = ed.GetSelection(sf)
          If pbr.Status <> PromptStatus.OK Then Exit Sub
          ' Append is False, so an existing file is replaced rather than added to.
          Using wrt As New StreamWriter(fdi.FileName, False, Encoding.Default)
            ' Version header, read and skipped by Import.
            wrt.WriteLine("1.0")
            Using tr As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
              Dim png As String = "{0},{1},{2}"
              For Each fid As ObjectId In pbr.Value.GetObjectIds
                Dim fl As FeatureLine = fid.GetObject(OpenMode.ForRead)
                Dim vpl As List(Of Point3d) = SupExtPntCollection.ToList3D(fl.GetPoints(Autodesk.Civil.FeatureLinePointType.PIPoint))
                Dim elvpl As List(Of Point3d) = SupExtPntCollection.ToList3D(fl.GetPoints(Autodesk.Civil.FeatureLinePointType.ElevationPoint))
                ' Duplicate positions are removed from both lists before their counts are written,
                ' so each count matches the lines that follow it.
                SupExtPoint3d.PurgeDups(vpl, True)
                SupExtPoint3d.PurgeDups(elvpl, True)
                wrt.WriteLine(fl.Name)
                wrt.WriteLine(CivFeature.SiteName(fl))
                wrt.WriteLine(fl.StyleName)
                wrt.WriteLine(fl.Description)
                wrt.WriteLine(fl.Layer)
                ' Color is written as "R,G,B" integers from the entity's true color, which Import
                ' hands back to the color parser.
                wrt.WriteLine(String.Format(png, SupExtEntity.TrueColor(fl).R, SupExtEntity.TrueColor(fl).G, SupExtEntity.TrueColor(fl).B))
                ' Writes "True" or "False", which Import reads back with CBool.
                wrt.WriteLine(fl.Closed.ToString)
                wrt.WriteLine(vpl.Count)
                For vtxidx As Integer = 0 To vpl.Count - 1
                  Dim vpos As Point3d = vpl(vtxidx)
                  Dim vbul As Double = fl.GetBulge(vtxidx)
                  ' The invariant culture keeps a period as the decimal separator, so these lines
                  ' parse back on Import under any system locale.
                  wrt.WriteLine(String.Format(CultureInfo.InvariantCulture, png & ",{3}", vpos.X, vpos.Y, vpos.Z, vbul))
                Next
                wrt.WriteLine(elvpl.Count)
                For Each spos As Point3d In elvpl
                  wrt.WriteLine(String.Format(CultureInfo.InvariantCulture, png, spos.X, spos.Y, spos.Z))
                Next
              Next
              ' Nothing in the drawing is changed here; the commit only ends the read transaction
              ' before the writer is closed.
              tr.Commit()
            End Using
            wrt.Close()
          End Using
        End Using
    End Select
  End Sub


End Module
