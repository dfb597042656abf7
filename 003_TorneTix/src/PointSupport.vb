''' <summary>
''' Supplies the point-file filter lists for file dialogs and two small wrappers that read and write
''' survey points through PointFile. A single table of filter descriptions, each flagged for import
''' and export, feeds both filter lists and is rebuilt on every call. Reading and writing each
''' create a new PointFile, run Import or Export on the given file name, and then drop the object.
''' </summary>
Public Module PointSupport

#Region "Import/Export Support"

    ''' <summary>
    ''' Each key is a dialog description that ends with its extension pattern. The first flag of the
    ''' pair marks the entry as importable and the second as exportable, as the two filter functions
    ''' read them. Keys must stay unique, because Add throws on a duplicate, so the two *.crd
    ''' entries differ only in their descriptions.
    ''' </summary>
    Private Function PntFiltDict() As Dictionary(Of String, DotNetSupp.GenBoolean.BooleanPair)
        Dim Rtn As New Dictionary(Of String, DotNetSupp.GenBoolean.BooleanPair)
        Rtn.Add("AASHTO SDMS Calculated File (*.cal)", New DotNetSupp.GenBoolean.BooleanPair(True, True))
        Rtn.Add("ASCII Data File (*.dat)", New DotNetSupp.GenBoolean.BooleanPair(True, True))
        Rtn.Add("ASCII Text File (*.asc)", New DotNetSupp.GenBoolean.BooleanPair(True, True))
        Rtn.Add("ASCII Text File (*.txt)", New DotNetSupp.GenBoolean.BooleanPair(True, True))
        Rtn.Add("AGT ProCogo File (*.cgo)", New DotNetSupp.GenBoolean.BooleanPair(True, False))
        Rtn.Add("AGT ProCogo Database (*.cgx)", New DotNetSupp.GenBoolean.BooleanPair(True, False))
        Rtn.Add("Autodesk Land Desktop Database (*.mdb)", New DotNetSupp.GenBoolean.BooleanPair(True, False))
        Rtn.Add("Autodesk Uploadable File (*.auf)", New DotNetSupp.GenBoolean.BooleanPair(True, True))
        Rtn.Add("Carlson Civil/Survey File (*.crdb)", New DotNetSupp.GenBoolean.BooleanPair(True, True))
        Rtn.Add("Carlson Survey/SurvCADD File (*.crd)", New DotNetSupp.GenBoolean.BooleanPair(True, True))
        Rtn.Add("C&G Survey Coordinates (*.crd)", New DotNetSupp.GenBoolean.BooleanPair(True, False))
        Rtn.Add("Comma Separated Values (*.csv)", New DotNetSupp.GenBoolean.BooleanPair(True, False))
        Rtn.Add("CivilSoft Coordinates (*.pro)", New DotNetSupp.GenBoolean.BooleanPair(True, True))
        Rtn.Add("dBase Database File (*.dbf)", New DotNetSupp.GenBoolean.BooleanPair(False, True))
        Rtn.Add("Drawing Exchange File (*.dxf)", New DotNetSupp.GenBoolean.BooleanPair(False, True))
        Rtn.Add("Drawing Script File (*.scr)", New DotNetSupp.GenBoolean.BooleanPair(False, True))
        Rtn.Add("ESRI Shape File (*.shp)", New DotNetSupp.GenBoolean.BooleanPair(False, True))
        Rtn.Add("Extensible Markup Language (*.xml)", New DotNetSupp.GenBoolean.BooleanPair(False, True))
        Rtn.Add("Leica GSI Coordinates (*.gsi)", New DotNetSupp.GenBoolean.BooleanPair(True, False))
        Rtn.Add("Microsoft Excel OpenXML Spreadsheet (*.xlsx)", New DotNetSupp.GenBoolean.BooleanPair(True, True))
        Rtn.Add("MinePro Loop Coordinates (*.lup)", New DotNetSupp.GenBoolean.BooleanPair(True, False))
        Rtn.Add("Simplicity Point File (*.zak)", New DotNetSupp.GenBoolean.BooleanPair(True, False))
        Rtn.Add("Trimble JOB XML Export (*.jxl)", New DotNetSupp.GenBoolean.BooleanPair(True, False))
        Rtn.Add("Tripod Data Systems CR5 File (*.cr5)", New DotNetSupp.GenBoolean.BooleanPair(True, True))
        Rtn.Add("Tripod Data Systems TDS File (*.tds)", New DotNetSupp.GenBoolean.BooleanPair(True, False))
        Return Rtn
    End Function

    Public Function PntImportFilters() As List(Of String)
        Dim Rtn As New List(Of String)
        ' Only entries whose first flag is set are kept, so "dBase Database File (*.dbf)", which
        ' is (False, True), is left out here.
        For Each kvp As KeyValuePair(Of String, DotNetSupp.GenBoolean.BooleanPair) In PntFiltDict()
            If kvp.Value.Item1 Then
                Rtn.Add(kvp.Key)
            End If
        Next
        ' Sorting puts the import list in alphabetical order, independent of the table order. The
        ' export list below is not sorted.
        Rtn.Sort()
        Return Rtn
    End Function

    Public Function PntExportFilters() As List(Of String)
        Dim Rtn As New List(Of String)
        For Each kvp As KeyValuePair(Of String, DotNetSupp.GenBoolean.BooleanPair) In PntFiltDict()
            ' Only entries whose second flag is set are kept, so "Leica GSI Coordinates (*.gsi)",
            ' which is (True, False), is left out here.
            If kvp.Value.Item2 Then
                Rtn.Add(kvp.Key)
            End If
        Next
        Return Rtn
    End Function

    Public Function PntFileRead(ByVal FilNam As String) As List(Of SurveyPoint)
        Dim Rtn As New List(Of SurveyPoint)
        Dim PntFil As New PointFile
        PntFil.Import(FilNam)
        ' When the import is not valid, the empty list created above is returned, so callers get
        ' no points rather than a partial set.
        If PntFil.IsValid Then
            Rtn = PntFil.SurveyPoints
        End If
        PntFil = Nothing
        Return Rtn
    End Function

    Public Function PntFileWrite(ByVal FilNam As String,
                                 ByRef PntLst As List(Of SurveyPoint)) As Boolean
        Dim Rtn As Boolean = False
        Dim PntFil As New PointFile
        ' The PointFile is new, so these are the only points it holds when Export runs. The result
        ' is Export's own Boolean.
        PntFil.SurveyPoints = PntLst
        Rtn = PntFil.Export(FilNam)
        PntFil = Nothing
        Return Rtn
    End Function

#End Region ' Import/Export Support

End Module
