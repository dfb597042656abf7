' Holds two Civil 3D surface commands that share the module-level VisDic dictionary and registry
' settings. TrimBounds asks for a TIN or grid surface, a boundary entity and a sampling interval,
' and turns the boundary into a point list. A TIN surface is cropped into a new surface built in a
' separate database, which is then inserted into the active drawing. A grid surface is trimmed in
' place by deleting its vertices outside the boundary. Visibility toggles the surfaces: the first
' call saves each surface's style in VisDic under the drawing's fingerprint and applies a
' no-display style, and the next call restores the saved styles.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.ApplicationServices.DocumentCollection
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.BoundaryRepresentation
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.OpenMode
Imports Autodesk.AutoCAD.DatabaseServices.OsnapModes
Imports Autodesk.AutoCAD.DatabaseServices.LayerFilter
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.EditorInput.Editor
Imports Autodesk.AutoCAD.EditorInput.PromptResult
Imports Autodesk.AutoCAD.EditorInput.PromptStatus
Imports AecBase = Autodesk.Aec.PropertyData.DatabaseServices
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.Civil.Runtime
Imports DotNetSupp.GenRegistry
Imports DotNetSupp.GenDateTime
Imports DotNetSupp.GenSystem
Imports DotNetSupp.GenTextFile
Imports ApplicationServices = Autodesk.AutoCAD.ApplicationServices
Imports DocumentCollection = Autodesk.AutoCAD.ApplicationServices.DocumentCollection
Imports EditorInput = Autodesk.AutoCAD.EditorInput
Imports Core = Autodesk.AutoCAD.ApplicationServices.Core
Imports RuntimeServices = Autodesk.AutoCAD.Runtime
Imports System.Runtime.InteropServices
Imports System.Reflection

Partial Public Module SurCmdUtils

