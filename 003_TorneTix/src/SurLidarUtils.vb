Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.TransactionManager
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports DotNetSupp
Imports System.Drawing
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports LASzip.Net
Imports ClipperLib


''' <summary>
''' Commands that read LAS/LAZ files point by point and write new .laz files or drawing entities.
''' Source files are never changed in place.
''' </summary>
Public Module SurLidarUtils


    ''' <summary>
    ''' Builds pad outlines from class 2 points: each triangle becomes a polygon, touching triangles
    ''' are merged, and outlines smaller than the minimum area are dropped.
    ''' </summary>
    Public Sub BuildingPads()

        SetCommandHelp(ActEdt, "")

        ' The key names the stored-settings section for this command, so its minimum length and
        ' minimum area are remembered apart from the values other commands keep under their own
        ' keys.
        Dim csRegKey As String = "SurLidPad"


        ' The dialog allows one file only. The Using block disposes it when the command ends,
        ' whichever branch is taken.
        Using dlgFile As New OpenFileDialog

            dlgFile.Filter = "All Supported Formats|*.las;*.laz|Lidar Format File (*.las)|*.las|Lidar Compressed File (*.laz)|*.laz"
            dlgFile.Title = "Select Lidar File"
            dlgFile.Multiselect = False
            ' Any result other than OK ends the command at once: no prompt is shown, no file is
            ' read and nothing is drawn.
            If dlgFile.ShowDialog = DialogResult.OK Then

                Dim csSource As String = dlgFile.FileName

                Dim prnLengths As New PromptDoubleOptions(vbCrLf & "DS> Minimum Length:")
                ' The offered default is the value saved by the last successful run, read with 5.0
                ' passed to RegGetValue as the fallback.
                prnLengths.DefaultValue = GenRegistry.RegGetValue("C3DTools", csRegKey, "MinLen", 5.0#)
                Dim prsLengths As PromptDoubleResult = ActEdt().GetDouble(prnLengths)
                If prsLengths.Status = PromptStatus.OK Then

                    Dim prnAreas As New PromptDoubleOptions(vbCrLf & "DS> Minimum Area:")
                    ' The area default works the same way as the length, with 100.0 as the
                    ' fallback. Area is in square drawing units, because it is later compared with
                    ' Polyline.Area.
                    prnAreas.DefaultValue = GenRegistry.RegGetValue("C3DTools", csRegKey, "MinAre", 100.0#)
                    Dim prsAreas As PromptDoubleResult = ActEdt().GetDouble(prnAreas)
                    If prsAreas.Status = PromptStatus.OK Then

                        ' Both values are written back only after both prompts succeed, so a
                        ' cancel at the area prompt leaves the stored length unchanged as well.
                        GenRegistry.RegPutValue("C3DTools", csRegKey, "MinLen", prsLengths.Value)
                        GenRegistry.RegPutValue("C3DTools", csRegKey, "MinAre", prsAreas.Value)

                        ' Every class 2 point of the file is held in this list at once before
                        ' triangulation begins, so memory use grows with the number of ground
                        ' points in the file.
                        Dim ptsList As New List(Of Point3d)

                        ' The start time is taken here before reading and taken again before the
                        ' polygon stage, so each echoed time covers only its own stage.
                        Dim timStart As DateTime = Now()

                        ' The same text is echoed again after the read with the elapsed seconds
                        ' appended, so the two calls bracket the read. DoEvents lets the command
                        ' line repaint before the long loop starts.
                        EchoString(ActEdt, "DS> Reading Lidar File ... ", False)
                        GenSystem.DoEvents()

                        Using lazLidar As New LidarReader

                            ' -----------------------
                            ' Parse Lidar Files
                            ' -----------------------

                            If lazLidar.Open(csSource) Then

                                ' The count is read once from the open reader, and the loop below
                                ' calls GetPoint exactly that many times.
                                Dim numPnts As UInt32 = lazLidar.PointCount

                                For ptNdx As UInt32 = 0 To numPnts - 1
                                    ' Each GetPoint call moves the reader to the next record.
                                    ' Classification and the three coordinates read after it
                                    ' describe that record.
                                    lazLidar.GetPoint()
                                    ' Only class 2 points are kept. Any other class plays no part
                                    ' in the pad outlines.
                                    If lazLidar.Classification = 2 Then
                                        ' Easting, Northing and Elevation map to X, Y and Z, so
                                        ' the surface model works in the file's own coordinates
                                        ' with no reprojection.
                                        ptsList.Add(New Point3d(lazLidar.Easting, lazLidar.Northing, lazLidar.Elevation))
                                    End If
                                Next


                            End If
                            ' Close sits after the If, so it runs whether or not Open succeeded. A
                            ' file that fails to open leaves the point list empty.
                            lazLidar.Close()

                        End Using

                        EchoString(ActEdt, "DS> Reading Lidar File ... " & Now.Subtract(timStart).TotalSeconds.ToString("0.0000 Seconds"), True)
                        GenSystem.DoEvents()

                        ' All pad polylines are added inside this transaction. They stay in the
                        ' drawing only because the transaction is committed at the end of the
                        ' block.
                        Using doc1 As Transaction = ActDbs.TransactionManager.StartTransaction()

                            ' Model space is opened for write once, and every polyline that passes
                            ' the area test is appended to it.
                            Dim mySpace As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)


                            ' --------------------------------------
                            ' Draw the TIN triangles
                            ' --------------------------------------

                            Dim triList1 As New List(Of Triangle)

                            ' This is the SurfaceModel surface held in memory, not the Civil 3D
                            ' surface object that ClassGround creates. Nothing from it enters the
                            ' drawing.
                            Dim tinIt As New SurfaceModel.TinSurface
                            ' SetPoints and then Build must both run before Triangles, which reads
                            ' the triangles the build produced.
                            tinIt.SetPoints(ptsList)
                            tinIt.Build(True)
                            ' The minimum length from the first prompt is passed straight to
                            ' Triangles. The list it returns is the only input to the union below.
                            triList1 = tinIt.Triangles(prsLengths.Value)
                            ' The reference is dropped once the triangle list has been taken,
                            ' because only the list is needed from here on.
                            tinIt = Nothing

                            timStart = Now()

                            EchoString(ActEdt, "DS> Polygon Analysis/Drawing ... ", False)
                            GenSystem.DoEvents()

                            ' The same factor scales coordinates up for Clipper and back down when
                            ' the polylines are drawn. Changing one use without the other would
                            ' move or resize every pad.
                            Dim dblScaleFact As Double = 10000.0

                            ' One Clipper instance receives every triangle and performs a single
                            ' union over all of them.
                            Dim clsClip As New Clipper(0)

                            ' Each triangle becomes a three-vertex closed subject path. No clip
                            ' paths are added, so the union acts on the subjects alone.
                            For Each trnElem In triList1

                                Dim nplPnts As New List(Of IntPoint)
                                ' Clipper works on integer coordinates, so each vertex is scaled
                                ' by 10000 and rounded to Int64. For example, X 512345.67891
                                ' becomes 5123456789, which reads back as 512345.6789. Pad
                                ' outlines are therefore snapped to 0.0001 drawing units.
                                nplPnts.Add(New IntPoint(CType(trnElem.PointA.X * dblScaleFact, Int64), CType(trnElem.PointA.Y * dblScaleFact, Int64)))
                                ' The B and C vertices are scaled and rounded the same way as A,
                                ' so all three corners share one integer grid.
                                nplPnts.Add(New IntPoint(CType(trnElem.PointB.X * dblScaleFact, Int64), CType(trnElem.PointB.Y * dblScaleFact, Int64)))
                                nplPnts.Add(New IntPoint(CType(trnElem.PointC.X * dblScaleFact, Int64), CType(trnElem.PointC.Y * dblScaleFact, Int64)))
                                clsClip.AddPath(nplPnts, PolyType.ptSubject, True)

                            Next

                            ' The union output lands here as lists of integer points, one list per
                            ' outline or hole.
                            Dim plySaves As New List(Of List(Of IntPoint))

                            ' The union merges triangles that touch into one outline per connected
                            ' group. Every path it returns, outer boundary or hole, becomes its
                            ' own closed polyline and is checked against the minimum area on its
                            ' own.
                            If clsClip.Execute(ClipType.ctUnion, plySaves, PolyFillType.pftEvenOdd) Then

                                ' When there are no output paths nothing is drawn, but the
                                ' transaction is still committed.
                                If plySaves.Count > 0 Then

                                    For Each plySolo In plySaves

                                        ' The polyline is built in memory first. It joins the
                                        ' database only if it passes the area test below.
                                        Dim objPoly As New Polyline

                                        For ptNdx As Integer = 0 To plySolo.Count - 1
                                            ' Each integer vertex is divided by the same factor
                                            ' used going in. Bulge and both widths are zero, so
                                            ' segments are straight with no width, and the outline
                                            ' lies at elevation 0 whatever the heights of the
                                            ' ground points.
                                            objPoly.AddVertexAt(ptNdx, New Point2d(plySolo(ptNdx).X / dblScaleFact, plySolo(ptNdx).Y / dblScaleFact), 0, 0, 0)
                                        Next
                                        ' Closing the polyline adds the segment from the last
                                        ' vertex back to the first, so Area measures the whole
                                        ' enclosed region.
                                        objPoly.Closed = True

                                        ' Polylines below the minimum area were never added to the
                                        ' database, so they must be disposed here; nothing else
                                        ' owns them.
                                        If objPoly.Area >= prsAreas.Value Then

                                            ' SetDatabaseDefaults gives the pad the drawing's
                                            ' current layer, color and other entity defaults.
                                            objPoly.SetDatabaseDefaults()
                                            ' AppendEntity comes before AddNewlyCreatedDBObject,
                                            ' so the transaction takes ownership of an object that
                                            ' is already in model space.
                                            mySpace.AppendEntity(objPoly)
                                            doc1.AddNewlyCreatedDBObject(objPoly, True)

                                        Else

                                            objPoly.Dispose()

                                        End If

                                    Next

                                End If

                            End If

                            ' The clipper reference is released once all of its output has been
                            ' turned into polylines.
                            clsClip = Nothing

                            ' Echoes the polygon stage time, measured from the second start time.
                            EchoString(ActEdt, "DS> Polygon Analysis/Drawing ... " & Now.Subtract(timStart).TotalSeconds.ToString("0.0000 Seconds"), True)
                            GenSystem.DoEvents()


                            ' Save ad close the transaction
                            doc1.Commit()

                        End Using
                    End If

                End If

            End If

        End Using


    End Sub


    ''' <summary>
    ''' Writes a " (Grounded)" copy of each file holding only points near a temporary reference
    ''' surface built from web elevations. Points inside selected building outlines are left out.
    ''' </summary>
    Public Sub ClassGround()

        SetCommandHelp(ActEdt, "")

        ' Holds the last whole percentage shown. The bar is bumped only when the percentage
        ' changes, so a file of millions of points causes about a hundred bumps.
        Dim prvCol As Integer

        ' The elevation tolerance for this command is stored under this key, apart from the other
        ' commands' settings.
        Dim csRegKey As String = "SurLidGnd"

        ' Several files may be picked. Each one is processed in turn and gets its own grounded
        ' output next to it.
        Dim dlgFile As New OpenFileDialog
        dlgFile.Filter = "All Supported Formats|*.las;*.laz|Lidar Format File (*.las)|*.las|Lidar Compressed File (*.laz)|*.laz"
        dlgFile.Title = "Select Lidar Files"
        dlgFile.Multiselect = True

        If dlgFile.ShowDialog = DialogResult.OK Then

            ' Each entry is the vertex list of one selected outline. The list is filled once and
            ' reused for every file.
            Dim lstBuilds As New List(Of List(Of Point3d))

            ' -------------------------------------------------
            ' Get "Buildings" Selection
            ' -------------------------------------------------

            Dim lstFlTVs As New List(Of TypedValue)
            ' Only lightweight polylines can be picked as building outlines. Pressing Enter gives
            ' a status other than OK and leaves the list empty.
            lstFlTVs.Add(New TypedValue(DxfCode.Start, "LwPolyline"))
            ' The selection filter built from the list restricts picks to the entity type named
            ' above.
            Dim objFlt As New SelectionFilter(lstFlTVs.ToArray)

            ' The prompt text is echoed as its own line before the selection starts.
            EchoString(ActEdt, "DS> Class 0 (Buildings) Closed Figures <Enter for None>...", True)

            ' Buildings are selected once, before the tolerance prompt and the file loop, so the
            ' same outlines apply to every file.
            Dim prsBuilds As PromptSelectionResult = ActEdt.GetSelection(objFlt)
            If prsBuilds.Status = PromptStatus.OK Then

                ' The outlines are only read. Their vertices are copied into plain point lists so
                ' they stay usable after this transaction ends.
                Using tLctn As Transaction = ActDbs.TransactionManager.StartTransaction

                    For Each objID As ObjectId In prsBuilds.Value.GetObjectIds

                        ' The filter admits only lightweight polylines, so every selected id opens
                        ' as a Polyline.
                        Dim objPoly As Polyline = CType(objID.GetObject(OpenMode.ForRead), Polyline)
                        ' SupExtCurve.Points supplies the outline vertices that are later tested
                        ' with SupExtPoint3d.Encloses for each lidar point.
                        Dim lstPnts As List(Of Point3d) = SupExtCurve.Points(objPoly)
                        lstBuilds.Add(lstPnts)

                    Next

                    tLctn.Commit()

                End Using

            End If


            ' The tolerance is asked even when no buildings were selected.
            Dim prnElvTol As New PromptDoubleOptions(vbCrLf & "DS> Elevation Tolerance:")
            ' The tolerance is in drawing units of height above the reference surface. The last
            ' value entered is stored and offered next time.
            prnElvTol.DefaultValue = GenRegistry.RegGetValue("C3DTools", csRegKey, "ElvTol", 1.0#)
            Dim prsElvTol As PromptDoubleResult = ActEdt().GetDouble(prnElvTol)
            If prsElvTol.Status = PromptStatus.OK Then

                ' The tolerance is stored only after an OK, so a cancelled prompt leaves the saved
                ' value as it was.
                GenRegistry.RegPutValue("C3DTools", csRegKey, "ElvTol", prsElvTol.Value)

                For Each strFile As String In dlgFile.FileNames


                    ' This start time covers the whole file, from the web request to the written
                    ' output.
                    Dim timStart As DateTime = Now()

                    EchoString(ActEdt, "DS> Processing [" & Path.GetFileNameWithoutExtension(strFile) & "] ... ", False)
                    GenSystem.DoEvents()

                    ' FileNameAppended adds " (Grounded)" to the source name and gives the target
                    ' a .laz extension.
                    Dim strTarget As String = GenSystem.FileNameAppended(strFile, " (Grounded)", ".laz")


                    ' The old output is deleted before anything else. If a later step fails or too
                    ' few reference points come back, no out-of-date grounded file is left behind.
                    ' Deleting a path that does not exist is not an error.
                    File.Delete(strTarget)


                    ' A new reader is opened for each file and disposed at the end of the block.
                    Using lazLidar As New LidarReader

                        Dim extTar As Extents3d
                        Dim prmCent As New Point

                        ' When the file fails to open, it is skipped after its old output has
                        ' already been deleted, and Close still runs below.
                        If lazLidar.Open(strFile) Then

                            ' ----------------------------------------------------
                            ' Identify Tile Center and Search Extents
                            ' ----------------------------------------------------

                            extTar = lazLidar.Extents
                            ' The search extents are grown by 20 divided by the unit factor from
                            ' UnitScale. This lets the web-elevation grid reach past the tile
                            ' edge, so points near the border still have reference surface under
                            ' them.
                            extTar = SupExtExtents3d.ExpandBy(extTar, 20.0# / SupExtUnits.UnitScale(2, -1))

                            ' ----------------------------------------------------
                            ' Build Points to Construct a Reference Surface
                            ' ----------------------------------------------------

                            Dim timStart1 As DateTime = Now()

                            EchoString(ActEdt, "DS> Obtaining Web Elevations ... ", False)
                            GenSystem.DoEvents()

                            ' The web-elevation helper is created for each file and released once
                            ' its grid has been read.
                            Dim dtmWebEl As New ComWebElev(ComWebElev.WebProvider.None)

                            ' The drawing's coordinate system code is used twice: to turn the
                            ' expanded extents into latitude and longitude, and to bring the
                            ' returned grid back into drawing coordinates.
                            Dim strCgeo As String = Project.DwgCodeGet


                            ' -----------------------------------------
                            ' Get the Lidar Extents in Lat-Lon
                            ' -----------------------------------------

                            Dim extLatLon As Extents3d = Project.TransformExtents(strCgeo, "LL84", extTar)


                            ' -----------------------------------------
                            ' Get the Grid of Web Elevations in Lat-Lon
                            ' -----------------------------------------

                            Dim pntsLatLon As List(Of Point3d) = dtmWebEl.TilePoints(extLatLon, 15)

                            ' -----------------------------------------
                            ' Convert the Lat-Lon Grid to Current System
                            ' -----------------------------------------

                            Dim pntsCgeo As List(Of Point3d) = Project.FromLatLon(pntsLatLon, 2)


                            ' Echoes the time spent obtaining and converting the web elevations.
                            EchoString(ActEdt, "DS> Obtaining Web Elevations ... " & Now.Subtract(timStart1).TotalSeconds.ToString("0.0000 Seconds"), True)
                            GenSystem.DoEvents()


                            ' The count is shown before the check below, so a file that is later
                            ' skipped for too few points still reports how many came back.
                            EchoString(ActEdt, "DS> Total of (" & pntsCgeo.Count & ") Reference Surface Points Obtained.", True)


                            ' The helper is released once its grid has been turned into
                            ' drawing-system points.
                            dtmWebEl = Nothing



                            ' At least four reference points are required to build the temporary
                            ' surface. With fewer, the file is skipped, but its earlier output has
                            ' already been deleted.
                            If pntsCgeo.Count > 3 Then

                                ' A time-based key gives the temporary surface a name that will
                                ' not match an existing surface in the drawing.
                                Dim csTinKey As String = DateTimeKey(Nothing)

                                ' The temporary surface is created inside this transaction, which
                                ' is aborted at the end, so nothing made here stays in the
                                ' drawing.
                                Using tsLocl As Transaction = ActDbs.TransactionManager.StartTransaction()


                                    ' ------------------------------
                                    ' Create Temp Reference Surface
                                    ' ------------------------------

                                    If Not CivilApplication.ActiveDocument.Styles.SurfaceStyles.Contains("Border Only") Then
                                        ' A style named "Border Only" is added when it is missing,
                                        ' so the lookup and create calls below always find a style
                                        ' by that name.
                                        CivilApplication.ActiveDocument.Styles.SurfaceStyles.Add("Border Only")
                                    End If

                                    ' The style is looked up by name to get the ObjectId that
                                    ' TinSurface.Create needs.
                                    Dim tsDef As ObjectId = CivilApplication.ActiveDocument.Styles.SurfaceStyles("Border Only")

                                    ' The surface is created under the time-based key and with the
                                    ' border-only style.
                                    Dim tsID As ObjectId = Autodesk.Civil.DatabaseServices.TinSurface.Create(csTinKey, tsDef)

                                    ' The surface is opened for write because vertices are added
                                    ' to it and it is rebuilt next.
                                    Dim tsTin As Autodesk.Civil.DatabaseServices.TinSurface = CType(tsID.GetObject(OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.TinSurface)

                                    ' The drawing-system reference points become the surface
                                    ' vertices.
                                    tsTin.AddVertices(SupExtPntCollection.ToCollection(pntsCgeo))

                                    ' Rebuild must run after the vertices are added and before any
                                    ' ElevationAt call, so elevations come from the triangulated
                                    ' reference points.
                                    tsTin.Rebuild()

                                    ' -------------------------------
                                    ' Iterate thru Lidar File Points
                                    ' -------------------------------

                                    Dim intDrawCnt As UInt32 = 0

                                    ' Both values are reused for every point. dblDist holds height
                                    ' above the reference surface, and dblElv holds the surface
                                    ' elevation under the point.
                                    Dim dblDist As Double = 0.0#
                                    Dim dblElv As Double = 0.0#

                                    ' Times only the comparison loop of this file.
                                    Dim timStart2 As DateTime = Now()

                                    ' Holds one height difference per kept point. It is used for
                                    ' the statistics after the loop.
                                    Dim lstElvs As New List(Of Double)


                                    ' -----------------------------------------
                                    ' Iterate the LAS file recording points
                                    ' -----------------------------------------


                                    Dim lidAll As UInt32 = lazLidar.PointCount


                                    ' Bracketed by the echo after the loop, which adds the elapsed
                                    ' time.
                                    EchoString(ActEdt, "DS> Comparing Lidar Elevations ... ", False)
                                    GenSystem.DoEvents()

                                    ' A new writer is opened for each file. Points added to it
                                    ' reach the disk only when SaveAs is called.
                                    Using lazOnly As New LidarWriter

                                        ' Intensity and color are enabled before any point is
                                        ' added, since every kept point sets both below.
                                        lazOnly.HasIntensity = True
                                        lazOnly.HasColor = True

                                        ' The bar is given 100 steps to match the whole-number
                                        ' percentage computed for each point.
                                        ProgressInit(ActEdt, "Analyzing: ", 100)

                                        ' One pass over every point of the file.
                                        For ptNdx As UInt32 = 0 To lidAll - 1

                                            ' Moves the reader to the next record before its
                                            ' coordinates, class, intensity and color are read.
                                            lazLidar.GetPoint()

                                            ' ----------------------------------------
                                            ' Make sure the point is not in buildings
                                            ' ----------------------------------------
                                            Dim blnBuild As Boolean = False
                                            ' The point is built from the reader's values so that
                                            ' it can be tested against the outlines and the
                                            ' surface in the same coordinates.
                                            Dim lidCur As New Point3d(lazLidar.Easting, lazLidar.Northing, lazLidar.Elevation)

                                            ' Points inside any selected building outline are
                                            ' dropped from the output entirely. With no outlines
                                            ' selected, this test is skipped.
                                            If lstBuilds.Count > 0 Then
                                                ' The first outline that encloses the point settles
                                                ' it. The remaining outlines are not tested.
                                                For Each lstBuild As List(Of Point3d) In lstBuilds
                                                    If SupExtPoint3d.Encloses(lstBuild, lidCur) Then
                                                        blnBuild = True
                                                        Exit For
                                                    End If
                                                Next
                                            End If


                                            If Not blnBuild Then

                                                ' CivCommon.ElevationAt returns the reference
                                                ' surface elevation at the point's location.
                                                dblElv = CivCommon.ElevationAt(tsTin, lidCur)

                                                ' An elevation at or below -32000 means the point
                                                ' has no reference surface under it. Such points are
                                                ' left out of the output and counted as "Other".
                                                If dblElv > -32000.0 Then

                                                    ' A positive result means the point is above the
                                                    ' surface. For example, Z 105.3 over a surface at
                                                    ' 104.8 gives 0.5, which is kept with tolerance 1.0,
                                                    ' while Z 106.0 gives 1.2 and is rejected.
                                                    dblDist = lidCur.Z - dblElv

                                                    ' There is no lower bound, so a point any distance
                                                    ' below the reference surface also counts as ground.
                                                    ' Only points at least the tolerance above it are
                                                    ' rejected.
                                                    If dblDist < prsElvTol.Value Then

                                                        ' WE HAVE A Ground Feature
                                                        lazOnly.SetPoint(lazLidar.Easting, lazLidar.Northing, lazLidar.Elevation)
                                                        ' Every kept point is rewritten as class 2 whatever
                                                        ' its source class. The output holds only the ground
                                                        ' points, not the whole cloud.
                                                        lazOnly.SetClass(2)
                                                        ' Intensity and color are copied from the source
                                                        ' unchanged.
                                                        lazOnly.SetIntensity(lazLidar.Intensity)
                                                        lazOnly.SetColor(lazLidar.Color)

                                                        ' AddPoint follows all the Set calls, so the record
                                                        ' is added with its coordinates, class, intensity
                                                        ' and color in place.
                                                        lazOnly.AddPoint()
                                                        ' Only kept points add to this list, so the
                                                        ' statistics describe height above the reference
                                                        ' surface for ground points alone.
                                                        lstElvs.Add(dblDist)
                                                        ' Counts this kept point toward the Ground total
                                                        ' echoed after the loop.
                                                        intDrawCnt += 1

                                                    End If

                                                End If

                                            End If

                                            ' PROGRESS INDICATOR
                                            Dim pctDone As Integer = CInt((ptNdx / lidAll) * 100)
                                            ' prvCol is shared across all files in this command.
                                            ' The first point of a file bumps the bar whenever the
                                            ' previous file ended on a different percentage.
                                            If Not pctDone = prvCol Then
                                                ' Bumps happen only on a change in percentage, which
                                                ' keeps screen updates and DoEvents calls to about
                                                ' one per percent.
                                                ProgressBump(ActEdt)
                                                prvCol = pctDone
                                                GenSystem.DoEvents()
                                            End If


                                        Next

                                        ' Stops the bar after the last point of this file.
                                        ProgressStop(ActEdt)

                                        ' A failed save shows a message box but does not stop the
                                        ' command. The statistics are still echoed and the next
                                        ' file is processed.
                                        If Not lazOnly.SaveAs(strTarget) Then
                                            MsgBox("DS> Error Creating File [" & Path.GetFileNameWithoutExtension(strFile).ToUpper & "]", MsgBoxStyle.Critical)
                                        End If

                                    End Using

                                    ' Echoes the comparison time for this file.
                                    EchoString(ActEdt, "DS> Comparing Lidar Elevations ... " & Now.Subtract(timStart2).TotalSeconds.ToString("0.0000 Seconds"), True)
                                    GenSystem.DoEvents()

                                    ' "Other" is the source count minus the ground count. It
                                    ' includes points inside buildings and points with no
                                    ' reference surface, as well as points above the tolerance.
                                    EchoString(ActEdt, "DS> File: [" & Path.GetFileNameWithoutExtension(strFile) & String.Format("] Ground: {0}, Other: {1}", intDrawCnt, lidAll - intDrawCnt), True)
                                    GenSystem.DoEvents()

                                    ' The four statistics are computed over lstElvs and shown to
                                    ' two decimals.
                                    EchoString(ActEdt, "DS> Stats: " &
                               String.Format("Min: {0}, Max: {1}, Avg: {2}, Med: {3}",
                                             GenDouble.Minimum(lstElvs).ToString("0.00"),
                                             GenDouble.Maximum(lstElvs).ToString("0.00"),
                                             GenDouble.Average(lstElvs).ToString("0.00"),
                                             GenDouble.Median(lstElvs).ToString("0.00")), True)
                                    GenSystem.DoEvents()


                                    ' Echoes the whole time for this file, measured from the start
                                    ' time taken before the web request.
                                    EchoString(ActEdt, "DS> Processing [" & Path.GetFileNameWithoutExtension(strFile) & "] ... " &
                                               Now.Subtract(timStart).TotalSeconds.ToString("0.00 Seconds"), True)
                                    GenSystem.DoEvents()

                                    ' ---------------------------------------------------------------
                                    ' Discard Reference Surface
                                    ' ---------------------------------------------------------------
                                    tsTin.Erase()


                                    ' Aborting rolls back every change made in the transaction, so
                                    ' the temporary surface and any style added above do not
                                    ' remain in the drawing.
                                    tsLocl.Abort()

                                End Using

                            End If


                        End If
                        ' Runs whether or not the file opened.
                        lazLidar.Close()

                    End Using

                Next

            End If


        End If

    End Sub


    ''' <summary>
    ''' Writes a " (Colored)" copy of each file with colors taken from the pixels of a picked raster
    ''' image.
    ''' </summary>
    Public Sub ColorByImage()


        SetCommandHelp(ActEdt, "")

        ' Holds the last whole percentage shown, so the bar is bumped only when it changes. The
        ' value carries over from one file to the next.
        Dim prvCol As Integer


        ' Without images in the drawing there is nothing to pick, so the command only echoes a
        ' message.
        If HasImages(ActEdt) Then


            ' --------------------
            ' Select Lidar Files
            ' --------------------

            Dim dlgFile As New OpenFileDialog
            dlgFile.Filter = "All Supported Formats|*.las;*.laz|Lidar Format File (*.las)|*.las|Lidar Compressed File (*.laz)|*.laz"
            dlgFile.Title = "Select Lidar Files"
            ' Several files may be picked. Each one gets its own colored copy.
            dlgFile.Multiselect = True

            If dlgFile.ShowDialog = DialogResult.OK Then

                Dim prnObj As New PromptEntityOptions(vbLf & "Select Image:")
                ' The reject message is set before AddAllowedClass, which the editor API requires
                ' once a class filter is used.
                prnObj.SetRejectMessage(vbLf & "DS> Selection Error !")
                ' True asks for an exact class match, so only RasterImage entities can be picked.
                prnObj.AddAllowedClass(GetType(RasterImage), True)
                Dim prsObj As PromptEntityResult = ActEdt().GetEntity(prnObj)

                ' A cancelled pick ends the command before any file is read.
                If prsObj.Status = PromptStatus.OK Then


                    ' The image and its definition are opened for read inside this transaction. It
                    ' stays open while every file is processed, because the image entity is used
                    ' for each pixel lookup.
                    Using tLctn As Transaction = ActDbs.TransactionManager.StartTransaction

                        ' ---------------------------------
                        ' Open the Model Block for Write
                        ' ---------------------------------
                        Dim mySpace As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                        Dim tsSel As RasterImage = CType(prsObj.ObjectId.GetObject(OpenMode.ForRead), RasterImage)
                        ' The definition carries the source file name of the picked image.
                        Dim trImg As RasterImageDef = CType(tsSel.ImageDefId.GetObject(OpenMode.ForRead), RasterImageDef)

                        ' The image corners in drawing coordinates act as the polygon for the
                        ' point test below.
                        Dim lstCorns As List(Of Point3d) = SupExtRasterRef.Corners(tsSel)
                        Dim strFil As String = trImg.SourceFileName
                        ' The bitmap is loaded once and reused for every selected file.
                        Dim bmpImg As Bitmap = GenImage.LoadByStream(strFil)


                        For Each strFile As String In dlgFile.FileNames


                            ' The target is the source name with " (Colored)" appended and a .laz
                            ' extension.
                            Dim strTarget As String = GenSystem.FileNameAppended(strFile, " (Colored)", ".laz")

                            ' Each file gets its own reader, which is disposed at the end of the
                            ' block.
                            Using lazLidar As New LidarReader

                                Dim prmCent As New Point

                                ' A file that fails to open writes no output and shows no message.
                                If lazLidar.Open(strFile) Then

                                    ' A new writer is created for each file.
                                    Using lazOnly As New LidarWriter

                                        lazOnly.HasIntensity = True
                                        lazOnly.HasColor = True

                                        ' 100 steps match the whole-number percentage computed per
                                        ' point.
                                        ProgressInit(ActEdt, "Analyzing: ", 100)

                                        ' The count is read once from the reader and bounds the
                                        ' loop.
                                        Dim allPnts As UInt32 = lazLidar.PointCount

                                        For ptNdx As UInt32 = 0 To allPnts - 1

                                            lazLidar.GetPoint()

                                            ' The source color is the fallback, so points outside
                                            ' the image keep their original color.
                                            Dim lidCol As Color = lazLidar.Color

                                            ' The point is built in file coordinates. The test
                                            ' below compares it with image corners in drawing
                                            ' coordinates, with no reprojection between them.
                                            Dim lidCur As New Point3d(lazLidar.Easting, lazLidar.Northing, lazLidar.Elevation)

                                            ' CHECK FOR IMAGE
                                            If SupExtPoint3d.Encloses(lstCorns, lidCur) Then
                                                ' The pixel for the point comes from
                                                ' SupExtRasterRef.PixelCoord, which is given the
                                                ' image entity and the point's location in the
                                                ' drawing.
                                                prmCent = SupExtRasterRef.PixelCoord(tsSel, lidCur)
                                                ' Bitmap.GetPixel reads that pixel's color, which
                                                ' replaces the source color for this point.
                                                lidCol = bmpImg.GetPixel(prmCent.X, prmCent.Y)
                                            End If

                                            ' The coordinates are written unchanged.
                                            lazOnly.SetPoint(lazLidar.Easting, lazLidar.Northing, lazLidar.Elevation)
                                            ' Class and intensity are copied unchanged; only the
                                            ' color may differ from the source.
                                            lazOnly.SetClass(lazLidar.Classification)
                                            lazOnly.SetIntensity(lazLidar.Intensity)
                                            lazOnly.SetColor(lidCol)
                                            lazOnly.AddPoint()

                                            ' PROGRESS INDICATOR
                                            Dim pctDone As Integer = CInt((ptNdx / allPnts) * 100)
                                            If Not pctDone = prvCol Then
                                                ProgressBump(ActEdt)
                                                prvCol = pctDone
                                                GenSystem.DoEvents()
                                            End If


                                        Next

                                        ' Stops the bar once the file is done.
                                        ProgressStop(ActEdt)

                                        ' A failed save shows a message, and the loop moves on to
                                        ' the next file.
                                        If Not lazOnly.SaveAs(strTarget) Then
                                            MsgBox("DS> Error Creating File [" & Path.GetFileNameWithoutExtension(strFile).ToUpper & "]", MsgBoxStyle.Critical)
                                        End If

                                    End Using


                                End If
                                ' Runs whether or not the file opened.
                                lazLidar.Close()

                            End Using

                        Next

                        ' The bitmap reference is released after the last file.
                        bmpImg = Nothing

                        ' Nothing is changed in the transaction. The commit ends it after the
                        ' reads.
                        tLctn.Commit()

                    End Using


                End If

            End If

        Else
            ' Echoed when HasImages reports no images.
            EchoString(ActEdt, "DS> Current Drawing Contains No Images !!!", True)
        End If


    End Sub


    ''' <summary>
    ''' Merges all selected files into one .laz, keeping class, intensity and color.
    ''' </summary>
    Public Sub CombineFiles()

        SetCommandHelp(ActEdt, "")


        Dim csRegKey As String = "SurLidCom"


        ' The Using block disposes the open dialog at the end of the command.
        Using dlgFile As New OpenFileDialog
            dlgFile.Filter = "All Supported Formats|*.las;*.laz|Lidar Format File (*.las)|*.las|Lidar Compressed File (*.laz)|*.laz"
            dlgFile.Title = "Select Source Lidar Files"
            ' Any number of sources can be chosen, and all of them are merged.
            dlgFile.Multiselect = True

            If dlgFile.ShowDialog = DialogResult.OK Then


                ' The output path is asked after the sources. Cancelling it ends the command with
                ' nothing read.
                Using dlgSave As New SaveFileDialog
                    ' Only .laz is offered for the output.
                    dlgSave.Filter = "Lidar Compressed File (*.laz)|*.laz"
                    dlgSave.Title = "Output Lidar File"

                    If dlgSave.ShowDialog() = DialogResult.OK Then

                        ' One writer collects points from every file and is saved once after the
                        ' last file, so all inputs end up in one output.
                        Using lazCombine As New LidarWriter

                            ' Intensity and color are enabled before the first point, since every
                            ' point sets both.
                            lazCombine.HasIntensity = True
                            lazCombine.HasColor = True

                            ' The bar is sized to the number of files and bumped once per file,
                            ' not once per point.
                            ProgressInit(ActEdt, "Processing: ", dlgFile.FileNames.Length)

                            ' Files are read in the order the dialog returns them, and their
                            ' points are written in that order.
                            For Each strFile As String In dlgFile.FileNames


                                Using lazLidar As New LidarReader

                                    ' A file that fails to open adds no points and no message, but
                                    ' still advances the progress bar.
                                    If lazLidar.Open(strFile) Then

                                        ' The count from the reader bounds the loop for this file.
                                        Dim intPnts As UInt32 = lazLidar.PointCount

                                        For ptNdx As UInt32 = 0 To intPnts - 1
                                            ' Each record is read and copied with its coordinates,
                                            ' class, intensity and color. Nothing is filtered or
                                            ' changed.
                                            lazLidar.GetPoint()
                                            lazCombine.SetPoint(lazLidar.Easting, lazLidar.Northing, lazLidar.Elevation)
                                            lazCombine.SetClass(lazLidar.Classification)
                                            lazCombine.SetIntensity(lazLidar.Intensity)
                                            lazCombine.SetColor(lazLidar.Color)
                                            ' Adds the point to the single combined writer.
                                            lazCombine.AddPoint()
                                        Next


                                    End If

                                    ' Runs whether or not the file opened.
                                    lazLidar.Close()

                                End Using

                                ' Bumped after each file, including a file that failed to open.
                                ProgressBump(ActEdt)
                                GenSystem.DoEvents()

                            Next

                            ' Stops the bar after the last file.
                            ProgressStop(ActEdt)

                            ' The combined file is written here, once, after all inputs have been
                            ' read. A failed save shows a message and leaves no combined output.
                            If Not lazCombine.SaveAs(dlgSave.FileName) Then
                                MsgBox("DS> Error Creating File [" & Path.GetFileNameWithoutExtension(dlgSave.FileName).ToUpper & "]", MsgBoxStyle.Critical)
                            End If


                        End Using

                    End If

                End Using


            End If

        End Using


    End Sub


    ''' <summary>
    ''' Converts cloud, grid and TIN files to .laz next to their sources.
    ''' </summary>
    Public Sub ConvertFiles()

        SetCommandHelp(ActEdt, "")

        ' The grid step value is stored under this key.
        Dim csRegKey As String = "SurLidCnv"

        ' Several files can be converted in one run.
        Dim dlgSource As New OpenFileDialog

        ' -----------------------
        ' Create Import Filters
        ' -----------------------

        Dim lstImp As New List(Of String)
        ' The filter list is built from the cloud, grid and TIN import filters, so any format one
        ' of them can import is offered.
        lstImp.AddRange(CloudSupport.CldImportFilters().ToArray)
        lstImp.AddRange(GridSupport.GrdImportFilters().ToArray)
        lstImp.AddRange(TinSupport.TinImportFilters().ToArray)

        ' Sorting puts the combined entries in alphabetical order before they are joined into one
        ' dialog filter.
        lstImp.Sort()

        ' GenSystem.ExtFilters turns the list into the dialog's filter string.
        dlgSource.Filter = GenSystem.ExtFilters(lstImp)

        dlgSource.Title = "Select Surface Files"
        dlgSource.Multiselect = True

        Dim strProj As String = Project.DwgCodeGet()

        If dlgSource.ShowDialog = DialogResult.OK Then


            ' Set when any selected file is a grid format, so the step prompt is shown at most
            ' once.
            Dim blnIsGrid As Boolean = False

            ' The stored step is read with 1 as the fallback. Grid files use it unchanged when the
            ' prompt is cancelled.
            Dim intVal As Integer = GenRegistry.RegGetValue("C3DTools", csRegKey, "IntVal", 1)


            For Each strFile As String In dlgSource.FileNames
                ' If any selected file is a grid format, the step prompt is asked once and applies
                ' to every grid file. Filter entries are matched by ending with ".EXT)", for
                ' example ".ASC)" for a file named dem.asc.
                Dim csExt As String = Path.GetExtension(strFile).Replace(".", "").ToUpper
                ' The grid filters are scanned for each file, and the first match sets the flag.
                For Each filEach As String In GridSupport.GrdImportFilters()
                    If filEach.ToUpper.EndsWith("." & csExt & ")") Then
                        blnIsGrid = True
                        Exit For
                    End If
                Next
            Next

            If blnIsGrid Then

                Dim prnStep As New PromptIntegerOptions(vbCrLf & "DS> Grid Step Value:")
                ' Zero and negative values are refused, so the step is a whole number of at least
                ' 1.
                prnStep.AllowZero = False
                prnStep.AllowNegative = False
                prnStep.DefaultValue = intVal
                Dim prsStep As PromptIntegerResult = ActEdt.GetInteger(prnStep)
                ' A cancelled step prompt keeps the stored value.
                If prsStep.Status = PromptStatus.OK Then
                    ' The entered step replaces the stored one for this run.
                    intVal = prsStep.Value
                    GenRegistry.RegPutValue("C3DTools", csRegKey, "IntVal", prsStep.Value)
                End If

            End If


            ProgressInit(ActEdt, "Processing:", dlgSource.FileNames.GetUpperBound(0))

            For Each strFile As String In dlgSource.FileNames

                ' The target keeps the source folder and name and only changes the extension. For
                ' example, dem.asc gives dem.laz in the same folder.
                Dim strTarget As String = Path.ChangeExtension(strFile, ".laz")
                ' A file that is already .laz is skipped; its target would be the file itself.
                If Not strFile.ToUpper.Equals(strTarget.ToUpper) Then

                    ' Times the conversion of this one file.
                    Dim timStart As DateTime = Now()

                    ' The name without extension is used in both echo messages.
                    Dim csFile As String = Path.GetFileNameWithoutExtension(strFile)

                    EchoString(ActEdt, "DS> Converting [" & csFile & "] ... ", False)
                    GenSystem.DoEvents()

                    ' LAS files go through LidarConverter; all other formats are read into a cloud
                    ' and exported.
                    If Path.GetExtension(strFile).ToUpper = ".LAS" Then

                        ' LidarConverter.ProcessFile reads the .las source and writes the .laz
                        ' target.
                        LidarConverter.ProcessFile(strFile, strTarget)

                    Else

                        ' The format groups are tried in order, cloud then grid then TIN. A file
                        ' that matches none of them is echoed and counted but writes nothing.
                        If GenSystem.ExtContains(CloudSupport.CldImportFilters(), Path.GetExtension(strFile)) Then

                            Using fileSave As New CloudFile
                                ' The imported cloud is written straight back out as .laz under
                                ' the target name.
                                fileSave.Import(strFile, False)
                                fileSave.Export(strTarget)
                            End Using

                        ElseIf GenSystem.ExtContains(GridSupport.GrdImportFilters(), Path.GetExtension(strFile)) Then


                            ' The grid is imported whole, then sampled below.
                            Dim fileGrid As New GridFile
                            fileGrid.Import(strFile, False)

                            Using fileSave As New CloudFile
                                ' A step above 1 adds " (N Steps)" to the output name, so outputs
                                ' sampled at different steps do not overwrite each other.
                                strTarget = IIf(intVal > 1, GenSystem.FileNameAppended(strTarget, " (" & intVal & " Steps)", ""), strTarget)
                                ' GridFile.Points takes the step value, and the sampled points go
                                ' into a new cloud.
                                fileSave.AddList(fileGrid.Points(intVal))
                                ' Grid and TIN samples are exported with class 2 set on every
                                ' point.
                                fileSave.SetClassValue(2)
                                fileSave.Export(strTarget)
                            End Using

                            ' The grid reference is released after export.
                            fileGrid = Nothing

                        ElseIf GenSystem.ExtContains(TinSupport.TinImportFilters(), Path.GetExtension(strFile)) Then

                            ' The TIN is imported and its points are exported as class 2, with no
                            ' step applied.
                            Dim fileTin As New TinFile
                            fileTin.Import(strFile, False)

                            Using fileSave As New CloudFile
                                fileSave.AddList(fileTin.Points)
                                fileSave.SetClassValue(2)
                                fileSave.Export(strTarget)
                            End Using

                            ' The TIN reference is released after export.
                            fileTin = Nothing

                        End If

                    End If

                    ' Echoes the elapsed time for this file.
                    EchoString(ActEdt, "DS> Converting [" & csFile & "] ... " & Now.Subtract(timStart).TotalSeconds.ToString("0.0000 Seconds"), True)
                    GenSystem.DoEvents()

                    ' The bar is bumped only for converted files. Files skipped as .laz do not
                    ' bump it.
                    ProgressBump(ActEdt)

                End If

            Next


            ' Stops the bar after the loop.
            ProgressStop(ActEdt)

        End If

    End Sub


    ''' <summary>
    ''' Writes a " (Cropped)" copy holding only the points inside a picked closed object.
    ''' </summary>
    Public Sub CropBoundary()

        SetCommandHelp(ActEdt, "")

        ' Holds the last whole percentage shown, so the bar moves only when it changes.
        Dim prvCol As Integer

        ' One file per run. The dialog is disposed when the block ends.
        Using dlgFile As New OpenFileDialog
            dlgFile.Filter = "All Supported Formats|*.las;*.laz|Lidar Format File (*.las)|*.las|Lidar Compressed File (*.laz)|*.laz"
            dlgFile.Title = "Select Lidar File"
            dlgFile.Multiselect = False

            If dlgFile.ShowDialog = DialogResult.OK Then

                Dim csSource As String = dlgFile.FileName

                ' The target is named before the object is picked, with " (Cropped)" appended and
                ' a .laz extension.
                Dim csTarget As String = GenSystem.FileNameAppended(csSource, " (Cropped)", ".laz")

                ' Shows the target path so the output can be found after the run.
                EchoString(ActEdt, "DS> Target File: " & csTarget, True)
                GenSystem.DoEvents()

                ' No class filter is set, so any entity can be picked. SupExtEntity.Points decides
                ' what points it yields.
                Dim prnObjct As New PromptEntityOptions(vbLf & "DS> Select Closed Object: ")
                prnObjct.SetRejectMessage(vbLf & "DS> Selection Error !")
                Dim prsObjct As PromptEntityResult = ActEdt.GetEntity(prnObjct)

                ' A cancelled pick ends the command without reading the file.
                If prsObjct.Status = PromptStatus.OK Then

                    ' ---------------------------------------------
                    ' Create the File from All Points Inside Object
                    ' ---------------------------------------------

                    Using tLctn As Transaction = ActDbs.TransactionManager.StartTransaction

                        ' The entity is opened for read and is never changed.
                        Dim objObjct As Entity = prsObjct.ObjectId.GetObject(OpenMode.ForRead)

                        ' The boundary points come from the picked entity, using the same -1.0
                        ' argument that DrawingMake passes for object points.
                        Dim lstPnts As List(Of Point3d) = SupExtEntity.Points(objObjct, -1.0#)

                        ' At least three boundary points are needed to enclose an area.
                        If lstPnts.Count > 2 Then


                            ' -------------------------------------------------------------
                            ' Get the Extents since Inside Calc is only for Array List
                            ' -------------------------------------------------------------

                            Dim extObj As Extents3d = SupExtPoint3d.Extents(lstPnts)

                            ' The reader is opened only after the boundary is known to have enough
                            ' points.
                            Using lazLidar As New LidarReader

                                Dim prmCent As New Point

                                ' A file that fails to open writes nothing and shows no message.
                                If lazLidar.Open(csSource) Then

                                    ' The writer that collects the cropped output.
                                    Using lazOnly As New LidarWriter

                                        lazOnly.HasIntensity = True
                                        lazOnly.HasColor = True

                                        ' 100 steps match the whole-number percentage.
                                        ProgressInit(ActEdt, "Analyzing: ", 100)

                                        ' The count is read once and bounds the loop.
                                        Dim allPnts As UInt32 = lazLidar.PointCount

                                        For ptNdx As UInt32 = 0 To allPnts - 1

                                            lazLidar.GetPoint()

                                            ' The source color is kept unchanged in the output.
                                            Dim lidCol As Color = lazLidar.Color

                                            ' File coordinates are tested directly against the
                                            ' boundary in drawing coordinates, with no
                                            ' reprojection.
                                            Dim lidCur As New Point3d(lazLidar.Easting, lazLidar.Northing, lazLidar.Elevation)

                                            ' The bounding box test comes first as a cheap filter,
                                            ' so the polygon test only runs for points near the
                                            ' boundary.
                                            If SupExtExtents3d.Encloses(extObj, lidCur, True) Then
                                                ' SupExtPoint3d.Encloses takes the boundary point
                                                ' list and the point, the same test ClassGround uses
                                                ' for building outlines.
                                                If SupExtPoint3d.Encloses(lstPnts, lidCur) Then
                                                    lazOnly.SetPoint(lazLidar.Easting, lazLidar.Northing, lazLidar.Elevation)
                                                    lazOnly.SetClass(lazLidar.Classification)
                                                    lazOnly.SetIntensity(lazLidar.Intensity)
                                                    lazOnly.SetColor(lidCol)
                                                    ' Class, intensity and color are copied unchanged,
                                                    ' so only the set of points differs from the source.
                                                    lazOnly.AddPoint()
                                                End If
                                            End If


                                            ' PROGRESS INDICATOR
                                            Dim pctDone As Integer = CInt((ptNdx / allPnts) * 100)
                                            If Not pctDone = prvCol Then
                                                ProgressBump(ActEdt)
                                                prvCol = pctDone
                                                GenSystem.DoEvents()
                                            End If


                                        Next

                                        ' Stops the bar after the last point.
                                        ProgressStop(ActEdt)

                                        ' The output is written even when no points fell inside
                                        ' the boundary.
                                        If Not lazOnly.SaveAs(csTarget) Then
                                            MsgBox("DS> Error Creating File [" & Path.GetFileNameWithoutExtension(csSource).ToUpper & "]", MsgBoxStyle.Critical)
                                        End If

                                    End Using


                                End If
                                ' Runs whether or not the file opened.
                                lazLidar.Close()

                            End Using

                        Else
                            ' With fewer than three boundary points, no file is read and nothing
                            ' is written.
                            EchoString(ActEdt, "DS> Insufficient Points in Selected Object !!!", True)
                        End If


                        ' Ends the transaction, in which the picked entity was only read.
                        tLctn.Commit()

                    End Using

                End If

            End If

        End Using

    End Sub


    ''' <summary>
    ''' Exports points from drawing objects or a surface to a .laz file.
    ''' </summary>
    Public Sub DrawingMake()


        SetCommandHelp(ActEdt, "")


        ' The output path is chosen first. Cancelling it ends the command before any prompt.
        Dim dlgSave As New SaveFileDialog

        ' Only .laz output is offered.
        dlgSave.Filter = "Lidar Compressed File (*.laz)|*.laz"
        dlgSave.Title = "Output Lidar File"

        If dlgSave.ShowDialog() = DialogResult.OK Then

            ' Shown before the source is chosen, since class 2 is set on export whatever the
            ' source.
            EchoString(ActEdt, "DS> NOTE: All Points Export with Classification 2 (Ground)", True)

            Dim prnSource As New PromptKeywordOptions(vbCrLf & "DS> Data Source:")
            prnSource.Keywords.Add("Objects")
            prnSource.Keywords.Add("Gridsurface")
            prnSource.Keywords.Add("Tinsurface")
            ' Objects is the default source.
            prnSource.Keywords.Default = "Objects"
            prnSource.AllowNone = True
            Dim prsSource As PromptResult = ActEdt().GetKeywords(prnSource)

            ' OK and None both continue, so pressing Enter goes on to the StringResult test below.
            If (prsSource.Status = PromptStatus.OK) Or (prsSource.Status = PromptStatus.None) Then

                ' Both branches fill this list, and the single export step after them writes it.
                Dim pntsList As New List(Of Point3d)
                Dim strSource As String = prsSource.StringResult

                ' Any result other than "Objects" goes to the surface pick, which accepts either a
                ' TIN or a grid surface, whichever keyword was given.
                If strSource = "Objects" Then

                    EchoString(ActEdt, "DS> Select Surface Objects ...", True)

                    ' No filter is set, so any entities can be selected. SupExtEntity.Points
                    ' decides what each one yields.
                    Dim prsSelSet As PromptSelectionResult = ActEdt.GetSelection
                    If prsSelSet.Status = PromptStatus.OK Then

                        Dim objIDs As New List(Of ObjectId)(prsSelSet.Value.GetObjectIds)

                        ' The objects are only read, and the commit ends the transaction.
                        Using tsTRan As Transaction = ActDbs.TransactionManager.StartTransaction

                            For Each objID As ObjectId In prsSelSet.Value.GetObjectIds

                                Dim objEnt As Entity = objID.GetObject(OpenMode.ForRead)
                                ' Points from all selected objects are appended to one list in
                                ' selection order.
                                pntsList.AddRange(SupExtEntity.Points(objEnt, -1.0#))

                            Next

                            tsTRan.Commit()

                        End Using

                        ' Points collected from the chosen objects are cleared of duplicates and
                        ' of the points PurgeZero drops, before export.
                        SupExtPoint3d.PurgeDups(pntsList, False)
                        SupExtPoint3d.PurgeZero(pntsList)

                    End If


                Else

                    ' The reject message is set before AddAllowedClass, as the editor API
                    ' requires.
                    Dim prnObjct As New PromptEntityOptions(vbLf & "DS> Select Surface: ")
                    prnObjct.SetRejectMessage(vbLf & "DS> Selection Error !")
                    ' Both surface types are allowed, each with exact class matching.
                    prnObjct.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.TinSurface), True)
                    prnObjct.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.GridSurface), True)
                    Dim prsObjct As PromptEntityResult = ActEdt.GetEntity(prnObjct)

                    If prsObjct.Status = PromptStatus.OK Then

                        Dim objID As ObjectId = prsObjct.ObjectId

                        Dim docCvil As CivilDocument = CivilApplication.ActiveDocument

                        ' The database is taken from the active document, and the surface is
                        ' opened through its transaction.
                        Dim dtbWork As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

                        Using doc1 As Transaction = dtbWork.TransactionManager.StartTransaction()

                            ' Both surface types are handled through the shared Surface type. The
                            ' vertex branch below checks the concrete type again.
                            Dim objSurf As Autodesk.Civil.DatabaseServices.Surface = CType(objID.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Surface)

                            ' A distance prompt accepts a typed value or two picked points.
                            ' Negative values are refused.
                            Dim prnSpace As New PromptDistanceOptions(vbCrLf & "DS> Interval (0.0 for None):")
                            prnSpace.AllowNegative = False
                            prnSpace.AllowNone = True
                            ' 10.0 is offered as the default interval.
                            prnSpace.DefaultValue = 10.0#
                            Dim prsSpace As PromptDoubleResult = ActEdt.GetDistance(prnSpace)
                            ' Only an OK status collects points. Any other status leaves the list
                            ' empty, which skips the export below.
                            If prsSpace.Status = PromptStatus.OK Then

                                ' Times point collection only.
                                Dim timStart As DateTime = Now

                                EchoString(ActEdt, "DS> Collecting Points ... ", False)
                                GenSystem.DoEvents()

                                ' An interval of 0 exports the surface vertices as they are
                                ' instead of sampling a grid.
                                If prsSpace.Value.Equals(0.0#) Then

                                    ' With interval 0, TIN vertices are taken as they are stored
                                    ' in the surface.
                                    If TypeOf objSurf Is Autodesk.Civil.DatabaseServices.TinSurface Then

                                        Dim objTin As Autodesk.Civil.DatabaseServices.TinSurface = objSurf

                                        For Each tsVert As Autodesk.Civil.DatabaseServices.TinSurfaceVertex In objTin.Vertices
                                            ' Each vertex location carries its elevation as Z.
                                            pntsList.Add(tsVert.Location)
                                        Next

                                    ElseIf TypeOf objSurf Is Autodesk.Civil.DatabaseServices.GridSurface Then

                                        Dim objGrid As Autodesk.Civil.DatabaseServices.GridSurface = objSurf
                                        ' Grid vertices come from GetVertices, and their locations
                                        ' are added one by one.
                                        Dim tsVerts As Autodesk.Civil.DatabaseServices.GridSurfaceVertexCollection = objGrid.GetVertices(False)

                                        For Each tsVert As Autodesk.Civil.DatabaseServices.GridSurfaceVertex In tsVerts
                                            pntsList.Add(tsVert.Location)
                                        Next

                                    End If


                                ElseIf prsSpace.Value > 0 Then


                                    ' ----------------------------
                                    ' Get Surface and Extents
                                    ' ----------------------------

                                    Dim tsGenl As Autodesk.Civil.DatabaseServices.GeneralSurfaceProperties = objSurf.GetGeneralProperties
                                    ' The sample grid covers the surface's bounding rectangle from
                                    ' its general properties, not its exact border. Off-surface
                                    ' spots are skipped below.
                                    Dim dblMinX As Double = tsGenl.MinimumCoordinateX
                                    Dim dblMinY As Double = tsGenl.MinimumCoordinateY
                                    Dim dblMaxX As Double = tsGenl.MaximumCoordinateX
                                    Dim dblMaxY As Double = tsGenl.MaximumCoordinateY

                                    ' The interval is turned into a whole number of rows and
                                    ' columns, and the actual step is recomputed from it. For
                                    ' example, width 100 at interval 10 gives 11 columns with step
                                    ' 100/11, about 9.09, so X runs from the minimum to the
                                    ' minimum plus 90.9.
                                    Dim intXnum As Integer = CInt(((dblMaxX - dblMinX) / prsSpace.Value) + 1)
                                    Dim intYnum As Integer = CInt(((dblMaxY - dblMinY) / prsSpace.Value) + 1)

                                    ' ----------------------------
                                    ' Calc the Y Space
                                    ' ----------------------------

                                    Dim dblYstp As Double = ((dblMaxY - dblMinY) / intYnum)
                                    ' The X step comes from the column count in the same way the Y
                                    ' step comes from the row count.
                                    Dim dblXstp As Double = ((dblMaxX - dblMinX) / intXnum)

                                    ' Rows start at the minimum Y.
                                    Dim dblY As Double = dblMinY

                                    For intDnum As Integer = 0 To intYnum - 1
                                        ' X is reset to the minimum at the start of each row.
                                        Dim dblX = dblMinX
                                        For intRnum As Integer = 0 To intXnum - 1
                                            ' Create the Point
                                            Try
                                                ' Sample spots off the surface, such as outside its
                                                ' border or inside a hole, throw
                                                ' PointNotOnEntityException and are skipped.
                                                Dim dblZ As Double = objSurf.FindElevationAtXY(dblX, dblY)
                                                ' The sampled elevation becomes the point's Z.
                                                pntsList.Add(New Point3d(dblX, dblY, dblZ))
                                            Catch ex As PointNotOnEntityException
                                            End Try
                                            ' X advances even when the spot was skipped, so the
                                            ' grid stays regular.
                                            dblX += dblXstp
                                        Next
                                        ' Y advances once per row, after all of its columns.
                                        dblY += dblYstp
                                    Next

                                End If

                                EchoString(ActEdt, "DS> Collecting Points ... " & Now.Subtract(timStart).TotalSeconds.ToString("0.0000 Seconds"), True)
                                ' Echoes the collection time.
                                GenSystem.DoEvents()

                            End If

                            ' Save ad close the transaction
                            doc1.Commit()

                        End Using

                    End If

                End If


                ' No file is written when nothing was collected, for example when the interval
                ' prompt was cancelled.
                If pntsList.Count > 0 Then


                    ' Times writing the file.
                    Dim timStart As DateTime = Now

                    EchoString(ActEdt, "DS> Creating Lidar File ... ", False)
                    GenSystem.DoEvents()


                    ' CloudFile builds the output from the point list.
                    Using fileSave As New CloudFile
                        fileSave.AddList(pntsList)
                        ' Class 2 is set on every point before export, as the note at the start
                        ' states.
                        fileSave.SetClassValue(2)
                        ' The path from the save dialog at the start is used.
                        fileSave.Export(dlgSave.FileName)
                    End Using

                    EchoString(ActEdt, "DS> Creating Lidar File ... " & Now.Subtract(timStart).TotalSeconds.ToString("0.00 Seconds"), True)
                    GenSystem.DoEvents()

                Else
                    ' Echoed when the list is empty.
                    EchoString(ActEdt, "DS> No Points Collected !!!", True)
                    GenSystem.DoEvents()
                End If

            End If

        End If

    End Sub


    ''' <summary>
    ''' Draws a 3D outline and a label for each file, using the extents and point count from its
    ''' header.
    ''' </summary>
    Public Sub DrawTiles()

        SetCommandHelp(ActEdt, "")

        ' The last percentage shown by the class-counting bar. It carries over between files.
        Dim prvCol As Integer

        ' The class-count choice is stored under this key.
        Dim csRegKey As String = "SurLidTil"


        Dim dlgFile As New OpenFileDialog
        dlgFile.Filter = "All Supported Formats|*.las;*.laz|Lidar Format File (*.las)|*.las|Lidar Compressed File (*.laz)|*.laz"
        dlgFile.Title = "Select Lidar Files"
        ' Any number of files may be picked. Each one gets one outline and one label.
        dlgFile.Multiselect = True

        If dlgFile.ShowDialog = DialogResult.OK Then

            ' The active document's database receives the outlines and labels.
            Dim dbData As Database = DocumentManager.MdiActiveDocument.Database

            Dim prnCount As New PromptKeywordOptions(vbCrLf & "DS> Include Point Class Counts (Slower)")
            prnCount.Keywords.Add("Yes")
            prnCount.Keywords.Add("No")
            ' The default is the choice saved last time, read with "Yes" as the fallback.
            prnCount.Keywords.Default = GenRegistry.RegGetValue("C3DTools", csRegKey, "IncCls", "Yes")
            prnCount.AllowNone = True
            Dim prsCount As PromptResult = ActEdt().GetKeywords(prnCount)

            ' OK and None both continue.
            If (prsCount.Status = PromptStatus.OK) Or (prsCount.Status = PromptStatus.None) Then

                ' The grand total of point records across all files.
                Dim lngPnts As UInt32 = 0
                ' Grows by each outline's extents so the view can be zoomed to all tiles at the
                ' end.
                Dim extAll As New Extents3d
                ' Label ids are kept so that their heights can be set together after the loop.
                Dim lstText As New List(Of ObjectId)
                ' Starting at Double.MaxValue lets the first label's height become the minimum.
                Dim dblHgt As Double = Double.MaxValue
                ' One LASzip object reads the headers and, when counting, the point records of
                ' every file.
                Dim lazFile As New LASzip.Net.laszip

                ' The answer is stored for the next run.
                GenRegistry.RegPutValue("C3DTools", csRegKey, "IncCls", prsCount.StringResult)

                ' Counting classes is turned on only by the exact keyword "Yes".
                Dim blnCount As Boolean = IIf(prsCount.StringResult = "Yes", True, False)

                ' Every outline and label is added in this one transaction, which is committed
                ' after the loop.
                Using tDraw As Transaction = dbData.TransactionManager.StartTransaction()

                    ' Open the Block table record Model space for write
                    Dim idSymb As ObjectId = SymbolUtilityServices.GetBlockModelSpaceId(dbData)
                    ' Model space is opened for write once for all files.
                    Dim mySpace As BlockTableRecord = CType(idSymb.GetObject(OpenMode.ForWrite), BlockTableRecord)

                    Dim timStart As DateTime = Now()

                    ' The drawing's coordinate system code, compared with each file's code below.
                    Dim strCgeo As String = Project.DwgCodeGet()

                    ' intDone starts at 1, so the status reads "File 1 of N" for the first file.
                    Dim intDone As Integer = 1, intTotal As Integer = dlgFile.FileNames.Length

                    For Each strFile As String In dlgFile.FileNames

                        ' The status line shows progress through the files.
                        SetStatus(ActEdt, "DS> File " & intDone & " of " & intTotal)
                        GenSystem.DoEvents()

                        ' The file's coordinate system code, found from the file.
                        Dim strLasCs As String = Project.FindProjection(strFile)
                        ' The file name and its code are echoed for each file.
                        EchoString(ActEdt, "DS> Processing: [" & Path.GetFileName(strFile) & "]  CGEOCS: [" & strLasCs & "]", True)

                        ' One LASzip reader object is reused for all files; it is opened and
                        ' closed once per file.
                        lazFile.open_reader(strFile, True)

                        ' The header minimum and maximum give the tile's box without reading any
                        ' points.
                        Dim lngMin As New Point3d(lazFile.header.min_x, lazFile.header.min_y, lazFile.header.min_z)
                        Dim lngMax As New Point3d(lazFile.header.max_x, lazFile.header.max_y, lazFile.header.max_z)
                        Dim extRec As New Extents3d
                        extRec.AddPoint(lngMin)
                        extRec.AddPoint(lngMax)
                        ' Points2D returns the corners of the box, and the outline below uses the
                        ' first four.
                        Dim lstPnts As List(Of Point3d) = SupExtExtents3d.Points2D(extRec)
                        ' The legacy record count from the header.
                        Dim lngRecs As UInt32 = lazFile.header.number_of_point_records
                        ' LAS 1.4 files may store zero in the legacy point count, so the extended
                        ' count is used when the legacy one is zero.
                        If lngRecs = 0 Then lngRecs = lazFile.header.extended_number_of_point_records

                        ' The outline and label are reprojected only when both the drawing and the
                        ' file have a system code and the codes differ, ignoring case.
                        If GenStrings.IsValid(strCgeo) And GenStrings.IsValid(strLasCs) Then
                            If Not strCgeo.ToUpper.Equals(strLasCs.ToUpper) Then
                                ' Only the min and max corners and the outline corners are
                                ' reprojected. The label below uses these converted values for its
                                ' width, height and depth.
                                lngMin = Project.TransformPoint(strLasCs, strCgeo, lngMin)
                                lngMax = Project.TransformPoint(strLasCs, strCgeo, lngMax)
                                lstPnts = Project.TransformPoints(strLasCs, strCgeo, lstPnts)
                            End If
                        End If

                        ' -------------------------------------
                        ' Draw the Rectangle for Quick View
                        ' -------------------------------------

                        Dim objPoly As New Polyline(4)
                        ' Defaults are applied before the vertices are added.
                        objPoly.SetDatabaseDefaults()
                        For intDnum As Integer = 0 To 3
                            ' The corners are flattened to 2D. Height comes from Elevation and
                            ' Thickness below.
                            objPoly.AddVertexAt(intDnum, SupExtPoint3d.To2D(lstPnts(intDnum)), 0, 0, 0)
                        Next
                        objPoly.Elevation = lngMax.Z
                        ' The rectangle sits at the maximum Z with a negative thickness equal to
                        ' the Z range, so it extrudes down to the minimum Z. For example, Z from
                        ' 100 to 150 gives elevation 150 and thickness -50.
                        objPoly.Thickness = -(lngMax.Z - lngMin.Z)
                        objPoly.Closed = True

                        ' The outline is appended to model space and then handed to the
                        ' transaction.
                        mySpace.AppendEntity(objPoly)
                        tDraw.AddNewlyCreatedDBObject(objPoly, True)

                        ' GeometricExtents covers the outline including its thickness, and it is
                        ' merged into the running total.
                        extAll.AddExtents(objPoly.GeometricExtents)

                        ' The first label line is the file name with its extension.
                        Dim strText As String =
                            Path.GetFileNameWithoutExtension(strFile) & Path.GetExtension(strFile)

                        ' The LAS version line is built from the header's major and minor numbers.
                        strText &=
                            vbCrLf & "LAS " & lazFile.header.version_major & "." & lazFile.header.version_minor & " Format"

                        If lazFile.header.file_creation_year > 0 Then
                            ' The header day is added as days after January 1 of the creation
                            ' year. A year of zero means no date, and the line is left out.
                            strText &= vbCrLf & "DATE: " & New Date(CInt(lazFile.header.file_creation_year), 1, 1).AddDays(lazFile.header.file_creation_day)
                        End If

                        ' The PROJ line appears only when the file has a code.
                        If GenStrings.IsValid(strLasCs) Then strText &= vbCrLf & "PROJ: " & strLasCs

                        ' Width, height and depth are the box sizes to two decimals. For example,
                        ' X from 1000 to 2000 gives "1000.00w".
                        Dim strWdth As String = Format(lngMax.X - lngMin.X, "0.00")
                        Dim strHegt As String = Format(lngMax.Y - lngMin.Y, "0.00")
                        Dim strDpth As String = Format(lngMax.Z - lngMin.Z, "0.00")

                        strText &= vbCrLf & "(" & strWdth & "w " & strHegt & "h " & strDpth & "d)"

                        ' The elevation range line is left out for a flat box.
                        If (lngMax.Z - lngMin.Z) > 0 Then
                            strText &= vbCrLf & Format(lngMin.Z, "0.00") & " to " & Format(lngMax.Z, "0.00")
                        End If


                        ' With no point records, the total and the class breakdown are both left
                        ' out.
                        If lngRecs > 0 Then

                            strText &= vbCrLf & Format(lngRecs, "0") & " Total Points"

                            ' Counting classes reads every point record, which is what makes this
                            ' option slower than reading headers alone.
                            If blnCount Then

                                ' ----------------------------------------------------
                                ' Get Class Breakdown Counts if Necessary
                                ' ----------------------------------------------------

                                Dim lstCnts As New SortedDictionary(Of Byte, UInt32)
                                ' Counts points that have any color.
                                Dim lngCols As UInt32 = 0

                                ' 100 steps match the whole-number percentage.
                                ProgressInit(ActEdt, "Analyzing: ", 100)

                                ' Reads exactly the record count found above, starting from the
                                ' first record after open_reader.
                                For pntNum As Integer = 0 To lngRecs - 1

                                    lazFile.read_point()
                                    ' Each class is added on first sight with a count of 1 and
                                    ' incremented after that.
                                    If Not lstCnts.ContainsKey(lazFile.point.classification) Then
                                        lstCnts.Add(lazFile.point.classification, 1)
                                    Else
                                        lstCnts(lazFile.point.classification) += 1
                                    End If

                                    ' The color channels of the current point.
                                    Dim binKey1 As UInt16() = lazFile.point.rgb
                                    ' The channels are widened to Long before they are added, so
                                    ' three 16-bit values near 65535 cannot overflow. Any point
                                    ' with a nonzero channel counts as colored.
                                    If CLng(binKey1(0)) + CLng(binKey1(1)) + CLng(binKey1(2)) > 0 Then lngCols += 1

                                    ' PROGRESS INDICATOR
                                    Dim pctDone As Integer = CInt((pntNum / lngRecs) * 100)
                                    ' The bar is bumped only when the percentage changes.
                                    If Not pctDone = prvCol Then
                                        ProgressBump(ActEdt)
                                        prvCol = pctDone
                                        GenSystem.DoEvents()
                                    End If

                                Next

                                ' Stops the bar for this file.
                                ProgressStop(ActEdt)

                                ' SortedDictionary returns classes in ascending order, so the
                                ' label lists them lowest first. Each line shows the count, the
                                ' class name from CldClassString and the class number.
                                For Each kvpClas As KeyValuePair(Of Byte, UInt32) In lstCnts
                                    strText &= vbCrLf & kvpClas.Value & " " & CloudSupport.CldClassString(kvpClas.Key) & " (" & kvpClas.Key & ")"
                                Next

                                ' The colored-point count is the last label line.
                                strText &= vbCrLf & "(" & Format(lngCols, "0") & ") Colored Points"

                            End If

                        End If

                        ' The label is an MText entity.
                        Dim objText As New MText
                        objText.SetDatabaseDefaults()
                        ' Middle-center attachment places the center of the text on Location.
                        objText.Attachment = AttachmentPoint.MiddleCenter

                        ' The label is centered in X, Y and Z of the tile extents, so with
                        ' middle-center attachment it stays centered after scaling.
                        Dim dblPY As Double = lngMin.Y + ((lngMax.Y - lngMin.Y) * 0.5)
                        Dim dblPX As Double = lngMin.X + ((lngMax.X - lngMin.X) * 0.5)
                        Dim dblPZ As Double = lngMin.Z + ((lngMax.Z - lngMin.Z) * 0.5)

                        ' Location is the center of the tile box.
                        objText.Location = New Point3d(dblPX, dblPY, dblPZ)
                        ' "\P" is the MText paragraph break, so each line of the built text
                        ' becomes its own paragraph.
                        objText.Contents = strText.Replace(vbCrLf, "\P")

                        ' The text is added to the drawing before ActualWidth is read for scaling.
                        mySpace.AppendEntity(objText)
                        tDraw.AddNewlyCreatedDBObject(objText, True)

                        ' The label is scaled about its middle-center location until its width is
                        ' 75% of the tile width. For example, a 1000-wide tile with 250-wide text
                        ' gives a factor of 3.
                        Dim dblScal As Double = ((lngMax.X - lngMin.X) / objText.ActualWidth) * 0.75
                        ' The label is scaled about its own location, so its center stays in
                        ' place.
                        objText.TransformBy(Matrix3d.Scaling(dblScal, objText.Location))

                        ' The smallest label height across all tiles is kept, so every label can
                        ' be set to one common size below.
                        dblHgt = Math.Min(dblHgt, objText.TextHeight)

                        ' The id is kept for the height pass after the loop.
                        lstText.Add(objText.ObjectId)

                        ' Closing after each file lets the same object open the next one.
                        lazFile.close_reader()

                        ' The file's record count is added to the grand total.
                        lngPnts += lngRecs
                        ' Advances the status count.
                        intDone += 1

                    Next

                    ' Clears the status line.
                    SetStatus(ActEdt, "")

                    ' Heights are made equal only when the smallest label is taller than 1.0;
                    ' otherwise each label keeps its own scaled height.
                    If dblHgt > 1.0# Then
                        For Each idText As ObjectId In lstText
                            ' Each label is reopened for write in the same transaction.
                            Dim objText As MText = idText.GetObject(OpenMode.ForWrite)
                            objText.TextHeight = dblHgt
                        Next
                    End If

                    ' Commits the outlines and labels together.
                    tDraw.Commit()

                End Using

                Dim dblWest As Double = extAll.MinPoint.X - ((extAll.MaxPoint.X - extAll.MinPoint.X) * 0.05)
                Dim dblSout As Double = extAll.MinPoint.Y - ((extAll.MaxPoint.Y - extAll.MinPoint.Y) * 0.05)
                Dim dblEast As Double = extAll.MaxPoint.X + ((extAll.MaxPoint.X - extAll.MinPoint.X) * 0.05)
                Dim dblNort As Double = extAll.MaxPoint.Y + ((extAll.MaxPoint.Y - extAll.MinPoint.Y) * 0.05)

                ' The view is zoomed to the combined outline extents, with a 0.05 factor passed to
                ' ZoomWindow.
                ZoomWindow(ActEdt, extAll.MinPoint, extAll.MaxPoint, 0.05!)

                ' Echoes the grand total of point records.
                EchoString(ActEdt, "DS> Grand Total (All Files) = " & lngPnts.ToString & " Points", True)

            End If

        End If

    End Sub


    ''' <summary>
    ''' Loads a point index, then offers draping, profiles and spot elevations until eXit or cancel.
    ''' </summary>
    Public Sub ExtractOpts()

        SetCommandHelp(ActEdt, "")

        ' The search radius and the profile interval are stored under this key.
        Dim csRegKey As String = "SurLidExt"

        ' A single file is chosen.
        Using dlgFile As New OpenFileDialog
            dlgFile.Filter = "All Supported Formats|*.las;*.laz|Lidar Format File (*.las)|*.las|Lidar Compressed File (*.laz)|*.laz"
            dlgFile.Title = "Select Lidar File"

            If dlgFile.ShowDialog = DialogResult.OK Then

                Dim csSource As String = dlgFile.FileName

                ' A cache file with a .tmp extension next to the source is loaded whenever it
                ' exists. It is not compared with the source, so it must be deleted to rebuild the
                ' index after the source changes.
                Using ptsList As New IndexedPointList
                    ' For example, tile.laz gives tile.tmp in the same folder.
                    Dim strCache As String = Path.ChangeExtension(csSource, ".tmp")

                    If File.Exists(strCache) Then

                        Dim timStart As DateTime = Now()

                        EchoString(ActEdt, "DS> Loading Cached Data ... ", False)
                        GenSystem.DoEvents()

                        ' BinaryRead loads the index from the cache file.
                        ptsList.BinaryRead(strCache)

                        EchoString(ActEdt, "DS> Loading Cached Data ... " & Now.Subtract(timStart).TotalSeconds.ToString("0.0000 Seconds"), True)

                    Else

                        Dim timStart As DateTime = Now()

                        EchoString(ActEdt, "DS> Building Data Index ... ", False)
                        GenSystem.DoEvents()

                        ' The reader is used only to build the index.
                        Using lazFile As New LidarReader

                            If lazFile.Open(csSource) Then
                                ' All coordinates are read at once.
                                ptsList.AddList(lazFile.AllPointCoords)
                                ' Classes are attached in the same order as the coordinates.
                                ptsList.SetTypeData(lazFile.AllPointClass)
                                ' Audit runs before the cache is written, so the cache holds the
                                ' list as it stands after Audit.
                                ptsList.Audit()
                            End If

                            ' Closed whether or not the file opened.
                            lazFile.Close()

                        End Using

                        ' The cache is written even when the source failed to open, in which case
                        ' it holds whatever the list has.
                        ptsList.BinaryWrite(strCache)

                        EchoString(ActEdt, "DS> Building Data Index ... " & Now.Subtract(timStart).TotalSeconds.ToString("0.0000 Seconds"), True)

                    End If


                    ' Class 2 is active when the loop starts.
                    Dim intClass As Integer = 2

                    ' Ends the loop when set by eXit, Enter or Cancel.
                    Dim blnStop As Boolean = False

                    Do While Not blnStop

                        ' The class is set again on every pass, so a class change applies to every
                        ' query after it.
                        ptsList.PointType = intClass

                        ' Echoes the active class on every pass.
                        EchoString(ActEdt, String.Format("DS> Current Class: {0}", intClass), True)

                        Dim prnOpts As New PromptKeywordOptions(vbCrLf & "DS> Primary Option:")
                        ' AllowNone lets Enter be taken as an answer.
                        prnOpts.AllowNone = True
                        prnOpts.Keywords.Add("Class")
                        prnOpts.Keywords.Add("Drape")
                        prnOpts.Keywords.Add("Profile")
                        prnOpts.Keywords.Add("Spots")
                        prnOpts.Keywords.Add("eXit")
                        ' Pressing Enter takes the default eXit, and Cancel also ends the loop.
                        prnOpts.Keywords.Default = "eXit"
                        Dim prsOpts As PromptResult = ActEdt().GetKeywords(prnOpts)

                        ' OK and None both run the Select Case. The Cancel branch below ends the
                        ' loop.
                        If (prsOpts.Status = PromptStatus.OK) Or (prsOpts.Status = PromptStatus.None) Then

                            Select Case prsOpts.StringResult

                                Case "Class"
                                    Dim prnClas As New PromptIntegerOptions(vbCrLf & "DS> Active Class:")
                                    ' Zero is not accepted here, so class 0 cannot be made the
                                    ' active class.
                                    prnClas.AllowZero = False
                                    prnClas.AllowNegative = False
                                    ' The current class is offered as the default.
                                    prnClas.DefaultValue = intClass
                                    Dim prsClas As PromptIntegerResult = ActEdt().GetInteger(prnClas)
                                    ' Only an OK result changes the class. The change takes effect
                                    ' on the next pass.
                                    If prsClas.Status = PromptStatus.OK Then intClass = prsClas.Value


                                Case "Drape"

                                    ActEdt.WriteMessage("DS> Select Objects ...")
                                    ' No filter is set. SupExtTransform.GetPoints decides each
                                    ' object's points.
                                    Dim prsObjcts As PromptSelectionResult = ActEdt.GetSelection

                                    If prsObjcts.Status = PromptStatus.OK Then

                                        Dim prnSrch As New PromptDoubleOptions(vbCrLf & "DS> Search Radius:")
                                        prnSrch.AllowNone = True
                                        ' The default radius is read with 20.0 as the fallback.
                                        ' Profile and Picked share the same stored value.
                                        prnSrch.DefaultValue = GenRegistry.RegGetValue("C3DTools", csRegKey, "SrcRad", 20.0#)
                                        Dim prsSrch As PromptDoubleResult = ActEdt.GetDouble(prnSrch)

                                        ' Only OK drapes. Enter or Cancel skips the drape.
                                        If prsSrch.Status = PromptStatus.OK Then

                                            Dim timStart As DateTime = Now
                                            ' The radius is stored before draping starts.
                                            GenRegistry.RegPutValue("C3DTools", csRegKey, "SrcRad", prsSrch.Value)

                                            EchoString(ActEdt, "DS> Draping Objects ... ", False)
                                            GenSystem.DoEvents()

                                            ' All draped objects change in this transaction and
                                            ' are committed together.
                                            Using tsTran As Transaction = ActDbs.TransactionManager.StartTransaction()

                                                Dim idList As New List(Of ObjectId)(prsObjcts.Value.GetObjectIds)

                                                ' One bump per object.
                                                ProgressInit(ActEdt, "Evaluating:", idList.Count)

                                                For Each objID As ObjectId In idList

                                                    ' Opened for write because its points are replaced.
                                                    Dim objEnt As Entity = objID.GetObject(OpenMode.ForWrite)
                                                    Dim lstPnts As List(Of Point3d) = SupExtTransform.GetPoints(objEnt.ObjectId)
                                                    ' Sized to the point count, one output point per
                                                    ' input point.
                                                    Dim lstLocs As New List(Of Point3d)(lstPnts.Count)
                                                    For Each pntGrnd As Point3d In lstPnts
                                                        ' Each vertex moves to the cloud point found within
                                                        ' the search radius. When none is found, the vertex
                                                        ' keeps its original position.
                                                        Dim pntSurf As Point3d = ptsList.PointAt(pntGrnd, prsSrch.Value)
                                                        If SupExtPoint3d.IsValid(pntSurf) Then
                                                            lstLocs.Add(pntSurf)
                                                        Else
                                                            lstLocs.Add(pntGrnd)
                                                        End If
                                                    Next
                                                    ' SupExtTransform.SetPoints writes the new list back
                                                    ' to the object in the same order GetPoints returned
                                                    ' it.
                                                    SupExtTransform.SetPoints(objEnt.ObjectId, lstLocs, 1.0#)

                                                    ' Bumps once per object.
                                                    ProgressBump(ActEdt)

                                                Next

                                                ProgressStop(ActEdt)

                                                ' Commits every draped object at once.
                                                tsTran.Commit()

                                            End Using

                                            EchoString(ActEdt, "DS> Draping Objects ... " & Now.Subtract(timStart).TotalSeconds.ToString("0.0000 Seconds"), True)
                                            GenSystem.DoEvents()

                                        End If

                                    End If

                                Case "Profile"

                                    Dim prnFrst As New PromptPointOptions(vbCrLf & "DS> First Point:")
                                    Dim prsFrst As PromptPointResult = ActEdt().GetPoint(prnFrst)

                                    If prsFrst.Status = PromptStatus.OK Then

                                        ' The second point is rubber-banded from the first.
                                        Dim prnSecnd As New PromptPointOptions(vbCrLf & "DS> First Point:")
                                        prnSecnd.BasePoint = prsFrst.Value
                                        prnSecnd.UseBasePoint = True
                                        Dim prsSecnd As PromptPointResult = ActEdt().GetPoint(prnSecnd)
                                        If prsSecnd.Status = PromptStatus.OK Then

                                            Dim prnStep As New PromptDoubleOptions(vbCrLf & "DS> Sample Interval:")
                                            ' The default interval is read with 50.0 as the
                                            ' fallback.
                                            prnStep.DefaultValue = GenRegistry.RegGetValue("C3DTools", csRegKey, "ProInt", 50.0#)
                                            Dim prsStep As PromptDoubleResult = ActEdt().GetDouble(prnStep)

                                            If prsStep.Status = PromptStatus.OK Then

                                                Dim prnSrch As New PromptDistanceOptions(vbCrLf & "DS> Search Radius:")
                                                prnSrch.AllowNone = True
                                                prnSrch.DefaultValue = GenRegistry.RegGetValue("C3DTools", csRegKey, "SrcRad", 20.0#)
                                                ' The radius is asked as a distance, so it can be
                                                ' typed or picked.
                                                Dim prsSrch As PromptDoubleResult = ActEdt().GetDistance(prnSrch)

                                                If prsSrch.Status = PromptStatus.OK Then

                                                    GenRegistry.RegPutValue("C3DTools", csRegKey, "SrcRad", prsSrch.Value)
                                                    ' Both values are stored only after every prompt
                                                    ' succeeds.
                                                    GenRegistry.RegPutValue("C3DTools", csRegKey, "ProInt", prsStep.Value)

                                                    Dim pntsGrid As New List(Of Point2d)
                                                    ' The azimuth from the first pick to the second sets
                                                    ' the profile direction.
                                                    Dim dblAzim As Double = SupExtMath.Azimuth(prsFrst.Value, prsSecnd.Value)
                                                    ' The picked distance is passed to RoundBy with the
                                                    ' sample interval, and samples run from station 0 to
                                                    ' that distance in steps of the interval.
                                                    Dim dblDist As Double = GenDouble.RoundBy(SupExtMath.Distance(prsFrst.Value, prsSecnd.Value, False), prsStep.Value)

                                                    ' The station runs from 0 to the rounded distance in
                                                    ' steps of the interval. For example, interval 50
                                                    ' and a rounded distance of 200 give stations 0, 50,
                                                    ' 100, 150 and 200.
                                                    For dblAcum As Double = 0.0# To dblDist Step prsStep.Value

                                                        ' The sample location lies at this station along the
                                                        ' line from the first pick.
                                                        Dim pntStep As Point3d = SupExtMath.PntPolar(prsFrst.Value, dblAzim, dblAcum, 0.0#)
                                                        ' PointAt looks for a cloud point within the radius
                                                        ' of the sample.
                                                        Dim pntGrid As Point3d = ptsList.PointAt(pntStep, prsSrch.Value)

                                                        If SupExtPoint3d.IsValid(pntGrid) Then

                                                            ' Profile points are stored as station and
                                                            ' elevation, not plan coordinates. An identical pair
                                                            ' is drawn and stored only once.
                                                            Dim pnt2DCol As New Point2d(dblAcum, pntGrid.Z)

                                                            If Not pntsGrid.Contains(pnt2DCol) Then
                                                                ' A temporary dot marks each sample that was found.
                                                                DrawDot(ActEdt, pntGrid, 5)
                                                                pntsGrid.Add(pnt2DCol)
                                                            End If

                                                        End If

                                                    Next

                                                    ' The profile block and its reference are created in
                                                    ' this transaction.
                                                    Using tsTran As Transaction = ActDbs.TransactionManager.StartTransaction

                                                        Dim mySpace As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

                                                        ' -----------------------------------
                                                        ' Audit and Load Proper Linetypes
                                                        ' -----------------------------------
                                                        BlockAudit(ActDbs)

                                                        ' ----------------------------------------
                                                        ' Draw the objects and get return
                                                        ' values on the location of the title
                                                        ' block and all of the text adjustments
                                                        ' ----------------------------------------
                                                        Dim strKey As String = DateTimeKey(Nothing)

                                                        ' The bounds start at extreme values, so the first
                                                        ' point sets all four.
                                                        Dim xMin As Double = Double.MaxValue
                                                        Dim xMax As Double = Double.MinValue
                                                        Dim yMin As Double = Double.MaxValue
                                                        Dim yMax As Double = Double.MinValue

                                                        For Each ptGrid As Point2d In pntsGrid
                                                            xMin = Math.Min(xMin, ptGrid.X)
                                                            xMax = Math.Max(xMax, ptGrid.X)
                                                            yMin = Math.Min(yMin, ptGrid.Y)
                                                            yMax = Math.Max(yMax, ptGrid.Y)
                                                        Next

                                                        ' The grid and text layers are named from the key,
                                                        ' with color index 8 for the grid and 7 for the
                                                        ' text.
                                                        LayerAdd(ActDbs, strKey & "-GRID", 8)
                                                        LayerAdd(ActDbs, strKey & "-TEXT", 7)


                                                        ' The grid bounds are rounded with twice the sample
                                                        ' interval, negative for the lower corner and
                                                        ' positive for the upper, so the profile sits inside
                                                        ' a margin.
                                                        Dim dblExp As Double = prsStep.Value * 2.0#
                                                        Dim pntLower As New Point3d(GenDouble.RoundBy(xMin, -dblExp), GenDouble.RoundBy(yMin, -dblExp), 0.0#)
                                                        Dim pntUpper As New Point3d(GenDouble.RoundBy(xMax, +dblExp), GenDouble.RoundBy(yMax, +dblExp), 0.0#)

                                                        ' The drawing routines are keyed by strKey, the same
                                                        ' key used for the layers and later for the block
                                                        ' name.
                                                        ComDrawing.DrawInit(strKey, 1.0#)
                                                        ' The text size comes from the editor.
                                                        ComDrawing.DrawSetParms(strKey & "-GRID", strKey & "-TEXT", SupExtEditor.TextSize(ActEdt))
                                                        ComDrawing.DrawGrid(strKey, pntLower, pntUpper, New Point3d(10, 10, 0))
                                                        ' The profile is drawn in the current color index.
                                                        ComDrawing.DrawView(strKey, pntsGrid, ActDbs.Cecolor.ColorIndex, ObjectId.Null, "Continuous")

                                                        ' Lets the screen update before the pick.
                                                        GenSystem.DoEvents()

                                                        Dim prnLowr As New PromptPointOptions(vbCrLf & "DS> Pick Lower Left Point:")
                                                        ' The picked point is where the profile block is
                                                        ' placed.
                                                        Dim prsLowr As PromptPointResult = ActEdt().GetPoint(prnLowr)

                                                        If prsLowr.Status = PromptStatus.OK Then

                                                            ' The block table is read to find the block created
                                                            ' under the key.
                                                            Dim blocks As BlockTable = DirectCast(ActDbs.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)

                                                            Dim block As BlockTableRecord = CType(blocks(strKey).GetObject(OpenMode.ForRead, False), BlockTableRecord)

                                                            ' A reference to the block named by the key is
                                                            ' placed at the picked point.
                                                            Using objView As New BlockReference(prsLowr.Value, blocks(strKey))

                                                                objView.SetDatabaseDefaults()
                                                                ' The block is inserted at unit scale.
                                                                objView.ScaleFactors = New Scale3d(1, 1, 1)

                                                                mySpace.AppendEntity(objView)
                                                                ' The reference is handed to the transaction.
                                                                tsTran.AddNewlyCreatedDBObject(objView, True)

                                                            End Using


                                                        End If

                                                        ' Save ad close the transaction
                                                        tsTran.Commit()

                                                    End Using


                                                End If

                                            End If

                                        End If

                                    End If

                                Case "Spots"
                                    Dim prnSecOpts As New PromptKeywordOptions(vbCrLf & "DS> Secondary Option:")
                                    prnSecOpts.AllowNone = True
                                    prnSecOpts.Keywords.Add("Nearest")
                                    prnSecOpts.Keywords.Add("Picked")
                                    ' Picked is the default.
                                    prnSecOpts.Keywords.Default = "Picked"
                                    Dim prsSecOpts As PromptResult = ActEdt().GetKeywords(prnSecOpts)

                                    ' OK or None proceeds.
                                    If (prsSecOpts.Status = PromptStatus.OK) Or (prsSecOpts.Status = PromptStatus.None) Then

                                        Select Case prsSecOpts.StringResult

                                            ' Nearest takes the closest cloud point with no radius
                                            ' limit; Picked below only accepts a point within the
                                            ' search radius.
                                            Case "Nearest"

                                                Dim blnStopx As Boolean = False
                                                ' Points kept for marker creation after the pick
                                                ' loop.
                                                Dim lstPnts As New List(Of Point3d)

                                                While Not blnStopx

                                                    Dim prnNear As New PromptPointOptions(vbCrLf & "DS> Near Point")
                                                    ' Enter ends the pick loop.
                                                    prnNear.AllowNone = True
                                                    Dim prsNear As PromptPointResult = ActEdt().GetPoint(prnNear)

                                                    If prsNear.Status = PromptStatus.OK Then

                                                        ' PointNear finds the cloud point nearest to the
                                                        ' pick.
                                                        Dim pntSurf As Point3d = ptsList.PointNear(prsNear.Value)
                                                        ' An invalid result means nothing was found, and the
                                                        ' pick is ignored.
                                                        If SupExtPoint3d.IsValid(pntSurf) Then
                                                            ' A surface point already collected is not marked
                                                            ' again, so repeated picks that snap to the same
                                                            ' point give one marker.
                                                            If Not lstPnts.Contains(pntSurf) Then
                                                                DrawDot(ActEdt, pntSurf, 5)
                                                                lstPnts.Add(pntSurf)
                                                            End If
                                                        End If

                                                    Else
                                                        blnStopx = True
                                                    End If

                                                End While

                                                If lstPnts.Count > 0 Then

                                                    ' The temporary dots are cleared before markers are
                                                    ' created, so only the markers remain on screen.
                                                    DrawClear(ActEdt)

                                                    Using tsTran As Transaction = ActDbs.TransactionManager.StartTransaction()

                                                        Dim mySpace As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

                                                        For Each pntSpot As Point3d In lstPnts
                                                            ' Each marker's text is the Z to three decimals. For
                                                            ' example, Z 104.2 gives "104.200".
                                                            Dim markIt As ObjectId = GeoMarker.Add(New GeoMarker.MarkerData With
                                                               {.InsPnt = pntSpot, .TxtStr = pntSpot.Z.ToString("0.000"), .NotStr = ""})
                                                        Next

                                                        ' Commits all markers together.
                                                        tsTran.Commit()

                                                    End Using

                                                End If

                                            Case "Picked"


                                                Dim prnDist As New PromptDistanceOptions(vbCrLf & "DS> Search Radius:")
                                                prnDist.AllowNone = True
                                                ' The default radius is the same stored value Drape
                                                ' and Profile use.
                                                prnDist.DefaultValue = GenRegistry.RegGetValue("C3DTools", csRegKey, "SrcRad", 20.0#)
                                                Dim prsDist As PromptDoubleResult = ActEdt().GetDistance(prnDist)

                                                If prsDist.Status = PromptStatus.OK Then

                                                    ' The radius is stored for the next run.
                                                    GenRegistry.RegPutValue("C3DTools", csRegKey, "SrcRad", prsDist.Value)

                                                    Dim blnStopy As Boolean = False
                                                    Dim lstPnts As New List(Of Point3d)

                                                    Do While Not blnStopy

                                                        Dim prnNear As New PromptPointOptions(vbCrLf & "DS> Exact Point")
                                                        ' Enter ends the pick loop.
                                                        prnNear.AllowNone = True
                                                        Dim prsNear As PromptPointResult = ActEdt().GetPoint(prnNear)

                                                        If prsNear.Status = PromptStatus.OK Then

                                                            ' PointAt only accepts a cloud point within the
                                                            ' entered radius.
                                                            Dim pntSurf As Point3d = ptsList.PointAt(prsNear.Value, prsDist.Value)
                                                            If SupExtPoint3d.IsValid(pntSurf) Then
                                                                If Not lstPnts.Contains(pntSurf) Then
                                                                    DrawDot(ActEdt, pntSurf, 5)
                                                                    lstPnts.Add(pntSurf)
                                                                End If
                                                            End If

                                                        Else
                                                            blnStopy = True
                                                        End If

                                                    Loop

                                                    If lstPnts.Count > 0 Then

                                                        ' Clears the temporary dots.
                                                        DrawClear(ActEdt)

                                                        Using tsTran As Transaction = ActDbs.TransactionManager.StartTransaction()

                                                            Dim mySpace As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

                                                            For Each pntSpot As Point3d In lstPnts
                                                                ' The markers are made the same way as for Nearest.
                                                                Dim markIt As ObjectId = GeoMarker.Add(New GeoMarker.MarkerData With
                                                               {.InsPnt = pntSpot, .TxtStr = pntSpot.Z.ToString("0.000"), .NotStr = ""})
                                                            Next

                                                            tsTran.Commit()

                                                        End Using

                                                    End If

                                                End If

                                        End Select

                                    End If

                                Case "eXit"
                                    ' eXit ends the loop.
                                    blnStop = True

                            End Select

                        ElseIf prsOpts.Status = PromptStatus.Cancel Then
                            ' Cancel ends the loop.
                            blnStop = True
                        End If

                    Loop

                End Using

            End If

        End Using


    End Sub


    ''' <summary>
    ''' Writes an HTML table summarizing each file, plus a totals row.
    ''' </summary>
    Public Sub ListReport()

        SetCommandHelp(ActEdt, "")

        ' The class-count choice is stored under this key.
        Dim csRegKey As String = "SurLidLst"

        Dim dlgFile As New OpenFileDialog
        dlgFile.Filter = "All Supported Formats|*.las;*.laz|Lidar Format File (*.las)|*.las|Lidar Compressed File (*.laz)|*.laz"
        dlgFile.Title = "Select Lidar Files"
        ' Several files can be reported together.
        dlgFile.Multiselect = True

        If dlgFile.ShowDialog = DialogResult.OK Then

            Dim prnCount As New PromptKeywordOptions(vbCrLf & "DS> Include Point Class Counts (Slower)")
            prnCount.AllowNone = True
            prnCount.Keywords.Add("Yes")
            prnCount.Keywords.Add("No")
            ' The saved choice is offered as the default.
            prnCount.Keywords.Default = GenRegistry.RegGetValue("C3DTools", csRegKey, "IncCls", "Yes")
            Dim prsCount As PromptResult = ActEdt().GetKeywords(prnCount)

            ' OK and None both continue.
            If (prsCount.Status = PromptStatus.OK) Or (prsCount.Status = PromptStatus.None) Then

                Dim extAll As New Extents3d
                ' Only "Yes" turns counting on.
                Dim blnCount As Boolean = IIf(prsCount.StringResult = "Yes", True, False)
                ' Times the whole evaluation.
                Dim timStart As DateTime = Now
                GenRegistry.RegPutValue("C3DTools", csRegKey, "IncCls", prsCount.StringResult)

                ' The report folder comes from the first file as selected, before sorting.
                ' LidarReport.htm in that folder is overwritten each run.
                Dim strPath As String = Path.GetDirectoryName(dlgFile.FileNames(0))

                ' Every text cell is wrapped in a font tag that uses the font settings in
                ' MapDefault.
                Dim strBeg1 As String = "<font face='" & MapDefault.HtmFntNam & "' size='" & MapDefault.HtmFntSiz & "'>"
                Dim strEnd1 As String = "</font>"
                ' Header and data cells wrap their content in the font tag, with a non-breaking
                ' space on each side.
                Dim strBeg2 As String = "<th>" & strBeg1 & "&nbsp;"
                Dim strEnd2 As String = "&nbsp;" & strEnd1 & "</th>"
                Dim strBeg3 As String = "<td>" & strBeg1 & "&nbsp;"
                Dim strEnd3 As String = "&nbsp;" & strEnd1 & "</td>"

                ' Starts with room for 100000 characters and grows past that when needed.
                Dim sbReport As New StringBuilder(100000)
                ' Page colors come from MapDefault.
                sbReport.Append("<html><body style='background-color: " & MapDefault.HtmBakCol & "; color: " & MapDefault.HtmForCol & ";'>")
                sbReport.Append("<title>Lidar File Report</title>")

                sbReport.Append(strBeg1 & "<b>Lidar File Report</b>" & strEnd1 & "<br><br>")

                sbReport.Append("<table style='border-collapse: collapse' border='1' bordercolor='" & MapDefault.HtmBdrCol & "' cellpadding='2'>")

                sbReport.Append("<tr>")
                ' Replace on the opening tag right-aligns the label cell.
                sbReport.Append(strBeg3.Replace("<td>", "<td align='right'>") & "Path:" & strEnd3)
                sbReport.Append(strBeg3 & strPath & strEnd3)
                sbReport.Append("</tr>")

                sbReport.Append("<tr>")
                sbReport.Append(strBeg3.Replace("<td>", "<td align='right'>") & "Date:" & strEnd3)
                ' The report date in the current culture's format.
                sbReport.Append(strBeg3 & Now.ToString & strEnd3)
                sbReport.Append("</tr>")

                sbReport.Append("</table>")

                sbReport.Append("<br>")

                ' The main table of files.
                sbReport.Append("<table style='border-collapse: collapse' border='1' bordercolor='" & MapDefault.HtmBdrCol & "' cellspacing='0' cellpadding='2'>")

                sbReport.Append("<tr>")
                ' The header order must match the per-file row and the totals row.
                sbReport.Append(strBeg2 & "Name" & strEnd2)
                sbReport.Append(strBeg2 & "Size" & strEnd2)
                sbReport.Append(strBeg2 & "Date" & strEnd2)
                sbReport.Append(strBeg2 & "Vers" & strEnd2)
                sbReport.Append(strBeg2 & "Flight" & strEnd2)
                sbReport.Append(strBeg2 & "Points" & strEnd2)
                sbReport.Append(strBeg2 & "CrdSys" & strEnd2)
                sbReport.Append(strBeg2 & "NorMin" & strEnd2)
                sbReport.Append(strBeg2 & "EasMin" & strEnd2)
                sbReport.Append(strBeg2 & "NorMax" & strEnd2)
                sbReport.Append(strBeg2 & "EasMax" & strEnd2)
                sbReport.Append(strBeg2 & "ElvMin" & strEnd2)
                sbReport.Append(strBeg2 & "ElvMax" & strEnd2)
                ' The class column is added only when counting, matching the rows.
                If blnCount Then sbReport.Append(strBeg2 & "Classifications" & strEnd2)
                sbReport.Append("</tr>")

                ' 64-bit totals hold sums across many files.
                Dim lngBytesAll As UInt64 = 0
                Dim lngPointsAll As UInt64 = 0

                ' Counts summed across files for the totals row.
                Dim kvpClassGrand As New SortedDictionary(Of Byte, UInt32)

                EchoString(ActEdt, "DS> Evaluating Selected Files ... ", False)
                GenSystem.DoEvents()

                ' One step per file.
                ProgressInit(ActEdt, "Evaluating:", dlgFile.FileNames.Length)

                ' The names are copied so they can be sorted.
                Dim lstFiles As New List(Of String)(dlgFile.FileNames)

                ' Rows come out in sorted path order, not selection order.
                lstFiles.Sort()

                For Each strFile As String In lstFiles

                    ' FileInfo supplies the size and the last write time.
                    Dim fiFile As New FileInfo(strFile)

                    ' The coordinate code for the CrdSys column.
                    Dim strCgeo As String = Project.FindProjection(strFile)

                    Using lazFile As New LidarReader

                        ' Holds the class breakdown HTML. It stays empty when not counting.
                        Dim strProj As String = ""

                        If lazFile.Open(strFile) Then

                            ' The header extents of this file.
                            Dim extFile As Extents3d = lazFile.Extents

                            ' Only files that open add to the totals.
                            extAll.AddExtents(extFile)

                            ' Class counts are gathered only when requested and the file has
                            ' points; an empty file still gets a row.
                            If Not lazFile.PointCount <= 0 AndAlso blnCount Then

                                ' ----------------------------------------------------
                                ' Get Class Breakdown Counts if Necessary
                                ' ----------------------------------------------------

                                Dim kvpClassFile As New SortedDictionary(Of Byte, UInt32)

                                ' Reads every record of the file.
                                For intPnt As Integer = 0 To lazFile.PointCount - 1

                                    lazFile.GetPoint()
                                    ' Each class is added on first sight with a count of 1.
                                    If Not kvpClassFile.ContainsKey(lazFile.Classification) Then
                                        kvpClassFile.Add(lazFile.Classification, 1)
                                    Else
                                        kvpClassFile(lazFile.Classification) += 1
                                    End If
                                Next

                                For Each kvpClass As KeyValuePair(Of Byte, UInt32) In kvpClassFile

                                    ' A <br> separates entries after the first.
                                    strProj &= IIf(strProj.Length > 0, "<br>", "")
                                    ' For example, 1500 points of class 2 give "1500", the class
                                    ' name with its spaces as &nbsp;, and "(2)", joined by
                                    ' non-breaking spaces, so an entry never wraps.
                                    strProj &= kvpClass.Value & "&nbsp;" & CloudSupport.CldClassString(kvpClass.Key).Replace(" ", "&nbsp;") & "&nbsp;(" & kvpClass.Key & ")"

                                    ' Per-file counts are also added into the grand totals shown
                                    ' in the last row.
                                    If Not kvpClassGrand.ContainsKey(kvpClass.Key) Then
                                        kvpClassGrand.Add(kvpClass.Key, kvpClass.Value)
                                    Else
                                        kvpClassGrand(kvpClass.Key) += kvpClass.Value
                                    End If

                                Next

                            End If

                            sbReport.Append("<tr>")
                            ' The name cell is top-aligned so it lines up with a multi-line class
                            ' cell.
                            sbReport.Append(strBeg3.Replace("<td>", "<td valign='top'>") & Path.GetFileName(strFile) & strEnd3)
                            ' The size is in KB. For example, 1536000 bytes shows as 1,500KB.
                            sbReport.Append(strBeg3.Replace("<td>", "<td align='right' valign='top'>") & (fiFile.Length / 1024.0).ToString("N0") & "KB" & strEnd3)
                            ' The file's last write time.
                            sbReport.Append(strBeg3.Replace("<td>", "<td valign='top'>") & fiFile.LastWriteTime.ToString & strEnd3)
                            ' The version as major.minor.
                            sbReport.Append(strBeg3.Replace("<td>", "<td valign='top'>") & lazFile.Version.Major & "." & lazFile.Version.Minor & strEnd3)
                            ' The Flight value as the reader gives it.
                            sbReport.Append(strBeg3.Replace("<td>", "<td valign='top'>") & lazFile.Flight & strEnd3)
                            ' N0 adds thousands separators.
                            sbReport.Append(strBeg3.Replace("<td>", "<td align='right' valign='top'>") & lazFile.PointCount.ToString("N0") & strEnd3)
                            ' The code from FindProjection.
                            sbReport.Append(strBeg3.Replace("<td>", "<td valign='top'>") & strCgeo & strEnd3)
                            ' Northing is Y and Easting is X, so NorMin shows MinPoint.Y and
                            ' EasMin shows MinPoint.X.
                            sbReport.Append(strBeg3.Replace("<td>", "<td align='right' valign='top'>") & extFile.MinPoint.Y.ToString("0.00") & strEnd3)
                            sbReport.Append(strBeg3.Replace("<td>", "<td align='right' valign='top'>") & extFile.MinPoint.X.ToString("0.00") & strEnd3)
                            sbReport.Append(strBeg3.Replace("<td>", "<td align='right' valign='top'>") & extFile.MaxPoint.Y.ToString("0.00") & strEnd3)
                            sbReport.Append(strBeg3.Replace("<td>", "<td align='right' valign='top'>") & extFile.MaxPoint.X.ToString("0.00") & strEnd3)
                            sbReport.Append(strBeg3.Replace("<td>", "<td align='right' valign='top'>") & extFile.MinPoint.Z.ToString("0.00") & strEnd3)
                            sbReport.Append(strBeg3.Replace("<td>", "<td align='right' valign='top'>") & extFile.MaxPoint.Z.ToString("0.00") & strEnd3)
                            ' The spacing entities are stripped from this cell because its content
                            ' already has its own line breaks and spacing.
                            If blnCount Then sbReport.Append(strBeg3.Replace("<td>", "<td valign='top'>").Replace("&nbsp;", "") & strProj & strEnd3.Replace("&nbsp;", ""))
                            ' Closes the file's row.
                            sbReport.Append("</tr>")

                            ' The file size is added to the total bytes.
                            lngBytesAll += fiFile.Length
                            lngPointsAll += lazFile.PointCount

                        Else
                            ' A file that fails to open adds no row, no bytes, no points and no
                            ' extents, but the progress bar still advances.
                            EchoString(ActEdt, "DS> Error Reading [" & strFile & "] !!!", True)
                        End If

                        ' Closed whether or not the file opened.
                        lazFile.Close()

                    End Using

                    ' One bump per file.
                    ProgressBump(ActEdt)
                    GenSystem.DoEvents()

                Next

                ProgressStop(ActEdt)

                ' The totals row must keep the same column order as the header: blank cells stand
                ' where a total makes no sense.
                sbReport.Append("<tr>")
                ' The Name column is left blank.
                sbReport.Append("<td>&nbsp;</td>")
                ' The total size in KB, with the same formula as each row.
                sbReport.Append(strBeg3.Replace("<td>", "<td align='right' valign='top'>") & (lngBytesAll / 1024.0).ToString("N0") & "KB" & strEnd3)
                ' Date, Vers and Flight are left blank.
                sbReport.Append("<td>&nbsp;</td>")
                sbReport.Append("<td>&nbsp;</td>")
                sbReport.Append("<td>&nbsp;</td>")
                ' The total point count.
                sbReport.Append(strBeg3.Replace("<td>", "<td align='right' valign='top'>") & lngPointsAll.ToString("N0") & strEnd3)
                ' CrdSys is left blank.
                sbReport.Append("<td>&nbsp;</td>")
                ' The combined extents of the files that opened.
                sbReport.Append(strBeg3.Replace("<td>", "<td align='right' valign='top'>") & extAll.MinPoint.Y.ToString("0.00") & strEnd3)
                sbReport.Append(strBeg3.Replace("<td>", "<td align='right' valign='top'>") & extAll.MinPoint.X.ToString("0.00") & strEnd3)
                sbReport.Append(strBeg3.Replace("<td>", "<td align='right' valign='top'>") & extAll.MaxPoint.Y.ToString("0.00") & strEnd3)
                sbReport.Append(strBeg3.Replace("<td>", "<td align='right' valign='top'>") & extAll.MaxPoint.X.ToString("0.00") & strEnd3)
                sbReport.Append(strBeg3.Replace("<td>", "<td align='right' valign='top'>") & extAll.MinPoint.Z.ToString("0.00") & strEnd3)
                sbReport.Append(strBeg3.Replace("<td>", "<td align='right' valign='top'>") & extAll.MaxPoint.Z.ToString("0.00") & strEnd3)


                ' Class totals appear only when counting.
                If blnCount Then

                    Dim strProj As String = ""

                    For Each kvpClass As KeyValuePair(Of Byte, UInt32) In kvpClassGrand

                        strProj &= IIf(strProj.Length > 0, "<br>", "")
                        ' Uses the same entry format as the per-file cell.
                        strProj &= kvpClass.Value & "&nbsp;" & CloudSupport.CldClassString(kvpClass.Key).Replace(" ", "&nbsp;") & "&nbsp;(" & kvpClass.Key & ")"

                    Next

                    ' &nbsp; is stripped as in the per-file class cell.
                    sbReport.Append(strBeg3.Replace("<td>", "<td valign='top'>").Replace("&nbsp;", "") & strProj & strEnd3.Replace("&nbsp;", ""))
                End If

                sbReport.Append("</tr>")
                ' Closes the table.
                sbReport.Append("</table>")
                sbReport.Append("</body></html>")

                EchoString(ActEdt, "DS> Evaluating Selected Files ... " & Now.Subtract(timStart).TotalSeconds.ToString("0.00 Seconds"), True)
                GenSystem.DoEvents()

                ' The report path lies in the folder of the first selected file.
                Dim strReport As String = strPath & "\LidarReport.htm"

                ' False overwrites any existing file. Encoding.Default is the system's default
                ' code page.
                Using objTextOut As New StreamWriter(strReport, False, Encoding.Default)
                    objTextOut.Write(sbReport.ToString)
                    ' close the stream
                    objTextOut.Close()
                End Using

                ' The report opens in whatever program Windows has for .htm files.
                Process.Start(strReport)

            End If

        End If

    End Sub


    ''' <summary>
    ''' Draws the points of chosen classes inside a picked window as DBPoints, colored by RGB or by
    ''' class.
    ''' </summary>
    Public Sub PlotPoints()

        SetCommandHelp(ActEdt, "")

        ' The warning text is built before anything is read.
        Dim strMessage As String = ""
        ' Every qualifying point becomes a separate DBPoint in model space, so the window and
        ' class filter are the only limits on how many entities are created.
        strMessage &= "Beware that CAD engines tend to slow down significantly and/or become unresponsive or unstable with massive amounts of points.  A separate session is highly recommended." & vbCrLf & vbCrLf
        strMessage &= "Are you sure you want to continue?"

        ' A Yes/No box. Only Yes continues.
        Dim result As MsgBoxResult = MsgBox(strMessage, MsgBoxStyle.YesNo, "Lidar Tools")

        If result = MsgBoxResult.Yes Then

            ' --------------------
            ' Select Lidar Files
            ' --------------------

            Dim dlgFile As New OpenFileDialog
            dlgFile.Filter = "All Supported Formats|*.las;*.laz|Lidar Format File (*.las)|*.las|Lidar Compressed File (*.laz)|*.laz"
            dlgFile.Title = "Select Lidar Files"
            ' Several files may be picked, and all of them contribute points to one plot.
            dlgFile.Multiselect = True

            If dlgFile.ShowDialog = DialogResult.OK Then

                ' The active document's database receives the points.
                Dim dbWork As Database = DocumentManager.MdiActiveDocument.Database

                Dim prnClass As New PromptStringOptions(vbCrLf & "DS> Classes (Comma Separated):")
                ' "2" is offered as the default.
                prnClass.DefaultValue = "2"
                Dim prsClass As PromptResult = ActEdt().GetString(prnClass)

                ' Classes are kept as text and compared as text with each point's class.
                Dim lstClass As New List(Of String)

                ' "*" stands for every class: 0 to 256 are added as text. Otherwise entries are
                ' matched as exact text against the class number, so "2,6" matches classes 2 and
                ' 6, but "2, 6" would not match class 6.
                If prsClass.StringResult = "*" Then
                    For intNum As Integer = 0 To 256
                        lstClass.Add(intNum)
                    Next
                Else
                    ' The entry is split on commas with no trimming.
                    lstClass.AddRange(prsClass.StringResult.Split(","))
                End If

                Dim extSubs As New Extents3d

                ' The window corners are picked in drawing coordinates.
                Dim prnCorne As New PromptPointOptions(vbCrLf & "DS> First Corner:")
                Dim prsCorne As PromptPointResult = ActEdt().GetPoint(prnCorne)

                If prsCorne.Status = PromptStatus.OK Then

                    Dim prnOther As New PromptCornerOptions(vbCrLf & "DS> Other Corner:", prsCorne.Value)
                    ' A rubber-band rectangle is drawn from the first corner.
                    Dim prsOther As PromptPointResult = ActEdt().GetCorner(prnOther)

                    If prsOther.Status = PromptStatus.OK Then

                        ' Starting from the first corner and adding the second gives the right
                        ' minimum and maximum whichever way the window was dragged.
                        extSubs = New Extents3d(prsCorne.Value, prsCorne.Value)
                        extSubs.AddPoint(prsOther.Value)

                        ' Times the collection stage.
                        Dim timStart As DateTime = Now()

                        ' Points to draw, in the order found.
                        Dim pntsPlot As New List(Of Point3d)
                        Dim pntsColn As New Dictionary(Of Integer, Integer) 'Point Index, Class Value
                        ' Both dictionaries are keyed by the point's index in pntsPlot. A point
                        ' appears in at most one of them.
                        Dim pntsColx As New Dictionary(Of Integer, Color) 'Point Index, RGB Value

                        ' The drawing's code, compared with each file's code.
                        Dim csCgeo As String = Project.DwgCodeGet()

                        EchoString(ActEdt, "DS> Collecting Qualifying Points ... ", False)
                        GenSystem.DoEvents()

                        For Each strFile As String In dlgFile.FileNames

                            ' The file's code.
                            Dim strLas As String = Project.FindProjection(strFile)

                            Dim objProj As ProjectX = Nothing

                            ' A transform is built only when both the file and the drawing have a
                            ' coordinate system and the two differ, ignoring case. Otherwise
                            ' coordinates are used as read.
                            If GenStrings.IsValid(strLas) AndAlso GenStrings.IsValid(csCgeo) Then
                                If Not strLas.ToUpper.Equals(csCgeo.ToUpper) Then
                                    objProj = New ProjectX(strLas, csCgeo)
                                End If
                            End If


                            ' A new LASzip reader is created for each file.
                            Dim lasFile As New LASzip.Net.laszip

                            ' The header is available once the reader is open.
                            lasFile.open_reader(strFile, True)

                            Dim pntMin As New Point3d(lasFile.header.min_x, lasFile.header.min_y, lasFile.header.min_z)
                            Dim pntMax As New Point3d(lasFile.header.max_x, lasFile.header.max_y, lasFile.header.max_z)

                            If objProj IsNot Nothing Then
                                objProj.TransformPoint(pntMin)
                                objProj.TransformPoint(pntMax)
                            End If

                            ' The header box, in drawing coordinates when a transform exists.
                            Dim extFile As New Extents3d(pntMin, pntMax)

                            ' A file whose header extents miss the picked window is skipped
                            ' without reading its points. The header corners are reprojected
                            ' first, so the test is done in drawing coordinates.
                            If SupExtExtents3d.Overlaps(extFile, extSubs, True) Then

                                ' Holds the class of the current point.
                                Dim bytClas As Byte = 0

                                ' Three slots for X, Y and Z.
                                Dim fPnts(2) As Double

                                Dim lngPnts As UInt32 = lasFile.header.number_of_point_records
                                ' The extended count is used when the legacy count is zero, as in
                                ' DrawTiles.
                                If lngPnts = 0 Then lngPnts = lasFile.header.extended_number_of_point_records

                                ' Reads every record of an overlapping file.
                                For pntNum As Integer = 0 To lngPnts - 1

                                    lasFile.read_point()
                                    ' get_coordinates fills the three slots with the current
                                    ' point's coordinates.
                                    lasFile.get_coordinates(fPnts)


                                    ' The raw class goes through CloudSupport.ClassValue before it
                                    ' is compared.
                                    bytClas = CloudSupport.ClassValue(lasFile.point.classification)


                                    ' The class number, as text, is looked up in the entered list.
                                    If lstClass.Contains(bytClas.ToString) Then

                                        ' Points are moved into the drawing system before the
                                        ' window test, so the test uses the same coordinates the
                                        ' points are drawn in. Only X and Y are tested; Z is not
                                        ' limited.
                                        If objProj IsNot Nothing Then objProj.TransformXYZ(fPnts(0), fPnts(1), fPnts(2))

                                        ' The bounds are inclusive, so a point exactly on the edge
                                        ' is drawn.
                                        If (fPnts(0) >= extSubs.MinPoint.X) AndAlso (fPnts(0) <= extSubs.MaxPoint.X) Then

                                            If (fPnts(1) >= extSubs.MinPoint.Y) AndAlso (fPnts(1) <= extSubs.MaxPoint.Y) Then

                                                ' The point is added first, so Count - 1 below is
                                                ' its index.
                                                pntsPlot.Add(New Point3d(fPnts(0), fPnts(1), fPnts(2)))

                                                ' The color channels for this point.
                                                Dim binKey1 As UInt16() = lasFile.point.rgb
                                                ' Any channel above 256 is taken as 16-bit color,
                                                ' and all three channels are divided by 256. For
                                                ' example, 65280 becomes 255 and 32768 becomes 128.
                                                ' Eight-bit values pass through unchanged.
                                                If binKey1(0) > 256 OrElse binKey1(1) > 256 OrElse binKey1(2) > 256 Then
                                                    binKey1(0) /= 256.0#
                                                    binKey1(1) /= 256.0#
                                                    binKey1(2) /= 256.0#
                                                End If

                                                ' The sum includes a fourth array element along with
                                                ' the three color channels. A point whose sum is
                                                ' zero counts as uncolored.
                                                If binKey1(0) + binKey1(1) + binKey1(2) + binKey1(3) > 0 Then
                                                    ' Clamping keeps each channel within the 0 to 255
                                                    ' range Color.FromArgb accepts.
                                                    binKey1(0) = Math.Min(binKey1(0), 255)
                                                    binKey1(1) = Math.Min(binKey1(1), 255)
                                                    binKey1(2) = Math.Min(binKey1(2), 255)
                                                    ' The dictionary key is the point's index in
                                                    ' pntsPlot, which is how colors are matched to
                                                    ' points when they are drawn.
                                                    pntsColx.Add(pntsPlot.Count - 1, Color.FromArgb(binKey1(0), binKey1(1), binKey1(2)))
                                                Else
                                                    ' Points without color are recorded with their class
                                                    ' number, which is later used as the entity's color
                                                    ' index.
                                                    pntsColn.Add(pntsPlot.Count - 1, bytClas)
                                                End If

                                            End If
                                        End If

                                    End If

                                Next

                            End If


                            ' The reader is closed and released after each file, whether or not it
                            ' overlapped.
                            lasFile.close_reader()
                            lasFile = Nothing

                            ' Each file gets its own transform, which is disposed once that file
                            ' is done.
                            If objProj IsNot Nothing Then
                                objProj.Dispose()
                                objProj = Nothing
                            End If


                        Next

                        ' Echoes the collection time.
                        EchoString(ActEdt, "DS> Collecting Qualifying Points ... " & Now().Subtract(timStart).TotalSeconds.ToString("0.00 Seconds"), True)
                        GenSystem.DoEvents()


                        ' ---------------------------------------------------------------------
                        ' We have a list of points to plot
                        ' ---------------------------------------------------------------------

                        If pntsPlot.Count > 0 Then

                            ' Times the plotting stage.
                            timStart = Now()

                            Dim strKey As String = DateTimeKey(Nothing)

                            ' Echoes the number of points to plot.
                            EchoString(ActEdt, "DS> Plotting (" & pntsPlot.Count & " Points) ... ", False)
                            GenSystem.DoEvents()


                            ' The transaction runs on the active document's database.
                            With DocumentManager.MdiActiveDocument.Database
                                Using tsTran As Transaction = .TransactionManager.StartTransaction()

                                    Dim idSymb As ObjectId = SymbolUtilityServices.GetBlockModelSpaceId(dbWork)
                                    ' Model space is opened for write once.
                                    Dim mySpace As BlockTableRecord = CType(idSymb.GetObject(OpenMode.ForWrite), BlockTableRecord)

                                    For intNumx As Integer = 0 To pntsPlot.Count - 1

                                        ' One DBPoint per collected point, at its coordinates.
                                        Dim dbPnt As New DBPoint(pntsPlot(intNumx))
                                        ' Defaults are set before any color override.
                                        dbPnt.SetDatabaseDefaults()

                                        ' Class colors are used only when no plotted point got an
                                        ' RGB color. In a mix, uncolored points keep the default
                                        ' color.
                                        If pntsColx.Count > 0 Then
                                            If pntsColx.ContainsKey(intNumx) Then
                                                ' SupExtColor.System2Color turns the System.Drawing
                                                ' color into a drawing color.
                                                dbPnt.Color = SupExtColor.System2Color(pntsColx(intNumx))
                                            End If
                                        ElseIf pntsColn.Count > 0 Then
                                            If pntsColn.ContainsKey(intNumx) Then
                                                ' The class number becomes the color index. For
                                                ' example, class 2 gives color index 2.
                                                dbPnt.ColorIndex = pntsColn(intNumx)
                                            End If
                                        End If

                                        mySpace.AppendEntity(dbPnt)
                                        ' The point is handed to the transaction.
                                        tsTran.AddNewlyCreatedDBObject(dbPnt, True)

                                    Next

                                    ' Commits once, after all points have been added.
                                    tsTran.Commit()

                                End Using
                            End With


                            ' Echoes the plotting time.
                            EchoString(ActEdt, "DS> Plotting (" & pntsPlot.Count & " Points) ... " & Now.Subtract(timStart).TotalSeconds.ToString("0.00 Seconds"), True)
                            GenSystem.DoEvents()

                        End If

                    End If

                End If

            End If

        End If

    End Sub


    ''' <summary>
    ''' Writes a copy of each file with coordinates transformed between two entered system codes.
    ''' </summary>
    Public Sub ProjectTo()

        SetCommandHelp(ActEdt, "")

        ' Holds the last percentage shown, so the bar is bumped only when it changes.
        Dim prvCol As Integer

        Dim dlgFile As New OpenFileDialog
        dlgFile.Filter = "All Supported Formats|*.las;*.laz|Lidar Format File (*.las)|*.las|Lidar Compressed File (*.laz)|*.laz"
        dlgFile.Title = "Select Lidar Files"
        ' Several files can be transformed with one pair of codes.
        dlgFile.Multiselect = True

        If dlgFile.ShowDialog = DialogResult.OK Then

            Dim prnSource As New PromptStringOptions(vbCrLf & "DS> Source File(s) System Code:")
            ' The source code is taken as typed text.
            Dim prsSource As PromptResult = ActEdt().GetString(prnSource)

            If prsSource.Status = PromptStatus.OK Then

                Dim prnTarget As New PromptStringOptions(vbCrLf & "DS> Target File(s) System Code:")
                ' The target code is taken the same way.
                Dim prsTarget As PromptResult = ActEdt().GetString(prnTarget)
                If prsTarget.Status = PromptStatus.OK Then

                    ' Both codes are upper-cased before the transform is built and before names
                    ' are matched.
                    Dim csSource As String = prsSource.StringResult.ToUpper
                    Dim csTarget As String = prsTarget.StringResult.ToUpper

                    ' One transform serves every selected file, since all of them share the source
                    ' and target codes entered above.
                    Using lazTrans As New ProjectX(csSource, csTarget)

                        For Each strFile As String In dlgFile.FileNames

                            ' The folder and the name without extension.
                            Dim strPath As String = IO.Path.GetDirectoryName(strFile) & "\" & IO.Path.GetFileNameWithoutExtension(strFile)
                            ' A "(SOURCE)" tag in the file name is removed before the target tag
                            ' is appended, so the name does not carry both. For example, with
                            ' source SRC1 and target DST2, "Tile (SRC1).laz" becomes "Tile
                            ' (DST2).laz". The match is on the upper-cased source code.
                            If strPath.Contains("(" & csSource & ")") Then strPath = strPath.Replace("(" & csSource & ")", "").Trim
                            ' The tag uses the target code as typed, not upper-cased. For example,
                            ' a target entered as "dst2" gives "Tile (dst2).laz".
                            Dim strTarg As String = strPath & " (" & prsTarget.StringResult & ").laz"

                            ' Each file gets its own reader.
                            Using lazLidar As New LidarReader

                                Dim prmCent As New Point

                                ' A file that fails to open is skipped.
                                If lazLidar.Open(strFile) Then

                                    ' Each file gets its own writer.
                                    Using lazOutpt As New LidarWriter

                                        lazOutpt.HasIntensity = True
                                        lazOutpt.HasColor = True

                                        ' 100 steps match the percentage.
                                        ProgressInit(ActEdt, "Analyzing: ", 100)

                                        ' The count bounds the loop.
                                        Dim allPnts As UInt32 = lazLidar.PointCount

                                        For ptNdx As UInt32 = 0 To allPnts - 1

                                            lazLidar.GetPoint()

                                            ' The coordinates are copied into locals, passed to
                                            ' TransformXYZ, and then written from the locals.
                                            Dim xVal As Double = lazLidar.Easting
                                            Dim yVal As Double = lazLidar.Northing
                                            Dim zVal As Double = lazLidar.Elevation

                                            ' Only coordinates are transformed; class, intensity
                                            ' and color are copied as read.
                                            lazTrans.TransformXYZ(xVal, yVal, zVal)
                                            lazOutpt.SetPoint(xVal, yVal, zVal)
                                            lazOutpt.SetClass(lazLidar.Classification)
                                            lazOutpt.SetIntensity(lazLidar.Intensity)
                                            lazOutpt.SetColor(lazLidar.Color)
                                            ' Adds the transformed point.
                                            lazOutpt.AddPoint()

                                            ' PROGRESS INDICATOR
                                            Dim pctDone As Integer = CInt((ptNdx / allPnts) * 100)
                                            If Not pctDone = prvCol Then
                                                ProgressBump(ActEdt)
                                                prvCol = pctDone
                                                GenSystem.DoEvents()
                                            End If


                                        Next

                                        ' Stops the bar for this file.
                                        ProgressStop(ActEdt)

                                        ' Shows a message if the save fails.
                                        If Not lazOutpt.SaveAs(strTarg) Then
                                            MsgBox("DS> Error Creating File [" & Path.GetFileNameWithoutExtension(strFile).ToUpper & "]", MsgBoxStyle.Critical)
                                        End If

                                    End Using


                                End If
                                ' Closed whether or not the file opened.
                                lazLidar.Close()

                            End Using

                        Next

                    End Using

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Writes a " (Rotated)" copy of each file, turned about a base point.
    ''' </summary>
    Public Sub Rotate()

        ' ------------------------------------------------------------
        ' Get the Base Point which can be a MidPoint of sorts
        ' Pick a Clockwise Angle of Rotation
        ' ------------------------------------------------------------

        SetCommandHelp(ActEdt, "")

        ' Holds the last percentage shown, so the bar is bumped only when it changes.
        Dim prvCol As Integer

        ' --------------------
        ' Select Lidar Files
        ' --------------------

        Dim dlgFile As New OpenFileDialog
        dlgFile.Filter = "All Supported Formats|*.las;*.laz|Lidar Format File (*.las)|*.las|Lidar Compressed File (*.laz)|*.laz"
        dlgFile.Title = "Select Lidar Files"
        ' Several files are rotated by the same base point and angle.
        dlgFile.Multiselect = True

        Dim strgoType As String = "All"

        If dlgFile.ShowDialog = DialogResult.OK Then

            ' -------------------
            ' Get the Base Point
            ' -------------------

            Dim prnBase As New PromptPointOptions(vbCrLf & "DS> Base Point:")
            ' The base point is picked in the drawing and used directly with file coordinates.
            Dim prsBase As PromptPointResult = ActEdt.GetPoint(prnBase)
            If prsBase.Status = PromptStatus.OK Then

                Dim prnRotat As New PromptDoubleOptions(vbCrLf & "DS> Clockwise Rotation:")
                ' The value is added straight to results from SupExtMath.Azimuth, so it is in the
                ' same angle unit as that azimuth.
                Dim prsRotat As PromptDoubleResult = ActEdt.GetDouble(prnRotat)

                If prsRotat.Status = PromptStatus.OK Then

                    ' An angle of exactly zero would leave every point in place, so no files are
                    ' written.
                    If Not prsRotat.Value.Equals(0.0#) Then

                        For Each strFile As String In dlgFile.FileNames

                            ' The target gets " (Rotated)" appended and a .laz extension.
                            Dim strTarget As String = GenSystem.FileNameAppended(strFile, " (Rotated)", ".laz")

                            ' Each file gets its own reader.
                            Using lazLidar As New LidarReader

                                Dim prmCent As New Point

                                ' A file that fails to open is skipped.
                                If lazLidar.Open(strFile) Then

                                    ' Each file gets its own writer.
                                    Using lazOnly As New LidarWriter

                                        lazOnly.HasIntensity = True
                                        lazOnly.HasColor = True

                                        ' 100 steps match the percentage.
                                        ProgressInit(ActEdt, "Analyzing: ", 100)

                                        ' The count bounds the loop.
                                        Dim allPnts As UInt32 = lazLidar.PointCount

                                        For ptNdx As UInt32 = 0 To allPnts - 1

                                            ' Moves the reader to the next record.
                                            lazLidar.GetPoint()

                                            ' The current point, in file coordinates.
                                            Dim pntCur As New Point3d(lazLidar.Easting, lazLidar.Northing, lazLidar.Elevation)
                                            ' Each point is rotated about the base point by
                                            ' keeping its distance and adding the entered angle to
                                            ' its azimuth.
                                            Dim dblAzim As Double = SupExtMath.Azimuth(prsBase.Value, pntCur)
                                            ' The distance from the base point. The False argument
                                            ' is the same one Profile passes.
                                            Dim dblDist As Double = SupExtMath.Distance(prsBase.Value, pntCur, False)
                                            ' The new azimuth.
                                            Dim dblUpdt As Double = dblAzim + prsRotat.Value
                                            ' The point's Z is passed through, so elevations do
                                            ' not change.
                                            Dim pntUpdt As Point3d = SupExtMath.PntPolar(prsBase.Value, dblUpdt, dblDist, pntCur.Z)


                                            ' The coordinates come from the rotated point.
                                            lazOnly.SetPoint(pntUpdt.X, pntUpdt.Y, pntUpdt.Z)
                                            ' Class, intensity and color are copied unchanged.
                                            lazOnly.SetClass(lazLidar.Classification)
                                            lazOnly.SetIntensity(lazLidar.Intensity)
                                            lazOnly.SetColor(lazLidar.Color)
                                            lazOnly.AddPoint()

                                            ' PROGRESS INDICATOR
                                            Dim pctDone As Integer = CInt((ptNdx / allPnts) * 100)
                                            If Not pctDone = prvCol Then
                                                ProgressBump(ActEdt)
                                                prvCol = pctDone
                                                GenSystem.DoEvents()
                                            End If


                                        Next

                                        ProgressStop(ActEdt)

                                        ' Shows a message if the save fails.
                                        If Not lazOnly.SaveAs(strTarget) Then
                                            MsgBox("DS> Error Creating File [" & Path.GetFileNameWithoutExtension(strFile).ToUpper & "]", MsgBoxStyle.Critical)
                                        End If

                                    End Using


                                End If
                                ' Closed whether or not the file opened.
                                lazLidar.Close()

                            End Using

                        Next

                    Else
                        EchoString(ActEdt, "DS> Rotation Angle = 0.0, Nothing to Do !!!", True)
                    End If

                End If

            End If

        End If

    End Sub


    ''' <summary>
    ''' Writes a " (Scaled)" copy of each file, scaled about a base point.
    ''' </summary>
    Public Sub Scale()

        ' ------------------------------------------------------------
        ' Get the Base Point which can be a MidPoint of sorts
        ' Pick a Scale Factor
        ' ------------------------------------------------------------


        SetCommandHelp(ActEdt, "")

        ' Holds the last percentage shown, so the bar is bumped only when it changes.
        Dim prvCol As Integer


        ' --------------------
        ' Select Lidar Files
        ' --------------------

        Dim dlgFile As New OpenFileDialog
        dlgFile.Filter = "All Supported Formats|*.las;*.laz|Lidar Format File (*.las)|*.las|Lidar Compressed File (*.laz)|*.laz"
        dlgFile.Title = "Select Lidar Files"
        ' Several files are scaled by the same base point and factor.
        dlgFile.Multiselect = True

        ' Replaced by the keyword answer before it is used.
        Dim strGotype As String = "All"

        If dlgFile.ShowDialog = DialogResult.OK Then

            ' -------------------
            ' Get the Base Point
            ' -------------------

            Dim prnBase As New PromptPointOptions(vbCrLf & "DS> Base Point:")
            ' The base point for the X and Y scaling.
            Dim prsBase As PromptPointResult = ActEdt.GetPoint(prnBase)
            If prsBase.Status = PromptStatus.OK Then

                Dim prnScale As New PromptDoubleOptions(vbCrLf & "DS> Scale Factor:")
                ' The default is 1.0, so accepting it leads to the nothing-to-do message.
                prnScale.DefaultValue = 1.0#
                Dim prsScale As PromptDoubleResult = ActEdt.GetDouble(prnScale)

                If prsScale.Status = PromptStatus.OK Then

                    ' A factor of exactly 1.0 leaves every point where it is, so the command stops
                    ' without writing files.
                    If Not prsScale.Value.Equals(1.0#) Then

                        Dim prnType As New PromptKeywordOptions(vbCrLf & "DS> Scale Dimension:")
                        prnType.Keywords.Add("All")
                        prnType.Keywords.Add("XY")
                        prnType.Keywords.Add("Z")
                        ' All is the default.
                        prnType.Keywords.Default = "All"
                        prnType.AllowNone = True
                        Dim prsType As PromptResult = ActEdt().GetKeywords(prnType)

                        ' OK or None proceeds.
                        If (prsType.Status = PromptStatus.OK) Or (prsType.Status = PromptStatus.None) Then

                            ' The chosen keyword decides which axes are scaled.
                            strGotype = prsType.StringResult

                            For Each strFile As String In dlgFile.FileNames

                                ' The target gets " (Scaled)" appended and a .laz extension.
                                Dim strTarget As String = GenSystem.FileNameAppended(strFile, " (Scaled)", ".laz")

                                ' Each file gets its own reader.
                                Using lazLidar As New LidarReader

                                    Dim prmCent As New Point

                                    ' A file that fails to open is skipped.
                                    If lazLidar.Open(strFile) Then

                                        ' Each file gets its own writer.
                                        Using lazOnly As New LidarWriter

                                            lazOnly.HasIntensity = True
                                            lazOnly.HasColor = True

                                            ' 100 steps match the percentage.
                                            ProgressInit(ActEdt, "Analyzing: ", 100)

                                            ' The count bounds the loop.
                                            Dim allPnts As UInt32 = lazLidar.PointCount

                                            For ptNdx As UInt32 = 0 To allPnts - 1

                                                ' Moves the reader to the next record.
                                                lazLidar.GetPoint()

                                                ' ----------------------------------------------------------
                                                ' Apply the normal Difference on top of The Base Point
                                                '  so that Scaling is not effected by the Base Distance
                                                ' ----------------------------------------------------------

                                                If Not prsScale.Value.Equals(1.0#) Then

                                                    ' X and Y are scaled about the base point for All and
                                                    ' XY. For example, base X 1000, point X 1100 and factor 2
                                                    ' give 1200.
                                                    Dim dblSclF As Double = If(strGotype = "All" Or strGotype = "XY", prsScale.Value, 1.0#)
                                                    ' For Z the factor is 1.0, so X and Y come back
                                                    ' unchanged through the same formula.
                                                    Dim dblSclN As Double = prsBase.Value.Y + (lazLidar.Northing - prsBase.Value.Y) * dblSclF
                                                    Dim dblSclE As Double = prsBase.Value.X + (lazLidar.Easting - prsBase.Value.X) * dblSclF

                                                    ' The elevation is written as read here and is
                                                    ' replaced below for All and Z.
                                                    lazOnly.SetPoint(dblSclE, dblSclN, lazLidar.Elevation)

                                                End If

                                                ' For XY, the Z set above stays.
                                                If strGotype = "All" Or strGotype = "Z" Then

                                                    Dim dblElev As Double = lazLidar.Elevation
                                                    ' Z is scaled about zero, not about the base point's
                                                    ' Z. For example, elevation 50 with factor 2 gives
                                                    ' 100.
                                                    Dim dblSclZ As Double = dblElev * prsScale.Value

                                                    ' SetElevation sets the Z of the point after
                                                    ' SetPoint.
                                                    lazOnly.SetElevation(dblSclZ)

                                                End If

                                                ' Class, intensity and color are copied unchanged.
                                                lazOnly.SetClass(lazLidar.Classification)
                                                lazOnly.SetIntensity(lazLidar.Intensity)
                                                lazOnly.SetColor(lazLidar.Color)
                                                lazOnly.AddPoint()


                                                ' PROGRESS INDICATOR
                                                Dim pctDone As Integer = CInt((ptNdx / allPnts) * 100)
                                                If Not pctDone = prvCol Then
                                                    ProgressBump(ActEdt)
                                                    prvCol = pctDone
                                                    GenSystem.DoEvents()
                                                End If


                                            Next

                                            ProgressStop(ActEdt)

                                            ' Shows a message if the save fails.
                                            If Not lazOnly.SaveAs(strTarget) Then
                                                MsgBox("DS> Error Creating File [" & Path.GetFileNameWithoutExtension(strFile).ToUpper & "]", MsgBoxStyle.Critical)
                                            End If

                                        End Using


                                    End If
                                    ' Closed whether or not the file opened.
                                    lazLidar.Close()

                                End Using

                            Next

                        End If

                    Else
                        EchoString(ActEdt, "DS> Scale Factor = 1.00, Nothing to Do !!!", True)
                    End If

                End If

            End If

        End If

    End Sub


    ''' <summary>
    ''' Splits one file into a file per class or a file per rectangular tile.
    ''' </summary>
    Public Sub SplitFile()

        SetCommandHelp(ActEdt, "")

        ' Holds the last percentage shown, shared across the class passes.
        Dim prvCol As Integer

        ' The split method and tile sizes are stored under this key.
        Dim csRegKey As String = "SurLidSpl"

        Using dlgFile As New OpenFileDialog
            dlgFile.Filter = "All Supported Formats|*.las;*.laz|Lidar Format File (*.las)|*.las|Lidar Compressed File (*.laz)|*.laz"
            dlgFile.Title = "Select Source Lidar File"
            ' A single source file is split.
            dlgFile.Multiselect = False

            If dlgFile.ShowDialog = DialogResult.OK Then

                Dim prnOper As New PromptKeywordOptions(vbCrLf & "DS> Split Method:")
                prnOper.Keywords.Add("Classes")
                prnOper.Keywords.Add("Tiles")
                ' The saved method is offered as the default.
                prnOper.Keywords.Default = GenRegistry.RegGetValue("C3DTools", csRegKey, "PriOpt", "Classes")
                prnOper.AllowNone = True
                Dim prsOper As PromptResult = ActEdt().GetKeywords(prnOper)

                ' Only OK continues.
                If prsOper.Status = PromptStatus.OK Then

                    ' The method is stored for the next run.
                    GenRegistry.RegPutValue("C3DTools", csRegKey, "PriOpt", prsOper.StringResult)

                    Select Case prsOper.StringResult

                        Case "Classes"

                            ' The source path.
                            Dim strSource As String = dlgFile.FileName


                            ' One reader serves every pass.
                            Using lasData As New LidarReader

                                If lasData.Open(strSource) Then

                                    Dim timStart1 As DateTime = Now()

                                    ' The distinct classes found in the file.
                                    Dim lstCls As New List(Of Integer)

                                    ' The total number of records.
                                    Dim lngTot As UInt32 = lasData.PointCount

                                    ' Echoes the record count.
                                    EchoString(ActEdt, "DS> Determining Classes (" & lngTot & ") Records ... ", False)
                                    GenSystem.DoEvents()

                                    ' The first pass only collects the distinct classes. Each
                                    ' class then needs a full reread after Rewind, so N classes
                                    ' take N+1 passes through the file.
                                    For ndxPnt As UInt32 = 0 To lngTot - 1
                                        lasData.GetPoint()
                                        ' GenInteger.CheckAdd receives the list and the current
                                        ' class.
                                        Call GenInteger.CheckAdd(lstCls, lasData.Classification)
                                    Next

                                    EchoString(ActEdt, "DS> Determining Classes (" & lngTot & ") Records ... " & Now.Subtract(timStart1).TotalSeconds.ToString("0.0000 Seconds"), True)
                                    GenSystem.DoEvents()

                                    ' With a single class, a split would just copy the file, so
                                    ' nothing is written.
                                    If lstCls.Count > 1 Then

                                        ' Ascending order, so the output files appear in class
                                        ' order.
                                        lstCls.Sort()

                                        For Each intClas As Integer In lstCls

                                            ' The reader is rewound so each class pass starts from
                                            ' the first point again.
                                            lasData.Rewind()

                                            ' Counts this class's points.
                                            Dim lngCnt As UInt32 = 0

                                            Dim timStart As DateTime = Now()

                                            ' A fresh bar for each class pass.
                                            ProgressInit(ActEdt, "Analyzing: ", 100)

                                            EchoString(ActEdt, "DS> Processing Class (" & intClas & ") Points ... ", False)
                                            GenSystem.DoEvents()

                                            ' The class number is padded to three digits, so class
                                            ' 2 gives a " (Class 002)" suffix.
                                            Dim strTarget As String = GenSystem.FileNameAppended(strSource, " (Class " & intClas.ToString("000") & ")", ".laz")

                                            ' A fresh writer for each class.
                                            Using lazOnly As New LidarWriter

                                                lazOnly.CommandEcho = False
                                                lazOnly.HasIntensity = True
                                                lazOnly.HasColor = True

                                                ' The same count as lngTot.
                                                Dim allPnts As UInt32 = lasData.PointCount

                                                ' A full pass over the file.
                                                For ptNdx As UInt32 = 0 To lngTot - 1

                                                    lasData.GetPoint()

                                                    ' Keeps only points of this class.
                                                    If lasData.Classification = intClas Then
                                                        lazOnly.SetPoint(lasData.Easting, lasData.Northing, lasData.Elevation)
                                                        ' The same class number is written back.
                                                        lazOnly.SetClass(intClas)
                                                        lazOnly.SetIntensity(lasData.Intensity)
                                                        lazOnly.SetColor(lasData.Color)
                                                        lazOnly.AddPoint()
                                                        lngCnt += 1
                                                    End If

                                                    ' PROGRESS INDICATOR
                                                    Dim pctDone As Integer = CInt((ptNdx / allPnts) * 100)
                                                    If Not pctDone = prvCol Then
                                                        ProgressBump(ActEdt)
                                                        prvCol = pctDone
                                                        GenSystem.DoEvents()
                                                    End If


                                                Next

                                                ' A class that produced no points is aborted and
                                                ' writes no file.
                                                If lngCnt > 0 Then
                                                    If Not lazOnly.SaveAs(strTarget) Then
                                                        MsgBox("DS> Error Creating File [" & Path.GetFileNameWithoutExtension(strTarget).ToUpper & "]", MsgBoxStyle.Critical)
                                                    End If
                                                Else
                                                    ' Abort is used when the class produced no points.
                                                    lazOnly.Abort()
                                                End If

                                            End Using

                                            EchoString(ActEdt, "DS> Processing Class (" & intClas & ") Points ... " &
                                                       Now.Subtract(timStart).TotalSeconds.ToString("0.0000 Seconds"), True)
                                            GenSystem.DoEvents()

                                            ' Stops the bar for this class.
                                            ProgressStop(ActEdt)


                                        Next

                                    Else
                                        ' Echoed when only one class was found.
                                        EchoString(ActEdt, "DS> Only One (1) Class Found ... Nothing To Do !!!", True)
                                    End If

                                End If

                                ' Closed after all passes.
                                lasData.Close()

                            End Using


                        Case "Tiles"

                            Dim strSource As String = dlgFile.FileName

                            Dim prnWidth As New PromptDoubleOptions(vbCrLf & "DS> Tile Width: ")
                            ' The default width is read with 1000.0 as the fallback.
                            prnWidth.DefaultValue = GenRegistry.RegGetValue("C3DTools", csRegKey, "TilWid", 1000.0#)
                            Dim prsWidth As PromptDoubleResult = ActEdt.GetDouble(prnWidth)

                            If prsWidth.Status = PromptStatus.OK Then

                                Dim prnHeigh As New PromptDoubleOptions(vbCrLf & "DS> Tile Height: ")
                                ' The default height is read the same way.
                                prnHeigh.DefaultValue = GenRegistry.RegGetValue("C3DTools", csRegKey, "TilHgt", 1000.0#)
                                Dim prsHeigh As PromptDoubleResult = ActEdt.GetDouble(prnHeigh)

                                ' Both prompts must succeed.
                                If prsHeigh.Status = PromptStatus.OK Then

                                    ' Both sizes are stored only after both prompts succeed.
                                    GenRegistry.RegPutValue("C3DTools", csRegKey, "TilWid", prsWidth.Value)
                                    GenRegistry.RegPutValue("C3DTools", csRegKey, "TilHgt", prsHeigh.Value)

                                    ' Holds the records in memory.
                                    Dim lidReco As New List(Of CloudSupport.CloudPoint)

                                    Using lazIn As New LidarReader

                                        If lazIn.Open(strSource) Then

                                            ' The header extents.
                                            Dim extAll As Extents3d = lazIn.Extents
                                            ' The record count.
                                            Dim lngCnt As UInt32 = lazIn.PointCount

                                            ' The minimum is rounded with the negative tile size
                                            ' and the maximum with the positive one, so the tile
                                            ' grid covers the whole extents.
                                            Dim dblYMin As Double = GenDouble.RoundBy(extAll.MinPoint.Y, GenDouble.Negative(prsHeigh.Value))
                                            Dim dblXMin As Double = GenDouble.RoundBy(extAll.MinPoint.X, GenDouble.Negative(prsWidth.Value))
                                            Dim dblYMax As Double = GenDouble.RoundBy(extAll.MaxPoint.Y, prsHeigh.Value)
                                            Dim dblXMax As Double = GenDouble.RoundBy(extAll.MaxPoint.X, prsWidth.Value)

                                            ' Row and column counts are the rounded span divided
                                            ' by the tile size. For example, a span of 3000 with
                                            ' width 1000 gives 3 columns.
                                            Dim intRows As Integer = CInt((dblYMax - dblYMin) / prsHeigh.Value)
                                            ' CInt rounds to the nearest whole number.
                                            Dim intCols As Integer = CInt((dblXMax - dblXMin) / prsWidth.Value)

                                            Dim timStart As DateTime = Now()

                                            EchoString(ActEdt, "DS> Collecting (" & lngCnt & ") Records ... ", False)
                                            GenSystem.DoEvents()

                                            ' One record is added per GetRecord call.
                                            For lngIndx As UInt32 = 0 To lngCnt - 1

                                                ' All records are loaded into memory once. Every
                                                ' cell then scans the whole list, so the work is
                                                ' cells times points.
                                                lidReco.Add(lazIn.GetRecord)

                                            Next

                                            EchoString(ActEdt, "DS> Collecting (" & lngCnt & ") Records ... " &
                                                       Now.Subtract(timStart).TotalSeconds.ToString("0.0000 Seconds"), True)
                                            GenSystem.DoEvents()

                                            timStart = Now()

                                            ' Echoes the cell count.
                                            EchoString(ActEdt, "DS> Evaluaing (" & intRows * intCols & ") Cells ... ", False)
                                            GenSystem.DoEvents()

                                            ' One step per cell.
                                            ProgressInit(ActEdt, "Processing:", (intRows * intCols))

                                            ' For example, with YMin 5000, YMax 8000 and height
                                            ' 1000, rows start at Y 7000, 6000 and 5000.
                                            For dblY As Double = dblYMax - prsHeigh.Value To dblYMin Step -prsHeigh.Value

                                                ' Rows count down from the top starting at 1, and
                                                ' columns count from the left starting at 1, so
                                                ' "R001 C001" is the top-left tile.
                                                Dim intRow As Integer = CInt((dblYMax - dblY) / prsHeigh.Value)

                                                ' Columns run left to right.
                                                For dblX As Double = dblXMin To dblXMax - prsWidth.Value Step prsWidth.Value

                                                    ' For example, X 6000 with XMin 5000 and width 1000
                                                    ' gives column 2, and Y 7000 with YMax 8000 gives
                                                    ' row 1.
                                                    Dim intCol As Integer = CInt(((dblX - dblXMin) / prsWidth.Value) + 1)

                                                    ' For example, row 1 and column 2 append " R001
                                                    ' C002".
                                                    Dim strTarget As String =
                                                        GenSystem.FileNameAppended(strSource, " R" & intRow.ToString("000") & " C" & intCol.ToString("000"), ".laz")

                                                    ' A fresh writer for each cell.
                                                    Using lazOnly As New LidarWriter

                                                        lazOnly.CommandEcho = False
                                                        lazOnly.HasIntensity = True
                                                        lazOnly.HasColor = True

                                                        ' Counts the points in this cell.
                                                        Dim lngPnts As UInt32 = 0

                                                        ' A full scan of the records.
                                                        For lngCoun As UInt32 = 0 To lidReco.Count - 1
                                                            ' The tests are half-open, from the lower and left
                                                            ' edges up to but not including the next tile. A
                                                            ' point on a shared edge goes to exactly one tile,
                                                            ' the upper or right one.
                                                            If lidReco(lngCoun).Y >= dblY AndAlso lidReco(lngCoun).Y < dblY + prsHeigh.Value Then
                                                                If lidReco(lngCoun).X >= dblX AndAlso lidReco(lngCoun).X < dblX + prsWidth.Value Then
                                                                    ' The record fields are written out as the point's
                                                                    ' values.
                                                                    lazOnly.SetPoint(lidReco(lngCoun).X, lidReco(lngCoun).Y, lidReco(lngCoun).Z)
                                                                    lazOnly.SetClass(lidReco(lngCoun).C)
                                                                    lazOnly.SetIntensity(lidReco(lngCoun).I)
                                                                    lazOnly.SetColor(lidReco(lngCoun).R, lidReco(lngCoun).G, lidReco(lngCoun).B)
                                                                    lazOnly.AddPoint()
                                                                    lngPnts += 1
                                                                End If
                                                            End If
                                                        Next

                                                        ' A tile with no points is aborted rather than
                                                        ' saved, so empty cells leave no file.
                                                        If lngPnts > 0 Then
                                                            ' Shows a message if the save fails.
                                                            If Not lazOnly.SaveAs(strTarget) Then
                                                                MsgBox("DS> Error Creating File [" & Path.GetFileNameWithoutExtension(strTarget).ToUpper & "]", MsgBoxStyle.Critical)
                                                            End If

                                                        Else
                                                            lazOnly.Abort()
                                                        End If

                                                    End Using

                                                    ' One bump per cell.
                                                    ProgressBump(ActEdt)
                                                    GenSystem.DoEvents()

                                                Next

                                            Next

                                            EchoString(ActEdt, "DS> Evaluaing (" & intRows * intCols & ") Cells ... " &
                                                       Now.Subtract(timStart).TotalSeconds.ToString("0.0000 Seconds"), True)
                                            GenSystem.DoEvents()

                                            ' Stops the bar after the last cell.
                                            ProgressStop(ActEdt)


                                        End If
                                        ' Closed whether or not the file opened.
                                        lazIn.Close()

                                    End Using

                                End If

                            End If

                    End Select

                End If

            End If

        End Using

    End Sub


End Module
