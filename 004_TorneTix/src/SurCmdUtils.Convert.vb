' Converts a picked surface into another surface type: a plain AutoCAD surface becomes a Civil 3D
' TIN, a TIN becomes a grid surface, and a grid surface becomes a TIN. The two TIN-producing paths
' gather a shared point list and triangles that index into it. They write these to a temporary
' .mst file with WriteTinFile, then import that file through Surfaces.ImportTin under the name the
' user typed. The TIN-to-grid path instead samples the TIN's elevation on a regular lattice and
' adds each value directly to a new GridSurface. All work happens inside one transaction on the
' active drawing, committed once the chosen branch finishes.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.Civil.ApplicationServices

Imports DotNetSupp
Imports DotNetSupp.GenEnum
Imports DotNetSupp.GenDouble

Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Text
Imports System.IO


Partial Public Module SurCmdUtils


#Region "Surface Conversion"

    Public Sub Convert()

        SupExtEditor.SetCommandHelp(ActEdt, "")

        'Get TIN Surface from Database
        Dim PO As New PromptEntityOptions(vbLf + "DS> Select Surface: ")
        PO.SetRejectMessage(vbLf + "DS> Selection Error !")
        ' Each of the three allowed classes maps to one of the three branches below; any other
        ' pick is refused with the reject message.
        PO.AddAllowedClass(GetType(Autodesk.AutoCAD.DatabaseServices.Surface), True)
        PO.AddAllowedClass(GetType(TinSurface), True)
        PO.AddAllowedClass(GetType(GridSurface), True)

        Dim PENTRslt As PromptEntityResult = ActEdt.GetEntity(PO)

        ' A cancelled or failed pick ends the command without starting a transaction.
        If PENTRslt.Status = PromptStatus.OK Then

            Dim SurfaceId As ObjectId = PENTRslt.ObjectId

            Dim cDoc As CivilDocument = CivilApplication.ActiveDocument

            Dim Doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim Db As Database = Doc.Database
            ' DELOBJ is the AutoCAD variable that decides whether source geometry is kept; any
            ' nonzero value here makes the CAD-surface branch erase the original after conversion.
            Dim UndMrk As Boolean = IIf(Application.GetSystemVariable("DELOBJ") = 0, False, True)

            Using Trn As Transaction = Db.TransactionManager.StartTransaction
                Dim Ent As Autodesk.AutoCAD.DatabaseServices.Entity = SurfaceId.GetObject(OpenMode.ForRead)

                If TypeOf Ent Is Autodesk.AutoCAD.DatabaseServices.Surface Then
                    Dim PPOPts As New PromptStringOptions(vbCrLf + "DS> Tin Surface Name:")
                    ' The suggested TIN name is the picked entity's handle in upper case, so the
                    ' user can accept a unique name by pressing Enter.
                    PPOPts.DefaultValue = SupExtObjectId.HandleString(Ent.ObjectId).ToUpper
                    Dim PPORslt As PromptResult = ActEdt.GetString(PPOPts)
                    If PPORslt.Status = PromptStatus.OK Then

                        'Conversion of CAD Surface to TIN
                        Dim tinheader As New TinSupport.OldHeader
                        Dim tpoints As New List(Of Point3d)
                        Dim ttriangles As New List(Of TinSupport.TinTriangle)
                        Dim tedgecatagories As New List(Of TinSupport.TinEdge)
                        tinheader.DesStr = "CAD Surface Converted to TIN"
                        'Set Face and Data
                        Dim dboc As New DBObjectCollection
                        Dim SuRf As Autodesk.AutoCAD.DatabaseServices.Surface = SurfaceId.GetObject(OpenMode.ForRead)
                        ' Exploding the surface yields a collection of pieces; only Region pieces
                        ' are used below and every other kind is ignored.
                        SuRf.Explode(dboc)
                        For Each cEnt As Autodesk.AutoCAD.DatabaseServices.Entity In dboc
                            If TypeOf cEnt Is Region Then
                                Dim rdboc As New DBObjectCollection
                                cEnt.Explode(rdboc)
                                ' A region counts as a triangular face only when it explodes into
                                ' exactly three pieces; faces with more or fewer edges are
                                ' silently dropped.
                                If rdboc.Count = 3 Then
                                    Dim Segs As New List(Of Segment)
                                    For Each rEnt As Autodesk.AutoCAD.DatabaseServices.Entity In rdboc
                                        If TypeOf rEnt Is Line Then
                                            Dim Lin As Line = rEnt
                                            Segs.Add(New Segment(Lin.StartPoint, Lin.EndPoint))
                                        End If
                                    Next
                                    ' Rechecked because some of the three pieces may not be Lines,
                                    ' for example arcs, and such a face is then skipped.
                                    If Segs.Count = 3 Then
                                        ' The three edges are joined into chains of points, and
                                        ' the first chain is taken as the triangle's ordered
                                        ' vertex loop.
                                        Dim l As List(Of List(Of Point3d)) = SegmentList.JoinVectors(Segs)
                                        Dim p As List(Of Point3d) = l(0)
                                        ' i counts the vertices so the first three fill Id1, Id2
                                        ' and Id3; any later point in the chain still passes
                                        ' through CheckAdd but sets no index.
                                        Dim i As Integer = 1
                                        Dim ttri As TinSupport.TinTriangle
                                        For Each t As Point3d In p
                                            SupExtPoint3d.CheckAdd(tpoints, t)
                                            Select Case i
                                                Case 1
                                                    ' The index is read with IndexOf after CheckAdd, so
                                                    ' a vertex already stored for a neighbouring face
                                                    ' returns its first, existing slot and shared
                                                    ' corners link the triangles.
                                                    ttri.Id1 = tpoints.IndexOf(t)
                                                Case 2
                                                    ttri.Id2 = tpoints.IndexOf(t)
                                                Case 3
                                                    ttri.Id3 = tpoints.IndexOf(t)
                                            End Select
                                            i += 1
                                        Next
                                        ttriangles.Add(ttri)
                                    End If
                                End If
                            End If
                        Next

                        'Set Header Data
                        tinheader.NumPts = tpoints.Count
                        ' Header counts must match the arrays passed to WriteTinFile; the
                        ' edge-category list stays empty on this path.
                        tinheader.NumTri = ttriangles.Count

                        ' The same fixed file name in the temp folder is reused, and overwritten,
                        ' on every run of either TIN-producing branch.
                        Dim FNam As String = System.IO.Path.GetTempPath + "tempfile.mst"

                        WriteTinFile(FNam, 0, tinheader, tedgecatagories.ToArray, ttriangles.ToArray, tpoints.ToArray, Nothing)

                        Surfaces.ImportTin(FNam, PPORslt.StringResult, "")

                        If UndMrk = True Then
                            ' The surface was opened for read, so it must be upgraded before Erase
                            ' can run; this happens only when DELOBJ asked for source removal.
                            SuRf.UpgradeOpen()
                            SuRf.Erase()
                        End If

                    End If
                ElseIf TypeOf Ent Is TinSurface Then

                    Dim tSuRf As Autodesk.Civil.DatabaseServices.Surface = SurfaceId.GetObject(OpenMode.ForRead)

                    Dim PPOPts As New PromptStringOptions(vbCrLf + "DS> Grid Surface Name:")
                    PPOPts.DefaultValue = tSuRf.Name & " (GRID)"
                    Dim PPORslt As PromptResult = ActEdt.GetString(PPOPts)
                    If PPORslt.Status = PromptStatus.OK Then

                        Dim GridSz As PromptDistanceOptions = New PromptDistanceOptions(vbCrLf & "DS> Grid Interval")
                        GridSz.AllowZero = False
                        GridSz.AllowNegative = False
                        GridSz.AllowNone = True
                        ' The last interval used is remembered in the registry, and 10.0 is
                        ' offered the first time, when nothing is stored.
                        GridSz.DefaultValue = RegGetValue("C3DTools", "SurConTyp", "CelSiz", 10.0R)
                        GridSz.UseDefaultValue = True

                        Dim PDRslt As PromptDoubleResult = ActEdt.GetDistance(GridSz)

                        If PDRslt.Status = PromptStatus.OK Then
                            EchoString(ActEdt, "DS> Converting TIN to Grid, Please Wait ...", False)
                            GenSystem.DoEvents()
                            ' Stored before conversion so the next run offers the same interval
                            ' even if this one fails later.
                            RegPutValue("C3DTools", "SurConTyp", "CelSiz", PDRslt.Value)

                            'Convert to GRID
                            Dim CelSiz As Double = PDRslt.Value

                            Dim TinSurf As TinSurface = Ent

                            ' The new grid is created with the "Border Only" style, which is added
                            ' to the drawing first if it does not yet exist.
                            If Not cDoc.Styles.SurfaceStyles.Contains("Border Only") Then
                                cDoc.Styles.SurfaceStyles.Add("Border Only")
                            End If
                            ' CelSiz is used as both the X and Y spacing, so grid cells are
                            ' square.
                            Dim GridSurf As ObjectId = GridSurface.Create(PPORslt.StringResult, CelSiz, CelSiz, 0, cDoc.Styles.SurfaceStyles("Border Only"))
                            Dim GrdSurface As GridSurface = GridSurf.GetObject(OpenMode.ForWrite)
                            GrdSurface.Description = Trim(TinSurf.Description + " Converted to Grid")

                            GrdSurface.CreateSnapshot()
                            GrdSurface.RebuildSnapshot()

                            Dim GenProp As GeneralSurfaceProperties = tSuRf.GetGeneralProperties

                            Dim IMinPntN As New Point3d(GenProp.MinimumCoordinateX, GenProp.MinimumCoordinateY, GenProp.MinimumElevation)
                            Dim IMaxPntN As New Point3d(GenProp.MaximumCoordinateX, GenProp.MaximumCoordinateY, GenProp.MaximumElevation)

                            ' The TIN's plan and elevation range, used below to skip lattice
                            ' points that fall outside it.
                            Dim Extents As New Extents3d(IMinPntN, IMaxPntN)

                            ' The lattice bounds are rounded with the negated cell size for the
                            ' minimum and the positive cell size for the maximum, putting every
                            ' sample on a multiple of CelSiz.
                            Dim MinX As Double = RoundBy(GenProp.MinimumCoordinateX, -CelSiz)
                            Dim MinY As Double = RoundBy(GenProp.MinimumCoordinateY, -CelSiz)
                            Dim MaxX As Double = RoundBy(GenProp.MaximumCoordinateX, CelSiz)
                            Dim MaxY As Double = RoundBy(GenProp.MaximumCoordinateY, CelSiz)

                            ' Counts include both ends: MinX 100, MaxX 150 and CelSiz 10 give 50 /
                            ' 10 + 1 = 6 columns at 100, 110 … 150. The Double result is converted
                            ' to Integer by rounding.
                            Dim ColCnt As Integer = (MaxX - MinX) / CelSiz + 1
                            Dim RowCnt As Integer = (MaxY - MinY) / CelSiz + 1

                            Dim Y As Double = MinY

                            Dim C As Integer
                            Dim R As Integer

                            Dim X As Double

                            ' Z is fixed at the middle of the elevation range, so the Encloses
                            ' test below effectively checks only X and Y.
                            Dim Z As Double = Extents.Center.Z

                            ' The progress bar advances once per row, so its length is RowCnt.
                            ProgressInit(ActEdt, "Processing:", RowCnt)
                            For R = 0 To RowCnt - 1
                                X = MinX
                                For C = 0 To ColCnt - 1
                                    ' Rounding can widen the lattice past the TIN's extents, and
                                    ' those outer points are skipped without being sampled.
                                    If Extents.Encloses(New Point3d(X, Y, Z), False) Then
                                        Try
                                            ' Points inside the extents but outside the TIN's real
                                            ' boundary raise PointNotOnEntityException; the catch
                                            ' leaves that grid location empty instead of aborting
                                            ' the whole conversion.
                                            Dim Frec As Double = tSuRf.FindElevationAtXY(X, Y)
                                            ' The location comes from the loop counters, not from
                                            ' X and Y, so every sample is placed by index relative
                                            ' to the grid's origin.
                                            Dim GpntN As New GridLocation(C, R)
                                            GrdSurface.AddPoint(GpntN, Frec)
                                        Catch ex As Autodesk.Civil.PointNotOnEntityException
                                        End Try
                                    End If
                                    X += CelSiz
                                Next
                                Y += CelSiz
                                ProgressBump(ActEdt)
                            Next
                            ProgressStop(ActEdt)
                            GrdSurface.Rebuild()
                            GrdSurface.RebuildSnapshot()

                            ' Index (0,0) corresponds to the sample at MinX, MinY, so the finished
                            ' grid is moved by that amount to sit over the source TIN in plan.
                            GrdSurface.TransformBy(Matrix3d.Displacement(New Vector3d(MinX, MinY, 0.0#)))
                            EchoString(ActEdt, "DS> Grid Surface [" + PPORslt.StringResult + "] Created.", True)
                            GenSystem.DoEvents()

                        End If

                    End If
                ElseIf TypeOf Ent Is GridSurface Then
                    Dim tSuRf As Autodesk.Civil.DatabaseServices.Surface = SurfaceId.GetObject(OpenMode.ForRead)

                    Dim PPOPts As New PromptStringOptions(vbCrLf + "DS> TIN Surface Name:")
                    PPOPts.DefaultValue = tSuRf.Name & " (TIN)"
                    Dim PPORslt As PromptResult = ActEdt.GetString(PPOPts)
                    If PPORslt.Status = PromptStatus.OK Then
                        Dim GridSurf As GridSurface = Ent
                        Dim tinheader As New TinSupport.OldHeader
                        Dim tpoints As New List(Of Point3d)
                        Dim ttriangles As New List(Of TinSupport.TinTriangle)
                        Dim tedgecatagories As New List(Of TinSupport.TinEdge)
                        ' Trim drops the leading space when the grid has no description.
                        tinheader.DesStr = Trim(GridSurf.Description + " Converted to TIN")
                        For Each GridCell As GridSurfaceCell In GridSurf.Cells
                            ' Invalid cells are skipped, so holes in the grid remain holes in the
                            ' TIN.
                            If GridCell.IsValid Then
                                Dim BLPt As Point3d = GridCell.BottomLeftVertex.Location
                                Dim TLPt As Point3d = GridCell.TopLeftVertex.Location
                                Dim TRPt As Point3d = GridCell.TopRightVertex.Location
                                Dim BRPt As Point3d = GridCell.BottomRightVertex.Location
                                Dim BLIdx As Integer, TLIdx As Integer, TRIdx As Integer, BRIdx As Integer
                                ' Corners shared by neighbouring cells are stored once and reused
                                ' by index. Each Contains and IndexOf is a linear search, so the
                                ' time taken grows roughly with the square of the point count on
                                ' large grids.
                                If Not tpoints.Contains(BLPt) Then
                                    tpoints.Add(BLPt)
                                    BLIdx = tpoints.Count - 1
                                Else
                                    BLIdx = tpoints.IndexOf(BLPt)
                                End If
                                If Not tpoints.Contains(TLPt) Then
                                    tpoints.Add(TLPt)
                                    TLIdx = tpoints.Count - 1
                                Else
                                    TLIdx = tpoints.IndexOf(TLPt)
                                End If
                                If Not tpoints.Contains(TRPt) Then
                                    tpoints.Add(TRPt)
                                    TRIdx = tpoints.Count - 1
                                Else
                                    TRIdx = tpoints.IndexOf(TRPt)
                                End If
                                If Not tpoints.Contains(BRPt) Then
                                    tpoints.Add(BRPt)
                                    BRIdx = tpoints.Count - 1
                                Else
                                    BRIdx = tpoints.IndexOf(BRPt)
                                End If
                                ' Each cell is split along its bottom-left to top-right diagonal:
                                ' the first triangle is BL, TL, TR and the second is BL, TR, BR. A
                                ' cell with corners at indices 0, 1, 2 and 3 gives triangles
                                ' (0,1,2) and (0,2,3).
                                Dim tri1, tri2 As TinSupport.TinTriangle
                                tri1.Id1 = BLIdx
                                tri1.Id2 = TLIdx
                                tri1.Id3 = TRIdx
                                ttriangles.Add(tri1)
                                tri2.Id1 = BLIdx
                                tri2.Id2 = TRIdx
                                tri2.Id3 = BRIdx
                                ttriangles.Add(tri2)
                            End If
                        Next


                        'Set Header Data
                        tinheader.NumPts = tpoints.Count
                        ' Every valid cell adds exactly two triangles, so NumTri is twice the
                        ' count of valid cells.
                        tinheader.NumTri = ttriangles.Count

                        Dim FNam As String = System.IO.Path.GetTempPath + "tempfile.mst"

                        WriteTinFile(FNam, 0, tinheader, tedgecatagories.ToArray, ttriangles.ToArray, tpoints.ToArray, Nothing)

                        Surfaces.ImportTin(FNam, PPORslt.StringResult, "")


                    End If
                End If

                ' A single commit covers whichever branch ran, including the CAD-surface erase and
                ' the new grid surface.
                Trn.Commit()
            End Using
        End If

    End Sub

#End Region


End Module
