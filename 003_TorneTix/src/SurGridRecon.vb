' Builds an elevation grid file from the points of selected 3D faces and point entities in the
' drawing. Selecting objects fills WrkPts and the extents MinPnt/MaxPnt. Those extents, with the
' cell width and height, give the row and column counts shown on the form. Accept then walks the
' grid from the minimum corner, gives each cell the Z of a nearby point or the null value, and
' writes header and data with the output option chosen with the target file.
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports DotNetSupp.GenForms
Imports DotNetSupp.GenRegistry
Imports DotNetSupp.GenStrings
Imports DotNetSupp.GenSystem

Public Class SurGridRecon

    ''' <summary>
    ''' Output format option, set from the file type the user picks in the save dialog and passed
    ''' unchanged to WriteGridFile.
    ''' </summary>
    Private GrdOpt As Integer
    Private GrdHed As GridSupport.GridHeader
    ''' <summary>
    ''' Cell elevations indexed (row, column): rows step north from NorMin and columns step east
    ''' from EasMin.
    ''' </summary>
    Private GrdDat(,) As Double
    Private MinPnt, MaxPnt As Point3d

    ''' <summary>
    ''' Points gathered by the last object selection; each new selection replaces them, and Accept
    ''' reads them.
    ''' </summary>
    Private WrkPts As New List(Of Point3d)
    ''' <summary>
    ''' Key under which this form's registry settings and help topic are stored.
    ''' </summary>
    Private ObjKey As String = "SurGrdRec"

#Region " Form Events"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        If IsInvalid(TarFil.Text) Then
            MsgBox("Specify Target File!", MsgBoxStyle.Exclamation, Me.Text)
        ElseIf GenStrings.IsValid(CelWid.Text) AndAlso GenStrings.IsValid(CelHgt.Text) Then
            If WrkPts.Count > 0 Then
                'Populate Grid Header
                GrdHed.HdrStr = "" 'GridMapHeader
                GrdHed.HdrVer = 0 'GridMapVerson
                GrdHed.DesStr = GrdDes.Text 'GridMapString
                GrdHed.PrjCod = 0 'ProjectionCode
                GrdHed.DatTim = Now 'GridMapTimeDate
                GrdHed.EasMin = MinPnt.X 'EastingMinimum
                GrdHed.NorMin = MinPnt.Y 'NorthingMinimum
                GrdHed.EasMax = MaxPnt.X 'EastingMaximum
                GrdHed.NorMax = MaxPnt.Y 'NorthingMaximum
                GrdHed.ElvMin = MinPnt.Z 'ElevationMinimum
                GrdHed.ElvMax = MaxPnt.Z 'ElevationMaximum
                ' The row and column counts come from the text boxes the Validated handlers fill,
                ' not from the points themselves.
                GrdHed.NumRow = CInt(NumRow.Text) 'NumberNorthings
                GrdHed.NumCol = CInt(NumCol.Text) 'NumberEastings
                GrdHed.CelWid = CDbl(CelWid.Text) 'DeltaEasting
                GrdHed.CelHgt = CDbl(CelHgt.Text) 'DeltaNorthing
                GrdHed.Rotate = 0.0 'RotationAngle
                GrdHed.NulVal = -32767 'DummyValue

                'Loop Through Rows and Columns
                EchoString(ActEdt, "DS> Finding Grid Points ... ", False) : DoEvents()
                'Sort Points
                WrkPts.Sort(AddressOf Point3dByYX)
                ' Built after the sort so each index in Locs is the same index in WrkPts, which
                ' lets the FindIndex result pick the matching Z.
                Dim Locs As New List(Of Point2d)
                For Each Obj As Point3d In WrkPts
                    Locs.Add(New Point2d(Obj.X, Obj.Y))
                Next
                'Create GridData
                ReDim GrdDat(GrdHed.NumRow - 1, GrdHed.NumCol - 1)
                'Process Rows
                Dim Nth As Double = GrdHed.NorMin
                For Rdx As Long = 0 To GrdHed.NumRow - 1
                    'Process Columns
                    Dim Est As Double = GrdHed.EasMin - GrdHed.CelWid
                    For Cdx As Long = 0 To GrdHed.NumCol - 1
                        Est = Est + GrdHed.CelWid
                        'Default Value
                        GrdDat(Rdx, Cdx) = GrdHed.NulVal
                        'Set Grid from Point List
                        Dim Ndx As Integer = Locs.FindIndex(Function(P) Math.Abs(P.X - Est) < GrdHed.CelWid / 2 AndAlso Math.Abs(P.Y - Nth) < GrdHed.CelHgt / 2)
                        ' Each cell is filled from a point within half a cell of the cell position in X
                        ' and Y, so drift and a rounded cell size do not lose it. Any cell without such a
                        ' point keeps the null value.
                        If Ndx > -1 Then
                            ' When several points fall inside the half-cell window, FindIndex
                            ' returns the first one in sorted order.
                            GrdDat(Rdx, Cdx) = WrkPts(Ndx).Z
                        End If
                    Next
                    ' Advanced after the columns, so row 0 lies on NorMin and rows run south to
                    ' north.
                    Nth = Nth + GrdHed.CelHgt
                Next
                EchoString(ActEdt, "DS> Finding Grid Points ... Done.", True) : DoEvents()

                'Write Grid File
                EchoString(ActEdt, "DS> Writing Grid File ... ", False) : DoEvents()
                WriteGridFile(TarFil.Text, GrdOpt, GrdHed, GrdDat)
                EchoString(ActEdt, "DS> Writing Grid File ... Done.", True) : DoEvents()

                'Close Form
                Close()
            Else
                MsgBox("No Points Specified!", MsgBoxStyle.Exclamation, Me.Text)
            End If
        Else
            MsgBox("Specify Cell Width & Height!", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Close()
    End Sub

    Private Sub CelPik_Click(sender As Object, e As EventArgs) Handles CelPik.Click
        ' The form is hidden while the editor takes points and is shown again whether or not the
        ' picks succeed.
        FormHide(ActEdt, Me, False)
        Dim Opts As New PromptPointOptions(vbCrLf & "DS> Pick Begin Point:")
        Dim Resb As PromptPointResult = ActEdt.GetPoint(Opts)
        If Resb.Status = PromptStatus.OK Then
            ' The corner prompt is anchored at the first pick. Width and height are the X and Y
            ' differences, so picking down or left gives negative sizes, and the Validated
            ' handlers then clear the counts.
            Dim Opte As New PromptCornerOptions(vbCrLf & "DS> Pick Reference Point (Up/Right):", Resb.Value)
            Dim Rese As PromptPointResult = ActEdt.GetCorner(Opte)
            If Rese.Status = PromptStatus.OK Then
                CelWid.Text = Format(Rese.Value.X - Resb.Value.X, "F8")
                CelHgt.Text = Format(Rese.Value.Y - Resb.Value.Y, "F8")
                ' Called directly because setting Text in code does not raise Validated, so the
                ' row and column counts would otherwise go stale.
                CelWid_Validated(Nothing, Nothing)
                CelHgt_Validated(Nothing, Nothing)
            End If
        End If
        FormShow(ActEdt, Me, False)
    End Sub

    Private Sub CelHgt_Validated(sender As Object, e As EventArgs) Handles CelHgt.Validated
        If ToDouble(CelHgt.Text) > 0 Then
            ' For example, extents Y from 100 to 200 with a cell height of 10 give 100 / 10 + 1 =
            ' 11 rows, counting both edges. CInt rounds any fraction to the nearest whole number.
            NumRow.Text = CInt((MaxPnt.Y - MinPnt.Y) / ToDouble(CelHgt.Text) + 1)
        Else
            NumRow.Text = ""
        End If
    End Sub

    Private Sub CelWid_Validated(sender As Object, e As EventArgs) Handles CelWid.Validated
        If ToDouble(CelWid.Text) > 0 Then
            NumCol.Text = CInt((MaxPnt.X - MinPnt.X) / ToDouble(CelWid.Text) + 1)
        Else
            NumCol.Text = ""
        End If
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Saves the ignore-zero choice so MainForm_Load can restore it next time, defaulting to
        ' checked.
        RegPutValue("C3DTools", ObjKey, "IgnZer", IgnZer.Checked)
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        'Set Form Properties
        If DarkTheme(ActEdt) Then SetDark(Me, AppSupport.AppUseBlu) 'Dark
        If Not (Debugger.IsAttached) Then Text = "C3DTools " & Text

        'Set Form Values
        IgnZer.Checked = RegGetValue("C3DTools", ObjKey, "IgnZer", True)
        ' Stays disabled until a selection has supplied points and extents.
        Accept.Enabled = False
        'Give Initial Focus
        Cancel.Focus()
    End Sub

    Private Sub ObjSel_Click(sender As Object, e As EventArgs) Handles ObjSel.Click
        FormHide(ActEdt, Me, False)
        'Prompt User
        Dim Fltr As New List(Of TypedValue)
        ' Only 3D faces and points can be selected.
        Fltr.Add(New TypedValue(DxfCode.Start, "3DFACE,POINT"))
        Dim Opts As New SelectionFilter(Fltr.ToArray)
        Dim Rslt As PromptSelectionResult = ActEdt.GetSelection(Opts)
        If Rslt.Status = PromptStatus.OK Then
            ObjRes.Text = "(" & Rslt.Value.GetObjectIds.Length & ") Objects"
            Using TM As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim Pnts As New List(Of Point3d)
                For Each Id As ObjectId In Rslt.Value.GetObjectIds
                    Dim Ent As Entity = Id.GetObject(OpenMode.ForRead)
                    If Id.ObjectClass.DxfName = "3DFACE" Then
                        ' Only fills the cell size when both boxes are empty. The first 3D face
                        ' sets it from its extents; later faces and typed values are left alone.
                        If IsInvalid(CelWid.Text) AndAlso IsInvalid(CelHgt.Text) Then
                            CelHgt.Text = Ent.GeometricExtents.Height.ToString("F8")
                            CelWid.Text = Ent.GeometricExtents.Width.ToString("F8")
                        End If
                    End If
                    Pnts.AddRange(SupExtEntity.Points(Ent, -1))
                Next
                ' Duplicates are removed before extents are taken.
                SupExtPoint3d.PurgeDups(Pnts, False)
                ' When the box is checked, PurgeZero is applied as well.
                If IgnZer.Checked Then PurgeZero(Pnts)
                'Assign Points
                WrkPts.Clear()
                WrkPts.AddRange(Pnts.ToArray)
                'Set Extents
                With Pnts.Extents
                    ' These extents become the grid header bounds and the base of the row and
                    ' column counts.
                    MinPnt = .MinPoint : MaxPnt = .MaxPoint
                End With
                ' Recomputes the counts now that the extents have changed.
                CelWid_Validated(Nothing, Nothing)
                CelHgt_Validated(Nothing, Nothing)
                CelWid.Enabled = True
                CelHgt.Enabled = True
                CelPik.Enabled = True
                Accept.Enabled = True
                TM.Commit()
            End Using
        End If
        FormShow(ActEdt, Me, False)
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    Private Sub TarSel_Click(sender As Object, e As EventArgs) Handles TarSel.Click
        Dim flg As New SaveFileDialog
        flg.Filter = ExtFilters(GridSupport.GrdExportFilters())
        flg.Title = "Specify Target File"
        ' An existing file can be chosen without an overwrite confirmation.
        flg.OverwritePrompt = False
        flg.DefaultExt = "msg"
        If flg.ShowDialog = Windows.Forms.DialogResult.OK Then
            TarFil.Text = flg.FileName
            ' The option is taken from the filter the user selected, not from the file name's
            ' extension.
            GrdOpt = GridSupport.GrdOutputOption(FilterString(flg))
        End If
    End Sub

#End Region

End Class
