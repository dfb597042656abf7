' Builds a ring of survey points around a picked hub point, all at one horizontal distance,
' stepping the azimuth from a begin value to an end value by a fixed increment. Each point's
' elevation is either fixed (a number or a surface sampled at the point) or rises linearly from a
' begin value to an end value across the ring. The pick buttons hide the form, prompt in the
' editor relative to the hub, and write the result back into the text fields. Accept_Click reads
' those fields, builds the points and posts them to the chosen point group inside a transaction.
' Every pick handler except the hub pick, and Accept, refuse to run until a hub has been picked.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Math
Imports DotNetSupp
Imports DotNetSupp.GenMath
Imports Color = Autodesk.AutoCAD.Colors.Color

Public Class PntAddRadial
    ''' <summary>
    ''' Replaced by HubPik_Click. The other handlers rely on its ValPik flag and its PntLoc.
    ''' </summary>
    Dim HubPnt As New PickPoint
    ''' <summary>
    ''' Used as the registry subkey for the saved settings and as the help topic key.
    ''' </summary>
    Dim ObjKey As String = "PntAddRad"

    ''' <summary>
    ''' Only the hub point, the radius and a zero increment are checked before building. The
    ''' azimuths and the increment are otherwise read as they stand.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click
        Dim EndVal As Double
        Dim BegVal As Double
        Dim SlpVal As Double
        ' LclVal carries the running elevation from one point to the next in transition mode.
        Dim LclVal As Double
        '
        If HubPnt.ValPik Then
            If GenStrings.IsValid(HorDis.Text) Then
                Using locTrn As Transaction = ActDbs().TransactionManager.StartTransaction()

                    Dim locDis As Double = ToDouble(HorDis.Text)
                    Dim locBeg As Double = ToDouble(BegAzi.Text)
                    Dim locEnd As Double = ToDouble(EndAzi.Text)
                    ' A span that crosses north is unwrapped. For example, begin 350 and end 10
                    ' become 350 to 370, so the loop sweeps through north instead of running
                    ' backwards.
                    If locEnd < locBeg Then
                        locEnd += 360
                    End If
                    Dim locInc As Double = ToDouble(IncAng.Text)
                    If locInc = 0 Then
                        MsgBox("Angle Increment Cannot Be Zero", MsgBoxStyle.Exclamation, Me.Text)
                        ' Exit Sub inside the Using block disposes the transaction without
                        ' committing it, and the form stays open.
                        Exit Sub
                    End If
                    '
                    ' Do I Need To Calculat A Slope For Transition ?
                    '
                    If OptTrn.Checked Then
                        BegVal = ToDouble(TrnBeg.Text)              ' Yes
                        EndVal = ToDouble(TrnEnd.Text)
                        ' The slope is the elevation change per step, not per degree. For example,
                        ' begin 100, end 102 and azimuths 0 to 90 by 10 give 9 steps and a slope
                        ' of about 0.2222. The ten points then run from 100 to 102.
                        SlpVal = (EndVal - BegVal) / ((locEnd - locBeg) / locInc)
                        LclVal = BegVal
                    End If
                    '
                    ' Build The Radial Points
                    '
                    Dim AutOme As New List(Of SurveyPoint)
                    ' The end azimuth is included only when the span is a whole multiple of the
                    ' increment. For example, 0 to 95 by 10 stops at 90.
                    For I As Double = locBeg To locEnd Step locInc
                        Dim locPnt As New SurveyPoint
                        locPnt.Location = SupExtMath.PntPolar(HubPnt.PntLoc, I, locDis, Double.MinValue)
                        locPnt.Point = "<Auto>"
                        If OptTrn.Checked Then
                            locPnt.Elevation = LclVal
                            LclVal = LclVal + SlpVal
                        Else
                            ' In fixed mode, an empty field leaves Elevation at the SurveyPoint
                            ' default. Numeric text is used directly. Any other text is taken as a
                            ' surface name, since the list is filled with surface names on load,
                            ' and that surface is sampled at the point's location.
                            If PntElv.Text.Length > 0 Then
                                If IsNumeric(PntElv.Text) Then
                                    locPnt.Elevation = PntElv.Text
                                Else
                                    locPnt.Elevation = Surfaces.ElevAtPoint(locPnt.Location, PntElv.Text)
                                End If
                            End If
                        End If
                        locPnt.RawDescription = PntDes.Text
                        AutOme.Add(locPnt)
                    Next
                    ' The list can be empty, for example with a negative increment when the end
                    ' azimuth is above the begin azimuth, because the For loop then runs zero
                    ' times.
                    If AutOme.Count > 0 Then
                        EchoString(ActEdt, "DS> Posting Points to Drawing ... ", False)
                        DoEvents()
                        Points.Add(AutOme, False, PntGrp.Text)
                        EchoString(ActEdt, "DS> Posting Points to Drawing ... Done.", True)
                        DoEvents()
                    Else
                        EchoString(ActEdt, "DS> No Qualifying Points Found !!!", True)
                        DoEvents()
                    End If
                    ' The transaction is committed and the form closed whether or not any points
                    ' were posted.
                    locTrn.Commit()
                End Using
                Me.Close()
            Else
                MsgBox("No Horizontal Distance Specified", MsgBoxStyle.Exclamation, Me.Text)
            End If
        Else
            MsgBox("Hub Point Not Defined", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    ''' <summary>
    ''' Hides the form so the user can pick in the drawing, with the angle measured from the hub.
    ''' The returned angle is converted to an azimuth before being shown to four decimals. A
    ''' cancelled prompt leaves the field unchanged, and the form is shown again either way.
    ''' </summary>
    Private Sub BegPik_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BegPik.Click
        If HubPnt.ValPik Then
            FormHide(ActEdt, Me, False)
            Dim locOpt As New PromptAngleOptions(vbCrLf & "DS> Begin Azimuth:")
            locOpt.BasePoint = HubPnt.PntLoc
            locOpt.UseBasePoint = True
            locOpt.UseAngleBase = False
            Dim locRes As PromptDoubleResult = ActEdt.GetAngle(locOpt)
            If locRes.Status = PromptStatus.OK Then
                Dim BegAng As Double = Math2Azimuth(locRes.Value)
                BegAzi.Text = Format(BegAng, "0.0000")
            End If
            FormShow(ActEdt, Me, False)
        Else
            MsgBox("Hub Point Not Defined", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Works like BegPik_Click but fills the ending azimuth field.
    ''' </summary>
    Private Sub EndPik_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EndPik.Click
        If HubPnt.ValPik Then
            FormHide(ActEdt, Me, False)
            Dim locOpt As New PromptAngleOptions(vbCrLf & "DS> Ending Azimuth:")
            locOpt.BasePoint = HubPnt.PntLoc
            locOpt.UseBasePoint = True
            locOpt.UseAngleBase = False
            Dim locRes As PromptDoubleResult = ActEdt.GetAngle(locOpt)
            If locRes.Status = PromptStatus.OK Then
                Dim EndAng As Double = Math2Azimuth(locRes.Value)
                EndAzi.Text = Format(EndAng, "0.0000")
            End If
            FormShow(ActEdt, Me, False)
        Else
            MsgBox("Hub Point Not Defined", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    ''' <summary>
    ''' The distance is measured from the hub and written to the field that Accept_Click requires to
    ''' be valid.
    ''' </summary>
    Private Sub HorPik_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HorPik.Click
        If HubPnt.ValPik Then
            FormHide(ActEdt, Me, False)
            Dim locOpt As New PromptDistanceOptions(vbCrLf & "DS> Horizontal Distance:")
            locOpt.UseBasePoint = True
            locOpt.BasePoint = HubPnt.PntLoc
            Dim locRes As PromptDoubleResult = ActEdt.GetDistance(locOpt)
            If locRes.Status = PromptStatus.OK Then HorDis.Text = Format(locRes.Value, "0.0000")
            FormShow(ActEdt, Me, False)
        Else
            MsgBox("Hub Point Not Defined", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    ''' <summary>
    ''' HubPnt is replaced even when the selection fails, so a failed pick clears a previously valid
    ''' hub.
    ''' </summary>
    Private Sub HubPik_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HubPik.Click
        FormHide(ActEdt, Me, False)
        Using locTrn As Transaction = ActDbs().TransactionManager.StartTransaction()
            HubPnt = Points.SelectPoint("DS> Hub Point:", Nothing)
            If HubPnt.ValPik Then
                HubTxt.Text = HubPnt.PntNam
                ' Both transition fields are seeded with the hub's Z, so a transition starts out
                ' flat at the hub elevation.
                TrnBeg.Text = Format(HubPnt.PntLoc.Z, "0.0000")
                TrnEnd.Text = Format(HubPnt.PntLoc.Z, "0.0000")
            End If
            locTrn.Commit()
        End Using
        FormShow(ActEdt, Me, False)
    End Sub

    Private Sub HubTxt_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles HubTxt.Leave
    End Sub

    ''' <summary>
    ''' Only the increment and the distance are saved. The azimuths, elevation and group are entered
    ''' afresh each time.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        RegPutValue("C3DTools", ObjKey, "IncAng", IncAng.Text)
        RegPutValue("C3DTools", ObjKey, "HorDis", HorDis.Text)
    End Sub

    ''' <summary>
    ''' Restores the saved increment and distance (defaults 2.0 and 10.0) and fills the surface and
    ''' point-group lists. It calls DoGray last so the enabled fields match the radio buttons.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then
            SetDark(Me, AppUseBlu)
        End If
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text
        '
        IncAng.Text = RegGetValue("C3DTools", ObjKey, "IncAng", "2.0")
        HorDis.Text = RegGetValue("C3DTools", ObjKey, "HorDis", "10.0")
        '
        Using locTrn As Transaction = ActDbs().TransactionManager.StartTransaction()
            PntElv.Items.AddRange(KeyArray(Surfaces.GetNameDict))
            Dim GrpLst As List(Of String) = Points.GroupNames
            If GrpLst.Count > 0 Then
                PntGrp.Items.AddRange(GrpLst.ToArray)
                ' The first group is preselected. With no groups, PntGrp.Text stays as designed.
                PntGrp.Text = PntGrp.Items(0)
            End If
            locTrn.Commit()
        End Using
        DoGray()
    End Sub

    ''' <summary>
    ''' Both radio handlers call DoGray so the enabled fields follow the selected elevation mode.
    ''' </summary>
    Private Sub OptFix_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptFix.CheckedChanged
        DoGray()
    End Sub

    Private Sub OptTrn_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptTrn.CheckedChanged
        DoGray()
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Only OptFix is tested. If it is not checked, the two transition fields are enabled and the
    ''' fixed-elevation field is greyed. Disabled fields take the form's back colour, and enabled
    ''' ones take the window colour.
    ''' </summary>
    Private Sub DoGray()
        '
        ' Elevation Fixed Radio Button Group
        '
        If OptFix.Checked Then
            LabElv.Enabled = True
            PntElv.Enabled = True
            PntElv.BackColor = Drawing.SystemColors.Window
            LabBeg.Enabled = False
            TrnBeg.Enabled = False
            TrnBeg.BackColor = Me.BackColor
            LabEnd.Enabled = False
            TrnEnd.Enabled = False
            TrnEnd.BackColor = Me.BackColor
        Else
            LabElv.Enabled = False
            PntElv.Enabled = False
            PntElv.BackColor = Me.BackColor
            LabBeg.Enabled = True
            TrnBeg.Enabled = True
            TrnBeg.BackColor = Drawing.SystemColors.Window
            LabEnd.Enabled = True
            TrnEnd.Enabled = True
            TrnEnd.BackColor = Drawing.SystemColors.Window
        End If
    End Sub
End Class
