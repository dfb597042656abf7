Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Windows.Forms
Imports DotNetSupp

''' <summary>
''' Figure details report (FigDetRep): for the chosen figure one row per vertex (point values)
''' followed by a row for the segment to the next vertex (segment and curve values), with the
''' figure's lengths and area as footer. Built on the ParDetReport template.
''' </summary>
Public Class FigDetReport

#Region "Private Data"

    ''' <summary>
    ''' Stays True while Load fills the controls, so the NumDec and FigLst change handlers do not
    ''' build a report before the form is ready.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' The last built title, header, table and footer are kept, so a change of decimals can be
    ''' shown again without reading the drawing; RepTbl is Nothing until the first GenReport.
    ''' </summary>
    Private RepTit As String = ""
    Private RepHdr As Dictionary(Of String, String)
    Private RepTbl As DataTable
    Private RepFtr As Dictionary(Of String, String)
    ''' <summary>
    ''' List text (name and handle) to figure id; loaded once in Load.
    ''' </summary>
    Private FigDic As New Dictionary(Of String, ObjectId)
    Private ObjKey As String = "FigDetRep"
    ''' <summary>
    ''' Fields whose values are text; all others are numbers.
    ''' </summary>
    Private ColExc As New List(Of String) From {"SegBrgVal:", "SegAziVal:"}

#End Region

#Region "Grid Events"

    ''' <summary>
    ''' The order of the field grid rows sets the order of the report columns, so each move rebuilds
    ''' the report when a figure is selected.
    ''' </summary>
    Private Sub FldBot_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FldBot.Click
        SupExtDataGrid.MoveRowsToBottom(Me.FldGrd)
        If FigLst.SelectedIndex > -1 Then GenReport()
    End Sub

    Private Sub FldDnn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FldDnn.Click
        SupExtDataGrid.MoveRowsDown(Me.FldGrd)
        If FigLst.SelectedIndex > -1 Then GenReport()
    End Sub

    Private Sub FldTop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FldTop.Click
        SupExtDataGrid.MoveRowsToTop(Me.FldGrd)
        If FigLst.SelectedIndex > -1 Then GenReport()
    End Sub

    Private Sub FldUpp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FldUpp.Click
        SupExtDataGrid.MoveRowsUp(Me.FldGrd)
        If FigLst.SelectedIndex > -1 Then GenReport()
    End Sub

    ''' <summary>
    ''' Commits a check box change at once, so ticking a field updates the report without the user
    ''' first leaving the cell.
    ''' </summary>
    Private Sub FldGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FldGrd.CurrentCellDirtyStateChanged
        If FldGrd.IsCurrentCellDirty Then
            FldGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
            If FigLst.SelectedIndex > -1 Then GenReport()
        End If
    End Sub

#End Region

