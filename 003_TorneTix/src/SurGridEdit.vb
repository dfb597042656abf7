Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports DotNetSupp.GenForms
Imports DotNetSupp.GenRegistry
Imports DotNetSupp.GenStrings
Imports DotNetSupp.GenSystem

''' <summary>
''' Grid surface edit (command SurGrdEdt): opens a grid file, changes the elevations of its nodes
''' inside a selected closed boundary (or of every node) and writes the grid to the target file,
''' built like SurGridRecon. Null nodes stay null unless the operation sets an elevation.
''' </summary>
Public Class SurGridEdit

    ''' <summary>
    ''' Stays Nothing until OpenGrid reads a valid grid, and Accept_Click refuses to run without
    ''' one.
    ''' </summary>
    Private GrdObj As GridFile = Nothing
    ''' <summary>
    ''' Output format code, set from the save dialog's chosen filter in TarSel_Click and passed to
    ''' WriteGridFile.
    ''' </summary>
    Private GrdOpt As Integer
    ''' <summary>
    ''' An empty list means the whole grid. EditNodes also treats fewer than three points as the
    ''' whole grid.
    ''' </summary>
    Private BndPts As New List(Of Point3d)
    ''' <summary>
    ''' This key is used both for the registry settings and for the help topic.
    ''' </summary>
    Private ObjKey As String = "SurGrdEdt"

