' Builds an EPA SWMM input file from area objects picked in the drawing. MakeInput takes a
' filtered selection and, inside one transaction, reads each object's name, area, vertices and
' attached table data into four collections that share the same name key. After the transaction it
' sorts the names, asks for an output path and writes every section in a fixed order. Each
' per-item section walks the same sorted name list, so rows for one subcatchment line up across
' sections. FormatPoint is a separate private helper that turns a bracketed, comma-separated point
' string into one formatted number per line.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports System.IO.File
Imports System.Text
Imports DotNetSupp.GenStrings
Imports DotNetSupp.GenSystem
Imports DotNetSupp.GenDouble
Imports DotNetSupp.GenFormat
Imports System.IO
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Every member is static; MakeInput is the public entry point and FormatPoint is only reachable
''' from inside this module.
''' </summary>
Module EpaSwmmCmdUtils
    '---------------------------------------------------------------
    ' EpaSwmMak
    '---------------------------------------------------------------
    Public Sub MakeInput()
        SetCommandHelp(ActEdt, "")
        Dim sCmName As String = "EpaSwmMak"
        EchoString(ActEdt, "DS> Select Polygon Objects ...", True)
        '
        Dim TpVls As New List(Of TypedValue)
        ' A DXF start code with a comma-separated list lets the selection accept any of the three
        ' entity types, so other objects in a window selection are dropped before the loop runs.
        TpVls.Add(New TypedValue(DxfCode.Start, "AECC_CATCHMENT,AECC_FEATURE_LINE,LWPOLYLINE"))
        Dim Sfil As New SelectionFilter(TpVls.ToArray)
        '
        Dim SpcIds As PromptSelectionResult = ActEdt.GetSelection(Sfil)
        ' Value is Nothing when the user cancels or nothing passes the filter, and the command
        ' then ends without printing a message.
        If SpcIds.Value Is Nothing Then Return
        '
        Dim ObjIds As New List(Of ObjectId)(SpcIds.Value.GetObjectIds)
        ' ItmLst holds the final keys and drives the output order, while the three dictionaries
        ' below hold that key's area, vertices and table data.
        Dim ItmLst As New List(Of String) 'names
        ' These dictionaries match keys without regard to case, whereas ItmLst.Contains compares
        ' with the list's default equality.
        Dim ItmAreDic As New Dictionary(Of String, Double)(StringComparer.CurrentCultureIgnoreCase) 'name / area
        Dim ItmPntDic As New Dictionary(Of String, List(Of Point3d))(StringComparer.CurrentCultureIgnoreCase) 'name / points
        Dim ItmDatDic As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.CurrentCultureIgnoreCase) 'name / data
        '
        EchoString(ActEdt, "DS> Evaluating (" & CStr(ObjIds.Count) & ") Objects ... ", False)
        ' DoEvents lets the echoed progress text get processed before the possibly long loop below
        ' starts.
        DoEvents()
        '-------------------------------------------------------------
        '   Collect Data From Selected Items
        '-------------------------------------------------------------
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim ModSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            '---------------------------------------------------------
            For Each ObjId As ObjectId In ObjIds
                ' The handle in hex is the fallback key, so an object with no usable name still
                ' gets a unique entry; handle 675 gives "2A3".
                Dim DatKey As String = ObjId.Handle.Value.ToString("X").ToUpper
                Dim DatVls As List(Of String)
                '-----------------------------------------------------
                Select Case ObjId.ObjectClass.Name
                    Case "AcDbPolyline" '-----------------------------
                        ' GetObject opens the entity through the transaction started above, so it
                        ' must stay inside the Using block.
                        Dim AcPol As Polyline = ObjId.GetObject(OpenMode.ForRead)
                        '-------------------------------------------------
                        'Get Custom Property
                        '-------------------------------------------------
                        For Each TblNm As String In TableList(AcPol.ObjectId)
                            Dim TblDic As Dictionary(Of String, String) = GetDataDict(AcPol.ObjectId, TblNm)
                            If TblDic.ContainsKey("Name") Then
                                DatKey = TblDic("Name").ToUpper
                                Exit For
                            End If
                        Next
                        ' When two objects end up with the same key, only the first one seen keeps
                        ' its area and vertices and the later ones are skipped here.
                        If Not ItmLst.Contains(DatKey) Then
                            ItmLst.Add(DatKey)
                            ItmAreDic.Add(DatKey, AcPol.Area)
                            ItmPntDic.Add(DatKey, SupExtEntity.Points(AcPol, 0))
                        End If
                        '
                    Case "AeccDbFeatureLine"
                        Dim AeFtL As Autodesk.Civil.DatabaseServices.FeatureLine = ObjId.GetObject(OpenMode.ForRead)
                        ' A feature line's own name replaces the handle key when IsValid accepts
                        ' it, and unlike the polyline case it is kept in its original case.
                        If GenStrings.IsValid(AeFtL.Name) Then DatKey = AeFtL.Name
                        If Not ItmLst.Contains(DatKey) Then
                            ItmLst.Add(DatKey)
                            ItmAreDic.Add(DatKey, AeFtL.Area)
                            ItmPntDic.Add(DatKey, SupExtEntity.Points(AeFtL, 0))
                        End If
                        '
                    Case "AeccDbCatchmentArea"
                        ' Catchments are read the same way as feature lines, but their area comes
                        ' from Area2d.
                        Dim AeCatArea As Autodesk.Civil.DatabaseServices.Catchment = ObjId.GetObject(OpenMode.ForRead)
                        If GenStrings.IsValid(AeCatArea.Name) Then DatKey = AeCatArea.Name
                        If Not ItmLst.Contains(DatKey) Then
                            ItmLst.Add(DatKey)
                            ItmAreDic.Add(DatKey, AeCatArea.Area2d)
                            ItmPntDic.Add(DatKey, SupExtEntity.Points(AeCatArea, 0))
                        End If
                        '
                End Select
                '-----------------------------------------------------
                'Get Custom Data
                '-----------------------------------------------------
                DatVls = TableList(ObjId)
                If DatVls.Count > 0 AndAlso Not ItmDatDic.ContainsKey(DatKey) Then
                    '
                    ItmDatDic.Add(DatKey, GetDataDict(ObjId, DatVls(0)))
                    '
                End If
                '
            Next
            '
            Trans.Commit()
        End Using
        '
        EchoString(ActEdt, "DS> Evaluating (" & CStr(ObjIds.Count) & ") Objects ... Done.", True)
        ' The completion message is pushed out before the modal save dialog opens.
        DoEvents()
        If ItmLst.Count > 0 Then
            ' Sorting once here fixes the row order for every per-item section written below.
            ItmLst.Sort()
            Using SavDlg As New SaveFileDialog
                Dim OutPth As String
                SavDlg.Filter = "SWMM Input Files (*.inp)|*.inp"
                SavDlg.Title = "Specify Output File"
                ' If the dialog is cancelled nothing is written and no message is shown.
                If SavDlg.ShowDialog = DialogResult.OK Then
                    ' One timestamp is taken so that the start, report start and end options all
                    ' get exactly the same date and time.
                    Dim Dts As Date = Now
                    OutPth = SavDlg.FileName
                    ' The False argument overwrites any existing file rather than appending, and
                    ' text is written in the system default encoding.
                    Using TxtDoc As New IO.StreamWriter(OutPth, False, System.Text.Encoding.Default)
                        '
                        With TxtDoc
                            '---------------------------------------------
                            'TITLE Section
                            '---------------------------------------------
                            .WriteLine("[TITLE]")
                            .WriteLine(";;Project Title/Notes")
                            .WriteLine("")
                            '---------------------------------------------
                            'OPTIONS Section
                            '---------------------------------------------
                            .WriteLine("[OPTIONS]")
                            ' Option keys are padded to 20 characters and followed by a tab,
                            ' giving key and value columns; all option values are fixed text and
                            ' none come from the drawing.
                            .WriteLine(LeftSet(";;Option", 20, " ") + vbTab + "Value")
                            .WriteLine(LeftSet("FLOW_UNITS", 20, " ") + vbTab + "CFS")
                            .WriteLine(LeftSet("INFILTRATION", 20, " ") + vbTab + "HORTON")
                            .WriteLine(LeftSet("FLOW_ROUTING", 20, " ") + vbTab + "DYNWAVE")
                            .WriteLine(LeftSet("LINK_OFFSETS", 20, " ") + vbTab + "DEPTH")
                            .WriteLine(LeftSet("MIN_SLOPE", 20, " ") + vbTab + "0")
                            .WriteLine(LeftSet("ALLOW_PONDING", 20, " ") + vbTab + "NO")
                            .WriteLine(LeftSet("SKIP_STEADY_STATE", 20, " ") + vbTab + "NO")
                            .WriteLine("")
                            ' The invariant culture keeps "/" as the date separator and ASCII
                            ' digits whatever the user's regional settings, so a date comes out
                            ' like 03/07/2024.
                            .WriteLine(LeftSet("START_DATE", 20, " ") + vbTab + Dts.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture))
                            .WriteLine(LeftSet("START_TIME", 20, " ") + vbTab + Dts.ToString("hh:mm:ss", System.Globalization.CultureInfo.InvariantCulture))
                            .WriteLine(LeftSet("REPORT_START_DATE", 20, " ") + vbTab + Dts.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture))
                            .WriteLine(LeftSet("REPORT_START_TIME", 20, " ") + vbTab + Dts.ToString("hh:mm:ss", System.Globalization.CultureInfo.InvariantCulture))
                            .WriteLine(LeftSet("END_DATE", 20, " ") + vbTab + Dts.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture))
                            .WriteLine(LeftSet("END_TIME", 20, " ") + vbTab + Dts.ToString("hh:mm:ss", System.Globalization.CultureInfo.InvariantCulture))
                            .WriteLine(LeftSet("SWEEP_START", 20, " ") + vbTab + "1/1")
                            .WriteLine(LeftSet("SWEEP_END", 20, " ") + vbTab + "12/31")
                            .WriteLine(LeftSet("DRY_DAYS", 20, " ") + vbTab + "0")
                            .WriteLine(LeftSet("REPORT_STEP", 20, " ") + vbTab + "00:15:00")
                            .WriteLine(LeftSet("WET_STEP", 20, " ") + vbTab + "00:05:00")
                            .WriteLine(LeftSet("DRY_STEP", 20, " ") + vbTab + "01:00:00")
                            .WriteLine(LeftSet("ROUTING_STEP", 20, " ") + vbTab + "0:00:30")
                            .WriteLine(LeftSet("RULE_STEP", 20, " ") + vbTab + "00:00:00")
                            .WriteLine("")
                            .WriteLine(LeftSet("INERTIAL_DAMPING", 20, " ") + vbTab + "PARTIAL")
                            .WriteLine(LeftSet("NORMAL_FLOW_LIMITED", 20, " ") + vbTab + "BOTH")
                            .WriteLine(LeftSet("FORCE_MAIN_EQUATION", 20, " ") + vbTab + "H-W")
                            .WriteLine(LeftSet("VARIABLE_STEP", 20, " ") + vbTab + "0.75")
                            .WriteLine(LeftSet("LENGTHENING_STEP", 20, " ") + vbTab + "0")
                            .WriteLine(LeftSet("MIN_SURFAREA", 20, " ") + vbTab + "0")
                            .WriteLine(LeftSet("MAX_TRIALS", 20, " ") + vbTab + "0")
                            .WriteLine(LeftSet("HEAD_TOLERANCE", 20, " ") + vbTab + "0")
                            .WriteLine(LeftSet("SYS_FLOW_TOL", 20, " ") + vbTab + "5")
                            .WriteLine(LeftSet("LAT_FLOW_TOL", 20, " ") + vbTab + "5")
                            .WriteLine(LeftSet("MINIMUM_STEP", 20, " ") + vbTab + "0.5")
                            .WriteLine(LeftSet("THREADS", 20, " ") + vbTab + "1")
                            .WriteLine("")
                            '
                            '---------------------------------------------
                            ' EVAPORATION Section
                            '---------------------------------------------
                            .WriteLine("[EVAPORATION]")
                            ' Evaporation is written as a constant rate of zero that applies only
                            ' in dry periods set to NO.
                            .WriteLine(LeftSet(";;Data Source", 16, " ") + vbTab + "Parameters")
                            .WriteLine(";;--------------" + vbTab + "----------------")
                            .WriteLine(LeftSet("CONSTANT", 16, " ") + vbTab + "0.0")
                            .WriteLine(LeftSet("DRY_ONLY", 16, " ") + vbTab + "NO")
                            .WriteLine("")
                            '--------------------------------------------
                            ' SUBCATCHMENT Section
                            '--------------------------------------------
                            .WriteLine("[SUBCATCHMENTS]")
                            ' Header and dashed rule lines start with ";;", which SWMM reads as
                            ' comments, so they only label the columns.
                            .WriteLine(LeftSet(";;Name", 16, " ") +
                                                           vbTab + LeftSet("Rain Gage", 16, " ") +
                                                           vbTab + LeftSet("Outlet", 16, " ") +
                                                           vbTab + LeftSet("Area", 8, " ") +
                                                           vbTab + LeftSet("%Imperv", 8, " ") +
                                                           vbTab + LeftSet("Width", 8, " ") +
                                                           vbTab + LeftSet("%Slope", 8, " ") +
                                                           vbTab + LeftSet("CurbLen", 8, " ") +
                                                           vbTab + LeftSet("SnowPack", 16, " "))
                            .WriteLine(";;--------------" +
                                                           vbTab + "----------------" +
                                                           vbTab + "----------------" +
                                                           vbTab + "--------" +
                                                           vbTab + "--------" +
                                                           vbTab + "--------" +
                                                           vbTab + "--------" +
                                                           vbTab + "--------" +
                                                           vbTab + "----------------")
                            '
                            Dim AcsPerAcr As Double = 1
                            ' Drawing areas are divided by this factor before being written, and
                            ' the choice depends only on whether the project's UniVal equals 6;
                            ' with the 43560 divisor an area of 87120 becomes 2.000.
                            If Project.SystemDetails("").UniVal = 6 Then AcsPerAcr = 4046.8594 Else AcsPerAcr = 43560
                            '
                            For Each ItmNam As String In ItmLst
                                ' The area is formatted with three decimals in the invariant
                                ' culture so the decimal mark is always a point, for example 10890
                                ' / 43560 gives "0.250".
                                Dim AreVal As String = DivideBy(ItmAreDic(ItmNam), AcsPerAcr).ToString("0.000", System.Globalization.CultureInfo.InvariantCulture)
                                ' These defaults are used when the object had no attached table or
                                ' the table lacks the matching field; "*" leaves the outlet
                                ' unassigned.
                                Dim ImpVal As String = "0"
                                Dim ImpKey As String = "%Imperv"
                                Dim PolVal As String = "*"
                                Dim PolKey As String = "Outlet"
                                Dim SlpVal As String = "0"
                                Dim SlpKey As String = "%Slope"
                                Dim WidVal As String = "0"
                                Dim WidKey As String = "Width"
                                '
                                'Checking Data
                                '
                                If ItmDatDic.ContainsKey(ItmNam) Then
                                    Dim DatDic As Dictionary(Of String, String) = ItmDatDic(ItmNam)
                                    ' Table values are copied as raw text, with no numeric check
                                    ' or reformatting, so whatever is stored in the table appears
                                    ' in the file.
                                    If DatDic.ContainsKey(ImpKey) Then ImpVal = DatDic(ImpKey)
                                    If DatDic.ContainsKey(PolKey) Then PolVal = DatDic(PolKey)
                                    If DatDic.ContainsKey(SlpKey) Then SlpVal = DatDic(SlpKey)
                                    If DatDic.ContainsKey(WidKey) Then WidVal = DatDic(WidKey)
                                End If
                                '
                                'Writing Values
                                '
                                .Write(LeftSet(ItmNam, 18, " ") + vbTab)
                                '
                                ' "Rain Gage"
                                .Write(LeftSet("*", 18, " ") + vbTab)
                                '
                                'Outlet
                                '
                                .Write(LeftSet(PolVal, 16, " ") + vbTab)
                                '
                                'Area
                                '
                                .Write(LeftSet(AreVal, 8, " ") + vbTab)
                                '
                                '%Imperv
                                '
                                .Write(LeftSet(ImpVal, 8, " ") + vbTab)
                                '
                                'Width
                                '
                                .Write(LeftSet(WidVal, 8, " ") + vbTab)
                                '
                                'Slope
                                '
                                .Write(LeftSet(SlpVal, 8, " ") + vbTab)
                                '
                                'CurbLen
                                '
                                .Write(LeftSet("0", 12, " ") + vbTab)
                                '
                                'SnowPack
                                '
                                .Write(StrDup(16, " "))
                                '
                                '................
                                .WriteLine()
                                '
                            Next
                            .WriteLine("")
                            '--------------------------------------------
                            'SUB AREA Section
                            '--------------------------------------------
                            .WriteLine("[SUBAREAS]")
                            .WriteLine(LeftSet(";;Subcatchment", 16, " ") +
                                                           vbTab + LeftSet("N-Imperv", 10, " ") +
                                                           vbTab + LeftSet("N-Perv", 10, " ") +
                                                           vbTab + LeftSet("S-Imperv", 10, " ") +
                                                           vbTab + LeftSet("S-Perv", 10, " ") +
                                                           vbTab + LeftSet("PctZero", 10, " ") +
                                                           vbTab + LeftSet("RouteTo", 10, " ") +
                                                           vbTab + "PctRouted", 10)
                            .WriteLine(";;--------------" +
                                                           vbTab + "----------" +
                                                           vbTab + "----------" +
                                                           vbTab + "----------" +
                                                           vbTab + "----------" +
                                                           vbTab + "----------" +
                                                           vbTab + "----------" +
                                                           vbTab + "----------")
                            '
                            For Each ItmNam As String In ItmLst
                                '
                                .Write(LeftSet(ItmNam, 16, " ") + vbTab)
                                '
                                ' "N-Imperv"
                                .Write(LeftSet("0.016", 10, " ") + vbTab)
                                '
                                ' "N-Perv"
                                .Write(LeftSet("0.025", 10, " ") + vbTab)
                                '
                                ' "S-Imperv"
                                .Write(LeftSet("0.1", 10, " ") + vbTab)
                                '
                                ' "S-Perv"
                                .Write(LeftSet("0.3", 10, " ") + vbTab)
                                '
                                ' "PctZero"
                                .Write(LeftSet("1", 10, " ") + vbTab)
                                '
                                'Route To
                                '
                                .Write(LeftSet("OUTLET", 10, " ") + vbTab)
                                '
                                'Percent Routed
                                '
                                .Write(StrDup(10, " "))
                                '
                                '-----------------------------------------
                                .WriteLine()
                                '
                            Next
                            .WriteLine("")
                            '
                            '---------------------------------------------
                            'INFILTRATION section
                            '---------------------------------------------
                            .WriteLine("[INFILTRATION]")
                            .WriteLine(LeftSet(";;Subcatchment", 16, " ") +
                                                           vbTab + LeftSet("Param1", 10, " ") +
                                                           vbTab + LeftSet("Param2", 10, " ") +
                                                           vbTab + LeftSet("Param3", 10, " ") +
                                                           vbTab + LeftSet("Param4", 10, " ") +
                                                           vbTab + LeftSet("Param5", 10, " "))
                            .WriteLine(";;--------------" +
                                                           vbTab + "----------" +
                                                           vbTab + "----------" +
                                                           vbTab + "----------" +
                                                           vbTab + "----------" +
                                                           vbTab + "----------")
                            '
                            For Each ItmNam As String In ItmLst
                                ' The five infiltration parameters are the same constants for
                                ' every subcatchment and are read under the HORTON model chosen in
                                ' the OPTIONS section.
                                .Write(LeftSet(ItmNam, 16, " ") + vbTab)
                                '
                                'Param1
                                .Write(LeftSet("0.51", 10, " ") + vbTab)
                                'Param2
                                .Write(LeftSet("0.50", 10, " ") + vbTab)
                                'Param3
                                .Write(LeftSet("0.0018", 10, " ") + vbTab)
                                'Param4
                                .Write(LeftSet("7", 10, " ") + vbTab)
                                'Param5
                                .Write(LeftSet("0", 10, " "))
                                '
                                .WriteLine()
                            Next
                            '
                            .WriteLine("")
                            '---------------------------------------------
                            'REPORT Section
                            '---------------------------------------------
                            .WriteLine("[REPORT]")
                            .WriteLine(";;Reporting Options")
                            ' The report section asks for results for all subcatchments, nodes and
                            ' links.
                            .WriteLine("SUBCATCHMENTS" + vbTab + "ALL")
                            .WriteLine("NODES" + vbTab + "ALL")
                            .WriteLine("LINKS" + vbTab + "ALL")
                            .WriteLine("")
                            ' The TAGS section is written with a header only and has no entries.
                            .WriteLine("[TAGS]")
                            '
                            .WriteLine("")
                            '---------------------------------------------
                            'MAP section
                            '---------------------------------------------
                            .WriteLine("[MAP]")
                            ' The map extent is a fixed 0 to 10000 box and is not derived from the
                            ' drawing's coordinates, and map units are set to None.
                            .WriteLine("DIMENSIONS" + vbTab + "0.000" + vbTab + "0.000" + vbTab + "10000.000" + vbTab + "10000.000")
                            .WriteLine("Units" + vbTab + "None")
                            .WriteLine("")
                            '---------------------------------------------
                            'COORDINATES section
                            '---------------------------------------------
                            .WriteLine("[COORDINATES]")
                            .WriteLine(LeftSet(";;Node", 16, " ") +
                                                           vbTab + LeftSet("X-Coord", 18, " ") +
                                                           vbTab + LeftSet("Y-Coord", 18, " "))
                            .WriteLine(";;--------------" +
                                                           vbTab + "------------------" +
                                                           vbTab + "------------------")
                            '
                            .WriteLine("")
                            '---------------------------------------------
                            'VERTICES section
                            '---------------------------------------------
                            .WriteLine("[VERTICES]")
                            .WriteLine(LeftSet(";;Link", 16, " ") +
                                                           vbTab + LeftSet("X-Coord", 18, " ") +
                                                           vbTab + LeftSet("Y-Coord", 18, " "))
                            .WriteLine(";;--------------" +
                                                           vbTab + "------------------" +
                                                           vbTab + "------------------")
                            '
                            .WriteLine("")
                            '---------------------------------------------
                            'POLYGONS section
                            '---------------------------------------------
                            .WriteLine("[Polygons]")
                            .WriteLine(LeftSet(";;Subcatchment", 16, " ") +
                                           vbTab + LeftSet("X-Coord", 18, " ") +
                                           vbTab + LeftSet("Y-Coord", 18, " "))
                            .WriteLine(";;--------------" +
                                           vbTab + "------------------" +
                                           vbTab + "------------------")
                            '
                            For Each ItmNam As String In ItmLst
                                ' Every name in ItmLst has a vertex list, because both were added
                                ' together during collection.
                                Dim PntLst As List(Of Point3d) = ItmPntDic(ItmNam)
                                ' One row is written per vertex, with the subcatchment name
                                ' repeated on each, so a square boundary yields four rows under
                                ' one name.
                                For Each Pnt3 As Point3d In PntLst
                                    ' Only X and Y are written, with three decimals in the
                                    ' invariant culture; Z is dropped.
                                    Dim XVal As String = Pnt3.X.ToString("0.000", System.Globalization.CultureInfo.InvariantCulture)
                                    Dim YVal As String = Pnt3.Y.ToString("0.000", System.Globalization.CultureInfo.InvariantCulture)
                                    '
                                    .Write(LeftSet(ItmNam, 16, " ") + vbTab)
                                    .Write(LeftSet(XVal, 18, " ") + vbTab)
                                    .Write(LeftSet(YVal, 18, " "))
                                    .WriteLine()
                                Next
                            Next
                            '
                        End With
                        TxtDoc.Close()
                        '
                    End Using
                    '
                End If
                '
            End Using
        Else
            '
            EchoString(ActEdt, "DS> No Qualifying Items Found !!!", True)
            '
        End If
        '
    End Sub
    '
    ' Format Point
    '
    Private Function FormatPoint(OrgStr As String, NumDec As Integer) As String
        ' The numeric format applied to each coordinate comes from FormatStr for the requested
        ' number of decimals.
        Dim DciStr As String = FormatStr(NumDec, False)
        '
        OrgStr = OrgStr.Replace("(", "").Replace(")", "")
        OrgStr = OrgStr.Replace("'", "")
        ' Splitting on commas gives one entry per coordinate, three for the example above.
        Dim PntLst As New List(Of String)(OrgStr.Split(","))
        Dim RetStr As String = ""
        For Each Par As String In PntLst
            ' A line break is added before every value except the first, because RetStr fails
            ' IsValid until something has been appended.
            RetStr &= IIf(GenStrings.IsValid(RetStr), vbCrLf, "")
            RetStr &= ToDouble(Par).ToString(DciStr)
        Next
        ' For the example above the result is three lines, one per coordinate, each formatted with
        ' the format from FormatStr.
        Return RetStr
    End Function
End Module
