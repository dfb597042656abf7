' Builds a report of the Civil 3D catchments in the active drawing, shows it in a web view and
' passes it on through the SupExtWebBrowser send methods, a drawing table or a file. On load the
' form gathers every catchment into CatDic and the name list, reads chosen Property Inspector
' values for each into MasDic, and fills the field grid from saved settings merged with built-in
' defaults. GenReport turns the checked grid rows into DataTable columns, explodes each selected
' catchment to recover its boundary and flow-path points, writes one row per catchment and hands
' title, header and table to ReportGenerate. Grid moves, check and header edits and the generate
' button rerun GenReport, while the HTML option controls only re-render the stored table and are
' held back by IsInit. Field choices, splitter widths and the subtotal flag are written with
' RegPutValue on close and read back with RegGetValue on load.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Internal.PropertyInspector
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles

Imports System.Runtime.InteropServices

Imports DotNetSupp

Imports acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

''' <summary>
''' Form whose state is filled once in MainForm_Load and then read by every GenReport call; the
''' report fields RepTit, RepHdr and RepTbl keep the last build so the HTML option handlers can
''' render it again without touching the drawing.
''' </summary>
Public Class SurCatchReport

    'Private Data
    Private IsInit As Boolean = True

    'Report Private Data
    Private RepTit As String = ""
    ''' <summary>
    ''' Label/value pairs for the report header, rebuilt on each GenReport with the drawing path and
    ''' the time of the build.
    ''' </summary>
    Private RepHdr As Dictionary(Of String, String)
    ''' <summary>
    ''' Last built report table; stays Nothing until GenReport first runs, which TbrExp_Click checks
    ''' before exporting.
    ''' </summary>
    Private RepTbl As System.Data.DataTable

    ''' <summary>
    ''' Field keys, each with its trailing colon, whose columns are typed Integer; StrLst holds the
    ''' String-typed keys, and any key in neither list gets a Double column.
    ''' </summary>
    Private IntLst As New List(Of String)
    Private StrLst As New List(Of String)

    ''' <summary>
    ''' This is keyed by catchment name; a repeated name gets a numbered suffix at load.
    ''' </summary>
    Private CatDic As New Dictionary(Of String, ObjectId)
    ''' <summary>
    ''' Declared but not read or written anywhere in this class.
    ''' </summary>
    Private FloDic As New Dictionary(Of String, List(Of Point3d))
    ''' <summary>
    ''' Per catchment (same keys as CatDic), the Property Inspector values kept in MainForm_Load
    ''' under short keys such as "CatGrpNam"; a catchment whose IUnknown pointer came back zero has
    ''' no entry here.
    ''' </summary>
    Private MasDic As New Dictionary(Of String, Dictionary(Of String, String))

    '################################################################################
    '
    Private ObjKey As String = "CivCatRep"
    '
    '################################################################################

#Region "FldTrackBar Event Handlers"

    ''' <summary>
    ''' Each move button reorders the selected field grid rows, then rebuilds the report so the
    ''' column order follows the grid; with no catchment selected only the grid changes.
    ''' </summary>
    Private Sub FldBot_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FldBot.Click

        MoveRowsToBottom(FldGrd)

        If CatLst.SelectedIndex > -1 Then GenReport()

    End Sub

    Private Sub FldDnn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FldDnn.Click

        MoveRowsDown(FldGrd)

        If CatLst.SelectedIndex > -1 Then GenReport()

    End Sub

    Private Sub FldTop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FldTop.Click

        MoveRowsToTop(FldGrd)

        If CatLst.SelectedIndex > -1 Then GenReport()

    End Sub

    Private Sub FldUpp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FldUpp.Click

        MoveRowsUp(FldGrd)

        If CatLst.SelectedIndex > -1 Then GenReport()

    End Sub

#End Region

#Region "FldGrid Event Handlers"

    ''' <summary>
    ''' Raising IsInit for the length of a cell edit stops the HTML option handlers from rendering
    ''' until CellEndEdit clears it again.
    ''' </summary>
    Private Sub FldGrd_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles FldGrd.CellBeginEdit

        IsInit = True

    End Sub

    ''' <summary>
    ''' Ending an edit, such as renaming a column header in the third cell, rebuilds the report so
    ''' the new header text is used.
    ''' </summary>
    Private Sub FldGrd_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles FldGrd.CellEndEdit

        IsInit = False

        If CatLst.SelectedIndex > -1 Then GenReport()

    End Sub

    ''' <summary>
    ''' A check box cell stays dirty until the user leaves it, so without this handler ticking a
    ''' field would not change the report until another cell was chosen.
    ''' </summary>
    Private Sub FldGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FldGrd.CurrentCellDirtyStateChanged

        If Not FldGrd.IsCurrentCellDirty Then Exit Sub

        ' Only check box columns are committed here; text cells keep their normal edit flow and
        ' are handled by CellEndEdit.
        If FldGrd.Columns(FldGrd.CurrentCell.ColumnIndex).CellType Is GetType(DataGridViewCheckBoxCell) Then

            'Commit the current cell so the change notification is sent to your code
            FldGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
            If CatLst.SelectedIndex > -1 Then GenReport()

        End If

    End Sub

