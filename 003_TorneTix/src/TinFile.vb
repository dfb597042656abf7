' Holds one triangulated surface as a point list plus triangles that index into it, with optional
' edges, descriptive text and a bounding box, and moves it between memory and several surface file
' formats chosen by file extension. Import switches the thread culture to en-US, dispatches on the
' extension to a reader that fills the point, triangle, edge and extent fields, then restores the
' culture and echoes the elapsed time or an error to the editor. Export works the other way from
' the same fields, and each writer emits its fields in the order the matching reader consumes
' them. Once loaded, triangle ids are zero-based positions in the point list, so readers subtract
' one or map through a dictionary when a file numbers points differently. The valid flag is set by
' each reader that completes its format checks and by every Export call that returns.
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports System.Globalization
Imports System.Threading
Imports System.Linq
Imports System.Xml
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports acs = Autodesk.Aec.PropertyData.Services
Imports DotNetSupp

Public Class TinFile
    Private _CreNam As String = ""  'Creator name
    Private _DesStr As String = ""  'Description string
    Private _PrjCod As String = ""  'Project code
    ''' <summary>
    ''' Starts as the construction time; the .MST (both layouts), .TN3, .TS, .TTM and .XML readers
    ''' overwrite it.
    ''' </summary>
    Private _DatTim As Date = Now   'Date & Time
    ''' <summary>
    ''' Filled only by the legacy .MST, .NET and .TTM readers, and read back by the .NET and .TTM
    ''' writers.
    ''' </summary>
    Private _EdgLst As New List(Of TinSupport.TinEdge) 'TIN edges
    ''' <summary>
    ''' Each entry holds three zero-based indices into _PntLst. Every writer dereferences them, so a
    ''' triangle whose index falls outside the point list throws during export.
    ''' </summary>
    Private _TriLst As New List(Of TinSupport.TinTriangle) 'TIN triangles
    ''' <summary>
    ''' Indices into _PntLst, resolved to points each time Boundary is read.
    ''' </summary>
    Private _BndLst As New List(Of Integer) 'List of indices for boundary
    Private _PntLst As New List(Of Point3d) 'List of points
    ''' <summary>
    ''' Set True by a reader that passes its format checks and by Export. It keeps its previous
    ''' value when a signature check fails or the extension is unknown, and Import's closing echo
    ''' reports success or error from it.
    ''' </summary>
    Private _ValSur As Boolean = False  'Valid surface flag
    ''' <summary>
    ''' Unit code read only by the LandXML writer, where 2 writes a foot units block and 6 a meter
    ''' block.
    ''' </summary>
    Private _InsUni As Integer = 0  'Insertion units (if exist)
    'Extents
    Private _MinEas As Double = Double.MaxValue
    ''' <summary>
    ''' Minimums start at Double.MaxValue and maximums at Double.MinValue, so the first
    ''' Math.Min/Math.Max comparison replaces each bound with that point's coordinate.
    ''' </summary>
    Private _MinNor As Double = Double.MaxValue
    Private _MinElv As Double = Double.MaxValue
    Private _MaxEas As Double = Double.MinValue
    Private _MaxNor As Double = Double.MinValue
    Private _MaxElv As Double = Double.MinValue
#Region "Properties"
    ''' <summary>
    ''' Builds a fresh list on every read by looking up each stored boundary index in _PntLst,
    ''' keeping the stored order. An empty index list gives an empty list, and an index outside the
    ''' point list throws ArgumentOutOfRangeException.
    ''' </summary>
    Public ReadOnly Property Boundary As List(Of Point3d)
        'Returns the boundary points
        Get
            Dim BndPts As New List(Of Point3d)
            For Each IDx As Integer In _BndLst
                BndPts.Add(_PntLst(IDx))
            Next
            Boundary = BndPts
        End Get
    End Property
    Public Property Creator As String
        Get
            Creator = _CreNam
        End Get
        Set(value As String)
            _CreNam = value
        End Set
    End Property
    Public Property DateTime As Date
        Get
            DateTime = _DatTim
        End Get
        Set(value As Date)
            _DatTim = value
        End Set
    End Property
    Public Property Description As String
        Get
            Description = _DesStr
        End Get
        Set(value As String)
            _DesStr = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the live edge list rather than a copy, so a caller that adds to it changes this
    ''' surface. The setter swaps in the caller's list without any check against the point list.
    ''' </summary>
    Public Property Edges As List(Of TinSupport.TinEdge)
        Get
            Edges = _EdgLst
        End Get
        Set(value As List(Of TinSupport.TinEdge))
            _EdgLst = value
        End Set
    End Property
    ''' <summary>
    ''' Packs the six extent fields into one box. Until a reader or the setter runs, the minimums
    ''' still hold Double.MaxValue and the maximums Double.MinValue. The .TTM writer takes its
    ''' coordinate origin from the centre of this box.
    ''' </summary>
    Public Property Extents As Extents3d
        'Returns the overall extents
        Get
            Dim StrPnt As New Point3d(_MinEas, _MinNor, _MinElv)
            Dim EndPnt As New Point3d(_MaxEas, _MaxNor, _MaxElv)
            Extents = New Extents3d(StrPnt, EndPnt)
        End Get
        Set(value As Extents3d)
            _MinEas = value.MinPoint.X
            _MinNor = value.MinPoint.Y
            _MinElv = value.MinPoint.Z
            _MaxEas = value.MaxPoint.X
            _MaxNor = value.MaxPoint.Y
            _MaxElv = value.MaxPoint.Z
        End Set
    End Property
    Public ReadOnly Property IsValid As Boolean
        'Returns the valid surface flag
        Get
            IsValid = _ValSur
        End Get
    End Property
    ''' <summary>
    ''' Filters on Y first and then X, with inclusive bounds on both ends, ignores Z, and keeps the
    ''' points in their stored order. For example, with a box from (0,0) to (10,10), a point at
    ''' (10,5,99) is kept and (10.01,5,0) is left out. The result is empty when no point falls
    ''' inside.
    ''' </summary>
    Public ReadOnly Property Points(LimExt As Extents3d) As List(Of Point3d)
        'Get a list of points within a specified extents
        Get
            Dim PntLst As New List(Of Point3d)
            For Each GenPnt As Point3d In _PntLst
                If GenPnt.Y >= LimExt.MinPoint.Y And GenPnt.Y <= LimExt.MaxPoint.Y Then
                    If GenPnt.X >= LimExt.MinPoint.X And GenPnt.X <= LimExt.MaxPoint.X Then
                        PntLst.Add(GenPnt)
                    End If
                End If
            Next
            Points = PntLst
        End Get
    End Property
    ''' <summary>
    ''' Returns the live list. Setting it replaces the points without recomputing the extents or
    ''' checking that existing triangle indices still fit.
    ''' </summary>
    Public Property Points As List(Of Point3d)
        Get
            Points = _PntLst
        End Get
        Set(value As List(Of Point3d))
            _PntLst = value
        End Set
    End Property
    Public ReadOnly Property PointCount As Integer
        Get
            PointCount = _PntLst.Count
        End Get
    End Property
    Public Property ProjectCode As String
        Get
            ProjectCode = _PrjCod
        End Get
        Set(value As String)
            _PrjCod = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the live triangle list. Replacing it does not check that the indices fit the current
    ''' points.
    ''' </summary>
    Public Property Triangles As List(Of TinSupport.TinTriangle)
        Get
            Triangles = _TriLst
        End Get
        Set(value As List(Of TinSupport.TinTriangle))
            _TriLst = value
        End Set
    End Property
    Public Property Units As Integer
        Get
            Units = _InsUni
        End Get
        Set(value As Integer)
            _InsUni = value
        End Set
    End Property
