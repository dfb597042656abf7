Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

''' <summary>
''' Stakeout report from an instrument set on one COGO point and sighting another: for each point
''' of a group the azimuth, the angle turned right from the backsight, the horizontal distance and
''' the rise from the setup, plus station and offset when an alignment is chosen.
''' </summary>
Public Class PntInqStakeout

    ''' <summary>
    ''' Help key passed to ShowHelp; it is the command name.
    ''' </summary>
    Private ObjKey As String = "PntInqStk"

    'Constructor
    Sub New()
        'Instantiate Windows Form Designer
        '-----------------------------------
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Saves the setup and backsight numbers so Load can put them back.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' Read back in Load.
        GenRegistry.RegPutValue("C3DTools", ObjKey, "OccPnt", OccPnt.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "BakPnt", BakPnt.Text)

    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown

        'Close form if escape key
        If e.KeyCode = Keys.Escape Then Me.Close()

    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)

        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text

        ' An empty string is the default when nothing has been saved, which leaves the backsight
        ' off and the angle right column empty.
        OccPnt.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "OccPnt", "")
        BakPnt.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "BakPnt", "")

        Using ATrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            Dim GrpBts As List(Of String) = Points.GroupNames
            If GrpBts.Count > 0 Then GrpLst.Items.AddRange(GrpBts.ToArray)

            ' The first entry is blank: no station and offset columns.
            AliLst.Items.Add("")
            ' Alignment names follow the blank entry, so index 0 always means no alignment.
            Dim AliBts As List(Of String) = Alignments.GetList
            If AliBts.Count > 0 Then AliLst.Items.AddRange(AliBts.ToArray)

            ATrans.Commit()

        End Using

        ' Only the lists are set here; the report itself is built in GenRep_Click.
        If GrpLst.Items.Count > 0 Then GrpLst.SelectedIndex = 0
        ' Index 0 is the blank entry, so by default the report has no station and offset columns.
        AliLst.SelectedIndex = 0

        Me.KeyPreview = True

    End Sub

    ''' <summary>
    ''' Columns are cleared as well as rows because the column set changes with the alignment
    ''' choice.
    ''' </summary>
    Private Sub GenRep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GenRep.Click

        WrkGrd.Rows.Clear()
        WrkGrd.Columns.Clear()
        StaLbl.Text = ""

        Using ATrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            'Setup and backsight
            '-------------------
            ' GetPoint answers an unset point, IsValid False, for a number not in the drawing.
            Dim OccSvy As SurveyPoint = Points.GetPoint(OccPnt.Text.Trim)
            ' Exit Sub inside Using still disposes the transaction, without a Commit.
            If OccSvy.IsValid = False Then
                StaLbl.Text = "Occupied Point Not Found [" & OccPnt.Text & "]"
                Exit Sub
            End If
            Dim OccLoc As Point3d = OccSvy.Location

            ' Without a backsight the angle right column stays empty.
            Dim BakAzi As Double = Double.NaN
            ' A backsight is optional; when it is left blank, BakAzi stays NaN, and NaN is the
            ' flag tested below.
            If GenStrings.IsValid(BakPnt.Text) Then
                Dim BakSvy As SurveyPoint = Points.GetPoint(BakPnt.Text.Trim)
                If BakSvy.IsValid = False Then
                    StaLbl.Text = "Backsight Point Not Found [" & BakPnt.Text & "]"
                    Exit Sub
                End If
                ' Azimuth from the setup to the backsight, in the same degree units as each
                ' point's azimuth, so the two can be subtracted.
                BakAzi = SupExtMath.Azimuth(OccLoc, BakSvy.Location)
            End If

            Dim AliInf As Alignments.AlignInfo = Nothing
            If AliLst.Text.Length > 0 Then AliInf = Alignments.GetInfo(AliLst.Text)

            'Report columns
            '--------------
            Dim ColLst As New List(Of String) From {"Point", "Northing", "Easting", "Elevation", "Description", "Azimuth", "Angle Right", "Distance", "Rise"}
            ' The station and offset columns are added only for a valid alignment, which keeps
            ' indexes 9 and 10 below in step with the columns.
            If AliInf.ValAli Then ColLst.AddRange({"Station", "Offset"})
            For Each ColNam As String In ColLst
                ' The column name is the label without spaces ("AngleRight"), and the header keeps
                ' the spaces.
                WrkGrd.Columns.Add(ColNam.Replace(" ", ""), ColNam)
            Next

            'Stakeout rows
            '-------------
            Dim PntLst As List(Of SurveyPoint) = Points.GetGroup(GrpLst.Text)

            ' Rows follow the order of the points in the group list.
            For Each SvyPnt As SurveyPoint In PntLst

                ' The setup itself is no stakeout target.
                If SvyPnt.Point = OccSvy.Point Then Continue For

                ' Azimuth from the setup to this point, formatted as degrees-minutes-seconds with
                ' zero decimals.
                Dim PntAzi As Double = SupExtMath.Azimuth(OccLoc, SvyPnt.Location)
                ' Only plan position counts; a setup at E 1000, N 2000 and a point at E 1030, N
                ' 2040 give 50.000 whatever their elevations.
                Dim HorDis As Double = New Point2d(OccLoc.X, OccLoc.Y).GetDistanceTo(New Point2d(SvyPnt.Easting, SvyPnt.Northing))

                Dim RowInd As Integer = WrkGrd.Rows.Add()
                WrkGrd(0, RowInd).Value = SvyPnt.Point
                WrkGrd(1, RowInd).Value = SvyPnt.Northing.ToString("0.000")
                WrkGrd(2, RowInd).Value = SvyPnt.Easting.ToString("0.000")
                WrkGrd(3, RowInd).Value = SvyPnt.Elevation.ToString("0.000")
                WrkGrd(4, RowInd).Value = SvyPnt.RawDescription
                WrkGrd(5, RowInd).Value = GenFormat.FmtDmsAng(PntAzi, 0)
                If Not Double.IsNaN(BakAzi) Then
                    ' Turned clockwise from the backsight, 0 to 360 degrees.
                    Dim AngRgt As Double = PntAzi - BakAzi
                    ' Wraps negative differences; backsight 350 and point 20 give -330, then 30
                    ' degrees.
                    If AngRgt < 0 Then AngRgt += 360.0
                    WrkGrd(6, RowInd).Value = GenFormat.FmtDmsAng(AngRgt, 0)
                End If
                WrkGrd(7, RowInd).Value = HorDis.ToString("0.000")
                ' Negative when the point is lower; a point at 98.5 from a setup at 100.0 gives
                ' -1.500.
                WrkGrd(8, RowInd).Value = (SvyPnt.Elevation - OccSvy.Elevation).ToString("0.000")

                If AliInf.ValAli Then
                    Dim CurSta As Double = 0, CurOfs As Double = 0
                    ' Northing is passed before easting; when StationOffset returns False, the
                    ' station and offset cells stay empty for that row.
                    If Alignments.StationOffset(AliInf.HorOid, SvyPnt.Northing, SvyPnt.Easting, CurSta, CurOfs) Then
                        WrkGrd(9, RowInd).Value = CurSta.ToString("0.000")
                        WrkGrd(10, RowInd).Value = CurOfs.ToString("0.000")
                    End If
                End If

            Next

            ' Committed only after every row is written; the early exits above leave without
            ' committing.
            ATrans.Commit()

            ' Resizing runs after all rows are filled, so widths fit the longest value.
            WrkGrd.AutoResizeColumns()

            ' The row count leaves out the setup point, and the backsight is named only when one
            ' was used.
            StaLbl.Text = "Points: " & WrkGrd.Rows.Count.ToString & "  Setup: " & OccSvy.Point & IIf(Double.IsNaN(BakAzi), "", "  Backsight: " & BakPnt.Text.Trim)

        End Using

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        ' Copies the report as built by the last GenRep click.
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
