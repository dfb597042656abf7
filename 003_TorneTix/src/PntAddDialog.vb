' A dialog for adding survey points one at a time to the active drawing. Loading restores five
' retain checkboxes from the registry and, inside one transaction, fills the point groups, the
' next point number and the surface names; closing writes the checkboxes back. Northing and
' easting are typed or picked, and elevation is either a number or a surface name. Process builds
' a SurveyPoint, adds it, then advances the number and clears every field whose retain box is
' unchecked. Ctrl+Enter in any entry box runs Process, and Escape closes the form.
Option Strict On
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports DotNetSupp

Public Class PntAddDialog

    ''' <summary>
    ''' Set True only between a successful add and the field reset; Process_Click returns at once
    ''' while it is True.
    ''' </summary>
    Dim AddAct As Boolean = False
    ''' <summary>
    ''' Serves both as the registry subkey for the retain settings and as the help topic key.
    ''' </summary>
    Dim ObjKey As String = "PntAddSng"

    Private Sub NxtNum_Click(sender As Object, e As EventArgs) Handles NxtNum.Click
        ' The next number is read inside its own transaction, the same pattern Load and Process
        ' use when reading points.
        Using TRef = ActDbs.TransactionManager.StartTransaction()
            PntNum.Text = Points.GetNext.ToString
            PntNum.SelectionStart = 0
            ' Selecting the whole number lets the user type straight over it.
            PntNum.SelectionLength = Len(PntNum.Text)
            PntNum.Focus()
            TRef.Commit()
        End Using
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        RegPutValue("C3DTools", ObjKey, "RetGrp", RetGrp.Checked)
        RegPutValue("C3DTools", ObjKey, "RetNor", RetNor.Checked)
        RegPutValue("C3DTools", ObjKey, "RetEas", RetEas.Checked)
        RegPutValue("C3DTools", ObjKey, "RetElv", RetElv.Checked)
        RegPutValue("C3DTools", ObjKey, "RetDes", RetDes.Checked)
    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text

        ' Missing registry values default to False, so on first use every field is cleared after
        ' each add.
        RetGrp.Checked = CBool(RegGetValue("C3DTools", ObjKey, "RetGrp", False))
        RetNor.Checked = CBool(RegGetValue("C3DTools", ObjKey, "RetNor", False))
        RetEas.Checked = CBool(RegGetValue("C3DTools", ObjKey, "RetEas", False))
        RetElv.Checked = CBool(RegGetValue("C3DTools", ObjKey, "RetElv", False))
        RetDes.Checked = CBool(RegGetValue("C3DTools", ObjKey, "RetDes", False))

        Using TR = ActDbs.TransactionManager.StartTransaction()

            ' populate the point groups
            Dim GrpNam = Points.GroupNames
            ' With no groups the list stays empty and PntGrp.Text stays blank, and that blank text
            ' is what Process passes to Points.Add as the group name.
            If GrpNam.Count > 0 Then
                PntGrp.Items.AddRange(GrpNam.ToArray)
                PntGrp.Text = CStr(PntGrp.Items(0))
            End If

            ' get the next point
            PntNum.Text = Points.GetNext.ToString

            ' populate the surfaces
            PntElv.Items.AddRange(KeyArray(Surfaces.GetNameDict))

            ' commit
            TR.Commit()

        End Using

        ' KeyPreview lets MainForm_KeyDown see Escape before the focused control does.
        Me.KeyPreview = True
        DoEvents()

    End Sub

    Private Sub PntPik_Click(sender As Object, e As EventArgs) Handles PntPik.Click
        ' The form hides so the user can pick in the drawing, and FormShow runs whatever the
        ' prompt status.
        FormHide(ActEdt, Me, False)
        Dim PntOptions As New PromptPointOptions(vbCrLf & "DS> Point Location: ")
        Dim PntResult As PromptPointResult = ActEdt.GetPoint(PntOptions)
        If PntResult.Status = PromptStatus.OK Then
            ' Y goes to northing and X to easting, each to eight decimals.
            PntNor.Text = Format(PntResult.Value.Y, "0.00000000")
            PntEas.Text = Format(PntResult.Value.X, "0.00000000")
            ' Z is written only when elevation is not retained and the box is blank or numeric, so
            ' a surface name typed there survives the pick.
            If Not RetElv.Checked Then If PntElv.Text = "" Or IsNumeric(PntElv.Text) Then PntElv.Text = Format(PntResult.Value.Z, "0.00000000")
            PntElv.Focus()
        End If
        FormShow(ActEdt, Me, False)
    End Sub

    Private Sub Process_Click(sender As Object, e As EventArgs) Handles Process.Click

        ' protect event from being called twice
        If AddAct = True Then Exit Sub

        Using TR = ActDbs.TransactionManager.StartTransaction
            Dim Point As New SurveyPoint
            ' Both coordinates must be non-empty and numeric; otherwise nothing is added and the
            ' same error box is shown.
            If PntNor.Text.Length > 0 AndAlso PntEas.Text.Length > 0 AndAlso IsNumeric(PntNor.Text) AndAlso IsNumeric(PntEas.Text) Then
                Point.Point = PntNum.Text
                Point.Northing = CDbl(PntNor.Text)
                Point.Easting = CDbl(PntEas.Text)
                ' elevation
                If PntElv.Text = "" Then
                    ' no elevation
                    Point.Elevation = 0
                Else
                    If IsNumeric(PntElv.Text) Then
                        ' keyed in value
                        Point.Elevation = CDbl(PntElv.Text)
                    Else
                        ' attempt to use a surface
                        Dim Elev As Double = Surfaces.ElevAtPoint(Point.Location, PntElv.Text)
                        ' A surface elevation above -32000 counts as inside the surface. A lower
                        ' result such as -99999 leaves the point's elevation untouched.
                        If Elev > -32000 Then
                            ' inside the surface
                            Point.Location.SetElevAbsolute(Elev)
                        End If

                    End If
                End If

                Point.RawDescription = PntDes.Text
                Point.FullDescription = PntDes.Text
                Dim TmpLst As New List(Of SurveyPoint)({Point})
                ' Success means the returned list holds as many entries as were submitted, here
                ' exactly one.
                If Points.Add(TmpLst, True, PntGrp.Text).Count = TmpLst.Count Then
                    ' success
                    AddAct = True

                    If IsNumeric(PntNum.Text) Then
                        ' A numeric number advances by one, e.g. "105" becomes "106". A
                        ' non-numeric one such as "A12" is cleared instead.
                        PntNum.Text = Format(CLng(PntNum.Text) + 1, "")
                    Else
                        PntNum.Text = ""
                    End If

                    If Not RetGrp.Checked Then PntGrp.Text = ""
                    If Not RetNor.Checked Then PntNor.Text = ""
                    If Not RetEas.Checked Then PntEas.Text = ""
                    If Not RetElv.Checked Then PntElv.Text = ""
                    If Not RetDes.Checked Then PntDes.Text = ""

                    PntNum.Focus()
                    AddAct = False
                Else
                    ' problem
                    MsgBox("Error Creating Point", MsgBoxStyle.Exclamation, Me.Text)
                End If
            Else
                MsgBox("Error Creating Point", MsgBoxStyle.Exclamation, Me.Text)
            End If
            ' Commit runs on every path, including after a failed add or invalid input.
            TR.Commit()
        End Using

        ActEdt.UpdateScreen()
        DoEvents()

    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(ActEdt, ObjKey)
    End Sub

    ' look for ctrl+enter and launch the process button
    Private Sub TilesKeyDown(sender As Object, e As KeyEventArgs) Handles PntNum.KeyDown, PntDes.KeyDown, PntElv.KeyDown,
        PntEas.KeyDown, PntNor.KeyDown
        ' Ctrl+Enter in any entry box acts as a click on Process, so it gets the same AddAct
        ' guard.
        If e.Control And e.KeyCode = Keys.Return Then Process.PerformClick()
    End Sub

End Class
