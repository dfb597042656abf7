' Measures Civil 3D parcels and catchments and writes the results into a property set table. On
' load, the dialog gathers sites, catchments, TIN and TIN volume surfaces, block definitions and
' existing tables. The user builds a grid of rows, each holding an enabled flag, a process code, a
' block or surface name and a target field; the grid can be saved to or loaded from a
' comma-separated .fpp file. Accept then runs three transactions in order: the first measures each
' object and is aborted, the second rebuilds the surfaces used, and the third writes values that
' carry over from the first only through a string dictionary.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports DotNetSupp
Imports System.IO
Public Class FigAcquireProps

    ''' <summary>
    ''' Starts True so that SitLst_SelectedIndexChanged does nothing while MainForm_Load fills the
    ''' site list; Load sets it False just before selecting the first site.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Not read or written anywhere in this class.
    ''' </summary>
    Private DatDic As New Dictionary(Of String, Double)
    ''' <summary>
    ''' Keyed by block name; the keys feed ObjLst for the "BlkInsCnt" process, and the Accept count
    ''' runs only for names found here.
    ''' </summary>
    Private BlkDic As New Dictionary(Of String, ObjectId)    'Block Dictionary
    ''' <summary>
    ''' Catchment name to id, filled once at load from every AECC_CATCHMENT in the drawing; CatLst
    ''' shows the same names, so a selected item always resolves.
    ''' </summary>
    Private CatDic As New Dictionary(Of String, ObjectId)    'Catchment Dictionary
    ''' <summary>
    ''' Parcel name to id for the currently selected site only; it is cleared and refilled on each
    ''' site change.
    ''' </summary>
    Private ParDic As New Dictionary(Of String, ObjectId)    'Parcel Dictionary
    Private SitDic As New Dictionary(Of String, ObjectId)    'Site Dictionary
    ''' <summary>
    ''' Holds only TIN and TIN volume surfaces, so any surface reached through it can be cast to one
    ''' of those two types in Accept.
    ''' </summary>
    Private SurDic As New Dictionary(Of String, ObjectId)    'Surface Dictionary
    ''' <summary>
    ''' Used only as a set of existing table names; the values stay ObjectId.Null. Accept checks it
    ''' to decide whether a table must be created.
    ''' </summary>
    Private TblDic As New Dictionary(Of String, ObjectId)    'PropertySet Tables from Active Drawing
    ''' <summary>
    ''' Used here only as the help topic key passed to ShowHelp; Accept declares locals of the same
    ''' name that hide it.
    ''' </summary>
    Private ObjKey As String = "ParPusPrp"

