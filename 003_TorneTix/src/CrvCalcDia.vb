' Circular curve calculator dialog. The user picks which two curve elements to enter from CmdLst,
' and only those boxes become editable. CalcAll then passes a two-letter type code and the two
' values to ExtCurveX and, if it reports a solution, fills every box and picture label from it.
' Load adds the list entries, optionally applies a dark theme with an inverted diagram, and grays
' all boxes. FilCol is shared state: Load may change it, and later selections use it to color the
' editable boxes.
Imports System.Drawing.Imaging
Imports DotNetSupp

Public Class CrvCalcDia
    ''' <summary>
    ''' Help key passed to SupExtEditor.ShowHelp.
    ''' </summary>
    Private ObjKey As String = "CrvCalDia"
    ''' <summary>
    ''' Back color for boxes a selection makes editable; set to Black in Load under the dark theme.
    ''' </summary>
    Private FilCol As Color = SystemColors.Window


    ''' <summary>
    ''' The order of the two values is per case, not per list text: "Delta, Chord" sends chord
    ''' first, then delta, as "CD", and "Radius, Chord" sends chord, then radius, as "CR". With no
    ''' matching selection, CrvTyp stays empty and both values stay 0.
    ''' </summary>
    Private Sub CalcAll()
        Dim CrvTyp As String = ""
        Dim PriVal As Double = 0
        Dim SecVal As Double = 0
        Dim CurWrk As ExtCurveX

        ' Matching is on the exact list text, so these labels must equal the strings added in
        ' MainForm_Load.
        Select Case CmdLst.Text
            Case "Bulge, Chord"
                CrvTyp = "BC"
                PriVal = GenStrings.ToDouble(BulFac.Text)
                SecVal = GenStrings.ToDouble(ChdLen.Text)
            Case "Delta, Chord"
                CrvTyp = "CD"
                PriVal = GenStrings.ToDouble(ChdLen.Text)
                SecVal = GenStrings.ToDouble(DelAng.Text)
            Case "Delta, Radius"
                CrvTyp = "DR"
                PriVal = GenStrings.ToDouble(DelAng.Text)
                SecVal = GenStrings.ToDouble(RadDis.Text)
            Case "Delta, Length"
                CrvTyp = "DL"
                PriVal = GenStrings.ToDouble(DelAng.Text)
                SecVal = GenStrings.ToDouble(ArcLen.Text)
            Case "Delta, Tangent"
                CrvTyp = "DT"
                PriVal = GenStrings.ToDouble(DelAng.Text)
                SecVal = GenStrings.ToDouble(TanDis.Text)
            Case "Radius, Chord"
                CrvTyp = "CR"
                PriVal = GenStrings.ToDouble(ChdLen.Text)
                SecVal = GenStrings.ToDouble(RadDis.Text)
            Case "Radius, Length"
                CrvTyp = "LR"
                PriVal = GenStrings.ToDouble(ArcLen.Text)
                SecVal = GenStrings.ToDouble(RadDis.Text)
            Case "Radius, Tangent"
                CrvTyp = "RT"
                PriVal = GenStrings.ToDouble(RadDis.Text)
                SecVal = GenStrings.ToDouble(TanDis.Text)
            Case Else
        End Select

        ' Outputs are read only when CrvSol is true; otherwise every box keeps its previous text.
        CurWrk = New ExtCurveX(CrvTyp, PriVal, SecVal)

        If CurWrk.CrvSol Then
            ' Boxes get 8 decimals so a result can be re-entered as input. The diagram labels get
            ' 3 decimals and a letter prefix; note that ExtDis feeds LabDel with "E=".
            ArcLen.Text = CurWrk.ArcLen.ToString("n8")
            LabLen.Text = "L=" & CurWrk.ArcLen.ToString("n3")
            BulFac.Text = Format(CurWrk.BulFac, GenFormat.FormatStr(12, False))
            ChdLen.Text = CurWrk.ChdDis.ToString("n8")
            LabChd.Text = "C=" & CurWrk.ChdDis.ToString("n3")
            DelAng.Text = CurWrk.TotDeg.ToString("n8")
            ' Delta and degree of curve are shown in degrees-minutes-seconds through
            ' GenConvert.Dd2Dms.
            LabAng.Text = "D=" & GenConvert.Dd2Dms(CurWrk.TotDeg, 0)
            DelDms.Text = GenConvert.Dd2Dms(CurWrk.TotDeg, 0)
            DegCrv.Text = GenConvert.Dd2Dms(CurWrk.DegCrv, 0)
            ExtDis.Text = CurWrk.ExtDis.ToString("n8")
            LabDel.Text = "E=" & CurWrk.ExtDis.ToString("n3")
            MidOrd.Text = CurWrk.MidOrd.ToString("n8")
            LabMid.Text = "M=" & CurWrk.MidOrd.ToString("n3")
            RadDis.Text = CurWrk.Radius.ToString("n8")
            LabRad.Text = "R=" & CurWrk.Radius.ToString("n3")
            TanDis.Text = CurWrk.TanLen.ToString("n8")
            LabTan.Text = "T=" & CurWrk.TanLen.ToString("n3")
            SecAre.Text = CurWrk.SecAre.ToString("n8")
            SegAre.Text = CurWrk.SegAre.ToString("n8")
        End If

        ' Disposed whether or not the curve solved.
        CurWrk.Dispose()
    End Sub

    Private Sub CalVal_Click(sender As Object, e As EventArgs) Handles CalVal.Click
        CalcAll()
    End Sub

    ''' <summary>
    ''' DoGray first locks every box; then each box whose word appears in the selection is unlocked.
    ''' For example, "Delta, Tangent" unlocks only DelAng and TanDis.
    ''' </summary>
    Private Sub CmdLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmdLst.SelectedIndexChanged
        DoGray()

        ' Substring tests, so "Delta, Length" unlocks both DelAng and ArcLen.
        If CmdLst.Text.Contains("Bulge") Then
            BulFac.ReadOnly = False
            BulFac.TabStop = True
            BulFac.BackColor = FilCol
        End If

        If CmdLst.Text.Contains("Chord") Then
            ChdLen.ReadOnly = False
            ChdLen.TabStop = True
            ChdLen.BackColor = FilCol
        End If

        If CmdLst.Text.Contains("Delta") Then
            DelAng.ReadOnly = False
            DelAng.TabStop = True
            DelAng.BackColor = FilCol
        End If

        If CmdLst.Text.Contains("Length") Then
            ArcLen.ReadOnly = False
            ArcLen.TabStop = True
            ArcLen.BackColor = FilCol
        End If

        If CmdLst.Text.Contains("Radius") Then
            RadDis.ReadOnly = False
            RadDis.TabStop = True
            RadDis.BackColor = FilCol
        End If

        If CmdLst.Text.Contains("Tangent") Then
            TanDis.ReadOnly = False
            TanDis.TabStop = True
            TanDis.BackColor = FilCol
        End If
    End Sub

    ''' <summary>
    ''' Wired to EntDms, not DelDms. It converts a DDD.MMSS entry to decimal degrees in DelAng with
    ''' 8 decimals but does not recalculate. An entry that fails IsValid leaves DelAng unchanged.
    ''' </summary>
    Private Sub DelDms_Click(sender As Object, e As EventArgs) Handles EntDms.Click
        Dim EntVal As String

        EntVal = InputBox("Enter delta angle in DDD.MMSS format:", Text)

        If _
            GenStrings.IsValid(EntVal) Then _
            DelAng.Text = Format(GenConvert.Dms2DD(EntVal), GenFormat.FormatStr(8, False))
    End Sub

    ''' <summary>
    ''' Locks the editable inputs and the output-only boxes (SegAre, ExtDis, MidOrd, DelDms) and
    ''' colors them with the form's back color. None of the output-only boxes is ever unlocked by a
    ''' selection.
    ''' </summary>
    Private Sub DoGray()
        ArcLen.ReadOnly = True
        ArcLen.TabStop = False
        ArcLen.BackColor = BackColor

        BulFac.ReadOnly = True
        BulFac.TabStop = False
        BulFac.BackColor = BackColor

        ChdLen.ReadOnly = True
        ChdLen.TabStop = False
        ChdLen.BackColor = BackColor

        DelAng.ReadOnly = True
        DelAng.TabStop = False
        DelAng.BackColor = BackColor

        SegAre.ReadOnly = True
        SegAre.TabStop = False
        SegAre.BackColor = BackColor

        ExtDis.ReadOnly = True
        ExtDis.TabStop = False
        ExtDis.BackColor = BackColor

        MidOrd.ReadOnly = True
        MidOrd.TabStop = False
        MidOrd.BackColor = BackColor

        RadDis.ReadOnly = True
        RadDis.TabStop = False
        RadDis.BackColor = BackColor

        TanDis.ReadOnly = True
        TanDis.TabStop = False
        TanDis.BackColor = BackColor

        DelDms.ReadOnly = True
        DelDms.TabStop = False
        DelDms.BackColor = BackColor
    End Sub

    ''' <summary>
    ''' Reached even when a child control has focus, because Load sets KeyPreview.
    ''' </summary>
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Close()
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Dark theme only when the active editor reports one.
        If _
            SupExtEditor.DarkTheme(SupExtEditor.ActEdt()) Then
            GenForms.SetDark(Me, AppSupport.AppUseBlu)

            ' RGB rows are negated and the last row adds 1, so each channel c becomes 1 − c. For
            ' example, white becomes black and 0.25 becomes 0.75. Alpha gets +1 and is clamped, so
            ' the result is opaque.
            Dim ColMat As New ColorMatrix(New Single()() _
                {
                    New Single() {-1, 0, 0, 0, 0},
                    New Single() {0, -1, 0, 0, 0},
                    New Single() {0, 0, -1, 0, 0},
                    New Single() {0, 0, 0, 1, 0},
                    New Single() {1, 1, 1, 1, 1}
                })

            ' Blank canvas sized to the original diagram; the inverted copy is drawn into it and
            ' shown centered as the background.
            Dim TmpMap As New Bitmap(CrvVue.InitialImage.Width, CrvVue.InitialImage.Height)

            Using Gra As Graphics = Graphics.FromImage(TmpMap)
                Dim ImgAtt As New ImageAttributes
                ImgAtt.SetColorMatrix(ColMat)
                Gra.DrawImage(
                    CrvVue.InitialImage, New Rectangle(0, 0, CrvVue.InitialImage.Width, CrvVue.InitialImage.Height),
                    0, 0, CrvVue.InitialImage.Width, CrvVue.InitialImage.Height, GraphicsUnit.Pixel, ImgAtt)
                ImgAtt.Dispose()
                CrvVue.BackColor = Color.Black
                CrvVue.BackgroundImageLayout = ImageLayout.Center
                CrvVue.BackgroundImage = TmpMap
            End Using

            LabLen.BackColor = Color.Black
            LabLen.ForeColor = Color.LightSkyBlue
            LabChd.BackColor = Color.Black
            LabChd.ForeColor = Color.LightSkyBlue
            LabAng.BackColor = Color.Black
            LabAng.ForeColor = Color.LightSkyBlue
            LabDel.BackColor = Color.Black
            LabDel.ForeColor = Color.LightSkyBlue
            LabMid.BackColor = Color.Black
            LabMid.ForeColor = Color.LightSkyBlue
            LabRad.BackColor = Color.Black
            LabRad.ForeColor = Color.LightSkyBlue
            LabTan.BackColor = Color.Black
            LabTan.ForeColor = Color.LightSkyBlue
            ' Boxes unlocked later then match the dark background.
            FilCol = Color.Black
        End If

        ' The product prefix is added to the title only outside the debugger.
        If Not _
            Diagnostics.Debugger.IsAttached Then Text = "C3DTools " & Text
        CmdLst.Items.Add("Bulge, Chord")
        CmdLst.Items.Add("Delta, Chord")
        CmdLst.Items.Add("Delta, Length")
        CmdLst.Items.Add("Delta, Radius")
        CmdLst.Items.Add("Delta, Tangent")
        CmdLst.Items.Add("Radius, Chord")
        CmdLst.Items.Add("Radius, Length")
        CmdLst.Items.Add("Radius, Tangent")

        ' Lets the form see keys first, so Escape closes it from any control.
        KeyPreview = True

        ' All boxes start locked until a list entry is chosen.
        DoGray()
        CalVal.Focus()
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)
    End Sub
End Class
