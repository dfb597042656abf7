' Lays out a rectangular grid of survey points from corner coordinates, row and column intervals
' and either a fixed elevation or a surface name, then posts them to a chosen point group. On
' load, the form fills its elevation and group lists and takes default intervals from the
' drawing's snap spacing. The pick button hides the form, forces snap to the grid intervals and
' takes two corners from the user. Accept then builds every grid node, row by row, and adds the
' whole list inside one transaction.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports DotNetSupp

Public Class PntAddGrid

    ''' <summary>
    ''' Key passed to ShowHelp when the help button is pressed.
    ''' </summary>
    Dim ObjKey As String = "PntAddGrd"

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

        'screen form

        Dim FrmOK As Boolean = True
        If LowNor.Text = "" Then FrmOK = False
        If LowEas.Text = "" Then FrmOK = False
        If HghNor.Text = "" Then FrmOK = False
        If HghEas.Text = "" Then FrmOK = False
        If IntVer.Text = "" Then FrmOK = False
        If IntHor.Text = "" Then FrmOK = False
        If GenStrings.ToDouble(IntVer.Text) = 0 Then FrmOK = False
        If GenStrings.ToDouble(IntHor.Text) = 0 Then FrmOK = False

        ' PntElvNum True means the elevation text is used as a surface name, sampled per point; a
        ' number up to 32767 is a fixed elevation, while non-numeric text or a number above 32767
        ' goes the surface route.
        Dim PntElvNum As Boolean = False
        If IsNumeric(PntElv.Text) Then
            If GenStrings.ToDouble(PntElv.Text) > 32767 Then PntElvNum = True
        Else
            PntElvNum = True
        End If

        If FrmOK Then

            Using TR As Transaction = ActDbs.TransactionManager.StartTransaction

                ' form collection

                Dim Pnts As New List(Of SurveyPoint)

                ' grab values

                Dim LowN As Double = GenStrings.ToDouble(LowNor.Text)
                Dim HghN As Double = GenStrings.ToDouble(HghNor.Text)
                Dim VerI As Double = GenStrings.ToDouble(IntVer.Text)

                ' Northing rows are the outer loop and easting columns the inner. For example, Low
                ' 0, High 10, interval 5 in both directions gives rows at 0, 5 and 10, each with
                ' three columns, so nine points. With Low above High and a positive step, no rows
                ' are made.
                For N As Double = LowN To HghN Step VerI

                    Dim LowE As Double = GenStrings.ToDouble(LowEas.Text)
                    Dim HghE As Double = GenStrings.ToDouble(HghEas.Text)
                    Dim HrzI As Double = GenStrings.ToDouble(IntHor.Text)

                    For Eas As Double = LowE To HghE Step HrzI

                        Dim PntObj As New SurveyPoint
                        PntObj.Point = "<Auto>"
                        PntObj.Northing = N
                        PntObj.Easting = Eas

                        If Not PntElvNum Then

                            PntObj.Elevation = GenStrings.ToDouble(PntElv.Text)

                        Else

                            PntObj.Elevation = Surfaces.ElevAtPoint(PntObj.Location,
                                                                    PntElv.Text)

                        End If

                        PntObj.RawDescription = PntDes.Text

                        Pnts.Add(PntObj)

                    Next

                Next

                ' An empty list, from no qualifying rows or columns, only echoes a message; the
                ' transaction still commits and the form closes.
                If Pnts.Count > 0 Then

                    EchoString(ActEdt, "DS> Posting Points to Drawing ... ", False)
                    GenSystem.DoEvents()

                    ' add points

                    Points.Add(Pnts, False, PntGrp.Text)

                    EchoString(ActEdt, "DS> Posting Points to Drawing ... Done.", True)
                    GenSystem.DoEvents()

                Else

                    EchoString(ActEdt, "DS> No Qualifying Points Found !!!", True)
                    GenSystem.DoEvents()

                End If

                TR.Commit()

                Me.Close()

            End Using

            Me.Close()

        Else

            MsgBox("One or more fields are blank or zero", MsgBoxStyle.Exclamation, Me.Text)

        End If

    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Switches the form to dark styling when the editor reports a dark theme.
        If DarkTheme(ActEdt) Then GenForms.SetDark(Me, AppUseBlu)

        If Debugger.IsAttached = False Then Me.Text = "C3DTools " & Me.Text

        Using TR As Transaction = ActDbs.TransactionManager.StartTransaction

            'populate combos

            PntElv.Items.AddRange(KeyArray(Surfaces.GetNameDict))
            ' The list holds surface names, but the default text is numeric, so a fresh form uses
            ' fixed elevation 0.
            PntElv.Text = "0.00"

            Dim grpArray As List(Of String) = Points.GroupNames

            If grpArray.Count > 0 Then

                PntGrp.Items.AddRange(grpArray.ToArray)
                PntGrp.Text = PntGrp.Items(0)

            End If

            'populate dimensions

            Dim SnapInt As Point2d = Core.Application.GetSystemVariable("SNAPUNIT")

            ' SNAPUNIT X feeds the easting (horizontal) interval and Y the northing (vertical)
            ' interval, matching how PntPik_Click writes them back.
            IntHor.Text = Format(SnapInt.X, "0.00")
            IntVer.Text = Format(SnapInt.Y, "0.00")

            TR.Commit()

        End Using

    End Sub

    Private Sub PntPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PntPik.Click

        SupExtEditor.FormHide(ActEdt, Me, False)

        ' The user's snap settings are saved so the Finally block can restore them whatever
        ' happens during picking.
        Dim SnapOld As Int16 = Core.Application.GetSystemVariable("SNAPMODE")
        Dim IntOld As Point2d = Core.Application.GetSystemVariable("SNAPUNIT")

        Try

        ' Snap is forced on with the form's intervals so picked corners land on multiples of the
        ' grid spacing.
        Core.Application.SetSystemVariable("SNAPMODE", CShort(1))
        Core.Application.SetSystemVariable("SNAPUNIT",
                                      New Point2d(GenStrings.ToDouble(IntHor.Text),
                                                  GenStrings.ToDouble(IntVer.Text)))

        If SnapOld = 0 Then EchoString(ActEdt, "DS> SnapMode Temporarily Turned On ...", True)

        Dim promptPP As New PromptPointOptions(vbCrLf & "DS> First Corner:")
        Dim PntRes As PromptPointResult = ActEdt.GetPoint(promptPP)

        If PntRes.Status = PromptStatus.OK Then

            Dim promptPC As New PromptCornerOptions(vbCrLf & "DS> Other Corner:", PntRes.Value)
            Dim ChnRes As PromptPointResult = ActEdt.GetCorner(promptPC)

            If ChnRes.Status = PromptStatus.OK Then

                ' Seeding the extents with the first point and adding the second sorts the
                ' corners. For example, picks (10,20) then (0,5) give Low N 5, Low E 0, High N 20
                ' and High E 10, whatever the pick order.
                Dim ExtSel As New Extents3d(PntRes.Value, PntRes.Value)
                ExtSel.AddPoint(ChnRes.Value)

                LowNor.Text = Format(ExtSel.MinPoint.Y, "0.00")
                LowEas.Text = Format(ExtSel.MinPoint.X, "0.00")
                HghNor.Text = Format(ExtSel.MaxPoint.Y, "0.00")
                HghEas.Text = Format(ExtSel.MaxPoint.X, "0.00")

            End If

        End If

        Finally

        ' Runs on cancel, failed prompts or exceptions, restoring the snap settings and reshowing
        ' the hidden form.
        Core.Application.SetSystemVariable("SNAPUNIT", IntOld)
        Core.Application.SetSystemVariable("SNAPMODE", SnapOld)

        SupExtEditor.FormShow(ActEdt, Me, False)

        End Try

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        ShowHelp(ActEdt, ObjKey)

    End Sub

End Class
