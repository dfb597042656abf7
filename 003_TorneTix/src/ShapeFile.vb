Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Globalization
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri
Imports NetTopologySuite.IO.Esri.Dbf.Fields

'   Esri shapefile (.shp, .shx, .dbf) reading and writing for the map, parcel, point and surface tools; the file
'   format is handled by NetTopologySuite.IO.Esri.Shapefile.
'
'   Reading: Open loads every record; Count, FileType/FileCode, Extents and FieldList describe the file, and
'   ReadPoint, ReadPoints and ReadData give a record by its zero-based index. What could not be read is listed in
'   ErrorList.
'   Writing: Create names the file and its shape type, AddField(s) sets the attribute fields, then each feature is
'   WritePoint or WritePoints followed by WriteData. A WriteData with no shape before it makes a record with a
'   null shape. The files are written when the object is closed or disposed.

Public Class ShapeFile
    Implements IDisposable

    ''' <summary>
    ''' Always ends in ".shp" once ShpPath has set it.
    ''' </summary>
    Private _FilNam As String = ""
    Private _ShpTyp As ShapeSupport.ShapeType = ShapeSupport.ShapeType.Null
    ''' <summary>
    ''' The field definitions in order: from the .dbf after Open, or from AddField after Create.
    ''' </summary>
    Private _FldLst As New List(Of GenDataTable.DataField)
    ''' <summary>
    ''' One entry per record, holding a list of parts that are each a list of vertices. It is
    ''' Nothing for a record made by WriteData alone.
    ''' </summary>
    Private _RecPts As New List(Of List(Of List(Of Point3d)))
    ''' <summary>
    ''' Runs parallel to _RecPts by index. In write mode, Nothing marks a feature still waiting for
    ''' WriteData.
    ''' </summary>
    Private _RecDat As New List(Of Dictionary(Of String, String))
    ''' <summary>
    ''' Only Open grows this box; Create resets it and writing leaves it as reset.
    ''' </summary>
    Private _ExtVal As New Extents3d
    Private _ErrLst As New List(Of String)
    ''' <summary>
    ''' True between Create and Close; it decides whether Close writes the files.
    ''' </summary>
    Private _WrtMod As Boolean = False

    ''' <summary>Kept for the callers that turn command-line echo off; errors are only listed in ErrorList.</summary>
    Public Property EchoCmds As Boolean = True

    Public ReadOnly Property Count As Integer
        Get
            ' Counts every record, null-shape ones included.
            Return _RecPts.Count
        End Get
    End Property

    Public ReadOnly Property FileType As ShapeSupport.ShapeType
        Get
            Return _ShpTyp
        End Get
    End Property

    ''' <summary>The shape type as its shapefile code (1 point, 3 polyline, 5 polygon, 11/13/15 with Z …).</summary>
    Public ReadOnly Property FileCode As Integer
        Get
            ' The enum value is taken as the code. When reading it comes from ShapeIntType of
            ' EsriCode.
            Return CInt(_ShpTyp)
        End Get
    End Property

    ''' <summary>The box of every vertex read.</summary>
    Public ReadOnly Property Extents As Extents3d
        Get
            Return _ExtVal
        End Get
    End Property

    Public ReadOnly Property FieldList As List(Of GenDataTable.DataField)
        Get
            ' The live list is returned, so changes made by a caller change the fields that get
            ' written.
            Return _FldLst
        End Get
    End Property

    Public ReadOnly Property ErrorList As List(Of String)
        Get
            ' Open and Create clear this list. Reading, AddField and WriteFiles add to it instead
            ' of throwing.
            Return _ErrLst
        End Get
    End Property

    ''' <summary>
    ''' The extension check ignores case: "roads.SHP" is kept, "roads" becomes "roads.shp", and
    ''' "roads.dbf" becomes "roads.dbf.shp".
    ''' </summary>
    Private Shared Function ShpPath(ByVal FilNam As String) As String
        If IO.Path.GetExtension(FilNam).ToLower = ".shp" Then Return FilNam
        Return FilNam & ".shp"
    End Function

#Region " READING "

    Public Sub Open(ByVal FilNam As String)
        ' Close runs first so a pending Create is written before its state is cleared.
        Close()
        _FilNam = ShpPath(FilNam)
        _WrtMod = False
        _FldLst.Clear() : _RecPts.Clear() : _RecDat.Clear() : _ErrLst.Clear()
        _ExtVal = New Extents3d
        _ShpTyp = ShapeSupport.ShapeType.Null
        ' For a missing file, the error is listed and the object stays empty, with a Null type.
        If Not IO.File.Exists(_FilNam) Then
            _ErrLst.Add("File not found: " & _FilNam)
            Exit Sub
        End If
        ' The first vertex seeds the box, so the extents cover only real vertices.
        Dim AnyPnt As Boolean = False
        Try
            Using ShpRdr As NetTopologySuite.IO.Esri.Shapefiles.Readers.ShapefileReader = NetTopologySuite.IO.Esri.Shapefile.OpenRead(_FilNam)
                _ShpTyp = ShapeSupport.ShapeIntType(EsriCode(ShpRdr.ShapeType))
                For Each DbfFld As DbfField In ShpRdr.Fields
                    ' Each dBASE field type is reduced to one letter by FieldCode.
                    _FldLst.Add(New GenDataTable.DataField(DbfFld.Name, FieldCode(DbfFld.FieldType), DbfFld.Length, DbfFld.NumericScale))
                Next
                Do
                    ' A failing Read ends the loop; the records read before it are kept. The error
                    ' names the 1-based record that failed.
                    Try
                        If Not ShpRdr.Read() Then Exit Do
                    Catch ex As Exception
                        _ErrLst.Add("Record " & (_RecPts.Count + 1) & ": " & ex.Message)
                        Exit Do
                    End Try
                    ' GeometryParts flattens the shape into parts; an empty or null shape gives an
                    ' empty list.
                    Dim PrtLst As List(Of List(Of Point3d)) = GeometryParts(ShpRdr.Geometry)
                    For Each PrtPts As List(Of Point3d) In PrtLst
                        For Each PrtPnt As Point3d In PrtPts
                            If AnyPnt Then
                                _ExtVal.AddPoint(PrtPnt)
                            Else
                                _ExtVal = New Extents3d(PrtPnt, PrtPnt) : AnyPnt = True
                            End If
                        Next
                    Next
                    _RecPts.Add(PrtLst)
                    ' Keys ignore case, so ReadData(...)("name") finds a field called "NAME".
                    Dim DatDic As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                    For Each DbfFld As DbfField In ShpRdr.Fields
                        ' Each value is stored as invariant text by ValueText.
                        DatDic(DbfFld.Name) = ValueText(DbfFld.Value)
                    Next
                    _RecDat.Add(DatDic)
                Loop
            End Using
        Catch ex As Exception
            ' Catches failures outside the record loop, such as OpenRead. Any records already
            ' added stay readable.
            _ErrLst.Add(IO.Path.GetFileName(_FilNam) & ": " & ex.Message)
        End Try
    End Sub

    ''' <summary>The first vertex of record Index (the origin for a null shape).</summary>
    Public Function ReadPoint(ByVal Index As Integer) As Point3d
        ' An index out of range returns the origin, the same as a null shape, so callers cannot
        ' tell the two apart.
        If Index < 0 OrElse Index >= _RecPts.Count Then Return Point3d.Origin
        ' The first non-empty part supplies the vertex.
        For Each PrtPts As List(Of Point3d) In _RecPts(Index)
            If PrtPts.Count > 0 Then Return PrtPts(0)
        Next
        Return Point3d.Origin
    End Function

    ''' <summary>The parts of record Index, each a list of vertices (polygon rings keep their closing vertex).</summary>
    Public Function ReadPoints(ByVal Index As Integer) As List(Of List(Of Point3d))
        Dim RetLst As New List(Of List(Of Point3d))
        If Index < 0 OrElse Index >= _RecPts.Count Then Return RetLst
        For Each PrtPts As List(Of Point3d) In _RecPts(Index)
            ' Each part is copied, so edits by the caller leave the stored record unchanged.
            RetLst.Add(New List(Of Point3d)(PrtPts))
        Next
        Return RetLst
    End Function

    ''' <summary>The attributes of record Index by field name (every field present, empty when null).</summary>
    Public Function ReadData(ByVal Index As Integer) As Dictionary(Of String, String)
        ' An index out of range still gives every field name with empty text, so callers can look
        ' up fields without checking.
        If Index < 0 OrElse Index >= _RecDat.Count Then
            Dim EmpDic As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each DatFld As GenDataTable.DataField In _FldLst
                EmpDic(DatFld.FldNam) = ""
            Next
            Return EmpDic
        End If
        ' A case-insensitive copy, so the stored record cannot be changed through it.
        Return New Dictionary(Of String, String)(_RecDat(Index), StringComparer.OrdinalIgnoreCase)
    End Function

    Private Shared Function GeometryParts(ByVal GeoObj As Geometry) As List(Of List(Of Point3d))
        Dim RetLst As New List(Of List(Of Point3d))
        If GeoObj Is Nothing OrElse GeoObj.IsEmpty Then Return RetLst
        ' Polygon is checked before the collections. Its exterior ring comes first and each hole
        ' becomes its own part.
        If TypeOf GeoObj Is Polygon Then
            Dim PlyObj As Polygon = CType(GeoObj, Polygon)
            RetLst.Add(CoordList(PlyObj.ExteriorRing.Coordinates))
            For Each HolObj As LineString In PlyObj.InteriorRings
                RetLst.Add(CoordList(HolObj.Coordinates))
            Next
        ElseIf TypeOf GeoObj Is MultiPoint Then
            RetLst.Add(CoordList(GeoObj.Coordinates))
        ElseIf TypeOf GeoObj Is GeometryCollection Then
            Dim ColObj As GeometryCollection = CType(GeoObj, GeometryCollection)
            For GeoIdx As Integer = 0 To ColObj.NumGeometries - 1
                RetLst.AddRange(GeometryParts(ColObj.GetGeometryN(GeoIdx)))
            Next
        Else
            RetLst.Add(CoordList(GeoObj.Coordinates))
        End If
        Return RetLst
    End Function

    Private Shared Function CoordList(ByVal CrdArr As Coordinate()) As List(Of Point3d)
        Dim RetLst As New List(Of Point3d)(CrdArr.Length)
        For Each CrdVal As Coordinate In CrdArr
            Dim ZedVal As Double = CrdVal.Z
            ' 2D coordinates carry NaN Z, which is stored as 0.
            If Double.IsNaN(ZedVal) Then ZedVal = 0
            RetLst.Add(New Point3d(CrdVal.X, CrdVal.Y, ZedVal))
        Next
        Return RetLst
    End Function

    Private Shared Function ValueText(ByVal ObjVal As Object) As String
        ' Null and DBNull both become empty text, which ReadData shows as an empty value.
        If ObjVal Is Nothing OrElse IsDBNull(ObjVal) Then Return ""
        ' Dates use a fixed year-month-day pattern, independent of the user's locale.
        If TypeOf ObjVal Is Date Then Return CDate(ObjVal).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        If TypeOf ObjVal Is Boolean Then Return If(CBool(ObjVal), "True", "False")
        ' Numbers use the invariant culture, so the decimal separator is always a period.
        If TypeOf ObjVal Is IFormattable Then Return CType(ObjVal, IFormattable).ToString(Nothing, CultureInfo.InvariantCulture).Trim
        Return ObjVal.ToString.Trim
    End Function

    Private Shared Function FieldCode(ByVal DbfTyp As Dbf.DbfType) As String
        ' Any type not listed, character included, is reported as "C".
        Select Case DbfTyp
            Case Dbf.DbfType.Date : Return "D"
            Case Dbf.DbfType.Numeric : Return "N"
            Case Dbf.DbfType.Float : Return "F"
            Case Dbf.DbfType.Logical : Return "L"
            Case Else : Return "C"
        End Select
    End Function

    Private Shared Function EsriCode(ByVal EsrTyp As NetTopologySuite.IO.Esri.ShapeType) As Integer
        ' Maps the library enum to the numeric shapefile code; ZM types take the Z codes. Anything
        ' else gives 0.
        Select Case EsrTyp
            Case NetTopologySuite.IO.Esri.ShapeType.Point : Return 1
            Case NetTopologySuite.IO.Esri.ShapeType.PolyLine : Return 3
            Case NetTopologySuite.IO.Esri.ShapeType.Polygon : Return 5
            Case NetTopologySuite.IO.Esri.ShapeType.MultiPoint : Return 8
            Case NetTopologySuite.IO.Esri.ShapeType.PointZM : Return 11
            Case NetTopologySuite.IO.Esri.ShapeType.PolyLineZM : Return 13
            Case NetTopologySuite.IO.Esri.ShapeType.PolygonZM : Return 15
            Case NetTopologySuite.IO.Esri.ShapeType.MultiPointZM : Return 18
            Case NetTopologySuite.IO.Esri.ShapeType.PointM : Return 21
            Case NetTopologySuite.IO.Esri.ShapeType.PolyLineM : Return 23
            Case NetTopologySuite.IO.Esri.ShapeType.PolygonM : Return 25
            Case NetTopologySuite.IO.Esri.ShapeType.MultiPointM : Return 28
            Case NetTopologySuite.IO.Esri.ShapeType.MultiPatch : Return 31
            Case Else : Return 0
        End Select
    End Function

    Private Shared Function EsriType(ByVal ShpCod As Integer) As NetTopologySuite.IO.Esri.ShapeType
        ' Only the point, polyline and polygon families map back. Codes such as 8, 18 or 31 become
        ' NullShape.
        Select Case ShpCod
            Case 1 : Return NetTopologySuite.IO.Esri.ShapeType.Point
            Case 3 : Return NetTopologySuite.IO.Esri.ShapeType.PolyLine
            Case 5 : Return NetTopologySuite.IO.Esri.ShapeType.Polygon
            Case 11 : Return NetTopologySuite.IO.Esri.ShapeType.PointZM
            Case 13 : Return NetTopologySuite.IO.Esri.ShapeType.PolyLineZM
            Case 15 : Return NetTopologySuite.IO.Esri.ShapeType.PolygonZM
            Case 21 : Return NetTopologySuite.IO.Esri.ShapeType.PointM
            Case 23 : Return NetTopologySuite.IO.Esri.ShapeType.PolyLineM
            Case 25 : Return NetTopologySuite.IO.Esri.ShapeType.PolygonM
            Case Else : Return NetTopologySuite.IO.Esri.ShapeType.NullShape
        End Select
    End Function

