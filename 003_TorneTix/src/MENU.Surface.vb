' Converts a picked surface from one form to another: an AutoCAD surface becomes a Civil 3D TIN, a
' TIN surface becomes a grid surface, and a grid surface becomes a TIN. The two TIN-producing
' branches gather vertices into one shared point list and store each triangle as three indices
' into it. They then write a header, triangle array and point array to a temporary .mst file,
' which Surfaces.ImportTin reads under the name the user typed. The TIN-to-grid branch instead
' creates an empty GridSurface and fills it by sampling the TIN's elevation at every grid node.
' All work runs inside one transaction that is committed once at the end.
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports DotNetSupp
Imports TinSupport
Imports Cad_Surface = Autodesk.AutoCAD.DatabaseServices.Surface
Imports CivSurface = Autodesk.Civil.DatabaseServices.Surface
Imports Cad_Entity = Autodesk.AutoCAD.DatabaseServices.Entity
Imports AcadLine = Autodesk.AutoCAD.DatabaseServices.Line

Partial Public Module SurCmdUtils

#Region "  Convert"

    ''' <summary>
    ''' Single command entry point: one entity pick, limited by the allowed classes to AutoCAD
    ''' surfaces, TIN surfaces and grid surfaces (subclasses included, since each second argument is
    ''' True), then a branch by runtime type; cancelling any prompt creates nothing.
    ''' </summary>
    Public Sub Convert()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim edtPro As New PromptEntityOptions(vbLf & "DS> Select Surface: ")
        edtPro.SetRejectMessage(vbLf & "DS> Selection Error !")
        edtPro.AddAllowedClass(GetType(Cad_Surface), True)
        edtPro.AddAllowedClass(GetType(TinSurface), True)
        edtPro.AddAllowedClass(GetType(GridSurface), True)
        Dim edtRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(edtPro)
        If edtRes.Status = PromptStatus.OK Then
            Dim objId As ObjectId = edtRes.ObjectId
            Dim civDoc As CivilDocument = CivilApplication.ActiveDocument
            Dim tmpDb As Database = Application.DocumentManager.MdiActiveDocument.Database
            ' Any nonzero DELOBJ means the source is erased after conversion, but only the
            ' AutoCAD-surface branch reads this flag; Civil sources are always kept.
            Dim boDelObj As Boolean = IIf(Application.GetSystemVariable("DELOBJ") = 0, False, True)
            Using objTrans As Transaction = tmpDb.TransactionManager.StartTransaction
                ' Get the appropriate object from the database
                Dim ent As Cad_Entity = objId.GetObject(OpenMode.ForRead)
                If TypeOf (ent) Is Cad_Surface Then
                    Dim strProOpt As New PromptStringOptions(vbCrLf & "DS> Tin Surface Name:")
                    ' The default TIN name is the source's handle in upper case, so each source
                    ' surface offers a different default.
                    strProOpt.DefaultValue = SupExtObjectId.HandleString(ent.ObjectId).ToUpper()
                    Dim edtRes2 As PromptResult = SupExtEditor.ActEdt.GetString(strProOpt)
                    If edtRes2.Status = PromptStatus.OK Then
                        Dim lstPnt3d As New List(Of Point3d)
                        Dim lstTri As New List(Of TinTriangle)
                        Dim lstTinEdg As New List(Of TinEdge)
                        Dim intHed As New OldHeader
                        intHed.DesStr = "CAD Surface Converted to TIN"
                        '2.0 Get all the 2d triangles from the cad surface
                        Dim objColMas As New DBObjectCollection
                        Dim surCad As Cad_Surface = objId.GetObject(OpenMode.ForRead)
                        ' The exploded entities are never added to the drawing; only Region
                        ' results are used, each is exploded once more into its edges, and all of
                        ' them are disposed after the loop.
                        surCad.Explode(objColMas)
                        'Build 3d triangles from exploded cad surface
                        For Each enpReg2d As Cad_Entity In objColMas
                            If TypeOf (enpReg2d) Is Region Then
                                Dim colSegMas As New DBObjectCollection
                                Dim segLst As New List(Of Segment)
                                enpReg2d.Explode(colSegMas)
                                ' A facet counts only if it explodes into exactly three curves,
                                ' and only Line curves are kept, so a facet with an arc or four or
                                ' more edges fails the check at the next count test and adds no
                                ' triangle.
                                If colSegMas.Count = 3 Then
                                    For Each enpLin As Cad_Entity In colSegMas
                                        If TypeOf (enpLin) Is AcadLine Then
                                            Dim linCad As AcadLine = enpLin
                                            Dim newSeg As New Segment(linCad.StartPoint, linCad.EndPoint)
                                            segLst.Add(newSeg)
                                        End If
                                    Next enpLin
                                End If
                                ' The edge entities are disposed whether or not the facet was
                                ' accepted, because the segments have already copied their end
                                ' points.
                                For Each dboSeg As DBObject In colSegMas
                                    dboSeg.Dispose()
                                Next dboSeg
                                If segLst.Count = 3 Then
                                    ' Only the first chain returned by JoinVectors is used;
                                    ' intLabSeq assigns its first, second and third points to Id1,
                                    ' Id2 and Id3, and any further point is still passed to
                                    ' CheckAdd but sets no index.
                                    Dim lstVecLst As List(Of Point3d) = SegmentList.JoinVectors(segLst)(0)
                                    Dim intLabSeq As Integer = 1
                                    Dim triSur As TinTriangle '' Cad triangle to be built
                                    For Each pntPnt3d As Point3d In lstVecLst
                                        ' The index is looked up after CheckAdd, so a vertex
                                        ' shared with an earlier facet resolves to the position it
                                        ' already holds rather than a new entry.
                                        SupExtPoint3d.CheckAdd(lstPnt3d, pntPnt3d)
                                        Select Case intLabSeq
                                            Case 1
                                                triSur.Id1 = lstPnt3d.IndexOf(pntPnt3d)
                                            Case 2
                                                triSur.Id2 = lstPnt3d.IndexOf(pntPnt3d)
                                            Case 3
                                                triSur.Id3 = lstPnt3d.IndexOf(pntPnt3d)
                                        End Select
                                        intLabSeq += 1
                                    Next pntPnt3d
                                    lstTri.Add(triSur)
                                End If
                            End If
                        Next enpReg2d
                        For Each dboReg As DBObject In objColMas
                            dboReg.Dispose()
                        Next dboReg
                        '2.5 Point Counnt
                        intHed.NumPts = lstPnt3d.Count
                        intHed.NumTri = lstTri.Count
                        '3.0 Write the TIN File
                        Dim strTmpFil As String = Path.GetTempPath & "tempfile.mst"
                        ComSurFileIO.WriteTinFile(strTmpFil, 0, intHed, lstTinEdg.ToArray, lstTri.ToArray, lstPnt3d.ToArray, Nothing)
                        '4.0 Import The TIN File
                        Surfaces.ImportTin(strTmpFil, edtRes2.StringResult, "")
                        '5.0 Cleanup Gracefully
                        If boDelObj = True Then '' User has Delete Obkect turned on
                            ' surCad was opened ForRead, so it must be upgraded before Erase; the
                            ' erase takes effect when the transaction commits.
                            surCad.UpgradeOpen()
                            surCad.Erase()
                        End If
                    End If
                ElseIf TypeOf (ent) Is TinSurface Then
                    Dim objSur As CivSurface = objId.GetObject(OpenMode.ForRead)
                    Dim strProOpt As New PromptStringOptions(vbCrLf & "DS> Grid Surface Name:")
                    strProOpt.DefaultValue = objSur.Name & " (GRID)"
                    Dim edtRes2 As PromptResult = SupExtEditor.ActEdt.GetString(strProOpt)
                    If edtRes2.Status = PromptStatus.OK Then
                        Dim dblPntPro As New PromptDistanceOptions(vbCrLf & "DS> Grid Interval")
                        dblPntPro.AllowZero = False
                        dblPntPro.AllowNegative = False
                        dblPntPro.AllowNone = True
                        ' The interval defaults to the last value stored in the registry, or 10.0
                        ' the first time; zero and negative input are refused, Enter takes the
                        ' default, and the accepted value is saved back for the next run.
                        dblPntPro.DefaultValue = GenRegistry.RegGetValue("C3DTools", "SurConTyp", "CelSiz", 10.0)
                        dblPntPro.UseDefaultValue = True
                        Dim edtRes3 As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(dblPntPro)
                        If edtRes3.Status = PromptStatus.OK Then
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Converting TIN to Grid, Please Wait ...", False)
                            GenSystem.DoEvents()
                            GenRegistry.RegPutValue("C3DTools", "SurConTyp", "CelSiz", edtRes3.Value)
                            Dim dblGrdInc As Double = edtRes3.Value
                            Dim tinObj As TinSurface = CType(ent, TinSurface)
                            Dim strSurNam As String = edtRes2.StringResult
                            ' The new grid is always created with the "Border Only" style, which
                            ' is added to the drawing first if it is missing.
                            If civDoc.Styles.SurfaceStyles.Contains("Border Only") = False Then civDoc.Styles.SurfaceStyles.Add("Border Only")
                            Dim bltSurSty As ObjectId = civDoc.Styles.SurfaceStyles("Border Only")
                            ' X and Y spacing both equal the chosen interval, with orientation 0;
                            ' points are later added by column/row index, which is why the
                            ' finished grid is displaced at the end.
                            Dim snwSur As ObjectId = GridSurface.Create(strSurNam, dblGrdInc, dblGrdInc, 0, bltSurSty)
                            Dim surSur As GridSurface = snwSur.GetObject(OpenMode.ForWrite)
                            surSur.Description = Trim(tinObj.Description & " Converted to Grid") ' Description
                            surSur.CreateSnapshot()
                            surSur.RebuildSnapshot()
                            Dim surGenPro As GeneralSurfaceProperties = objSur.GetGeneralProperties
                            '=========================================================================== Begin 
                            Dim lldPnt3d As New Point3d(surGenPro.MinimumCoordinateX, surGenPro.MinimumCoordinateY, surGenPro.MinimumElevation) 'lower left
                            Dim urdPnt3d As New Point3d(surGenPro.MaximumCoordinateX, surGenPro.MaximumCoordinateY, surGenPro.MaximumElevation)  'upper right
                            Dim extObj As New Extents3d(lldPnt3d, urdPnt3d)
                            Dim dblStrX As Double = GenDouble.RoundBy(surGenPro.MinimumCoordinateX, -dblGrdInc)
                            Dim dblStrY As Double = GenDouble.RoundBy(surGenPro.MinimumCoordinateY, -dblGrdInc)
                            Dim dblEndX As Double = GenDouble.RoundBy(surGenPro.MaximumCoordinateX, dblGrdInc)
                            Dim dblEndY As Double = GenDouble.RoundBy(surGenPro.MaximumCoordinateY, dblGrdInc)
                            ' Node counts include both end nodes: start 100 and end 150 at
                            ' interval 10 give (150-100)/10+1 = 6. Assigning the Double to an
                            ' Integer rounds to the nearest whole number rather than truncating.
                            Dim dblPntCntX As Integer = ((dblEndX - dblStrX) / dblGrdInc) + 1
                            Dim dblPntCntY As Integer = ((dblEndY - dblStrY) / dblGrdInc) + 1
                            ' Despite the names, dblSrtPosX carries the running Y coordinate
                            ' (starting at dblStrY) and dblSrtPosY the running X (reset to dblStrX
                            ' on every row); both are passed in X, Y order below, so each node is
                            ' sampled at its true position.
                            Dim dblSrtPosX As Double = dblStrY
                            ' The test point takes the mid elevation of the extents so it lies
                            ' within their Z range, leaving X and Y to decide the enclosure test.
                            Dim dblLevCen As Double = extObj.Center.Z
                            SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing:", dblPntCntY)
                            For intCurPntY As Integer = 0 To dblPntCntY - 1
                                Dim dblSrtPosY As Double = dblStrX
                                For intCurPntX As Integer = 0 To dblPntCntX - 1
                                    Dim pnt3dCur As New Point3d(dblSrtPosY, dblSrtPosX, dblLevCen)
                                    ' Nodes outside the source's XY bounding box are skipped.
                                    ' Nodes inside the box but off the TIN throw
                                    ' PointNotOnEntityException, which is swallowed, so those
                                    ' nodes stay empty in the grid.
                                    If SupExtExtents3d.Encloses(extObj, pnt3dCur, False) = True Then
                                        Try
                                            Dim dblElevaMea As Double = objSur.FindElevationAtXY(dblSrtPosY, dblSrtPosX)
                                            ' GridLocation takes the column index first, then the
                                            ' row index.
                                            Dim gridLoc As New GridLocation(intCurPntX, intCurPntY)
                                            surSur.AddPoint(gridLoc, dblElevaMea)
                                        Catch exPoiNotOntEnt As PointNotOnEntityException
                                        End Try
                                    End If
                                    dblSrtPosY += dblGrdInc
                                Next intCurPntX
                                dblSrtPosX += dblGrdInc
                                SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                            Next intCurPntY
                            SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                            ' Points added one by one only appear in the surface after this
                            ' rebuild; the snapshot is then refreshed to match.
                            surSur.Rebuild()
                            surSur.RebuildSnapshot()
                            ' Moves the grid by the sampled start corner so that each index-based
                            ' node lands where it was sampled: node (2, 3) at interval 10 with
                            ' start (100, 200) ends up at (120, 230).
                            surSur.TransformBy(Matrix3d.Displacement(New Vector3d(dblStrX, dblStrY, 0)))
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Grid Surface [" & strSurNam & "] Created.", True)
                            GenSystem.DoEvents()
                        End If '' User Escape check
                    End If
                ElseIf TypeOf (ent) Is GridSurface Then
                    Dim surCur As CivSurface = objId.GetObject(OpenMode.ForRead)
                    Dim strProOpt As New PromptStringOptions(vbCrLf & "DS> TIN Surface Name:")
                    strProOpt.DefaultValue = surCur.Name & " (TIN)"
                    Dim edtRes2 As PromptResult = SupExtEditor.ActEdt.GetString(strProOpt)
                    If edtRes2.Status = PromptStatus.OK Then
                        Dim gridObj As GridSurface = CType(ent, GridSurface)
                        Dim lstPnt3d As New List(Of Point3d)
                        Dim lstTri As New List(Of TinTriangle)
                        Dim lstTinEdg As New List(Of TinEdge)
                        Dim intHed As New OldHeader
                        intHed.DesStr = Trim(gridObj.Description & " Converted to TIN") ' Description
                        '2.0 Get all the 3d triangles from the grid surface
                        For Each cellCur As GridSurfaceCell In gridObj.Cells
                            ' Cells without valid elevations are skipped and leave a hole in the
                            ' TIN.
                            If cellCur.IsValid = True Then
                                'GridLocation Side Strting with LL going CCW
                                Dim gp1 As Point3d = cellCur.BottomLeftVertex.Location 'LL
                                Dim gp2 As Point3d = cellCur.TopLeftVertex.Location      'UL
                                Dim gp3 As Point3d = cellCur.TopRightVertex.Location      'UR
                                Dim gp4 As Point3d = cellCur.BottomRightVertex.Location  'LR
                                Dim triCurA, triCurB As TinTriangle ' Two triangles per cell
                                Dim vrtInd1, vtxInd2, vtxInd3, vtxInd4 As Integer
                                ' Contains followed by IndexOf gives corners shared with
                                ' neighbouring cells a single index. Both calls scan the whole
                                ' list, so the time taken grows with the square of the vertex
                                ' count.
                                If lstPnt3d.Contains(gp1) = False Then lstPnt3d.Add(gp1) : vrtInd1 = lstPnt3d.Count - 1 Else vrtInd1 = lstPnt3d.IndexOf(gp1)
                                If lstPnt3d.Contains(gp2) = False Then lstPnt3d.Add(gp2) : vtxInd2 = lstPnt3d.Count - 1 Else vtxInd2 = lstPnt3d.IndexOf(gp2)
                                If lstPnt3d.Contains(gp3) = False Then lstPnt3d.Add(gp3) : vtxInd3 = lstPnt3d.Count - 1 Else vtxInd3 = lstPnt3d.IndexOf(gp3)
                                If lstPnt3d.Contains(gp4) = False Then lstPnt3d.Add(gp4) : vtxInd4 = lstPnt3d.Count - 1 Else vtxInd4 = lstPnt3d.IndexOf(gp4)
                                ' Each cell is split along its LL–UR diagonal: triangle A is LL,
                                ' UL, UR and triangle B is LL, UR, LR, so both triangles wind in
                                ' the same direction.
                                triCurA.Id1 = vrtInd1 : triCurA.Id2 = vtxInd2 : triCurA.Id3 = vtxInd3
                                lstTri.Add(triCurA)
                                triCurB.Id1 = vrtInd1 : triCurB.Id2 = vtxInd3 : triCurB.Id3 = vtxInd4
                                lstTri.Add(triCurB)
                            End If
                        Next cellCur
                        '2.5 Point Counnt
                        intHed.NumPts = lstPnt3d.Count : intHed.NumTri = lstTri.Count
                        '3.0 Write the TIN File
                        Dim strTmpFil As String = Path.GetTempPath & "tempfile.mst"
                        ' This branch also writes with an empty edge array and the same fixed temp
                        ' file name, so it overwrites any file left by the other conversion.
                        ComSurFileIO.WriteTinFile(strTmpFil, 0, intHed, lstTinEdg.ToArray, lstTri.ToArray, lstPnt3d.ToArray, Nothing)
                        '4.0 Import The TIN File
                        Surfaces.ImportTin(strTmpFil, edtRes2.StringResult, "") '16.0 Import the tin File to a surface
                    End If
                End If
                ' Commits on every path, including cancelled inner prompts, where nothing was
                ' changed.
                objTrans.Commit()
            End Using '' Obj Ref and Tmp Tran
        End If '' End of entity select result
    End Sub

#End Region

End Module
