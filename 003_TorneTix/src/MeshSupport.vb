Public Module MeshSupport

  'Alias Wavefront Object Files(*.obj)
  '    3dStudio Mesh Files(*.3ds)
  '    Collada Files(*.dae)
  '    Polygon File Format(*.ply)
  '    Stereolithography Format(*.stl)

  'Export Options
  '  Alias Wavefront Object(*.obj)
  '  Polygon File Format (*.ply)
  '  Stereolithography Surface Mesh Ascii(*.stl)
  '  Stereolithography Surface Mesh Binary(*.stl)

    Public Structure MesTriangle
        Public Id1 As UInt32
        Public Id2 As UInt32
        Public Id3 As UInt32
        Public Mat As String
    End Structure

  Public Function MesImportFilters() As List(Of String)
    MesImportFilters = New List(Of String)
    MesImportFilters.Add("Alias Wavefront Object (*.obj)")
    ' The 3ds filter is offered only while a debugger is attached.
    If Debugger.IsAttached Then MesImportFilters.Add("Autodesk 3dStudio Files (*.3ds)")
    MesImportFilters.Add("Khronos Collada Files (*.dae)")
    MesImportFilters.Add("Polygon File Format (*.ply)")
    MesImportFilters.Add("Stereolithography Surface Mesh (*.stl)")
  End Function

  Public Function MesExportFilters() As List(Of String)
    MesExportFilters = New List(Of String)
    MesExportFilters.Add("Alias Wavefront Object (*.obj)")
    MesExportFilters.Add("Polygon File Format (*.ply)")
    MesExportFilters.Add("Stereolithography Surface Mesh Ascii (*.stl)")
    MesExportFilters.Add("Stereolithography Surface Mesh Binary (*.stl)")
  End Function

    ''' <summary>
    ''' Maps an export filter string to 0 (non-STL), 1 (ASCII STL) or 2 (binary STL). The match
    ''' ignores case. An STL filter that names neither ASCII nor binary gives 0.
    ''' </summary>
    Public Function MesOutputOption(FltStr As String) As Integer
    MesOutputOption = 0
    If FltStr.ToUpper.Contains("*.STL") Then
      If FltStr.ToUpper.Contains("ASCII") Then
        MesOutputOption = 1
      ElseIf FltStr.ToUpper.Contains("BINARY") Then
        MesOutputOption = 2
      End If
    End If
  End Function

End Module