#Region " Button Events "

    ''' <summary>
    ''' Does nothing more when no parcel or catchment is selected, and the dialog stays open.
    ''' Otherwise it fills OutDic in an aborted transaction, rebuilds surfaces, then writes OutDic
    ''' values into property set fields before closing.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        If GenStrings.IsValid(TblLst.Text) Then
            If PrmGrd.RowCount > 0 Then

                Dim ObjIds As New List(Of ObjectId)
                For Each ParNam As String In ParLst.SelectedItems
                    ObjIds.Add(ParDic.Item(ParNam))
                Next
                For Each CatNam As String In CatLst.SelectedItems
                    ObjIds.Add(CatDic.Item(CatNam))
                Next

                If ObjIds.Count > 0 Then

                    'Determine Calculated Output Values for all Objects
                    Dim OutDic As New Dictionary(Of String, String)
                    ' Every change made here is temporary: the traced polylines and the surface
                    ' boundary edits are rolled back by Trans.Abort, and only the strings in
                    ' OutDic survive.
                    Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                        ' Model space is opened for write because the temporary boundary polylines
                        ' must be database-resident; AddBoundaries takes object ids, not in-memory
                        ' curves.
                        Dim BlkRec As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                        For Each ObjId As ObjectId In ObjIds
                            Dim ObjNam As String = "" : Dim RefPts As New List(Of Vertex3d)
                            ' This local shadows the class field of the same name. Keys are the
                            ' object id, a dash, the process code and the block or surface name,
                            ' e.g. "<id>-SurSlpAvgRAMP".
                            Dim ObjKey As String = ObjId.AsString & "-"
                            ' Only catchments and parcels yield boundary points; any other class
                            ' leaves RefPts empty and the object is skipped.
                            Select Case ObjId.ObjectClass.DxfName
                                Case "AECC_CATCHMENT"
                                    Dim CatObj As Catchment = ObjId.GetObject(OpenMode.ForRead)
                                    For Each Pnt3D As Point3d In CatObj.BoundaryPolyline3d
                                        RefPts.Add(New Vertex3d(Pnt3D))
                                    Next Pnt3D
                                    ObjNam = CatObj.Name
                                Case "AECC_PARCEL"
                                    Dim ParPly As Polyline = Nothing
                                    Dim ParObj As Parcel = ObjId.GetObject(OpenMode.ForRead)
                                    ' The parcel base curve arrives either as a 2D Polyline, whose
                                    ' bulges carry arc segments, or as a Polyline3d, which is
                                    ' converted to a Polyline first. The Using block disposes the
                                    ' base curve once the vertices are copied.
                                    Using ParCrv As Curve = ParObj.BaseCurve
                                        If TypeOf ParCrv Is Polyline Then
                                            ParPly = ParCrv
                                        ElseIf TypeOf ParCrv Is Polyline3d Then
                                            Dim Ply3D As Polyline3d = ParCrv
                                            ParPly = Ply3D.ToPolyline
                                        End If
                                        For Idx As Integer = 0 To ParPly.NumberOfVertices - 1
                                            RefPts.Add(New Vertex3d(ParPly.GetPoint3dAt(Idx), ParPly.GetBulgeAt(Idx)))
                                        Next Idx
                                        ParPly.Dispose() : ParPly = Nothing
                                    End Using
                                    ObjNam = ParObj.Name
                            End Select
                            If RefPts.Count > 0 Then

                                Dim BlkIds As New List(Of String)
                                Dim SurIds As New List(Of String)
                                ' Rebuilds the boundary as a closed lightweight polyline. For
                                ' parcels, the bulge of each vertex is kept so arcs stay arcs.
                                Dim TmpPly As New Polyline(RefPts.Count)
                                For Idx As Integer = 0 To RefPts.Count - 1
                                    TmpPly.AddVertexAt(Idx, RefPts(Idx).Point.To2D, RefPts(Idx).Bulge, 0.0, 0.0)
                                Next Idx
                                TmpPly.Closed = True
                                BlkRec.AppendEntity(TmpPly)
                                Trans.AddNewlyCreatedDBObject(TmpPly, True)
                                ' Sampled points of the boundary at 0.1; the block test checks
                                ' insertion points against this point list, not against the
                                ' polyline itself.
                                Dim Pnt3Ds As List(Of Point3d) = TmpPly.Points(0.1)

                                'Process Block Counter at Point
                                For Row As Integer = 0 To PrmGrd.RowCount - 1
                                    If PrmGrd.Item(0, Row).Value = True Then
                                        Dim ProVal As String = PrmGrd.Item(1, Row).Value
                                        Dim ObjSta As String = PrmGrd.Item(2, Row).Value
                                        Dim FldNam As String = PrmGrd.Item(3, Row).Value
                                        ' Rows are dispatched by the prefix of their process code.
                                        ' BlkIds and SurIds make each block or surface name
                                        ' measured once per object, so repeated rows cannot add a
                                        ' duplicate OutDic key.
                                        If ProVal.StartsWith("Blk") Then
                                            If Not BlkIds.Contains(ObjSta) Then
                                                If BlkDic.ContainsKey(ObjSta) Then
                                                    Dim BlkCnt As Integer = 0
                                                    ' Scans every entity in model space, including the
                                                    ' temporary polyline. Only block references whose
                                                    ' name equals the row's block name and whose
                                                    ' insertion point falls inside the boundary are
                                                    ' counted.
                                                    For Each ObjId2 As ObjectId In BlkRec
                                                        If ObjId2.ObjectClass.Name = "AcDbBlockReference" Then
                                                            Dim BlkRef As BlockReference = ObjId2.GetObject(OpenMode.ForRead)
                                                            If BlkRef.Name = ObjSta Then
                                                                If Pnt3Ds.Encloses(BlkRef.Position) Then BlkCnt += 1
                                                            End If
                                                        End If
                                                    Next ObjId2
                                                    ' A count of zero is still stored, so the field is
                                                    ' written as "0" for objects that contain no such
                                                    ' block.
                                                    OutDic.Add(ObjKey & "BlkInsCnt" & ObjSta, BlkCnt.ToString)
                                                    BlkIds.Add(ObjSta)
                                                End If
                                            End If
                                        ElseIf ProVal.StartsWith("Sur") Then
                                            If Not SurIds.Contains(ObjSta) Then
                                                If SurDic.ContainsKey(ObjSta) Then
                                                    ' Every statistic for this surface kind is computed
                                                    ' here, whichever single code the row asked for. The
                                                    ' write stage later picks only the codes that have
                                                    ' enabled rows.
                                                    Dim SurId As ObjectId = SurDic.Item(ObjSta)
                                                    Dim SurObj As Autodesk.Civil.DatabaseServices.Surface = SurId.GetObject(OpenMode.ForWrite)
                                                    If SurObj.BoundariesDefinition.Count > 0 Then
                                                        ' Existing boundaries are removed from the last
                                                        ' index down so that removal does not shift the
                                                        ' indices still to be visited. This leaves the new
                                                        ' polyline as the only outer boundary, so the
                                                        ' statistics cover just this object's footprint.
                                                        For Idx As Integer = SurObj.BoundariesDefinition.Count - 1 To 0 Step -1
                                                            SurObj.BoundariesDefinition.RemoveAt(Idx)
                                                        Next Idx
                                                    End If
                                                    ' Arguments: the temporary polyline id, a 0.1
                                                    ' mid-ordinate distance, outer boundary type, and
                                                    ' True for a non-destructive boundary.
                                                    SurObj.BoundariesDefinition.AddBoundaries(TmpPly.ObjectId.ToCollection, 0.1, SurfaceBoundaryType.Outer, True)
                                                    ' SurDic holds only TIN and TIN volume surfaces, so
                                                    ' a non-volume surface here is always a TinSurface
                                                    ' and the casts below hold.
                                                    If Not SurObj.IsVolumeSurface Then
                                                        Dim TinSur As TinSurface = SurObj
                                                        Dim SurPrp As TerrainSurfaceProperties = TinSur.GetTerrainProperties
                                                        OutDic.Add(ObjKey & "SurFltAre" & ObjSta, SurPrp.SurfaceArea2D.ToString)
                                                        OutDic.Add(ObjKey & "SurSlpAre" & ObjSta, SurPrp.SurfaceArea3D.ToString)
                                                        ' Grade values are passed through MultiplyBy(100)
                                                        ' before being stored as text.
                                                        OutDic.Add(ObjKey & "SurSlpMin" & ObjSta, SurPrp.MinimumGradeOrSlope.MultiplyBy(100).ToString)
                                                        OutDic.Add(ObjKey & "SurSlpMax" & ObjSta, SurPrp.MaximumGradeOrSlope.MultiplyBy(100).ToString)
                                                        OutDic.Add(ObjKey & "SurSlpAvg" & ObjSta, SurPrp.MeanGradeOrSlope.MultiplyBy(100).ToString)
                                                        SurIds.Add(ObjSta)
                                                    Else
                                                        ' A volume surface only produces the six cut, fill
                                                        ' and net keys. A row asking for, say, "SurFltAre"
                                                        ' on a volume surface therefore finds no key later
                                                        ' and writes nothing.
                                                        Dim TinVol As TinVolumeSurface = SurObj
                                                        Dim SurPrp As VolumeSurfaceProperties = TinVol.GetVolumeProperties
                                                        OutDic.Add(ObjKey & "SurAdjCut" & ObjSta, SurPrp.AdjustedCutVolume.ToString)
                                                        OutDic.Add(ObjKey & "SurAdjFil" & ObjSta, SurPrp.AdjustedFillVolume.ToString)
                                                        OutDic.Add(ObjKey & "SurAdjNet" & ObjSta, SurPrp.AdjustedNetVolume.ToString)
                                                        OutDic.Add(ObjKey & "SurStdCut" & ObjSta, SurPrp.UnadjustedCutVolume.ToString)
                                                        OutDic.Add(ObjKey & "SurStdFil" & ObjSta, SurPrp.UnadjustedFillVolume.ToString)
                                                        OutDic.Add(ObjKey & "SurStdNet" & ObjSta, SurPrp.UnadjustedNetVolume.ToString)
                                                        SurIds.Add(ObjSta)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                Next Row
                            End If
                            RefPts = Nothing
                        Next ObjId
                        ' Aborting discards the temporary polylines and restores each surface's
                        ' original boundaries.
                        Trans.Abort()
                    End Using

                    'Rebuild all Surfaces
                    Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                        ' Each surface named by an enabled "Sur" row is rebuilt once and
                        ' committed, after the rolled-back boundary edits in the previous
                        ' transaction.
                        Dim SurNams As New List(Of String)
                        For Row As Integer = 0 To PrmGrd.RowCount - 1
                            If PrmGrd.Item(0, Row).Value = True Then
                                Dim ProVal As String = PrmGrd.Item(1, Row).Value
                                Dim ObjSta As String = PrmGrd.Item(2, Row).Value
                                Dim FldNam As String = PrmGrd.Item(3, Row).Value
                                If ProVal.StartsWith("Sur") Then
                                    If Not SurNams.Contains(ObjSta) Then
                                        If SurDic.ContainsKey(ObjSta) Then
                                            Dim SurId As ObjectId = SurDic.Item(ObjSta)
                                            Dim SurObj As Autodesk.Civil.DatabaseServices.Surface = SurId.GetObject(OpenMode.ForWrite)
                                            SurObj.Rebuild()
                                            SurNams.Add(ObjSta)
                                        End If
                                    End If
                                End If
                            End If
                        Next Row
                        Trans.Commit()
                    End Using

                    'Push Output Data to Entities
                    Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                        ' Table names are handled with a three-character "PS¦" prefix. For
                        ' example, "Figure" becomes "PS¦Figure", and Substring(3) gives back
                        ' "Figure" for SetDataInit.
                        Dim TblNam As String = TblLst.Text
                        If Not TblNam.StartsWith("PS¦") Then TblNam = "PS¦" & TblNam
                        If Not TblDic.ContainsKey(TblLst.Text) Then
                            Dim DxfTyps As New List(Of String)
                            ' The new table is applied to parcels (AeccDbFace) and/or catchments
                            ' (AeccDbCatchmentArea), depending on which lists have a selection.
                            If ParLst.SelectedItems.Count > 0 Then DxfTyps.Add("AeccDbFace")
                            If CatLst.SelectedItems.Count > 0 Then DxfTyps.Add("AeccDbCatchmentArea")
                            Call EntityData.SetDataInit(TblNam.Substring(3), DxfTyps)
                        End If

                        ' FldNams starts as the table's current fields and grows as fields are
                        ' added, so each missing field is created only once across all objects.
                        Dim FldNams As List(Of String) = GenDataTable.FieldNames(EntityData.FieldList(TblNam))
                        For Each ObjId As ObjectId In ObjIds
                            Dim ObjKey As String = ObjId.AsString & "-"
                            Dim Dats As New Dictionary(Of String, String)
                            For Row As Integer = 0 To PrmGrd.RowCount - 1
                                If PrmGrd.Item(0, Row).Value = True Then
                                    Dim ProVal As String = PrmGrd.Item(1, Row).Value
                                    Dim ObjSta As String = PrmGrd.Item(2, Row).Value
                                    Dim FldNam As String = PrmGrd.Item(3, Row).Value
                                    ' Rebuilds the key used in the measuring stage. For example, a
                                    ' row ("SurSlpAvg", "RAMP") for object <id> looks up
                                    ' "<id>-SurSlpAvgRAMP"; rows whose key was never produced are
                                    ' skipped.
                                    Dim DatKey As String = ObjKey & ProVal & ObjSta
                                    If OutDic.ContainsKey(DatKey) Then
                                        If Not FldNams.Contains(FldNam) Then
                                            ' Fields are created with type "Double", while the
                                            ' values supplied are the ToString text of the
                                            ' measured numbers.
                                            Call EntityData.FieldAdd(TblNam, FldNam, "Double", "", Nothing)
                                            FldNams.Add(FldNam)
                                        End If
                                        Dats.Add(FldNam, OutDic.Item(DatKey))
                                    End If
                                End If
                            Next Row
                            ' Objects with no matching output get no SetDataDict call at all.
                            If Dats.Count > 0 Then Call EntityData.SetDataDict(ObjId, TblNam, Dats)
                        Next ObjId
                        Trans.Commit()
                    End Using

                    'Close Dialog
                    Me.Close()

                End If
            Else
                MsgBox("No Output Options Checked !!!")
            End If
        Else
            MsgBox("No Table Name Designated !!!")
        End If
    End Sub

    ''' <summary>
    ''' Selects every catchment in the list.
    ''' </summary>
    Private Sub CatAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CatAll.Click
        For Idx As Integer = 0 To CatLst.Items.Count - 1
            CatLst.SetSelected(Idx, True)
        Next
    End Sub

    ''' <summary>
    ''' Clears the selection of every catchment in the list.
    ''' </summary>
    Private Sub CatNon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CatNon.Click
        For Idx As Integer = 0 To CatLst.Items.Count - 1
            CatLst.SetSelected(Idx, False)
        Next
    End Sub

    ''' <summary>
    ''' Hides the dialog while the user picks catchments in the drawing. The picked catchments then
    ''' replace the list selection, matched by catchment name.
    ''' </summary>
    Private Sub CatSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CatSel.Click

        'Hide Dialog
        Call SupExtEditor.FormHide(ActEdt, Me, False)

        'Define Selection Filter for all Catchments
        Dim TypVals As New List(Of TypedValue)
        ' The DxfCode.Start filter limits the selection to catchment entities, so each picked id
        ' can be opened as a Catchment.
        TypVals.Add(New TypedValue(DxfCode.Start, "AECC_CATCHMENT"))
        Dim SelFil As New SelectionFilter(TypVals.ToArray)

        'Request Selection from User
        Dim Res As PromptSelectionResult = ActEdt.GetSelection(SelFil)
        If Res.Status = PromptStatus.OK Then
            Dim SSet As SelectionSet = Res.Value
            CatLst.SelectedItems.Clear()
            For Each ObjId As ObjectId In SSet.GetObjectIds
                Dim CatObj As Catchment = ObjId.GetObject(OpenMode.ForRead)
                ' Matches by name; the list was filled from the same drawing at load, so each
                ' picked name is expected to be present.
                CatLst.SetSelected(CatLst.Items.IndexOf(CatObj.Name), True)
            Next ObjId
        End If

        'Show Dialog
        Call SupExtEditor.FormShow(ActEdt, Me, False)

    End Sub

    ''' <summary>
    ''' Selects every parcel of the current site.
    ''' </summary>
    Private Sub ParAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ParAll.Click
        For Idx As Integer = 0 To ParLst.Items.Count - 1
            ParLst.SetSelected(Idx, True)
        Next
    End Sub

    ''' <summary>
    ''' Clears the selection of every parcel of the current site.
    ''' </summary>
    Private Sub ParNon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ParNon.Click
        For Idx As Integer = 0 To ParLst.Items.Count - 1
            ParLst.SetSelected(Idx, False)
        Next
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' Uses the class-level key "ParPusPrp" as the help topic.
        Call SupExtEditor.ShowHelp(ActEdt, ObjKey)
    End Sub

    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        ' The remaining toolbar handlers export the parameter grid to Excel, the browser, a
        ' drawing table or Word.
        Call SupExtDataGrid.SendToExcel(PrmGrd, False)
    End Sub

    Private Sub TbrLod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrLod.Click
        ' Defaults to the drawing's folder and a file named after the drawing with the .fpp
        ' extension; the same name is loaded automatically on form load if it exists.
        Using ImpFil As New OpenFileDialog
            ImpFil.Filter = "Figure Push Parameters (*.fpp)|*.fpp"
            ImpFil.Title = "Select Data File"
            ImpFil.InitialDirectory = SupExtEditor.DwgPath(ActEdt)
            ImpFil.FileName = IO.Path.ChangeExtension(SupExtEditor.DwgFull(ActEdt), ".fpp")
            ' Loaded rows are appended to whatever rows the grid already holds.
            If ImpFil.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Call GridLoad(ImpFil.FileName)
            End If
        End Using
    End Sub

    Private Sub TbrPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPrt.Click
        Call SupExtDataGrid.SendToBrowser(PrmGrd)
    End Sub

    Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click
        Using ExpFil As New SaveFileDialog
            ExpFil.Filter = "Figure Push Parameters (*.fpp)|*.fpp"
            ExpFil.Title = "Specify Data File"
            ExpFil.InitialDirectory = SupExtEditor.DwgPath(ActEdt)
            ExpFil.FileName = IO.Path.ChangeExtension(SupExtEditor.DwgFull(ActEdt), ".fpp")
            ' Overwrites the chosen file with the current grid rows.
            If ExpFil.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Call GridSave(ExpFil.FileName)
            End If
        End Using
    End Sub

    Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
        Call SupExtDataGrid.SendToTable(PrmGrd)
    End Sub

    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        Call SupExtDataGrid.SendToWord(PrmGrd, False)
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Works even when a child control has focus, because Load sets KeyPreview to True.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