#Region " Form Events"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        If GrdObj Is Nothing Then
            MsgBox("Open a Source Grid!", MsgBoxStyle.Exclamation, Me.Text)
        ElseIf IsInvalid(TarFil.Text) Then
            MsgBox("Specify Target File!", MsgBoxStyle.Exclamation, Me.Text)
        Else
            EchoString(ActEdt, "DS> Editing Grid ... ", False) : DoEvents()
            ' The edit changes GrdObj in memory; only the target file is written below.
            Dim EdtCnt As Integer = EditNodes(GrdObj, BndPts, OpeLst.SelectedIndex, CDbl(OpeVal.Value))
            EchoString(ActEdt, "DS> Editing Grid ... (" & EdtCnt & ") Nodes Changed.", True) : DoEvents()
            'Populate Grid Header
            Dim GrdHed As GridSupport.GridHeader
            ' After EditNodes this array holds the edited elevations that are written out.
            Dim GrdDat(,) As Double = GrdObj.Elevations
            GrdHed.HdrStr = ""
            GrdHed.HdrVer = 0
            GrdHed.DesStr = GrdObj.Description
            GrdHed.PrjCod = 0
            GrdHed.DatTim = Now
            GrdHed.EasMin = GrdObj.MinPoint.X
            GrdHed.NorMin = GrdObj.MinPoint.Y
            ' Extents run from the first to the last node: X 1000 with 201 columns of width 5
            ' gives 2000.
            GrdHed.EasMax = GrdObj.MinPoint.X + (GrdObj.ColumnCount - 1) * GrdObj.CellWidth
            GrdHed.NorMax = GrdObj.MinPoint.Y + (GrdObj.RowCount - 1) * GrdObj.CellHeight
            ' The range starts inverted so the first non-null node sets both ends. If every node
            ' is null, the two values stay at MaxValue and MinValue.
            GrdHed.ElvMin = Double.MaxValue
            GrdHed.ElvMax = Double.MinValue
            For Each Elv As Double In GrdDat
                If Elv <> GrdObj.NullValue Then
                    GrdHed.ElvMin = Math.Min(GrdHed.ElvMin, Elv)
                    GrdHed.ElvMax = Math.Max(GrdHed.ElvMax, Elv)
                End If
            Next
            GrdHed.NumRow = GrdObj.RowCount
            GrdHed.NumCol = GrdObj.ColumnCount
            GrdHed.CelWid = GrdObj.CellWidth
            GrdHed.CelHgt = GrdObj.CellHeight
            GrdHed.Rotate = 0.0
            GrdHed.NulVal = GrdObj.NullValue
            EchoString(ActEdt, "DS> Writing Grid File ... ", False) : DoEvents()
            WriteGridFile(TarFil.Text, GrdOpt, GrdHed, GrdDat)
            EchoString(ActEdt, "DS> Writing Grid File ... Done.", True) : DoEvents()
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Close()
        End If
    End Sub

    ''' <summary>
    ''' Changes the nodes inside the boundary (all nodes when it is empty): operation 0 sets the
    ''' elevation to the value, 1 raises (or, negative, lowers) it by the value, 2 clears it to the
    ''' grid's null value. Returns the number of nodes changed.
    ''' </summary>
    Public Shared Function EditNodes(ByVal GrdFil As GridFile, ByVal BndLst As List(Of Point3d), ByVal OpeInd As Integer, ByVal OpeVal As Double) As Integer
        Dim EdtCnt As Integer = 0
        Dim GrdDat(,) As Double = GrdFil.Elevations
        Dim BndExt As Extents3d = Nothing
        ' Extents are computed once and passed to every point-in-polygon test.
        If BndLst.Count > 2 Then BndExt = SupExtPoint3d.Extents(BndLst)
        For RowInd As Integer = 0 To GrdFil.RowCount - 1
            For ColInd As Integer = 0 To GrdFil.ColumnCount - 1
                Dim NodPnt As Point3d = GrdFil.GridNodePnt(RowInd, ColInd)
                ' The node is tested in plan, with Z set to 0.
                If BndLst.Count > 2 AndAlso Not SupExtMath.PntInPoly(New Point3d(NodPnt.X, NodPnt.Y, 0), BndExt, BndLst, True) Then Continue For
                ' Null status is taken before the edit, so a node is never both changed and
                ' re-tested.
                Dim IsNul As Boolean = (GrdDat(RowInd, ColInd) = GrdFil.NullValue)
                Select Case OpeInd
                    Case 0
                        ' Setting writes every node in the area, null or not, so it can fill
                        ' holes.
                        GrdDat(RowInd, ColInd) = OpeVal : EdtCnt += 1
                    Case 1
                        ' 100.0 with a value of -2.5 becomes 97.5. Null nodes are skipped so the
                        ' null marker is not shifted into a false elevation.
                        If Not IsNul Then GrdDat(RowInd, ColInd) += OpeVal : EdtCnt += 1
                    Case 2
                        ' An index outside 0 to 2, such as -1 with nothing chosen, changes no node
                        ' and returns 0.
                        If Not IsNul Then GrdDat(RowInd, ColInd) = GrdFil.NullValue : EdtCnt += 1
                End Select
            Next
        Next
        ' Writing the array back through the property puts the result into the grid object,
        ' whatever the getter returns.
        GrdFil.Elevations = GrdDat
        Return EdtCnt
    End Function

    Private Sub AreSel_Click(sender As Object, e As EventArgs) Handles AreSel.Click
        ' The form is hidden while the user picks in the drawing and shown again at the end in
        ' every case.
        SupExtEditor.FormHide(ActEdt, Me, False)
        Dim Opts As New PromptEntityOptions(vbCrLf & "DS> Select Closed Boundary <Whole Grid>: ")
        Opts.SetRejectMessage(vbCrLf & "DS> Must be a Curve!")
        ' False admits any class derived from Curve, not just Curve itself.
        Opts.AddAllowedClass(GetType(Curve), False)
        Opts.AllowNone = True
        Dim Rslt As PromptEntityResult = ActEdt.GetEntity(Opts)
        If Rslt.Status = PromptStatus.OK Then
            Using TM As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim Ent As Entity = Rslt.ObjectId.GetObject(OpenMode.ForRead)
                ' An open curve keeps the boundary that was already set.
                If SupExtEntity.IsClosed(Ent) Then
                    BndPts = SupExtEntity.Points(Ent, 0)
                    AreRes.Text = "Boundary: (" & BndPts.Count & ") Points"
                Else
                    MsgBox("Boundary Must be Closed!", MsgBoxStyle.Exclamation, Me.Text)
                End If
                TM.Commit()
            End Using
        ElseIf Rslt.Status = PromptStatus.None Then
            BndPts.Clear()
            AreRes.Text = "Whole Grid"
        End If
        SupExtEditor.FormShow(ActEdt, Me, False)
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Close()
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only the operation choice is saved; the value, files and boundary are not.
        RegPutValue("C3DTools", ObjKey, "OpeLst", OpeLst.SelectedIndex)
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        If DarkTheme(ActEdt) Then SetDark(Me, AppSupport.AppUseBlu)
        If Not (Debugger.IsAttached) Then Text = "C3DTools " & Text
        ' Setting the index raises OpeLst_SelectedIndexChanged, so the value field is enabled or
        ' disabled to match.
        OpeLst.SelectedIndex = RegGetValue("C3DTools", ObjKey, "OpeLst", 0)
        Cancel.Focus()
    End Sub

    Private Sub OpeLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles OpeLst.SelectedIndexChanged
        ' Clearing to null needs no value.
        ValLbl.Enabled = (OpeLst.SelectedIndex <> 2)
        OpeVal.Enabled = (OpeLst.SelectedIndex <> 2)
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    Private Sub SrcSel_Click(sender As Object, e As EventArgs) Handles SrcSel.Click
        Dim flg As New OpenFileDialog
        flg.Filter = ExtFilters(GridSupport.GrdImportFilters())
        flg.Title = "Select Source Grid"
        If flg.ShowDialog = Windows.Forms.DialogResult.OK Then OpenGrid(flg.FileName)
    End Sub

    ''' <summary>
    ''' Reads the grid; a file that is not a valid grid leaves the form without one.
    ''' </summary>
    Friend Sub OpenGrid(ByVal FilNam As String)
        ' A fresh object is read first, so a failed read never leaves a half-loaded grid in
        ' GrdObj.
        Dim NewGrd As New GridFile
        NewGrd.Import(FilNam, False)
        If NewGrd.IsValid Then
            GrdObj = NewGrd
            SrcFil.Text = FilNam
            GrdInf.Text = GrdObj.RowCount & " Rows x " & GrdObj.ColumnCount & " Columns, Cell " & GrdObj.CellWidth & " x " & GrdObj.CellHeight
        Else
            ' An invalid file also clears any grid opened before it.
            GrdObj = Nothing
            SrcFil.Text = ""
            GrdInf.Text = ""
            MsgBox("Not a Valid Grid File!", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub TarSel_Click(sender As Object, e As EventArgs) Handles TarSel.Click
        Dim flg As New SaveFileDialog
        flg.Filter = ExtFilters(GridSupport.GrdExportFilters())
        flg.Title = "Specify Target File"
        If flg.ShowDialog = Windows.Forms.DialogResult.OK Then
            TarFil.Text = flg.FileName
            ' The format follows the filter chosen in the dialog, not the extension typed into the
            ' file name.
            GrdOpt = GridSupport.GrdOutputOption(FilterString(flg))
        End If
    End Sub

#End Region

End Class
