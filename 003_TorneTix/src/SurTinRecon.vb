Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports DotNetSupp.GenForms
Imports DotNetSupp.GenRegistry
Imports DotNetSupp.GenStrings
Imports DotNetSupp.GenSystem

''' <summary>
''' TIN reconstruction (command SurTinRec): rebuilds a TIN file from selected 3D faces and points,
''' the TIN counterpart of SurGridRecon. The vertices of the objects are triangulated again and
''' written to the target file in the format its extension names.
''' </summary>
Public Class SurTinRecon

    ''' <summary>
    ''' Holds the points of the latest object selection after duplicate and optional zero removal.
    ''' Accept_Click builds the TIN from this list.
    ''' </summary>
    Private WrkPts As New List(Of Point3d)
    ''' <summary>
    ''' This key is used both for the registry settings and for the help topic.
    ''' </summary>
    Private ObjKey As String = "SurTinRec"

#Region " Form Events"

    ''' <summary>
    ''' The point count is checked before the target file. Either failure shows a message and keeps
    ''' the dialog open for another try.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        If WrkPts.Count < 3 Then
            MsgBox("Select at Least Three Points!", MsgBoxStyle.Exclamation, Me.Text)
        ElseIf IsInvalid(TarFil.Text) Then
            MsgBox("Specify Target File!", MsgBoxStyle.Exclamation, Me.Text)
        Else
            ' Each DoEvents lets the command line show the echo before the next long step starts.
            EchoString(ActEdt, "DS> Building TIN ... ", False) : DoEvents()
            Dim NewSur As New SurfaceModel.TinSurface
            NewSur.Description = TinDes.Text
            NewSur.SetPoints(WrkPts)
            NewSur.Build(True)
            EchoString(ActEdt, "DS> Building TIN ... Done.", True) : DoEvents()
            EchoString(ActEdt, "DS> Writing TIN File ... ", False) : DoEvents()
            ' If the write fails, the form stays open, so another target file can be chosen and
            ' Accept pressed again.
            If NewSur.SaveFile(TarFil.Text, 0) Then
                EchoString(ActEdt, "DS> Writing TIN File ... Done.", True)
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Close()
            Else
                EchoString(ActEdt, "DS> Writing TIN File ... Failed.", True)
                MsgBox("TIN File Not Written!", MsgBoxStyle.Exclamation, Me.Text)
            End If
        End If
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Close()
    End Sub

    ''' <summary>
    ''' The checkbox is saved on every close, and Load restores it with True as the default.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        RegPutValue("C3DTools", ObjKey, "IgnZer", IgnZer.Checked)
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        If DarkTheme(ActEdt) Then SetDark(Me, AppSupport.AppUseBlu)
        If Not (Debugger.IsAttached) Then Text = "C3DTools " & Text
        IgnZer.Checked = RegGetValue("C3DTools", ObjKey, "IgnZer", True)
        Cancel.Focus()
    End Sub

    ''' <summary>
    ''' The form is hidden so objects can be picked in the drawing, and it is shown again whatever
    ''' the prompt status. A cancelled selection leaves WrkPts as it was.
    ''' </summary>
    Private Sub ObjSel_Click(sender As Object, e As EventArgs) Handles ObjSel.Click
        SupExtEditor.FormHide(ActEdt, Me, False)
        Dim Fltr As New List(Of TypedValue)
        ' The DXF start names limit the selection to 3D faces and point entities.
        Fltr.Add(New TypedValue(DxfCode.Start, "3DFACE,POINT"))
        Dim Rslt As PromptSelectionResult = ActEdt.GetSelection(New SelectionFilter(Fltr.ToArray))
        If Rslt.Status = PromptStatus.OK Then
            Using TM As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim Pnts As New List(Of Point3d)
                For Each Id As ObjectId In Rslt.Value.GetObjectIds
                    Pnts.AddRange(SupExtEntity.Points(Id.GetObject(OpenMode.ForRead), 0))
                Next
                ' Faces share their corners, so each location is kept once.
                SupExtPoint3d.PurgeDups(Pnts, False)
                ' IgnZer is read when the selection is made, so ticking it later does not change
                ' points already gathered.
                If IgnZer.Checked Then PurgeZero(Pnts)
                ' A new selection replaces the previous points.
                WrkPts.Clear()
                WrkPts.AddRange(Pnts)
                ' The point count is taken after purging, so it can be lower than the number of
                ' corners on the selected objects.
                ObjRes.Text = "(" & Rslt.Value.GetObjectIds.Length & ") Objects, (" & WrkPts.Count & ") Points"
                TM.Commit()
            End Using
        End If
        SupExtEditor.FormShow(ActEdt, Me, False)
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' The target is set only when the dialog returns OK. The filter list comes from
    ''' TinExportFilters, and the chosen extension decides the written format.
    ''' </summary>
    Private Sub TarSel_Click(sender As Object, e As EventArgs) Handles TarSel.Click
        Dim flg As New SaveFileDialog
        flg.Filter = ExtFilters(TinSupport.TinExportFilters())
        flg.Title = "Specify Target File"
        If flg.ShowDialog = Windows.Forms.DialogResult.OK Then TarFil.Text = flg.FileName
    End Sub

#End Region

End Class