#End Region

#Region "Form Methods"

    ''' <summary>
    ''' Rebuilds RepHdr and RepTbl from the field grid and the selected catchments, then renders
    ''' them; the list and grid are disabled while it runs because DoEvents is called during the
    ''' loop and would otherwise let new clicks start another build.
    ''' </summary>
    Private Sub GenReport()

        CatLst.Enabled = False
        FldGrd.Enabled = False
        CatLst.Cursor = Cursors.WaitCursor
        FldGrd.Cursor = Cursors.WaitCursor
        ' FmtStr comes from the decimal pull-down and is used for every number written as text in
        ' this build, so the whole table shares one precision.
        Dim FmtStr As String = FormatStr(CInt(NumDec.Text), False)

        ' The header is recreated on each call, so the date/time shows when this report was built,
        ' not when the form opened.
        RepHdr = New Dictionary(Of String, String)
        RepHdr.Add("Drawing:", DwgFull(ActEdt))
        RepHdr.Add("Date/Time:", Format(Now(), "Long Date") & "  " & Format(Now(), "Long Time"))

        ' The first column is always "Name"; the rest follow the order of the checked rows in the
        ' field grid.
        RepTbl = New System.Data.DataTable
        RepTbl.Columns.Add("Name", GetType(String))
        Dim ColDic As New Dictionary(Of Integer, String)
        ' Grid columns are 0 = key with colon, 1 = shown check box, 2 = header text; only checked
        ' rows become report columns.
        For J As Integer = 0 To FldGrd.RowCount - 1
            If FldGrd(1, J).Value = True Then
                Dim FldKey As String = FldGrd(0, J).Value
                Dim FldHdr As String = FldGrd(2, J).Value
                Dim HdrNum As Integer = 1
                ' Header texts become column names and must be unique; e.g. two rows both headed
                ' "Area" give "Area" and "Area (2)", and a header of "Name" becomes "Name (2)"
                ' because the first column already holds that name.
                While RepTbl.Columns.Contains(FldHdr)
                    HdrNum += 1
                    FldHdr = FldGrd(2, J).Value & " (" & HdrNum & ")"
                End While
                ' ColDic maps the grid row index to the final, possibly suffixed, column name so
                ' the row-filling loop below writes into the same column that was created here.
                ColDic.Add(J, FldHdr)
                If StrLst.Contains(FldKey) Then
                    ' Column names are the header texts; a header already in use gets a numbered
                    ' suffix.
                    RepTbl.Columns.Add(FldHdr, GetType(String))
                ElseIf IntLst.Contains(FldKey) Then
                    RepTbl.Columns.Add(FldHdr, GetType(Integer))
                Else
                    RepTbl.Columns.Add(FldHdr, GetType(Double))
                End If
            End If
        Next

        ' This transaction is never committed, so disposing it at the end of the Using block rolls
        ' back anything opened through it; the report only reads the drawing.
        Using ActDbs.TransactionManager.StartTransaction
            With ModelSpace(ActDbs, OpenMode.ForWrite)
                For I As Integer = 0 To CatLst.SelectedItems.Count - 1
                    Dim ObjNam As String = CatLst.SelectedItems(I)
                    StaLab.Text = "Evaluating (" & ObjNam & ") ... "
                    GenSystem.DoEvents()
                    ' Selected list items are the possibly suffixed names from MainForm_Load,
                    ' which is why the lookup goes through CatDic and not through the catchment's
                    ' own name.
                    Dim ObjId As ObjectId = CatDic(ObjNam)
                    If ObjId.IsValid Then
                        Dim ObjEnt As Catchment = ObjId.GetObject(OpenMode.ForRead)
                        Dim ObjBndSrf As New List(Of Point3d)
                        Dim ObjFloSeg As New List(Of Point3d)
                        Dim ObjMasDic As Dictionary(Of String, String) = Nothing
                        ' Falls back to an empty dictionary so the property cases below simply
                        ' leave their cells empty when no values were read for this catchment.
                        If Not MasDic.TryGetValue(ObjNam, ObjMasDic) Then ObjMasDic = New Dictionary(Of String, String)
                        Dim ObjLabStr As String = ""
                        '
                        Dim IdsLab As ObjectIdCollection = ObjEnt.GetAvailableFlowSegmentLabelIds
                        For Each ObjLabId As ObjectId In IdsLab
                            Dim Label As FlowSegmentLabel = ObjLabId.GetObject(OpenMode.ForRead)
                            Dim labstr As String = AeccLabelText(Label)
                            ' Double spaces inside a label's text are turned into line breaks, so
                            ' a label reading "A  B" adds two lines, "A" and "B".
                            ObjLabStr &= IIf(GenStrings.IsValid(ObjLabStr), vbCrLf, "") & labstr.Replace("  ", vbCrLf)
                        Next
                        ' The exploded pieces exist only in memory; this nested transaction is
                        ' aborted after use so nothing made while walking them is kept.
                        Using AbtTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                            Dim ObjCol As New DBObjectCollection
                            ' The catchment explodes to a collection whose first item is taken as
                            ' a block reference; exploding that again gives the polylines that
                            ' carry the boundary and the flow path.
                            ObjEnt.Explode(ObjCol)
                            Using BlkRef As BlockReference = ObjCol(0)
                                Dim ObjVis As New DBObjectCollection
                                BlkRef.Explode(ObjVis)
                                For Each DBO As DBObject In ObjVis
                                    If TypeOf (DBO) Is Polyline Then
                                        Using ObjPln As Polyline = DBO
                                            ' Among 2D polylines the first closed one is taken as
                                            ' the boundary and the first open one as the flow
                                            ' path; later ones of the same kind are ignored.
                                            If ObjPln.Closed And ObjBndSrf.Count = 0 Then
                                                ObjBndSrf = SupExtEntity.Points(ObjPln, 0)
                                            ElseIf Not ObjPln.Closed And ObjFloSeg.Count = 0 Then
                                                ObjFloSeg = SupExtEntity.Points(ObjPln, 0)
                                            End If
                                        End Using
                                    ElseIf TypeOf (DBO) Is Polyline3d Then
                                        Using ObjP3d As Polyline3d = DBO
                                            ' 3D polylines are not guarded by a count check, so
                                            ' the last closed or open one met replaces any points
                                            ' already taken, including points taken from a 2D
                                            ' polyline.
                                            If ObjP3d.Closed Then
                                                ObjBndSrf = SupExtEntity.Points(ObjP3d, 0)
                                            Else
                                                ObjFloSeg = SupExtEntity.Points(ObjP3d, 0)
                                            End If
                                        End Using
                                    End If
                                    ' Every exploded piece is disposed here, including those that
                                    ' are neither kind of polyline.
                                    DBO.Dispose()
                                Next
                            End Using
                            ' Rolls back the nested transaction so the database is left as it was
                            ' before the explode.
                            AbtTrn.Abort()
                        End Using

                        ' One row per selected catchment, even when no field is checked; fields
                        ' not handled below, or with no stored value, stay DBNull.
                        Dim ObjDatRow As System.Data.DataRow = RepTbl.Rows.Add
                        ObjDatRow("Name") = ObjEnt.Name
                        For J As Integer = 0 To FldGrd.RowCount - 1
                            If FldGrd(1, J).Value = True Then
                                Dim FldKey As String = FldGrd(0, J).Value
                                Dim FldHdr As String = ColDic(J)
                                Select Case FldKey
                                    Case "CatAreAcr:"
                                        ' Area in drawing units squared divided by 43,560 square
                                        ' feet per acre, giving acres only when the drawing is in
                                        ' feet; e.g. 87,120 gives 2. Abs is taken because the
                                        ' computed area can come out negative depending on the
                                        ' boundary's point order.
                                        ObjDatRow(FldHdr) = DivideBy(Math.Abs(SupExtPoint3d.Area(ObjBndSrf)), 43560).ToString(FmtStr)
                                    Case "CatAreSqm:"
                                        ' Same boundary area divided by 27,878,400 (5,280 squared,
                                        ' the square feet in a square mile); e.g. 13,939,200 gives
                                        ' 0.5.
                                        ObjDatRow(FldHdr) = DivideBy(Math.Abs(SupExtPoint3d.Area(ObjBndSrf)), 27878400).ToString(FmtStr)
                                    Case "CatAreVal:"
                                        ' Raw area in drawing units; an empty boundary list goes
                                        ' to SupExtPoint3d.Area with no point to measure.
                                        ObjDatRow(FldHdr) = Math.Abs(SupExtPoint3d.Area(ObjBndSrf)).ToString(FmtStr)
                                    Case "CatBndCnt:"
                                        ' Number of boundary vertices taken from the exploded
                                        ' boundary polyline; this key is in IntLst, so its column
                                        ' is Integer.
                                        ObjDatRow(FldHdr) = ObjBndSrf.Count
                                    Case "CatBndCrd:"
                                        Dim ObjValStr As String = ""
                                        For Each Pnt As Point3d In ObjBndSrf
                                            ' Each point becomes one line as N:Y E:X Z:Z, northing
                                            ' first; e.g. X=1000, Y=2000, Z=50 gives "N:2000
                                            ' E:1000 Z:50" with FmtStr decimals.
                                            ObjValStr &= IIf(ObjValStr.Length > 0, vbCrLf, "") & _
                                                            "N:" & Pnt.Y.ToString(FmtStr) & " E:" & _
                                                                   Pnt.X.ToString(FmtStr) & " Z:" & _
                                                                   Pnt.Z.ToString(FmtStr)
                                        Next
                                        ObjDatRow(FldHdr) = ObjValStr
                                    Case "CatDesVal:"
                                        ObjDatRow(FldHdr) = ObjEnt.Description
                                    Case "CatDisPnt:"
                                        ' The discharge point string was already formatted by
                                        ' FormatPoint in MainForm_Load with three decimals, not
                                        ' with FmtStr.
                                        If ObjMasDic.ContainsKey("CatDisPnt") Then
                                            ObjDatRow(FldHdr) = ObjMasDic("CatDisPnt")
                                        End If
                                    Case "CatFloCrd:"
                                        Dim ObjValStr As String = ""
                                        For Each Pnt As Point3d In ObjFloSeg
                                            ObjValStr &= IIf(ObjValStr.Length > 0, vbCrLf, "") & _
                                                                "N:" & Pnt.Y.ToString(FmtStr) & " E:" & _
                                                                       Pnt.X.ToString(FmtStr) & " Z:" & _
                                                                       Pnt.Z.ToString(FmtStr)
                                        Next
                                        ObjDatRow(FldHdr) = ObjValStr
                                    Case "CatFloFlt:"
                                        ' The flow-path measures differ only in the Boolean given
                                        ' to SupExtPoint3d.Length: False fills the column headed
                                        ' FlowLen2D by default and True the one headed FlowLen3D.
                                        ObjDatRow(FldHdr) = SupExtPoint3d.Length(ObjFloSeg, False).ToString(FmtStr)
                                    Case "CatFloSlp:"
                                        ' An empty flow list, when the explode gave no open
                                        ' polyline, is passed to Length as is.
                                        ObjDatRow(FldHdr) = SupExtPoint3d.Length(ObjFloSeg, True).ToString(FmtStr)
                                    Case "CatGrpNam:"
                                        If ObjMasDic.ContainsKey("CatGrpNam") Then
                                            ObjDatRow(FldHdr) = ObjMasDic("CatGrpNam")
                                        End If
                                    Case "CatLabStr:"
                                        ObjDatRow(FldHdr) = ObjLabStr
                                    Case "CatHydPnt:"
                                        If ObjMasDic.ContainsKey("CatHydPnt") Then
                                            ObjDatRow(FldHdr) = ObjMasDic("CatHydPnt")
                                        End If
                                    Case "CatPerFlt:"
                                        ' Perimeter uses the same boundary points as the area,
                                        ' with the same Boolean split as the flow lengths.
                                        ObjDatRow(FldHdr) = SupExtPoint3d.Length(ObjBndSrf, False).ToString(FmtStr)
                                    Case "CatPerSlp:"
                                        ObjDatRow(FldHdr) = SupExtPoint3d.Length(ObjBndSrf, True).ToString(FmtStr)
                                    Case "CatRunCoe:"
                                        If ObjMasDic.ContainsKey("CatRunCoe") Then
                                            ObjDatRow(FldHdr) = ObjMasDic("CatRunCoe")
                                        End If
                                    Case "CatSurNam:"
                                        If ObjMasDic.ContainsKey("CatSurNam") Then
                                            ObjDatRow(FldHdr) = ObjMasDic("CatSurNam")
                                        End If
                                    Case "CatStyNam:"
                                        ObjDatRow(FldHdr) = ObjEnt.StyleName
                                    Case "CatTimCon:"
                                        If ObjMasDic.ContainsKey("CatTimCon") Then
                                            ObjDatRow(FldHdr) = ObjMasDic("CatTimCon")
                                        End If
                                End Select
                            End If
                        Next
                    End If
                Next
            End With
            StaLab.Text = "Evaluating ... Done."
            GenSystem.DoEvents()
        End Using

        ' The subtotal row is added only when SubTot is checked, after all catchment rows, so it
        ' is always the last row.
        If SubTot.Checked Then
            ' The new row is part of Rows while the sums below run, but its cells are still DBNull
            ' and so are skipped.
            Dim NewRow As System.Data.DataRow = RepTbl.Rows.Add()
            For Each DatCol As System.Data.DataColumn In RepTbl.Columns
                ' Only Double columns are summed; Name, the Integer boundary count and every
                ' String column stay blank in the total row.
                If DatCol.DataType.Equals(GetType(Double)) Then
                    Dim Total As Double = 0
                    For Rows As Integer = 0 To RepTbl.Rows.Count - 1
                        ' Values were stored as FmtStr text and converted into the Double column,
                        ' so the total adds those formatted values; e.g. areas 1.25 and 2.5 give
                        ' 3.75 in every Double column that holds them.
                        If Not IsDBNull(RepTbl.Rows(Rows).Item(DatCol.ColumnName)) Then
                            Total += RepTbl.Rows(Rows).Item(DatCol.ColumnName)
                        End If
                    Next
                    NewRow(DatCol.ColumnName) = Total
                End If
            Next
        End If

        RepTit = "Catchment Detail Report"
        ' Renders title, header and table in WebWin; the HTML option handlers repeat this call
        ' with the same stored fields.
        ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, Nothing)

        CatLst.Cursor = Cursors.Default
        FldGrd.Cursor = Cursors.Default
        CatLst.Enabled = True
        FldGrd.Enabled = True
        GenSystem.DoEvents()

    End Sub

#End Region

    ''' <summary>
    ''' Each grid row is saved as key "Fld000", "Fld001" and on, in current grid order, so
    ''' MainForm_Load can rebuild the grid in the same order.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        'Save Environment Variables
        RegPutValue("C3DTools", ObjKey, "HorSpl", HorSpl.Panel1.Width)
        RegPutValue("C3DTools", ObjKey, "VerSpl", VerSpl.Panel1.Width)
        RegPutValue("C3DTools", ObjKey, "FldCnt", FldGrd.RowCount)

        For J As Integer = 0 To FldGrd.RowCount - 1
            Dim FldKey As String = "Fld" & Format(J, "000")
            ' The stored text is key without colon, 0 or 1, header, split by "¦"; CInt(True) is -1
            ' in Visual Basic, so Math.Abs turns a checked box into 1 and an unchecked one into 0.
            Dim FldVal As String = FldGrd(0, J).Value.ToString.Replace(":", "") & "¦" & _
                                   Math.Abs(CInt(FldGrd(1, J).Value)) & "¦" & _
                                   FldGrd(2, J).Value
            RegPutValue("C3DTools", ObjKey, FldKey, FldVal)
        Next

        RegPutValue("C3DTools", ObjKey, "SubTot", SubTot.Checked)

    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.Escape Then Me.Close()

    End Sub

    ''' <summary>
    ''' Order matters here: the grid and the catchment list must be filled before MainForm_Shown
    ''' selects everything and runs the first GenReport, and IsInit is cleared only at the very end.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)

        If Not Debugger.IsAttached Then
            Me.Text = "C3DTools " & Me.Text
        End If

        'Web Browser Style PullDowns
        For Each ff As FontFamily In FontFamily.Families
            HtmFnt.Items.Add(ff.Name)
        Next

        ' Splitter positions default to the current panel widths when nothing has been saved.
        HorSpl.SplitterDistance = CInt(RegGetValue("C3DTools", ObjKey, "HorSpl", HorSpl.Panel1.Width))
        VerSpl.SplitterDistance = CInt(RegGetValue("C3DTools", ObjKey, "VerSpl", VerSpl.Panel1.Width))

        Dim FldLst As New Dictionary(Of String, String)
        ' With no saved count the loop is skipped and the grid comes only from the defaults below.
        Dim FldCnt As Integer = CInt(RegGetValue("C3DTools", ObjKey, "FldCnt", 0))
        For J As Integer = 0 To FldCnt - 1
            Dim FldStr As String = RegGetValue("C3DTools", ObjKey, "Fld" & Format(J, "000"), "")
            Dim FldLin As New List(Of String)(FldStr.Split(CChar("¦")))
            ' Saved entries keep the stored check and header as "flag¦header", keyed by the field
            ' key without its colon.
            FldLst.Add(FldLin(0), FldLin(1) & "¦" & FldLin(2))
        Next
        SubTot.Checked = CBool(RegGetValue("C3DTools", ObjKey, "SubTot", False))

        ' Built-in field list as "key¦shown¦header"; only Area and Description are checked by
        ' default. The keys added to StrLst and IntLst here carry the colon that the grid keys get
        ' when rows are added.
        Dim FldDft As New List(Of String)
        FldDft.Add("CatAreVal¦1¦Area")
        FldDft.Add("CatAreAcr¦0¦Acres")
        FldDft.Add("CatAreSqm¦0¦SqMiles")
        FldDft.Add("CatBndCrd¦0¦BoundCoord")
        StrLst.Add("CatBndCrd:")
        FldDft.Add("CatBndCnt¦0¦BoundCnt")
        IntLst.Add("CatBndCnt:")
        FldDft.Add("CatFloCrd¦0¦FlowCoord")
        StrLst.Add("CatFloCrd:")
        FldDft.Add("CatFloFlt¦0¦FlowLen2D")
        FldDft.Add("CatFloSlp¦0¦FlowLen3D")
        FldDft.Add("CatPerFlt¦0¦Perimeter2D")
        FldDft.Add("CatPerSlp¦0¦Perimeter3D")
        FldDft.Add("CatGrpNam¦0¦Group")
        StrLst.Add("CatGrpNam:")
        FldDft.Add("CatRunCoe¦0¦RunOff")
        StrLst.Add("CatRunCoe:")
        FldDft.Add("CatSurNam¦0¦Surface")
        StrLst.Add("CatSurNam:")
        FldDft.Add("CatStyNam¦0¦Style")
        StrLst.Add("CatStyNam:")
        FldDft.Add("CatTimCon¦0¦TOC")
        StrLst.Add("CatTimCon:")
        FldDft.Add("CatHydPnt¦0¦DistantPnt")
        StrLst.Add("CatHydPnt:")
        FldDft.Add("CatDisPnt¦0¦DischargePnt")
        StrLst.Add("CatDisPnt:")
        FldDft.Add("CatDesVal¦1¦Description")
        StrLst.Add("CatDesVal:")
        FldDft.Add("CatLabStr¦0¦LabelStrings")
        StrLst.Add("CatLabStr:")

        ' A default is added only when no saved entry has its key, so saved check marks and
        ' headers win and new defaults show up after the saved fields.
        For Each FldLin As String In FldDft
            Dim FldDef As New List(Of String)(FldLin.Split(CChar("¦")))
            If Not FldLst.ContainsKey(FldDef(0)) Then FldLst.Add(FldDef(0), FldDef(1) & "¦" & FldDef(2))
        Next

        ' Rows are added in the order FldLst enumerates, saved fields first and then new defaults.
        For Each Entry As KeyValuePair(Of String, String) In FldLst
            Dim FldDef As New List(Of String)(Entry.Value.Split(CChar("¦")))
            Dim FldAdd As Boolean = False
            For Each DftLin As String In FldDft
                ' A saved key is kept only when some default line starts with it, so saved keys
                ' that are no longer defaults never reach the grid.
                If DftLin.StartsWith(Entry.Key) Then
                    FldAdd = True
                    Exit For
                End If
            Next
            ' The colon is put back on the key here, matching the Select Case keys in GenReport
            ' and the entries in StrLst and IntLst.
            If FldAdd Then FldGrd.Rows.Add(Entry.Key & ":", CBool(FldDef(0)), FldDef(1))
        Next


        'Get Catchment Names from Drawing
        Dim ObjTyp As New List(Of TypedValue)
        ' Selects every object in the drawing whose DXF start name is AECC_CATCHMENT, with no
        ' prompt to the user.
        ObjTyp.Add(New TypedValue(DxfCode.Start, "AECC_CATCHMENT"))
        Dim ObjFltr As New SelectionFilter(ObjTyp.ToArray)
        Dim PmptSelRez As PromptSelectionResult = ActEdt.SelectAll(ObjFltr)
        If Not PmptSelRez.Value Is Nothing Then
            Dim SeleSet As New List(Of ObjectId)(PmptSelRez.Value.GetObjectIds)
            EchoString(ActEdt, "DS> Evaluating (" & SeleSet.Count & ") Objects ... ", False)
            GenSystem.DoEvents()
            Using ObjTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                For Each ObjId As ObjectId In SeleSet
                    Dim ObjEnt As Catchment = ObjId.GetObject(OpenMode.ForRead)
                    Dim ObjNam As String = ObjEnt.Name
                    ' Repeated names are numbered from 2, e.g. three catchments named "A" are
                    ' listed as "A", "A (2)" and "A (3)".
                    Dim DupNum As Integer = 1
                    While CatDic.ContainsKey(ObjNam)
                        DupNum += 1
                        ObjNam = ObjEnt.Name & " (" & DupNum & ")"
                    End While
                    CatDic.Add(ObjNam, ObjId)
                    CatLst.Items.Add(ObjNam)
                Next
                ObjTrn.Commit()
            End Using
            EchoString(ActEdt, "DS> Evaluating (" & SeleSet.Count & ") Objects ... Done.", True)
            GenSystem.DoEvents()


            'Use Property Inspector Manager to Obtain MasterView Property Values
            EchoString(ActEdt, "DS> Obtaining Object Properties ... ", False)
            GenSystem.DoEvents()


            'Get Catchment IUnknown Pointer
            Dim LstPtr As New List(Of IntPtr)
            ' For each catchment, the values shown in its Property Inspector are read through its
            ' IUnknown pointer.
            For Each Entry As KeyValuePair(Of String, ObjectId) In CatDic
                Dim ObjMasDic As New Dictionary(Of String, String)
                ' Catchments whose pointer comes back zero are skipped entirely and get no MasDic
                ' entry and no pointer to release.
                Dim unk As IntPtr = ObjectPropertyManagerPropertyUtility.GetIUnknownFromObjectId(Entry.Value)
                If Not unk.Equals(IntPtr.Zero) Then
                    Using pColVec As CollectionVector = ObjectPropertyManagerProperties.GetProperties(Entry.Value, False, False)
                        If pColVec.Count > 0 Then
                            ' Only the first property category is read; the names matched below
                            ' are looked up there.
                            Using Cat As CategoryCollectable = pColVec.Item(0)
                                Dim pPropVec As CollectionVector = Cat.Properties
                                For J As Integer = 0 To pPropVec.Count - 1
                                    Using pProp As PropertyCollectable = pPropVec.Item(J)
                                        If Not pProp Is Nothing Then
                                            'Get Current Value
                                            Dim Variant01 As Object = Nothing
                                            If pProp.GetValue(unk, Variant01) Then
                                                If Not Variant01 Is Nothing Then
                                                    ' COM object values are released at once and not
                                                    ' stored; only plain values are turned into strings.
                                                    If Marshal.IsComObject(Variant01) Then
                                                        Marshal.ReleaseComObject(Variant01)
                                                    Else
                                                        Select Case pProp.Name
                                                            Case "Catchment Group Name"
                                                                ObjMasDic.Add("CatGrpNam", Variant01.ToString)
                                                            Case "Catchment Reference Surface Name"
                                                                ObjMasDic.Add("CatSurNam", Variant01.ToString)
                                                            Case "Runoff Coefficient"
                                                                ObjMasDic.Add("CatRunCoe", Variant01.ToString)
                                                            Case "Time of Concentration"
                                                                ' The value is multiplied by 60, converted to a
                                                                ' whole number and followed by " MIN."; e.g. 0.25
                                                                ' gives "15 MIN.".
                                                                ObjMasDic.Add("CatTimCon", GenDouble.ToInteger(MultiplyBy(ToDouble(Variant01.ToString), 60)).ToString & " MIN.")
                                                            Case "Hydraulically Most Distant Point"
                                                                ' Point values arrive as text and are split into one
                                                                ' coordinate per line with three decimals by
                                                                ' FormatPoint.
                                                                ObjMasDic.Add("CatHydPnt", FormatPoint(Variant01.ToString, 3))
                                                            Case "Discharge Point"
                                                                ObjMasDic.Add("CatDisPnt", FormatPoint(Variant01.ToString, 3))
                                                        End Select
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End Using
                                Next
                            End Using
                        End If
                    End Using
                    ' Stored under the same possibly suffixed name as CatDic, which is the key
                    ' GenReport uses to look it up.
                    MasDic.Add(Entry.Key, ObjMasDic)
                    LstPtr.Add(unk)
                End If
            Next
            ' The pointers are released only after every catchment has been read, one Release for
            ' each pointer taken.
            For Each unk As IntPtr In LstPtr
                Marshal.Release(unk)
            Next
            EchoString(ActEdt, "DS> Obtaining Object Properties ... Done.", True)
            GenSystem.DoEvents()
        Else
            EchoString(ActEdt, "DS> No Catchment Objects Found !!!", True)
            ' With no catchments the generate button is disabled; the list stays empty, so the
            ' reruns triggered from the grid never pass their selection check.
            CatGen.Enabled = False
            GenSystem.DoEvents()
        End If

        'Initialize Report Web View Browser Options
        HtmBdr.Checked = ReportBorder(WebWin)
        HtmFnt.Text = ReportFont(WebWin)
        ' The size list starts at index 0 for size 1, hence the minus one;
        ' HtmSiz_SelectedIndexChanged passes back the first character of the item text.
        HtmSiz.SelectedIndex = ReportSize(WebWin) - 1
        HtmPad.SelectedIndex = ReportPadding(WebWin)
        NumDec.SelectedIndex = ReportDecimals(WebWin)
        UseCom.Checked = ReportCommas(WebWin)

        ' From here on the HTML option handlers render again.
        IsInit = False
        GenSystem.DoEvents()

    End Sub

    ''' <summary>
    ''' Runs after the form is visible, so the first report builds with the window already on
    ''' screen.
    ''' </summary>
    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown


        GenSystem.DoEvents()
        ' Sorting is switched on here, after the names from MainForm_Load are in the list.
        CatLst.Sorted = True
        ' Called as if ParAll were clicked, which selects every catchment before the first report.
        ParAllNonClick(ParAll, Nothing)

        GenReport()

        ' Clearing the current cell leaves no grid row highlighted after the first build.
        FldGrd.CurrentCell = Nothing
        ' KeyPreview routes key presses to the form first, so Escape closes it whichever control
        ' has focus.
        Me.KeyPreview = True

    End Sub

#Region "Tracker ToolStrip Events"

    ''' <summary>
    ''' One handler for both buttons: sender decides whether every item is selected (ParAll) or
    ''' cleared (ParNon).
    ''' </summary>
    Private Sub ParAllNonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParAll.Click, ParNon.Click

        For I As Integer = 0 To CatLst.Items.Count - 1
            CatLst.SetSelected(I, sender Is ParAll)
        Next

    End Sub

    Private Sub ParGen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CatGen.Click

        GenReport()

    End Sub

#End Region

#Region "Report ToolStrip Events"

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        ShowHelp(ActEdt, ObjKey)

    End Sub

    Private Sub TbrBro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrBro.Click

        SupExtWebBrowser.SendToBrowser(WebWin)

    End Sub

    Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click

        SupExtWebBrowser.SendToClipboard(WebWin)

    End Sub

    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click

        SupExtWebBrowser.SendToExcel(WebWin)

    End Sub

    Private Sub TbrExp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExp.Click

        ' RepTbl is Nothing only until the first GenReport has run.
        If Not RepTbl Is Nothing Then
            Using TEM As New DataGridView
                ' Turning off the blank new row keeps an empty line out of the exported file.
                TEM.AllowUserToAddRows = False
                FillFromData(TEM, RepTbl)
                SendToFile(TEM)
            End Using
        Else
            MsgBox("No Report Data Generated", vbExclamation, Me.Text)
        End If

    End Sub

    Private Sub TbrMtx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrMtx.Click

        SupExtWebBrowser.SendToMtext(WebWin)

    End Sub

    Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click

        WebWin.ShowSaveAsDialog()

    End Sub

    Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click

        ' The form is hidden while SendToTable runs and shown again afterwards.
        FormHide(ActEdt, Me, False)

        Using TEM As New DataGridView
            FillFromData(TEM, RepTbl)
            SendToTable(TEM)
        End Using

        FormShow(ActEdt, Me, False)

    End Sub

    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click

        SupExtWebBrowser.SendToWord(WebWin)

    End Sub

#End Region

#Region "HTML ToolStrip Events"

    ''' <summary>
    ''' The HTML handlers change only the rendering option and redraw from the stored RepTit, RepHdr
    ''' and RepTbl, so the drawing is not read again; all of them do nothing while IsInit is True.
    ''' </summary>
    Private Sub HtmBdr_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HtmBdr.CheckedChanged
        If Not IsInit Then
            SetReportBorder(WebWin, HtmBdr.Checked)
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, Nothing)
        End If
    End Sub

    Private Sub HtmFnt_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HtmFnt.SelectedIndexChanged
        If Not IsInit Then
            SetReportFont(WebWin, HtmFnt.Text)
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, Nothing)
        End If
    End Sub

    Private Sub HtmPad_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HtmPad.SelectedIndexChanged
        If Not IsInit Then
            SetReportPadding(WebWin, HtmPad.Text)
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, Nothing)
        End If
    End Sub

    Private Sub HtmSiz_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HtmSiz.SelectedIndexChanged
        If Not IsInit Then
            SetReportSize(WebWin, HtmSiz.Text.Substring(0, 1))
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, Nothing)
        End If
    End Sub

    Private Sub NumDec_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumDec.SelectedIndexChanged
        If Not IsInit Then
            SetReportDecimals(WebWin, NumDec.Text)
            ' Only the rendering is redone; text cells such as coordinate lists keep the decimals
            ' they were built with until GenReport runs again.
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, Nothing)
        End If
    End Sub

    Private Sub UseCom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseCom.CheckedChanged
        If Not IsInit Then
            SetReportCommas(WebWin, UseCom.Checked)
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, Nothing)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Turns a point value read from the Property Inspector into one coordinate per line, each
    ''' formatted with FormatStr(NumDec, False).
    ''' </summary>
    Private Function FormatPoint(ByVal OrgStr As String, ByVal NumDec As Integer) As String
        Dim FmtStr As String = FormatStr(NumDec, False)
        ' Parentheses and single quotes are stripped before splitting on commas; e.g.
        ' "(10.5,20.25,3)" gives the pieces 10.5, 20.25 and 3.
        OrgStr = OrgStr.Replace("(", "").Replace(")", "")
        OrgStr = OrgStr.Replace("'", "")
        Dim SepLin As New List(Of String)(OrgStr.Split(CChar(",")))
        Dim NewLin As String = ""
        For Each NumStr As String In SepLin
            NewLin &= IIf(GenStrings.IsValid(NewLin), vbCrLf, "") & ToDouble(NumStr).ToString(FmtStr)
        Next
        Return NewLin
    End Function

End Class
