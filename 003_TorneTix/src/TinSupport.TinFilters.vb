' Builds the menu filter labels for TIN file formats. A private dictionary maps each label to
' whether that format is offered for export. The two public functions build fresh lists from it.
' The import list takes every label and sorts it. The export list keeps only labels flagged True,
' in dictionary enumeration order, unsorted.
Partial Public Module TinSupport

#Region "Oasis montaj Menu Filters"

    ''' <summary>
    ''' Labels must be unique, because Add throws on a duplicate key. Each call builds a new
    ''' dictionary, so callers never share state.
    ''' </summary>
    Private Function TinFiltDict() As Dictionary(Of String, Boolean)
        Dim tinfilters As New Dictionary(Of String, Boolean)

        tinfilters.Add("Autodesk Binary Pnt/Tin (*.tin)", False)
        tinfilters.Add("Carlson Binary Tin (*.tin)", False)
        tinfilters.Add("ESRI ArcInfo UnGenTin (*.net)", True)
        tinfilters.Add("ESRI ADF TinSurface (tdenv.adf)", False)
        tinfilters.Add("GoCAD Tsurf Format (*.ts)", True)
        tinfilters.Add("LandXML Single Surface (*.xml)", True)
        tinfilters.Add("Leica Terrain Model (*.trm)", False)
        tinfilters.Add("MapWorks Surface Tin (*.mst)", True)
        tinfilters.Add("Topcon Surface Tin (*.tn3)", True)
        ' The Trimble format is exportable only while a debugger is attached. So the export list
        ' has 7 entries under a debugger and 6 otherwise, while the import list always has 11.
        If System.Diagnostics.Debugger.IsAttached = True Then
            tinfilters.Add("Trimble Tin Models (*.ttm)", True)
        Else
            tinfilters.Add("Trimble Tin Models (*.ttm)", False)
        End If


        tinfilters.Add("VTP Intermediate TIN Format (*.itf)", True)
        Return tinfilters
    End Function

    Public Function TinImportFilters() As List(Of String)

        Dim tinfilters As New List(Of String)

        For Each filt In TinFiltDict()
            tinfilters.Add(filt.Key)
        Next
        ' Sort uses the default string comparer, so import order is alphabetical whatever order
        ' the entries were added in.
        tinfilters.Sort()
        Return tinfilters

    End Function

    Public Function TinExportFilters() As List(Of String)

        Dim tinfilters As New List(Of String)

        For Each filt In TinFiltDict()
            ' Example: "Leica Terrain Model (*.trm)" is False, so it shows only in the import
            ' list.
            If filt.Value = True Then
                tinfilters.Add(filt.Key)
            End If
        Next

        Return tinfilters

    End Function
#End Region

End Module
