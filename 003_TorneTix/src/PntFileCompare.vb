Imports System.IO
Imports DotNetSupp

''' <summary>
''' Compares two point files by point number: each point of the primary file is looked up in the
''' secondary file, and the differences in northing, easting and elevation are reported against
''' the horizontal and vertical tolerances. Points found in one file only are reported too.
''' </summary>
Public Class PntFileCompare

    ''' <summary>
    ''' Help key passed to ShowHelp; it is the command name.
    ''' </summary>
    Private ObjKey As String = "PntFilCmp"

    'Constructor
    Sub New()
        'Instantiate Windows Form Designer
        '-----------------------------------
        InitializeComponent()
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' These values are read back in Load, with "0.01", "0.01" and False as defaults.
        GenRegistry.RegPutValue("C3DTools", ObjKey, "HorTol", HorTol.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "VerTol", VerTol.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "ShoAll", ShoAll.Checked)

    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown

        'Close form if escape key
        If e.KeyCode = Keys.Escape Then Me.Close()

    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)

        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text

        HorTol.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "HorTol", "0.01")
        VerTol.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "VerTol", "0.01")
        ShoAll.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "ShoAll", False)

        Me.KeyPreview = True

    End Sub

    Private Sub PriSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PriSel.Click
        SelectFile(PriFil, "Select Primary File")
    End Sub

    Private Sub SecSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SecSel.Click
        SelectFile(SecFil, "Select Secondary File")
    End Sub

    Private Sub SelectFile(ByVal FilTxt As TextBox, ByVal DlgTit As String)

        Using DlgSelect As New OpenFileDialog
            DlgSelect.Filter = GenSystem.ExtFilters(PntImportFilters)
            DlgSelect.Title = DlgTit
            ' On cancel the previous path is kept.
            If DlgSelect.ShowDialog = DialogResult.OK Then FilTxt.Text = DlgSelect.FileName
        End Using

    End Sub

    Private Sub GenRep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GenRep.Click

        WrkGrd.Rows.Clear()
        WrkGrd.Columns.Clear()
        StaLbl.Text = ""

        'Read both files
        '---------------
        Dim PriLst As List(Of SurveyPoint) = PntFileRead(PriFil.Text)
        If PriLst.Count = 0 Then
            StaLbl.Text = "No Points Read [" & PriFil.Text & "]"
            Exit Sub
        End If

        Dim SecLst As List(Of SurveyPoint) = PntFileRead(SecFil.Text)
        If SecLst.Count = 0 Then
            StaLbl.Text = "No Points Read [" & SecFil.Text & "]"
            Exit Sub
        End If

        ' A tolerance that is no number counts as zero, so every difference is reported.
        Dim HorMax As Double = Math.Abs(GenStrings.ToDouble(HorTol.Text))
        Dim VerMax As Double = Math.Abs(GenStrings.ToDouble(VerTol.Text))

        'Report columns
        '--------------
        For Each ColNam As String In {"Point", "Status", "Delta North", "Delta East", "Delta Elev", "Distance", "Description"}
            WrkGrd.Columns.Add(ColNam.Replace(" ", ""), ColNam)
        Next
        WrkGrd.Columns(6).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        Dim CntSam As Integer = 0, CntMov As Integer = 0, CntMis As Integer = 0, CntNew As Integer = 0

        'Primary points against secondary points
        '---------------------------------------
        For Each PriPnt As SurveyPoint In PriLst

            Dim SecIdx As Integer = PointList.IndexOf(SecLst, PriPnt.Point)

            If SecIdx = -1 Then
                CntMis += 1
                WrkGrd.Rows.Add(PriPnt.Point, "Missing", "", "", "", "", PriPnt.RawDescription)
                Continue For
            End If

            ' Differences are secondary minus primary.
            Dim SecPnt As SurveyPoint = SecLst(SecIdx)
            Dim DifNor As Double = SecPnt.Northing - PriPnt.Northing
            Dim DifEas As Double = SecPnt.Easting - PriPnt.Easting
            Dim DifElv As Double = SecPnt.Elevation - PriPnt.Elevation
            Dim DifHor As Double = Math.Sqrt(DifNor * DifNor + DifEas * DifEas)

            If DifHor > HorMax OrElse Math.Abs(DifElv) > VerMax Then
                CntMov += 1
                WrkGrd.Rows.Add(PriPnt.Point, "Moved", DifNor.ToString("0.000"), DifEas.ToString("0.000"), DifElv.ToString("0.000"), DifHor.ToString("0.000"), PriPnt.RawDescription)
            Else
                CntSam += 1
                If ShoAll.Checked Then
                    WrkGrd.Rows.Add(PriPnt.Point, "Match", DifNor.ToString("0.000"), DifEas.ToString("0.000"), DifElv.ToString("0.000"), DifHor.ToString("0.000"), PriPnt.RawDescription)
                End If
            End If

        Next

        'Secondary points the primary file lacks
        '---------------------------------------
        For Each SecPnt As SurveyPoint In SecLst
            If PointList.IndexOf(PriLst, SecPnt.Point) = -1 Then
                CntNew += 1
                WrkGrd.Rows.Add(SecPnt.Point, "Added", "", "", "", "", SecPnt.RawDescription)
            End If
        Next

        WrkGrd.AutoResizeColumns()

        StaLbl.Text = String.Format("Matching: {0}  Moved: {1}  Missing: {2}  Added: {3}", CntSam, CntMov, CntMis, CntNew)

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        SupExtDataGrid.Copy(WrkGrd)
    End Sub

    Private Sub TbrBro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrBro.Click
        SupExtDataGrid.SendToBrowser(WrkGrd)
    End Sub

    Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click
        SupExtDataGrid.SendToFile(WrkGrd)
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

End Class
