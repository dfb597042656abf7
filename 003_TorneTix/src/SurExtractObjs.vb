' Copies geometry out of Civil 3D TIN and grid surfaces in the active drawing into plain
' model-space entities: borders, 3D faces, vertex points, and major and minor contours. Each kind
' goes on a layer named from a template. Load lists every surface, fills a name-to-ObjectId map
' and restores the option controls from the registry, and closing writes them back, so the two key
' lists must stay matched. Accept walks the selected names section by section inside one
' transaction, looking each name up in the map, and commits only after all sections finish.
' Selection changes update a status label with the triangle or cell count.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Surface = Autodesk.Civil.DatabaseServices.Surface
Imports Entity = Autodesk.AutoCAD.DatabaseServices.Entity

''' <summary>
''' Each output kind has a toggle checkbox, a layer template text box and an empty-layer checkbox;
''' Accept reads them, and the load and close handlers persist them.
''' </summary>
Public Class SurExtractObjs
    ''' <summary>
    ''' Names the registry subkey for this dialog's saved options, and is also the help topic passed
    ''' to ShowHelp.
    ''' </summary>
    Dim ObjKey As String = "SurExtObj"
    ''' <summary>
    ''' Maps each surface name shown in SurLst to its ObjectId. Load fills it, and Accept and the
    ''' selection handler read it, looking surfaces up by the list text.
    ''' </summary>
    Dim SurCol As New Dictionary(Of String, ObjectId)

    ''' <summary>
    ''' Shows only a warning when no surface is selected. Otherwise each enabled section runs its
    ''' own pass over all selected surfaces, so with surfaces A and B and both border and faces on,
    ''' the order is border A, border B, faces A, faces B. EmpSet is shared across sections and
    ''' ignores case. If the border and face templates both resolve to "EG-Out" for surface EG, the
    ''' faces pass skips emptying and keeps the borders just written.
    ''' </summary>
    Private Sub Accept_Click(sender As System.Object, e As System.EventArgs) Handles Accept.Click
        If SurLst.SelectedItems.Count > 0 Then
            Dim ActDwg As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using ActTrn As Transaction = ActDwg.TransactionManager.StartTransaction
                Dim ActBlkTbl As BlockTable = CType(ActDwg.BlockTableId.GetObject(OpenMode.ForWrite), BlockTable)
                Dim ActBlkTblRcd As BlockTableRecord = CType(ActTrn.GetObject(ActBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                Dim EmpSet As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                If BdrTog.Checked Then
                    For Each SurNam In SurLst.SelectedItems
                        ' The "<Surface>" placeholder is replaced by the surface name, so the
                        ' default "<Surface>-Border" becomes "EG-Border" for surface EG. A
                        ' template without the placeholder puts every surface on one layer, and
                        ' that layer is emptied only once.
                        Dim LayNam As String = BdrLay.Text.Replace("<Surface>", CStr(SurNam))
                        ' The layer is emptied once, before the first surface's objects are placed
                        ' on it; doing it afterwards would delete what was just extracted.
                        If BdrEmp.Checked AndAlso EmpSet.Add(LayNam) Then SupExtDatabase.LayerEmpty(ActDwg, LayNam)
                        Dim ActSur As Surface = CType(ActTrn.GetObject(SurCol.Item(CStr(SurNam)), OpenMode.ForRead), Surface)
                        ' Starts empty, so a surface that is neither TIN nor grid yields no border
                        ' objects and the loop below does nothing.
                        Dim ExtObjCol As New ObjectIdCollection
                        If TypeOf ActSur Is TinSurface Then
                            Dim TinSur As TinSurface = CType(ActSur, TinSurface)
                            ' Extraction creates the border entities in the drawing and returns
                            ' their ids; the loop below only restyles them.
                            ExtObjCol = TinSur.ExtractBorder(CType(1, SurfaceExtractionSettingsType))
                        ElseIf TypeOf ActSur Is GridSurface Then
                            Dim GrdSur As GridSurface = CType(ActSur, GridSurface)
                            ExtObjCol = GrdSur.ExtractBorder(CType(1, SurfaceExtractionSettingsType))
                        End If
                        For Each ExtObj In ExtObjCol
                            Dim ExtObjId As ObjectId = CType(ExtObj, ObjectId)
                            Dim ActExtEnt As Entity = CType(ActTrn.GetObject(ExtObjId, OpenMode.ForWrite), Entity)
                            ' Defaults are applied before layer and color, so they do not
                            ' overwrite the two settings that follow.
                            ActExtEnt.SetDatabaseDefaults()
                            ActExtEnt.LayerId = SupExtDatabase.LayerAdd(ActDwg, LayNam, -1)
                            ' Color index 256 is ByLayer, so every extracted object takes its
                            ' layer's color.
                            ActExtEnt.ColorIndex = 256
                        Next
                    Next
                End If
                If FacTog.Checked Then
                    For Each SurNam In SurLst.SelectedItems
                        Dim LayNam As String = FacLay.Text.Replace("<Surface>", CStr(SurNam))
                        If FacEmp.Checked AndAlso EmpSet.Add(LayNam) Then SupExtDatabase.LayerEmpty(ActDwg, LayNam)
                        Dim ActSur As Surface = CType(ActTrn.GetObject(SurCol.Item(CStr(SurNam)), OpenMode.ForRead), Surface)
                        If TypeOf ActSur Is TinSurface Then
                            Dim TinSur As TinSurface = CType(ActSur, TinSurface)
                            For Each ActTrg As TinSurfaceTriangle In TinSur.Triangles
                                ' Invalid triangles are skipped, so the face count can be lower
                                ' than the Triangles count shown in the status label.
                                If ActTrg.IsValid Then
                                    ' A Face always has four corners, and repeating vertex 1 as
                                    ' the fourth closes a triangle. For example, corners (0,0),
                                    ' (1,0), (0,1) and (0,0) draw a three-sided face. The four
                                    ' True flags make all four edges visible.
                                    Dim ActFac As New Face(ActTrg.Vertex1.Location, ActTrg.Vertex2.Location, ActTrg.Vertex3.Location, ActTrg.Vertex1.Location, True, True, True, True)
                                    ActFac.SetDatabaseDefaults()
                                    ActFac.LayerId = SupExtDatabase.LayerAdd(ActDwg, LayNam, -1)
                                    ActFac.ColorIndex = 256
                                    ActBlkTblRcd.AppendEntity(ActFac)
                                    ' Registering the face with the transaction makes it commit or
                                    ' roll back together with the rest of the work.
                                    ActTrn.AddNewlyCreatedDBObject(ActFac, True)
                                End If
                            Next
                        ElseIf TypeOf ActSur Is GridSurface Then
                            Dim GrdSur As GridSurface = CType(ActSur, GridSurface)
                            For Each ActCel As GridSurfaceCell In GrdSur.Cells
                                If ActCel.IsValid Then
                                    ' The corners go around the cell perimeter (bottom-left,
                                    ' top-left, top-right, bottom-right), which keeps the
                                    ' four-sided face from crossing itself.
                                    Dim ActFac As New Face(ActCel.BottomLeftVertex.Location, ActCel.TopLeftVertex.Location, ActCel.TopRightVertex.Location, ActCel.BottomRightVertex.Location, True, True, True, True)
                                    ActFac.SetDatabaseDefaults()
                                    ActFac.LayerId = SupExtDatabase.LayerAdd(ActDwg, LayNam, -1)
                                    ActFac.ColorIndex = 256
                                    ActBlkTblRcd.AppendEntity(ActFac)
                                    ActTrn.AddNewlyCreatedDBObject(ActFac, True)
                                End If
                            Next
                        End If
                    Next
                End If
                If PntTog.Checked Then
                    For Each SurNam In SurLst.SelectedItems
                        ' A new list for each surface keeps one surface's points apart, so they
                        ' are deduplicated and placed only on that surface's layer.
                        Dim ActPtCol As New List(Of Point3d)
                        Dim LayNam As String = PntLay.Text.Replace("<Surface>", CStr(SurNam))
                        If PntEmp.Checked AndAlso EmpSet.Add(LayNam) Then SupExtDatabase.LayerEmpty(ActDwg, LayNam)
                        Dim ActSur As Surface = CType(ActTrn.GetObject(SurCol.Item(CStr(SurNam)), OpenMode.ForRead), Surface)
                        If TypeOf ActSur Is TinSurface Then
                            Dim TinSur As TinSurface = CType(ActSur, TinSurface)
                            For Each ActTrg As TinSurfaceTriangle In TinSur.Triangles
                                If ActTrg.IsValid Then
                                    ' Neighboring triangles share vertices, so each location is
                                    ' added once for every triangle that uses it.
                                    ActPtCol.Add(ActTrg.Vertex1.Location)
                                    ActPtCol.Add(ActTrg.Vertex2.Location)
                                    ActPtCol.Add(ActTrg.Vertex3.Location)
                                End If
                            Next
                        ElseIf TypeOf ActSur Is GridSurface Then
                            Dim GrdSur As GridSurface = CType(ActSur, GridSurface)
                            For Each ActCel As GridSurfaceCell In GrdSur.Cells
                                If ActCel.IsValid Then
                                    ActPtCol.Add(ActCel.BottomLeftVertex.Location)
                                    ActPtCol.Add(ActCel.TopLeftVertex.Location)
                                    ActPtCol.Add(ActCel.TopRightVertex.Location)
                                    ActPtCol.Add(ActCel.BottomRightVertex.Location)
                                End If
                            Next
                        End If
                        ' Removes the repeated locations collected above. Two triangles sharing an
                        ' edge contribute six locations but only four distinct points.
                        SupExtPoint3d.PurgeDups(ActPtCol, False)
                        For Each ActPnt As Point3d In ActPtCol
                            Using ActDbtPnt As New DBPoint(ActPnt)
                                ' Defaults come from the active drawing's database and are set
                                ' before layer and color so those two are not overwritten.
                                ActDbtPnt.SetDatabaseDefaults(ActDwg)
                                ActDbtPnt.LayerId = SupExtDatabase.LayerAdd(ActDwg, LayNam, -1)
                                ActDbtPnt.ColorIndex = 256
                                ActBlkTblRcd.AppendEntity(ActDbtPnt)
                                ActTrn.AddNewlyCreatedDBObject(ActDbtPnt, True)
                            End Using
                        Next
                    Next
                End If
                ' One pass handles both contour kinds, so each selected surface is opened once for
                ' both.
                If MajTog.Checked Or MinTog.Checked Then
                    For Each SurNam In SurLst.SelectedItems
                        Dim MajObjCol As New ObjectIdCollection
                        Dim MinObjCol As New ObjectIdCollection
                        Dim MajLayNam As String = MajLay.Text.Replace("<Surface>", CStr(SurNam))
                        Dim MinLayNam As String = MinLay.Text.Replace("<Surface>", CStr(SurNam))
                        ' Both layer names are resolved, emptied and created whenever either
                        ' contour toggle is on. With only Major on and MinEmp checked, the minor
                        ' layer is still cleared and added.
                        If MajEmp.Checked AndAlso EmpSet.Add(MajLayNam) Then SupExtDatabase.LayerEmpty(ActDwg, MajLayNam)
                        If MinEmp.Checked AndAlso EmpSet.Add(MinLayNam) Then SupExtDatabase.LayerEmpty(ActDwg, MinLayNam)
                        ' Layer ids are fetched once per surface here, rather than once per entity
                        ' as in the sections above.
                        Dim MajLayId As ObjectId = SupExtDatabase.LayerAdd(ActDwg, MajLayNam, -1)
                        Dim MinLayId As ObjectId = SupExtDatabase.LayerAdd(ActDwg, MinLayNam, -1)
                        Dim ActSur As Surface = CType(ActTrn.GetObject(SurCol.Item(CStr(SurNam)), OpenMode.ForRead), Surface)
                        If TypeOf ActSur Is TinSurface Then
                            Dim TinSur As TinSurface = CType(ActSur, TinSurface)
                            ' An unchecked kind keeps its empty collection, so its loop below does
                            ' nothing.
                            If MajTog.Checked Then MajObjCol = TinSur.ExtractMajorContours(CType(1, SurfaceExtractionSettingsType))
                            If MinTog.Checked Then MinObjCol = TinSur.ExtractMinorContours(CType(1, SurfaceExtractionSettingsType))
                        ElseIf TypeOf ActSur Is GridSurface Then
                            Dim GrdSur As GridSurface = CType(ActSur, GridSurface)
                            If MajTog.Checked Then MajObjCol = GrdSur.ExtractMajorContours(CType(1, SurfaceExtractionSettingsType))
                            If MinTog.Checked Then MinObjCol = GrdSur.ExtractMinorContours(CType(1, SurfaceExtractionSettingsType))
                        End If
                        ' The extraction calls create the contour entities; these loops only move
                        ' them onto their layers with ByLayer color.
                        For Each MajObjId As ObjectId In MajObjCol
                            Dim ActMajEnt As Entity = CType(ActTrn.GetObject(MajObjId, OpenMode.ForWrite), Entity)
                            ActMajEnt.SetDatabaseDefaults()
                            ActMajEnt.LayerId = MajLayId
                            ActMajEnt.ColorIndex = 256
                        Next
                        For Each MinObjId As ObjectId In MinObjCol
                            Dim ActMinEnt As Entity = CType(ActTrn.GetObject(MinObjId, OpenMode.ForWrite), Entity)
                            ActMinEnt.SetDatabaseDefaults()
                            ActMinEnt.LayerId = MinLayId
                            ActMinEnt.ColorIndex = 256
                        Next
                    Next
                End If
                ' A single commit covers every section. If any step throws, the Using block
                ' disposes the uncommitted transaction and its changes are discarded.
                ActTrn.Commit()
            End Using
            ' Closing also raises FormClosing, which saves the current options.
            Me.Close()
        Else
            MsgBox("No Surfaces Selected", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub
    ''' <summary>
    ''' Leaves without extracting anything; FormClosing still saves the options.
    ''' </summary>
    Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Writes every option under C3DTools and ObjKey. The value names must match those read in
    ''' Load, or a setting falls back to its default there.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Stored as the panel width and restored as the splitter distance in Load.
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "SplCon", SplCon.Panel1.Width)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "BdrTog", BdrTog.Checked)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "BdrLay", BdrLay.Text)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "BdrEmp", BdrEmp.Checked)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "FacTog", FacTog.Checked)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "FacLay", FacLay.Text)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "FacEmp", FacEmp.Checked)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "PntTog", PntTog.Checked)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "PntLay", PntLay.Text)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "PntEmp", PntEmp.Checked)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "MajTog", MajTog.Checked)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "MajLay", MajLay.Text)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "MajEmp", MajEmp.Checked)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "MinTog", MinTog.Checked)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "MinLay", MinLay.Text)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "MinEmp", MinEmp.Checked)
    End Sub
    ''' <summary>
    ''' Receives Escape only because Load sets KeyPreview, which lets the form see keys before the
    ''' focused control does.
    ''' </summary>
    Private Sub MainForm_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
    ''' <summary>
    ''' Order matters here. The surface map must be filled before SelectedIndex is set, because
    ''' setting it raises SurLst_SelectedIndexChanged, which looks the name up in SurCol.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then DotNetSupp.GenForms.SetDark(Me, AppSupport.AppUseBlu)
        ' The current panel width serves as the default when nothing is stored yet.
        SplCon.SplitterDistance = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "SplCon", SplCon.Panel1.Width)
        ' By default each output kind starts off, with empty-layer on and a layer template
        ' containing "<Surface>".
        BdrTog.Checked = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "BdrTog", False)
        BdrLay.Text = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "BdrLay", "<Surface>-Border")
        BdrEmp.Checked = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "BdrEmp", True)
        FacTog.Checked = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "FacTog", False)
        FacLay.Text = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "FacLay", "<Surface>-Faces")
        FacEmp.Checked = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "FacEmp", True)
        PntTog.Checked = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "PntTog", False)
        PntLay.Text = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "PntLay", "<Surface>-Points")
        PntEmp.Checked = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "PntEmp", True)
        MajTog.Checked = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "MajTog", False)
        MajLay.Text = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "MajLay", "<Surface>-Major")
        MajEmp.Checked = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "MajEmp", True)
        MinTog.Checked = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "MinTog", False)
        MinLay.Text = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "MinLay", "<Surface>-Minor")
        MinEmp.Checked = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "MinEmp", True)
        Dim ActDwg As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using ActTrn As Transaction = ActDwg.TransactionManager.StartTransaction
            Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument
            ' Every surface in the Civil document is listed whatever its type, but Accept and the
            ' status handler act only on TIN and grid surfaces.
            For Each ObjId As ObjectId In CivDoc.GetSurfaceIds
                Dim ActOwn As Surface = CType(ActTrn.GetObject(ObjId, OpenMode.ForRead), Surface)
                SurLst.Items.Add(ActOwn.Name)
                SurCol.Add(ActOwn.Name, ObjId)
            Next
        End Using
        ' Accept is enabled here only when at least one surface was found, and the first one is
        ' preselected.
        If SurLst.Items.Count > 0 Then
            SurLst.SelectedIndex = 0
            Accept.Enabled = True
        End If
        ' Lets MainForm_KeyDown receive Escape even when a child control has focus.
        Me.KeyPreview = True
    End Sub
    Private Sub ShoHlp_Click(sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
    ''' <summary>
    ''' One handler serves both buttons: if sender Is SurAll every item is selected, otherwise every
    ''' item is cleared. Each SetSelected can raise SelectedIndexChanged, so the status label ends
    ''' up showing the final count.
    ''' </summary>
    Private Sub SurAllNonClick(sender As System.Object, e As System.EventArgs) Handles SurAll.Click, SurNon.Click
        For ObjIdx As Integer = 0 To SurLst.Items.Count - 1
            SurLst.SetSelected(ObjIdx, sender Is SurAll)
        Next
    End Sub
    ''' <summary>
    ''' With exactly one selection, SurLst.Text is that item's name; it is used to look up the
    ''' surface and show its triangle or cell count. Zero or several selections show a count such as
    ''' "(3) Surfaces Selected". A surface that is neither TIN nor grid leaves the previous text.
    ''' </summary>
    Private Sub SurLst_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles SurLst.SelectedIndexChanged
        If SurLst.SelectedItems.Count = 1 Then
            Dim ActDwg As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using ActTrn As Transaction = ActDwg.TransactionManager.StartTransaction
                Dim SurNam As String = SurLst.Text
                Dim CurSur As Surface = CType(ActTrn.GetObject(SurCol.Item(SurNam), OpenMode.ForRead), Surface)
                If TypeOf CurSur Is TinSurface Then
                    Dim ActTin As TinSurface = CType(CurSur, TinSurface)
                    SurSta.Text = "Tin Surface (" & ActTin.Triangles.Count.ToString & ") Triangles"
                ElseIf TypeOf CurSur Is GridSurface Then
                    Dim ActGrd As GridSurface = CType(CurSur, GridSurface)
                    SurSta.Text = "Grid Surface (" & ActGrd.Cells.Count.ToString & ") Cells"
                End If
                ActTrn.Commit()
            End Using
        Else
            SurSta.Text = "(" & SurLst.SelectedItems.Count & ") Surfaces Selected"
        End If
    End Sub
End Class