#End Region
    Public Sub New()
        _InsUni = 0
    End Sub
    ''' <summary>
    ''' Reads FilNam into this instance and picks the parser only from the upper-cased extension. An
    ''' unknown extension reads nothing. Only the .ITF, .MST and .TTM branches check HdrOnl, and
    ''' every other branch reads the whole file. The .ITF, .TRM and legacy .MST branches replace the
    ''' point and triangle lists, while most other branches append to whatever the instance already
    ''' holds.
    ''' </summary>
    Public Sub Import(FilNam As String, Optional HdrOnl As Boolean = False)
        'Purpose: Import TIN file variants
        'HdrOnl - True if reading header, false if reading full content
        Dim StrTim As Date = Now 'Start time
        EchoString(ActEdt, "DS> Reading TIN File ... ", False)
        GenSystem.DoEvents()
        ' Forces en-US so that CDbl, CInt and the implicit string-to-Double conversions in the
        ' text readers parse '.' as the decimal separator whatever the user's locale is. The
        ' previous culture is put back after the Select.
        Dim PrvCul As CultureInfo = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        ' Upper-casing makes the match case-insensitive, so 'surf.itf' takes the .ITF branch.
        Select Case Path.GetExtension(FilNam).ToUpper
            Case ".ADF"
                'This is part of a Carlson TIN file.  Must be called specifically
                Dim ErrStr As String = ""
                ' All four parts are expected under fixed names in the folder of FilNam, whichever
                ' .ADF file was chosen.
                Dim PrtFil As String = String.Concat(Path.GetDirectoryName(FilNam), "\")
                ' Each missing part overwrites ErrStr, so when several are absent only the last
                ' one checked is reported. For example, if tnxy.adf and tdenv.adf are both
                ' missing, the message names TDENV.
                Dim ADFXY As String = String.Concat(PrtFil, "tnxy.adf") : If Not File.Exists(ADFXY) Then ErrStr = "TNXY.ADF File Not Found!"
                Dim ADFZ As String = String.Concat(PrtFil, "tnz.adf") : If Not File.Exists(ADFZ) Then ErrStr = "TNZ.ADF File Not Found!"
                Dim ADFTR As String = String.Concat(PrtFil, "tnod.adf") : If Not File.Exists(ADFTR) Then ErrStr = "TNOD.ADF File Not Found!"
                Dim ADFHD As String = String.Concat(PrtFil, "tdenv.adf") : If Not File.Exists(ADFHD) Then ErrStr = "TDENV.ADF File Not Found!"
                If GenStrings.IsInvalid(ErrStr) Then
                    'Ok, files are valid.  Read header data
                    Dim MaxPts As Integer = 0 'Point count
                    Dim MaxTri As Integer = 0 'Triangle count
                    Dim MinTri As Integer = 0 'First triangle
                    ' Every header value passes through a GenConvert Endian helper before use. The
                    ' unconverted Int32 reads in between only advance the stream so that MinTri
                    ' and the extents are read from their positions.
                    Using HdrBin As New BinaryReader(File.Open(ADFHD, FileMode.Open, FileAccess.Read))
                        MaxPts = GenConvert.EndianInt32(HdrBin.ReadInt32)
                        MaxTri = GenConvert.EndianInt32(HdrBin.ReadInt32)
                        HdrBin.ReadInt32()
                        HdrBin.ReadInt32()
                        HdrBin.ReadInt32()
                        HdrBin.ReadInt32()
                        ' MinTri is subtracted later from every triangle id that survives the
                        ' BadIDs shift.
                        MinTri = GenConvert.EndianInt32(HdrBin.ReadInt32)
                        ' This Single elevation range becomes the acceptance window for each
                        ' point's Z below.
                        _MinElv = GenConvert.EndianSingle(HdrBin.ReadSingle)
                        _MaxElv = GenConvert.EndianSingle(HdrBin.ReadSingle)
                        ' Skips 4 bytes so the four Double plan extents are read from their
                        ' offsets.
                        HdrBin.BaseStream.Seek(4, SeekOrigin.Current)
                        _MinEas = GenConvert.EndianDouble(HdrBin.ReadDouble)
                        _MinNor = GenConvert.EndianDouble(HdrBin.ReadDouble)
                        _MaxEas = GenConvert.EndianDouble(HdrBin.ReadDouble)
                        _MaxNor = GenConvert.EndianDouble(HdrBin.ReadDouble)
                        HdrBin.BaseStream.Seek(32, SeekOrigin.Current)
                    End Using
                    'Next, read points from file
                    Dim BadIDs As New List(Of Integer)
                    ' Plan coordinates and elevations sit in parallel files, so the i-th XY pair
                    ' and the i-th Z together form point i, and both readers advance in step. A
                    ' file shorter than MaxPts records throws EndOfStreamException.
                    Using XYBin As New BinaryReader(File.Open(ADFXY, FileMode.Open, FileAccess.Read))
                        Using ZBin As New BinaryReader(File.Open(ADFZ, FileMode.Open, FileAccess.Read))
                            For LopI As Integer = 0 To MaxPts - 1
                                Dim NewX As Double = GenConvert.EndianDouble(XYBin.ReadDouble)
                                Dim NewY As Double = GenConvert.EndianDouble(XYBin.ReadDouble)
                                Dim NewZ As Single = GenConvert.EndianSingle(ZBin.ReadSingle)
                                ' A point whose Z is outside the header range is dropped. Its file
                                ' position goes into BadIDs so that the triangle ids read next can
                                ' be renumbered around the gap.
                                If NewZ.ToDouble.Between(_MinElv, _MaxElv) Then 'Must be valid
                                    _PntLst.Add(New Point3d(NewX, NewY, NewZ))
                                Else 'Mark as invalid
                                    BadIDs.Add(LopI)
                                End If
                            Next
                        End Using
                    End Using
                    'Ok, now read the triangles
                    Dim TriGet As TinSupport.TinTriangle 'Triangle to get
                    ' Each triangle record is three Int32 point numbers, read through the same
                    ' Endian helper.
                    Using TriBin As New BinaryReader(File.Open(ADFTR, FileMode.Open, FileAccess.Read))
                        For LopI As Integer = 0 To MaxTri - 1
                            ' File numbers are 1-based, and subtracting 1 makes them file
                            ' positions that can be compared directly with the entries in BadIDs.
                            TriGet.Id1 = GenConvert.EndianInt32(TriBin.ReadInt32) - 1
                            TriGet.Id2 = GenConvert.EndianInt32(TriBin.ReadInt32) - 1
                            TriGet.Id3 = GenConvert.EndianInt32(TriBin.ReadInt32) - 1
                            ' A triangle that uses any dropped point is discarded as a whole.
                            If Not BadIDs.Contains(TriGet.Id1) Then
                                If Not BadIDs.Contains(TriGet.Id2) Then
                                    If Not BadIDs.Contains(TriGet.Id3) Then
                                        ' Each skipped point before an id moves the later points down
                                        ' by one in the point list, so the id moves down with them.
                                        TriGet.Id1 -= BadIDs.FindAll(Function(B) B < TriGet.Id1).Count : TriGet.Id2 -= BadIDs.FindAll(Function(B) B < TriGet.Id2).Count : TriGet.Id3 -= BadIDs.FindAll(Function(B) B < TriGet.Id3).Count
                                        ' Worked example: raw number 8 becomes 7, then with BadIDs
                                        ' {2,5} it drops to 5, and with MinTri 0 it stays 5, the
                                        ' index of that point in _PntLst.
                                        TriGet.Id1 -= MinTri : TriGet.Id2 -= MinTri : TriGet.Id3 -= MinTri
                                        ' Swapping the first and third ids reverses the vertex
                                        ' order, which flips the triangle's winding.
                                        TriGet.Id1.SwapWith(TriGet.Id3)
                                        _TriLst.Add(TriGet)
                                    End If
                                End If
                            End If
                        Next
                    End Using
                    'Set valid surface flag
                    _ValSur = True
                Else
                    ' Only the error text is echoed. _ValSur is not touched, so on a fresh
                    ' instance the closing message also reports an error.
                    EchoString(ActEdt, ErrStr, True)
                End If
            ' Layout is a 5-character tag, the point and triangle counts, a header-end offset, a
            ' text length and project text, optional extents, then point and triangle records. The
            ' header counts drive every loop.
            Case ".ITF"
                Using InBin As New BinaryReader(File.Open(FilNam, FileMode.Open, FileAccess.Read))
                    'Get header data
                    InBin.BaseStream.Seek(0, SeekOrigin.Begin)
                    ' The tag decides below whether plan extents follow the header or must be
                    ' computed from the points. Both comparisons upper-case it, so the lowercase
                    ' tag the writer emits still matches.
                    Dim FilVer As String = New String(InBin.ReadChars(5)) 'TIN01 - old version, TIN02 for current version
                    Dim TotPts As Integer = InBin.ReadInt32
                    Dim TotTri As Integer = InBin.ReadInt32
                    ' EndHdr is an absolute byte offset, and the reader seeks to it after the text
                    ' instead of relying on the text length. The writer stores 21 plus the text
                    ' length, so a 3-character code gives 24.
                    Dim EndHdr As Integer = InBin.ReadInt32
                    Dim NumStr As Integer = InBin.ReadInt32
                    Dim PrjDsc As String = New String(InBin.ReadChars(NumStr))
                    ' Text shorter than 20 characters is kept as it is. Longer text goes through
                    ' Project.EvaluatePrjString to produce the project code.
                    If PrjDsc.Length < 20 Then 'MicroStation format
                        _PrjCod = PrjDsc
                    Else 'MapWorks format
                        _PrjCod = Project.EvaluatePrjString(PrjDsc)
                    End If
                    InBin.BaseStream.Seek(EndHdr, SeekOrigin.Begin)
                    If FilVer.ToUpper = "TIN02" Then
                        'Get extents
                        _MinEas = InBin.ReadDouble
                        _MaxNor = InBin.ReadDouble
                        _MaxEas = InBin.ReadDouble
                        _MinNor = InBin.ReadDouble
                        _MinElv = InBin.ReadSingle
                        _MaxElv = InBin.ReadSingle
                    End If
                    If Not HdrOnl Then
                        'Get point data
                        _PntLst = New List(Of Point3d)(TotPts)
                        For LopI As Integer = 0 To TotPts - 1
                            Dim NewEas As Double = InBin.ReadDouble
                            Dim NewNor As Double = InBin.ReadDouble
                            Dim NewElv As Single = InBin.ReadSingle
                            _PntLst.Add(New Point3d(NewEas, NewNor, NewElv))
                        Next
                        ' Recomputed only when the points were actually read, so a header-only
                        ' read of this tag leaves the extents at their previous values.
                        If FilVer.ToUpper = "TIN01" Then
                            Dim EntExt As Extents3d = SupExtPoint3d.Extents(_PntLst)
                            _MinEas = EntExt.MinPoint.X : _MaxNor = EntExt.MaxPoint.Y : _MaxEas = EntExt.MaxPoint.X : _MinNor = EntExt.MinPoint.Y : _MinElv = EntExt.MinPoint.Z : _MaxElv = EntExt.MaxPoint.Z
                        End If
                        'Get triangle data
                        _TriLst = New List(Of TinSupport.TinTriangle)(TotTri)
                        Dim TriGet As TinSupport.TinTriangle
                        For LopI As Integer = 0 To TotTri - 1
                            ' Ids are stored already zero-based, exactly as the .ITF writer emits
                            ' them, so they are used unchanged.
                            TriGet.Id1 = InBin.ReadUInt32
                            TriGet.Id2 = InBin.ReadUInt32
                            TriGet.Id3 = InBin.ReadUInt32
                            _TriLst.Add(TriGet)
                        Next
                    End If
                    InBin.Close()
                    _ValSur = True
                End Using
            Case ".MST"
                'MapStar Surface File
                Using InBin As New BinaryReader(File.OpenRead(FilNam), Encoding.ASCII)
                    'Confirm version type
                    Dim FilVer As String = New String(InBin.ReadChars(5))
                    ' Any tag other than MST02 is handled as the legacy layout, which is read
                    ' again from the start with the VB file functions.
                    If FilVer = "MST02" Then
                        'Read header data
                        Dim FilDsc As Short = InBin.ReadInt16   'Length of description 
                        _DesStr = New String(InBin.ReadChars(FilDsc))   'Description
                        Dim FilDat As String = New String(InBin.ReadChars(14))  'Date & time
                        _DatTim = GenStrings.ToDate(FilDat) 'Convert to date & time
                        _MinEas = InBin.ReadDouble  'Minimum easting
                        _MinNor = InBin.ReadDouble  'Minimum northing
                        _MinElv = InBin.ReadDouble  'Minimum elevation
                        _MaxEas = InBin.ReadDouble  'Maximum easting
                        _MaxNor = InBin.ReadDouble  'Maximum northing
                        _MaxElv = InBin.ReadDouble  'Maximum elevation
                        'Read points
                        Dim NumPnt As Integer = InBin.ReadInt32 'Number of points
                        If Not HdrOnl Then
                            ' Points are replaced here, while the triangles below are appended to
                            ' the existing _TriLst.
                            _PntLst = New List(Of Point3d)(NumPnt)
                            For LopI As Integer = 0 To NumPnt - 1
                                Dim NewEas As Double = InBin.ReadDouble
                                Dim NewNor As Double = InBin.ReadDouble
                                Dim NewElv As Double = InBin.ReadDouble
                                _PntLst.Add(New Point3d(NewEas, NewNor, NewElv))
                            Next
                            'Read triangles
                            Dim NumTri As Integer = InBin.ReadInt32 'Number of triangles
                            Dim TriGet As TinSupport.TinTriangle 'Current triangle to read
                            For LopI As Integer = 0 To NumTri - 1
                                ' Ids are stored zero-based, as Export writes them.
                                TriGet.Id1 = InBin.ReadUInt32
                                TriGet.Id2 = InBin.ReadUInt32
                                TriGet.Id3 = InBin.ReadUInt32
                                _TriLst.Add(TriGet)
                            Next
                        End If
                        InBin.Close()
                        _ValSur = True
                    Else    'Old MapStar
                        ' Closes the reader so the file can be reopened through FreeFile/FileOpen
                        ' and read from offset 1.
                        InBin.Close()
                        Dim OldHed As New TinSupport.OldHeader
                        ' FreeFile supplies an unused legacy file number. It stays open until the
                        ' FileClose after the arrays have been read.
                        Dim InpFil As Integer = FreeFile()
                        FileOpen(InpFil, FilNam, Microsoft.VisualBasic.OpenMode.Binary)
                        ' FileGet fills the structure field by field in its declared layout.
                        ' SetVarsFromHeader then copies the description, project code, date and
                        ' extents.
                        FileGet(InpFil, OldHed)
                        SetVarsFromHeader(OldHed)
                        If Not HdrOnl Then
                            Dim OldPnt3dD As Autodesk.AutoCAD.Geometry.Point3d
                            ' The point, edge and triangle arrays are read only when the header
                            ' string matches exactly. Otherwise only the header fields are loaded,
                            ' and the surface is still marked valid below.
                            If OldHed.HdrStr = "MapWorks Surface Tin" Then
                                'Define temporary variables as arrays
                                Dim UsePnt(OldHed.NumPts - 1) As TinSupport.PointD3
                                Dim UseEdg(OldHed.NumEdg - 1) As TinSupport.OldEdge
                                Dim UseTri(OldHed.NumTri - 1) As TinSupport.OldTriangle
                                'Get data
                                FileGet(InpFil, UsePnt)
                                FileGet(InpFil, UseEdg)
                                FileGet(InpFil, UseTri)
                                _PntLst = New List(Of Point3d)(OldHed.NumPts)
                                For LopI As Integer = 0 To OldHed.NumPts - 1
                                    OldPnt3dD = New Point3d(UsePnt(LopI).X, UsePnt(LopI).Y, UsePnt(LopI).Z)
                                    _PntLst.Add(OldPnt3dD)
                                Next
                                Dim EdgGet As TinSupport.TinEdge
                                _EdgLst = New List(Of TinSupport.TinEdge)(OldHed.NumEdg)
                                For LopI As Integer = 0 To OldHed.NumEdg - 1
                                    EdgGet.Id1 = UseEdg(LopI).Id1
                                    EdgGet.Id2 = UseEdg(LopI).Id2
                                    _EdgLst.Add(EdgGet)
                                Next
                                _TriLst = New List(Of TinSupport.TinTriangle)(OldHed.NumTri)
                                Dim NewTri As TinSupport.TinTriangle
                                For LopI As Integer = 0 To OldHed.NumTri - 1
                                    NewTri.Id1 = UseTri(LopI).Id1
                                    NewTri.Id2 = UseTri(LopI).Id2
                                    NewTri.Id3 = UseTri(LopI).Id3
                                    _TriLst.Add(NewTri)
                                Next
                            End If
                        End If
                        'Do any last actions
                        FileClose(InpFil)
                        _ValSur = True
                    End If
                End Using
            ' A text format with keyword lines NODES, EDGES and TRIANGLES. Every other line is a
            ' record whose meaning depends on the last keyword seen, and node and edge numbers in
            ' the file are 1-based.
            Case ".NET"
                Dim CurSec As String = ""
                Dim ValSec As New List(Of String) From {"NODES", "EDGES", "TRIANGLES"}
                Using InpTxt As New StreamReader(FilNam, Encoding.Default)
                    While InpTxt.Peek >= 0
                        ' Trimming and upper-casing let keyword lines match regardless of
                        ' surrounding spaces or case.
                        Dim InpStr As String = InpTxt.ReadLine.Trim.ToUpper
                        If ValSec.Contains(InpStr) Then
                            CurSec = InpStr
                        Else
                            'Return string with only 1 space between values
                            InpStr = GenStrings.StripDouble(InpStr)
                            ' StripDouble leaves single spaces, so splitting on one space yields
                            ' exactly one token per field.
                            Dim AryStr As New List(Of String)(InpStr.Split(CChar(" ")))
                            Dim Id0 As Integer = CInt(AryStr(0))
                            ' Nodes and edges are appended in file order. A node numbered n lands
                            ' at index n-1 only when numbering starts at 1 with no gaps, and edge
                            ' and triangle lookups depend on that.
                            Select Case CurSec
                                Case "NODES"
                                    Dim NewEas As Double = CDbl(AryStr(1))
                                    Dim NewNor As Double = CDbl(AryStr(2))
                                    Dim NewElv As Double = CDbl(AryStr(3))
                                    Dim AddPnt As New Point3d(NewEas, NewNor, NewElv)
                                    UpdateExtents(AddPnt)
                                    _PntLst.Add(AddPnt)
                                Case "EDGES"
                                    Dim NewEdg As New TinSupport.TinEdge
                                    ' Edge endpoints are turned into zero-based point indices.
                                    NewEdg.Id1 = CDbl(AryStr(1)) - 1
                                    NewEdg.Id2 = CDbl(AryStr(2)) - 1
                                    ' The flag column minus one decides Int. A flag of 1 gives 0,
                                    ' so Int is False, while 0 or 2 give True. The .NET writer
                                    ' emits this column from Not Int.
                                    NewEdg.Int = Not (CDbl(AryStr(3)) - 1 = 0)
                                    _EdgLst.Add(NewEdg)
                                Case "TRIANGLES"
                                    ' A triangle record lists three edge numbers, and the distinct
                                    ' endpoints of those edges become its vertices.
                                    Dim NewTri As New List(Of Integer)
                                    'Get individual point IDs
                                    For LopI As Integer = 1 To 3
                                        ' Edge numbers are 1-based, hence the subtraction. A
                                        ' triangle that names an edge not yet read throws.
                                        Dim EdgGet As TinSupport.TinEdge = _EdgLst(CInt(CDbl(AryStr(LopI)) - 1))
                                        If Not NewTri.Contains(EdgGet.Id1) Then NewTri.Add(EdgGet.Id1)
                                        If Not NewTri.Contains(EdgGet.Id2) Then NewTri.Add(EdgGet.Id2)
                                    Next
                                    ' A triangle is added only when the three edges have exactly
                                    ' three distinct endpoints. Any other count adds nothing, with
                                    ' no message.
                                    If NewTri.Count = 3 Then
                                        Dim NewTrg As New List(Of Point3d) : NewTrg.Add(_PntLst(NewTri(0))) : NewTrg.Add(_PntLst(NewTri(1))) : NewTrg.Add(_PntLst(NewTri(2)))
                                        ' The order is reversed whenever SupExtPoint3d.Clockwise
                                        ' reports True, the same normalisation the .TRM reader
                                        ' applies to its triangles.
                                        If SupExtPoint3d.Clockwise(NewTrg) Then NewTri.Reverse()
                                        'Add new triangle
                                        Dim NewTrb As New TinSupport.TinTriangle
                                        NewTrb.Id1 = NewTri(0) : NewTrb.Id2 = NewTri(1) : NewTrb.Id3 = NewTri(2)
                                        _TriLst.Add(NewTrb)
                                    End If
                            End Select
                        End If
                    End While
                    InpTxt.Close()
                    ' The format carries no description, so one is built from the path.
                    _DesStr = String.Concat("Imported .NET file ", FilNam)
                End Using
                _ValSur = True
            ' There are two variants. When a companion .PNT file exists, the .TIN file holds only
            ' triangles that refer to it. Otherwise the file is parsed as a stream of tagged
            ' records.
            Case ".TIN"
                'Version 2.xx or older, and AutoCAD
                Dim PntFil As String = Path.ChangeExtension(FilNam, ".PNT")
                If File.Exists(PntFil) Then
                    'Read point file
                    Dim PntCnt As Integer = CInt((FileLen(PntFil) - 30) / 30)
                    'Create a list of points
                    Dim PntLst As New List(Of SvyPoint)
                    'Open binary reader
                    Dim InpPnt As Integer = FreeFile()
                    FileOpen(InpPnt, PntFil, Microsoft.VisualBasic.OpenMode.Binary)
                    ' Consumes the 30-byte header so that the loop starts at the first record.
                    Dim FilStr As String = InputString(InpPnt, 30)
                    'Create temporary variables
                    Dim PntVal As Integer, EasVal As Double, NorVal As Double
                    Dim ZVal As Double, PntDsc As Short
                    For LopI As Integer = 0 To PntCnt - 1
                        FileGet(InpPnt, EasVal)
                        FileGet(InpPnt, NorVal)
                        FileGet(InpPnt, ZVal)
                        FileGet(InpPnt, PntVal)
                        FileGet(InpPnt, PntDsc)
                        Dim AddPnt As New SvyPoint With {.Point = CStr(PntVal), .Northing = NorVal, .Easting = EasVal, .Elevation = ZVal, .Description = PntDsc.ToString}
                        PntLst.Add(AddPnt)
                    Next
                    FileClose(InpPnt)
                    'Evaluate the points and create the clean point set
                    For LopI As Integer = 0 To PntCnt - 1
                        ' Points numbered 7 or lower are skipped, and only higher-numbered points
                        ' go into _PntLst, in file order. The triangle offset below relies on that
                        ' order.
                        If CDbl(PntLst(LopI).Point) > 7 Then   'Real point, save for later
                            With PntLst(LopI)
                                Dim TmpPnt As New Point3d(.Easting, .Northing, .Elevation)
                                UpdateExtents(TmpPnt)
                                _PntLst.Add(TmpPnt)
                            End With
                        End If
                    Next
                    'Read the TIN data
                    Dim SkipVal As Integer = 0
                    Dim SkipDbl As Double
                    ' A second legacy file number is used for the triangle file itself.
                    Dim TmpFil As Integer = FreeFile()
                    FileOpen(TmpFil, FilNam, Microsoft.VisualBasic.OpenMode.Binary)
                    ' VB file positions are 1-based, so position 1 is the start of the file. The
                    ' first Double and Int32 are read only to reach the extents.
                    Seek(TmpFil, 1)
                    FileGet(TmpFil, SkipDbl)
                    FileGet(TmpFil, SkipVal)
                    'Get extents
                    FileGet(TmpFil, _MinEas)
                    FileGet(TmpFil, _MinNor)
                    FileGet(TmpFil, _MaxEas)
                    FileGet(TmpFil, _MaxNor)
                    FileGet(TmpFil, _MinElv)
                    FileGet(TmpFil, _MaxElv)
                    ' Position 472 is 1-based, so reading starts 471 bytes in. Each triangle
                    ' record is three Int32 point numbers followed by 19 bytes skipped through
                    ' InputString, 31 bytes in all.
                    Seek(TmpFil, 472) 'Beginning of triangle record
                    'Define temporary variables as numerice
                    Dim PntOne As Integer, PntTwo As Integer, PntThr As Integer
                    ' The upper bound only caps the loop. It normally ends when the position
                    ' reaches the file length after a record.
                    For LopI As Integer = 1 To 1000000000
                        FileGet(TmpFil, PntOne) '1st point
                        FileGet(TmpFil, PntTwo) '2nd point
                        FileGet(TmpFil, PntThr) '3rd point
                        'Check values
                        If PntOne > 7 And PntTwo > 7 And PntThr > 7 Then 'Valid triangle.  Real points in AutoCAD are always at ID7 or higher
                            ' Point number 8 maps to index 0: subtracting 7 removes the skipped
                            ' low-numbered points and subtracting 1 makes the index zero-based.
                            Dim NewTri As New TinSupport.TinTriangle With {.Id1 = PntOne - 7 - 1, .Id2 = PntTwo - 7 - 1, .Id3 = PntThr - 7 - 1}
                            _TriLst.Add(NewTri)
                        End If
                        FilStr = InputString(TmpFil, 19)
                        If Seek(TmpFil) >= LOF(TmpFil) Then
                            Exit For
                        End If
                    Next
                    FileClose(TmpFil)
                    _ValSur = True
                Else
                    Using InpTin As New BinaryReader(File.Open(FilNam, FileMode.Open, FileAccess.Read))
                        Dim FilHdr As Byte() = InpTin.ReadBytes(4)
                        Dim FilStr As String = Encoding.ASCII.GetString(FilHdr)
                        ' A file that starts with TKPG is left unread, and the surface stays
                        ' invalid.
                        If Not FilStr.Equals("TKPG") Then
                            InpTin.BaseStream.Seek(0, SeekOrigin.Begin)
                            ' Each record starts with a control byte, a length byte and a third
                            ' byte, and the control value selects the layout.
                            While InpTin.PeekChar <> -1
                                Dim Ctl As Integer = InpTin.ReadByte
                                Dim Len As Integer = InpTin.ReadByte
                                Dim DLN As Integer = InpTin.ReadByte
                                Select Case Ctl
                                    ' A header record carries 254 bytes of text, of which the
                                    ' first DLN characters are kept. Any other header text stops
                                    ' parsing, yet the surface is still marked valid after the
                                    ' loop.
                                    Case 0
                                        Dim DTMHID As Byte() = InpTin.ReadBytes(254)
                                        Dim HDRSTR As String = Encoding.ASCII.GetString(DTMHID)
                                        HDRSTR = HDRSTR.Substring(0, DLN).Replace(vbNullChar, "")
                                        If Not HDRSTR.StartsWith("Carlson DTM") Then Exit While
                                    Case 1
                                        ' Stepping back one byte makes the Int32 point number
                                        ' begin at the third byte already read. A point record is
                                        ' therefore 2 + 4 + 24 = 30 bytes.
                                        InpTin.BaseStream.Seek(-1, SeekOrigin.Current)
                                        Dim PNTID As Long = InpTin.ReadInt32
                                        Dim EAS As Double = InpTin.ReadDouble
                                        Dim NOR As Double = InpTin.ReadDouble
                                        Dim ELV As Double = InpTin.ReadDouble
                                        Dim AddPnt As New Point3d(EAS, NOR, ELV)
                                        ' Points are appended in record order, so the triangle
                                        ' records' 1-based numbers index them by position.
                                        UpdateExtents(AddPnt)
                                        _PntLst.Add(AddPnt)
                                    Case 4
                                        ' Uses the same one-byte step back. A triangle record is
                                        ' three 1-based Int32 ids plus one trailing byte, 15 bytes
                                        ' after the control and length bytes.
                                        InpTin.BaseStream.Seek(-1, SeekOrigin.Current)
                                        Dim NewTri As New TinSupport.TinTriangle
                                        NewTri.Id1 = InpTin.ReadInt32 - 1
                                        NewTri.Id2 = InpTin.ReadInt32 - 1
                                        NewTri.Id3 = InpTin.ReadInt32 - 1
                                        Dim UNK As Byte = InpTin.ReadByte
                                        _TriLst.Add(NewTri)
                                    Case Else
                                        ' An unknown record is skipped by stepping back one byte
                                        ' and reading Len bytes, so Len counts everything after
                                        ' the control and length bytes.
                                        InpTin.BaseStream.Seek(-1, SeekOrigin.Current)
                                        InpTin.ReadBytes(Len)
                                End Select
                            End While
                            _ValSur = True
                        End If
                        InpTin.Close()
                    End Using
                End If
            Case ".TN3"
                Dim FltVal As Integer = FreeFile()
                FileOpen(FltVal, FilNam, Microsoft.VisualBasic.OpenMode.Binary, OpenAccess.Read)
                ' The first 256 characters are read only to pick the variant, and the file is
                ' closed before being reopened as text.
                Dim HdrStr As String = InputString(FltVal, 256)
                FileClose(FltVal)
                ' The text variant matches the .TN3 writer: a header line, then one triangle per
                ' line, with each corner written as northing, easting and elevation, each followed
                ' by a foot mark.
                If HdrStr.ToUpper.StartsWith("TIN TRIANGLES") Then
                    'ASCII format
                    Using InpFil As New StreamReader(FilNam, Encoding.Default)
                        'Get the header string
                        Dim HdrInp As String = InpFil.ReadLine.Trim.ToUpper
                        'Begin reading line by line
                        While InpFil.Peek >= 0
                            Dim TrgGet As New List(Of Point3d)
                            Dim InpLin As String = InpFil.ReadLine.Trim.ToUpper
                            'Adjust the string before parsing
                            InpLin = InpLin.Replace("N ", "N").Replace("E ", "E").Replace("Z ", "Z")
                            InpLin = GenStrings.StripDouble(InpLin)  'Replace all double spaces with single spaces
                            'Create list of strings by splitting based on " " (space)
                            Dim AryStr As New List(Of String)(InpLin.Split(CChar(" "))) 'Potential points
                            'Ensure there are three points
                            If AryStr.Count = 3 Then
                                For Each ValStr As String In AryStr
                                    'Define variables to get
                                    Dim UseN As Double = 0, UseE As Double = 0, UseZ As Double = 0
                                    'Split the string based on the "," present
                                    Dim SepStr As List(Of String) = New List(Of String)(ValStr.ToUpper.Split(CChar(",")))
                                    ' The first letter of each comma-separated part picks the axis
                                    ' once the foot marks are removed. An axis missing from a
                                    ' corner stays 0.
                                    For Each OneStr As String In SepStr
                                        OneStr = OneStr.Replace("'", "")
                                        Dim OneVal As String = OneStr.Substring(0, 1)
                                        Select Case OneVal
                                            Case "N" : UseN = GenStrings.ToDouble(OneStr.Substring(1))
                                            Case "E" : UseE = GenStrings.ToDouble(OneStr.Substring(1))
                                            Case "Z" : UseZ = GenStrings.ToDouble(OneStr.Substring(1))
                                        End Select
                                    Next
                                    'Create a new point
                                    Dim NewPnt As New Point3d(UseE, UseN, UseZ)
                                    UpdateExtents(NewPnt)
                                    TrgGet.Add(NewPnt)
                                Next
                            End If
                            If TrgGet.Count = 3 Then    'Add triangle
                                ' Corners are found with List.IndexOf, which returns the first
                                ' point equal to the corner. Triangles that repeat a coordinate
                                ' therefore share one index.
                                SupExtPoint3d.CheckAdd(_PntLst, TrgGet(0))
                                SupExtPoint3d.CheckAdd(_PntLst, TrgGet(1))
                                SupExtPoint3d.CheckAdd(_PntLst, TrgGet(2))
                                Dim NewTri As New TinSupport.TinTriangle
                                NewTri.Id1 = _PntLst.IndexOf(TrgGet(0))
                                NewTri.Id2 = _PntLst.IndexOf(TrgGet(1))
                                NewTri.Id3 = _PntLst.IndexOf(TrgGet(2))
                                _TriLst.Add(NewTri)
                            End If
                        End While
                        'Close the file
                        InpFil.Close()
                        _DesStr = String.Concat("Imported ASCII .TN3 file ", FilNam)
                        _DatTim = Now
                    End Using
                    _ValSur = True
                ElseIf HdrStr.ToUpper.StartsWith("TOPCON TN3") Then
                End If
            Case ".TRM"
                ' The factor is 1.0 when the project reports unit value 6 and 3.28083333
                ' otherwise. It scales northing, easting and elevation alike.
                Dim UseFac As Double = IIf(Project.SystemDetails("").UniVal = 6, 1.0, 3.28083333)
                Using InpTrm As New BinaryReader(File.Open(FilNam, FileMode.Open, FileAccess.Read))
                    InpTrm.BaseStream.Seek(0, SeekOrigin.Begin)
                    Dim TrmHdr As String = New String(InpTrm.ReadChars(32))
                    ' The node and triangle counts sit at byte 80, and the node table starts at
                    ' byte 100.
                    If TrmHdr.StartsWith("GEO_POINT TRMFIL,V1.0") Then
                        InpTrm.BaseStream.Seek(80, SeekOrigin.Begin)
                        Dim NumNod As Integer = InpTrm.ReadInt32
                        Dim NumTri As Integer = InpTrm.ReadInt32
                        InpTrm.BaseStream.Seek(100, SeekOrigin.Begin)
                        _PntLst = New List(Of Point3d)(NumNod)
                        _TriLst = New List(Of TinSupport.TinTriangle)(NumTri)
                        ' Each node record is a byte and two Int32 values read only to advance,
                        ' then northing, easting and elevation Doubles, 33 bytes in all.
                        For LopI As Integer = 0 To NumNod - 1
                            Dim DumByt As Byte = InpTrm.ReadByte
                            Dim DumIn1 As Integer = InpTrm.ReadInt32
                            Dim DumIn2 As Integer = InpTrm.ReadInt32
                            Dim NwN As Double = InpTrm.ReadDouble * UseFac
                            Dim NwE As Double = InpTrm.ReadDouble * UseFac
                            Dim NwZ As Double = InpTrm.ReadDouble * UseFac
                            _PntLst.Add(New Point3d(NwE, NwN, NwZ))
                            ' Extents grow in place here instead of through UpdateExtents, with
                            ' the same effect.
                            _MinEas = Math.Min(_MinEas, NwE)
                            _MinNor = Math.Min(_MinNor, NwN)
                            _MinElv = Math.Min(_MinElv, NwZ)
                            _MaxEas = Math.Max(_MaxEas, NwE)
                            _MaxNor = Math.Max(_MaxNor, NwN)
                            _MaxElv = Math.Max(_MaxElv, NwZ)
                        Next
                        'Begin reading the triangles
                        For LopI As Integer = 0 To NumTri - 1
                            ' Triangle records are six Int32 values, 24 bytes. Only the last
                            ' three, the 1-based node numbers, are used.
                            Dim NewTID As Integer = InpTrm.ReadInt32
                            Dim NewNPA As Integer = InpTrm.ReadInt32
                            Dim NewNPB As Integer = InpTrm.ReadInt32
                            Dim NewN1 As Integer = InpTrm.ReadInt32 - 1
                            Dim NewN2 As Integer = InpTrm.ReadInt32 - 1
                            Dim NewN3 As Integer = InpTrm.ReadInt32 - 1
                            'Manually set the triangle since the orientation is clockwise
                            Dim UseTri As New TinSupport.TinTriangle
                            Dim TrvLst As New List(Of Point3d)
                            TrvLst.Add(_PntLst(NewN1)) : TrvLst.Add(_PntLst(NewN2)) : TrvLst.Add(_PntLst(NewN3))
                            ' A triple that SupExtPoint3d.Clockwise rejects is kept as read.
                            ' Otherwise the first and third ids are swapped, which reverses the
                            ' order.
                            If Not SupExtPoint3d.Clockwise(TrvLst) Then
                                UseTri.Id1 = NewN1 : UseTri.Id2 = NewN2 : UseTri.Id3 = NewN3
                            Else
                                UseTri.Id1 = NewN3 : UseTri.Id2 = NewN2 : UseTri.Id3 = NewN1
                            End If
                            _TriLst.Add(UseTri)
                        Next
                        _ValSur = True
                    End If
                    InpTrm.Close()
                End Using
            Case ".TS"
                Using InpTxt As New StreamReader(FilNam, Encoding.Default)
                    InpTxt.BaseStream.Seek(0, SeekOrigin.Begin)
                    'Get the header
                    Dim HedLin As String = InpTxt.ReadLine.Trim.ToUpper
                    If HedLin.StartsWith("GOCAD TSURF") Then
                        ' Vertex numbers in the file are arbitrary keys, and this dictionary maps
                        ' each one to its position in _PntLst so triangles can be resolved. A
                        ' repeated VRTX number makes Dictionary.Add throw, and a TRGL that names
                        ' an unknown vertex throws KeyNotFoundException.
                        Dim ImpPts As New Dictionary(Of Integer, Integer)  'Dictionary to link old IDs to new IDs
                        While InpTxt.Peek >= 0
                            Dim InpLin As String = InpTxt.ReadLine.Trim.ToUpper
                            If InpLin.StartsWith("VRTX") Then 'Import a vertex
                                Dim NewPnt As String = InpLin.Substring(4).Trim 'ID X Y Z
                                Dim AryStr As New List(Of String)(NewPnt.Split(CChar(" ")))
                                ' Point3d is built from the split strings by implicit conversion
                                ' under the en-US culture set above. Fields must be separated by
                                ' single spaces, because a double space yields an empty entry and
                                ' shifts the fields.
                                Dim NewBnd As New Point3d(AryStr(1), AryStr(2), AryStr(3))
                                ImpPts.Add(GenStrings.ToInteger(AryStr(0)), (_PntLst.Count)) 'Add the index and create link for triangle creation
                                _PntLst.Add(NewBnd) : UpdateExtents(NewBnd)
                            ElseIf InpLin.StartsWith("TRGL") Then 'Import a triangle
                                Dim NewTri As String = InpLin.Substring(4).Trim 'IDX IDY IDZ
                                Dim AryStr As New List(Of String)(NewTri.Split(CChar(" ")))
                                Dim NewTri3D As New TinSupport.TinTriangle
                                NewTri3D.Id1 = ImpPts(GenStrings.ToInteger(AryStr(0))) 'Converts each triangle ID to the acutal index position in the Point3D List _PntLst
                                NewTri3D.Id2 = ImpPts(GenStrings.ToInteger(AryStr(1)))
                                NewTri3D.Id3 = ImpPts(GenStrings.ToInteger(AryStr(2)))
                                _TriLst.Add(NewTri3D)
                            End If
                        End While
                        InpTxt.Close()
                        _DesStr = String.Concat("Imported GoCAD .TS file ", FilNam)
                        _DatTim = Now
                        _ValSur = True
                    End If
                End Using
            Case ".TTM"
                Using InpBin As New BinaryReader(File.Open(FilNam, FileMode.Open, FileAccess.Read))
                    ' Header fields are read in file order even when they are not kept, so the
                    ' stream stays aligned. The .TTM writer emits the same sequence.
                    Dim UpzLvl As Byte = InpBin.ReadByte
                    Dim Chksum As Byte = InpBin.ReadByte
                    Dim FilTyp As String = New String(InpBin.ReadChars(20))
                    _DesStr = New String(InpBin.ReadChars(32)).TrimEnd(" "c, ControlChars.NullChar)
                    Dim FilSta As Byte = InpBin.ReadByte
                    Dim FilLvl As Byte = InpBin.ReadByte
                    Dim FilFlg As Byte = InpBin.ReadByte
                    ' MinY and MinX act as a plan origin. Point coordinates and the closing
                    ' section's coordinates are stored as offsets from it.
                    Dim MinY As Double = InpBin.ReadDouble
                    Dim MinX As Double = InpBin.ReadDouble
                    ' Plan extents come from the header, while elevation extents are reset below
                    ' and recomputed from the points. A header-only read therefore leaves them at
                    ' Double.MaxValue and Double.MinValue.
                    _MinNor = InpBin.ReadDouble
                    _MinEas = InpBin.ReadDouble
                    _MaxNor = InpBin.ReadDouble
                    _MaxEas = InpBin.ReadDouble
                    ' The size bytes set field widths. PntSiz and XYZSiz choose Single (4) or
                    ' Double (8) for plan and elevation values, and TriSiz chooses Int16 (2) or
                    ' Int32 (4) for triangle fields.
                    Dim PntSiz As Byte = InpBin.ReadByte
                    Dim XYZSiz As Byte = InpBin.ReadByte
                    Dim TriSiz As Byte = InpBin.ReadByte
                    Dim TriPntSiz As Byte = InpBin.ReadByte
                    ' Each section is described by an absolute offset, a record count and a record
                    ' length, read in that order for points, triangles, edges and one further
                    ' section.
                    Dim PntOfs As Integer = InpBin.ReadInt32
                    Dim PntCnt As Integer = InpBin.ReadInt32
                    Dim PntLen As Int16 = InpBin.ReadInt16
                    Dim TriOfs As Integer = InpBin.ReadInt32
                    Dim TriCnt As Integer = InpBin.ReadInt32
                    Dim TriLen As Int16 = InpBin.ReadInt16
                    Dim EdgOfs As Integer = InpBin.ReadInt32
                    Dim EdgCnt As Integer = InpBin.ReadInt32
                    Dim EdgLen As Int16 = InpBin.ReadInt16
                    Dim CedOfs As Integer = InpBin.ReadInt32
                    Dim CedCnt As Integer = InpBin.ReadInt32
                    Dim CedLen As Int16 = InpBin.ReadInt16
                    _MinElv = Double.MaxValue
                    _MaxElv = Double.MinValue
                    Dim NewX As Double, NewY As Double, NewZ As Double
                    Dim Id1 As Integer, Id2 As Integer, Id3 As Integer
                    Dim TrgId As Integer, CedId1 As Integer, CedId2 As Integer
                    If Not HdrOnl Then
                        InpBin.BaseStream.Seek(PntOfs, SeekOrigin.Begin)
                        For LopI As Integer = 1 To PntCnt
                            ' The origin is added back to each offset. With MinY 1000 and MinX
                            ' 2000, a stored pair (-10, 10) gives Y 990 and X 2010.
                            Select Case PntSiz
                                Case 4
                                    NewY = MinY + InpBin.ReadSingle
                                    NewX = MinX + InpBin.ReadSingle
                                Case 8
                                    NewY = MinY + InpBin.ReadDouble
                                    NewX = MinX + InpBin.ReadDouble
                            End Select
                            Select Case XYZSiz
                                Case 4
                                    NewZ = InpBin.ReadSingle
                                Case 8
                                    NewZ = InpBin.ReadDouble
                            End Select
                            _PntLst.Add(New Point3d(NewX, NewY, NewZ))
                            _MinElv = Math.Min(_MinElv, NewZ)
                            _MaxElv = Math.Max(_MaxElv, NewZ)
                        Next
                        InpBin.BaseStream.Seek(TriOfs, SeekOrigin.Begin)
                        For LopI As Integer = 1 To TriCnt
                            Select Case TriSiz
                                ' Each triangle record holds three 1-based vertex numbers and
                                ' three further ids that are read only to advance. The vertex
                                ' numbers become zero-based below.
                                Case 2
                                    Id1 = InpBin.ReadInt16
                                    Id2 = InpBin.ReadInt16
                                    Id3 = InpBin.ReadInt16
                                    TrgId = InpBin.ReadInt16
                                    CedId1 = InpBin.ReadInt16
                                    CedId2 = InpBin.ReadInt16
                                Case 4
                                    Id1 = InpBin.ReadInt32
                                    Id2 = InpBin.ReadInt32
                                    Id3 = InpBin.ReadInt32
                                    TrgId = InpBin.ReadInt32
                                    CedId1 = InpBin.ReadInt32
                                    CedId2 = InpBin.ReadInt32
                            End Select
                            Dim AddTri As New TinSupport.TinTriangle
                            AddTri.Id1 = Id1 - 1 : AddTri.Id2 = Id2 - 1 : AddTri.Id3 = Id3 - 1
                            _TriLst.Add(AddTri)
                        Next
                        'Get edges
                        InpBin.BaseStream.Seek(EdgOfs, SeekOrigin.Begin)
                        For LopI As Integer = 1 To EdgCnt
                            ' EdgLen 2 means one byte per endpoint and 4 means one Int16 per
                            ' endpoint. In both cases endpoints are 1-based.
                            Select Case EdgLen
                                Case 2
                                    Id1 = InpBin.ReadByte
                                    Id2 = InpBin.ReadByte
                                Case 4
                                    Id1 = InpBin.ReadInt16
                                    Id2 = InpBin.ReadInt16
                            End Select
                            Dim NewEdg As New TinSupport.TinEdge
                            NewEdg.Id1 = Id1 - 1 : NewEdg.Id2 = Id2 - 1
                            _EdgLst.Add(NewEdg)
                        Next
                        ' Records here are two Double offsets for length 16, plus an Int16 for
                        ' length 18. This matches the single 18-byte record the writer appends.
                        InpBin.BaseStream.Seek(CedOfs, SeekOrigin.Begin)
                        For LopI As Integer = 1 To CedCnt
                            Select Case CedLen
                                Case 16
                                    NewY = MinY + InpBin.ReadDouble
                                    NewX = MinX + InpBin.ReadDouble
                                Case 18
                                    NewY = MinY + InpBin.ReadDouble
                                    NewX = MinX + InpBin.ReadDouble
                                    Id1 = InpBin.ReadInt16
                            End Select
                        Next
                    End If
                    InpBin.Close()
                    _DatTim = Now
                    _ValSur = True
                End Using
            Case ".XML"
                'LandXML format
                Dim LanDoc As New System.Xml.XmlDocument
                ' With no resolver, Load does not fetch external DTDs or entities referenced by
                ' the file.
                LanDoc.XmlResolver = Nothing
                LanDoc.Load(FilNam) : LanDoc.Normalize()
                'Get the document root
                Dim LanRut As System.Xml.XmlElement = LanDoc.DocumentElement
                'Validate LandXML format
                If LanRut.Name = "LandXML" Then
                    'Access the namespace
                    Dim LanSpc As New XmlNamespaceManager(LanDoc.NameTable)
                    ' Binding lx to the root's namespace lets the XPath queries match elements in
                    ' that default namespace.
                    LanSpc.AddNamespace("lx", LanDoc.DocumentElement.NamespaceURI)
                    'Search for Surfaces nodes in the "lx" namespace
                    Dim FndSrf As XmlNodeList = LanRut.SelectNodes(".//lx:Surfaces", LanSpc)
                    ' Exactly one Surfaces element is required. With none or several, nothing is
                    ' read and the surface stays invalid.
                    If FndSrf.Count = 1 Then
                        ' Maps each point id attribute to its index in _PntLst. It is shared
                        ' across all surfaces, so a point id repeated in a second surface makes
                        ' Dictionary.Add throw.
                        Dim NodIdx As New Dictionary(Of UInt32, UInt32)  'Node index links
                        For Each SufNod As XmlNode In FndSrf
                            Dim SrfGet As XmlNodeList = SufNod.SelectNodes(".//lx:Surface", LanSpc)
                            For Each SulGet As XmlNode In SrfGet
                                Dim DefGet As XmlNode = SulGet.SelectSingleNode(".//lx:Pnts", LanSpc)
                                ' Each child of Pnts is one point whose text is northing, easting
                                ' and elevation separated by single spaces, converted to Double
                                ' under en-US.
                                For Each FndPnt As XmlNode In DefGet
                                    'Read the new ID
                                    Dim PntIdx As UInt32 = FndPnt.Attributes.GetNamedItem("id").Value
                                    Dim PntPts As String = FndPnt.InnerText.Trim
                                    Dim NewPnt As New List(Of String)(PntPts.Split(CChar(" ")))
                                    'Create new point
                                    Dim NewBnd As New Point3d(NewPnt(1), NewPnt(0), NewPnt(2)) 'Inverse 1st and 2nd value (X Y Z) to (Y X Z) for AutoCAD
                                    NodIdx.Add(PntIdx, _PntLst.Count)
                                    UpdateExtents(NewBnd)
                                    _PntLst.Add(NewBnd)
                                Next
                                'Read TIN triangles
                                Dim FndTin As XmlNode = SulGet.SelectSingleNode(".//lx:Faces", LanSpc)
                                ' Each face's text lists three point ids resolved through NodIdx,
                                ' so ids need not be zero-based or contiguous. An unknown id
                                ' throws KeyNotFoundException.
                                For Each FndLin As XmlNode In FndTin
                                    Dim FndStr As String = FndLin.InnerText.Trim
                                    Dim OneTri As New List(Of String)(FndStr.Split(CChar(" ")))
                                    Dim NewTri As New TinSupport.TinTriangle
                                    NewTri.Id1 = NodIdx(GenStrings.ToInteger(OneTri(0)))
                                    NewTri.Id2 = NodIdx(GenStrings.ToInteger(OneTri(1)))
                                    NewTri.Id3 = NodIdx(GenStrings.ToInteger(OneTri(2)))
                                    _TriLst.Add(NewTri)
                                Next
                            Next
                        Next
                        _DatTim = Now
                        _ValSur = True
                    End If
                End If
        End Select
        ' Puts back the caller's culture before reporting.
        Thread.CurrentThread.CurrentCulture = PrvCul
        ' Elapsed seconds are shown with three decimals, for example "DS> Reading TIN File ...
        ' 1.234 Seconds".
        If _ValSur Then
            EchoString(ActEdt, String.Concat("DS> Reading TIN File ... ", (Now.Subtract(StrTim).TotalSeconds.ToString("0.000 Seconds"))), True)
        Else
            EchoString(ActEdt, "DS> Reading TIN File ... Error Occurred!", True)
        End If
        GenSystem.DoEvents()
    End Sub
    ''' <summary>
    ''' Writes the surface in the format picked by the upper-cased extension and returns True when a
    ''' branch finishes. An unknown extension writes nothing and returns False. The culture is
    ''' forced to en-US so that numbers are written with '.' decimals.
    ''' </summary>
    Public Function Export(FilNam As String, Optional FilOpt As Integer = 0) As Boolean
        'Exports the surface to a TIN file format
        'FilOpt - 1 for detailed, 0 for normal information
        'Returns True if successful and False if not
        Dim RetBol As Boolean = False
        Dim PrvCul As CultureInfo = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        Select Case Path.GetExtension(FilNam).ToUpper
            ' Writes one X,Y,Z line per point and no triangles.
            Case ".CSV"
                Using OutSvy As New StreamWriter(FilNam, False, Encoding.Default)
                    For Each ValPnt As Point3d In _PntLst
                        OutSvy.WriteLine(String.Format("{0},{1},{2}", ValPnt.X, ValPnt.Y, ValPnt.Z))
                    Next
                    OutSvy.Close()
                    RetBol = True
                End Using
            ' Produces a minimal DXF with an empty HEADER section and one 3DFACE entity per
            ' triangle, all on layer 0.
            Case ".DXF"
                Using OutDXF As New StreamWriter(FilNam, False, Encoding.Default)
                    OutDXF.WriteLine("  0")
                    OutDXF.WriteLine("SECTION")
                    OutDXF.WriteLine("  2")
                    OutDXF.WriteLine("HEADER")
                    OutDXF.WriteLine("  0")
                    OutDXF.WriteLine("ENDSEC")
                    OutDXF.WriteLine("  0")
                    OutDXF.WriteLine("SECTION")
                    OutDXF.WriteLine("  2")
                    OutDXF.WriteLine("ENTITIES")
                    For Each Triang As TinSupport.TinTriangle In _TriLst
                        OutDXF.WriteLine("  0")
                        OutDXF.WriteLine("3DFACE")
                        OutDXF.WriteLine("  8")
                        OutDXF.WriteLine("0")
                        ' Group codes 10/20/30, 11/21/31 and 12/22/32 carry the X, Y and Z of the
                        ' first three corners.
                        OutDXF.WriteLine(" 10")
                        OutDXF.WriteLine(_PntLst(Triang.Id1).X.ToString)
                        OutDXF.WriteLine(" 20")
                        OutDXF.WriteLine(_PntLst(Triang.Id1).Y.ToString)
                        OutDXF.WriteLine(" 30")
                        OutDXF.WriteLine(_PntLst(Triang.Id1).Z.ToString)
                        OutDXF.WriteLine(" 11")
                        OutDXF.WriteLine(_PntLst(Triang.Id2).X.ToString)
                        OutDXF.WriteLine(" 21")
                        OutDXF.WriteLine(_PntLst(Triang.Id2).Y.ToString)
                        OutDXF.WriteLine(" 31")
                        OutDXF.WriteLine(_PntLst(Triang.Id2).Z.ToString)
                        OutDXF.WriteLine(" 12")
                        OutDXF.WriteLine(_PntLst(Triang.Id3).X.ToString)
                        OutDXF.WriteLine(" 22")
                        OutDXF.WriteLine(_PntLst(Triang.Id3).Y.ToString)
                        OutDXF.WriteLine(" 32")
                        OutDXF.WriteLine(_PntLst(Triang.Id3).Z.ToString)
                        ' A 3DFACE always has four corners, so the third corner is repeated as the
                        ' fourth to describe a triangle.
                        OutDXF.WriteLine(" 13")
                        OutDXF.WriteLine(_PntLst(Triang.Id3).X.ToString)
                        OutDXF.WriteLine(" 23")
                        OutDXF.WriteLine(_PntLst(Triang.Id3).Y.ToString)
                        OutDXF.WriteLine(" 33")
                        OutDXF.WriteLine(_PntLst(Triang.Id3).Z.ToString)
                    Next
                    OutDXF.WriteLine("  0")
                    OutDXF.WriteLine("ENDSEC")
                    OutDXF.WriteLine("  0")
                    OutDXF.WriteLine("EOF")
                    OutDXF.Close()
                    RetBol = True
                End Using
            Case ".ITF"
                ' Mirrors the .ITF reader: tag, counts, header-end offset, text length and project
                ' text, corner extents, 20-byte point records, then three Int32 ids per triangle.
                Using OutBin As New BinaryWriter(File.Open(FilNam, FileMode.Create), Encoding.ASCII)
                    OutBin.WriteString("tin02", 5)
                    OutBin.WriteInt32(_PntLst.Count)  'Write total number of points
                    OutBin.WriteInt32(_TriLst.Count)  'Write total number of triangles
                    ' The header end is 5 tag bytes plus four Int32 values (21 bytes) plus the
                    ' code's length, for example 24 for a 3-character code. The reader seeks there
                    ' to find the extents.
                    OutBin.WriteInt32(21 + _PrjCod.Length)   'Write the end of the header
                    OutBin.WriteInt32(_PrjCod.Length) 'Write the number of bytes for description string
                    OutBin.WriteString(_PrjCod)       'Write the description string
                    OutBin.WriteDouble(_MinEas)
                    OutBin.WriteDouble(_MaxNor)
                    OutBin.WriteDouble(_MaxEas)
                    OutBin.WriteDouble(_MinNor)
                    ' Elevations are narrowed to Single here and in the point records, so digits
                    ' beyond Single precision are lost.
                    OutBin.WriteSingle(CSng(_MinElv))
                    OutBin.WriteSingle(CSng(_MaxElv))
                    For Each UsePoint In _PntLst
                        OutBin.WriteDouble(UsePoint.X)
                        OutBin.WriteDouble(UsePoint.Y)
                        OutBin.WriteSingle(CSng(UsePoint.Z))
                    Next
                    For Each UseTri In _TriLst
                        OutBin.WriteInt32(UseTri.Id1)
                        OutBin.WriteInt32(UseTri.Id2)
                        OutBin.WriteInt32(UseTri.Id3)
                    Next
                    OutBin.Close()
                End Using
                RetBol = True
            Case ".MST"
                'MapStar surface
                Using OutMst As New BinaryWriter(File.Open(FilNam, FileMode.Create), Encoding.ASCII)
                    OutMst.Write(Encoding.ASCII.GetBytes("MST02"))
                    ' The description length goes first as an Int16 so that the reader knows how
                    ' many characters to take.
                    OutMst.Write(GenConvert.CInt16(_DesStr.Length))
                    OutMst.Write(Encoding.ASCII.GetBytes(_DesStr))
                    ' The 14-character stamp is what the reader's ReadChars(14) and
                    ' GenStrings.ToDate consume.
                    OutMst.Write(Encoding.ASCII.GetBytes(_DatTim.ToString("yyyyMMddHHmmss")))
                    OutMst.Write(_MinEas)
                    OutMst.Write(_MinNor)
                    OutMst.Write(_MinElv)
                    OutMst.Write(_MaxEas)
                    OutMst.Write(_MaxNor)
                    OutMst.Write(_MaxElv)
                    OutMst.Write(GenConvert.CInt32(_PntLst.Count))
                    For Each ValPnt As Point3d In _PntLst
                        OutMst.Write(ValPnt.X)
                        OutMst.Write(ValPnt.Y)
                        OutMst.Write(ValPnt.Z)
                    Next
                    OutMst.Write(GenConvert.CInt32(_TriLst.Count))
                    For Each ValTri As TinSupport.TinTriangle In _TriLst
                        ' BinaryWriter.Write picks its overload from the field type, and the
                        ' reader takes four bytes per id.
                        OutMst.Write(ValTri.Id1)
                        OutMst.Write(ValTri.Id2)
                        OutMst.Write(ValTri.Id3)
                    Next
                    OutMst.Close()
                End Using
                RetBol = True
            ' Writes 1-based node and edge numbers in the section layout that the .NET reader
            ' parses.
            Case ".NET"
                Using OutTxt As New StreamWriter(FilNam, False, Encoding.Default)
                    OutTxt.WriteLine("NODES")
                    For LopI As Integer = 0 To _PntLst.Count - 1
                        OutTxt.WriteLine(String.Format("{0} {1} {2} {3}", LopI + 1, _PntLst(LopI).X, _PntLst(LopI).Y, _PntLst(LopI).Z))
                    Next
                    OutTxt.WriteLine("EDGES")
                    For LopI As Integer = 0 To _EdgLst.Count - 1
                        ' The flag column is the inverse of the reader's test, so Int round-trips
                        ' through the file.
                        OutTxt.WriteLine(String.Format("{0} {1} {2} {3}", LopI + 1, _EdgLst(LopI).Id1 + 1, _EdgLst(LopI).Id2 + 1, GenBoolean.ToByte(Not _EdgLst(LopI).Int)))
                    Next
                    OutTxt.WriteLine("TRIANGLES")
                    ' Each triangle side is sorted low to high and looked up in the edge list.
                    ' Only an edge stored with Id1 as the lower index matches, and a side with no
                    ' match is written as 0. For triangle (5, 2, 9) the sides searched are (2,5),
                    ' (2,9) and (5,9).
                    For LopI As Integer = 0 To _TriLst.Count - 1
                        'Evaluate edge values
                        Dim Ed1 As Integer = 0, Ed2 As Integer = 0, Ed3 As Integer = 0
                        Dim Pt1 As Integer = _TriLst(LopI).Id1, Pt2 As Integer = _TriLst(LopI).Id2
                        If Pt1 > Pt2 Then Pt1.SwapWith(Pt2)
                        Dim Pt3 As Integer = _TriLst(LopI).Id2, Pt4 As Integer = _TriLst(LopI).Id3
                        If Pt3 > Pt4 Then Pt3.SwapWith(Pt4)
                        Dim Pt5 As Integer = _TriLst(LopI).Id3, Pt6 As Integer = _TriLst(LopI).Id1
                        If Pt5 > Pt6 Then Pt5.SwapWith(Pt6)
                        'Get the edges
                        For LopJ As Integer = 0 To _EdgLst.Count - 1
                            If _EdgLst(LopJ).Id1 = Pt1 AndAlso _EdgLst(LopJ).Id2 = Pt2 Then Ed1 = LopJ + 1
                            If _EdgLst(LopJ).Id1 = Pt3 AndAlso _EdgLst(LopJ).Id2 = Pt4 Then Ed2 = LopJ + 1
                            If _EdgLst(LopJ).Id1 = Pt5 AndAlso _EdgLst(LopJ).Id2 = Pt6 Then
                                Ed3 = LopJ + 1
                            End If
                        Next
                        OutTxt.WriteLine(String.Format("{0} {1} {2} {3}", LopI + 1, Ed1, Ed2, Ed3))
                    Next
                    OutTxt.Close()
                End Using
                RetBol = True
            ' Writes the text layout the .TN3 reader accepts: a header line, then one line per
            ' triangle with each corner as northing, easting and elevation, each followed by a
            ' foot mark.
            Case ".TN3"
                Using OutSvy As New StreamWriter(FilNam, False, Encoding.Default)
                    'Write the header
                    OutSvy.WriteLine("TIN triangles")
                    'Write the triangles
                    Dim TmpFmt As String = " N {0}',E {1}',Z {2}'    N {3}',E {4}',Z {5}'    N {6}',E {7}',Z {8}'    "
                    For TrnNum As UInt32 = 0 To _TriLst.Count - 1
                        Dim TP1 As Point3d = _PntLst(_TriLst(TrnNum).Id1)
                        Dim TP2 As Point3d = _PntLst(_TriLst(TrnNum).Id2)
                        Dim TP3 As Point3d = _PntLst(_TriLst(TrnNum).Id3)
                        OutSvy.WriteLine(String.Format(TmpFmt, TP1.Y, TP1.X, TP1.Z, TP2.Y, TP2.X, TP2.Z, TP3.Y, TP3.X, TP3.Z))
                    Next
                    OutSvy.Close()
                    RetBol = True
                End Using
            Case ".TTM"
                ' The centre of the extents becomes the plan origin stored in the header. Points
                ' and the closing record are written as offsets from it, and the reader adds it
                ' back. Neighbour ids come from ComSurFileIO.TinGetNeighbors in _TriLst order and
                ' are indexed by TriVal below.
                Dim UseCen As Point3d = SupExtExtents3d.Center(Extents)
                Dim NbrLst As List(Of ComSurFileIO.TinNeighbor) = ComSurFileIO.TinGetNeighbors(_TriLst.ToArray)
                'TTM File
                Const HdrSiz As Integer = 152 : Dim HdrStr As String = String.Concat("TNL TIN DTM FILE", StrDup(20, " ")).Substring(0, 20) : If GenStrings.IsInvalid(_DesStr) Then _DesStr = Path.GetFileNameWithoutExtension(FilNam)
                Dim DscStr As String = String.Concat(_DesStr, StrDup(32, " ")).Substring(0, 32)
                ' Section offsets follow a 152-byte header, 24 bytes per point, 24 per triangle
                ' and 4 per edge. For example, 100 points and 50 triangles put the triangle
                ' records at 152 + 2400 = 2552 and the edges at 2552 + 1200 = 3752.
                Dim PntPtr As Integer = HdrSiz + (_PntLst.Count * 24) : Dim TriPtr As Integer = PntPtr + (_TriLst.Count * 24) : Dim DlnPtr As Integer = TriPtr + (_EdgLst.Count * 4)
                'DlnLen should be HdrSiz + (NumPts * 24) + (NumTri * 24) + (NumEdg * 4)
                Using OutTtm As New BinaryWriter(File.Open(FilNam, FileMode.Create), Encoding.ASCII)
                    ' Starts with the two leading bytes, the 20-character type and the
                    ' 32-character description, which the reader consumes before its three flag
                    ' bytes.
                    OutTtm.WriteByte(1) : OutTtm.WriteByte(0) : OutTtm.WriteString(HdrStr, 0, False) : OutTtm.WriteString(DscStr, 0, False)
                    ' Each section's offset is written before its count and record length, which
                    ' is the field order the TTM reader expects. The size bytes 8, 8, 4, 4 declare
                    ' double coordinates and Int32 triangle ids.
                    OutTtm.WriteByte(1) : OutTtm.WriteByte(1) : OutTtm.WriteByte(1) : OutTtm.WriteDouble(UseCen.Y) : OutTtm.WriteDouble(UseCen.X) : OutTtm.WriteDouble(_MinNor) : OutTtm.WriteDouble(_MinEas) : OutTtm.WriteDouble(_MaxNor) : OutTtm.WriteDouble(_MaxEas) : OutTtm.WriteByte(8) : OutTtm.WriteByte(8) : OutTtm.WriteByte(4) : OutTtm.WriteByte(4) : OutTtm.WriteInt32(HdrSiz)
                    ' Each line is a count, a record length and then the next section's offset.
                    ' PntPtr here is where the triangle records begin, and TriPtr on the next line
                    ' is where the edges begin.
                    OutTtm.WriteInt32(_PntLst.Count) : OutTtm.WriteInt16(24) : OutTtm.WriteInt32(PntPtr)
                    OutTtm.WriteInt32(_TriLst.Count) : OutTtm.WriteInt16(24) : OutTtm.WriteInt32(TriPtr)
                    OutTtm.WriteInt32(_EdgLst.Count) : OutTtm.WriteInt16(4) : OutTtm.WriteInt32(DlnPtr)
                    ' The last section declares one 18-byte record, two Double offsets and an
                    ' Int16, written after the edges.
                    OutTtm.WriteInt32(1) : OutTtm.WriteInt16(18)
                    ' Pads with nulls from the current position up to byte 152, so the point table
                    ' starts where the header declares. At one byte per character, the fields
                    ' above end at byte 149, so three nulls follow.
                    Dim StrLen As Integer = HdrSiz - OutTtm.BaseStream.Position
                    OutTtm.WriteString(StrDup(StrLen, ControlChars.NullChar), 0, False) 'Fill with null character to end of header
                    For Each UsePnt As Point3d In _PntLst
                        ' Y is written before X, as offsets from the centre, while elevation stays
                        ' absolute. Centre (500, 800) and point (510, 790, 12) give -10, 10, 12.
                        OutTtm.WriteDouble(UsePnt.Y - UseCen.Y)
                        OutTtm.WriteDouble(UsePnt.X - UseCen.X)
                        OutTtm.WriteDouble(UsePnt.Z)
                    Next
                    Dim TriVal As Integer = 0
                    For Each UseTri As TinSupport.TinTriangle In _TriLst
                        ' The header declares 4-byte ids, so point numbers above 32767 still
                        ' fit.
                        OutTtm.WriteInt32(UseTri.Id1 + 1) 'In TTM, index starts at 1 not 0.
                        OutTtm.WriteInt32(UseTri.Id2 + 1)
                        OutTtm.WriteInt32(UseTri.Id3 + 1)
                        ' Neighbour ids are written as TinGetNeighbors returns them, without the
                        ' +1 added to vertex ids.
                        OutTtm.WriteInt32(NbrLst(TriVal).Id1)
                        OutTtm.WriteInt32(NbrLst(TriVal).Id2)
                        OutTtm.WriteInt32(NbrLst(TriVal).Id3)
                        TriVal += 1
                    Next
                    For Each UseEdg As TinSupport.TinEdge In _EdgLst
                        ' Edge records are two Int16 values, matching the 4-byte record length
                        ' declared in the header.
                        OutTtm.WriteInt16(UseEdg.Id1 + 1)
                        OutTtm.WriteInt16(UseEdg.Id2 + 1)
                    Next
                    ' The closing record holds the plan centroid of the first triangle as offsets
                    ' from the centre, followed by an Int16 of 1.
                    Dim TriEvl As TinSupport.TinTriangle = _TriLst(0)
                    Dim TriCen As New Triangle(_PntLst(_TriLst(0).Id1), _PntLst(_TriLst(0).Id2), _PntLst(_TriLst(0).Id3), 0)
                    Dim DlnCen As Point3d = TriCen.Centroid
                    OutTtm.WriteDouble(DlnCen.Y - UseCen.Y)
                    OutTtm.WriteDouble(DlnCen.X - UseCen.X)
                    OutTtm.WriteInt16(1)
                    OutTtm.Close()
                End Using
                RetBol = True
            ' Writes 1-based VRTX numbers and TRGL references, which the .TS reader maps back to
            ' list positions through its dictionary.
            Case ".TS"
                Using OutTxt As New StreamWriter(FilNam, False, Encoding.Default)
                    'Header
                    OutTxt.WriteLine("GOCAD TSurf 1")
                    OutTxt.WriteLine("HEADER {")
                    OutTxt.WriteLine(String.Concat("name:", IO.Path.GetFileNameWithoutExtension(FilNam)))
                    OutTxt.WriteLine("}")
                    OutTxt.WriteLine("TFACE")
                    'Vertices
                    For LopI As Long = 0 To _PntLst.Count - 1
                        OutTxt.WriteLine(String.Format("VRTX {0} {1} {2} {3}", LopI + 1, _PntLst(LopI).X, _PntLst(LopI).Y, _PntLst(LopI).Z))
                    Next
                    'Triangles
                    For LopI As Long = 0 To _TriLst.Count - 1
                        OutTxt.WriteLine(String.Format("TRGL {0} {1} {2}", _TriLst(LopI).Id1 + 1, _TriLst(LopI).Id2 + 1, _TriLst(LopI).Id3 + 1))
                    Next
                    'End
                    OutTxt.WriteLine("END")
                    OutTxt.Close()
                    RetBol = True
                End Using
            ' Builds LandXML text directly with a single surface. Point ids are the zero-based
            ' list positions and faces reference them directly, which the reader resolves through
            ' its id dictionary.
            Case ".XML"
                'LandXML format
                Using OutTxt As New StreamWriter(FilNam, False, Encoding.Default)
                    OutTxt.WriteLine("<?xml version='1.0'?>")
                    OutTxt.WriteLine("<LandXML xmlns='http://www.landxml.org/schema/LandXML-1.2' xmlns:xsi='http://www.w3.org/2001/XMLSchema-instance' xsi:schemaLocation='http://www.landxml.org/schema/LandXML-1.2 http://www.landxml.org/schema/LandXML-1.2/LandXML-1.2.xsd' date='2020-06-29' time='18:14:22' version='1.2' language='English' readOnly='false'>")
                    'Project
                    OutTxt.WriteLine(String.Concat("  <Project name='", IO.Path.GetFileNameWithoutExtension(FilNam), "'/>"))
                    'Units
                    If _InsUni > 0 Then
                        OutTxt.WriteLine("  <Units>")
                        Select Case _InsUni
                            Case 2 : OutTxt.WriteLine(String.Concat(StrDup(4, " "), "<Imperial linearUnit='foot' areaUnit='squareFoot' volumeUnit='cubicYard' angularUnit='decimal degrees' directionUnit='decimal degrees' temperatureUnit='fahrenheit' pressureUnit='inHG'/>"))
                            Case 6 : OutTxt.WriteLine(String.Concat(StrDup(4, " "), "<Metric linearUnit='meter' areaUnit='squareMeter' volumeUnit='cubicMeter' angularUnit='decimal degrees' directionUnit='decimal degrees' temperatureUnit='fahrenheit' pressureUnit='inHG'/>"))
                        End Select
                        OutTxt.WriteLine("  </Units>")
                    End If
                    OutTxt.WriteLine(String.Concat("  <Application name='C3DTools' version='", My.Application.Info.Version.ToString, "' manufacturer='AlreMex LLC' manufacturerURL='www.alremex.com'/>"))
                    'Start surface(s)
                    OutTxt.WriteLine("  <Surfaces>")
                    ' The surface name is taken from the file name, and both attributes are
                    ' wrapped in double quotes by GenStrings.InQuotes.
                    OutTxt.WriteLine(String.Concat("    <Surface name=", GenStrings.InQuotes(IO.Path.GetFileNameWithoutExtension(FilNam), """"), " desc=", GenStrings.InQuotes(_DesStr, """"), ">"))
                    OutTxt.WriteLine(String.Concat("      <Definition surfType=", GenStrings.InQuotes("TIN", """"), ">"))
                    OutTxt.WriteLine("        <Pnts>")
                    For LopI As Long = 0 To _PntLst.Count - 1
                        ' Single quotes in the template are swapped for double quotes. Each point
                        ' is written northing, easting, elevation, which the reader swaps back
                        ' into X and Y.
                        OutTxt.WriteLine(String.Format("          <P id='{0}'>{1} {2} {3}</P>".Replace("'", """"), LopI, _PntLst(LopI).Y, _PntLst(LopI).X, _PntLst(LopI).Z))
                    Next
                    OutTxt.WriteLine("        </Pnts>")
                    OutTxt.WriteLine("        <Faces>")
                    For LopI As Long = 0 To _TriLst.Count - 1
                        OutTxt.WriteLine(String.Format("          <F>{0} {1} {2}</F>", _TriLst(LopI).Id1, _TriLst(LopI).Id2, _TriLst(LopI).Id3))
                    Next
                    OutTxt.WriteLine("        </Faces>")
                    OutTxt.WriteLine("      </Definition>")
                    OutTxt.WriteLine("    </Surface>")
                    OutTxt.WriteLine("  </Surfaces>")
                    'Finish file
                    OutTxt.WriteLine("</LandXML>")
                    OutTxt.Close()
                End Using
                RetBol = True
        End Select
        Thread.CurrentThread.CurrentCulture = PrvCul
        'Set the surface valid to allow continuing with work
        _ValSur = True
        Return RetBol   'Return the resulting value
    End Function
    ''' <summary>
    ''' Copies the legacy header's description, project code, date and all six bounds. It is called
    ''' right after FileGet has read the header structure.
    ''' </summary>
    Private Sub SetVarsFromHeader(UseHed As TinSupport.OldHeader)
        'Purpose: Set variables from header string
        _DesStr = UseHed.DesStr
        _PrjCod = UseHed.PrjCod.ToString
        _DatTim = UseHed.DatTim
        _MinEas = UseHed.EasMin
        _MinNor = UseHed.NorMin
        _MinElv = UseHed.ElvMin
        _MaxEas = UseHed.EasMax
        _MaxNor = UseHed.NorMax
        _MaxElv = UseHed.ElvMax
    End Sub
    ''' <summary>
    ''' Widens the running bounds to include one point. Starting from the initial values, points
    ''' (5,2,1) and then (3,4,0) leave eastings 3 to 5, northings 2 to 4 and elevations 0 to 1.
    ''' </summary>
    Private Sub UpdateExtents(AddPnt As Point3d)
        'Update the extents variables
        _MinNor = Math.Min(_MinNor, AddPnt.Y)
        _MaxNor = Math.Max(_MaxNor, AddPnt.Y)
        _MinEas = Math.Min(_MinEas, AddPnt.X)
        _MaxEas = Math.Max(_MaxEas, AddPnt.X)
        _MinElv = Math.Min(_MinElv, AddPnt.Z)
        _MaxElv = Math.Max(_MaxElv, AddPnt.Z)
    End Sub
    ''' <summary>
    ''' Used only by the .PNT reader, which keeps the point number as text and parses it with CDbl
    ''' for the greater-than-7 test.
    ''' </summary>
    Private Structure SvyPoint
        'Contains a survey point
        Public Point As String  'If numeric, valid point, non-numeric alpha point
        Public Easting As Double    'Easting
        Public Northing As Double   'Northing
        Public Elevation As Double  'Elevation
        Public Description As String    'Description
    End Structure
End Class
