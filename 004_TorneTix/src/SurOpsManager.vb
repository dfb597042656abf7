' Lets the user queue map files in a grid, optionally clip them to a rectangle, and import them
' into model space on per-file layers, moving them from each file's coordinate system to the
' drawing's. Choosing a surface in the list refills the same grid with that surface's operations;
' those rows have no folder value, so the import skips them. The open button adds file rows with
' their folder, and the system button rewrites the coordinate system in column 2 of the selected
' rows. The import runs in one transaction that is committed after every row is processed, and
' then the form closes. Imported drawing points whose extended data holds a name or point key
' become survey points, and the drawing points are erased.
Imports DotNetSupp
Imports System.IO
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports CivDbs = Autodesk.Civil.DatabaseServices
Public Class SurOpsManager
#Region "Fields"
    ''' <summary>
    ''' Key under the "C3DTools" registry branch for the saved checkbox states, and the help topic
    ''' passed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "SurOpsMan"
#End Region
#Region "Methods"
    Private Sub Accept_Click(sender As System.Object, e As System.EventArgs) Handles Accept.Click
        If Me.PrcGrd.RowCount > 0 Then
            ' tEx1 gathers the extents of everything imported, for the final zoom; tEx2 holds the
            ' clip rectangle and is read only when LimApp is checked.
            Dim tEx1 As New Extents3d : Dim tEx2 As Extents3d
            If Me.LimApp.Checked Then
                ' The corner text boxes are converted implicitly to numbers, and Z is zero for
                ' both corners, so the clip uses only X and Y.
                Dim tPt1 As New Point3d(LimLlx.Text, LimLly.Text, 0)
                Dim tPt2 As New Point3d(LimUrx.Text, LimUry.Text, 0)
                tEx2 = New Extents3d(tPt1, tPt2)
            End If
            Dim tDb1 As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
            Using tTr1 As Transaction = tDb1.TransactionManager.StartTransaction
                Using tBr1 As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

                    Dim tCod1 As String = ""
                    ' tCod1 is the drawing's coordinate system; while it is empty, both system
                    ' tests below fail and the entities keep the file's coordinates.
                    If Me.TbrSys.Enabled Then tCod1 = Project.DwgCodeGet()

                    For ii As Integer = 0 To Me.PrcGrd.RowCount - 1
                        ' Rows without a folder are surface operations, not map files. The grid's
                        ' designer gives it only three columns, so there may be no folder column.
                        If PrcGrd.ColumnCount < 4 OrElse PrcGrd.Item(3, ii).Value Is Nothing Then Continue For
                        StaLbl.Text = "Processing: " & PrcGrd.Item(0, ii).Value
                        GenSystem.DoEvents()
                        ' The folder column always ends in a backslash (see TbrOpn_Click), so
                        ' plain concatenation gives a full path.
                        Dim tFn1 As String = PrcGrd.Item(3, ii).Value & PrcGrd.Item(0, ii).Value
                        Dim tLay As String = PrcGrd.Item(1, ii).Value
                        Dim tCod2 As String = PrcGrd.Item(2, ii).Value
                        ' Each file's entities go on the layer named in column 1, which
                        ' TbrOpn_Click fills with the file name without extension.
                        Dim tLi1 As ObjectId = SupExtDatabase.LayerAdd(tDb1, tLay, -1)
                        Dim lMap As New MapFile
                        lMap.LayerId = tLi1
                        ' TbrInf chooses whether MapFile reads extended information; its state is
                        ' saved to the registry when the form closes.
                        lMap.Extended = TbrInf.Checked
                        lMap.Import(tFn1)
                        If lMap.IsValid Then
                            Dim nEx1 As New Extents3d
                            Dim nIds As New List(Of ObjectId)
                            If Not Me.LimApp.Checked Then
                                ' AppUpdAct is raised only while unclipped entities are appended
                                ' and is lowered right after; the clipped branch leaves it
                                ' unchanged.
                                AppSupport.AppUpdAct = True
                                For Each tEn5 As Entity In lMap.Entities
                                    nEx1.AddExtents(tEn5.GeometricExtents)
                                    tBr1.AppendEntity(tEn5)
                                    tTr1.AddNewlyCreatedDBObject(tEn5, True)
                                    nIds.Add(tEn5.ObjectId)
                                    ' The ObjectId was saved before Dispose, so the later passes
                                    ' reopen the entities by id.
                                    tEn5.Dispose()
                                Next
                                AppSupport.AppUpdAct = False
                            Else
                                ' A fresh copy is made for each row because the rectangle may be
                                ' moved into that file's own coordinate system before testing.
                                Dim tEx3 As New Extents3d(tEx2.MinPoint, tEx2.MaxPoint)
                                If GenStrings.IsValid(tCod2) AndAlso GenStrings.IsValid(tCod1) AndAlso tCod2.ToUpper <> tCod1.ToUpper Then
                                    ' The limits are given in the drawing's system (tCod1), while
                                    ' the entities are still in the file's system (tCod2), so the
                                    ' rectangle is moved rather than every entity.
                                    tEx3 = Project.TransformExtents(tCod1, tCod2, tEx3)
                                End If
                                For Each tEn1 As Entity In lMap.Entities
                                    ' Despite its name, tUse turns False as soon as any point from
                                    ' SupExtEntity.Points lies in the rectangle, and only those
                                    ' entities are kept.
                                    Dim tUse As Boolean = True
                                    For Each tPt7 As Point3d In SupExtEntity.Points(tEn1, 0)
                                        If SupExtExtents3d.Encloses(tEx3, tPt7, False) Then
                                            tUse = False : Exit For
                                        End If
                                    Next
                                    If Not tUse Then
                                        nEx1.AddExtents(tEn1.GeometricExtents)
                                        tBr1.AppendEntity(tEn1)
                                        tTr1.AddNewlyCreatedDBObject(tEn1, True)
                                        nIds.Add(tEn1.ObjectId)
                                    End If
                                    ' Every entity is disposed whether it was kept or not;
                                    ' entities that were not kept were never added to the
                                    ' database.
                                    tEn1.Dispose()
                                Next
                            End If
                            ' Once the entities are in the database, they and their gathered
                            ' extents are moved from the file's system to the drawing's, so the
                            ' zoom window matches what is drawn.
                            If GenStrings.IsValid(tCod2) AndAlso GenStrings.IsValid(tCod1) AndAlso tCod2.ToUpper <> tCod1.ToUpper Then
                                Using tPr1 As New ProjectX(tCod2, tCod1)
                                    tPr1.TransformObjects(nIds)
                                    tPr1.TransformExtents(nEx1)
                                    tEx1.AddExtents(nEx1)
                                End Using
                            End If
                            tEx1.AddExtents(nEx1)

                            Dim nIds2 As New List(Of ObjectId)
                            Dim nPts2 As New List(Of SurveyPoint)
                            ' Keys are compared in upper case, so "Name" or "point" also match;
                            ' the first matching entry found in the dictionary wins.
                            Dim lKys As New List(Of String)({"NAME", "POINT"})
                            For Each tId1 As ObjectId In nIds
                                Dim tEn1 As Entity = tId1.GetObject(OpenMode.ForRead)
                                If TypeOf tEn1 Is DBPoint Then
                                    Dim nKys As String = ""
                                    Dim nVal As String = ""
                                    ' Extended data registered under "DSMW_XDATA" is read as
                                    ' key/value pairs; points without a usable name stay in the
                                    ' drawing as plain points.
                                    Dim nDic As Dictionary(Of String, String) = SupExtEntity.GetExtended(tEn1, "DSMW_XDATA")
                                    For Each tPr1 As KeyValuePair(Of String, String) In nDic
                                        If lKys.Contains(tPr1.Key.ToUpper) Then
                                            nKys = tPr1.Key : nVal = tPr1.Value : Exit For
                                        End If
                                    Next
                                    If GenStrings.IsValid(nKys) AndAlso GenStrings.IsValid(nVal) Then
                                        Dim nPnt As New SurveyPoint
                                        Using tMp1 As DBPoint = TryCast(tEn1, DBPoint)
                                            nPnt.Point = nVal
                                            nPnt.Location = tMp1.Position
                                            ' The name entry is removed so it does not repeat in
                                            ' Extended; a CMT entry becomes the raw description,
                                            ' and whatever is left is attached as extended data.
                                            nDic.Remove(nKys)
                                            If nDic.Count > 0 Then
                                                If nDic.ContainsKey("CMT") Then
                                                    nPnt.RawDescription = nDic("CMT")
                                                    nDic.Remove("CMT")
                                                End If
                                                nPnt.Extended = nDic
                                            End If
                                            nPts2.Add(nPnt) : nIds2.Add(tId1)
                                        End Using
                                    End If
                                End If
                            Next
                            If nPts2.Count > 0 Then
                                ' The file name without extension is passed along, so
                                ' "C:\maps\site.dxf" gives "site"; the source drawing points are
                                ' erased only after the survey points have been added.
                                Points.Add(nPts2, False, IO.Path.GetFileNameWithoutExtension(tFn1))
                                SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, nIds2)
                            End If
                        End If
                        lMap = Nothing
                    Next
                    StaLbl.Text = "Processing Complete !!!"
                    If Me.TbrZom.Checked Then
                        ' Zooms to the combined extents of all imported files, passing a margin
                        ' argument of 0.05.
                        SupExtEditor.ZoomWindow(SupExtEditor.ActEdt, tEx1.MinPoint, tEx1.MaxPoint, 0.05)
                    End If
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Committing Transaction ... ", False)
                    GenSystem.DoEvents()
                    ' The batch is committed once, here; an exception in any row disposes the
                    ' transaction uncommitted, which discards every row's entities.
                    tTr1.Commit()
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Committing Transaction ... Done.", True)
                    GenSystem.DoEvents()
                End Using
            End Using
            Me.Close()
        Else
            MsgBox("Nothing To Do!", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub
    Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    Private Sub LimApp_Click(sender As System.Object, e As System.EventArgs) Handles LimApp.Click
        ' The corner boxes, their labels and the pick button are enabled only while clipping is
        ' on.
        Me.LimLb1.Enabled = Me.LimApp.Checked
        Me.LimLlx.Enabled = Me.LimApp.Checked
        Me.LimLb2.Enabled = Me.LimApp.Checked
        Me.LimLly.Enabled = Me.LimApp.Checked
        Me.LimLb3.Enabled = Me.LimApp.Checked
        Me.LimUrx.Enabled = Me.LimApp.Checked
        Me.LimLb4.Enabled = Me.LimApp.Checked
        Me.LimUry.Enabled = Me.LimApp.Checked
        Me.LimPik.Enabled = Me.LimApp.Checked
    End Sub
    Private Sub LimPik_Click(sender As System.Object, e As System.EventArgs) Handles LimPik.Click
        ' The form is hidden so the user can pick in the drawing, and it is shown again at the end
        ' whether or not picking was cancelled.
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        Dim tOp1 As New PromptPointOptions(vbCrLf & "DS> First Corner")
        Dim tPr1 As PromptPointResult = SupExtEditor.ActEdt.GetPoint(tOp1)
        If tPr1.Status = PromptStatus.OK Then
            Dim tOp2 As New PromptCornerOptions(vbCrLf & "DS> Other Corner", tPr1.Value)
            Dim tPr2 As PromptPointResult = SupExtEditor.ActEdt.GetCorner(tOp2)
            If tPr2.Status = PromptStatus.OK Then
                Dim tEx1 As New Extents3d
                ' Adding both picks to an Extents3d orders the corners: picks (10,50) then (5,20)
                ' give lower-left (5,20) and upper-right (10,50), and each value is written with
                ' one decimal.
                tEx1.AddPoint(tPr1.Value)
                tEx1.AddPoint(tPr2.Value)
                LimLlx.Text = tEx1.MinPoint.X.ToString("0.0")
                LimLly.Text = tEx1.MinPoint.Y.ToString("0.0")
                LimUrx.Text = tEx1.MaxPoint.X.ToString("0.0")
                LimUry.Text = tEx1.MaxPoint.Y.ToString("0.0")
            End If
        End If
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
    End Sub
    Private Sub MainForm_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' These are read back in MainForm_Load with defaults of True for TbrInf and False for
        ' TbrZom.
        GenRegistry.RegPutValue("C3DTools", ObjKey, "TbrInf", Me.TbrInf.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "TbrZom", Me.TbrZom.Checked)
    End Sub
    Private Sub MainForm_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)
        If Not System.Diagnostics.Debugger.IsAttached Then
            Me.Text = "C3DTools " & Me.Text
        End If
        Me.TbrInf.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "TbrInf", True)
        Me.TbrZom.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "TbrZom", False)
        Using tTr1 As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' Surface names are read inside a transaction, and the list is filled from the keys of
            ' the name dictionary.
            For Each tPr1 As KeyValuePair(Of String, String) In Surfaces.GetNameDict()
                Me.SurLst.Items.Add(tPr1.Key)
            Next
            tTr1.Commit()
        End Using
        If Me.SurLst.Items.Count > 0 Then
            ' Selecting the first surface raises SurLst_SelectedIndexChanged, so the grid opens
            ' filled with that surface's operations.
            Me.SurLst.SelectedIndex = 0
        End If
    End Sub
    Private Sub ShoHlp_Click(sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
    Private Sub SurLst_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles SurLst.SelectedIndexChanged
        Using tTr1 As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim tId1 As ObjectId = Surfaces.GetObjectId(Me.SurLst.Text)
            If tId1.IsValid Then
                Me.PrcGrd.SuspendLayout()
                ' Switching surfaces clears every row, including map files queued by TbrOpn_Click.
                Me.PrcGrd.Rows.Clear()
                Dim tSu1 As CivDbs.Surface = tId1.GetObject(OpenMode.ForRead)
                Dim tOps As CivDbs.SurfaceOperationCollection = tSu1.Operations
                For ii As Integer = 0 To tOps.Count - 1
                    Dim tOp1 As CivDbs.SurfaceOperation = tOps(ii)
                    ' The default description is built from the operation's type name with
                    ' "SurfaceOperation" removed.
                    Dim tDes As String = GenStrings.SplitLast(tOp1.GetType.ToString, "").Replace("SurfaceOperation", "")
                    If tOp1.GetType Is GetType(CivDbs.SurfaceOperation) Then
                        '
                        '  The class is unrecognized and needs to be looked into.
                        '
                        Dim tOp2 As CivDbs.SurfaceOperation = tOp1
                        Dim tIn1 As Integer = 0

                    ElseIf tOp1.GetType Is GetType(CivDbs.SurfaceOperationAdd3DFaces) Then
                        '
                        '  Do Nothing
                        '
                    ElseIf tOp1.GetType Is GetType(CivDbs.SurfaceOperationAddBoundary) Then
                        '
                        '  Do Nothing
                        '
                    ElseIf tOp1.GetType Is GetType(CivDbs.SurfaceOperationAddTinFile) Then
                        '
                        '  Do Nothing
                        '
                    ElseIf tOp1.GetType Is GetType(CivDbs.SurfaceOperationTransformBy) Then
                        '
                        '  Construct a meaningful Description
                        '
                        Dim tOp2 As CivDbs.SurfaceOperationTransformBy = tOp1
                        ' TransformBy rows are described by their transform type and matrix text.
                        tDes = tOp2.TransformType.ToString & " " & tOp2.TransformMatrix.ToString
                    Else
                        ' Operation types not named above get their full type name.
                        tDes = tOp1.GetType.ToString
                    End If
                    ' Each row gets three values, a placeholder, the description and the
                    ' operation's index, and no folder, so Accept_Click skips these rows.
                    Me.PrcGrd.Rows.Add("???", tDes, ii)
                Next
                Me.PrcGrd.ResumeLayout()
            End If
            tTr1.Commit()
        End Using
    End Sub
    Private Sub TbrOpn_Click(sender As System.Object, e As System.EventArgs) Handles TbrOpn.Click
        Dim tDia As New OpenFileDialog With {.Filter = GenSystem.ExtFilters(MapSupport.MapImportFilters), .Title = "Select Map Files", .Multiselect = True}
        If tDia.ShowDialog = Windows.Forms.DialogResult.OK Then
            For Each tFn1 As String In tDia.FileNames
                ' The trailing backslash lets Accept_Click join the folder and file name directly.
                Dim tPth As String = IO.Path.GetDirectoryName(tFn1) & "\"
                Dim tFle As String = IO.Path.GetFileName(tFn1)
                Dim nLay As String = IO.Path.GetFileNameWithoutExtension(tFn1)
                ' Column 2 gets the system found for the file, which Accept_Click compares with
                ' the drawing's system.
                Dim tPrj As String = Project.FindProjection(tFn1)
                Me.PrcGrd.Rows.Add(tFle, nLay, tPrj, tPth)
            Next
        End If
    End Sub
    Private Sub TbrNew_Click(sender As System.Object, e As System.EventArgs) Handles TbrNew.Click
        Me.PrcGrd.Rows.Clear()
    End Sub
    Private Sub TbrSys_Click(sender As System.Object, e As System.EventArgs) Handles TbrSys.Click
        Dim tPrj As String = Project.SelectSystem("")
        ' A zero-length result changes nothing; otherwise only the selected rows get the new
        ' system.
        If tPrj.Length > 0 Then
            For ii As Integer = 0 To Me.PrcGrd.RowCount - 1
                If Me.PrcGrd.Rows(ii).Selected Then
                    Me.PrcGrd.Item(2, ii).Value = tPrj
                End If
            Next
        End If
    End Sub
    Private Sub TbrCpy_Click(sender As System.Object, e As System.EventArgs) Handles TbrCpy.Click
        ' The export buttons hand the grid as shown to SupExtDataGrid, whether it holds map files
        ' or surface operations.
        SupExtDataGrid.SendToClipboard(Me.PrcGrd)
    End Sub
    Private Sub TbrExl_Click(sender As System.Object, e As System.EventArgs) Handles TbrExl.Click
        SupExtDataGrid.SendToExcel(Me.PrcGrd, True)
    End Sub
    Private Sub TbrPrt_Click(sender As System.Object, e As System.EventArgs) Handles TbrBro.Click
        SupExtDataGrid.SendToBrowser(Me.PrcGrd)
    End Sub
    Private Sub TbrSav_Click(sender As System.Object, e As System.EventArgs) Handles TbrSav.Click
        SupExtDataGrid.SendToFile(Me.PrcGrd)
    End Sub
    Private Sub TbrTbl_Click(sender As System.Object, e As System.EventArgs) Handles TbrTbl.Click
        SupExtDataGrid.SendToTable(Me.PrcGrd)
    End Sub
    Private Sub TbrWrd_Click(sender As System.Object, e As System.EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(Me.PrcGrd, True)
    End Sub
#End Region
End Class
