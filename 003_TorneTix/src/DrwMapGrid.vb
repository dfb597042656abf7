Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp.GenForms
Imports DotNetSupp.GenRegistry

''' <summary>
''' Map grid (command DrwMapGrd): a coordinate grid inside a picked window, as full grid lines or as
''' crosses at the grid intersections, with a frame and optional coordinate labels, on one layer.
''' </summary>
Public Class DrwMapGrid
    ''' <summary>
    ''' Stays True until MainForm_Load has finished restoring the saved settings.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Used as the registry subkey for the saved settings and as the help topic key.
    ''' </summary>
    Private ObjKey As String = "DrwMapGrd"
    ''' <summary>
    ''' WinMin and WinMax hold the picked window normalised, so WinMin is always the lower-left
    ''' corner and WinMax the upper-right.
    ''' </summary>
    Private WinMin As Point3d
    Private WinMax As Point3d
    ''' <summary>
    ''' Accept_Click refuses to draw until a window with positive width and height has been picked.
    ''' </summary>
    Private HasWin As Boolean = False

    ''' <summary>
    ''' The grid values from the first multiple of the interval at or above BegVal to EndVal. With
    ''' interval 100, 1050 to 1320 gives 1100, 1200 and 1300.
    ''' </summary>
    Public Shared Function GridValues(ByVal BegVal As Double, ByVal EndVal As Double, ByVal IntVal As Double) As List(Of Double)
        Dim RtnLst As New List(Of Double)
        ' A zero or negative interval returns an empty list, which also keeps the loop below from
        ' running forever.
        If IntVal <= 0 Then Return RtnLst
        ' The tiny subtraction keeps a start value that is already a multiple from rounding up to
        ' the next one: 1100 / 100 that comes out slightly above 11 still gives 1100.
        Dim CurVal As Double = Math.Ceiling(BegVal / IntVal - 0.000000001) * IntVal
        ' The tolerance keeps an end value that is itself a multiple in the list despite rounding
        ' from the repeated additions.
        While CurVal <= EndVal + 0.000000001
            RtnLst.Add(CurVal)
            CurVal += IntVal
        End While
        Return RtnLst
    End Function

    Private Sub Accept_Click(ByVal sender As Object,
                             ByVal e As System.EventArgs) Handles Accept.Click
        If Not HasWin Then
            MsgBox("Select the Grid Window First", vbExclamation + vbOKOnly, Me.Text)
            Exit Sub
        End If
        ' The numeric boxes hold Decimal values, so they are converted once here. TicHlf is the
        ' length of each cross arm on either side of the intersection.
        Dim IntVal As Double = CDbl(GrdInt.Value)
        Dim TicHlf As Double = CDbl(TicSiz.Value) / 2
        Dim HgtVal As Double = CDbl(TxtHgt.Value)
        ' A window narrower than the interval may contain no multiple, and then only the frame and
        ' no grid or labels are drawn.
        Dim XvaLst As List(Of Double) = GridValues(WinMin.X, WinMax.X, IntVal)
        Dim YvaLst As List(Of Double) = GridValues(WinMin.Y, WinMax.Y, IntVal)
        Dim NewLst As New List(Of Entity)

        ' The frame round the window.
        Dim FrmPln As New Polyline
        FrmPln.AddVertexAt(0, New Point2d(WinMin.X, WinMin.Y), 0, 0, 0)
        FrmPln.AddVertexAt(1, New Point2d(WinMax.X, WinMin.Y), 0, 0, 0)
        FrmPln.AddVertexAt(2, New Point2d(WinMax.X, WinMax.Y), 0, 0, 0)
        FrmPln.AddVertexAt(3, New Point2d(WinMin.X, WinMax.Y), 0, 0, 0)
        FrmPln.Closed = True
        NewLst.Add(FrmPln)

        ' Any type other than "Crosses" draws full grid lines.
        If GrdTyp.Text = "Crosses" Then
            For Each XvaVal As Double In XvaLst
                For Each YvaVal As Double In YvaLst
                    ' The arms are clipped to the window: with tick size 10, a cross 3 units
                    ' inside the left edge has its horizontal arm start at the edge instead of 2
                    ' units outside it.
                    NewLst.Add(New Line(New Point3d(Math.Max(WinMin.X, XvaVal - TicHlf), YvaVal, 0), New Point3d(Math.Min(WinMax.X, XvaVal + TicHlf), YvaVal, 0)))
                    NewLst.Add(New Line(New Point3d(XvaVal, Math.Max(WinMin.Y, YvaVal - TicHlf), 0), New Point3d(XvaVal, Math.Min(WinMax.Y, YvaVal + TicHlf), 0)))
                Next
            Next
        Else
            For Each XvaVal As Double In XvaLst
                NewLst.Add(New Line(New Point3d(XvaVal, WinMin.Y, 0), New Point3d(XvaVal, WinMax.Y, 0)))
            Next
            For Each YvaVal As Double In YvaLst
                NewLst.Add(New Line(New Point3d(WinMin.X, YvaVal, 0), New Point3d(WinMax.X, YvaVal, 0)))
            Next
        End If

        ' Eastings along the bottom edge, northings (turned upright) along the left edge, just
        ' inside the frame.
        If LabGrd.Checked AndAlso HgtVal > 0 Then
            For Each XvaVal As Double In XvaLst
                ' Rotated a quarter turn so the label reads up along its grid line. With height
                ' 2.5 it sits 0.625 left of the line and 1.25 above the bottom edge.
                Dim LabTxt As New DBText With {.TextString = XvaVal.ToString("0.###"), .Height = HgtVal,
                                               .Position = New Point3d(XvaVal - HgtVal * 0.25, WinMin.Y + HgtVal * 0.5, 0), .Rotation = Math.PI / 2}
                NewLst.Add(LabTxt)
            Next
            For Each YvaVal As Double In YvaLst
                ' Unrotated, half a text height right of the left edge and a quarter height above
                ' its grid line.
                Dim LabTxt As New DBText With {.TextString = YvaVal.ToString("0.###"), .Height = HgtVal,
                                               .Position = New Point3d(WinMin.X + HgtVal * 0.5, YvaVal + HgtVal * 0.25, 0)}
                NewLst.Add(LabTxt)
            Next
        End If

        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            ' A blank layer name falls back to layer "0". The returned id is applied to every new
            ' entity.
            Dim LayOid As ObjectId = LayerAdd(ActDbs, IIf(LayNam.Text.Trim = "", "0", LayNam.Text.Trim), -1)
            Dim SpcRec As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            For Each NewEnt As Entity In NewLst
                ' Defaults are set before LayerId, so they cannot replace the chosen layer.
                NewEnt.SetDatabaseDefaults()
                NewEnt.LayerId = LayOid
                SpcRec.AppendEntity(NewEnt)
                Trans.AddNewlyCreatedDBObject(NewEnt, True)
            Next
            Trans.Commit()
        End Using
        EchoString(ActEdt, "DS> Grid: (" & XvaLst.Count & ") Eastings, (" & YvaLst.Count & ") Northings", True)
        ActEdt.UpdateScreen()
        ' Closing here also runs MainForm_FormClosing, so the settings used for this grid are
        ' saved.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As Object,
                             ByVal e As System.EventArgs) Handles Cancel.Click
        ' Cancel closes without drawing, but the current settings are still saved on closing.
        Me.Close()
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object,
                                     ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Saved on every close, whether accepted or cancelled, and restored by MainForm_Load.
        RegPutValue("C3DTools", ObjKey, NameOf(GrdInt), GrdInt.Value.ToString)
        RegPutValue("C3DTools", ObjKey, NameOf(GrdTyp), GrdTyp.Text)
        RegPutValue("C3DTools", ObjKey, NameOf(TicSiz), TicSiz.Value.ToString)
        RegPutValue("C3DTools", ObjKey, NameOf(TxtHgt), TxtHgt.Value.ToString)
        RegPutValue("C3DTools", ObjKey, NameOf(LabGrd), LabGrd.Checked.ToString)
        RegPutValue("C3DTools", ObjKey, NameOf(LayNam), LayNam.Text)
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object,
                              ByVal e As System.EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        ' The product prefix is added to the title only when no debugger is attached.
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text

        ' With nothing saved, the defaults are interval 100, tick size 10 and text height 2.5.
        GrdInt.Value = CDec(RegGetValue("C3DTools", ObjKey, NameOf(GrdInt), 100.0))
        TicSiz.Value = CDec(RegGetValue("C3DTools", ObjKey, NameOf(TicSiz), 10.0))
        TxtHgt.Value = CDec(RegGetValue("C3DTools", ObjKey, NameOf(TxtHgt), 2.5))
        LabGrd.Checked = CBool(RegGetValue("C3DTools", ObjKey, NameOf(LabGrd), "True"))
        GrdTyp.Text = RegGetValue("C3DTools", ObjKey, NameOf(GrdTyp), "Lines")
        ' If the restored text selects no list item, the first item is chosen.
        If GrdTyp.SelectedIndex < 0 Then GrdTyp.SelectedIndex = 0
        Using acTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            LayNam.Items.AddRange(LayerList(ActDbs, False).ToArray)
            acTrans.Commit()
        End Using
        ' The layer name is restored after the list is filled, with MAPGRID as the default.
        LayNam.Text = RegGetValue("C3DTools", ObjKey, NameOf(LayNam), "MAPGRID")
        Me.IsInit = False
    End Sub

    Private Sub SelWin_Click(ByVal sender As Object,
                             ByVal e As System.EventArgs) Handles SelWin.Click
        ' The form is hidden while the corners are picked in the drawing and is shown again on
        ' every path, even after a cancel.
        FormHide(ActEdt, Me, False)
        Dim PntRes As PromptPointResult = ActEdt.GetPoint(New PromptPointOptions(vbCrLf & "DS> First Corner: "))
        If PntRes.Status = PromptStatus.OK Then
            Dim CorRes As PromptPointResult = ActEdt.GetCorner(vbCrLf & "DS> Other Corner: ", PntRes.Value)
            If CorRes.Status = PromptStatus.OK Then
                ' Min and max of both picks let the corners be picked in any diagonal order. Z is
                ' dropped to 0.
                WinMin = New Point3d(Math.Min(PntRes.Value.X, CorRes.Value.X), Math.Min(PntRes.Value.Y, CorRes.Value.Y), 0)
                WinMax = New Point3d(Math.Max(PntRes.Value.X, CorRes.Value.X), Math.Max(PntRes.Value.Y, CorRes.Value.Y), 0)
                ' A cancelled corner leaves the earlier window in place. A zero-width or
                ' zero-height window clears HasWin, and the label keeps its old text.
                HasWin = WinMax.X > WinMin.X AndAlso WinMax.Y > WinMin.Y
                If HasWin Then SelLab.Text = String.Format("{0:0.###},{1:0.###} - {2:0.###},{3:0.###}", WinMin.X, WinMin.Y, WinMax.X, WinMax.Y)
            End If
        End If
        FormShow(ActEdt, Me, False)
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object,
                             ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
End Class
