Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

''' <summary>
''' Alignment details: for the alignment picked in the list, one row per vertex of its
''' horizontal geometry (station, northing, easting) followed by one row per segment (line or
''' curve, bearing, length, radius). The report can be written to a CSV file.
''' </summary>
Public Class AliDetReport

    ''' <summary>
    ''' Key passed to ShowHelp to open this form's help page.
    ''' </summary>
    Private ObjKey As String = "AliDetRep"
    ''' <summary>
    ''' Holds the rows from the most recent GenReport. It stays Nothing until the first build, which
    ''' LstExp_Click checks before writing.
    ''' </summary>
    Private RepTbl As DataTable = Nothing

    ''' <summary>
    ''' Rebuilds the header and table for the selected alignment. Stations come from the
    ''' alignment itself (so station equations apply); curve values come from the vertex bulges.
    ''' </summary>
    Private Sub GenReport()
        ' A fresh table on each build keeps rows from the previously selected alignment from
        ' carrying over. The grid and header are cleared before any early exit, so an empty
        ' selection or a bad alignment leaves an empty report.
        RepTbl = New DataTable
        For Each ColNam As String In {"Station", "Northing", "Easting", "Segment", "Bearing", "Length", "Radius"}
            RepTbl.Columns.Add(ColNam, GetType(String))
        Next
        RepGrd.DataSource = RepTbl
        RepHdr.Text = ""
        If AliLst.SelectedIndex < 0 Then Exit Sub

        Dim StaFmt As String = MapDefault.AliStaFmt
        ' Used only for reading. It is never committed, so leaving the Using discards it.
        Using CurTrs As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim AliInf As Alignments.AlignInfo = Alignments.GetInfo(AliLst.Text)
            If Not AliInf.ValAli Then
                MsgBox("Alignment Data Error", MsgBoxStyle.Exclamation, Me.Text)
                Exit Sub
            End If
            RepHdr.Text = "Alignment: " & AliInf.AliNam & vbCrLf &
                          "Description: " & AliInf.AliDes & vbCrLf &
                          "Stations: " & AliInf.BegSta.ToString(StaFmt) & " > " & AliInf.EndSta.ToString(StaFmt) & vbCrLf &
                          "Length: " & AliInf.TotLen.ToString("0.000")

            ' BulLst(i) belongs to the segment from SegPts(i) to SegPts(i+1). The loop below
            ' relies on that pairing.
            Dim AliPly As Polyline = Alignments.GetPolyLine(AliInf.HorOid)
            Dim SegPts As List(Of Point3d) = Nothing
            Dim BulLst As List(Of Double) = Nothing
            SupExtPolyline.GetData(AliPly, SegPts, BulLst)
            For VtxCnt As Integer = 0 To SegPts.Count - 1
                Dim VtxPnt As Point3d = SegPts(VtxCnt)
                Dim VtxSta As Double, VtxOfs As Double
                Dim StaTxt As String = ""
                ' The station comes from projecting the vertex onto the alignment, with Y as
                ' northing and X as easting. If that lookup fails, the station cell stays blank
                ' and the vertex row is still added.
                If Alignments.StationOffset(AliInf.HorOid, VtxPnt.Y, VtxPnt.X, VtxSta, VtxOfs) Then StaTxt = VtxSta.ToString(StaFmt)
                ' The segment columns stay empty, so the table alternates vertex row and segment
                ' row and ends on the last vertex.
                RepTbl.Rows.Add(StaTxt, VtxPnt.Y.ToString("0.000"), VtxPnt.X.ToString("0.000"), "", "", "", "")

                ' The last vertex has no following segment.
                If VtxCnt < SegPts.Count - 1 Then
                    Dim EndPnt As Point3d = SegPts(VtxCnt + 1)
                    ' The straight distance between the segment ends. It is the length of a line
                    ' and the chord of a curve. A curve's bearing is also taken along this chord.
                    Dim ChdLen As Double = SupExtMath.Distance(VtxPnt, EndPnt, False)
                    Dim SegAzm As Double = SupExtMath.Azimuth(VtxPnt, EndPnt)
                    Dim SegBul As Double = BulLst(VtxCnt)
                    ' A zero bulge marks a straight segment.
                    If SegBul = 0 Then
                        RepTbl.Rows.Add("", "", "", "Line", FmtBearing(SegAzm, 0, 0), ChdLen.ToString("0.000"), "")
                    Else
                        ' A bulge b spans the angle 4·atan(b); radius = chord / (2·sin(angle/2)).
                        Dim IncAng As Double = 4.0 * Math.Atan(Math.Abs(SegBul))
                        ' Example: bulge 1 gives IncAng = 4·atan(1) = π and sin(π/2) = 1, so a
                        ' chord of 100 gives radius 50. Because the absolute bulge is used, the
                        ' turn direction is not reported.
                        Dim CrvRad As Double = ChdLen / (2.0 * Math.Sin(IncAng / 2.0))
                        ' The Length column holds the arc length, radius × angle in radians: 50·π
                        ' ≈ 157.080 for the example above, not the chord.
                        RepTbl.Rows.Add("", "", "", "Curve", FmtBearing(SegAzm, 0, 0), (CrvRad * IncAng).ToString("0.000"), CrvRad.ToString("0.000"))
                    End If
                End If
            Next
            AliPly.Dispose()
        End Using
    End Sub

    Private Sub AliLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles AliLst.SelectedIndexChanged
        ' Each change of selection rebuilds the whole report.
        GenReport()
    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub LstExp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LstExp.Click
        ' Nothing is written without a file name or before a report has been built.
        If IsInvalid(ExpFil.Text) OrElse RepTbl Is Nothing Then Exit Sub
        Using OutWrt As New IO.StreamWriter(ExpFil.Text)
            ' The output is the header lines, then the column names, then each row, all joined by
            ' commas. Empty cells give adjacent commas.
            For Each HdrLin As String In RepHdr.Lines
                OutWrt.WriteLine(HdrLin)
            Next
            OutWrt.WriteLine(String.Join(",", RepTbl.Columns.Cast(Of DataColumn).Select(Function(C) C.ColumnName)))
            For Each RepRow As DataRow In RepTbl.Rows
                OutWrt.WriteLine(String.Join(",", RepRow.ItemArray.Select(Function(V) CStr(V))))
            Next
        End Using
    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' KeyPreview, set in MainForm_Load, lets the form receive Escape even when a child control
        ' has focus.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text
        Using TmTrs As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim AliNam As List(Of String) = Alignments.GetList()
            If AliNam.Count > 0 Then AliLst.Items.AddRange(AliNam.ToArray)
        End Using
        Me.KeyPreview = True
        ' Selecting the first alignment fires SelectedIndexChanged, which builds the first report.
        If AliLst.Items.Count > 0 Then AliLst.SelectedIndex = 0
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

End Class
