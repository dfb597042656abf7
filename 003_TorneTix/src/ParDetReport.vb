' A form that builds a tabular report for a chosen parcel and shows it in the WebWin browser
' control. On load it restores its layout, tolerance and field list from the registry, with
' built-in defaults filling any gaps, and fills the alignment and parcel lists and the survey
' points. Choosing a parcel, reordering fields or ticking a field calls GenReport. GenReport reads
' the drawing into a header, a table and a footer and caches them in RepTit, RepHdr, RepTbl and
' RepFtr. The style controls re-render those cached parts without rereading the drawing, and
' closing the form writes the settings back to the registry.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core

Imports DotNetSupp

Public Class ParDetReport

    ''' <summary>
    ''' Stays True until the end of MainForm_Load, so the style handlers do nothing while Load sets
    ''' their controls from the browser's current settings.
    ''' </summary>
    Private IsInit As Boolean = True
    Private AliDic As New Dictionary(Of String, ObjectId)
    Private RepTit As String = ""
    ''' <summary>
    ''' RepHdr, RepTbl and RepFtr, with RepTit, hold the last built report so the style handlers can
    ''' re-render it without reading the drawing again.
    ''' </summary>
    Private RepHdr As Dictionary(Of String, String)
    Private RepTbl As DataTable
    Private RepFtr As Dictionary(Of String, String)

    ''' <summary>
    ''' Filled once in MainForm_Load; vertices are matched against these points by location to fill
    ''' the point number and description fields.
    ''' </summary>
    Private SvyLst As New List(Of SurveyPoint)

    ''' <summary>
    ''' When True, the parcel's extended data is appended to the report header after the fixed
    ''' labels.
    ''' </summary>
    Private IncExt As Boolean = MapDefault.ParIncExt
    ''' <summary>
    ''' Used as the registry subkey for all saved settings and as the help topic key.
    ''' </summary>
    Private ObjKey As String = "ParDetRep"

    ''' <summary>
    ''' Each reorder button regenerates only when a parcel is selected, because GenReport reads the
    ''' parcel name from ParLst.Text.
    ''' </summary>
    Private Sub FldBot_Click(sender As Object, e As EventArgs) Handles FldBot.Click
        MoveRowsToBottom(FldGrd)
        If ParLst.SelectedIndex > -1 Then GenReport()
    End Sub

    Private Sub FldDnn_Click(sender As Object, e As EventArgs) Handles FldDnn.Click
        MoveRowsDown(FldGrd)
        If ParLst.SelectedIndex > -1 Then GenReport()
    End Sub

    Private Sub FldTop_Click(sender As Object, e As EventArgs) Handles FldTop.Click
        MoveRowsToTop(FldGrd)
        If ParLst.SelectedIndex > -1 Then GenReport()
    End Sub

    Private Sub FldUpp_Click(sender As Object, e As EventArgs) Handles FldUpp.Click
        MoveRowsUp(FldGrd)
        If ParLst.SelectedIndex > -1 Then GenReport()
    End Sub

    ''' <summary>
    ''' Commits the edit at once so a checkbox's new Value is visible to GenReport; without this the
    ''' change would only commit when the cell is left.
    ''' </summary>
    Private Sub FldGrd_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles FldGrd.CurrentCellDirtyStateChanged
        If FldGrd.IsCurrentCellDirty Then
            FldGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
            If ParLst.SelectedIndex > -1 Then GenReport()
        End If
    End Sub

    ''' <summary>
    ''' Grid column 0 holds the field key with a trailing colon, column 1 the checked flag and
    ''' column 2 the header text used as the table column name. Each vertex gets a point row and
    ''' each following segment gets a segment row. For example, four vertices become five points
    ''' once the ring is closed, giving five point rows and four segment rows interleaved, nine rows
    ''' in all.
    ''' </summary>
    Private Sub GenReport()

        Dim ParVal As String = ParLst.Text
        ' Every drawing read happens inside this transaction, which also ends on the early Exit
        ' Sub path because of the Using block.
        Using CurTrs As Transaction = ActDbs.TransactionManager.StartTransaction
            'Process Alignment Info
            Dim AliInf As New Alignments.AlignInfo
            RepHdr = New Dictionary(Of String, String)
            RepHdr.Add("Parcel:", ParLst.Text)
            If AliLst.SelectedIndex > -1 Then
                RepHdr.Add("Alignment:", AliLst.Text)
                ' AliInf is read only where AliLst.SelectedIndex > -1 is checked again, so its
                ' default value is never used for a station lookup.
                AliInf = Alignments.GetInfo(AliLst.Text)
            End If
            RepHdr.Add("Drawing:", DwgFull(ActEdt))
            RepHdr.Add("Date/Time:", Format(Now, "Long Date") & "  " & Format(Now, "Long Time"))

            If IncExt Then
                Dim ExtDat As Dictionary(Of String, String) = Parcels.GetExtended(ParVal)
                For Each KvpRec As KeyValuePair(Of String, String) In ExtDat
                    ' Extended keys get a colon appended, so a key such as "Parcel" or "Drawing"
                    ' would collide with the fixed labels; such keys are skipped.
                    If Not RepHdr.ContainsKey(KvpRec.Key & ":") Then RepHdr.Add(KvpRec.Key & ":", KvpRec.Value)
                Next
            End If

            'Define the report table
            RepTbl = New DataTable
            RepFtr = New Dictionary(Of String, String)

            ' Fields listed here produce text, such as formatted bearings, azimuths and angles,
            ' the station string, the alignment name and the point number and description. Every
            ' other checked field becomes a Double column.
            Dim ColExc As New List(Of String) From {"SegBrgVal:", "AliFndSta:", "AliSelNam:", "PntFndNum:", "PntFndDes:", "CrvBegCen:", "CrvCenEnd:", "CrvChdBrg:", "SegAziVal:", "CrvIntAng:", "CrvDirBrg:"}
            For RowCnt As Integer = 0 To FldGrd.RowCount - 1
                ' Columns are added in grid order, so the first checked row with a given header
                ' wins. The later duplicate is unchecked in the grid itself, so that state is also
                ' saved when the form closes.
                If FldGrd.Item(1, RowCnt).Value = True AndAlso RepTbl.Columns.Contains(FldGrd.Item(2, RowCnt).Value) Then FldGrd.Item(1, RowCnt).Value = False
                If FldGrd.Item(1, RowCnt).Value = True Then
                    If ColExc.Contains(FldGrd.Item(0, RowCnt).Value) Then
                        ' Columns are named by the user's header text, and cells are later
                        ' addressed by that same name. A later checked field with the same header
                        ' as an earlier one is unchecked above.
                        RepTbl.Columns.Add(FldGrd.Item(2, RowCnt).Value, GetType(String))
                    Else
                        RepTbl.Columns.Add(FldGrd.Item(2, RowCnt).Value, GetType(Double))
                    End If
                End If
            Next

            'Process the Parcel Info
            Dim PIV As Parcels.ParcelInfo = Parcels.GetData(ParVal, False)
            ' If the parcel data is not valid, the browser is cleared and the method leaves before
            ' RepTit is set or the report is rendered.
            If PIV.ValPar Then
                Dim ParPly As Polyline = PIV.PlnObj
                RepFtr.Add("Area:", PIV.AreVal)
                RepFtr.Add("Perimeter:", PIV.PerVal)
                RepFtr.Add("Direction:", IIf(PIV.ClkWis, "Clockwise", "CounterClockwise"))

                'Get the polyline midpoints
                Dim MidPts As List(Of Point3d) = MidPoints(ParPly)
                Dim SegPts As List(Of Point3d) = Nothing
                Dim BulLst As List(Of Double) = Nothing
                SupExtPolyline.GetData(ParPly, SegPts, BulLst)
                ' Appending the first vertex closes the ring, so the last segment runs back to the
                ' start and the final point row repeats the first vertex.
                SegPts.Add(SegPts(0))

                'Process each Segment
                For SecCnt As Integer = 0 To SegPts.Count - 1
                    Dim SegPnt As Point3d = SegPts(SecCnt)

                    'Process Alignment Station/Offset/Aligment
                    Dim SegMat As Boolean = False
                    Dim SegSta As Double, SegOfs As Double
                    If AliLst.SelectedIndex > -1 Then
                        ' Northing (Y) is passed before easting (X).
                        If Alignments.StationOffset(AliInf.HorOid, SegPnt.Y, SegPnt.X, SegSta, SegOfs) Then
                            ' A vertex counts as on the alignment only when its absolute offset is
                            ' within the tolerance. With the default 250, an offset of -180
                            ' matches, while 300 leaves the station, offset and alignment cells
                            ' empty.
                            If Math.Abs(SegOfs) <= TolVal.Value Then SegMat = True
                        End If
                    End If

                    'Process the points (straight segments)
                    Dim PntRow As DataRow = RepTbl.Rows.Add

                    'Process the Fields
                    For FldCnt As Integer = 0 To FldGrd.RowCount - 1
                        ' Only checked fields are written; any field with no value for this row
                        ' leaves its cell as DBNull.
                        If FldGrd.Item(1, FldCnt).Value = True Then
                            Select Case FldGrd.Item(0, FldCnt).Value
                                Case "PntFndNum:", "PntFndDes:"
                                    For Each SvyPnt As SurveyPoint In SvyLst
                                        ' The search stops at the first survey point within 1e-8
                                        ' of the vertex, so when several points share a location,
                                        ' the earliest in SvyLst is reported.
                                        If PntEqual(SvyPnt.Location, SegPnt, False, 0.00000001) Then
                                            If FldGrd.Item(0, FldCnt).Value = "PntFndNum:" Then
                                                PntRow.Item(FldGrd.Item(2, FldCnt).Value) = SvyPnt.Point
                                            Else
                                                PntRow.Item(FldGrd.Item(2, FldCnt).Value) = SvyPnt.RawDescription
                                            End If
                                            Exit For
                                        End If
                                    Next
                                Case "ParPntNor:"
                                    PntRow.Item(FldGrd.Item(2, FldCnt).Value) = SegPnt.Y
                                Case "ParPntEas:"
                                    PntRow.Item(FldGrd.Item(2, FldCnt).Value) = SegPnt.X
                                Case "ParPntElv:"
                                    PntRow.Item(FldGrd.Item(2, FldCnt).Value) = SegPnt.Z
                                Case "AliFndSta:"
                                    ' The station is stored as a string formatted with
                                    ' MapDefault.AliStaFmt, which is why AliFndSta is in the text
                                    ' column list.
                                    If SegMat Then PntRow.Item(FldGrd.Item(2, FldCnt).Value) = SegSta.ToString(MapDefault.AliStaFmt)
                                Case "AliFndOfs:"
                                    If SegMat Then PntRow.Item(FldGrd.Item(2, FldCnt).Value) = SegOfs
                                Case "AliSelNam:"
                                    If SegMat Then PntRow.Item(FldGrd.Item(2, FldCnt).Value) = AliLst.Text
                            End Select
                        End If
                    Next

                    'Add the next segment if valid
                    If SecCnt < SegPts.Count - 1 Then
                        ' The bulge at index SecCnt belongs to the segment that starts at vertex
                        ' SecCnt.
                        Dim EndPnt As Point3d = SegPts(SecCnt + 1), SegBul As Double = BulLst(SecCnt)
                        Dim PntRow2 As DataRow = RepTbl.Rows.Add

                        'Set the segment info
                        For FldCnt As Integer = 0 To FldGrd.RowCount - 1
                            If FldGrd.Item(1, FldCnt).Value = True Then
                                ' Azimuth and distance use only the two endpoints, so for an arc
                                ' segment they describe the chord, not the curve.
                                Dim SegAzm As Double = SupExtMath.Azimuth(SegPnt, EndPnt), SegLen As Double = SupExtMath.Distance(SegPnt, EndPnt, False)
                                Select Case FldGrd.Item(0, FldCnt).Value
                                    Case "SegAziVal:" : PntRow2.Item(FldGrd.Item(2, FldCnt).Value) = FmtDmsAng(SegAzm, 0)
                                    Case "SegBrgVal:" : PntRow2.Item(FldGrd.Item(2, FldCnt).Value) = FmtBearing(SegAzm, 0, 0)
                                    Case "SegHorDis:" : PntRow2.Item(FldGrd.Item(2, FldCnt).Value) = SegLen
                                End Select
                            End If
                        Next

                        'Set the curve info
                        If SegBul <> 0 Then
                            Using SegArc As New CircularArc2d(SegPnt.To2D, MidPts(SecCnt).To2D, EndPnt.To2D)
                                For FldCnt As Integer = 0 To FldGrd.RowCount - 1
                                    If FldGrd.Item(1, FldCnt).Value = True Then
                                        Select Case FldGrd.Item(0, FldCnt).Value
                                            Case "CrvArcLen:" : PntRow2.Item(FldGrd.Item(2, FldCnt).Value) = SegArc.ArcLength()
                                            ' Bearing In runs from the segment start to the arc
                                            ' centre, and Bearing Out from the centre to the
                                            ' segment end.
                                            Case "CrvBegCen:" : PntRow2.Item(FldGrd.Item(2, FldCnt).Value) = FmtBearing(SupExtMath.Azimuth(SegPnt, SegArc.Center.To3d), 0, 0)
                                            Case "CrvBulFac:" : PntRow2.Item(FldGrd.Item(2, FldCnt).Value) = SegArc.BulgeFactor()
                                            Case "CrvCenEas:" : PntRow2.Item(FldGrd.Item(2, FldCnt).Value) = SegArc.Center.X
                                            Case "CrvCenNor:" : PntRow2.Item(FldGrd.Item(2, FldCnt).Value) = SegArc.Center.Y
                                            Case "CrvChdBrg:" : PntRow2.Item(FldGrd.Item(2, FldCnt).Value) = FmtBearing(SegArc.ChordAzimuth, 0, 0)
                                            Case "CrvDirBrg:" : PntRow2.Item(FldGrd.Item(2, FldCnt).Value) = FmtBearing(SegArc.CurveDirection, 0, 0)
                                            Case "CrvChdDis:" : PntRow2.Item(FldGrd.Item(2, FldCnt).Value) = SegArc.ChordDistance()
                                            Case "CrvExtVal:" : PntRow2.Item(FldGrd.Item(2, FldCnt).Value) = SegArc.ExternalDistance()
                                            ' InteriorAngle is converted from radians to degrees
                                            ' before DMS formatting.
                                            Case "CrvIntAng:" : PntRow2.Item(FldGrd.Item(2, FldCnt).Value) = FmtDmsAng(Rad2Deg(SegArc.InteriorAngle), 0)
                                            Case "CrvMidOrd:" : PntRow2.Item(FldGrd.Item(2, FldCnt).Value) = SegArc.MiddleOrdinate()
                                            Case "CrvRadVal:" : PntRow2.Item(FldGrd.Item(2, FldCnt).Value) = SegArc.Radius
                                            Case "CrvTanVal:" : PntRow2.Item(FldGrd.Item(2, FldCnt).Value) = SegArc.TangentLength()
                                            Case "CrvCenEnd:" : PntRow2.Item(FldGrd.Item(2, FldCnt).Value) = FmtBearing(SupExtMath.Azimuth(SegArc.Center.To3d, EndPnt), 0, 0)
                                        End Select
                                    End If
                                Next
                            End Using
                        End If

                        ParPly.Dispose()
                    End If
                Next
            Else
                ' Loading a blank page removes the previous parcel's report so it is not mistaken
                ' for the failed one.
                WebWin.Navigate("about:blank")
                MsgBox("Parcel Data Error", MsgBoxStyle.Exclamation, Me.Text)
                Exit Sub
            End If
        End Using

        ' The title is set only after a successful build, just before the report is rendered.
        RepTit = "Parcel: " & ParLst.Text
        SupExtWebBrowser.ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)

    End Sub

    ''' <summary>
    ''' The splitter panel widths, the tolerance and each field row are saved under the C3DTools key
    ''' and the ObjKey subkey.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        GenRegistry.RegPutValue("C3DTools", ObjKey, "HorSpl", Me.HorSpl.Panel1.Width)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "VerSpl", Me.VerSpl.Panel1.Width)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "TolVal", TolVal.Value)

        GenRegistry.RegPutValue("C3DTools", ObjKey, "FldCnt", Me.FldGrd.RowCount)
        For RowCnt As Integer = 0 To Me.FldGrd.RowCount - 1
            Dim RegKey As String = "Fld" & Format(RowCnt, "000")
            ' Each record is the key without its colon, then ¦, a 0 or 1, ¦, and the header.
            ' CInt(True) is -1 in VB, so Math.Abs turns it into 1. For example, a checked Northing
            ' row is saved as ParPntNor¦1¦Northing.
            Dim RegVal As String = FldGrd.Item(0, RowCnt).Value.ToString.Replace(":", "") & "¦" & Math.Abs(CInt(FldGrd.Item(1, RowCnt).Value)) & "¦" & FldGrd.Item(2, RowCnt).Value
            GenRegistry.RegPutValue("C3DTools", ObjKey, RegKey, RegVal)
        Next
    End Sub

    ''' <summary>
    ''' This works because MainForm_Shown turns on KeyPreview, which lets the form see keys before
    ''' its controls do.
    ''' </summary>
    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        If ActEdt.DarkTheme() Then SetDark(Me, AppSupport.AppUseBlu)

        ' The title gets the C3DTools prefix only when no debugger is attached.
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text

        'Set the font list
        For Each FF As FontFamily In FontFamily.Families
            HtmFnt.Items.Add(FF.Name)
        Next
        ' Each registry read falls back to the current panel width, and the tolerance falls back
        ' to 250.
        Me.HorSpl.SplitterDistance = GenRegistry.RegGetValue("C3DTools", ObjKey, "HorSpl", Me.HorSpl.Panel1.Width)
        Me.VerSpl.SplitterDistance = GenRegistry.RegGetValue("C3DTools", ObjKey, "VerSpl", Me.VerSpl.Panel1.Width)
        TolVal.Value = GenRegistry.RegGetValue("C3DTools", ObjKey, "TolVal", 250.0)

        'Get the fields
        Dim TmpFld As New Dictionary(Of String, String)
        Dim RegVal As String
        Dim FldVal() As String
        Dim FldCnt As Integer = GenRegistry.RegGetValue("C3DTools", ObjKey, "FldCnt", 0)
        ' Saved records are added before the defaults, and a default is added only when its key
        ' has no saved record. This way a saved check state and header override the built-in ones.
        For RowCnt As Integer = 0 To FldCnt - 1
            RegVal = GenRegistry.RegGetValue("C3DTools", ObjKey, "Fld" & Format(RowCnt, "000"), "")
            FldVal = RegVal.Split("¦")
            TmpFld.Add(FldVal(0), FldVal(1) & "¦" & FldVal(2))
        Next

        'Set the default fields
        Dim DefLst As New List(Of String)
        ' Defaults use the same key¦flag¦header format as saved records; only Northing, Easting,
        ' Bearing and Distance start checked.
        DefLst.Add("PntFndNum¦0¦Point")
        DefLst.Add("ParPntNor¦1¦Northing")
        DefLst.Add("ParPntEas¦1¦Easting")
        DefLst.Add("ParPntElv¦0¦Elevation")
        DefLst.Add("AliFndSta¦0¦Station")
        DefLst.Add("AliFndOfs¦0¦Offset")
        DefLst.Add("AliSelNam¦0¦Alignment")
        DefLst.Add("SegAziVal¦0¦Azimuth")
        DefLst.Add("SegBrgVal¦1¦Bearing")
        DefLst.Add("SegHorDis¦1¦Distance")
        DefLst.Add("CrvBegCen¦0¦Bearing In")
        DefLst.Add("CrvCenEnd¦0¦Bearing Out")
        DefLst.Add("CrvCenEas¦0¦CenterX")
        DefLst.Add("CrvCenNor¦0¦CenterY")
        DefLst.Add("CrvChdBrg¦0¦Chord Dir")
        DefLst.Add("CrvChdDis¦0¦Chord Dis")
        DefLst.Add("CrvDirBrg¦0¦Curve Dir")
        DefLst.Add("CrvBulFac¦0¦Bulge")
        DefLst.Add("CrvExtVal¦0¦External")
        DefLst.Add("CrvIntAng¦0¦IntAngle")
        DefLst.Add("CrvArcLen¦0¦Length")
        DefLst.Add("CrvMidOrd¦0¦MidOrd")
        DefLst.Add("CrvRadVal¦0¦Radius")
        DefLst.Add("CrvTanVal¦0¦Tangent")
        DefLst.Add("PntFndDes¦0¦Description")

        For Each DefFld As String In DefLst
            Dim DefSpl As List(Of String) = DefFld.Split("¦").ToList
            If Not TmpFld.ContainsKey(DefSpl(0)) Then
                TmpFld.Add(DefSpl(0), DefSpl(1) & "¦" & DefSpl(2))
            End If
        Next

        'Add the fields
        For Each KvpRec As KeyValuePair(Of String, String) In TmpFld
            Dim Fields As List(Of String) = KvpRec.Value.Split("¦").ToList
            ' The colon is added back so the key matches the Select Case labels in GenReport;
            ' CBool turns the saved "0" or "1" into the checkbox state.
            FldGrd.Rows.Add(KvpRec.Key & ":", CBool(Fields(0)), Fields(1))
        Next

        'Add the alignments and parcels
        Dim TheDb As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Using TmTrs As Transaction = TheDb.TransactionManager.StartTransaction
            ' The local AliLst and ParLst shadow the form's list controls, so the controls are
            ' reached through Me here.
            Dim AliLst As List(Of String) = Alignments.GetList()
            If AliLst.Count > 0 Then Me.AliLst.Items.AddRange(AliLst.ToArray)
            Dim ParLst As List(Of String) = Parcels.List()
            If ParLst.Count > 0 Then Me.ParLst.Items.AddRange(ParLst.ToArray)
            ' Survey points are read only here, so points added to the drawing later appear only
            ' after the form is reopened.
            SvyLst = Points.GetAll
        End Using

        'Return the web control values
        HtmBdr.Checked = SupExtWebBrowser.ReportBorder(WebWin)
        HtmFnt.Text = SupExtWebBrowser.ReportFont(WebWin)
        ' Size and padding are stored from 1, so the combo index is the value minus one; the
        ' decimal count is used as the index directly.
        HtmSiz.SelectedIndex = SupExtWebBrowser.ReportSize(WebWin) - 1
        HtmPad.SelectedIndex = SupExtWebBrowser.ReportPadding(WebWin) - 1
        NumDec.SelectedIndex = SupExtWebBrowser.ReportDecimals(WebWin)
        UseCom.Checked = SupExtWebBrowser.ReportCommas(WebWin)

        Me.IsInit = False
    End Sub


    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' DoEvents lets the form paint before the first report is built.
        DoEvents()

        ' Selecting the first parcel raises ParLst_SelectedIndexChanged, which builds the first
        ' report.
        If ParLst.Items.Count > 0 Then Me.ParLst.SelectedIndex = 0
        ' Clearing the current cell removes the grid's initial selection highlight.
        FldGrd.CurrentCell = Nothing
        Me.KeyPreview = True

    End Sub

    Private Sub ParLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ParLst.SelectedIndexChanged
        GenReport()
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ActEdt.ShowHelp(ObjKey)
    End Sub

    ''' <summary>
    ''' The export buttons act on the page already rendered in WebWin, so they always carry the last
    ''' report that was generated.
    ''' </summary>
    Private Sub TbrBro_Click(sender As Object, e As EventArgs) Handles TbrBro.Click
        SupExtWebBrowser.SendToBrowser(WebWin)
    End Sub

    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
        SupExtWebBrowser.SendToClipboard(WebWin)
    End Sub

    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
        SupExtWebBrowser.SendToExcel(WebWin)
    End Sub

    Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click
        WebWin.ShowSaveAsDialog()
    End Sub

    Private Sub TbrMtx_Click(sender As Object, e As EventArgs) Handles TbrMtx.Click
        SupExtWebBrowser.SendToMtext(WebWin)
    End Sub

    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
        SupExtWebBrowser.SendToWord(WebWin)
    End Sub

    ''' <summary>
    ''' Each style handler stores its setting and then re-renders the cached report parts without
    ''' reading the drawing again.
    ''' </summary>
    Private Sub HtmBdr_CheckedChanged(sender As Object, e As EventArgs) Handles HtmBdr.CheckedChanged
        If Not IsInit Then
            SupExtWebBrowser.SetReportBorder(WebWin, HtmBdr.Checked)
            SupExtWebBrowser.ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)
        End If
    End Sub

    Private Sub HtmFnt_SelectedIndexChanged(sender As Object, e As EventArgs) Handles HtmFnt.SelectedIndexChanged
        If Not IsInit Then
            SupExtWebBrowser.SetReportFont(WebWin, HtmFnt.Text)
            SupExtWebBrowser.ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)
        End If
    End Sub

    Private Sub HtmPad_SelectedIndexChanged(sender As Object, e As EventArgs) Handles HtmPad.SelectedIndexChanged
        If Not IsInit Then
            SupExtWebBrowser.SetReportPadding(WebWin, CInt(HtmPad.Text))
            SupExtWebBrowser.ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)
        End If
    End Sub

    Private Sub HtmSiz_SelectedIndexChanged(sender As Object, e As EventArgs) Handles HtmSiz.SelectedIndexChanged
        If Not IsInit Then
            ' The size is taken from the first character of the item text, so an item starting
            ' with "3" gives size 3; only one digit is read.
            SupExtWebBrowser.SetReportSize(WebWin, CInt(HtmSiz.Text.Substring(0, 1)))
            SupExtWebBrowser.ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)
        End If
    End Sub

    Private Sub NumDec_SelectedIndexChanged(sender As Object, e As EventArgs) Handles NumDec.SelectedIndexChanged
        If Not IsInit Then
            SupExtWebBrowser.SetReportDecimals(WebWin, CInt(NumDec.Text))
            SupExtWebBrowser.ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)
        End If
    End Sub

    Private Sub UseCom_CheckedChanged(sender As Object, e As EventArgs) Handles UseCom.CheckedChanged
        If Not IsInit Then
            SupExtWebBrowser.SetReportCommas(WebWin, UseCom.Checked)
            SupExtWebBrowser.ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)
        End If
    End Sub


End Class