#Region "Report"

    ''' <summary>
    ''' Rebuilds the table for the selected figure. Station is the plan distance along the figure
    ''' from its first vertex; grade is the elevation change over the plan length in percent.
    ''' </summary>
    Private Sub GenReport()

        RepTit = "Figure: " & FigLst.Text
        RepHdr = New Dictionary(Of String, String)
        RepHdr.Add("Figure:", FigLst.Text)
        RepHdr.Add("Drawing:", SupExtEditor.DwgFull(SupExtEditor.ActEdt))
        RepHdr.Add("Date/Time:", Format(Now, "Long Date") & "  " & Format(Now, "Long Time"))
        RepTbl = New DataTable
        RepFtr = New Dictionary(Of String, String)

        ' Field grid columns are 0 the key with a colon, 1 the shown flag and 2 the caption; the
        ' caption becomes the DataTable column name, so two shown fields must not share a caption.
        For RowCnt As Integer = 0 To FldGrd.RowCount - 1
            If FldGrd.Item(1, RowCnt).Value = True Then
                If ColExc.Contains(FldGrd.Item(0, RowCnt).Value) Then
                    RepTbl.Columns.Add(FldGrd.Item(2, RowCnt).Value, GetType(String))
                Else
                    RepTbl.Columns.Add(FldGrd.Item(2, RowCnt).Value, GetType(Double))
                End If
            End If
        Next

        Using CurTrs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' FigLst.Text is the list text, which is the FigDic key.
            Dim FigEnt As Entity = CurTrs.GetObject(FigDic(FigLst.Text), OpenMode.ForRead)
            Dim VtxLst As List(Of Vertex3d) = GenFigures.GetData(FigEnt)
            Dim PrpDic As Dictionary(Of String, Object) = GenFigures.GetProperties(FigEnt)
            Dim StaVal As Double = 0.0#
            ' Each vertex gives a point row and, except for the last, a segment row for the way to
            ' the next vertex, so n vertices give 2n - 1 rows.
            For VtxInd As Integer = 0 To VtxLst.Count - 1
                Dim VtxPnt As Point3d = VtxLst.Item(VtxInd).Point
                Dim PntRow As DataRow = RepTbl.Rows.Add
                For FldCnt As Integer = 0 To FldGrd.RowCount - 1
                    If FldGrd.Item(1, FldCnt).Value = True Then
                        Select Case FldGrd.Item(0, FldCnt).Value
                            Case "VtxNum:" : PntRow.Item(FldGrd.Item(2, FldCnt).Value) = VtxInd + 1
                            ' Northing is taken from Y and Easting from X.
                            Case "VtxNor:" : PntRow.Item(FldGrd.Item(2, FldCnt).Value) = VtxPnt.Y
                            Case "VtxEas:" : PntRow.Item(FldGrd.Item(2, FldCnt).Value) = VtxPnt.X
                            Case "VtxElv:" : PntRow.Item(FldGrd.Item(2, FldCnt).Value) = VtxPnt.Z
                            ' The station is written before the segment length is added, so the
                            ' first vertex is at 0.
                            Case "VtxSta:" : PntRow.Item(FldGrd.Item(2, FldCnt).Value) = StaVal
                        End Select
                    End If
                Next
                If VtxInd < VtxLst.Count - 1 Then
                    Dim EndPnt As Point3d = VtxLst.Item(VtxInd + 1).Point
                    ' The bulge stored on the start vertex describes the segment to the next
                    ' vertex; 0 means a straight segment.
                    Dim SegBul As Double = VtxLst.Item(VtxInd).Bulge
                    Dim SegAzm As Double = SupExtMath.Azimuth(VtxPnt, EndPnt)
                    ' This length, which is given the bulge, serves as the horizontal distance, as
                    ' the base for slope and grade, and as the station increment.
                    Dim SegLen As Double = SupExtMath.Distance(VtxPnt, EndPnt, SegBul)
                    Dim SegRow As DataRow = RepTbl.Rows.Add
                    For FldCnt As Integer = 0 To FldGrd.RowCount - 1
                        If FldGrd.Item(1, FldCnt).Value = True Then
                            Select Case FldGrd.Item(0, FldCnt).Value
                                Case "SegAziVal:" : SegRow.Item(FldGrd.Item(2, FldCnt).Value) = GenFormat.FmtDmsAng(SegAzm, 0)
                                Case "SegBrgVal:" : SegRow.Item(FldGrd.Item(2, FldCnt).Value) = GenFormat.FmtBearing(SegAzm, 0, 0)
                                Case "SegHorDis:" : SegRow.Item(FldGrd.Item(2, FldCnt).Value) = SegLen
                                ' Example: a plan length of 30 with a rise of 4 gives a slope
                                ' distance of sqrt(900 + 16), about 30.27.
                                Case "SegSlpDis:" : SegRow.Item(FldGrd.Item(2, FldCnt).Value) = Math.Sqrt(SegLen * SegLen + (EndPnt.Z - VtxPnt.Z) ^ 2)
                                ' Example: a fall of 1.5 over 50 gives -3; a zero-length segment
                                ' leaves the grade cell empty.
                                Case "SegGrdVal:" : If SegLen > 0 Then SegRow.Item(FldGrd.Item(2, FldCnt).Value) = (EndPnt.Z - VtxPnt.Z) / SegLen * 100.0#
                                ' Example: a chord of 20 with bulge 1 (a half circle) gives 20 / 2
                                ' / sin(2 atan 1) = 10 / sin(90°) = 10; Abs removes the sign that
                                ' the bulge carries for the turn direction, and straight segments
                                ' leave the cell empty.
                                Case "CrvRadVal:"
                                    ' Radius from chord and bulge: half chord over sin(2 atan(bulge)).
                                    If SegBul <> 0 Then SegRow.Item(FldGrd.Item(2, FldCnt).Value) = Math.Abs(SupExtMath.Distance(VtxPnt, EndPnt, False) / 2.0# / Math.Sin(Math.Atan(Math.Abs(SegBul)) * 2.0#))
                                Case "CrvBulFac:" : If SegBul <> 0 Then SegRow.Item(FldGrd.Item(2, FldCnt).Value) = SegBul
                            End Select
                        End If
                    Next
                    ' The station grows only after the segment row is written, so the next vertex
                    ' row shows the distance up to itself.
                    StaVal += SegLen
                End If
            Next
            ' Footer values are formatted as text with the report's current decimal count, while
            ' the table cells stay Double.
            RepFtr.Add("2D Length:", CDbl(PrpDic("LenFlt")).ToString(GenFormat.FormatStr(SupExtWebBrowser.ReportDecimals(WebWin), False)))
            RepFtr.Add("3D Length:", CDbl(PrpDic("LenSlp")).ToString(GenFormat.FormatStr(SupExtWebBrowser.ReportDecimals(WebWin), False)))
            ' Area is added only when the figure's properties mark it as closed.
            If CBool(PrpDic("FigCls")) Then RepFtr.Add("Area:", CDbl(PrpDic("AreFlt")).ToString(GenFormat.FormatStr(SupExtWebBrowser.ReportDecimals(WebWin), False)))
            RepFtr.Add("Vertices:", CStr(VtxLst.Count))
        End Using

        SupExtWebBrowser.ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)

    End Sub