#End Region

#Region " WRITING "

    ''' <summary>Starts a new shapefile of the given type; nothing is written until Close or Dispose.</summary>
    Public Sub Create(ByVal FilNam As String, ByVal ShpTyp As ShapeSupport.ShapeType)
        ' Close runs first so an earlier pending shapefile is written before this one starts.
        Close()
        _FilNam = ShpPath(FilNam)
        _ShpTyp = ShpTyp
        _WrtMod = True
        _FldLst.Clear() : _RecPts.Clear() : _RecDat.Clear() : _ErrLst.Clear()
        _ExtVal = New Extents3d
    End Sub

    Public Sub AddField(ByVal DatFld As GenDataTable.DataField)
        AddField(DatFld.FldNam, DatFld.FldTyp, DatFld.FldLen, DatFld.FldDec)
    End Sub

    ''' <summary>A dBASE field: type C, N, F, L or D; names longer than 10 characters are cut to 10.</summary>
    Public Sub AddField(ByVal FldNam As String, ByVal FldTyp As String, ByVal FldLen As Integer, ByVal FldDec As Integer)
        ' The name is cut before the duplicate check, so "ELEVATION_1" and "ELEVATION_2" both
        ' become "ELEVATION_" and the second is rejected and listed.
        If FldNam.Length > 10 Then FldNam = FldNam.Substring(0, 10)
        For Each OldFld As GenDataTable.DataField In _FldLst
            If OldFld.FldNam.Equals(FldNam, StringComparison.OrdinalIgnoreCase) Then
                _ErrLst.Add("Field " & FldNam & " added twice")
                Exit Sub
            End If
        Next
        ' The type is stored upper case so WriteFiles matches "n" as numeric.
        _FldLst.Add(New GenDataTable.DataField(FldNam, FldTyp.ToUpper, FldLen, FldDec))
    End Sub

    Public Sub AddFields(ByVal FldLst As List(Of GenDataTable.DataField))
        For Each DatFld As GenDataTable.DataField In FldLst
            AddField(DatFld)
        Next
    End Sub

    Public Sub WritePoint(ByVal PntVal As Point3d)
        ' A single part with one vertex.
        WritePoints(New List(Of List(Of Point3d)) From {New List(Of Point3d) From {PntVal}})
    End Sub

    ''' <summary>Adds a feature of one or more parts (polyline paths or polygon rings).</summary>
    Public Sub WritePoints(ByVal PrtLst As List(Of List(Of Point3d)))
        Dim CpyLst As New List(Of List(Of Point3d))
        For Each PrtPts As List(Of Point3d) In PrtLst
            ' The parts are copied, so later changes to the caller's lists do not reach the
            ' record.
            CpyLst.Add(New List(Of Point3d)(PrtPts))
        Next
        _RecPts.Add(CpyLst)
        ' Nothing reserves the attribute slot until a WriteData fills it.
        _RecDat.Add(Nothing)
    End Sub

    ''' <summary>The attributes of the oldest feature that has none yet; keys match field names ignoring case, or by their first 10 characters.</summary>
    Public Sub WriteData(ByVal DatDic As Dictionary(Of String, String))
        ' The oldest feature without data takes this data: WritePoints A, WritePoints B, WriteData
        ' x, WriteData y gives A x and B y.
        Dim RecIdx As Integer = _RecDat.FindIndex(Function(D) D Is Nothing)
        Dim CpyDic As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        ' A Nothing dictionary still fills the slot, with empty attributes.
        If DatDic IsNot Nothing Then
            For Each DatKvp As KeyValuePair(Of String, String) In DatDic
                CpyDic(DatKvp.Key) = DatKvp.Value
            Next
        End If
        If RecIdx >= 0 Then
            _RecDat(RecIdx) = CpyDic
        Else
            ' When no feature is waiting, the record gets a Nothing shape, which BuildGeometry
            ' turns into a null shape.
            _RecPts.Add(Nothing)
            _RecDat.Add(CpyDic)
        End If
    End Sub

    Private Sub WriteFiles()
        Try
            Dim DbfLst As New List(Of DbfField)
            For Each DatFld As GenDataTable.DataField In _FldLst
                ' Length is at least 1. Numeric is capped at 19 and character at 254, and decimals
                ' are never negative.
                Dim FldLen As Integer = Math.Max(1, DatFld.FldLen)
                Select Case DatFld.FldTyp
                    Case "N" : DbfLst.Add(New DbfNumericDoubleField(DatFld.FldNam, Math.Min(FldLen, 19), Math.Max(0, DatFld.FldDec)))
                    Case "F" : DbfLst.Add(New DbfFloatField(DatFld.FldNam, 19, Math.Max(0, DatFld.FldDec)))
                    Case "L" : DbfLst.Add(New DbfLogicalField(DatFld.FldNam, 1))
                    Case "D" : DbfLst.Add(New DbfDateField(DatFld.FldNam, 8))
                    Case Else : DbfLst.Add(New DbfCharacterField(DatFld.FldNam, Math.Min(FldLen, 254)))
                End Select
            Next
            ' a dBASE table needs one field at least
            If DbfLst.Count = 0 Then DbfLst.Add(New DbfNumericDoubleField("ID", 10, 0))
            ' EsriType turns the stored code back into the library's shape type.
            Dim WrtOpt As New Shapefiles.Writers.ShapefileWriterOptions(EsriType(CInt(_ShpTyp)), DbfLst.ToArray)
            Dim GeoFac As New GeometryFactory()
            Using ShpWrt As Shapefiles.Writers.ShapefileWriter = NetTopologySuite.IO.Esri.Shapefile.OpenWrite(_FilNam, WrtOpt)
                For RecIdx As Integer = 0 To _RecPts.Count - 1
                    ' BuildGeometry gives Nothing for records with no usable shape.
                    ShpWrt.Geometry = BuildGeometry(GeoFac, _RecPts(RecIdx))
                    Dim DatDic As Dictionary(Of String, String) = _RecDat(RecIdx)
                    For Each DbfFld As DbfField In ShpWrt.Fields
                        Dim StrVal As String = Nothing
                        If DatDic IsNot Nothing Then StrVal = FindValue(DatDic, DbfFld.Name)
                        ' With no user fields the added ID field gets the 1-based record number,
                        ' e.g. 1, 2, 3.
                        If _FldLst.Count = 0 Then StrVal = (RecIdx + 1).ToString
                        DbfFld.Value = FieldValue(DbfFld, StrVal)
                    Next
                    ShpWrt.Write()
                Next
            End Using
        Catch ex As Exception
            ' Any failure is listed rather than thrown; records written before it may already be
            ' in the file.
            _ErrLst.Add(IO.Path.GetFileName(_FilNam) & ": " & ex.Message)
        End Try
    End Sub

    Private Shared Function FindValue(ByVal DatDic As Dictionary(Of String, String), ByVal FldNam As String) As String
        ' The lookup is exact but ignores case. The fallback accepts a key longer than 10
        ' characters whose first 10 match, e.g. "ELEVATION_1" for field "ELEVATION_"; the first
        ' such key in dictionary order wins.
        If DatDic.ContainsKey(FldNam) Then Return DatDic(FldNam)
        For Each DatKvp As KeyValuePair(Of String, String) In DatDic
            If DatKvp.Key.Length > 10 AndAlso DatKvp.Key.Substring(0, 10).Equals(FldNam, StringComparison.OrdinalIgnoreCase) Then Return DatKvp.Value
        Next
        Return Nothing
    End Function

    Private Shared Function FieldValue(ByVal DbfFld As DbfField, ByVal StrVal As String) As Object
        ' Blank text gives a null field value.
        If StrVal Is Nothing OrElse StrVal.Trim.Length = 0 Then Return Nothing
        StrVal = StrVal.Trim
        Select Case DbfFld.FieldType
            Case Dbf.DbfType.Numeric, Dbf.DbfType.Float
                Dim DblVal As Double
                ' Numbers parse with the invariant culture; text that does not parse becomes null
                ' rather than an error.
                If Double.TryParse(StrVal, NumberStyles.Float, CultureInfo.InvariantCulture, DblVal) Then Return DblVal
                Return Nothing
            Case Dbf.DbfType.Logical
                Select Case StrVal.ToUpper
                    ' Only these spellings count as logical values, compared after upper-casing;
                    ' anything else is null.
                    Case "T", "Y", "TRUE", "YES", "1" : Return True
                    Case "F", "N", "FALSE", "NO", "0" : Return False
                End Select
                Return Nothing
            Case Dbf.DbfType.Date
                Dim DatVal As Date
                ' A general invariant parse is tried first, then the compact eight-digit
                ' year-month-day form.
                If Date.TryParse(StrVal, CultureInfo.InvariantCulture, DateTimeStyles.None, DatVal) Then Return DatVal
                If Date.TryParseExact(StrVal, "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, DatVal) Then Return DatVal
                Return Nothing
            Case Else
                ' Character text is cut to the field length.
                If StrVal.Length > DbfFld.Length Then StrVal = StrVal.Substring(0, DbfFld.Length)
                Return StrVal
        End Select
    End Function

    Private Function BuildGeometry(ByVal GeoFac As GeometryFactory, ByVal PrtLst As List(Of List(Of Point3d))) As Geometry
        If PrtLst Is Nothing OrElse PrtLst.Count = 0 Then Return Nothing
        ' Z is written only for codes 11 to 18; M types (21 to 25) are written as 2D coordinates.
        Dim UseZed As Boolean = (FileCode >= 11 AndAlso FileCode <= 18)
        Dim MakCrd = Function(P As Point3d) As Coordinate
                         If UseZed Then Return New CoordinateZ(P.X, P.Y, P.Z)
                         Return New Coordinate(P.X, P.Y)
                     End Function
        Select Case FileCode
            Case 1, 11, 21
                ' Point types use the first vertex of the first part only.
                Return GeoFac.CreatePoint(MakCrd(PrtLst(0)(0)))
            Case 3, 13, 23
                Dim LinLst As New List(Of LineString)
                For Each PrtPts As List(Of Point3d) In PrtLst
                    ' Paths with fewer than two vertices are dropped; if none remain the record
                    ' gets a null shape.
                    If PrtPts.Count < 2 Then Continue For
                    LinLst.Add(GeoFac.CreateLineString(PrtPts.Select(MakCrd).ToArray))
                Next
                If LinLst.Count = 0 Then Return Nothing
                ' A polyline is always written as a multi-line, even with one part.
                Return GeoFac.CreateMultiLineString(LinLst.ToArray)
            Case 5, 15, 25
                Dim PlyLst As New List(Of Polygon)
                For Each PrtPts As List(Of Point3d) In PrtLst
                    Dim CrdLst As List(Of Coordinate) = PrtPts.Select(MakCrd).ToList
                    ' A ring whose first and last vertices differ in plan is closed with a copy of
                    ' the first, so a 4-corner square becomes 5 coordinates.
                    If CrdLst.Count > 0 AndAlso Not CrdLst(0).Equals2D(CrdLst(CrdLst.Count - 1)) Then CrdLst.Add(CrdLst(0).Copy)
                    ' A ring needs 4 coordinates after closing, so a closed triangle is the
                    ' smallest kept.
                    If CrdLst.Count < 4 Then Continue For
                    ' Each part becomes its own polygon shell within the multi-polygon; no part is
                    ' treated as a hole.
                    PlyLst.Add(GeoFac.CreatePolygon(GeoFac.CreateLinearRing(CrdLst.ToArray)))
                Next
                If PlyLst.Count = 0 Then Return Nothing
                Return GeoFac.CreateMultiPolygon(PlyLst.ToArray)
        End Select
        ' Codes outside the three families, such as 8, give a null shape.
        Return Nothing
    End Function

#End Region

    ''' <summary>Writes the files of a shapefile started by Create; after a read it only lets go of the records.</summary>
    Public Sub Close()
        ' The flag is cleared before writing so a second Close or the Dispose after it writes
        ' nothing again.
        If _WrtMod Then
            _WrtMod = False
            WriteFiles()
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Dispose calls Close, so a Using block around a Create writes the files when it ends.
        Close()
        GC.SuppressFinalize(Me)
    End Sub

End Class