#Region "Trim Bounds"
    ''' <summary>
    ''' Each prompt ends the command quietly when it is cancelled. Only an exact TinSurface or
    ''' GridSurface can be picked.
    ''' </summary>
    Public Sub TrimBounds()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim SurPmt As PromptEntityOptions = New PromptEntityOptions(vbLf & "DS> Select Surface: ")
        ' SetRejectMessage has to come before AddAllowedClass, which throws an exception if no
        ' reject message has been set.
        SurPmt.SetRejectMessage(vbLf & "DS> Selection Error !")
        SurPmt.AddAllowedClass(GetType(TinSurface), True)
        SurPmt.AddAllowedClass(GetType(GridSurface), True)
        Dim SurRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(SurPmt)
        If SurRes.Status = PromptStatus.OK Then
            Dim SurObjKey As String = ""
            Dim SurObjId As ObjectId = SurRes.ObjectId
            Dim SurDbs As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
            Dim DelOld As Boolean = IIf(Core.Application.GetSystemVariable("DELOBJ") = 0, False, True)
            Using SurTrs As Transaction = SurDbs.TransactionManager.StartTransaction
                Dim BlkTbl As BlockTable = SurDbs.BlockTableId.GetObject(ForWrite)
                Dim MdlBtr As BlockTableRecord = SurTrs.GetObject(BlkTbl(BlockTableRecord.ModelSpace), ForWrite)
                Dim SurObj As Autodesk.Civil.DatabaseServices.Surface = SurTrs.GetObject(SurObjId, ForRead)
                Dim BndPmt As PromptEntityOptions = New PromptEntityOptions(vbLf & "DS> Boundary Object: ")
                BndPmt.SetRejectMessage(vbLf & "DS> Selection Error !")
                Dim BndRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(BndPmt)
                If BndRes.Status = PromptStatus.OK Then
                    ' The prompt text says that an interval of zero samples only the boundary's
                    ' vertices. AllowNone lets Enter accept the default, and the default is the
                    ' interval used on the previous run.
                    Dim IntVrt As PromptDistanceOptions = New PromptDistanceOptions(vbCrLf & "DS> Interval (0.0 for Vertices)")
                    IntVrt.AllowZero = True
                    IntVrt.AllowNone = True
                    IntVrt.DefaultValue = RegGetValue("C3DTools", "SurMulCmd", "TrmInt", 0.0)
                    Dim IntRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(IntVrt)
                    If IntRes.Status = PromptStatus.OK Then
                        Dim BndInt As Double = IntRes.Value
                        Dim BndObjId As ObjectId = BndRes.ObjectId
                        ' The interval is written back to the registry so that the next run offers
                        ' it as the default.
                        RegPutValue("C3DTools", "SurMulCmd", "TrmInt", BndInt)
                        Dim BndDbo As Autodesk.AutoCAD.DatabaseServices.Entity = SurTrs.GetObject(BndObjId, ForRead)
                        ' The boundary is sampled at the chosen interval, and the same point list
                        ' drives both the crop and the grid vertex test below.
                        Dim BndPnt3dCol As List(Of Point3d) = SupExtEntity.Points(BndDbo, BndInt)
                        ' A polygon needs at least three points, so for example a line that yields
                        ' only two points is reported and nothing is trimmed.
                        If BndPnt3dCol.Count > 2 Then
                            ' Abs keeps the test independent of any sign the area carries.
                            ' Collinear points give an area of zero and are rejected.
                            If Math.Abs(SupExtPoint3d.Area(BndPnt3dCol)) > 0.0 Then
                                If TypeOf SurObj Is TinSurface Then
                                    ' The cropped surface takes its name from DateTimeKey, and
                                    ' that name is echoed once the surface is inserted.
                                    Dim SurObjNme As String = DateTimeKey(Nothing)
                                    ' CreateByCropping builds the new surface in this separate
                                    ' database rather than in the drawing. The Using block
                                    ' disposes the database once its contents have been inserted.
                                    Using SurObjDbs As Database = New Database(True, True)
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Trimming " & SurObj.Name.ToUpper & " ... ", False)
                                    DoEvents()
                                    Dim SurTinObj As TinSurface = SurTrs.GetObject(SurObjId, ForWrite)
                                    TinSurface.CreateByCropping(SurObjDbs, SurObjNme, SurTinObj.ObjectId, SupExtPntCollection.ToCollection(BndPnt3dCol))
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Trimming " & SurObj.Name.ToUpper & " ... Done.", True)
                                    DoEvents()
                                    ' An identity matrix copies the cropped surface into the
                                    ' active drawing at its original coordinates.
                                    SupExtDatabase.ActDbs.Insert(Matrix3d.Identity, SurObjDbs, True)
                                    End Using
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Trimmed Surface [" & SurObjNme & "] Inserted Into Drawing.", True)
                                    DoEvents()
                                ElseIf TypeOf SurObj Is GridSurface Then
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Trimming " & SurObj.Name.ToUpper & " ... ", False)
                                    DoEvents()
                                    Dim SurGrdObj As GridSurface = SurTrs.GetObject(SurObjId, ForWrite)
                                    ' When the grid surface has no snapshot, one is created and
                                    ' rebuilt before its DEM file definitions are removed. The
                                    ' surface data then persists after the definitions are gone
                                    ' and are no longer available to rebuild from.
                                    If Not SurGrdObj.HasSnapshot Then
                                        SurGrdObj.CreateSnapshot()
                                        SurGrdObj.RebuildSnapshot()
                                        ' Removing from the last index down keeps the earlier
                                        ' indices valid while RemoveAt shifts the items that
                                        ' follow.
                                        For i As Integer = SurGrdObj.DEMFilesDefinition.Count - 1 To 0 Step -1
                                            SurGrdObj.DEMFilesDefinition.RemoveAt(i)
                                        Next
                                    End If
                                    Dim IdxLocLst As List(Of GridLocation) = New List(Of GridLocation)
                                    Dim SurGrdVrtCol As GridSurfaceVertexCollection = SurGrdObj.GetVertices(False)
                                    ' The boundary entity's extents are passed to PntInPoly
                                    ' together with its sampled points.
                                    Dim BndExt3d As Extents3d = BndDbo.GeometricExtents
                                    For Each Vrt As GridSurfaceVertex In SurGrdVrtCol
                                        ' The grid locations of vertices that fall outside the
                                        ' boundary are collected first. DeletePoints then removes
                                        ' them all in one call, so the vertex collection is not
                                        ' changed while it is being enumerated.
                                        If Not SupExtMath.PntInPoly(Vrt.Location, BndExt3d, BndPnt3dCol, False) Then
                                            IdxLocLst.Add(Vrt.GridLocation)
                                        End If
                                    Next
                                    SurGrdObj.DeletePoints(IdxLocLst)
                                    ' The snapshot is rebuilt so that it reflects the deleted
                                    ' vertices.
                                    SurGrdObj.RebuildSnapshot()
                                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Trimming " & SurObj.Name.ToUpper & " ... Done.", True)
                                    DoEvents()
                                End If
                            Else
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Boundary contains no area!", True)
                            End If
                        Else
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Requires 3 or more points!", True)
                        End If
                    End If
                End If
                ' The commit runs whenever a surface was picked, including when a later prompt was
                ' cancelled. Without it, disposing the transaction would discard the grid surface
                ' edits.
                SurTrs.Commit()
            End Using
        End If
    End Sub