#End Region

#Region " Form Events "

    ''' <summary>
    ''' Fills all lookup dictionaries and lists inside one read transaction, then loads a saved grid
    ''' and offers process codes. Finally it selects the first site, which fires the parcel fill.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If SupExtEditor.DarkTheme(ActEdt) Then Call GenForms.SetDark(Me, AppUseBlu)
        ' Prefixes the window title with "C3DTools" unless a debugger is attached.
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text

        'Get Initial Data
        Dim StaTim As Date = Now
        Call SupExtEditor.EchoString(ActEdt, "DS> Collecting Initial Data  ... ", False) : GenSystem.DoEvents()
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim DrgDoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument

            'Setup PropertySet TableList
            Dim TblNams As List(Of String) = EntityData.TableList(ObjectId.Null)
            If TblNams.Count > 0 Then
                TblLst.Items.AddRange(TblNams.ToArray)
                For Each TblNam As String In TblNams
                    TblDic.Add(TblNam, ObjectId.Null)
                Next TblNam
                TblLst.SelectedIndex = 0
            End If
            ' Sets the combo text to the "PS¦FigureExtended" table name, replacing the first-item
            ' selection made just above.
            TblLst.Text = "PS¦FigureExtended"

            'Define Dictionaries
            BlkDic = SupExtDatabase.BlockDictionary(ActDbs, False, False)
            For Each SitId As ObjectId In DrgDoc.GetSiteIds
                Dim SitObj As Autodesk.Civil.DatabaseServices.Site = SitId.GetObject(OpenMode.ForRead)
                SitDic.Add(SitObj.Name, SitObj.ObjectId)
                SitLst.Items.Add(SitObj.Name)
            Next SitId
            For Each SurId As ObjectId In Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument.GetSurfaceIds
                Dim SurObj As Autodesk.Civil.DatabaseServices.Surface = SurId.GetObject(OpenMode.ForRead)
                ' Only TIN and TIN volume surfaces are recorded; other surface types cannot be
                ' chosen.
                If TypeOf SurObj Is Autodesk.Civil.DatabaseServices.TinSurface Then
                    SurDic.Add(SurObj.Name, SurId)
                ElseIf TypeOf SurObj Is Autodesk.Civil.DatabaseServices.TinVolumeSurface Then
                    SurDic.Add(SurObj.Name, SurId)
                End If
            Next SurId

            'Retrieve only the Catchments from the Drawing and sort
            Dim TypVals As New List(Of TypedValue)
            TypVals.Add(New TypedValue(DxfCode.Start, "AECC_CATCHMENT"))
            Dim SelFil As New SelectionFilter(TypVals.ToArray)
            ' SelectAll with the catchment filter collects every catchment, and CatAll then
            ' selects all of them by default.
            Dim Res As PromptSelectionResult = ActEdt.SelectAll(SelFil)
            If Res.Status = PromptStatus.OK Then
                For Each ObjId As ObjectId In Res.Value.GetObjectIds
                    Dim CatObj As Catchment = ObjId.GetObject(OpenMode.ForRead)
                    CatDic.Add(CatObj.Name, CatObj.ObjectId)
                    CatLst.Items.Add(CatObj.Name)
                Next ObjId
                CatAll.PerformClick()
            End If
            Trans.Commit()
        End Using

        Dim DefNam As String = IO.Path.ChangeExtension(SupExtEditor.DwgFull(ActEdt), ".fpp")
        ' A parameter file next to the drawing with the same base name is loaded automatically.
        If File.Exists(DefNam) Then Call GridLoad(DefNam)
        Call SupExtEditor.EchoString(ActEdt, "DS> Collecting Initial Data ... " & Now.Subtract(StaTim).TotalSeconds.ToString("0.0000 Seconds"), True) : GenSystem.DoEvents()

        'Load Dropdowns
        If BlkDic.Count > 0 Then ProLst.Items.Add("BlkInsCnt") 'Block Counter
        If SurDic.Count > 0 Then 'Surfaces
            ProLst.Items.Add("SurFltAre") 'Flattened Surface Area (Horizontal)
            ProLst.Items.Add("SurSlpAre") 'Sloped Surface Area (3D)
            ProLst.Items.Add("SurSlpMin") 'Minimum Surface Slope
            ProLst.Items.Add("SurSlpMax") 'Maximum Surface Slope
            ProLst.Items.Add("SurSlpAvg") 'Mean Surface Slope
            ProLst.Items.Add("SurAdjCut") 'Adjusted Cut Volume
            ProLst.Items.Add("SurAdjFil") 'Adjusted Fill Volume
            ProLst.Items.Add("SurAdjNet") 'Adjusted Net Volume
            ProLst.Items.Add("SurStdCut") 'Standard Cut Volume
            ProLst.Items.Add("SurStdFil") 'Standard Fill Volume
            ProLst.Items.Add("SurStdNet") 'Standard Net Volume
        End If

        'Display Form
        IsInit = False
        If SitLst.Items.Count > 0 Then SitLst.SelectedIndex = 0
        Me.KeyPreview = True

    End Sub

    Private Sub MainForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Keeps the object list filling the grid width beside the process list, less a 30-pixel
        ' margin.
        ObjLst.Width = PrmGrd.Width - ProLst.Width - 30
    End Sub

    ''' <summary>
    ''' Appends an enabled row. Its field name is the object name without spaces, a dash, and the
    ''' process code: "Ramp A" with "SurSlpAvg" gives "RampA-SurSlpAvg". The unstripped name is
    ''' stored in column 2 because Accept uses it as the dictionary key.
    ''' </summary>
    Private Sub OutAdd_Click(sender As Object, e As EventArgs) Handles OutAdd.Click
        Dim ObjSta As String = GenStrings.StripSpaces(ObjLst.Text)
        Dim FldNam As String = ObjSta & "-" & ProLst.Text
        PrmGrd.Rows.Add(New Object() {True, ProLst.Text, ObjLst.Text, FldNam})
    End Sub

    ''' <summary>
    ''' Rebuilds ParDic and ParLst from the selected site's parcels, sorted numerically then
    ''' alphabetically, and selects them all.
    ''' </summary>
    Private Sub SitLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SitLst.SelectedIndexChanged
        If Not IsInit Then
            ParDic.Clear()
            ParLst.Items.Clear()
            Dim ParNams As New List(Of String)
            Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim SitId As ObjectId = SitDic.Item(SitLst.Text)
                Dim SitObj As Autodesk.Civil.DatabaseServices.Site = Trans.GetObject(SitId, OpenMode.ForRead)
                ' Sites whose name starts with "{" or ends with "}" contribute no parcels, leaving
                ' the list empty.
                If Not SitObj.Name.StartsWith("{") AndAlso Not SitObj.Name.EndsWith("}") Then
                    For Each ParId As ObjectId In SitObj.GetParcelIds
                        Dim ParObj As Autodesk.Civil.DatabaseServices.Parcel = Trans.GetObject(ParId, OpenMode.ForRead)
                        ParDic.Add(ParObj.Name, ParObj.ObjectId)
                        ParNams.Add(ParObj.Name)
                    Next ParId
                End If
                Call GenStrings.SortNumericAlpha(ParNams)
                If ParDic.Count > 0 Then
                    For Each ParNam As String In ParNams
                        ParLst.Items.Add(ParNam)
                    Next
                    ParAll.PerformClick()
                End If
                Trans.Commit()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Offers block names for "BlkInsCnt" and surface names for any "Sur" code, then selects the
    ''' first name.
    ''' </summary>
    Private Sub ProLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProLst.SelectedIndexChanged
        ObjLst.Items.Clear()
        If ProLst.Text = "BlkInsCnt" Then
            For Each KVP As KeyValuePair(Of String, ObjectId) In BlkDic
                ObjLst.Items.Add(KVP.Key)
            Next KVP
        ElseIf ProLst.Text.StartsWith("Sur") Then
            For Each KVP As KeyValuePair(Of String, ObjectId) In SurDic
                ObjLst.Items.Add(KVP.Key)
            Next KVP
        End If
        If ObjLst.Items.Count > 0 Then ObjLst.SelectedIndex = 0
    End Sub

