' Adds a Civil 3D command that works on feature lines in the active drawing: it exports them to a
' text file, recreates them from such a file, and adds, compares or removes elevation points. One
' keyword prompt picks the branch, and the Elevation branch asks for a second and sometimes a
' third keyword. Each choice and each numeric input is saved to the registry and offered as the
' default next time. Every branch that changes or reads drawing objects does so inside a single
' transaction that is committed only after the whole selection has been processed. Import reads
' the file layout that eXport writes, line for line and in the same order.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors

Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices

Imports DotNetSupp
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Windows.Forms

''' <summary>
''' Holds the command routine; it relies on module-level helpers such as ActEdt and ActDbs for the
''' active editor and database.
''' </summary>
Module FeaCmdUtils

  ''' <summary>
  ''' Runs the whole command from one method, so each branch below repeats its own selection,
  ''' prompts and transaction rather than sharing them.
  ''' </summary>
  Public Sub EditCommands()

    Dim strHeader As String = TopHeader(MethodBase.GetCurrentMethod.Name)

    SetCommandHelp(ActEdt(), "")

    ' Registry key under "C3DTools" that holds all remembered answers for this command: PriOpt,
    ' ElvOpt, AppOpt, DisInt and OfsDis.
    Dim strKey1 = "FeaEdtCmd"

    Dim pKeyOpts As New PromptKeywordOptions(vbLf + "DS> Primary Option: ")

    pKeyOpts.Keywords.Add("Import")
    pKeyOpts.Keywords.Add("Elevation")
    pKeyOpts.Keywords.Add("eXport")

    pKeyOpts.AllowNone = True

    ' The default keyword comes from the last stored answer, falling back to "Elevation" when
    ' nothing has been saved yet.
    pKeyOpts.Keywords.Default = GenRegistry.RegGetValue("C3DTools", strKey1, "PriOpt", "Elevation")

    Dim pKeyRes As PromptResult = ActEdt.GetKeywords(pKeyOpts)

    If pKeyRes.Status = PromptStatus.OK Then

      ' The answer is stored as soon as the prompt succeeds, even if the branch is later
      ' cancelled, so the next run offers this branch again.
      GenRegistry.RegPutValue("C3DTools", strKey1, "PriOpt", pKeyRes.StringResult)

      Select Case pKeyRes.StringResult

        Case "Import"

          ' Import rebuilds feature lines from a .fef file written by eXport; a cancelled file
          ' dialog ends the command with nothing changed.
          Using pOFD As New OpenFileDialog

            pOFD.Filter = "FeatureLine Export Files (*.fef)|*.fef"
            pOFD.Title = "Designate Export File"

            If pOFD.ShowDialog = DialogResult.OK Then

              Using sr As New StreamReader(pOFD.FileName, Encoding.Default)

                ' The first line is the format header written by eXport ("1.0"); it is read here
                ' so that record parsing starts on the second line.
                Dim strVer As String = sr.ReadLine

                Dim objCivDoc As CivilDocument = CivilApplication.ActiveDocument

                ' One transaction covers every record, so an exception on any record leaves it
                ' uncommitted and disposing it discards all lines created so far.
                Using tr As Transaction = ActDbs.TransactionManager.StartTransaction

                  ' Each record is a fixed sequence: name, site, style, description, layer,
                  ' colour, closed flag, vertex count, that many vertex lines, elevation point
                  ' count, and that many point lines. A short or extra line shifts every field
                  ' after it.
                  Do While sr.Peek >= 0

                    Dim strName As String = sr.ReadLine
                    Dim strSiteName As String = sr.ReadLine
                    Dim strStyleName As String = sr.ReadLine
                    Dim strDesc As String = sr.ReadLine
                    Dim strLayerName As String = sr.ReadLine
                    Dim strColor As String = sr.ReadLine
                    ' The closed flag and counts rely on Visual Basic's implicit string
                    ' conversion; eXport writes "True"/"False" and plain integers, which convert
                    ' back directly.
                    Dim bClosed As Boolean = sr.ReadLine
                    Dim intPnts As Integer = sr.ReadLine

                    Dim verts As New List(Of Vertex3d)

                    ' A count of zero skips this loop and leaves verts empty; each vertex line
                    ' must have four comma-separated fields.
                    For i1 = 0 To intPnts - 1

                      Dim strPnt As String = sr.ReadLine
                      Dim pntLst As New List(Of String)(strPnt.Split(","))

                      ' Fields are X, Y, Z and bulge, converted from text under the invariant
                      ' culture. The export formats them under the invariant culture as well.
                      Dim vert As New Vertex3d(New Point3d(Double.Parse(pntLst(0), Globalization.CultureInfo.InvariantCulture), Double.Parse(pntLst(1), Globalization.CultureInfo.InvariantCulture), Double.Parse(pntLst(2), Globalization.CultureInfo.InvariantCulture)), Double.Parse(pntLst(3), Globalization.CultureInfo.InvariantCulture))

                      verts.Add(vert)

                    Next

                    ' Elevation points follow the vertices as a separate counted block of
                    ' three-field lines, parsed under the invariant culture like the vertices.
                    Dim ePnts As Integer = sr.ReadLine
                    Dim elev_pnts As New List(Of Point3d)

                    For i1 = 0 To ePnts - 1

                      Dim strPnt As String = sr.ReadLine
                      Dim pntLst As New List(Of String)(strPnt.Split(","))

                      Dim pnt As New Point3d(Double.Parse(pntLst(0), Globalization.CultureInfo.InvariantCulture), Double.Parse(pntLst(1), Globalization.CultureInfo.InvariantCulture), Double.Parse(pntLst(2), Globalization.CultureInfo.InvariantCulture))

                      elev_pnts.Add(pnt)

                    Next

                    Dim bFtLinStyle As ObjectId = ObjectId.Null

                    ' A non-empty style name creates a missing style before its id is looked up,
                    ' so the lookup that follows always finds it; with no valid name bFtLinStyle
                    ' stays ObjectId.Null.
                    If GenStrings.IsValid(strStyleName) Then

                      If objCivDoc.Styles.FeatureLineStyles.Contains(strStyleName) = False Then
                        objCivDoc.Styles.FeatureLineStyles.Add(strStyleName)
                      End If

                      bFtLinStyle = objCivDoc.Styles.FeatureLineStyles(strStyleName)

                    End If

                    ' The line is created from the vertices first, then reopened for write so its
                    ' name, description, layer, colour and style can be set from the record.
                    Dim oID As ObjectId = FeatureAdd(verts, strSiteName, strStyleName, bClosed)
                    Dim flNew As FeatureLine = oID.GetObject(OpenMode.ForWrite)

                    With flNew
                      .Name = strName
                      .Description = strDesc
                      ' The layer is found or created by LayerAdd in the active database, so the
                      ' imported line lands on the layer name stored in the file.
                      .LayerId = LayerAdd(ActDbs, strLayerName, -1)
                      ' The colour text is the "R,G,B" triple written by eXport.
                      flNew.Color = String2Color(strColor)
                      flNew.StyleId = bFtLinStyle
                      ' Elevation points are inserted only after the line exists, since they are
                      ' placed on its geometry; each stored point is inserted once.
                      If ePnts > 0 Then
                        For Each pnt In elev_pnts
                          flNew.InsertElevationPoint(pnt)
                        Next
                      End If
                    End With

                  Loop

                  ' Commit happens only after the loop reaches the end of the file, so an import
                  ' is applied all at once or not at all.
                  tr.Commit()

                End Using

                sr.Close()

              End Using

            End If

          End Using

        ' Elevation offers three sub-actions; its last choice is stored under "ElvOpt" with
        ' "Remove" as the first-run default.
        Case "Elevation"

          Dim pKeyOpz As New PromptKeywordOptions(vbLf + "DS> Elevation Option: ")

          pKeyOpz.Keywords.Add("Add")
          pKeyOpz.Keywords.Add("Compare")
          pKeyOpz.Keywords.Add("Remove")

          pKeyOpz.AllowNone = True

          pKeyOpz.Keywords.Default = GenRegistry.RegGetValue("C3DTools", strKey1, "ElvOpt", "Remove")

          Dim pKeyRez As PromptResult = ActEdt.GetKeywords(pKeyOpz)

          If pKeyRez.Status = PromptStatus.OK Then

            GenRegistry.RegPutValue("C3DTools", strKey1, "ElvOpt", pKeyRez.StringResult)

            Select Case pKeyRez.StringResult

              Case "Add"

                ' Value name for the remembered Add sub-option, defaulting to "Increment".
                Dim strKey3 = "AppOpt"

                Dim pKeyZuI As New PromptKeywordOptions(vbLf + "DS> Add Option: ")

                pKeyZuI.Keywords.Add("Arcs")
                pKeyZuI.Keywords.Add("Crossing")
                pKeyZuI.Keywords.Add("Increment")
                pKeyZuI.Keywords.Add("Offset")
                pKeyZuI.Keywords.Add("Surface")

                pKeyZuI.AllowNone = True

                pKeyZuI.Keywords.Default = GenRegistry.RegGetValue("C3DTools", strKey1, strKey3, "Increment")

                Dim pKeyRezI As PromptResult = ActEdt.GetKeywords(pKeyZuI)

                If pKeyRezI.Status = PromptStatus.OK Then

                  GenRegistry.RegPutValue("C3DTools", strKey1, strKey3, pKeyRezI.StringResult)

                  Select Case pKeyRezI.StringResult

                    ' Arcs adds elevation points at a fixed interval along each arc segment of the
                    ' selected feature lines, leaving straight segments untouched.
                    Case "Arcs"

                      ActEdt.WriteMessage(vbLf + "DS> Select Featurelines ...")

                      Dim fltVwTables As New List(Of TypedValue)
                      fltVwTables.Add(New TypedValue(CInt(DxfCode.Start), "AECC_FEATURE_LINE"))
                      Dim selFilVwTables As New SelectionFilter(fltVwTables.ToArray)
                      Dim pSelResVwTables As PromptSelectionResult = ActEdt.GetSelection(selFilVwTables)

                      If pSelResVwTables.Status = PromptStatus.OK Then

                        Dim pDistOpts As New PromptDistanceOptions(vbCrLf + "DS> Distance Interval:")
                        pDistOpts.AllowZero = False
                        pDistOpts.AllowNegative = False
                        ' "DisInt" is one value shared by Arcs, Increment and Surface, so an
                        ' interval entered in one of them becomes the default for the others.
                        pDistOpts.DefaultValue = CDbl(GenRegistry.RegGetValue("C3DTools", strKey1, "DisInt", 10.0))
                        Dim pDistRes As PromptDoubleResult = ActEdt.GetDistance(pDistOpts)

                        If pDistRes.Status = PromptStatus.OK Then

                          GenRegistry.RegPutValue("C3DTools", strKey1, "DisInt", pDistRes.Value)

                          Using tr As Transaction = ActDbs.TransactionManager.StartTransaction

                            For Each oID As ObjectId In pSelResVwTables.Value.GetObjectIds

                              Dim objFtLin As FeatureLine = oID.GetObject(OpenMode.ForWrite)
                              ' The vertex list supplies bulges and end points, and MidPoints
                              ' supplies one point per segment; ptMds(i1) is taken as the midpoint
                              ' of the segment from vertex i1 to i1 + 1.
                              Dim ptVerts As List(Of Vertex3d) = GenFigures.GetData(objFtLin)
                              Dim ptMds As List(Of Point3d) = MidPoints(objFtLin)

                              ' Walks segments, not vertices: n vertices give n - 1 segments, and
                              ' a line with fewer than two vertices does no work.
                              For i1 = 0 To ptVerts.Count - 2

                                Dim ptVtxSP As Vertex3d = ptVerts(i1 + 0)
                                Dim ptVtxEP As Vertex3d = ptVerts(i1 + 1)

                                ' A non-zero bulge on the start vertex marks the segment as an
                                ' arc; zero means a straight segment and is skipped.
                                If ptVtxSP.Bulge <> 0.0 Then

                                  ' Station of the arc's start along the feature line, used as the
                                  ' origin for the interval stations below.
                                  Dim dDist As Double = objFtLin.GetDistAtPoint(ptVtxSP.Point)

                                  ' The arc is rebuilt through start, midpoint and end only to
                                  ' measure its length; it is disposed once the stations have been
                                  ' computed.
                                  Using carc2d As New CircularArc3d(ptVtxSP.Point, ptMds(i1), ptVtxEP.Point)

                                    ' Stations run from one interval after the arc start to one
                                    ' interval before its end. Example: start station 50, arc
                                    ' length 35, interval 10 gives 60 up to 75, so points at 60
                                    ' and 70. An arc of 15 gives 60 to 55 and adds nothing.
                                    Dim dStrt As Double = dDist + pDistRes.Value
                                    Dim dEndx As Double = dDist + ArcLength2D(carc2d) - pDistRes.Value

                                    For dCur As Double = dStrt To dEndx Step pDistRes.Value

                                      Dim pntMid As Point3d = objFtLin.GetPointAtDist(dCur)
                                      ' The station point is snapped back onto the line before
                                      ' insertion, keeping it on the line's own geometry.
                                      Dim pntLoc As Point3d = objFtLin.GetClosestPointTo(pntMid, False)

                                      ' A failed insertion is reported at the command line with
                                      ' its coordinates, and the loop continues with the next
                                      ' station.
                                      Try

                                        objFtLin.InsertElevationPoint(pntLoc)

                                      Catch ex As Exception

                                        EchoString(ActEdt,
                                             "DS> Unable to add point at" +
                                             " (" +
                                             ToStringXYZ(pntLoc,
                                             "0.00") +
                                             ")", True)

                                      End Try

                                    Next

                                  End Using

                                End If

                              Next

                            Next

                            ' All arcs of all selected lines are committed together.
                            tr.Commit()

                          End Using

                        End If

                      End If

                    ' Crossing adds an elevation point wherever a selected feature line crosses,
                    ' in plan, another curve within its extents.
                    Case "Crossing"

                      ActEdt.WriteMessage(vbLf + "DS> Select Featurelines ...")

                      Dim fltVwTables As New List(Of TypedValue)
                      fltVwTables.Add(New TypedValue(CInt(DxfCode.Start), "AECC_FEATURE_LINE"))
                      Dim selFilVwTables As New SelectionFilter(fltVwTables.ToArray)
                      Dim pSelResVwTables As PromptSelectionResult = ActEdt.GetSelection(selFilVwTables)

                      If pSelResVwTables.Status = PromptStatus.OK Then

                        Using tr As Transaction = ActDbs.TransactionManager.StartTransaction

                          For Each oID As ObjectId In pSelResVwTables.Value.GetObjectIds

                            Dim fl As FeatureLine = oID.GetObject(OpenMode.ForWrite)
                            ' The line's 3D bounding box becomes a crossing window, so only
                            ' entities touching that box and matching the CurveSelect type filter
                            ' are tested.
                            Dim ext As Extents3d = fl.GeometricExtents

                            Dim fltSearch As New List(Of TypedValue)
                            fltSearch.Add(New TypedValue(CInt(DxfCode.Start), CurveSelect))
                            Dim fltFilt As New SelectionFilter(fltSearch.ToArray)
                            Dim pSelRes As PromptSelectionResult = ActEdt.SelectCrossingWindow(ext.MinPoint, ext.MaxPoint, fltFilt)

                            If pSelRes.Status = PromptStatus.OK Then

                              Dim Isects As New List(Of Point3d)

                              ' The line is flattened to 2D for intersection, so crossings are
                              ' found in plan regardless of the two objects' elevations; the
                              ' temporary curve is disposed after the loop.
                              Using crFL2d As Curve = SupExtCurve.Flattened(fl)

                                Dim crPln As New Plane(New Point3d(0.0, 0.0, 0.0), Vector3d.ZAxis)

                                For Each InxID In pSelRes.Value.GetObjectIds

                                  Dim InxPCol As New Point3dCollection
                                  Dim enInx As Autodesk.AutoCAD.DatabaseServices.Entity = InxID.GetObject(OpenMode.ForRead)

                                  ' Both curves are projected onto the world XY plane, and only
                                  ' points lying on both (OnBothOperands) are returned, not
                                  ' crossings of their extensions.
                                  crFL2d.IntersectWith(enInx, Intersect.OnBothOperands, crPln, InxPCol, IntPtr.Zero, IntPtr.Zero)

                                  If InxPCol.Count > 0 Then
                                    For Each pnt As Point3d In InxPCol
                                      ' Select Case True with an empty first case adds a point
                                      ' only when Isects does not already contain it, so one
                                      ' crossing found through two entities is inserted once.
                                      Select Case True
                                        Case Isects.Contains(pnt)
                                        Case Else
                                          Isects.Add(pnt)
                                      End Select
                                    Next
                                  End If

                                Next

                              End Using

                              If Isects.Count > 0 Then

                                Dim vtxLst As List(Of Vertex3d) = GenFigures.GetData(fl)
                                Dim mpLst As List(Of Point3d) = MidPoints(fl)

                                For Each pnt In Isects

                                  ' The plan crossing is snapped onto the 3D feature line, seen
                                  ' from above, before insertion.
                                  Dim pntLoc As Point3d = fl.GetClosestPointTo(pnt, Vector3d.ZAxis, False)

                                  Try

                                    ' A point that cannot be inserted is reported and skipped, so
                                    ' the remaining crossings are still attempted.
                                    fl.InsertElevationPoint(pntLoc)

                                  Catch ex As Exception

                                    EchoString(ActEdt,
                                         "DS> Unable to add point at" +
                                         " (" +
                                         ToStringXYZ(pntLoc,
                                         "0.00") +
                                         ")", True)

                                  End Try

                                Next

                              End If

                            End If

                          Next

                          ' Crossing points for every selected line are committed in one step.
                          tr.Commit()

                        End Using

                      End If

                    ' Increment places elevation points at a fixed spacing along the whole feature
                    ' line, arcs and straight segments alike.
                    Case "Increment"

                      ActEdt.WriteMessage(vbLf + "DS> Select Featurelines ...")

                      Dim fltVwTables As New List(Of TypedValue)
                      fltVwTables.Add(New TypedValue(CInt(DxfCode.Start), "AECC_FEATURE_LINE"))
                      Dim selFilVwTables As New SelectionFilter(fltVwTables.ToArray)
                      Dim pSelResVwTables As PromptSelectionResult = ActEdt.GetSelection(selFilVwTables)

                      If pSelResVwTables.Status = PromptStatus.OK Then

                        Dim pDistOpts As New PromptDistanceOptions(vbCrLf + "DS> Distance Interval:")
                        pDistOpts.AllowZero = False
                        pDistOpts.AllowNegative = False
                        pDistOpts.DefaultValue = CDbl(GenRegistry.RegGetValue("C3DTools", strKey1, "DisInt", 10.0))
                        Dim pDistRes As PromptDoubleResult = ActEdt.GetDistance(pDistOpts)

                        If pDistRes.Status = PromptStatus.OK Then

                          GenRegistry.RegPutValue("C3DTools", strKey1, "DisInt", pDistRes.Value)

                          Using tr As Transaction = ActDbs.TransactionManager.StartTransaction

                            For Each oID As ObjectId In pSelResVwTables.Value.GetObjectIds

                              Dim objFtLin As FeatureLine = oID.GetObject(OpenMode.ForWrite)
                              Dim ptVerts As List(Of Vertex3d) = GenFigures.GetData(objFtLin)
                              Dim ptMds As List(Of Point3d) = MidPoints(objFtLin)
                              ' SupExtEntity.Points returns the candidate points at the entered
                              ' spacing along the line; each is snapped back onto the line before
                              ' insertion.
                              Dim ptLst As List(Of Point3d) = SupExtEntity.Points(objFtLin, pDistRes.Value)

                              For Each pnt In ptLst

                                Dim dDist As Double = objFtLin.GetDistAtPoint(pnt)
                                Dim pntLoc As Point3d = objFtLin.GetClosestPointTo(pnt, False)

                                ' Insertion failures are reported per point and do not stop the
                                ' remaining points or lines.
                                Try

                                  objFtLin.InsertElevationPoint(pntLoc)

                                Catch ex As Exception

                                  EchoString(ActEdt,
                                       "DS> Unable to add point at" +
                                       " (" +
                                       ToStringXYZ(pntLoc,
                                       "0.00") +
                                       ")", True)

                                End Try

                              Next

                            Next

                            tr.Commit()

                          End Using

                        End If

                      End If

                    ' Offset copies the elevation point positions of a source line onto target
                    ' lines that run at a given offset from it.
                    Case "Offset"

                      ' Tolerance used both for matching the offset distance and for the minimum
                      ' spacing between inserted points.
                      Dim pntTol As Double = 0.1

                      Dim pEntPrg As New PromptEntityOptions(vbCrLf + "DS> Source FeatureLine:")
                      pEntPrg.SetRejectMessage(vbLf + "DS> Selection Error !")
                      pEntPrg.AddAllowedClass(GetType(FeatureLine), True)
                      Dim pEntRes As PromptEntityResult = ActEdt.GetEntity(pEntPrg)

                      If pEntRes.Status = PromptStatus.OK Then

                        Dim pDouOpts As New PromptDoubleOptions(vbCrLf + "DS> Offset Distance:")
                        ' The offset distance has no zero or negative restriction here, unlike the
                        ' distance interval prompts.
                        pDouOpts.DefaultValue = CDbl(GenRegistry.RegGetValue("C3DTools", strKey1, "OfsDis", 10.0))
                        Dim pDouRes As PromptDoubleResult = ActEdt.GetDouble(pDouOpts)

                        If pDouRes.Status = PromptStatus.OK Then

                          ActEdt.WriteMessage(vbLf + "DS> Target Featurelines ...")

                          Dim fltFtLines As New List(Of TypedValue)
                          fltFtLines.Add(New TypedValue(CInt(DxfCode.Start), "AECC_FEATURE_LINE"))
                          Dim selFilFtLines As New SelectionFilter(fltFtLines.ToArray)
                          Dim pSelResFtLines As PromptSelectionResult = ActEdt.GetSelection(selFilFtLines)

                          If pSelResFtLines.Status = PromptStatus.OK Then

                            ' The offset is stored only after the target selection succeeds, so
                            ' cancelling at that prompt keeps the previous default.
                            GenRegistry.RegPutValue("C3DTools", strKey1, "OfsDis", pDouRes.Value)

                            Using tr As Transaction = ActDbs.TransactionManager.StartTransaction

                              Dim sFtLine As FeatureLine = pEntRes.ObjectId.GetObject(OpenMode.ForRead)

                              Dim PL_PntCol As Point3dCollection = sFtLine.GetPoints(FeatureLinePointType.PIPoint)
                              ' Only the source's elevation points drive the copy; its PI points
                              ' are not used for matching.
                              Dim EL_PntCol As Point3dCollection = sFtLine.GetPoints(FeatureLinePointType.ElevationPoint)

                              ' EA_Pnts starts as the source's elevation points and grows with
                              ' every inserted point, so spacing is checked against both existing
                              ' and newly added points.
                              Dim EA_Pnts As List(Of Point3d) = ToList3D(EL_PntCol)

                              For Each oID In pSelResFtLines.Value.GetObjectIds

                                Dim tFtLine As FeatureLine = oID.GetObject(OpenMode.ForWrite)

                                For Each pnt As Point3d In EL_PntCol

                                  Dim pntEA As Point3d = pnt
                                  ' For each source elevation point, the nearest point on the
                                  ' target line is the candidate position.
                                  Dim pntID As Point3d = tFtLine.GetClosestPointTo(pntEA, False)

                                  Dim dblDS As Double = Distance(pntID, pntEA, False)

                                  ' The candidate is kept only if its distance to the source point
                                  ' is within 0.1 of the offset. Example: offset 10 accepts
                                  ' distances from 9.9 to 10.1, so 10.05 passes and 10.2 does not.
                                  If FuzzEqual(dblDS, pDouRes.Value, pntTol) Then

                                    Dim pntCL As Point3d = ClosestTo(EA_Pnts, pntID, 0.0)
                                    Dim dblCS As Double = Distance(pntCL, pntID, False)

                                    ' A candidate within 0.1 of any point already in EA_Pnts is
                                    ' skipped, which prevents stacking points when two source
                                    ' points map to the same target spot.
                                    If dblCS > pntTol Then
                                      tFtLine.InsertElevationPoint(pntID)
                                      EA_Pnts.Add(pntID)
                                    End If

                                  End If

                                Next

                              Next

                              tr.Commit()

                            End Using

                          End If

                        End If

                      End If

                    ' Surface places elevation points along each selected line at a fixed
                    ' interval, taking each point's elevation from a chosen TIN or grid surface.
                    Case "Surface"

                      ActEdt.WriteMessage(vbLf + "DS> Select Featurelines ...")

                      Dim fltVwTables As New List(Of TypedValue)
                      fltVwTables.Add(New TypedValue(CInt(DxfCode.Start), "AECC_FEATURE_LINE"))
                      Dim selFilVwTables As New SelectionFilter(fltVwTables.ToArray)
                      Dim pSelResVwTables As PromptSelectionResult = ActEdt.GetSelection(selFilVwTables)

                      If pSelResVwTables.Status = PromptStatus.OK Then

                        Dim pDistOpts As New PromptDistanceOptions(vbCrLf + "DS> Distance Interval:")
                        pDistOpts.AllowZero = False
                        pDistOpts.AllowNegative = False
                        pDistOpts.DefaultValue = CDbl(GenRegistry.RegGetValue("C3DTools", strKey1, "DisInt", 10.0))
                        Dim pDistRes As PromptDoubleResult = ActEdt.GetDistance(pDistOpts)

                        If pDistRes.Status = PromptStatus.OK Then

                          Dim pEntPrg As New PromptEntityOptions(vbLf + "DS> Select Surface: ")
                          pEntPrg.SetRejectMessage(vbLf + "DS> Selection Error !")
                          pEntPrg.AddAllowedClass(GetType(TinSurface), True)
                          pEntPrg.AddAllowedClass(GetType(GridSurface), True)
                          Dim pEntRes As PromptEntityResult = ActEdt.GetEntity(pEntPrg)

                          If pEntRes.Status = PromptStatus.OK Then

                            ' The interval is saved only once the surface is picked, so cancelling
                            ' the surface prompt keeps the old default.
                            GenRegistry.RegPutValue("C3DTools", strKey1, "DisInt", pDistRes.Value)

                            Using tr As Transaction = ActDbs.TransactionManager.StartTransaction

                              Dim surf As Autodesk.Civil.DatabaseServices.Surface = pEntRes.ObjectId.GetObject(OpenMode.ForRead)

                              For Each oID As ObjectId In pSelResVwTables.Value.GetObjectIds

                                Dim objFtLin As FeatureLine = oID.GetObject(OpenMode.ForWrite)

                                ' The base curve is flattened so stations are measured as plan
                                ' distance, and the temporary curve is disposed after use.
                                Using crbase As Curve = SupExtCurve.Flattened(objFtLin.BaseCurve)

                                  ' Stations start at one interval and stop at or before the 2D
                                  ' length, so the line's start is not sampled. Example: length 45
                                  ' and interval 10 give stations 10, 20, 30 and 40.
                                  For dblDist As Double = pDistRes.Value To SupExtCurve.Length2D(crbase) Step pDistRes.Value

                                    Dim pntBase As Point3d = crbase.GetPointAtDist(dblDist)

                                    ' The surface is sampled at the station's plan position on the
                                    ' flattened line, and that point is inserted at the surface's
                                    ' elevation.
                                    Dim pntCLP As New Point3d(pntBase.X,
                                                              pntBase.Y,
                                                              surf.FindElevationAtXY(pntBase.X,
                                                                                     pntBase.Y))

                                    ' A point the line rejects is reported and skipped, so the
                                    ' remaining stations are still processed.
                                    Try

                                      objFtLin.InsertElevationPoint(pntCLP)

                                    Catch ex As Exception

                                      EchoString(ActEdt,
                                           "DS> Unable to add point at" +
                                           " (" +
                                           ToStringXYZ(pntCLP,
                                           "0.00") +
                                           ")", True)

                                    End Try

                                  Next

                                End Using

                              Next

                              tr.Commit()

                            End Using

                          End If
                        End If
                      End If

                  End Select

                End If

              ' Compare labels every feature line point whose elevation differs from the surface
              ' below it, without changing the lines.
              Case "Compare"

                ActEdt.WriteMessage(vbLf + "DS> Select Featurelines ...")

                Dim fltVwTables As New List(Of TypedValue)
                fltVwTables.Add(New TypedValue(CInt(DxfCode.Start), "AECC_FEATURE_LINE"))
                Dim selFilVwTables As New SelectionFilter(fltVwTables.ToArray)
                Dim pSelResVwTables As PromptSelectionResult = ActEdt.GetSelection(selFilVwTables)

                If pSelResVwTables.Status = PromptStatus.OK Then

                  Dim pEntPrg As New PromptEntityOptions(vbLf + "DS> Select Surface: ")
                  pEntPrg.SetRejectMessage(vbLf + "DS> Selection Error !")
                  pEntPrg.AddAllowedClass(GetType(TinSurface), True)
                  pEntPrg.AddAllowedClass(GetType(GridSurface), True)
                  Dim pEntRes As PromptEntityResult = ActEdt.GetEntity(pEntPrg)

                  If pEntRes.Status = PromptStatus.OK Then

                    ' Earlier temporary graphics are cleared so only this run's labels remain
                    ' visible.
                    DrawClear(ActEdt)

                    ' The current text size scales both the labels and their offset from each
                    ' point.
                    Dim dblTxtS As Double = TextSize(ActEdt)

                    Using tr As Transaction = ActDbs.TransactionManager.StartTransaction

                      Dim strSur As Autodesk.Civil.DatabaseServices.Surface = pEntRes.ObjectId.GetObject(OpenMode.ForRead)

                      For Each oID As ObjectId In pSelResVwTables.Value.GetObjectIds

                        Dim objFtLin As FeatureLine = oID.GetObject(OpenMode.ForWrite)
                        Dim ptCol As Point3dCollection = objFtLin.GetPoints(FeatureLinePointType.AllPoints)

                        For Each pnt As Point3d In ptCol

                          Dim pntID As Point3d = pnt
                          ' The surface is sampled directly below each point, vertices and
                          ' elevation points alike, since AllPoints is requested.
                          Dim dblEL As Double = strSur.FindElevationAtXY(pntID.X,
                                                                         pntID.Y)
                          ' Points within 0.00000001 of the surface are treated as matching and
                          ' get no label.
                          If FuzzEqual(dblEL, pntID.Z, 0.00000001) = False Then

                            ' Colour index 3 (green) marks a surface above the line and 1 (red) a
                            ' surface below it.
                            Dim clrId As Integer = IIf(dblEL > pntID.Z, 3, 1)

                            ' The label is the surface elevation minus the point elevation to
                            ' three decimals, drawn North by three and East by one and a half text
                            ' sizes. Example: surface 101.25 over a point at 100.00 shows "1.250"
                            ' in green.
                            DrawText(ActEdt, East(North(pntID, dblTxtS * 3), dblTxtS * 1.5), GenDouble.Subtract(dblEL, pntID.Z).ToString("0.000"), dblTxtS, 45, clrId)

                          End If

                        Next

                      Next

                      tr.Commit()

                    End Using

                  End If

                End If

              ' Remove deletes every elevation point from each selected line, leaving its PI
              ' vertices in place.
              Case "Remove"

                ActEdt.WriteMessage(vbLf + "DS> Select Featurelines ...")

                Dim fltVwTables As New List(Of TypedValue)
                fltVwTables.Add(New TypedValue(CInt(DxfCode.Start), "AECC_FEATURE_LINE"))
                Dim selFilVwTables As New SelectionFilter(fltVwTables.ToArray)
                Dim pSelResVwTables As PromptSelectionResult = ActEdt.GetSelection(selFilVwTables)

                If pSelResVwTables.Status = PromptStatus.OK Then

                  Using tr As Transaction = ActDbs.TransactionManager.StartTransaction

                    For Each oID As ObjectId In pSelResVwTables.Value.GetObjectIds

                      Dim objFtLin As FeatureLine = oID.GetObject(OpenMode.ForWrite)

                      ' Lines without elevation points are skipped before any point list is
                      ' requested.
                      If objFtLin.ElevationPointsCount > 0 Then

                        ' The elevation points are gathered into a collection first and then
                        ' deleted one at a time by position.
                        Dim ptCol As Point3dCollection = objFtLin.GetPoints(FeatureLinePointType.ElevationPoint)

                        For Each pnt As Point3d In ptCol

                          objFtLin.DeleteElevationPoint(pnt)

                        Next

                      End If

                    Next

                    tr.Commit()

                  End Using

                End If

            End Select
          End If

        ' eXport writes the selected feature lines to a .fef text file in exactly the record
        ' layout that Import reads.
        Case "eXport"

          Using pSFD As New SaveFileDialog

            pSFD.Filter = "FeatureLine Export Files (*.fef)|*.fef"
            pSFD.Title = "Designate Export File"

            ' While a debugger is attached, the overwrite confirmation is turned off so the same
            ' test file can be rewritten repeatedly.
            If Debugger.IsAttached = True Then

              pSFD.OverwritePrompt = False

            End If

            If pSFD.ShowDialog = DialogResult.OK Then

              ActEdt.WriteMessage(vbLf + "DS> Select Featurelines ...")

              Dim fltVwTables As New List(Of TypedValue)
              fltVwTables.Add(New TypedValue(CInt(DxfCode.Start), "AECC_FEATURE_LINE"))
              Dim selFilVwTables As New SelectionFilter(fltVwTables.ToArray)
              Dim pSelResVwTables As PromptSelectionResult = ActEdt.GetSelection(selFilVwTables)

              If pSelResVwTables.Status = PromptStatus.OK Then

                ' The file is opened for overwrite, not append, so each export replaces the whole
                ' file.
                Using sw As New StreamWriter(pSFD.FileName, False, Encoding.Default)

                  ' Header line that Import reads past before parsing records.
                  sw.WriteLine("1.0")

                  Using tr As Transaction = ActDbs.TransactionManager.StartTransaction

                    For Each oID As ObjectId In pSelResVwTables.Value.GetObjectIds

                      ' Lines are opened for read only, since exporting changes nothing in the
                      ' drawing.
                      Dim objFtLin As FeatureLine = oID.GetObject(OpenMode.ForRead)

                      Dim PL_Pnts As List(Of Point3d) = ToList3D(objFtLin.GetPoints(Autodesk.Civil.FeatureLinePointType.PIPoint))
                      Dim EA_Pnts As List(Of Point3d) = ToList3D(objFtLin.GetPoints(Autodesk.Civil.FeatureLinePointType.ElevationPoint))

                      ' Duplicate PI and elevation points are purged before the counts are
                      ' written, so each count matches the point lines that follow it.
                      SupExtPoint3d.PurgeDups(PL_Pnts, True)
                      SupExtPoint3d.PurgeDups(EA_Pnts, True)

                      sw.WriteLine(objFtLin.Name)
                      sw.WriteLine(CivFeature.SiteName(objFtLin))
                      sw.WriteLine(objFtLin.StyleName)
                      sw.WriteLine(objFtLin.Description)
                      sw.WriteLine(objFtLin.Layer)
                      ' The colour is written as its RGB components in "R,G,B" form, which
                      ' String2Color reads back on import.
                      sw.WriteLine(String.Format("{0},{1},{2}",
                                             TrueColor(objFtLin).R,
                                             TrueColor(objFtLin).G,
                                             TrueColor(objFtLin).B))

                      ' Written as "True" or "False", which Import converts back to a Boolean.
                      sw.WriteLine(objFtLin.Closed.ToString)

                      sw.WriteLine(PL_Pnts.Count)

                      For i1 = 0 To PL_Pnts.Count - 1

                        Dim nthPnt As Point3d = PL_Pnts.Item(i1)
                        ' Each vertex line carries the bulge at the same index, so Import can
                        ' rebuild arc segments along with the points.
                        Dim nthBlg As Double = objFtLin.GetBulge(i1)

                        ' Coordinates use the invariant culture so a decimal comma in the user's
                        ' locale does not collide with the field separator.
                        sw.WriteLine(String.Format(Globalization.CultureInfo.InvariantCulture, "{0},{1},{2},{3}",
                                                   nthPnt.X,
                                                   nthPnt.Y,
                                                   nthPnt.Z,
                                                   nthBlg))

                      Next

                      ' The elevation point block follows the vertices, headed by its own count
                      ' just as Import expects.
                      sw.WriteLine(EA_Pnts.Count)

                      For Each ptCur As Point3d In EA_Pnts

                        sw.WriteLine(String.Format(Globalization.CultureInfo.InvariantCulture, "{0},{1},{2}",
                                                   ptCur.X,
                                                   ptCur.Y,
                                                   ptCur.Z))

                      Next

                    Next

                    ' The transaction only reads data; committing ends it normally once every
                    ' selected line has been written.
                    tr.Commit()

                  End Using

                  sw.Close()

                End Using

              End If
            End If
          End Using

      End Select

    End If
  End Sub

End Module
