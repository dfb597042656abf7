Imports Autodesk.AutoCAD.DatabaseServices
Imports DotNetSupp

''' <summary>
''' Lists the COGO points of one point group (number, northing, easting, elevation, description)
''' with a summary of their count, number ranges and elevation range; the toolbar copies or
''' saves the list.
''' </summary>
Public Class PntInqReport

    ''' <summary>
    ''' Help key passed to ShowHelp; it is the command name.
    ''' </summary>
    Private ObjKey As String = "PntInqRep"

    'Constructor
    Sub New()
        'Instantiate Windows Form Designer
        '-----------------------------------
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Saves the group under the same registry key ("C3DTools", ObjKey, "GrpLst") that Load reads
    ''' back, so the report reopens on the group last viewed.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' Restored on the next load.
        GenRegistry.RegPutValue("C3DTools", ObjKey, "GrpLst", GrpLst.Text)

    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown

        'Close form if escape key
        If e.KeyCode = Keys.Escape Then Me.Close()

    End Sub

    ''' <summary>
    ''' The group list must be filled before the saved name is restored, since restoring only works
    ''' for a name already in the list.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)

        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text

        Using ATrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            ' GroupNames is read inside an open transaction on the active drawing's database,
            ' which is committed straight after.
            Dim GrpBts As List(Of String) = Points.GroupNames

            If GrpBts.Count > 0 Then GrpLst.Items.AddRange(GrpBts.ToArray)

            ATrans.Commit()

        End Using

        ' Selecting a group writes the report.
        Dim LasGrp As String = GenRegistry.RegGetValue("C3DTools", ObjKey, "GrpLst", "")
        ' A saved name that is no longer a group, or the empty default on first use, falls back to
        ' the first group; with no groups at all nothing is selected and the grid stays empty.
        If GrpLst.Items.Contains(LasGrp) Then
            GrpLst.Text = LasGrp
        ElseIf GrpLst.Items.Count > 0 Then
            GrpLst.SelectedIndex = 0
        End If

        Me.KeyPreview = True

    End Sub

    ''' <summary>
    ''' The grid and label are cleared first, so switching to an empty group leaves only the "No
    ''' Points" message and no stale rows.
    ''' </summary>
    Private Sub GrpLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles GrpLst.SelectedIndexChanged

        WrkGrd.Rows.Clear()
        StaLbl.Text = ""

        Dim PntLst As List(Of SurveyPoint)

        Using ATrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            ' GetGroup reads the group's COGO points within this transaction, and the list is used
            ' after it is committed.
            PntLst = Points.GetGroup(GrpLst.Text)

            ATrans.Commit()

        End Using

        ' Leaving here also keeps the Min/Max starting values below from ever reaching the label.
        If PntLst.Count = 0 Then
            StaLbl.Text = "No Points In Group [" & GrpLst.Text & "]"
            Exit Sub
        End If

        Points.FillGrid(WrkGrd, PntLst)

        'Summary
        '-------
        Dim NamLst As New List(Of String)
        ' The extreme starting values make the first point set both ends; elevations 101.5, 99.2
        ' and 100.0 give "99.200 - 101.500".
        Dim MinElv As Double = Double.MaxValue, MaxElv As Double = Double.MinValue

        For Each SvyPnt As SurveyPoint In PntLst
            ' Point numbers are gathered as strings and condensed into ranges by RangeString for
            ' the summary.
            NamLst.Add(SvyPnt.Point)
            MinElv = Math.Min(MinElv, SvyPnt.Elevation)
            MaxElv = Math.Max(MaxElv, SvyPnt.Elevation)
        Next

        StaLbl.Text = String.Format("Points: {0}  Numbers: {1}  Elevation: {2:0.000} - {3:0.000}", PntLst.Count, Points.RangeString(NamLst), MinElv, MaxElv)

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        ' The toolbar acts on the grid as it stands, so it gives nothing when no group is shown.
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
