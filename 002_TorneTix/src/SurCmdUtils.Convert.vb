' Converts a picked surface between formats inside one transaction, with the branch chosen by the
' entity's runtime type. An AutoCAD surface is exploded into triangular regions, written as a TIN
' file to the temp folder, and imported under a prompted name. A Civil 3D TIN surface is sampled
' on a regular grid into a new grid surface. A grid surface has each valid cell split into two
' triangles and written and imported the same way. Every prompt that is cancelled exits before the
' commit, so the transaction is disposed without its changes.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports TorneTix.ComSurFileIO
Imports DotNetSupp.GenRegistry
Imports DotNetSupp.GenSystem
Imports CadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Partial Public Module SurCmdUtils
#Region "Utility"
    Public Sub Convert()
        '
        ' - Init message
        '
        Dim oEdt As Editor
        ' All later prompts and echoes go to this editor, whose command help is cleared first.
        oEdt = SupExtEditor.ActEdt()
        SupExtEditor.SetCommandHelp(oEdt, "")
        '
        ' - Select surface entity
        '
        Dim oPEO As PromptEntityOptions = New PromptEntityOptions(vbLf & "DS> Select Surface: ")
        Dim oPER As PromptEntityResult
        oPEO.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' Only these three entity classes can be picked, and each one maps to one of the branches
        ' below.
        oPEO.AddAllowedClass(GetType(Autodesk.AutoCAD.DatabaseServices.Surface), True)
        oPEO.AddAllowedClass(GetType(TinSurface), True)
        oPEO.AddAllowedClass(GetType(GridSurface), True)
        oPER = SupExtEditor.ActEdt.GetEntity(oPEO)
        ' - Check prompt status
        If oPER.Status <> PromptStatus.OK Then Exit Sub
        '
        ' - Get entity ID
        '
        Dim oEntitId As ObjectId
        oEntitId = oPER.ObjectId
        '
        ' - Get document variable
        '
        Dim oCivilDoc As CivilDocument
        oCivilDoc = CivilApplication.ActiveDocument
        '
        ' - Get active document
        '
        Dim oDoc As Document = CadApp.DocumentManager.MdiActiveDocument
        '
        ' - Handle delete obj sys var
        '
        Dim bEraseOld As Boolean
        ' DELOBJ is read once here; any nonzero value makes the AutoCAD surface branch erase its
        ' source after the import, and the other branches ignore it.
        bEraseOld = CBool(IIf(CadApp.GetSystemVariable("DELOBJ") = 0, False, True))
        '
        ' - Start db transaction
        '
        Using oTr As Transaction = oDoc.Database.TransactionManager.StartTransaction
            '
            ' - Get surface entity
            '
            Dim oCivEntit As Autodesk.AutoCAD.DatabaseServices.Entity = DirectCast(oEntitId.GetObject(OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Entity)
            '
            ' - CAD surface
            '
            If (TypeOf (oCivEntit) Is Autodesk.AutoCAD.DatabaseServices.Surface) Then
                '
                ' - Prompt file name
                '
                Dim oPSO1 As New PromptStringOptions(vbCrLf + "DS> Tin Surface Name:")
                ' The suggested TIN name is the source entity's handle in upper case, so it
                ' differs for each picked surface.
                oPSO1.DefaultValue = SupExtObjectId.HandleString(oCivEntit.ObjectId).ToUpper
                Dim oPRS1 As PromptResult = SupExtEditor.ActEdt.GetString(oPSO1)
                ' - Check prompt status
                If oPRS1.Status <> PromptStatus.OK Then Exit Sub
                '
                ' - Create new tin object
                '
                Dim oOTin As New TinSupport.OldHeader
                '
                ' - Point list
                '
                Dim oPtList As New List(Of Point3d)
                '
                ' - Face list
                '
                Dim oTriList As New List(Of TinSupport.TinTriangle)
                '
                ' - Edge list
                '
                Dim oEdgList As New List(Of TinSupport.TinEdge)
                '
                ' - Set info
                '
                oOTin.DesStr = "CAD Surface Converted to TIN"
                '
                ' - Get surface object
                '
                Dim oObjColl As New DBObjectCollection
                ' This is the same object already opened as oCivEntit, cast to the AutoCAD Surface
                ' type so it can be exploded and later erased.
                Dim oCadSur As Autodesk.AutoCAD.DatabaseServices.Surface = DirectCast(oEntitId.GetObject(OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Surface)
                ' - Explode surface
                oCadSur.Explode(oObjColl)
                '
                ' - Scan the object list
                '
                For Each oEnt As Autodesk.AutoCAD.DatabaseServices.Entity In oObjColl
                    '
                    ' - Cast region
                    '
                    If (TypeOf oEnt Is Region) Then
                        '
                        ' - Explode region in lines
                        '
                        Dim oObjCol2 As New DBObjectCollection
                        ' Each region is exploded again into its boundary curves, and only a
                        ' region whose boundary yields exactly three objects is kept as a
                        ' candidate triangle.
                        oEnt.Explode(oObjCol2)
                        '
                        ' - Retain only triangular regions
                        '
                        If oObjCol2.Count = 3 Then
                            '
                            ' - Init segment list
                            '
                            Dim oSegLst As New List(Of Segment)
                            ' - Scan the object list
                            For Each oEnt2 As Autodesk.AutoCAD.DatabaseServices.Entity In oObjCol2
                                '
                                ' - Cast a line
                                '
                                If TypeOf oEnt2 Is Line Then
                                    Dim oLin As Line = CType(oEnt2, Line)
                                    ' Only Line curves become segments, so a three-curve region
                                    ' that contains an arc or spline ends up with fewer than three
                                    ' segments and is dropped below.
                                    oSegLst.Add(New Segment(oLin.StartPoint, oLin.EndPoint))
                                End If
                            Next
                            '
                            ' - Join segments
                            '
                            If oSegLst.Count = 3 Then
                                ' The three segments are joined into point chains and only the
                                ' first chain is used; its points are walked in order to fill the
                                ' triangle's three vertex slots.
                                Dim oPgl As List(Of Point3d) = SegmentList.JoinVectors(oSegLst).Item(0)
                                Dim oTri As TinSupport.TinTriangle
                                ' - Vertex number
                                Dim oVtx As Integer = 1
                                ' - Scan points in polyline
                                For Each oP3d As Point3d In oPgl
                                    ' - Add point
                                    SupExtPoint3d.CheckAdd(oPtList, oP3d)
                                    ' - Sets the triangle's indexes
                                    Select Case oVtx
                                        ' The index is taken with IndexOf after CheckAdd, so it is
                                        ' the position of the first equal point in oPtList, and a
                                        ' vertex shared by neighbouring triangles gets the same
                                        ' index. Only vertices 1 to 3 set an index; a fourth point
                                        ' in the chain still passes through CheckAdd but sets no
                                        ' index.
                                        Case 1 : oTri.Id1 = CUInt(oPtList.IndexOf(oP3d))
                                        Case 2 : oTri.Id2 = CUInt(oPtList.IndexOf(oP3d))
                                        Case 3 : oTri.Id3 = CUInt(oPtList.IndexOf(oP3d))
                                    End Select
                                    '
                                    oVtx += 1
                                Next
                                '
                                ' - Add triangle
                                oTriList.Add(oTri)
                            End If
                        End If
                        ' - Release exploded lines
                        For Each oDbo As DBObject In oObjCol2
                            ' Exploded objects are new, non-database objects owned by this code,
                            ' so each one is disposed once its geometry has been copied.
                            oDbo.Dispose()
                        Next
                    End If
                Next
                ' - Release exploded objects
                For Each oDbo As DBObject In oObjColl
                    ' The region collection is released only after all its regions have been
                    ' processed, because the loop above still reads them.
                    oDbo.Dispose()
                Next
                ' - Set point number
                oOTin.NumPts = oPtList.Count
                ' - Set triangle number
                oOTin.NumTri = oTriList.Count
                '
                ' - Estabilish filename
                Dim sFile As String = System.IO.Path.GetTempPath & "tempfile.mst"
                '
                ' - Create a new tin file
                ComSurFileIO.WriteTinFile(sFile, CInt(0), oOTin, oEdgList.ToArray, oTriList.ToArray, oPtList.ToArray, Nothing)
                '
                ' - Import tin
                Surfaces.ImportTin(sFile, oPRS1.StringResult, "")
                '
                ' - Erase old surface
                If bEraseOld Then
                    ' The surface was opened for read, so it has to be upgraded to write before
                    ' Erase can be called.
                    oCadSur.UpgradeOpen()
                    oCadSur.Erase()
                End If
                '
                ' - Tin surface
                '
            ElseIf (TypeOf oCivEntit Is TinSurface) Then
                Dim oTinSur As Autodesk.Civil.DatabaseServices.Surface = DirectCast(oEntitId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Surface)
                '
                ' - Prompt new name
                '
                Dim oPSO1 As New PromptStringOptions(vbCrLf + "DS> Grid Surface Name:")
                ' The suggested grid name is the TIN name with " (GRID)" appended.
                oPSO1.DefaultValue = oTinSur.Name & " (GRID)"
                Dim oPRS1 As PromptResult = SupExtEditor.ActEdt.GetString(oPSO1)
                ' - Check prompt status
                If oPRS1.Status <> PromptStatus.OK Then Exit Sub
                '
                ' - Prompt interval
                '
                Dim oPDO As New PromptDistanceOptions(vbCrLf + "DS> Grid Interval")
                oPDO.AllowZero = False
                oPDO.AllowNegative = False
                oPDO.AllowNone = True
                ' The default cell size comes from the registry under C3DTools/SurConTyp/CelSiz.
                ' Zero and negative distances are refused, so fCelSiz is always positive in the
                ' divisions below.
                oPDO.DefaultValue = CDbl(RegGetValue("C3DTools", "SurConTyp", "CelSiz", 10.0))
                Dim oPDS As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(oPDO)
                ' - Check prompt status
                If (oPDS.Status <> PromptStatus.OK) Then Exit Sub
                '
                ' - Create a grid surface from a generic surface
                '
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Converting TIN to Grid, Please Wait ...", False)
                DoEvents()
                ' The entered value is saved under the same registry keys, so the next run offers
                ' it as the default.
                RegPutValue("C3DTools", "SurConTyp", "CelSiz", oPDS.Value)
                '
                ' - Cell size
                '
                Dim fCelSiz As Double = oPDS.Value
                '
                ' - Tin surface
                '
                Dim oSrcObj As TinSurface = DirectCast(oCivEntit, TinSurface)
                '
                ' - New surface name
                '
                Dim sSurNam As String = oPRS1.StringResult
                ' - Style
                If Not oCivilDoc.Styles.SurfaceStyles.Contains("Border Only") Then
                    ' The "Border Only" style is created when it is missing and reused otherwise,
                    ' so repeated runs do not add duplicates.
                    oCivilDoc.Styles.SurfaceStyles.Add("Border Only")
                End If
                Dim oStyId As ObjectId = oCivilDoc.Styles.SurfaceStyles.Item("Border Only")
                '
                ' - Create new surface
                '
                Dim oNewId As ObjectId = GridSurface.Create(sSurNam, fCelSiz, fCelSiz, 0.0, oStyId)
                '
                ' - Open new surface
                '
                Dim oTarObj As GridSurface = DirectCast(oNewId.GetObject(OpenMode.ForWrite), GridSurface)
                ' Trim drops the leading space when the source has no description, which leaves
                ' just "Converted to Grid".
                oTarObj.Description = Trim(oSrcObj.Description & " Converted to Grid")
                oTarObj.CreateSnapshot()
                oTarObj.RebuildSnapshot()
                '
                ' - Calcola lo spazio di inserimento dei punti
                '
                Dim oGenSurPro As GeneralSurfaceProperties = oTinSur.GetGeneralProperties
                ' The TIN's X, Y and elevation limits form the box that decides which grid nodes
                ' are sampled.
                Dim oP3mi As New Point3d(oGenSurPro.MinimumCoordinateX, oGenSurPro.MinimumCoordinateY, oGenSurPro.MinimumElevation)
                Dim oP3ma As New Point3d(oGenSurPro.MaximumCoordinateX, oGenSurPro.MaximumCoordinateY, oGenSurPro.MaximumElevation)
                Dim oExts As New Extents3d(oP3mi, oP3ma)
                '
                ' - Arrotonda alla proporzione della griglia
                '
                Dim fX1 As Double = DotNetSupp.GenDouble.RoundBy(oGenSurPro.MinimumCoordinateX, -fCelSiz)
                Dim fY1 As Double = DotNetSupp.GenDouble.RoundBy(oGenSurPro.MinimumCoordinateY, -fCelSiz)
                Dim fX2 As Double = DotNetSupp.GenDouble.RoundBy(oGenSurPro.MaximumCoordinateX, +fCelSiz)
                Dim fY2 As Double = DotNetSupp.GenDouble.RoundBy(oGenSurPro.MaximumCoordinateY, +fCelSiz)
                '
                ' - Righe e colonne
                '
                Dim iCel As Integer = CInt((fX2 - fX1) / fCelSiz + 1)
                ' Node counts include both ends. For example, with fX1 = 100, fX2 = 150 and a cell
                ' size of 10, iCel = CInt(50 / 10 + 1) = 6 columns at 100, 110, ..., 150.
                Dim iRow As Integer = CInt((fY2 - fY1) / fCelSiz + 1)
                '
                ' - Inserimento punti nella griglai
                '
                Dim fY As Double
                Dim fX As Double
                Dim fZ As Double
                '
                ' - Y
                '
                fY = fY1
                ' Z is fixed at the middle elevation of the box, so the enclosure test below in
                ' effect checks only the X and Y of each node.
                fZ = SupExtExtents3d.Center(oExts).Z
                ' - Progress init
                SupExtEditor.ProgressInit(oEdt, "Processing:", iRow)
                ' - Righe
                For jRow As Integer = 0 To iRow - 1
                    ' - X
                    fX = fX1
                    ' - Celle
                    For iCol As Integer = 0 To iCel - 1
                        ' Nodes outside the TIN's bounding box are skipped without querying the
                        ' surface; the last row or column may lie past the box because of the
                        ' outward rounding.
                        If SupExtExtents3d.Encloses(oExts, New Point3d(fX, fY, fZ), False) Then
                            Try
                                ' A node can be inside the bounding box but off the TIN itself.
                                ' FindElevationAtXY then raises PointNotOnEntityException, which
                                ' is caught so that the cell is simply left without a point.
                                Dim oElev As Double = oTinSur.FindElevationAtXY(fX, fY)
                                ' The grid location uses zero-based column and row indexes, not
                                ' world coordinates; fX and fY are used only for sampling.
                                Dim oGrdLoc As New GridLocation(iCol, jRow)
                                oTarObj.AddPoint(oGrdLoc, oElev)
                            Catch exc As Autodesk.Civil.PointNotOnEntityException
                            End Try
                        End If
                        ' - Cell bump
                        fX += fCelSiz
                    Next
                    ' - Row bump
                    fY += fCelSiz
                    ' - Progress bump
                    SupExtEditor.ProgressBump(oEdt)
                Next
                ' - Progress stop
                SupExtEditor.ProgressStop(oEdt)
                ' The surface is rebuilt only once, after all points have been added, rather than
                ' once for each point.
                oTarObj.Rebuild()
                oTarObj.RebuildSnapshot()
                ' The whole grid is shifted by (fX1, fY1), the world position that column 0 and
                ' row 0 were sampled at, so the indexed points line up with the source TIN.
                oTarObj.TransformBy(Matrix3d.Displacement(New Vector3d(fX1, fY1, 0.0)))
                '
                ' - Eco
                '
                SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Grid Surface [" & sSurNam & "] Created.", True)
                DoEvents()
                '
                ' - Grid surface
                '
            ElseIf (TypeOf oCivEntit Is GridSurface) Then
                ' The grid is opened here as a generic Civil surface just to read its name for the
                ' default; oGriSur2 below is the same object cast to GridSurface.
                Dim oGriSur As Autodesk.Civil.DatabaseServices.Surface = DirectCast(oEntitId.GetObject(OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Surface)
                '
                ' - Prompt new name
                '
                Dim oPSO2 As New PromptStringOptions(vbCrLf + "DS> TIN Surface Name:")
                oPSO2.DefaultValue = oGriSur.Name & " (TIN)"
                Dim oPRS2 As PromptResult = SupExtEditor.ActEdt.GetString(oPSO2)
                ' - Check prompt status
                If oPRS2.Status <> PromptStatus.OK Then Exit Sub
                '
                ' - Get Grid surface
                '
                Dim oGriSur2 As GridSurface = DirectCast(oCivEntit, GridSurface)
                '
                ' - Create new tin object
                '
                Dim oOTin As New TinSupport.OldHeader
                '
                ' - Point list
                '
                Dim oPtList As New List(Of Point3d)
                '
                ' - Face list
                '
                Dim oTriList As New List(Of TinSupport.TinTriangle)
                '
                ' - Edge list
                '
                Dim oEdgList As New List(Of TinSupport.TinEdge)
                '
                ' - Set info
                '
                oOTin.DesStr = Trim(oGriSur2.Description & " Converted to TIN")
                '
                ' - Scan the cells
                '
                For Each oGriSurCel As GridSurfaceCell In oGriSur2.Cells
                    ' Invalid cells are skipped, so they add no points and no triangles.
                    If oGriSurCel.IsValid Then
                        ' The four corners are read in counter-clockwise order starting at the
                        ' bottom left: BL, TL, TR, BR.
                        Dim oPt1 As Point3d = oGriSurCel.BottomLeftVertex.Location
                        Dim oPt2 As Point3d = oGriSurCel.TopLeftVertex.Location
                        Dim oPt3 As Point3d = oGriSurCel.TopRightVertex.Location
                        Dim oPt4 As Point3d = oGriSurCel.BottomRightVertex.Location
                        '
                        ' - Add point
                        '
                        Dim oI1 As Integer
                        Dim oI2 As Integer
                        Dim oI3 As Integer
                        Dim oI4 As Integer
                        ' - P1
                        If Not oPtList.Contains(oPt1) Then
                            oPtList.Add(oPt1)
                            oI1 = oPtList.Count - 1
                        Else
                            oI1 = oPtList.IndexOf(oPt1)
                        End If
                        ' - P2
                        If Not oPtList.Contains(oPt2) Then
                            oPtList.Add(oPt2)
                            oI2 = oPtList.Count - 1
                        Else
                            oI2 = oPtList.IndexOf(oPt2)
                        End If
                        ' - P3
                        If Not oPtList.Contains(oPt3) Then
                            oPtList.Add(oPt3)
                            oI3 = oPtList.Count - 1
                        Else
                            oI3 = oPtList.IndexOf(oPt3)
                        End If
                        ' - P4
                        If Not oPtList.Contains(oPt4) Then
                            oPtList.Add(oPt4)
                            oI4 = oPtList.Count - 1
                        Else
                            oI4 = oPtList.IndexOf(oPt4)
                        End If
                        '
                        ' - Add Triangles
                        '
                        Dim oTri1 As TinSupport.TinTriangle
                        ' Each cell is split along its BL–TR diagonal into (BL, TL, TR) and (BL,
                        ' TR, BR). For example, a first cell stores points 0 to 3 and gives
                        ' triangles (0,1,2) and (0,2,3). A later cell whose left corners match
                        ' those right corners reuses indexes 3 and 2.
                        oTri1.Id1 = CUInt(oI1)
                        oTri1.Id2 = CUInt(oI2)
                        oTri1.Id3 = CUInt(oI3)
                        oTriList.Add(oTri1)
                        ' - Add Triangles
                        Dim oTri2 As TinSupport.TinTriangle
                        oTri2.Id1 = CUInt(oI1)
                        oTri2.Id2 = CUInt(oI3)
                        oTri2.Id3 = CUInt(oI4)
                        oTriList.Add(oTri2)
                    End If
                Next
                ' - Set point number
                oOTin.NumPts = oPtList.Count
                ' - Set triangle number
                oOTin.NumTri = oTriList.Count
                '
                ' - Estabilish filename
                Dim sFile As String = System.IO.Path.GetTempPath & "tempfile.mst"
                '
                ' - Create a new tin file
                ComSurFileIO.WriteTinFile(sFile, CInt(0), oOTin, oEdgList.ToArray, oTriList.ToArray, oPtList.ToArray, Nothing)
                '
                ' - Import tin
                Surfaces.ImportTin(sFile, oPRS2.StringResult, "")
                '
                ' - End
                '
            End If
            '
            ' - End transaction
            '
            oTr.Commit()
        End Using
    End Sub
#End Region
End Module
