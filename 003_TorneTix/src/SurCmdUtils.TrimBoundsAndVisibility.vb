' Trims a Civil surface to a boundary and toggles whether every surface in the drawing is shown.
' TrimBounds asks for a TIN or grid surface, a boundary entity and a sampling interval, and turns
' the boundary into a point loop. For a TIN, it builds a cropped copy in a side database and
' inserts that copy into the drawing. For a grid, it deletes the vertices outside the loop from
' the selected surface itself. Visibility alternates between hiding all surfaces behind one
' no-display style and restoring the styles it saved, keyed per drawing in VisDic.
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.OpenMode
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.Civil.Settings
Imports Autodesk.Aec.PropertyData.DatabaseServices

Partial Public Module SurCmdUtils

    Public Sub TrimBounds()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim pSurPto As New PromptEntityOptions(vbLf & "DS> Select Surface: ")
        pSurPto.SetRejectMessage(vbLf & "DS> Selection Error !")
        ' SetRejectMessage must be called before AddAllowedClass. The True flag means exact match,
        ' so only these two surface classes can be picked, not classes derived from them.
        pSurPto.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.TinSurface), True)
        pSurPto.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.GridSurface), True)
        Dim pSurPtr As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(pSurPto)
        ' A cancel here ends the command before any transaction is opened.
        If pSurPtr.Status <> PromptStatus.OK Then Exit Sub

        Dim sCrpKey As String = ""
        Dim oSurId As ObjectId = pSurPtr.ObjectId
        Dim oCrpDbs As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim bObjOut As Boolean = CBool(IIf(GetSystemVariable("DELOBJ") = 0, False, True))

        Using AppTrn As Transaction = oCrpDbs.TransactionManager.StartTransaction

            Dim oBtb As BlockTable = oCrpDbs.BlockTableId.GetObject(OpenMode.ForWrite)
            Dim oBtr As BlockTableRecord = AppTrn.GetObject(oBtb(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim oSur As Autodesk.Civil.DatabaseServices.Surface = AppTrn.GetObject(oSurId, OpenMode.ForRead)

            Dim pEntPto As New PromptEntityOptions(vbLf & "DS> Boundary Object: ")
            pEntPto.SetRejectMessage(vbLf & "DS> Selection Error !")
            ' No class filter is set, so any entity is accepted. Whether it can serve as a
            ' boundary depends on how many points SupExtEntity.Points returns for it.
            Dim pEntPtr As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(pEntPto)
            If pEntPtr.Status = PromptStatus.OK Then

                Dim pIntPto As New PromptDistanceOptions(vbCrLf & "DS> Interval (0.0 for Vertices)")
                pIntPto.AllowZero = True : pIntPto.AllowNone = True
                pIntPto.DefaultValue = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "SurMulCmd", "TrmInt", 0.0)
                Dim pIntPtr = SupExtEditor.ActEdt.GetDistance(pIntPto)
                If pIntPtr.Status = PromptStatus.OK Then

                    Dim nIntVal As Double = pIntPtr.Value
                    Dim oLooId As ObjectId = pEntPtr.ObjectId
                    DotNetSupp.GenRegistry.RegPutValue("C3DTools", "SurMulCmd", "TrmInt", nIntVal)
                    Dim oEnt As Autodesk.AutoCAD.DatabaseServices.Entity = AppTrn.GetObject(oLooId, OpenMode.ForRead)
                    Dim oLooPts As List(Of Point3d) = SupExtEntity.Points(oEnt, nIntVal)
                    ' At least three points are needed to enclose an area.
                    If oLooPts.Count > 2 Then

                        ' Abs lets loops of either winding pass. A loop whose points are collinear
                        ' gives zero area and is rejected.
                        If Math.Abs(SupExtPoint3d.Area(oLooPts)) > 0 Then

                            If TypeOf oSur Is Autodesk.Civil.DatabaseServices.TinSurface Then
                                ' The key becomes the name of the cropped surface and is echoed
                                ' once the insert is done.
                                Dim sSurKey As String = DotNetSupp.GenDateTime.DateTimeKey(Nothing)
                                ' The side database is disposed when the Using block ends, after
                                ' Insert has copied its contents into the active drawing.
                                Using oSurDbs As New Database(True, True)
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Trimming " & oSur.Name.ToUpper & " ... ", False) : DotNetSupp.GenSystem.DoEvents()
                                Dim oTinSur As TinSurface = AppTrn.GetObject(oSurId, OpenMode.ForWrite)
                                ' Cropping writes a new surface into oSurDbs. The selected TIN is
                                ' only its source.
                                Autodesk.Civil.DatabaseServices.TinSurface.CreateByCropping(oSurDbs, sSurKey, oTinSur.ObjectId, SupExtPntCollection.ToCollection(oLooPts))
                                ' NOTE: Trim Operation Works Without Writting To File First  Just Like Write Function
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Trimming " & oSur.Name.ToUpper & " ... Done.", True) : DotNetSupp.GenSystem.DoEvents()
                                ' The identity matrix keeps the copied surface at its original
                                ' coordinates.
                                SupExtDatabase.ActDbs.Insert(Matrix3d.Identity, oSurDbs, True)
                                End Using
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Trimmed Surface [" & sSurKey & "] Inserted Into Drawing.", True) : DotNetSupp.GenSystem.DoEvents()

                            ElseIf TypeOf oSur Is Autodesk.Civil.DatabaseServices.GridSurface Then
                                'Notes on Missing Method for Trimming Grid Surfaces
                                'No trim method in API: https://forums.autodesk.com/t5/autocad-civil-3d-forum/missing-surface-method-trim-or-crop-method/m-p/8247509#M5933
                                'Grid Surfaces trimmed with DeletePoints: https://forums.autodesk.com/t5/autocad-civil-3d-forum/grid-surface-trim/td-p/4294231
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Trimming " & oSur.Name.ToUpper & " ... ", False) : DotNetSupp.GenSystem.DoEvents()
                                Dim oGriSur As GridSurface = AppTrn.GetObject(oSurId, OpenMode.ForWrite)
                                ' A grid without a snapshot gets one, and its DEM file definitions
                                ' are then removed. After this the surface rests on its snapshot,
                                ' so point deletions have something to edit.
                                If oGriSur.HasSnapshot = False Then
                                    oGriSur.CreateSnapshot() : oGriSur.RebuildSnapshot()
                                    ' Removing from the last index down keeps the indices that
                                    ' remain valid while the collection shrinks.
                                    For nDxx As Integer = oGriSur.DEMFilesDefinition.Count - 1 To 0 Step -1
                                        oGriSur.DEMFilesDefinition.RemoveAt(nDxx)
                                    Next
                                End If
                                Dim oPtsLst As New List(Of GridLocation)
                                Dim oVerCol As GridSurfaceVertexCollection = oGriSur.GetVertices(False)
                                Dim oExtLoo As Extents3d = oEnt.GeometricExtents
                                ' Each vertex is tested against the loop, with the boundary's
                                ' extents passed along. Every vertex that is not inside is queued
                                ' for deletion.
                                For Each oVerPnt As GridSurfaceVertex In oVerCol
                                    If SupExtMath.PntInPoly(oVerPnt.Location, oExtLoo, oLooPts, False) = False Then
                                        oPtsLst.Add(oVerPnt.GridLocation)
                                    End If
                                Next
                                ' All outside points are deleted in one call, then the snapshot is
                                ' rebuilt to hold the result. Unlike the TIN branch, this edits
                                ' the selected surface in place.
                                oGriSur.DeletePoints(oPtsLst) : oGriSur.RebuildSnapshot()
                                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Trimming " & oSur.Name.ToUpper & " ... Done.", True) : DotNetSupp.GenSystem.DoEvents()
                            End If

                        Else
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Boundary contains no area!", True)
                        End If

                    Else
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Requires 3 or more points!", True)
                    End If

                End If

            End If

            ' The commit runs on every path that reaches it, including a cancel at the boundary or
            ' interval prompt.
            AppTrn.Commit()

        End Using

    End Sub

    Public Sub Visibility()

        SupExtEditor.SetCommandHelp(SupExtEditor.ActEdt, "")

        Dim oCivDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim oActDbs As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

        Using CmdTrn As Transaction = oActDbs.TransactionManager.StartTransaction

            Dim sNoDsp As String = "_No Display"
            ' If the style is missing, it is created with every plan and model display component
            ' hidden. A style of that name that already exists is used as it is.
            If Not oCivDoc.Styles.SurfaceStyles.Contains(sNoDsp) Then
                Dim oNewDspId As ObjectId = oCivDoc.Styles.SurfaceStyles.Add(sNoDsp)
                Dim oNewDsp As SurfaceStyle = CmdTrn.GetObject(oNewDspId, OpenMode.ForWrite)
                For Each oDspTyp As SurfaceDisplayStyleType In [Enum].GetValues(GetType(SurfaceDisplayStyleType))
                    oNewDsp.GetDisplayStylePlan(oDspTyp).Visible = False
                    oNewDsp.GetDisplayStyleModel(oDspTyp).Visible = False
                Next
            End If
            Dim oNodspId As ObjectId = oCivDoc.Styles.SurfaceStyles.Item(sNoDsp)

            ' The database fingerprint keys VisDic, so each open drawing keeps its own hidden or
            ' shown state.
            Dim sFinKey As String = oActDbs.FingerprintGuid
            If Not VisDic.ContainsKey(sFinKey) Then
                Dim IdxDic As New Dictionary(Of ObjectId, ObjectId)
                ' Each surface's current style is saved before the no-display style is applied. A
                ' surface created after this call is not in the saved set and keeps its own style
                ' on restore.
                For Each oSurId As ObjectId In oCivDoc.GetSurfaceIds
                    Dim oSur As Autodesk.Civil.DatabaseServices.Surface = CmdTrn.GetObject(oSurId, OpenMode.ForWrite)
                    Dim bIsLoc As Boolean = oSur.Lock
                    ' A locked surface is unlocked only while its style changes, then its earlier
                    ' lock state is put back. Referenced surfaces keep their lock untouched.
                    If Not oSur.IsReferenceObject Then oSur.Lock = False
                    IdxDic.Add(oSur.ObjectId, oSur.StyleId)
                    oSur.StyleId = oNodspId
                    If Not oSur.IsReferenceObject Then oSur.Lock = bIsLoc
                Next
                VisDic.Add(sFinKey, IdxDic)

            Else
                Dim IdxDic As Dictionary(Of ObjectId, ObjectId) = VisDic.Item(sFinKey)
                For Each DicPar As KeyValuePair(Of ObjectId, ObjectId) In IdxDic
                    Dim oSurId As ObjectId = DicPar.Key
                    ' A surface erased since it was hidden is skipped, because it can no longer be
                    ' opened.
                    If oSurId.IsErased Then Continue For
                    Dim oStyId As ObjectId = DicPar.Value
                    Dim oSur As Autodesk.Civil.DatabaseServices.Surface = CmdTrn.GetObject(oSurId, OpenMode.ForWrite)
                    Dim bIsLoc As Boolean = oSur.Lock
                    If Not oSur.IsReferenceObject Then oSur.Lock = False
                    oSur.StyleId = oStyId
                    If Not oSur.IsReferenceObject Then oSur.Lock = bIsLoc
                Next
                ' Dropping the entry makes the next call for this drawing hide the surfaces again.
                VisDic.Remove(sFinKey)
            End If

            CmdTrn.Commit()

        End Using

    End Sub


End Module
