' Lists the Civil 3D surfaces of the active drawing and, on Accept, extracts the chosen kinds of
' geometry (border, faces, points, major and minor contours) from each selected surface onto
' layers named from templates. Load fills the list and the SurCol name-to-ObjectId map, restores
' every option from the registry and selects the first surface. Accept and the selection handler
' both reach surfaces only through SurCol, keyed by the list text. All extraction for one Accept
' runs in a single transaction that is committed once, and closing the form by any path saves the
' options that Load reads back.
Imports DotNetSupp
Public Class SurExtractObjs
    'System Support
    Private ObjKey As String = "SurExtObj"
    ''' <summary>
    ''' Maps each surface name shown in SurLst to its ObjectId. Load fills it, and every later
    ''' lookup uses the list item text as the key, so the list and the map must stay in step.
    ''' </summary>
    Private SurCol As New Dictionary(Of String, Autodesk.AutoCAD.DatabaseServices.ObjectId)

    ''' <summary>
    ''' Runs the enabled extractions in a fixed order (border, faces, points, contours), each over
    ''' every selected surface, inside one transaction. It then commits and closes the form. With
    ''' nothing selected it only shows a message and leaves the form open.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        If SurLst.SelectedItems.Count > 0 Then
            Dim lDb As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using lTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = lDb.TransactionManager.StartTransaction
                Dim lID As Autodesk.AutoCAD.DatabaseServices.ObjectId = lDb.BlockTableId
                ' The block table is opened through the ObjectId against the top transaction, and
                ' model space is opened for write because the faces and points created below are
                ' appended to it.
                Dim lBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable = lID.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                Dim lBlkRec As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = lTrans.GetObject(lBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                Dim lIdCol As New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
                ' Records the layer names already emptied during this Accept, ignoring case, and
                ' is shared by all five extraction kinds. A layer is therefore emptied at most
                ' once per run. For example, if the border template gives "EG-Border" and the
                ' faces template is typed as "EG-BORDER", faces are not emptied a second time and
                ' do not wipe out the borders just extracted.
                Dim EmpSet As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                If BdrTog.Checked Then
                    For Each lItm As String In SurLst.SelectedItems
                        ' The "<Surface>" token is replaced by each surface name, so every surface
                        ' gets its own layer. If the text lacks the token, all selected surfaces
                        ' share one layer, and the empty step runs only before the first surface
                        ' is extracted.
                        Dim lLay As String = BdrLay.Text.Replace("<Surface>", lItm)
                        ' Emptying happens before any entity is put on the layer, so this pass
                        ' keeps its own output. Because of AndAlso, a name is recorded in EmpSet
                        ' only when this kind's empty box is checked.
                        If BdrEmp.Checked AndAlso EmpSet.Add(lLay) Then SupExtDatabase.LayerEmpty(lDb, lLay)

                        Dim lSur As Autodesk.Civil.DatabaseServices.Surface
                        ' The selected item string is the SurCol key. The surface is opened for
                        ' read only, since extraction adds new entities rather than changing the
                        ' surface.
                        lSur = lTrans.GetObject(SurCol(lItm), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                        ' Resetting for each surface means a surface that is neither TIN nor grid
                        ' leaves the collection empty, instead of reusing the previous surface's
                        ' ids.
                        lIdCol = New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
                        If TypeOf (lSur) Is Autodesk.Civil.DatabaseServices.TinSurface Then
                            Dim lTinSur As Autodesk.Civil.DatabaseServices.TinSurface = lSur
                            lIdCol = lTinSur.ExtractBorder(Autodesk.Civil.SurfaceExtractionSettingsType.Model)
                        ElseIf TypeOf (lSur) Is Autodesk.Civil.DatabaseServices.GridSurface Then
                            Dim lGrdSur As Autodesk.Civil.DatabaseServices.GridSurface = lSur
                            lIdCol = lGrdSur.ExtractBorder(Autodesk.Civil.SurfaceExtractionSettingsType.Model)
                        End If
                        ' The ids from ExtractBorder are reopened for write so their properties
                        ' can be replaced with this form's layer and color.
                        For Each lExtId As Autodesk.AutoCAD.DatabaseServices.ObjectId In lIdCol
                            Dim lEnt As Autodesk.AutoCAD.DatabaseServices.Entity
                            lEnt = lTrans.GetObject(lExtId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                            ' Resets properties to the database defaults before the layer and
                            ' ByLayer color (index 256) are set. LayerAdd returns the layer's
                            ' ObjectId and is called again for each entity.
                            lEnt.SetDatabaseDefaults()
                            lEnt.LayerId = SupExtDatabase.LayerAdd(lDb, lLay, -1)
                            lEnt.ColorIndex = 256
                        Next
                    Next
                End If

                'Surface Faces Extract
                If FacTog.Checked Then
                    For Each lItm As String In SurLst.SelectedItems
                        Dim lLay As String = FacLay.Text.Replace("<Surface>", lItm)
                        If FacEmp.Checked AndAlso EmpSet.Add(lLay) Then SupExtDatabase.LayerEmpty(lDb, lLay)

                        Dim lSur As Autodesk.Civil.DatabaseServices.Surface
                        lSur = lTrans.GetObject(SurCol(lItm), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                        If TypeOf (lSur) Is Autodesk.Civil.DatabaseServices.TinSurface Then
                            Dim lTinSur As Autodesk.Civil.DatabaseServices.TinSurface = lSur
                            For Each lTinSurTry As Autodesk.Civil.DatabaseServices.TinSurfaceTriangle In lTinSur.Triangles
                                ' Only triangles that report IsValid become faces. The rest are
                                ' skipped, so the face count can be lower than the triangle count
                                ' shown in the status text.
                                If lTinSurTry.IsValid Then
                                    ' A 3D face needs four corners, so repeating Vertex1 as the
                                    ' fourth closes it as a triangle. The four True flags make
                                    ' every edge visible.
                                    Dim lTinFac As New Autodesk.AutoCAD.DatabaseServices.Face(lTinSurTry.Vertex1.Location, lTinSurTry.Vertex2.Location, lTinSurTry.Vertex3.Location, lTinSurTry.Vertex1.Location, True, True, True, True)
                                    lTinFac.SetDatabaseDefaults()
                                    lTinFac.LayerId = SupExtDatabase.LayerAdd(lDb, lLay, -1)
                                    lTinFac.ColorIndex = 256
                                    ' The face must be appended to model space before the
                                    ' transaction is told about it. The transaction then manages
                                    ' it until commit.
                                    lBlkRec.AppendEntity(lTinFac)
                                    lTrans.AddNewlyCreatedDBObject(lTinFac, True)
                                End If
                            Next
                        ElseIf TypeOf (lSur) Is Autodesk.Civil.DatabaseServices.GridSurface Then
                            Dim lGrdSur As Autodesk.Civil.DatabaseServices.GridSurface = lSur
                            For Each lGrdCell As Autodesk.Civil.DatabaseServices.GridSurfaceCell In lGrdSur.Cells
                                If lGrdCell.IsValid Then
                                    ' The corners go bottom-left, top-left, top-right,
                                    ' bottom-right, so the quad's edges run around the cell
                                    ' instead of crossing it.
                                    Dim lGrdFac As New Autodesk.AutoCAD.DatabaseServices.Face(lGrdCell.BottomLeftVertex.Location, lGrdCell.TopLeftVertex.Location, lGrdCell.TopRightVertex.Location, lGrdCell.BottomRightVertex.Location, True, True, True, True)
                                    lGrdFac.SetDatabaseDefaults()
                                    lGrdFac.LayerId = SupExtDatabase.LayerAdd(lDb, lLay, -1)
                                    lGrdFac.ColorIndex = 256
                                    lBlkRec.AppendEntity(lGrdFac)
                                    lTrans.AddNewlyCreatedDBObject(lGrdFac, True)
                                End If
                            Next
                        End If
                    Next
                End If

                'Surface Points
                If PntTog.Checked Then
                    For Each lItm As String In SurLst.SelectedItems
                        ' A new list for each surface keeps the duplicate purge, and the points,
                        ' separate for each surface.
                        Dim lPntCol As New List(Of Autodesk.AutoCAD.Geometry.Point3d)
                        Dim lLay As String = PntLay.Text.Replace("<Surface>", lItm)
                        If PntEmp.Checked AndAlso EmpSet.Add(lLay) Then SupExtDatabase.LayerEmpty(lDb, lLay)

                        Dim lSur As Autodesk.Civil.DatabaseServices.Surface
                        lSur = lTrans.GetObject(SurCol(lItm), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                        If TypeOf (lSur) Is Autodesk.Civil.DatabaseServices.TinSurface Then
                            Dim lTinSur As Autodesk.Civil.DatabaseServices.TinSurface = lSur
                            ' Adjacent triangles share vertices, so the same location is added
                            ' many times here. The purge below removes the repeats.
                            For Each lTinSurTri As Autodesk.Civil.DatabaseServices.TinSurfaceTriangle In lTinSur.Triangles
                                If lTinSurTri.IsValid Then
                                    lPntCol.Add(lTinSurTri.Vertex1.Location)
                                    lPntCol.Add(lTinSurTri.Vertex2.Location)
                                    lPntCol.Add(lTinSurTri.Vertex3.Location)
                                End If
                            Next
                        ElseIf TypeOf (lSur) Is Autodesk.Civil.DatabaseServices.GridSurface Then
                            Dim lGrdSur As Autodesk.Civil.DatabaseServices.GridSurface = lSur
                            For Each lGrdCell As Autodesk.Civil.DatabaseServices.GridSurfaceCell In lGrdSur.Cells
                                If lGrdCell.IsValid Then
                                    ' Neighbouring grid cells share corners. For example, two
                                    ' side-by-side cells add 8 locations, but only 6 are distinct.
                                    lPntCol.Add(lGrdCell.BottomLeftVertex.Location)
                                    lPntCol.Add(lGrdCell.TopLeftVertex.Location)
                                    lPntCol.Add(lGrdCell.TopRightVertex.Location)
                                    lPntCol.Add(lGrdCell.BottomRightVertex.Location)
                                End If
                            Next
                        End If
                        ' Removes repeated locations before any DBPoint is made, so each vertex
                        ' gets one point. In the grid example above, 8 entries become 6 points.
                        SupExtPoint3d.PurgeDups(lPntCol, False)
                        For Each lPnt As Autodesk.AutoCAD.Geometry.Point3d In lPntCol
                            ' Using disposes the managed wrapper at the end of each pass, after
                            ' the point has been appended and handed to the transaction.
                            Using lDbPnt As New Autodesk.AutoCAD.DatabaseServices.DBPoint(lPnt)
                                ' The point is not in any database yet, so the target database is
                                ' passed explicitly for its defaults.
                                lDbPnt.SetDatabaseDefaults(lDb)
                                lDbPnt.LayerId = SupExtDatabase.LayerAdd(lDb, lLay, -1)
                                lDbPnt.ColorIndex = 256
                                lBlkRec.AppendEntity(lDbPnt)
                                lTrans.AddNewlyCreatedDBObject(lDbPnt, True)
                            End Using
                        Next
                    Next
                End If

                'Surface Contour Extracts
                If MajTog.Checked Or MinTog.Checked Then
                    For Each lItm As String In SurLst.SelectedItems
                        ' These start empty, so whichever kind is unchecked leaves its loop below
                        ' with nothing to do.
                        Dim lMajCol As New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
                        Dim lMinCol As New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
                        Dim lMajLay As String = MajLay.Text.Replace("<Surface>", lItm)
                        Dim lMinLay As String = MinLay.Text.Replace("<Surface>", lItm)
                        ' Both layer names are built, and may be emptied, even when only one
                        ' contour kind is checked. Each empty step still depends on its own box.
                        If MajEmp.Checked AndAlso EmpSet.Add(lMajLay) Then SupExtDatabase.LayerEmpty(lDb, lMajLay)
                        If MinEmp.Checked AndAlso EmpSet.Add(lMinLay) Then SupExtDatabase.LayerEmpty(lDb, lMinLay)
                        ' Layer ids are resolved once for each surface and reused for every
                        ' contour entity, instead of calling LayerAdd for each entity as the other
                        ' sections do.
                        Dim lMajLayId As Autodesk.AutoCAD.DatabaseServices.ObjectId = SupExtDatabase.LayerAdd(lDb, lMajLay, -1)
                        Dim lMinLayId As Autodesk.AutoCAD.DatabaseServices.ObjectId = SupExtDatabase.LayerAdd(lDb, lMinLay, -1)

                        Dim lSur As Autodesk.Civil.DatabaseServices.Surface
                        lSur = lTrans.GetObject(SurCol(lItm), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                        If TypeOf (lSur) Is Autodesk.Civil.DatabaseServices.TinSurface Then
                            Dim lTinSur As Autodesk.Civil.DatabaseServices.TinSurface = lSur
                            If MajTog.Checked Then lMajCol = lTinSur.ExtractMajorContours(Autodesk.Civil.SurfaceExtractionSettingsType.Model)
                            If MinTog.Checked Then lMinCol = lTinSur.ExtractMinorContours(Autodesk.Civil.SurfaceExtractionSettingsType.Model)
                        ElseIf TypeOf (lSur) Is Autodesk.Civil.DatabaseServices.GridSurface Then
                            Dim lGrdSur As Autodesk.Civil.DatabaseServices.GridSurface = lSur
                            If MajTog.Checked Then lMajCol = lGrdSur.ExtractMajorContours(Autodesk.Civil.SurfaceExtractionSettingsType.Model)
                            If MinTog.Checked Then lMinCol = lGrdSur.ExtractMinorContours(Autodesk.Civil.SurfaceExtractionSettingsType.Model)
                        End If
                        ' Contour entities get their layer and ByLayer color the same way borders
                        ' do.
                        For Each lExtId As Autodesk.AutoCAD.DatabaseServices.ObjectId In lMajCol
                            Dim lEnt As Autodesk.AutoCAD.DatabaseServices.Entity
                            lEnt = lTrans.GetObject(lExtId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                            lEnt.SetDatabaseDefaults()
                            lEnt.LayerId = lMajLayId
                            lEnt.ColorIndex = 256
                        Next
                        For Each lExtId As Autodesk.AutoCAD.DatabaseServices.ObjectId In lMinCol
                            Dim lEnt As Autodesk.AutoCAD.DatabaseServices.Entity
                            lEnt = lTrans.GetObject(lExtId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                            lEnt.SetDatabaseDefaults()
                            lEnt.LayerId = lMinLayId
                            lEnt.ColorIndex = 256
                        Next
                    Next
                End If

                ' This is the only commit. If any step above throws, the Using block disposes the
                ' transaction uncommitted, and changes made through it in this run are rolled
                ' back.
                lTrans.Commit()
            End Using
            ' Closing raises FormClosing, so the options are saved after a successful extraction
            ' too.
            Close()
        Else : MsgBox("No Surfaces Selected", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Close()
    End Sub
    ''' <summary>
    ''' Runs on every close path (Accept, Cancel, Escape, window close) and writes each option under
    ''' the same value names Load reads. The splitter is stored as the left panel's width and
    ''' restored as SplitterDistance.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        GenRegistry.RegPutValue("C3DTools", ObjKey, "SplCon", SplCon.Panel1.Width)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "BdrTog", BdrTog.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "BdrLay", BdrLay.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "BdrEmp", BdrEmp.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "FacTog", FacTog.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "FacLay", FacLay.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "FacEmp", FacEmp.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "PntTog", PntTog.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "PntLay", PntLay.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "PntEmp", PntEmp.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "MajTog", MajTog.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "MajLay", MajLay.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "MajEmp", MajEmp.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "MinTog", MinTog.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "MinLay", MinLay.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "MinEmp", MinEmp.Checked)
    End Sub
    ''' <summary>
    ''' The form receives keys from focused child controls only because Load sets KeyPreview.
    ''' </summary>
    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then Close()
    End Sub
    ''' <summary>
    ''' Applies the dark theme when the editor uses one, restores the saved options with built-in
    ''' defaults, fills the surface list and SurCol, then selects the first surface.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Dark Theme
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt()) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)

        ' The default is the current panel width, so a first run keeps the designer's layout.
        SplCon.SplitterDistance = GenRegistry.RegGetValue("C3DTools", ObjKey, "SplCon", SplCon.Panel1.Width)

        'Restore Options
        BdrTog.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "BdrTog", False)
        ' Each default template contains the "<Surface>" token. A surface named "EG" therefore
        ' lands on "EG-Border", "EG-Faces" and so on, one layer set per surface.
        BdrLay.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "BdrLay", "<Surface>-Border")
        BdrEmp.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "BdrEmp", True)
        FacTog.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "FacTog", False)
        FacLay.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "FacLay", "<Surface>-Faces")
        FacEmp.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "FacEmp", True)
        PntTog.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "PntTog", False)
        PntLay.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "PntLay", "<Surface>-Points")
        PntEmp.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "PntEmp", True)
        MajTog.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "MajTog", False)
        MajLay.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "MajLay", "<Surface>-Major")
        MajEmp.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "MajEmp", True)
        MinTog.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "MinTog", False)
        MinLay.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "MinLay", "<Surface>-Minor")
        MinEmp.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "MinEmp", True)

        'Get Civil Surfaces
        Dim lDb As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        ' This transaction only reads surface names and is never committed. Disposing it ends it
        ' without changes.
        Using lTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = lDb.TransactionManager.StartTransaction
            Dim CivDoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
            For Each lSurID As Autodesk.AutoCAD.DatabaseServices.ObjectId In CivDoc.GetSurfaceIds
                Dim lSur As Autodesk.Civil.DatabaseServices.Surface = lTrans.GetObject(lSurID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                SurLst.Items.Add(lSur.Name)
                ' The same name is both the list text and the map key, which is what lets Accept
                ' and the selection handler find the ObjectId.
                SurCol.Add(lSur.Name, lSurID)
            Next
        End Using

        'Check For Surface(s)
        If SurLst.Items.Count > 0 Then
            ' Selecting index 0 raises SelectedIndexChanged, which fills the status text. Accept
            ' is enabled only here, when the drawing has at least one surface.
            SurLst.SelectedIndex = 0
            Accept.Enabled = True
        End If
        ' Routes key presses to the form first, so Escape closes it whichever control has focus.
        KeyPreview = True
    End Sub
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ' ObjKey doubles as the help key, tying the help topic to the same name as the saved
        ' options.
        Call SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
    ''' <summary>
    ''' Handles both buttons: selection is set when the sender is SurAll and cleared for SurNon.
    ''' </summary>
    Private Sub SurAllNonClick(sender As Object, e As EventArgs) Handles SurAll.Click, SurNon.Click
        For Pam As Integer = 0 To SurLst.Items.Count - 1
            SurLst.SetSelected(Pam, sender Is SurAll)
        Next
    End Sub
    Private Sub SurLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SurLst.SelectedIndexChanged
        ' With exactly one selection, SurLst.Text is that item's name, so the surface can be
        ' looked up and its triangle or cell count shown. Otherwise only the count is shown, for
        ' example "(3) Surfaces Selected", or "(0) Surfaces Selected" after clearing.
        If SurLst.SelectedItems.Count = 1 Then
            'Display Surface Details
            Dim lDb As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using lTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = lDb.TransactionManager.StartTransaction
                Dim lSur As Autodesk.Civil.DatabaseServices.Surface
                Dim lSurName As String = SurLst.Text
                lSur = lTrans.GetObject(SurCol(lSurName), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                If TypeOf (lSur) Is Autodesk.Civil.DatabaseServices.TinSurface Then
                    Dim lTinSur As Autodesk.Civil.DatabaseServices.TinSurface = lSur
                    SurSta.Text = "Tin Surface (" & lTinSur.Triangles.Count.ToString & ") Triangles"
                ElseIf TypeOf (lSur) Is Autodesk.Civil.DatabaseServices.GridSurface Then
                    Dim lGrdSur As Autodesk.Civil.DatabaseServices.GridSurface = lSur
                    SurSta.Text = "Grid Surface (" & lGrdSur.Cells.Count.ToString & ") Cells"
                End If
                ' The transaction only read the surface, so committing here just ends it.
                lTrans.Commit()
            End Using
        Else : SurSta.Text = "(" & SurLst.SelectedItems.Count & ") Surfaces Selected"
        End If
    End Sub
End Class