#End Region

#Region "Visibility"
    ''' <summary>
    ''' Each call flips the state for the active drawing: it hides all surfaces if none are saved,
    ''' and otherwise it restores them.
    ''' </summary>
    Public Sub Visibility()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")
        Dim SurCvlDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim SurDbs As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Using SurTrs As Transaction = SurDbs.TransactionManager.StartTransaction
            Dim SurSty As String = "_No Display"
            ' The style is created by name the first time it is needed and is looked up by name
            ' afterwards.
            If Not SurCvlDoc.Styles.SurfaceStyles.Contains(SurSty) Then
                Dim SurStyId As ObjectId = SurCvlDoc.Styles.SurfaceStyles.Add(SurSty)
            End If
            Dim SurDspId As ObjectId = SurCvlDoc.Styles.SurfaceStyles(SurSty)
            ' Keying on the drawing's fingerprint lets each open drawing keep its own set of saved
            ' styles.
            Dim SurDwgFrp As String = SurDbs.FingerprintGuid
            If Not VisDic.ContainsKey(SurDwgFrp) Then
                Dim SurObjIdDic As Dictionary(Of ObjectId, ObjectId) = New Dictionary(Of ObjectId, ObjectId)
                For Each SurObjId As ObjectId In SurCvlDoc.GetSurfaceIds()
                    Dim SurObjDbo As Autodesk.Civil.DatabaseServices.Surface = SurTrs.GetObject(SurObjId, ForWrite)
                    ' The lock is cleared so that the style can change and is then put back as it
                    ' was. The lock of a reference surface is never touched.
                    Dim SurObjDboLck As Boolean = SurObjDbo.Lock
                    If Not SurObjDbo.IsReferenceObject Then
                        SurObjDbo.Lock = False
                    End If
                    ' The original style is recorded before it is overwritten, and this record is
                    ' the only way to restore it later.
                    SurObjIdDic.Add(SurObjDbo.ObjectId, SurObjDbo.StyleId)
                    SurObjDbo.StyleId = SurDspId
                    If Not SurObjDbo.IsReferenceObject Then
                        SurObjDbo.Lock = SurObjDboLck
                    End If
                Next
                VisDic.Add(SurDwgFrp, SurObjIdDic)
            Else
                Dim SurObjIdDic As Dictionary(Of ObjectId, ObjectId) = VisDic(SurDwgFrp)
                For Each SurObjIdKvp As KeyValuePair(Of ObjectId, ObjectId) In SurObjIdDic
                    Dim SurObjId As ObjectId = SurObjIdKvp.Key
                    Dim SurObjStyId As ObjectId = SurObjIdKvp.Value
                    ' Surfaces erased since they were hidden are skipped. Surfaces created after
                    ' hiding are not in the dictionary, so they keep their current style.
                    If SurObjId.IsErased Then Continue For
                    Dim SurObjDbo As Autodesk.Civil.DatabaseServices.Surface = SurTrs.GetObject(SurObjId, ForWrite)
                    Dim SurObjDboLck As Boolean = SurObjDbo.Lock
                    If Not SurObjDbo.IsReferenceObject Then
                        SurObjDbo.Lock = False
                    End If
                    SurObjDbo.StyleId = SurObjStyId
                    If Not SurObjDbo.IsReferenceObject Then
                        SurObjDbo.Lock = SurObjDboLck
                    End If
                Next
                ' Dropping the entry means the next call hides the surfaces again, and it takes
                ' fresh styles at that time.
                VisDic.Remove(SurDwgFrp)
            End If
            ' The commit applies both the style changes and any newly added style to the drawing.
            SurTrs.Commit()
        End Using
    End Sub
#End Region

End Module
