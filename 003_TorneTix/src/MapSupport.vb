''' <summary>
''' Builds the file type lists used by the map dialogs. There is one list for import and one for
''' export. Each function fills its list in a fixed order and returns it, and the dialogs turn the
''' entries into their file filters. The two lists differ. Import accepts more formats, such as csv,
''' dlg, kml and shp. Export adds a plain text entry that import does not offer.
''' </summary>
Public Module MapSupport

  ' The file type lists of the map file dialogs (MapImport, MapExport, SurOpsManager), kept like those of
  ' MeshSupport and GridSupport. The lists hold the formats MapFile.Import and MapFile.Export handle, one extension
  ' an entry.

  Public Function MapImportFilters() As List(Of String)
    ' Each call builds a new list, so a caller can add, remove or reorder entries without changing
    ' what later calls return.
    MapImportFilters = New List(Of String)
    MapImportFilters.Add("Surfer Blanking File (*.bln)")
    MapImportFilters.Add("Comma Separated Values (*.csv)")
    MapImportFilters.Add("USGS Digital Line Graph (*.dlg)")
    ' This entry and the other line file entries that follow each carry their own extension, so
    ' every format gets its own filter line.
    MapImportFilters.Add("USGS Digital Line Graph Optional (*.opt)")
    MapImportFilters.Add("FLT Line File (*.flt)")
    MapImportFilters.Add("UNG Line File (*.ung)")
    MapImportFilters.Add("LF Line File (*.lf)")
    MapImportFilters.Add("Generate File (*.gen)")
    MapImportFilters.Add("MOS Generate File (*.mos)")
    MapImportFilters.Add("INP Generate File (*.inp)")
    MapImportFilters.Add("GeoJSON File (*.geojson)")
    MapImportFilters.Add("Geography Markup Language (*.gml)")
    MapImportFilters.Add("GZip Compressed Map File (*.gz)")
    MapImportFilters.Add("GPS Exchange Format (*.gpx)")
    MapImportFilters.Add("Keyhole Markup Language (*.kml)")
    MapImportFilters.Add("Keyhole Markup Language Zipped (*.kmz)")
    MapImportFilters.Add("KOF Coordinate File (*.kof)")
    MapImportFilters.Add("MapInfo Interchange Format (*.mif)")
    MapImportFilters.Add("OpenStreetMap File (*.osm)")
    MapImportFilters.Add("PLN Line File (*.pln)")
    MapImportFilters.Add("ESRI Shape File (*.shp)")
    MapImportFilters.Add("SurfCAD File (*.sos)")
    MapImportFilters.Add("MapInfo Table (*.tab)")
    MapImportFilters.Add("TIT Line File (*.tit)")
    MapImportFilters.Add("LandXML File (*.xml)")
  End Function

  ''' <summary>
  ''' The export entries are kept in order of their extensions, from bln through txt.
  ''' </summary>
  Public Function MapExportFilters() As List(Of String)
    MapExportFilters = New List(Of String)
    MapExportFilters.Add("Surfer Blanking File (*.bln)")
    MapExportFilters.Add("FLT Line File (*.flt)")
    MapExportFilters.Add("GeoJSON File (*.geojson)")
    MapExportFilters.Add("Geography Markup Language (*.gml)")
    MapExportFilters.Add("GPS Exchange Format (*.gpx)")
    MapExportFilters.Add("LF Line File (*.lf)")
    MapExportFilters.Add("MapInfo Interchange Format (*.mif)")
    MapExportFilters.Add("MOS Generate File (*.mos)")
    MapExportFilters.Add("OpenStreetMap File (*.osm)")
    MapExportFilters.Add("PLN Line File (*.pln)")
    MapExportFilters.Add("ESRI Shape File (*.shp)")
    ' The Text File entry appears only in the export list, so text is a format the map code writes
    ' but never reads.
    MapExportFilters.Add("Text File (*.txt)")
  End Function

End Module
