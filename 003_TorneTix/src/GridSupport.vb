' Describes a fixed-layout header record for surface grid files and keeps one table of grid
' file-format filter strings, each flagged for import and export. The import and export list
' functions enumerate that table and keep the entries whose first or second flag is set. A
' separate function turns a chosen filter string into a numeric code that tells the .grd variants
' apart.
Option Strict Off
Option Explicit On

Imports DotNetSupp

Public Module GridSupport

    'Id Strings
    Public Const GrdIds As String = "MapWorks Surface Grid"

    'Grid Headers
    Public Structure GridHeader

        ''' <summary>
        ''' VBFixedString pads or truncates these strings to a set width in VB file I/O, so the
        ''' record keeps a constant byte layout. The 21-character width equals the length of GrdIds.
        ''' </summary>
        <VBFixedString(21)> Dim HdrStr As String
        Dim HdrVer As Short
        <VBFixedString(80)> Dim DesStr As String
        Dim PrjCod As Integer
        <VBFixedString(30)> Dim CreNam As String
        Dim DatTim As Date
        Dim EasMin As Double
        Dim NorMin As Double
        Dim EasMax As Double
        Dim NorMax As Double
        Dim ElvMin As Double
        Dim ElvMax As Double
        Dim NumRow As Integer
        Dim NumCol As Integer
        Dim CelWid As Double
        Dim CelHgt As Double
        Dim Rotate As Double
        Dim NulVal As Double
    End Structure

    ''' <summary>
    ''' A new dictionary is built on every call, so callers cannot change the shared table. Add
    ''' throws on a duplicate key, so each filter text must be unique; the two .grd entries differ
    ''' in their wording. Item1 marks import and Item2 marks export.
    ''' </summary>
    Private Function GrdFiltDict() As SortedDictionary(Of String, GenBoolean.BooleanPair)

        GrdFiltDict = New SortedDictionary(Of String, GenBoolean.BooleanPair)

        GrdFiltDict.Add("Carlson SurvCADD Grid (*.grd)", New GenBoolean.BooleanPair(True, True))
        GrdFiltDict.Add("Comma Separate ASCII (*.csv)", New GenBoolean.BooleanPair(False, True))
        GrdFiltDict.Add("Drawing Exchange File (*.dxf)", New GenBoolean.BooleanPair(False, True))
        GrdFiltDict.Add("ENVI Raster Band Interleaved (*.bil)", New GenBoolean.BooleanPair(True, True))
        GrdFiltDict.Add("Erdas Imagine Raster Image (*.img)", New GenBoolean.BooleanPair(True, True))
        GrdFiltDict.Add("ESRI ArcInfo Interchange File (*.e00)", New GenBoolean.BooleanPair(True, False))
        GrdFiltDict.Add("ESRI ArcView Ascii Grid (*.asc)", New GenBoolean.BooleanPair(True, True))
        GrdFiltDict.Add("ESRI ArcView Grid Float (*.flt)", New GenBoolean.BooleanPair(True, True))
        GrdFiltDict.Add("ESRI ArcGrid Floating Point (w001001.adf)", New GenBoolean.BooleanPair(True, False))
        GrdFiltDict.Add("GeoReferenced Tagged Image Format (*.tif)", New GenBoolean.BooleanPair(True, True))
        GrdFiltDict.Add("Grid Exchange File (*.gxf)", New GenBoolean.BooleanPair(True, True))
        GrdFiltDict.Add("MapWorks Surface Grid (*.msg)", New GenBoolean.BooleanPair(True, True))
        GrdFiltDict.Add("NGA Digital Terrain Elev Level 0 (*.dt0)", New GenBoolean.BooleanPair(True, False))
        GrdFiltDict.Add("NGA Digital Terrain Elev Level 1 (*.dt1)", New GenBoolean.BooleanPair(True, False))
        GrdFiltDict.Add("NGA Digital Terrain Elev Level 2 (*.dt2)", New GenBoolean.BooleanPair(True, False))
        GrdFiltDict.Add("SAGA Binary Grid (*.sdat)", New GenBoolean.BooleanPair(True, True))
        GrdFiltDict.Add("Surfer Ascii/Binary Grid (*.grd)", New GenBoolean.BooleanPair(True, True))
        GrdFiltDict.Add("USGS Digital Elevation Model (*.dem)", New GenBoolean.BooleanPair(True, False))
        GrdFiltDict.Add("VTP Binary Terrain (*.bt)", New GenBoolean.BooleanPair(True, True))

    End Function

    Public Function GrdImportFilters() As List(Of String)

        GrdImportFilters = New List(Of String)
        For Each KV As KeyValuePair(Of String, GenBoolean.BooleanPair) In GrdFiltDict()
            If KV.Value.Item1 Then GrdImportFilters.Add(KV.Key)
        Next KV
        ' Sorting uses the default string comparer, which matches the dictionary's own key order.
        GrdImportFilters.Sort()

    End Function

    Public Function GrdExportFilters() As List(Of String)

        GrdExportFilters = New List(Of String)
        ' No sort is done here, so export entries keep the dictionary's sorted key order.
        For Each KV As KeyValuePair(Of String, GenBoolean.BooleanPair) In GrdFiltDict()
            If KV.Value.Item2 Then GrdExportFilters.Add(KV.Key)
        Next KV

    End Function

    ''' <summary>
    ''' Matching is case-insensitive because of ToUpper. Any string without "*.GRD" gives 0, so
    ''' "*.csv" gives 0. Of the two .grd entries in the table, one contains CARLSON and gives 1, and
    ''' the other contains ASCII and gives 2. So 3 only comes from strings that are not in the
    ''' table.
    ''' </summary>
    Public Function GrdOutputOption(ByVal FltStr As String) As Integer

        GrdOutputOption = 0
        If FltStr.ToUpper.Contains("*.GRD") Then
            If FltStr.ToUpper.Contains("CARLSON") Then
                GrdOutputOption = 1
            ElseIf FltStr.ToUpper.Contains("ASCII") Then
                GrdOutputOption = 2
            Else
                GrdOutputOption = 3
            End If
        End If

    End Function

End Module