#End Region

#Region " Grid Functions "

    ''' <summary>
    ''' Reads one grid row per line as four comma-separated values: enabled flag, process code,
    ''' object name and field name. GridSave writes the same layout.
    ''' </summary>
    Private Sub GridLoad(FilNam As String)
        Dim IniLin As String
        Using InpFil As New StreamReader(FilNam, System.Text.Encoding.Default)
            While Not InpFil.Peek < 0
                IniLin = InpFil.ReadLine()
                Dim DatArr As New List(Of String)(IniLin.Split(","c))
                Dim RowIdx As Integer = PrmGrd.Rows.Add
                ' GridSave writes the check box value as Boolean text, and GenStrings.ToBoolean
                ' reads it back into the check column.
                PrmGrd.Item(0, RowIdx).Value = GenStrings.ToBoolean(DatArr(0).Trim)
                PrmGrd.Item(1, RowIdx).Value = DatArr(1).Trim
                PrmGrd.Item(2, RowIdx).Value = DatArr(2).Trim
                PrmGrd.Item(3, RowIdx).Value = DatArr(3).Trim
            End While
            InpFil.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Writes every grid row, enabled or not, in the four-column comma format that GridLoad reads.
    ''' </summary>
    Private Sub GridSave(FilNam As String)
        Using Outfil As New StreamWriter(FilNam, False, System.Text.Encoding.Default)
            For Row As Integer = 0 To PrmGrd.RowCount - 1
                Outfil.WriteLine("{0},{1},{2},{3}", PrmGrd.Item(0, Row).Value, PrmGrd.Item(1, Row).Value, PrmGrd.Item(2, Row).Value, PrmGrd.Item(3, Row).Value)
            Next Row
            Outfil.Close()
        End Using
    End Sub

#End Region

End Class