#End Region

#Region "Form Events"

    ''' <summary>
    ''' Each grid row is saved in its current order as Fld000, Fld001 and so on, as
    ''' "key¦flag¦caption" with the colon removed; a checked cell converts to -1 in VB, so Abs
    ''' stores 1.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        GenRegistry.RegPutValue("C3DTools", ObjKey, "FldCnt", Me.FldGrd.RowCount)
        For RowCnt As Integer = 0 To Me.FldGrd.RowCount - 1
            Dim RegVal As String = FldGrd.Item(0, RowCnt).Value.ToString.Replace(":", "") & "¦" & Math.Abs(CInt(FldGrd.Item(1, RowCnt).Value)) & "¦" & FldGrd.Item(2, RowCnt).Value
            GenRegistry.RegPutValue("C3DTools", ObjKey, "Fld" & Format(RowCnt, "000"), RegVal)
        Next
    End Sub

    ''' <summary>
    ''' Works from anywhere on the form only after Shown sets KeyPreview.
    ''' </summary>
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text
        VerSpl.SplitterDistance = 240

        'Get the saved fields, then add the defaults not saved
        Dim TmpFld As New Dictionary(Of String, String)
        ' Saved fields are read first, then any default field not among them is added; a saved
        ' entry that does not split into three parts, or repeats a key, is skipped.
        Dim FldCnt As Integer = GenRegistry.RegGetValue("C3DTools", ObjKey, "FldCnt", 0)
        For RowCnt As Integer = 0 To FldCnt - 1
            Dim FldVal() As String = CStr(GenRegistry.RegGetValue("C3DTools", ObjKey, "Fld" & Format(RowCnt, "000"), "")).Split("¦")
            If FldVal.Length = 3 AndAlso Not TmpFld.ContainsKey(FldVal(0)) Then TmpFld.Add(FldVal(0), FldVal(1) & "¦" & FldVal(2))
        Next
        ' Each default is "key¦flag¦caption"; flag 1 makes the field shown in the report by
        ' default.
        Dim DefLst As New List(Of String) From {
            "VtxNum¦1¦Vertex", "VtxNor¦1¦Northing", "VtxEas¦1¦Easting", "VtxElv¦1¦Elevation", "VtxSta¦1¦Station",
            "SegAziVal¦0¦Azimuth", "SegBrgVal¦1¦Bearing", "SegHorDis¦1¦Distance", "SegSlpDis¦0¦Slope Dis", "SegGrdVal¦1¦Grade",
            "CrvRadVal¦0¦Radius", "CrvBulFac¦0¦Bulge"}
        For Each DefFld As String In DefLst
            Dim DefSpl() As String = DefFld.Split("¦")
            If Not TmpFld.ContainsKey(DefSpl(0)) Then TmpFld.Add(DefSpl(0), DefSpl(1) & "¦" & DefSpl(2))
        Next
        For Each KvpRec As KeyValuePair(Of String, String) In TmpFld
            Dim Fields() As String = KvpRec.Value.Split("¦")
            ' The colon is added back because GenReport's Select Case cases match keys ending in
            ' ":".
            FldGrd.Rows.Add(KvpRec.Key & ":", CBool(Fields(0)), Fields(1))
        Next

        'Add the figures of model space
        FigDic = FigSumReport.FigureList()
        FigLst.Items.AddRange(FigDic.Keys.ToArray)

        ' Set while IsInit is still True, so NumDec_SelectedIndexChanged does not store the value
        ' again or redraw.
        NumDec.SelectedIndex = SupExtWebBrowser.ReportDecimals(WebWin)
        Me.IsInit = False

    End Sub

    ''' <summary>
    ''' Selecting the first figure here runs the first GenReport through
    ''' FigLst_SelectedIndexChanged, since Load has already set IsInit to False.
    ''' </summary>
    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        GenSystem.DoEvents()
        If FigLst.Items.Count > 0 Then FigLst.SelectedIndex = 0
        ' Clears the field grid's current cell so the first key press is not taken as an edit
        ' there.
        FldGrd.CurrentCell = Nothing
        Me.KeyPreview = True
    End Sub

    Private Sub FigLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FigLst.SelectedIndexChanged
        If Not IsInit And FigLst.SelectedIndex > -1 Then GenReport()
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

#End Region

#Region "Output"

    Private Sub TbrBro_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrBro.Click
        SupExtWebBrowser.SendToBrowser(WebWin)
    End Sub

    Private Sub TbrCpy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        SupExtWebBrowser.SendToClipboard(WebWin)
    End Sub

    Private Sub TbrExl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        SupExtWebBrowser.SendToExcel(WebWin)
    End Sub

    Private Sub TbrMtx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrMtx.Click
        SupExtWebBrowser.SendToMtext(WebWin)
    End Sub

    Private Sub TbrSav_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrSav.Click
        WebWin.ShowSaveAsDialog()
    End Sub

    Private Sub TbrWrd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        SupExtWebBrowser.SendToWord(WebWin)
    End Sub

    ''' <summary>
    ''' Stores the new decimal count and draws the kept report again; only the display format
    ''' changes, not the numbers in RepTbl.
    ''' </summary>
    Private Sub NumDec_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumDec.SelectedIndexChanged
        If Not IsInit Then
            SupExtWebBrowser.SetReportDecimals(WebWin, CInt(NumDec.Text))
            If RepTbl IsNot Nothing Then SupExtWebBrowser.ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, RepFtr)
        End If
    End Sub

#End Region

End Class
