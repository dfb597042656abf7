Imports DotNetSupp
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

''' <summary>
''' Draws the grid of the alternate system (AppAltSys) over a window of the drawing: grid lines
''' (or tic marks) at the interval, labelled on the chosen sides (AltSetClass settings).
''' </summary>
Public Class PrjAltGrid

    ''' <summary>
    ''' Key handed to ShowHelp to open this command's help topic.
    ''' </summary>
    Private ObjKey As String = "PrjAltGrd"
    ''' <summary>
    ''' Settings instance shown in the SetGrd property grid on load, so edits there change this same
    ''' object; DrawGrid, AddGrid and AddLabel then read it.
    ''' </summary>
    Private GrdSet As New AltSetClass

    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click

        ' An interval of zero or less stops here and leaves the form open, because a step that
        ' does not grow would keep the loops in DrawGrid from advancing.
        Dim GrdStp As Double = GenStrings.ToDouble(GrdInt.Text)
        If GrdStp <= 0 Then Exit Sub
        ' The form is hidden so the corners can be picked in the drawing, and it is closed
        ' afterwards whether or not both picks succeed.
        Me.Hide()
        Dim CorOne As PromptPointResult = ActEdt.GetPoint(vbLf & "First corner: ")
        If CorOne.Status = PromptStatus.OK Then
            Dim CorTwo As PromptPointResult = ActEdt.GetCorner(vbLf & "Other corner: ", CorOne.Value)
            If CorTwo.Status = PromptStatus.OK Then
                ' The window goes in as drawing coordinates, and DrawGrid re-expresses it in the
                ' alternate system; the returned count is echoed to the command line.
                Dim LinCnt As Integer = DrawGrid(New Extents3d(CorOne.Value, CorTwo.Value), GrdStp)
                EchoString(ActEdt, "DS> Grid Lines: " & LinCnt.ToString, True)
            End If
        End If
        Me.Close()

    End Sub

    ''' <summary>
    ''' Returns the number of grid lines drawn (tics count by line too).
    ''' </summary>
    Public Function DrawGrid(DwgExt As Extents3d, GrdStp As Double) As Integer
        DrawGrid = 0
        Dim DwgSys As String = Project.DwgCodeGet, AltSys As String = AppAltSys
        ' The grid is laid out on the axes of the alternate system, so its lines can come out
        ' skewed or curved once moved back into the drawing.
        Dim AltExt As Extents3d = Project.TransformExtents(DwgSys, AltSys, DwgExt)
        ' Each axis starts at the smallest multiple of the step at or above the window minimum;
        ' for example, min X 1234.5 with step 1000 gives Ceiling(1.2345) = 2, so the first value
        ' is 2000.
        Dim MinX As Double = Math.Ceiling(AltExt.MinPoint.X / GrdStp) * GrdStp, MinY As Double = Math.Ceiling(AltExt.MinPoint.Y / GrdStp) * GrdStp
        ' One document lock and one transaction cover all lines, labels and tics, so they are
        ' committed together or, if an exception leaves the block before Commit, not at all.
        Using DocLck = ActDoc.LockDocument
            Using AcTrans As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim ModRec As BlockTableRecord = SupExtDatabase.ModelSpace(ActDbs, OpenMode.ForWrite)
                ' The layer is created only when a name is set; with no name the entities keep
                ' their database default layer.
                If GenStrings.IsValid(GrdSet.LayNam) Then SupExtDatabase.LayerAdd(ActDbs, GrdSet.LayNam)
                ' vertical lines (constant X of the alternate system), then horizontal ones
                For Each IsVer In {True, False}
                    ' GrdVal walks the constant coordinate of each line: X for vertical lines, Y
                    ' for horizontal ones.
                    Dim GrdVal As Double = IIf(IsVer, MinX, MinY)
                    Dim GrdEnd As Double = IIf(IsVer, AltExt.MaxPoint.X, AltExt.MaxPoint.Y)
                    ' The small tolerance keeps a value that lands on the window maximum despite
                    ' drift from repeated addition; for example, min 0, max 3000 and step 1000
                    ' give 0, 1000, 2000 and 3000, which is four lines.
                    Do While GrdVal <= GrdEnd + 0.000000001
                        Dim AltPts As New List(Of Point3d)
                        ' Each line is sampled at 11 points (ten equal pieces) across the window
                        ' in alternate coordinates, so the transformed polyline follows any
                        ' curvature the line has in the drawing system.
                        For SegIdx = 0 To 10
                            Dim Frac As Double = SegIdx / 10.0
                            If IsVer Then
                                AltPts.Add(New Point3d(GrdVal, AltExt.MinPoint.Y + Frac * (AltExt.MaxPoint.Y - AltExt.MinPoint.Y), 0))
                            Else
                                AltPts.Add(New Point3d(AltExt.MinPoint.X + Frac * (AltExt.MaxPoint.X - AltExt.MinPoint.X), GrdVal, 0))
                            End If
                        Next
                        ' DwgPts.First is the end at the window minimum and DwgPts.Last the end at
                        ' the maximum; the label code below relies on that order.
                        Dim DwgPts As List(Of Point3d) = Project.TransformPoints(AltSys, DwgSys, AltPts)
                        ' In tic mode no polyline is drawn, but the line is still labelled and
                        ' counted.
                        If Not GrdSet.DrwTic Then
                            Dim AcPoly As New Polyline
                            For Each DwgPnt In DwgPts
                                AcPoly.AddVertexAt(AcPoly.NumberOfVertices, New Point2d(DwgPnt.X, DwgPnt.Y), 0, 0, 0)
                            Next
                            AddGrid(AcTrans, ModRec, AcPoly)
                        End If
                        ' labels at the two ends of the line
                        Dim LblStr As String = GrdVal.ToString("F" & AppAltDec.ToString)
                        ' Values of vertical lines sit at the bottom (min Y end) and top (max Y
                        ' end); CrdRot turns them a quarter turn (π/2 radians).
                        If IsVer And GrdSet.CrdBot Then AddLabel(AcTrans, ModRec, DwgPts.First, LblStr, IIf(GrdSet.CrdRot, Math.PI / 2, 0.0))
                        If IsVer And GrdSet.CrdTop Then AddLabel(AcTrans, ModRec, DwgPts.Last, LblStr, IIf(GrdSet.CrdRot, Math.PI / 2, 0.0))
                        ' Values of horizontal lines sit at the left (min X end) and right (max X
                        ' end) and are never rotated.
                        If Not IsVer And GrdSet.CrdLft Then AddLabel(AcTrans, ModRec, DwgPts.First, LblStr, 0.0)
                        If Not IsVer And GrdSet.CrdRgt Then AddLabel(AcTrans, ModRec, DwgPts.Last, LblStr, 0.0)
                        ' The count is of grid values on both axes, not of entities; labels and
                        ' tic lines add nothing to it.
                        DrawGrid += 1
                        GrdVal += GrdStp
                    Loop
                Next
                ' tic marks at the crossings
                If GrdSet.DrwTic Then
                    ' Tics use the same start values and tolerance as the lines, so one tic falls
                    ' on each crossing; each tic is two Lines reaching TicSiz either side of the
                    ' point, 2 × TicSiz long in all.
                    Dim TicX As Double = MinX
                    Do While TicX <= AltExt.MaxPoint.X + 0.000000001
                        Dim TicY As Double = MinY
                        Do While TicY <= AltExt.MaxPoint.Y + 0.000000001
                            Dim TicPnt As Point3d = Project.TransformPoint(AltSys, DwgSys, New Point3d(TicX, TicY, 0))
                            ' The tic arms follow the drawing X and Y axes, not the direction of
                            ' the alternate grid at that point.
                            For Each TicDir In {New Vector3d(GrdSet.TicSiz, 0, 0), New Vector3d(0, GrdSet.TicSiz, 0)}
                                AddGrid(AcTrans, ModRec, New Line(TicPnt - TicDir, TicPnt + TicDir))
                            Next
                            TicY += GrdStp
                        Loop
                        TicX += GrdStp
                    Loop
                End If
                ' Until this Commit nothing is kept; disposing the transaction without it drops
                ' every entity added above.
                AcTrans.Commit()
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Database defaults are applied first so that the layer and colour set next override them; the
    ''' colour is always set, the layer only when named.
    ''' </summary>
    Private Sub AddGrid(AcTrans As Transaction, ModRec As BlockTableRecord, AcEnt As Entity)
        AcEnt.SetDatabaseDefaults()
        If GenStrings.IsValid(GrdSet.LayNam) Then AcEnt.Layer = GrdSet.LayNam
        AcEnt.ColorIndex = GrdSet.DrwCol
        ModRec.AppendEntity(AcEnt) : AcTrans.AddNewlyCreatedDBObject(AcEnt, True)
    End Sub
    ''' <summary>
    ''' Labels take their height and layer from the settings but keep the default colour, unlike
    ''' entities passed to AddGrid.
    ''' </summary>
    Private Sub AddLabel(AcTrans As Transaction, ModRec As BlockTableRecord, InsPnt As Point3d, TxtStr As String, RotAng As Double)
        Dim AcTxt As New DBText
        AcTxt.SetDatabaseDefaults()
        AcTxt.Position = InsPnt : AcTxt.TextString = TxtStr : AcTxt.Height = GrdSet.TxtSiz : AcTxt.Rotation = RotAng
        If GenStrings.IsValid(GrdSet.LayNam) Then AcTxt.Layer = GrdSet.LayNam
        ModRec.AppendEntity(AcTxt) : AcTrans.AddNewlyCreatedDBObject(AcTxt, True)
    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text & " (" & AppAltSys & ")"
        ' These defaults are reapplied each time the form loads: labels on the left and bottom,
        ' tic and text size 1 and layer "ALT-GRID".
        GrdSet.CrdLft = True : GrdSet.CrdBot = True : GrdSet.DrwCol = 256
        GrdSet.TicSiz = 1.0 : GrdSet.TxtSiz = 1.0 : GrdSet.LayNam = "ALT-GRID"
        SetGrd.SelectedObject = GrdSet
        ' The default interval depends on IsProjected: "1000" for a projected alternate system,
        ' "0.01" otherwise.
        GrdInt.Text = IIf(Project.IsProjected(AppAltSys), "1000", "0.01")

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        ShowHelp(ActEdt, ObjKey)

    End Sub

End Class
