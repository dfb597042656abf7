' Provides two Civil 3D surface commands. TrimBounds asks for a TIN or grid surface, a boundary
' entity and a sampling interval, and turns the boundary into a point list. For a TIN it crops a
' new surface in a side database and inserts that into the drawing; for a grid it deletes the
' vertices that fall outside the boundary, in place. Visibility is a toggle: the first call saves
' every surface's style in VisDic, keyed by the drawing's fingerprint, and applies a hidden style;
' the next call restores the saved styles. Each command runs in one transaction that is committed
' at the end, even after a later prompt is cancelled.
Option Explicit On
Imports System.Collections.Generic
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles

Partial Public Module SurCmdUtils

#Region " Primary Data Dictionaries "

#End Region

#Region " Trim TIN Surfaces "

    ''' <summary>
    ''' Trims the chosen surface to a closed boundary, sampled either at its vertices or at a fixed
    ''' interval.
    ''' </summary>
    Sub TrimBounds()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "Data_Processing_Surface_Trim_Bounds")
        'get ent
        Dim oPmtEnt As New PromptEntityOptions(vbLf & "DS> Select Surface: ")
        oPmtEnt.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' True also accepts classes derived from these surface types.
        oPmtEnt.AddAllowedClass(GetType(TinSurface), True)
        oPmtEnt.AddAllowedClass(GetType(GridSurface), True)
        Dim oPmtEntRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(oPmtEnt)
        ' A cancelled selection exits before any transaction is started.
        If oPmtEntRes.Status <> PromptStatus.OK Then Exit Sub
        'get ent id
        Dim oEntId As ObjectId = oPmtEntRes.ObjectId
        'start transaction
        Dim oDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim oDelEnt As Boolean = CBool(IIf(Application.GetSystemVariable("DELOBJ") = 0, False, True))
        ' The prompts below run inside this transaction, and every path reaches the Commit at the
        ' end, including the paths where the user cancels.
        Using oTrans As Transaction = oDb.TransactionManager.StartTransaction
            'open block table
            Dim oBlkTbl As BlockTable = CType(oDb.BlockTableId.GetObject(OpenMode.ForWrite), BlockTable)
            'open block table record
            Dim oBlkRec As BlockTableRecord = CType(oTrans.GetObject(oBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            'open surface entity
            Dim oSur As Autodesk.Civil.DatabaseServices.Surface = CType(oTrans.GetObject(oEntId, OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Surface)
            'get boundary line
            Dim oPmtEnt1 As New PromptEntityOptions(vbLf & "DS> Boundary Object: ")
            oPmtEnt1.SetRejectMessage(vbLf & "DS> Selection Error !")
            Dim oPmtEntRes1 As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(oPmtEnt1)
            ' If the boundary selection fails, the code skips straight to the commit and changes
            ' nothing.
            If oPmtEntRes1.Status = PromptStatus.OK Then
                'get interval
                Dim oPmtInt As New PromptDistanceOptions(vbCrLf + "DS> Interval (0.0 for Vertices)")
                ' Zero is allowed because the prompt defines 0.0 as sampling the boundary's
                ' vertices. The value from the last run, kept in the registry, is offered as the
                ' default.
                oPmtInt.AllowZero = True
                oPmtInt.AllowNone = True
                oPmtInt.DefaultValue = CDbl(DotNetSupp.GenRegistry.RegGetValue("C3DTools", "SurMulCmd", "TrmInt", 0.0))
                Dim oPmtIntRes As PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(oPmtInt)
                If oPmtIntRes.Status = PromptStatus.OK Then
                    Dim dInt As Double = oPmtIntRes.Value
                    Dim oEntId1 As ObjectId = oPmtEntRes1.ObjectId
                    ' The interval is saved before it is used, so the next run offers it as the
                    ' default.
                    DotNetSupp.GenRegistry.RegPutValue("C3DTools", "SurMulCmd", "TrmInt", dInt)
                    'open entity obj
                    Dim oEnt As Autodesk.AutoCAD.DatabaseServices.Entity = CType(oTrans.GetObject(oEntId1, OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Entity)
                    'get points from bound
                    Dim oPntList As List(Of Point3d) = SupExtEntity.Points(oEnt, dInt)
                    ' A boundary needs at least three points to enclose an area; a two-point line
                    ' is rejected here.
                    If oPntList.Count > 2 Then
                        ' The absolute value is taken because the sign of the area depends on
                        ' winding. Collinear points give zero and are rejected.
                        If Math.Abs(SupExtPoint3d.Area(oPntList)) > 0 Then
                            If TypeOf oSur Is TinSurface Then
                                'set surf name
                                Dim sSurName As String = DotNetSupp.GenDateTime.DateTimeKey(Nothing)
                                'set temp db
                                Dim oTmpDb As New Database(True, True)
                                Try
                                'display
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Trimming " + oSur.Name.ToUpper + " ... ", False)
                                DotNetSupp.GenSystem.DoEvents()
                                'trim boundary
                                Dim oTinSurf As TinSurface = CType(oTrans.GetObject(oEntId, OpenMode.ForWrite), TinSurface)
                                ' Creates the cropped surface in the side database from the source
                                ' surface and the boundary point collection.
                                TinSurface.CreateByCropping(oTmpDb, sSurName, oTinSurf.ObjectId, SupExtPntCollection.ToCollection(oPntList))
                                'display
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Trimming " + oSur.Name.ToUpper + " ... Done.", True)
                                DotNetSupp.GenSystem.DoEvents()
                                'insert into primary database
                                SupExtDatabase.ActDbs.Insert(Matrix3d.Identity, oTmpDb, True)
                                oTmpDb.Dispose()
                                Finally
                                    ' Disposes the side database if an exception skipped the
                                    ' earlier Dispose. The IsDisposed check prevents disposing it
                                    ' twice.
                                    If Not oTmpDb.IsDisposed Then oTmpDb.Dispose()
                                End Try
                                'display
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Trimmed Surface [" + sSurName + "] Inserted Into Drawing.", True)
                                DotNetSupp.GenSystem.DoEvents()
                            ElseIf TypeOf oSur Is GridSurface Then
                                'display
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Trimming " + oSur.Name.ToUpper + " ... ", False)
                                DotNetSupp.GenSystem.DoEvents()
                                'trim boundary
                                Dim oGridSurf As GridSurface = CType(oTrans.GetObject(oEntId, OpenMode.ForWrite), GridSurface)
                                ' A grid surface without a snapshot gets one and is rebuilt from
                                ' it. Its DEM file definitions are then removed, so the vertex
                                ' deletions below apply to the snapshot data.
                                If Not oGridSurf.HasSnapshot Then
                                    oGridSurf.CreateSnapshot()
                                    oGridSurf.RebuildSnapshot()
                                    ' Removes items in reverse so each RemoveAt leaves the indices
                                    ' still to be visited unchanged.
                                    For i As Integer = oGridSurf.DEMFilesDefinition.Count - 1 To 0 Step -1
                                        oGridSurf.DEMFilesDefinition.RemoveAt(i)
                                    Next
                                End If
                                ' Outside vertices are collected first and deleted in one call
                                ' afterward, so the vertex collection is not changed while it is
                                ' being enumerated.
                                Dim oDelGrids As New List(Of GridLocation)
                                Dim oAllGridVerts As GridSurfaceVertexCollection = oGridSurf.GetVertices(False)
                                Dim oBrkEntExt As Autodesk.AutoCAD.DatabaseServices.Extents3d = oEnt.GeometricExtents
                                For Each oGridVert As GridSurfaceVertex In oAllGridVerts
                                    ' Every vertex that this test reports as not inside the
                                    ' boundary is marked for deletion. The boundary's extents are
                                    ' passed along with its points.
                                    If SupExtMath.PntInPoly(oGridVert.Location, oBrkEntExt, oPntList, False) = False Then
                                        oDelGrids.Add(oGridVert.GridLocation)
                                    End If
                                Next
                                oGridSurf.DeletePoints(oDelGrids)
                                ' Rebuilds the snapshot so the surface reflects the deleted
                                ' points.
                                oGridSurf.RebuildSnapshot()
                                'display
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Trimming " + oSur.Name.ToUpper + " ... Done.", True)
                                DotNetSupp.GenSystem.DoEvents()
                            End If
                        Else
                            'display
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Boundary contains no area!", True)
                        End If
                    Else
                        'display
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Requires 3 or more points!", True)
                    End If
                End If
            End If
            'commit and dispose
            oTrans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Toggles all surfaces in the drawing between a hidden style and the styles they had before
    ''' they were hidden.
    ''' </summary>
    Sub Visibility()
        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "Data_Processing_Surface_Visibility")
        'get CivilDocument
        Dim oCDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim oDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        ' open new transaction 
        Using oTrans As Transaction = oDb.TransactionManager.StartTransaction()
            'set style name
            Dim strStyleName As String = "_No Display"
            'check for style
            If oCDoc.Styles.SurfaceStyles.Contains(strStyleName) = False Then
                Dim oNewStyleId As ObjectId = oCDoc.Styles.SurfaceStyles.Add(strStyleName)
                Dim oNewStyle As SurfaceStyle = CType(oTrans.GetObject(oNewStyleId, OpenMode.ForWrite), SurfaceStyle)
                ' Turns off every display component in both plan and model views, so the style
                ' draws nothing.
                For Each oDispType As SurfaceDisplayStyleType In [Enum].GetValues(GetType(SurfaceDisplayStyleType))
                    oNewStyle.GetDisplayStylePlan(oDispType).Visible = False
                    oNewStyle.GetDisplayStyleModel(oDispType).Visible = False
                Next
            End If
            'get style id
            Dim oInvStyleId As ObjectId = oCDoc.Styles.SurfaceStyles(strStyleName)
            'check key
            Dim sFingerKey As String = oDb.FingerprintGuid
            Dim oDicSurs As Dictionary(Of ObjectId, ObjectId)
            ' No entry means the surfaces are currently shown, so this call hides them; an
            ' existing entry means this call restores them.
            If VisDic.ContainsKey(sFingerKey) = False Then
                'create dictionary
                oDicSurs = New Dictionary(Of ObjectId, ObjectId)
                For Each oSurId In oCDoc.GetSurfaceIds()
                    Dim oSurfId As ObjectId = CType(oSurId, ObjectId)
                    Dim oSurf As Autodesk.Civil.DatabaseServices.Surface = CType(oTrans.GetObject(oSurfId, OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Surface)
                    ' The lock is cleared only long enough to change the style, then set back.
                    ' Reference surfaces are left unlocked-as-is.
                    Dim bSurfLock As Boolean = oSurf.Lock
                    If oSurf.IsReferenceObject = False Then oSurf.Lock = False
                    ' Saves the surface's current style so the next call can restore it.
                    oDicSurs.Add(oSurf.ObjectId, oSurf.StyleId)
                    oSurf.StyleId = oInvStyleId
                    If oSurf.IsReferenceObject = False Then oSurf.Lock = bSurfLock
                Next
                'add to dictionary
                VisDic.Add(sFingerKey, oDicSurs)
            Else
                ' Only surfaces saved during hiding are restored. A surface added after hiding
                ' keeps whatever style it has.
                oDicSurs = VisDic.Item(sFingerKey)
                For Each oKvp As KeyValuePair(Of ObjectId, ObjectId) In oDicSurs
                    Dim oSurid As ObjectId = oKvp.Key
                    ' Erased surfaces are skipped because they cannot be opened.
                    If oSurid.IsErased Then Continue For
                    Dim oSurfTyepId As ObjectId = oKvp.Value
                    Dim oSurf As Autodesk.Civil.DatabaseServices.Surface = CType(oTrans.GetObject(oSurid, OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Surface)
                    Dim bSurfLock As Boolean = oSurf.Lock
                    If oSurf.IsReferenceObject = False Then oSurf.Lock = False
                    oSurf.StyleId = oSurfTyepId
                    If oSurf.IsReferenceObject = False Then oSurf.Lock = bSurfLock
                Next
                'remove from dictionary
                VisDic.Remove(sFingerKey)
            End If
            'update
            oTrans.Commit()
        End Using
    End Sub

#End Region

End Module
