' Lists every catchment in the active drawing, lets the user pick catchments and report fields,
' and renders the result as a table in the WebWin browser for export. On load it restores the
' layout and the field choices from the registry, gives each catchment a unique name in CatDic,
' and reads a few property-inspector values per name into MasDic. GenReport builds RepHdr and
' RepTbl from the checked rows of FldGrd, explodes each selected catchment to get its boundary and
' flow points, fills one row per catchment, can add a totals row, and passes everything to
' ReportGenerate. The option controls only re-render the stored RepTit, RepHdr and RepTbl, and
' IsInit blocks them while Load runs or a grid cell is being edited. Closing writes the layout and
' the field rows back to the registry.
#Region "Imports"

Imports System.Math
Imports System.ComponentModel

Imports DotNetSupp

Imports Autodesk
Imports Autodesk.Civil
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Internal.PropertyInspector

Imports Acm = Autodesk.AutoCAD.ApplicationServices

#End Region

Public Class SurCatchReport

#Region "Variables"

    ''' <summary>
    ''' Starts True so the option handlers skip ReportGenerate while Load sets their controls; Load
    ''' clears it at the end, and FldGrd_CellBeginEdit/CellEndEdit raise and clear it again around a
    ''' grid edit.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Title, header and table of the last generated report, kept so the option handlers can
    ''' re-render them without walking the catchments again.
    ''' </summary>
    Private RepTit As String = ""
    Private RepHdr As Dictionary(Of String, String)
    Private RepTbl As System.Data.DataTable

    ''' <summary>
    ''' Field keys, with the trailing colon as shown in the grid's first column, whose report
    ''' columns are typed Integer; keys in neither this list nor StrLst get Double columns.
    ''' </summary>
    Private IntLst As New List(Of String)
    ''' <summary>
    ''' Field keys, colon included, whose report columns are typed String.
    ''' </summary>
    Private StrLst As New List(Of String)
    ''' <summary>
    ''' Catchment name maps to ObjectId. Names act as keys, so a repeated name gets a numbered
    ''' suffix at load.
    ''' </summary>
    Private CatDic As New Dictionary(Of String, ObjectId)
    Private FloDic As New Dictionary(Of String, List(Of Point3d))
    ''' <summary>
    ''' Per unique catchment name, the inspector values read at load, keyed by short field codes
    ''' such as "CatSurNam" without a colon.
    ''' </summary>
    Private MasDic As New Dictionary(Of String, Dictionary(Of String, String))

    ''' <summary>
    ''' Registry subkey under "C3DTools" for every value this form stores; also passed to ShowHelp
    ''' as the help topic.
    ''' </summary>
    Private ObjKey As String = "CivCatRep"

#End Region

#Region "Main Form"

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        'Write to Registry ?
        GenRegistry.RegPutValue("C3DTools", ObjKey, "HorSpl", HorSpl.Panel1.Width)
        ' Panel1 widths are stored here and read back in Load as SplitterDistance.
        GenRegistry.RegPutValue("C3DTools", ObjKey, "VerSpl", VerSpl.Panel1.Width)

        'Save Field Header
        GenRegistry.RegPutValue("C3DTools", ObjKey, "FldCnt", FldGrd.RowCount)
        ' Rows are saved in their current grid order as Fld000, Fld001, …, so a reordered field
        ' list comes back in the same order.
        For Row As Integer = 0 To FldGrd.RowCount - 1
            Dim RegRow As String = "Fld" & Format(Row, "000")

            ' Stored as "key¦flag¦header" with the colon dropped from the key. CInt(True) is -1 in
            ' VB, so Abs turns a checked box into 1 and an unchecked one into 0; Load reads the
            ' flag back with CBool.
            Dim RegVal As String _
                = FldGrd.Item(0, Row).Value.ToString.Replace(":", "") &
                                        "¦" & Abs(CInt(FldGrd.Item(1, Row).Value)) &
                                        "¦" & FldGrd.Item(2, Row).Value

            GenRegistry.RegPutValue("C3DTools", ObjKey, RegRow, RegVal)
        Next
        GenRegistry.RegPutValue("C3DTools", ObjKey, "SubTot", SubTot.Checked)

    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' Takes effect once MainForm_Shown sets KeyPreview, so Escape reaches the form even when a
        ' child control has focus.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'Option Dark Theme
        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)

        'Prefix Title outside Debugger
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text

        'Get Font(s) available
        For Each FamTyp In FontFamily.Families
            HtmFnt.Items.Add(FamTyp.Name)
        Next

        'Set Splitter Distance
        HorSpl.SplitterDistance = GenRegistry.RegGetValue("C3DTools", ObjKey, "HorSpl", HorSpl.Panel1.Width)
        ' The second argument is the fallback when nothing has been saved yet, so the first run
        ' keeps the designer widths.
        VerSpl.SplitterDistance = GenRegistry.RegGetValue("C3DTools", ObjKey, "VerSpl", VerSpl.Panel1.Width)

        ' Holds the field rows saved last time, in saved order; the built-in defaults are appended
        ' after them.
        Dim RegDic As New Dictionary(Of String, String)
        Dim RegCnt As Integer = GenRegistry.RegGetValue("C3DTools", ObjKey, "FldCnt", 0)
        For Fld As Integer = 0 To RegCnt - 1
            Dim RegRow As String = GenRegistry.RegGetValue("C3DTools", ObjKey, "Fld" & Format(Fld, "000"), "")
            Dim RegLst As List(Of String) = New List(Of String)(RegRow.Split("¦"c))
            ' The colon-less key from the registry becomes the dictionary key; Add throws if the
            ' same key was saved twice.
            RegDic.Add(RegLst(0), RegLst(1) & "¦" & RegLst(2))
        Next

        'Set SubTot Bottom
        SubTot.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "SubTot", False)

        'Make a List of fields available
        Dim TmpLst As New List(Of String)
        ' Each entry is "key¦default checked¦column header". Only Area and Description start
        ' checked. Keys also added to StrLst or IntLst choose the column type in GenReport.
        TmpLst.Add("CatAreVal¦1¦Area")            'By Value
        TmpLst.Add("CatAreAcr¦0¦Acres")           'By Acres
        TmpLst.Add("CatAreSqm¦0¦SqMiles")         'By SqMiles
        TmpLst.Add("CatBndCrd¦0¦BoundCoord")      'BoundaryCoordinates 
        ' StrLst and IntLst entries carry the colon because GenReport compares them with the
        ' grid's first column, which shows the key followed by ":".
        StrLst.Add("CatBndCrd:")
        TmpLst.Add("CatBndCnt¦0¦BoundCnt")        'Boundary Count
        IntLst.Add("CatBndCnt:")
        TmpLst.Add("CatFloCrd¦0¦FlowCoord")       'Flow Geometry Coordinates
        StrLst.Add("CatFloCrd:")
        TmpLst.Add("CatFloFlt¦0¦FlowLen2D")       'Flow Geometry 2DLength
        TmpLst.Add("CatFloSlp¦0¦FlowLen3D")       'Flow Geometry 3DLength
        TmpLst.Add("CatPerFlt¦0¦Perimeter2D")     'Perimeter 2DLength of Boundary
        TmpLst.Add("CatPerSlp¦0¦Perimeter3D")     'Perimeter 3DLength of Boundary
        TmpLst.Add("CatGrpNam¦0¦Group")           'Group
        StrLst.Add("CatGrpNam:")
        TmpLst.Add("CatRunCoe¦0¦RunOff")          'RunOffCoeff
        StrLst.Add("CatRunCoe:")
        TmpLst.Add("CatSurNam¦0¦Surface")         'ReferenceSurface
        StrLst.Add("CatSurNam:")
        TmpLst.Add("CatStyNam¦0¦Style")           'Style
        StrLst.Add("CatStyNam:")
        TmpLst.Add("CatTimCon¦0¦TOC")             'TresholdTime
        StrLst.Add("CatTimCon:")
        TmpLst.Add("CatHydPnt¦0¦DistantPnt")      'HydraulicalMostDistant
        StrLst.Add("CatHydPnt:")
        TmpLst.Add("CatDisPnt¦0¦DischargePnt")    'DischargePoint
        StrLst.Add("CatDisPnt:")
        TmpLst.Add("CatDesVal¦1¦Description")     'Description
        StrLst.Add("CatDesVal:")
        TmpLst.Add("CatLabStr¦0¦LabelStrings")    'Labels
        StrLst.Add("CatLabStr:")

        'Fix dictionary
        For Each Rec In TmpLst
            Dim RecLst As New List(Of String)(Rec.Split("¦"c))
            ' A field already restored from the registry keeps its saved flag, header and
            ' position; only new fields are appended with their defaults.
            If Not RegDic.ContainsKey(RecLst(0)) Then
                RegDic.Add(RecLst(0), RecLst(1) & "¦" & RecLst(2))
            End If
        Next

        'Populate Fields Grid
        For Each Rec As KeyValuePair(Of String, String) In RegDic

            'Add Values
            Dim RecPar As New List(Of String)(Rec.Value.Split("¦"c))
            ' Drops registry rows whose key no longer matches any built-in field, so stale saved
            ' fields do not reach the grid.
            Dim RepFnd As Boolean = False
            For Each RepKey As String In TmpLst
                If RepKey.StartsWith(Rec.Key) Then
                    RepFnd = True
                    Exit For
                End If
            Next
            ' The colon is added back here for display; FormClosing strips it again before saving.
            If RepFnd Then FldGrd.Rows.Add(Rec.Key & ":", CBool(RecPar(0)), RecPar(1))
        Next

        Dim _CatFlt As New List(Of TypedValue)
        ' DXF start name filter, so SelectAll returns only Civil 3D catchment entities.
        _CatFlt.Add(New TypedValue(DxfCode.Start, "AECC_CATCHMENT"))
        Dim _CatFil As New SelectionFilter(_CatFlt.ToArray)
        Dim _CatRes As PromptSelectionResult = ActEdt.SelectAll(_CatFil)
        ' With no catchments the Generate button is disabled, and CatDic and MasDic stay empty.
        If Not _CatRes.Value Is Nothing Then

            'Get list of Catchment Objects
            Dim ObjLst As New List(Of ObjectId)(_CatRes.Value.GetObjectIds)
            EchoString(ActEdt, "DS> Evaluating (" & ObjLst.Count & ") Objects ... ", False)
            ' Lets the editor show the echoed message before the long loop runs.
            GenSystem.DoEvents()

            'Get List Boxed
            Using TmpTrn As Transaction = ActDbs.TransactionManager.StartTransaction

                'Loop thru Catchments
                For Each CatId As ObjectId In ObjLst

                    'Catchments in List
                    Dim _Cat As Civil.DatabaseServices.Catchment = CatId.GetObject(OpenMode.ForRead)
                    Dim CatNam As String = _Cat.Name
                    ' The counter starts at 1, so a second catchment named "Pond" becomes "Pond
                    ' (2)" and a third becomes "Pond (3)".
                    Dim CatDup As Integer = 1
                    While CatDic.ContainsKey(CatNam)
                        CatDup += 1
                        CatNam = _Cat.Name & " (" & CatDup & ")"
                    End While
                    CatDic.Add(CatNam, CatId)
                    ' The list shows the unique key, which GenReport uses to look the catchment up
                    ' in CatDic and MasDic.
                    CatLst.Items.Add(CatNam)

                Next

                ' Nothing was changed; committing only ends the read transaction.
                TmpTrn.Commit()

            End Using
            EchoString(ActEdt, "DS> Evaluating (" & ObjLst.Count & ") Objects ... Done.", True)
            GenSystem.DoEvents()

            'Get COM Properties
            EchoString(ActEdt, "DS> Obtaining Object Properties ... ", False)
            GenSystem.DoEvents()

            'Loop thru Objects
            Dim IntLst As New List(Of IntPtr)
            ' A local list of IntPtr, separate from the IntLst field, collects each IUnknown
            ' pointer so they can all be released after the loop.
            For Each Rec As KeyValuePair(Of String, ObjectId) In CatDic

                'Evaluate
                Dim RecDic As New Dictionary(Of String, String)
                ' Properties are read through the Property Inspector API against the object's COM
                ' pointer; a zero pointer skips the object, and no MasDic entry is made for it.
                Dim RecPtr As IntPtr = ObjectPropertyManagerPropertyUtility.GetIUnknownFromObjectId(Rec.Value)

                If Not (RecPtr.Equals(IntPtr.Zero)) Then

                    Using catcat As CollectionVector = ObjectPropertyManagerProperties.GetProperties(Rec.Value, False, False)

                        ' Only the first property category is read.
                        If catcat.Count > 0 Then
                            Using cat As CategoryCollectable = DirectCast(catcat.Item(0), CategoryCollectable)

                                'get the properties for given Category 
                                Dim props As CollectionVector = cat.Properties

                                For jj As Integer = 0 To props.Count - 1
                                    Using prp As PropertyCollectable = DirectCast(props.Item(jj), PropertyCollectable)

                                        If prp IsNot Nothing Then 'Is Property Available

                                            Dim propval As Object = Nothing

                                            ' GetValue reports success in its return value and
                                            ' writes the value into propval by reference.
                                            Dim v As Boolean = prp.GetValue(RecPtr, propval)
                                            If v Then
                                                If propval IsNot Nothing Then 'Extract Property Value
                                                    ' COM-object values are released at once and never
                                                    ' stored; only plain values are matched by display
                                                    ' name below.
                                                    If System.Runtime.InteropServices.Marshal.IsComObject(propval) Then
                                                        System.Runtime.InteropServices.Marshal.ReleaseComObject(propval)
                                                    Else

                                                        Select Case prp.Name

                                                            'Grouping Name
                                                            Case "Catchment Group Name"
                                                                RecDic.Add("CatGrpNam", propval.ToString)

                                                            'Surface Name
                                                            Case "Catchment Reference Surface Name"
                                                                RecDic.Add("CatSurNam", propval.ToString)

                                                            'Run Off Coefficient
                                                            Case "Runoff Coefficient"
                                                                RecDic.Add("CatRunCoe", propval.ToString)

                                                            Case "Time of Concentration"
                                                                ' Multiplied by 60, converted to a whole number and
                                                                ' labelled in minutes, so a value of 0.5 becomes "30
                                                                ' MIN.".
                                                                RecDic.Add("CatTimCon", GenDouble.ToInteger(GenDouble.MultiplyBy(GenStrings.ToDouble(propval.ToString), 60)).ToString & " MIN.")

                                                            'Hydraulically Most Distant Point
                                                            Case "Hydraulically Most Distant Point"
                                                                ' The point text is split into one coordinate per
                                                                ' line with three decimals; see FormatPoint.
                                                                RecDic.Add("CatHydPnt", FormatPoint(propval.ToString, 3))

                                                            'Discharge Point
                                                            Case "Discharge Point"
                                                                RecDic.Add("CatDisPnt", FormatPoint(propval.ToString, 3))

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

                    'Add to List
                    MasDic.Add(Rec.Key, RecDic)
                    ' MasDic is keyed by the same unique name as CatDic and CatLst.
                    IntLst.Add(RecPtr)

                End If

            Next

            For Each ComPtr In IntLst
                ' Releases each pointer taken by GetIUnknownFromObjectId, after every property
                ' read has finished.
                System.Runtime.InteropServices.Marshal.Release(ComPtr)
            Next
            EchoString(ActEdt, "DS> Obtaining Object Properties ... Done.", True)
            GenSystem.DoEvents()

        Else

            EchoString(ActEdt, "DS> No Catchment Objects Found !!!", True)
            CatGen.Enabled = False
            GenSystem.DoEvents()

        End If

        'Check Options on Web Browser
        HtmBdr.Checked = ReportBorder(WebWin)
        ' Report options are read back from the browser helper. Sizes and padding start at 1, so
        ' the combo index is the value minus 1; the decimals index equals the decimal count.
        HtmFnt.Text = ReportFont(WebWin)
        HtmSiz.SelectedIndex = ReportSize(WebWin) - 1
        HtmPad.SelectedIndex = ReportPadding(WebWin) - 1
        NumDec.SelectedIndex = ReportDecimals(WebWin)
        UseCom.Checked = ReportCommas(WebWin)

        'Clear Init
        IsInit = False
        ' From here on, changing an option control re-renders the report.
        GenSystem.DoEvents()

    End Sub

    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        GenSystem.DoEvents()

        'List Box Control
        CatLst.Sorted = True
        ' Passing ParAll selects every catchment, so the first report covers the whole list.
        ParAllNonClick(ParAll, Nothing)

        'Generate Report
        GenReport()

        'Initial Row Selected ?
        FldGrd.CurrentCell = Nothing

        'KeyPress
        Me.KeyPreview = True

    End Sub

#End Region

#Region "Events"

    Private Sub ParAllNonClick(sender As Object, e As EventArgs) Handles ParAll.Click, ParNon.Click

        For Row As Integer = 0 To CatLst.Items.Count - 1
            ' True only when the sender is the All button; the None button clears every selection.
            CatLst.SetSelected(Row, sender Is ParAll)
        Next

    End Sub

    Private Sub ParGen_Click(sender As Object, e As EventArgs) Handles CatGen.Click
        GenReport()
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    Private Sub TbrBro_Click(sender As Object, e As EventArgs) Handles TbrBro.Click
        SendToBrowser(WebWin)
    End Sub

    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
        SendToClipboard(WebWin)
    End Sub

    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
        SendToExcel(WebWin)
    End Sub

    Private Sub TbrExp_Click(sender As Object, e As EventArgs) Handles TbrExp.Click

        'Check DataGrid
        If Not RepTbl Is Nothing Then

            Using TmpGrd As New DataGridView
                TmpGrd.AllowUserToAddRows = False
                ' AllowUserToAddRows is off so the temporary grid has no blank new row to export.
                FillFromData(TmpGrd, RepTbl)
                SendToFile(TmpGrd)
            End Using

        Else

            ' RepTbl is Nothing only until GenReport has run once.
            MsgBox("No Report Data Generated", MsgBoxStyle.Exclamation, Me.Text)

        End If

    End Sub

    Private Sub TbrMtx_Click(sender As Object, e As EventArgs) Handles TbrMtx.Click
        SendToMtext(WebWin)
    End Sub

    Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click
        WebWin.ShowSaveAsDialog()
    End Sub

    Private Sub TbrTbl_Click(sender As Object, e As EventArgs) Handles TbrTbl.Click

        ' The form is hidden while SendToTable runs and shown again afterwards.
        FormHide(ActEdt, Me, False)

        Using TmpGrd As New DataGridView
            ' FillFromData copies RepTbl into a throwaway grid, which is disposed after the table
            ' is sent.
            FillFromData(TmpGrd, RepTbl)
            SendToTable(TmpGrd)
        End Using

        FormShow(ActEdt, Me, False)

    End Sub

    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
        SendToWord(WebWin)
    End Sub

    Private Sub HtmBdr_CheckedChanged(sender As Object, e As EventArgs) Handles HtmBdr.CheckedChanged
        If Not IsInit Then
            SetReportBorder(WebWin, HtmBdr.Checked)
            ' Each option handler stores its setting in the browser helper, then re-renders the
            ' stored report; the table is not rebuilt.
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, Nothing)
        End If
    End Sub

    Private Sub HtmFnt_SelectedIndexChanged(sender As Object, e As EventArgs) Handles HtmFnt.SelectedIndexChanged
        If Not IsInit Then
            SetReportFont(WebWin, HtmFnt.Text)
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, Nothing)
        End If
    End Sub

    Private Sub HtmPad_SelectedIndexChanged(sender As Object, e As EventArgs) Handles HtmPad.SelectedIndexChanged
        If Not IsInit Then
            SetReportPadding(WebWin, CInt(HtmPad.Text))
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, Nothing)
        End If
    End Sub

    Private Sub HtmSiz_SelectedIndexChanged(sender As Object, e As EventArgs) Handles HtmSiz.SelectedIndexChanged
        If Not IsInit Then
            ' Only the first character of the size text is parsed, so this assumes a one-digit
            ' size at the start of each entry.
            SetReportSize(WebWin, CInt(HtmSiz.Text.Substring(0, 1)))
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, Nothing)
        End If
    End Sub

    Private Sub NumDec_SelectedIndexChanged(sender As Object, e As EventArgs) Handles NumDec.SelectedIndexChanged
        If Not IsInit Then
            SetReportDecimals(WebWin, CInt(NumDec.Text))
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, Nothing)
        End If
    End Sub

    Private Sub UseCom_CheckedChanged(sender As Object, e As EventArgs) Handles UseCom.CheckedChanged
        If Not IsInit Then
            SetReportCommas(WebWin, UseCom.Checked)
            ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, Nothing)
        End If
    End Sub

#End Region

#Region "Functions"

    ''' <summary>
    ''' Rebuilds RepHdr and RepTbl from the current field grid and catchment selection, then renders
    ''' them. The controls are disabled while it runs because DoEvents lets the UI process input
    ''' during the loop.
    ''' </summary>
    Private Sub GenReport()

        CatLst.Enabled = False
        FldGrd.Enabled = False
        CatLst.Cursor = Cursors.WaitCursor
        FldGrd.Cursor = Cursors.WaitCursor

        ' Format string for the chosen decimal count, used for every numeric cell and coordinate
        ' below.
        Dim NumFrm As String = FormatStr(CInt(NumDec.Text), False)

        'Define Head
        RepHdr = New Dictionary(Of String, String)
        RepHdr.Add("Drawing:", DwgFull(ActEdt))
        RepHdr.Add("Date/Time:", Format(Now, "Long Date") & "  " & Format(Now, "Long Time"))

        'Define Table
        RepTbl = New System.Data.DataTable
        RepTbl.Columns.Add("Name", GetType(String))
        ' Maps a grid row index to its final column name, so the fill loop finds the column even
        ' after a suffix was added.
        Dim ColDic As New Dictionary(Of Integer, String)

        'Add Fields Columns
        For Fld As Integer = 0 To FldGrd.RowCount - 1
            ' Only checked rows become columns, in grid order. The header text becomes the
            ' DataTable column name, so a header already in use gets a numbered suffix.
            If FldGrd.Item(1, Fld).Value = True Then

                Dim RepCol As String = FldGrd.Item(2, Fld).Value
                Dim FldNam As String = FldGrd.Item(0, Fld).Value
                Dim ColNum As Integer = 1
                Dim ColNam As String = RepCol
                ' Two rows with the header "Area" give columns "Area" and "Area (2)".
                While RepTbl.Columns.Contains(ColNam)
                    ColNum += 1
                    ColNam = RepCol & " (" & ColNum & ")"
                End While
                RepCol = ColNam
                ColDic.Add(Fld, RepCol)
                ' Column type comes from the field key: StrLst gives String, IntLst gives Integer,
                ' anything else (areas and lengths) gives Double.
                If StrLst.Contains(FldNam) Then
                    RepTbl.Columns.Add(RepCol, GetType(String))
                ElseIf IntLst.Contains(FldNam) Then
                    RepTbl.Columns.Add(RepCol, GetType(Integer))
                Else
                    RepTbl.Columns.Add(RepCol, GetType(Double))
                End If

            End If
        Next

        'Open Transaction
        Using CatTrn As Transaction = ActDbs.TransactionManager.StartTransaction

            'Open Model Layout
            Dim CurBlk As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

            'Parse Items Selected in CLB
            For Itm As Integer = 0 To CatLst.SelectedItems.Count - 1

                ' Only the catchments selected in CatLst are reported, in list order, which is
                ' sorted.
                Dim ItmTxt As String = CType(CatLst.SelectedItems(Itm), String)
                StaLab.Text = "Evaluating (" & ItmTxt & ") ... "
                GenSystem.DoEvents()

                'Obtain ObjectId
                Dim CatId As ObjectId = CatDic(ItmTxt)
                If CatId.IsValid Then

                    'Read Object
                    Dim ItmCat As Civil.DatabaseServices.Catchment = CatId.GetObject(OpenMode.ForRead)

                    'Define Containers
                    Dim IniPts As New List(Of Point3d)
                    Dim MidPts As New List(Of Point3d)
                    ' Assumes Load stored a MasDic entry under this name.
                    Dim MsgDic As Dictionary(Of String, String) = MasDic(ItmTxt)

                    'Generate Labels
                    Dim LabVal As String = ""
                    ' Each flow segment label's text is joined onto its own line, and double
                    ' spaces inside a label become line breaks as well.
                    Dim LabIds As ObjectIdCollection = ItmCat.GetAvailableFlowSegmentLabelIds
                    For Each LabId As ObjectId In LabIds

                        Dim LabObj As Civil.DatabaseServices.FlowSegmentLabel = LabId.GetObject(OpenMode.ForRead)
                        Dim SecStr As String = CivCommon.AeccLabelText(LabObj)
                        LabVal &= IIf(GenStrings.IsValid(LabVal), vbCrLf, "")
                        LabVal &= SecStr.Replace("  ", vbCrLf)

                    Next

                    'Start Transaction
                    Using CatBlk As Transaction = ActDbs.TransactionManager.StartTransaction

                        'Explode Catchment
                        Dim ObjCln As New DBObjectCollection
                        ' The catchment explodes into a collection whose first item is treated as
                        ' a block reference; exploding that again yields the boundary and
                        ' flow-path polylines.
                        ItmCat.Explode(ObjCln)

                        'Explode First Element
                        Using TmpBlk As BlockReference = ObjCln(0)
                            Dim DmpCln As New DBObjectCollection
                            TmpBlk.Explode(DmpCln)

                            'Loop thru Collection
                            For Each TmpObj As DBObject In DmpCln

                                If TypeOf (TmpObj) Is Polyline Then

                                    Using TmpPol As Polyline = TmpObj

                                        ' For 2D polylines, only the first closed one is taken as
                                        ' the boundary and only the first open one as the flow
                                        ' path.
                                        If TmpPol.Closed And IniPts.Count = 0 Then
                                            IniPts = Points(TmpPol, 0)
                                        ElseIf Not TmpPol.Closed And MidPts.Count = 0 Then
                                            MidPts = Points(TmpPol, 0)
                                        End If

                                    End Using

                                ElseIf TypeOf (TmpObj) Is Polyline3d Then

                                    Using TmpP3d As Polyline3d = TmpObj

                                        ' For 3D polylines, each closed one replaces the boundary
                                        ' points and each open one replaces the flow points, so
                                        ' the last one found wins.
                                        If TmpP3d.Closed Then
                                            IniPts = Points(TmpP3d, 0)
                                        Else
                                            MidPts = Points(TmpP3d, 0)
                                        End If

                                    End Using

                                End If

                                'Dispose Element
                                TmpObj.Dispose()

                            Next

                        End Using

                        'Close Work
                        CatBlk.Abort()

                    End Using

                    'Add Row
                    Dim CatRow As System.Data.DataRow = RepTbl.Rows.Add
                    ' Uses the catchment's own name, not the suffixed list key, so duplicate names
                    ' show as identical rows.
                    CatRow("Name") = ItmCat.Name

                    'Loop thru Fields
                    For Fld As Integer = 0 To FldGrd.RowCount - 1

                        ' Walks the same checked rows, in the same order, as the column build
                        ' above.
                        If FldGrd.Item(1, Fld).Value = True Then

                            Dim MetKey As String = FldGrd.Item(0, Fld).Value
                            Dim RepCol As String = ColDic(Fld)

                            'Which meta
                            Select Case MetKey
                                Case "CatAreAcr:"
                                    ' Treats the drawing area as square feet: 43560 square feet
                                    ' make an acre, so an area of 87120 gives 2 acres. The
                                    ' formatted text is stored in a Double column, which converts
                                    ' it back to a number.
                                    CatRow(RepCol) = CDbl(GenDouble.DivideBy(Abs(Area(IniPts)), 43560)).ToString(NumFrm)

                                'Area By SqMiles
                                Case "CatAreSqm:"
                                    ' 5280 squared is 27878400 square feet per square mile.
                                    CatRow(RepCol) = CDbl(GenDouble.DivideBy(Abs(Area(IniPts)), (5280 ^ 2))).ToString(NumFrm)

                                'Area By Value
                                Case "CatAreVal:"
                                    ' Abs makes the area positive whatever the winding direction
                                    ' of the boundary points.
                                    CatRow(RepCol) = CDbl(Abs(Area(IniPts))).ToString(NumFrm)

                                'Number of Bound Pnts
                                Case "CatBndCnt:"
                                    CatRow(RepCol) = CInt(IniPts.Count)

                                'Boundary Points
                                Case "CatBndCrd:"
                                    Dim StrVal As String = ""
                                    For Each TmpPnt As Point3d In IniPts
                                        StrVal &= IIf(StrVal.Length > 0, vbCrLf, "")
                                        ' Coordinates are written as northing (Y), easting (X) and
                                        ' elevation, one point per line.
                                        StrVal &= "N:" & TmpPnt.Y.ToString(NumFrm) & " E:" & TmpPnt.X.ToString(NumFrm) & " Z:" & TmpPnt.Z.ToString(NumFrm)
                                    Next
                                    CatRow(RepCol) = StrVal

                                'Description
                                Case "CatDesVal:"
                                    CatRow(RepCol) = ItmCat.Description

                                'DisChange Point
                                Case "CatDisPnt:"
                                    ' Inspector-based fields stay empty (DBNull) when the property
                                    ' was not read at load.
                                    If MsgDic.ContainsKey("CatDisPnt") Then CatRow(RepCol) = CStr(MsgDic("CatDisPnt"))

                                'Flow Coordinates
                                Case "CatFloCrd:"
                                    Dim StrVal As String = ""
                                    For Each TmpPnt As Point3d In MidPts
                                        StrVal &= IIf(StrVal.Length > 0, vbCrLf, "")
                                        StrVal &= "N:" & TmpPnt.Y.ToString(NumFrm) & " E:" & TmpPnt.X.ToString(NumFrm) & " Z:" & TmpPnt.Z.ToString(NumFrm)
                                    Next
                                    CatRow(RepCol) = StrVal

                                'Flow Length 2D
                                Case "CatFloFlt:"
                                    ' The flow-path length comes from the open polyline's points;
                                    ' False measures in plan and True includes elevation change.
                                    CatRow(RepCol) = Length(MidPts, False).ToString(NumFrm)

                                'Flow Length 3D
                                Case "CatFloSlp:"
                                    CatRow(RepCol) = Length(MidPts, True).ToString(NumFrm)

                                'Grouping Name
                                Case "CatGrpNam:"
                                    If MsgDic.ContainsKey("CatGrpNam") Then CatRow(RepCol) = CStr(MsgDic("CatGrpNam"))

                                Case "CatLabStr:"
                                    CatRow(RepCol) = LabVal

                                'Most Distant Point
                                Case "CatHydPnt:"
                                    If MsgDic.ContainsKey("CatHydPnt") Then CatRow(RepCol) = CStr(MsgDic("CatHydPnt"))

                                'Perimeter Length 2D
                                Case "CatPerFlt:"
                                    ' The perimeter comes from the closed boundary's points.
                                    CatRow(RepCol) = Length(IniPts, False).ToString(NumFrm)

                                'Perimeter Length 3D
                                Case "CatPerSlp:"
                                    CatRow(RepCol) = Length(IniPts, True).ToString(NumFrm)

                                'Run Off Coefficient
                                Case "CatRunCoe:"
                                    If MsgDic.ContainsKey("CatRunCoe") Then CatRow(RepCol) = CStr(MsgDic("CatRunCoe"))

                                'Surface Name
                                Case "CatSurNam:"
                                    If MsgDic.ContainsKey("CatSurNam") Then CatRow(RepCol) = CStr(MsgDic("CatSurNam"))

                                'Style
                                Case "CatStyNam:"
                                    CatRow(RepCol) = ItmCat.StyleName

                                'Time of Concentration
                                Case "CatTimCon:"
                                    If MsgDic.ContainsKey("CatTimCon") Then CatRow(RepCol) = CStr(MsgDic("CatTimCon"))

                            End Select

                        End If

                    Next

                End If

            Next

            StaLab.Text = "Evaluating ... Done."
            GenSystem.DoEvents()

        End Using

        'Add Total Rows
        If SubTot.Checked Then

            ' The totals row is added before summing. Its cells are still DBNull, so the IsDBNull
            ' check skips it. Only Double columns are totalled; the Integer boundary count and the
            ' String columns stay blank.
            Dim TotRow As System.Data.DataRow = RepTbl.Rows.Add
            For Each RepCol As System.Data.DataColumn In RepTbl.Columns
                If RepCol.DataType.Equals(GetType(Double)) Then
                    Dim ColVal As Double = 0
                    For Row As Integer = 0 To RepTbl.Rows.Count - 1
                        If Not IsDBNull(RepTbl.Rows(Row)(RepCol.ColumnName)) Then ColVal += RepTbl.Rows(Row)(RepCol.ColumnName)
                    Next
                    TotRow(RepCol.ColumnName) = ColVal
                End If
            Next

        End If

        'Generate the report
        RepTit = "Catchment Detail Report"
        ' The title is set here, so option changes made before the first report render an empty
        ' title.
        ReportGenerate(WebWin, RepTit, RepHdr, RepTbl, Nothing)

        CatLst.Cursor = Cursors.Default
        FldGrd.Cursor = Cursors.Default
        CatLst.Enabled = True
        FldGrd.Enabled = True
        GenSystem.DoEvents()

    End Sub

    Private Function FormatPoint(OrgStr As String, NumDec As Integer) As String

        ' The format string is built with the decimal count passed in, not from the NumDec
        ' control.
        Dim NumFrm As String = FormatStr(NumDec, False)

        '(13203.367356741122, 21313.468749826635, -4.418979302133061E-31)
        OrgStr = OrgStr.Replace("(", "").Replace(")", "")
        OrgStr = OrgStr.Replace("'", "")
        ' Commas split the text into one item per coordinate; each item is parsed to a number,
        ' formatted and placed on its own line.
        Dim CrdLst As List(Of String) = New List(Of String)(OrgStr.Split(","c))

        Dim RteStr As String = ""
        For Each Itm As String In CrdLst
            RteStr &= IIf(GenStrings.IsValid(RteStr), vbCrLf, "")
            RteStr &= GenStrings.ToDouble(Itm).ToString(NumFrm)
        Next

        Return RteStr

    End Function

    Private Sub FldDnn_Click(sender As Object, e As EventArgs) Handles FldDnn.Click
        MoveRowsDown(FldGrd)
        ' Moving field rows changes column order, so the report is rebuilt whenever at least one
        ' catchment is selected.
        If CatLst.SelectedIndex > -1 Then GenReport()
    End Sub

    Private Sub FldBot_Click(sender As Object, e As EventArgs) Handles FldBot.Click
        MoveRowsToBottom(FldGrd)
        If CatLst.SelectedIndex > -1 Then GenReport()
    End Sub

    Private Sub FldTop_Click(sender As Object, e As EventArgs) Handles FldTop.Click
        MoveRowsToTop(FldGrd)
        If CatLst.SelectedIndex > -1 Then GenReport()
    End Sub

    Private Sub FldUpp_Click(sender As Object, e As EventArgs) Handles FldUpp.Click
        MoveRowsUp(FldGrd)
        If CatLst.SelectedIndex > -1 Then GenReport()
    End Sub

    Private Sub FldGrd_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles FldGrd.CellBeginEdit
        ' Raising IsInit during a cell edit keeps the option handlers from re-rendering in the
        ' middle of the edit; CellEndEdit clears it and regenerates.
        IsInit = True
    End Sub

    Private Sub FldGrd_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles FldGrd.CellEndEdit
        IsInit = False
        If CatLst.SelectedIndex > -1 Then GenReport()
    End Sub

    Private Sub FldGrd_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles FldGrd.CurrentCellDirtyStateChanged
        If FldGrd.IsCurrentCellDirty Then
            ' Checkbox changes are committed at once, so ticking a field rebuilds the report
            ' without waiting for the cell to lose focus; text cells go through CellEndEdit
            ' instead.
            If FldGrd.Columns(FldGrd.CurrentCell.ColumnIndex).CellType Is GetType(DataGridViewCheckBoxCell) Then
                FldGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
                If CatLst.SelectedIndex > -1 Then GenReport()
            End If
        End If
    End Sub

#End Region

End Class
