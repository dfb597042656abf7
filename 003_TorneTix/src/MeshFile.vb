' Loads triangle meshes from DAE, OBJ, PLY and STL files into one shared point list and a triangle
' list that refers to points by zero-based index, and writes that data out again as CSV, DXF or
' STL. Import first reads an optional .mtl file next to the input into the material dictionary,
' then picks a parser from the file extension. Every parser appends to the same lists and passes
' each new point to UpdateExtents; the DAE, OBJ and PLY parsers then drop triangles whose indices
' fall outside the point list before setting the validity flag. Export reads the lists as they
' stand and looks up each triangle index in the point list, so the indices must be in range when
' it runs. Progress and elapsed time are echoed to the active AutoCAD editor.
Imports System.Collections.Generic
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Xml
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Globalization
Imports DotNetSupp

''' <summary>
''' Geometry is kept as a point list plus index triangles rather than coordinates per triangle, so
''' formats with shared vertices (DAE, OBJ, PLY) keep their own indices, while STL corners are
''' merged into shared points by an IndexOf search.
''' </summary>
Public Class MeshFile

    ' ################################################################ PRIVATE MEMBERS
    '-------------------------------------------------------Regular Variables
    Private _CreNam As String
    Private _DesStr As String
    ''' <summary>
    ''' Set to Now at construction and again after a binary or ASCII STL import.
    ''' </summary>
    Private _DatTim As Date
    ''' <summary>
    ''' Each triangle holds three zero-based indices into _PntLst and a material key into _MatDic;
    ''' Export uses the indices directly as list positions.
    ''' </summary>
    Private _TriLst As List(Of MeshSupport.MesTriangle)
    ''' <summary>
    ''' Parsers only append to this list, so indices recorded for earlier points stay valid while
    ''' later points are added.
    ''' </summary>
    Private _PntLst As List(Of Point3d)
    ''' <summary>
    ''' Maps an upper-cased material name to a string of four comma-separated numbers; entries built
    ''' from Kd lines are 255 followed by red, green and blue.
    ''' </summary>
    Private _MatDic As Dictionary(Of String, String)

    ''' <summary>
    ''' Set from the point and triangle counts by the DAE, OBJ and PLY parsers, and set directly by
    ''' both STL branches once reading ends.
    ''' </summary>
    Private _ValMes As Boolean

    Private _HorUni As Integer

    ''' <summary>
    ''' Running bounding box of every point passed to UpdateExtents, read back through the Extents
    ''' property.
    ''' </summary>
    Private _MinEas As Double
    Private _MinNor As Double
    Private _MinElv As Double
    Private _MaxEas As Double
    Private _MaxNor As Double
    Private _MaxElv As Double
    ' ################################################################ PROPERTIES
    '----------------------------------------------------Regular Properties
    Public Property Creator() As String
        Get
            Return _CreNam
        End Get
        Set(ByVal value As String)
            _CreNam = value
        End Set
    End Property


    Public Property DateTime() As Date
        Get
            Return _DatTim
        End Get
        Set(ByVal value As Date)
            _DatTim = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return _DesStr
        End Get
        Set(ByVal value As String)
            _DesStr = value
        End Set
    End Property

    ''' <summary>
    ''' If no point has been added yet, the seed values from the constructor remain, so the min
    ''' corner lies above the max corner.
    ''' </summary>
    Public ReadOnly Property Extents() As Extents3d
        Get
            Dim MinPnt As New Point3d(_MinEas, _MinNor, _MinElv)
            Dim MaxPnt As New Point3d(_MaxEas, _MaxNor, _MaxElv)
            Return New Extents3d(MinPnt, MaxPnt)
        End Get
    End Property

    ''' <summary>
    ''' Returns the live dictionary, so edits made by a caller affect later material lookups and
    ''' Adds.
    ''' </summary>
    Public ReadOnly Property Materials() As Dictionary(Of String, String)
        Get
            Return _MatDic
        End Get
    End Property

    ''' <summary>
    ''' Assigning a new list does not recompute the extents or IsValid, and the existing triangles
    ''' must still index into the new list.
    ''' </summary>
    Public Property Points As List(Of Point3d)
        Get
            Return _PntLst
        End Get
        Set(ByVal value As List(Of Point3d))
            _PntLst = value
        End Set
    End Property

    ''' <summary>
    ''' As with Points, replacing the list leaves the extents and IsValid unchanged.
    ''' </summary>
    Public Property Triangles As List(Of MeshSupport.MesTriangle)
        Get
            Return _TriLst
        End Get
        Set(ByVal value As List(Of MeshSupport.MesTriangle))
            _TriLst = value
        End Set
    End Property
    '----------------------------------------------------Not Modifiable Properties
    Public ReadOnly Property IsValid() As Boolean
        Get
            Return _ValMes
        End Get
    End Property
    ' ################################################################ CONSTRUCTORS
    '------------------------------------------------------------New Empty

    Public Sub New()
        ' A new instance is empty and invalid until Import succeeds.
        _CreNam = ""
        _DesStr = ""
        _DatTim = Now
        _TriLst = New List(Of MeshSupport.MesTriangle)
        _PntLst = New List(Of Point3d)
        _MatDic = New Dictionary(Of String, String)
        _ValMes = False
        _HorUni = 0

        ' Minima start at Double.MaxValue and maxima at Double.MinValue, so the first
        ' UpdateExtents call sets every bound; for a first point (5, 2, 1), both corners become
        ' (5, 2, 1).
        _MinEas = Double.MaxValue
        _MinNor = Double.MaxValue
        _MinElv = Double.MaxValue
        _MaxEas = Double.MinValue
        _MaxNor = Double.MinValue
        _MaxElv = Double.MinValue
    End Sub
    ' ################################################################ PUBLIC METHODS
    '------------------------------------------------------ Import
    Public Sub Import(FilNam As String)
        ' Start time for the elapsed seconds reported in the final message.
        Dim T1 As Date = Now
        ' Material given to new triangles; OBJ usemtl lines change it while that file is read,
        ' while the DAE, PLY and ASCII STL parsers keep EMPTY.
        Dim DefMat As String = "EMPTY"
        ' Dictionary.Add throws when the key already exists, so a second Import on the same
        ' instance fails here; NameToString returns this same string for names it does not know.
        _MatDic.Add(DefMat, "255,128,128,128")

        ' The material library is found by swapping the extension, e.g. model.obj pairs with
        ' model.mtl in the same folder; when that file is absent this step is skipped.
        Dim FilMat As String = Path.ChangeExtension(FilNam, ".mtl")
        If System.IO.File.Exists(FilMat) Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Reading Material File ... ", False)
            GenSystem.DoEvents()
            Dim CurMat As String = ""
            Using sr As StreamReader = New StreamReader(FilMat)
                Do While sr.Peek() >= 0
                    ' Lines are upper-cased so material names match the upper-cased usemtl names
                    ' from the OBJ parser; a blank line splits into one empty token and matches
                    ' neither keyword.
                    Dim LinStr As String = GenStrings.StripDouble(sr.ReadLine().Trim).ToUpper
                    Dim DatLst As New List(Of String)(LinStr.Split(" "c))
                    ' NEWMTL sets the name under which the following KD line is stored.
                    If DatLst(0) = "NEWMTL" Then
                        CurMat = DatLst(1)
                    ElseIf DatLst(0) = "KD" Then
                        ' Kd components in the range 0 to 1 are scaled to 0 to 255; assigning the
                        ' Double to a Byte rounds, so 0.5 × 255 = 127.5 becomes 128, and a
                        ' component above 1 raises an overflow.
                        Dim Red, Grn, Blu As Byte
                        Red = Double.Parse(DatLst(1), CultureInfo.InvariantCulture) * 255
                        Grn = Double.Parse(DatLst(2), CultureInfo.InvariantCulture) * 255
                        Blu = Double.Parse(DatLst(3), CultureInfo.InvariantCulture) * 255
                        ' A second KD line for the same material, or a material named EMPTY, makes
                        ' this Add throw.
                        _MatDic.Add(CurMat, "255," & Red & "," & Grn & "," & Blu)
                    End If
                Loop
                sr.Close()
            End Using
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Reading Material File, Done.", True)
            GenSystem.DoEvents()
        End If

        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Reading MESH File ... ", False)
        GenSystem.DoEvents()

        ' The extension is compared in upper case, so .obj and .OBJ both match; an unlisted
        ' extension leaves IsValid false and leads to the error message at the end.
        Select Case Path.GetExtension(FilNam).ToUpper
            Case ".3DS" '---------------------------------------------------------------------------3DS Files
                Using r As BinaryReader = New BinaryReader(File.Open(FilNam, FileMode.Open, FileAccess.Read))
                    ' Discard the first two bytes. '
                    r.BaseStream.Seek(0, SeekOrigin.Begin)

                    Dim Chunk As UShort = r.ReadUInt16()

                    ' Read the length of the first chunk (6 bytes including the length).

                    Dim Length As UInteger = r.ReadUInt32()

                    Do While r.BaseStream.Position < r.BaseStream.Length
                        ' Read the next chunk. '
                        Chunk = r.ReadUInt16()
                        Length = r.ReadUInt32()

                        ' Display the chunk ID in hex and the length in decimal. '
                        Dim ChkSng As String = Hex(Chunk)

                        ' Rewind six bytes then advance to the beginning of the next chunk. '
                        r.BaseStream.Seek(Length - 6, SeekOrigin.Current)
                    Loop
                    r.Close()
                End Using
                _DesStr = "Imported Binary 3DS file " & FilNam
                _DatTim = Now

            Case ".DAE" '------------------------------------------------------------------------------DAE Files
                Dim xmlDoc As New XmlDocument
                ' The whole COLLADA document is loaded into memory; Normalize merges adjacent text
                ' nodes so each array's InnerText arrives as one string.
                xmlDoc.Load(FilNam)
                xmlDoc.Normalize()

                ' Point count before the current mesh's positions were appended; adding it shifts
                ' that mesh's local indices into the shared list, e.g. if a first mesh added 8
                ' points, index 2 of the second mesh becomes 10.
                Dim PreMax As Integer = 0
                Dim xmlRoot As XmlElement = xmlDoc.DocumentElement
                ' GetElementsByTagName returns every mesh element at any depth in document order,
                ' and each mesh appends to the same shared lists.
                Dim xmlMshLst As XmlNodeList = xmlRoot.GetElementsByTagName("mesh")
                For Each xmlMsh As XmlNode In xmlMshLst
                    ' Maps a source id to its parsed points for one mesh only; a source must come
                    ' before the vertices element that names it, or the lookup throws.
                    Dim xmlAttLst As New Dictionary(Of String, List(Of Point3d))
                    For Each xmlSubNod As XmlNode In xmlMsh.ChildNodes
                        If xmlSubNod.Name = "source" Then
                            If xmlSubNod.HasChildNodes Then
                                ' Only sources whose first child is a float_array are parsed; any
                                ' other source is ignored.
                                If xmlSubNod.FirstChild.Name = "float_array" Then
                                    Dim CooSysStr As String = ""
                                    Dim SouIdStr As String = xmlSubNod.Attributes.GetNamedItem("id").Value
                                    If xmlSubNod.LastChild.Name = "technique_common" Then
                                        If xmlSubNod.LastChild.FirstChild.Name = "accessor" Then
                                            Dim CooSysLst As XmlNode = xmlSubNod.LastChild.FirstChild
                                            ' The accessor's param names are joined in order, so
                                            ' params X, Y, Z give XYZ; any other layout, such as S
                                            ' and T texture coordinates, skips the source.
                                            For Each CooSysXml As XmlNode In CooSysLst
                                                CooSysStr &= CooSysXml.Attributes("name").Value
                                            Next
                                        End If
                                    End If
                                    If CooSysStr = "XYZ" Then
                                        ' The source's InnerText is used as the coordinate list
                                        ' and split on single spaces into x, y, z triples.
                                        Dim SubStrArr As New List(Of String)(GenStrings.StripDouble(xmlSubNod.InnerText).Trim.Split(" "))
                                        Dim Idx As Integer = 0
                                        'Suport XYZ only
                                        Dim PntLst As New List(Of Point3d)
                                        ' The For Each only bounds the loop: Idx walks the tokens
                                        ' three at a time and Exit For stops once all are used,
                                        ' e.g. 9 tokens give 3 points and stop at Idx = 9; a token
                                        ' count not divisible by three reads past the end and
                                        ' throws.
                                        For Each SubStrTxt As String In SubStrArr
                                            Dim x As Double = GenStrings.ToDouble(SubStrArr(Idx + 0))
                                            Dim y As Double = GenStrings.ToDouble(SubStrArr(Idx + 1))
                                            Dim z As Double = GenStrings.ToDouble(SubStrArr(Idx + 2))
                                            PntLst.Add(New Point3d(x, y, z))
                                            Idx += 3
                                            If Idx = SubStrArr.Count Then Exit For
                                        Next
                                        ' Stored under the bare id; references to it carry a
                                        ' leading # that Substring(1) strips on lookup.
                                        xmlAttLst.Add(SouIdStr, PntLst)
                                    End If
                                End If
                            End If
                        ElseIf xmlSubNod.Name = "vertices" Then
                            For Each xmlInpNod As XmlNode In xmlSubNod.ChildNodes
                                Dim InpUsage As String = xmlInpNod.Attributes.GetNamedItem("semantic").Value
                                Dim InpLinker As String = xmlInpNod.Attributes.GetNamedItem("source").Value
                                If InpUsage = "POSITION" Then
                                    ' Taken before AddRange, so it equals the shared index of this
                                    ' mesh's first position.
                                    PreMax = _PntLst.Count
                                    _PntLst.AddRange(xmlAttLst(InpLinker.Substring(1)))
                                    For Each DaePnt As Point3d In xmlAttLst(InpLinker.Substring(1))
                                        UpdateExtents(DaePnt)
                                    Next
                                End If
                            Next
                        ElseIf xmlSubNod.Name = "triangles" Then
                            If xmlSubNod.HasChildNodes Then
                                ' MaxInp counts inputs other than VERTEX and becomes the stride
                                ' between vertex indices in the index list.
                                Dim MaxInp As Integer = 0
                                For Each xmlInpNod As XmlNode In xmlSubNod.ChildNodes
                                    If xmlInpNod.Attributes.Count > 0 Then
                                        If Not xmlInpNod.Attributes.GetNamedItem("semantic").Value = "VERTEX" Then MaxInp += 1
                                    End If
                                Next
                                Dim SubStrArr As New List(Of String)(xmlSubNod.InnerText.Trim.Split(" "))
                                Dim Idx As Integer = 0
                                ' Stride is the count of non-VERTEX inputs plus one, or 1 when
                                ' VERTEX is the only input; with VERTEX and NORMAL it is 2, and
                                ' for p = 0 0 1 1 2 2 the values read at positions 0, 2 and 4 give
                                ' the triangle 0, 1, 2.
                                MaxInp = IIf(MaxInp = 0, 1, MaxInp + 1)
                                For Each SubStrTxt As String In SubStrArr
                                    Dim NewTri As New MeshSupport.MesTriangle
                                    ' Each index is offset by PreMax so it addresses the shared
                                    ' point list rather than the mesh's own source.
                                    NewTri.Id1 = GenStrings.ToInteger(SubStrArr(Idx)) + PreMax : Idx += MaxInp
                                    NewTri.Id2 = GenStrings.ToInteger(SubStrArr(Idx)) + PreMax : Idx += MaxInp
                                    NewTri.Id3 = GenStrings.ToInteger(SubStrArr(Idx)) + PreMax : NewTri.Mat = DefMat
                                    _TriLst.Add(NewTri)
                                    Idx += MaxInp
                                    ' Stops only when Idx lands exactly on the end; an index list
                                    ' whose length is not a multiple of three times the stride
                                    ' reads past the end and throws.
                                    If Idx = SubStrArr.Count Then Exit For
                                Next
                            End If
                        End If
                    Next
                    ' Run after every mesh, because an index that is out of range now could become
                    ' valid once the next mesh appends more points.
                    RemoveOutOfRangeTriangles()
                    ' Computed from the cumulative lists, so the value left after the last mesh
                    ' covers all meshes together.
                    _ValMes = _PntLst.Count > 0 AndAlso _TriLst.Count > 0
                Next

            Case ".OBJ" '---------------------------------------------------------------------------OBJ Files
                Using sr As StreamReader = New StreamReader(FilNam)
                    Do While sr.Peek() >= 0
                        ' Upper-casing makes keywords and material names case-insensitive; lines
                        ' such as comments, VT or VN match none of the keywords and are skipped.
                        Dim LinStr As String = GenStrings.StripDouble(sr.ReadLine().Trim).ToUpper
                        Dim DatLst As New List(Of String)(LinStr.Split(" "c))
                        ' Only the first three numbers of a V line are used; any further value on
                        ' the line is ignored.
                        If DatLst(0) = "V" Then
                            Dim VrtX As Double = GenStrings.ToDouble(DatLst(1))
                            Dim VrtY As Double = GenStrings.ToDouble(DatLst(2))
                            Dim VrtZ As Double = GenStrings.ToDouble(DatLst(3))
                            Dim VrtPnt As New Point3d(VrtX, VrtY, VrtZ)
                            UpdateExtents(VrtPnt)
                            _PntLst.Add(VrtPnt)
                        ElseIf DatLst(0) = "F" Then
                            For Idx1 As Integer = 1 To DatLst.Count - 1
                                DatLst(Idx1) = GenStrings.StripAfter(DatLst(Idx1), "/")
                            Next
                            Dim newTria As New MeshSupport.MesTriangle
                            ' OBJ indices start at 1, so subtracting 1 makes them zero-based; a 0
                            ' or negative index ends up below zero and is later dropped by
                            ' RemoveOutOfRangeTriangles.
                            newTria.Id1 = GenStrings.ToInteger(DatLst(1)) - 1
                            newTria.Id2 = GenStrings.ToInteger(DatLst(2)) - 1
                            newTria.Id3 = GenStrings.ToInteger(DatLst(3)) - 1
                            newTria.Mat = DefMat
                            _TriLst.Add(newTria)
                            ' Polygons with more than three corners are fanned around the first
                            ' corner, e.g. F 1 2 3 4 5 yields (0,1,2), then (2,3,0) and (3,4,0).
                            If DatLst.Count > 4 Then
                                Dim I As Integer = DatLst.Count - 4
                                For Indx As Integer = 1 To I
                                    newTria.Id1 = GenStrings.ToInteger(DatLst(2 + Indx)) - 1
                                    newTria.Id2 = GenStrings.ToInteger(DatLst(3 + Indx)) - 1
                                    newTria.Id3 = GenStrings.ToInteger(DatLst(1)) - 1
                                    _TriLst.Add(newTria)
                                Next
                            End If
                        ElseIf DatLst(0) = "USEMTL" Then
                            ' Later faces take this material until the next USEMTL line; a name
                            ' not defined in the .mtl file gets its colour from NameToString.
                            DefMat = DatLst(1)
                            If Not _MatDic.ContainsKey(DefMat) Then _MatDic.Add(DefMat, NameToString(DefMat))
                        End If
                    Loop
                    sr.Close()
                End Using
                ' Faces that refer to points never declared are removed here, before validity is
                ' judged.
                RemoveOutOfRangeTriangles()
                _ValMes = _PntLst.Count > 0 AndAlso _TriLst.Count > 0

            Case ".PLY"
                Using sr As StreamReader = New StreamReader(FilNam)
                    sr.BaseStream.Seek(0, SeekOrigin.Begin)
                    ' The first line must read ply in any letter case; otherwise nothing else is
                    ' read and the lists stay empty.
                    Dim FilTyp As String = sr.ReadLine
                    If FilTyp.ToUpper = "PLY" Then
                        Dim PlyTri As New MeshSupport.MesTriangle
                        PlyTri.Mat = DefMat
                        Dim HedFnd As Boolean = False
                        ' VtxLin and FacLin count body lines against the header counts MaxVtx and
                        ' MaxFac, so body lines are read as vertices first, then as faces, and any
                        ' line after both counts is ignored.
                        Dim VtxLin As Integer = 0
                        Dim FacLin As Integer = 0
                        Dim MaxVtx As Integer = 0
                        Dim MaxFac As Integer = 0
                        Dim HedClr As String = ""
                        Do While sr.Peek() >= 0
                            Dim LinStr As String = GenStrings.StripDouble(sr.ReadLine().Trim).ToUpper
                            Dim DatLst As New List(Of String)(LinStr.Split(" "c))
                            ' Every line before END_HEADER is treated as header; after it the
                            ' counters decide how each line is read.
                            If HedFnd Then
                                If VtxLin < MaxVtx Then
                                    ' Only the first three values of a vertex line are used, so
                                    ' properties after x, y, z are ignored.
                                    Dim PntX As Double = GenStrings.ToDouble(DatLst(0))
                                    Dim PntY As Double = GenStrings.ToDouble(DatLst(1))
                                    Dim PntZ As Double = GenStrings.ToDouble(DatLst(2))
                                    Dim PlyPnt As New Point3d(PntX, PntY, PntZ)
                                    UpdateExtents(PlyPnt)
                                    _PntLst.Add(PlyPnt)
                                    VtxLin += 1
                                ElseIf FacLin < MaxFac Then
                                    ' The leading number is the corner count: 3 adds one triangle,
                                    ' and 4 adds (a,b,c) and (c,d,a), e.g. 4 0 1 2 3 yields
                                    ' (0,1,2) and (2,3,0); any other count adds nothing but still
                                    ' uses up one face line.
                                    Select Case DatLst(0)
                                        Case "3"
                                            PlyTri.Id1 = GenStrings.ToInteger(DatLst(1))
                                            PlyTri.Id2 = GenStrings.ToInteger(DatLst(2))
                                            PlyTri.Id3 = GenStrings.ToInteger(DatLst(3))
                                            _TriLst.Add(PlyTri)
                                        Case "4"
                                            PlyTri.Id1 = GenStrings.ToInteger(DatLst(1))
                                            PlyTri.Id2 = GenStrings.ToInteger(DatLst(2))
                                            PlyTri.Id3 = GenStrings.ToInteger(DatLst(3))
                                            _TriLst.Add(PlyTri)
                                            PlyTri.Id1 = GenStrings.ToInteger(DatLst(3))
                                            PlyTri.Id2 = GenStrings.ToInteger(DatLst(4))
                                            PlyTri.Id3 = GenStrings.ToInteger(DatLst(1))
                                            _TriLst.Add(PlyTri)
                                    End Select
                                    FacLin += 1
                                End If
                            Else
                                If LinStr.StartsWith("ELEMENT FACE") Then
                                    ' In a line ELEMENT FACE n, the token at index 2 is n.
                                    MaxFac = GenStrings.ToInteger(DatLst(2))
                                ElseIf LinStr.StartsWith("ELEMENT VERTEX") Then
                                    MaxVtx = GenStrings.ToInteger(DatLst(2))
                                ElseIf LinStr.EndsWith("RED") Then
                                    HedClr &= "R"
                                ElseIf LinStr.EndsWith("GREEN") Then
                                    HedClr &= "G"
                                ElseIf LinStr.EndsWith("BLUE") Then
                                    HedClr &= "B"
                                ElseIf LinStr = "END_HEADER" Then
                                    ' END_HEADER switches to body parsing; the format line is not
                                    ' inspected.
                                    HedFnd = True
                                End If
                            End If
                        Loop
                    End If
                    sr.Close()
                End Using
                RemoveOutOfRangeTriangles()
                _ValMes = _PntLst.Count > 0 AndAlso _TriLst.Count > 0

            Case ".STL" '---------------------------------------------------------------------------STL Files
                'Determine binary or ascii
                Dim FilNum As Integer = FreeFile()
                FileOpen(FilNum, FilNam, Microsoft.VisualBasic.OpenMode.Binary, OpenAccess.Read)
                Dim SolStr As String = InputString(FilNum, 6)
                FileClose(FilNum)
                If SolStr.Trim.ToUpper = "SOLID" Then 'Ascii format
                    _DesStr = "Imported Ascii STL file " & FilNam
                    Using sr As StreamReader = New StreamReader(FilNam, System.Text.Encoding.Default)
                        Do While sr.Peek() >= 0
                            Dim LinStr As String = GenStrings.StripDouble(sr.ReadLine().Trim).ToUpper
                            If LinStr.StartsWith("SOLID") Then
                                ' The rest of the upper-cased solid line becomes the description,
                                ' so SOLID PART1 gives PART1 and replaces the default text set
                                ' above.
                                _DesStr = LinStr.Substring(5).Trim
                            ElseIf LinStr.StartsWith("ENDSOLID") Then
                                ' Reading stops at the first ENDSOLID, so any further solid in the
                                ' same file is not read.
                                Exit Do
                            ElseIf LinStr.StartsWith("OUTER LOOP") Then
                                ' The three lines after OUTER LOOP are read directly as vertex
                                ' lines; token 0 is the word VERTEX and tokens 1 to 3 are x, y, z.
                                Dim baseTria As New MeshSupport.MesTriangle
                                For Idx1 As Short = 1 To 3
                                    Dim CurLin As String = GenStrings.StripDouble(sr.ReadLine().Trim).ToUpper
                                    Dim DatLst As New List(Of String)(CurLin.Split(" "c))
                                    Dim NewPnt As New Point3d(GenStrings.ToDouble(DatLst(1)), GenStrings.ToDouble(DatLst(2)), GenStrings.ToDouble(DatLst(3)))
                                    ' IndexOf reuses an earlier equal point, so corners shared
                                    ' between facets map to one index; the search scans the whole
                                    ' list for each corner, so time grows with the square of the
                                    ' point count.
                                    Dim IdxPnt As Integer = _PntLst.IndexOf(NewPnt)
                                    If IdxPnt = -1 Then
                                        IdxPnt = _PntLst.Count
                                        UpdateExtents(NewPnt)
                                        _PntLst.Add(NewPnt)
                                    End If
                                    Select Case Idx1
                                        Case 1 : baseTria.Id1 = IdxPnt
                                        Case 2 : baseTria.Id2 = IdxPnt
                                        Case 3 : baseTria.Id3 = IdxPnt
                                    End Select
                                Next
                                baseTria.Mat = DefMat
                                _TriLst.Add(baseTria)
                            End If
                        Loop
                        sr.Close()
                    End Using
                    _DatTim = Now
                    _ValMes = True
                Else 'Binary format
                    _DesStr = "Imported Binary STL file " & FilNam
                    Dim PntX, PntY, PntZ As Single
                    Using r As BinaryReader = New BinaryReader(File.Open(FilNam, FileMode.Open, FileAccess.Read))
                        r.BaseStream.Seek(80, SeekOrigin.Begin) 'discarding the 80 bytes preamble
                        Dim TriNbr As Integer = r.ReadInt32
                        ' Record count implied by the file size, e.g. a 584-byte file holds (584 −
                        ' 84) \ 50 = 10 records.
                        Dim TriMax As Long = (r.BaseStream.Length - 84) \ 50 'each triangle record is 50 bytes
                        ' A header count that is negative or larger than the file can hold is
                        ' replaced by the size-derived count, so a header claiming 1000 in that
                        ' 584-byte file reads 10 records.
                        If TriNbr < 0 OrElse TriNbr > TriMax Then TriNbr = CInt(Math.Max(0L, Math.Min(TriMax, CLng(Integer.MaxValue))))
                        For Idx0 As Integer = 0 To TriNbr - 1
                            r.BaseStream.Seek(12, SeekOrigin.Current) 'discarding triangle normal
                            Dim baseTria As New MeshSupport.MesTriangle
                            For Idx1 As Short = 1 To 3
                                PntX = r.ReadSingle
                                PntY = r.ReadSingle
                                PntZ = r.ReadSingle
                                ' Each Single is widened to Double before the point is built, then
                                ' merged with an equal earlier point as in the ASCII branch.
                                Dim NewPnt As New Point3d(DotNetSupp.GenSingle.ToDouble(PntX), DotNetSupp.GenSingle.ToDouble(PntY), DotNetSupp.GenSingle.ToDouble(PntZ))
                                Dim IdxPnt As Integer = _PntLst.IndexOf(NewPnt)
                                If IdxPnt = -1 Then
                                    IdxPnt = _PntLst.Count
                                    UpdateExtents(NewPnt)
                                    _PntLst.Add(NewPnt)
                                End If
                                Select Case Idx1
                                    Case 1 : baseTria.Id1 = IdxPnt
                                    Case 2 : baseTria.Id2 = IdxPnt
                                    Case 3 : baseTria.Id3 = IdxPnt
                                End Select
                            Next
                            ' Binary facets get the EMPTY material regardless of DefMat.
                            baseTria.Mat = "EMPTY"
                            _TriLst.Add(baseTria)
                            r.BaseStream.Seek(2, SeekOrigin.Current) 'discarding Attribute Count
                        Next
                        r.Close()
                    End Using

                    _DesStr = "Imported Binary STL file " & FilNam
                    _DatTim = Now
                    _ValMes = True
                End If
        End Select

        If _ValMes Then
            ' Elapsed time since T1, e.g. 1.25 seconds prints as 1.250 Seconds.
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Reading MESH File ... " & Now.Subtract(T1).TotalSeconds.ToString("0.000 Seconds"), True)
            GenSystem.DoEvents()
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Reading MESH File ... Error Occurred!", True)
            GenSystem.DoEvents()
        End If
    End Sub
    '------------------------------------------------------ Export
    Public Function Export(FilNam As String, Optional FilOpt As Integer = 0) As Boolean
        Dim T1 As Date = Now
        ' Stays False for an extension or STL option not handled below, which leads to the error
        ' message and a False return.
        Dim ExpOk As Boolean = False

        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Writing MESH File ... ", False)
        GenSystem.DoEvents()

        Select Case Path.GetExtension(FilNam).ToUpper
            Case ".CSV" '------------------------------------------------------------------------------CSV Files
                ' Writes one x,y,z line per point with invariant-culture decimals; triangles are
                ' not written.
                Using sw As StreamWriter = New StreamWriter(FilNam, False, System.Text.Encoding.Default)
                    For Each curPnt As Point3d In _PntLst
                        sw.WriteLine(String.Format(CultureInfo.InvariantCulture, "{0},{1},{2}", curPnt.X, curPnt.Y, curPnt.Z))
                    Next
                    sw.Close()
                End Using
                ExpOk = True

            Case ".DXF" '------------------------------------------------------------------------------DXF Files
                ' A minimal DXF: an empty HEADER section, then one 3DFACE entity per triangle in
                ' the ENTITIES section.
                Using sw As StreamWriter = New StreamWriter(FilNam, False, System.Text.Encoding.Default)
                    sw.WriteLine("  0")
                    sw.WriteLine("SECTION")
                    sw.WriteLine("  2")
                    sw.WriteLine("HEADER")
                    sw.WriteLine("  0")
                    sw.WriteLine("ENDSEC")
                    sw.WriteLine("  0")
                    sw.WriteLine("SECTION")
                    sw.WriteLine("  2")
                    sw.WriteLine("ENTITIES")
                    For Each myFaces As MeshSupport.MesTriangle In _TriLst
                        sw.WriteLine("  0")
                        sw.WriteLine("3DFACE")
                        ' Group code 8 holds the layer name, so every face goes on layer 0.
                        sw.WriteLine("  8")
                        sw.WriteLine("0")
                        ' Codes 10/20/30, 11/21/31 and 12/22/32 carry the first, second and third
                        ' corners.
                        sw.WriteLine(" 10")
                        sw.WriteLine(_PntLst(myFaces.Id1).X.ToString(CultureInfo.InvariantCulture))
                        sw.WriteLine(" 20")
                        sw.WriteLine(_PntLst(myFaces.Id1).Y.ToString(CultureInfo.InvariantCulture))
                        sw.WriteLine(" 30")
                        sw.WriteLine(_PntLst(myFaces.Id1).Z.ToString(CultureInfo.InvariantCulture))
                        sw.WriteLine(" 11")
                        sw.WriteLine(_PntLst(myFaces.Id2).X.ToString(CultureInfo.InvariantCulture))
                        sw.WriteLine(" 21")
                        sw.WriteLine(_PntLst(myFaces.Id2).Y.ToString(CultureInfo.InvariantCulture))
                        sw.WriteLine(" 31")
                        sw.WriteLine(_PntLst(myFaces.Id2).Z.ToString(CultureInfo.InvariantCulture))
                        sw.WriteLine(" 12")
                        sw.WriteLine(_PntLst(myFaces.Id3).X.ToString(CultureInfo.InvariantCulture))
                        sw.WriteLine(" 22")
                        sw.WriteLine(_PntLst(myFaces.Id3).Y.ToString(CultureInfo.InvariantCulture))
                        sw.WriteLine(" 32")
                        sw.WriteLine(_PntLst(myFaces.Id3).Z.ToString(CultureInfo.InvariantCulture))
                        ' A 3DFACE always has four corners; repeating the third one as the fourth
                        ' makes the face a triangle.
                        sw.WriteLine(" 13")
                        sw.WriteLine(_PntLst(myFaces.Id3).X.ToString(CultureInfo.InvariantCulture))
                        sw.WriteLine(" 23")
                        sw.WriteLine(_PntLst(myFaces.Id3).Y.ToString(CultureInfo.InvariantCulture))
                        sw.WriteLine(" 33")
                        sw.WriteLine(_PntLst(myFaces.Id3).Z.ToString(CultureInfo.InvariantCulture))
                    Next
                    sw.WriteLine("  0")
                    sw.WriteLine("ENDSEC")
                    sw.WriteLine("  0")
                    sw.WriteLine("EOF")
                    sw.Close()
                End Using
                ExpOk = True

            Case ".OBJ" '-----------------------------------------------------------------------------OBJ Files

            Case ".STL" '----------------------------------------------------------------------------STL Files
                ' FilOpt 0 or 1 writes ASCII and 2 writes binary; any other value writes nothing
                ' and returns False.
                Select Case FilOpt
                    Case 0, 1 'Ascii format
                        ' The solid name is the lower-case file name without extension, e.g.
                        ' Part.STL gives part.
                        Dim ObjNam As String = Path.GetFileNameWithoutExtension(FilNam).ToLower
                        Using sw As StreamWriter = New StreamWriter(FilNam, False, System.Text.Encoding.Default)
                            sw.WriteLine("solid " & ObjNam)
                            For Idx0 As Integer = 0 To _TriLst.Count - 1
                                Dim Pnt1 As Point3d = _PntLst(_TriLst(Idx0).Id1)
                                Dim Pnt2 As Point3d = _PntLst(_TriLst(Idx0).Id2)
                                Dim Pnt3 As Point3d = _PntLst(_TriLst(Idx0).Id3)
                                ' The normal is the cross product (P2 − P1) × (P3 − P1), written
                                ' without scaling; for P1 (0,0,0), P2 (1,0,0), P3 (0,1,0) it is
                                ' (0,0,1), and its length is twice the triangle's area.
                                Dim NrmX As Double = (Pnt2.Y - Pnt1.Y) * (Pnt3.Z - Pnt1.Z) - (Pnt3.Y - Pnt1.Y) * (Pnt2.Z - Pnt1.Z)
                                Dim NrmY As Double = (Pnt2.Z - Pnt1.Z) * (Pnt3.X - Pnt1.X) - (Pnt3.Z - Pnt1.Z) * (Pnt2.X - Pnt1.X)
                                Dim NrmZ As Double = (Pnt2.X - Pnt1.X) * (Pnt3.Y - Pnt1.Y) - (Pnt3.X - Pnt1.X) * (Pnt2.Y - Pnt1.Y)
                                Dim TriNrm As New Point3d(NrmX, NrmY, NrmZ)
                                sw.WriteLine(String.Format(CultureInfo.InvariantCulture, "  facet normal {0} {1} {2}", TriNrm.X, TriNrm.Y, TriNrm.Z))
                                sw.WriteLine("    outer loop")
                                sw.WriteLine(String.Format(CultureInfo.InvariantCulture, "      vertex {0} {1} {2}", Pnt1.X, Pnt1.Y, Pnt1.Z))
                                sw.WriteLine(String.Format(CultureInfo.InvariantCulture, "      vertex {0} {1} {2}", Pnt2.X, Pnt2.Y, Pnt2.Z))
                                sw.WriteLine(String.Format(CultureInfo.InvariantCulture, "      vertex {0} {1} {2}", Pnt3.X, Pnt3.Y, Pnt3.Z))
                                sw.WriteLine("    endloop")
                                sw.WriteLine("  endfacet")
                            Next
                            sw.WriteLine("endsolid " & ObjNam)
                            sw.Close()
                        End Using
                        ExpOk = True
                    Case 2 'Binary format
                        ' FileOpen in Binary mode does not shorten an existing file, so it is
                        ' deleted first to keep old bytes from trailing the new data; File.Delete
                        ' does nothing when the file is absent.
                        File.Delete(FilNam)
                        ' The description is padded with spaces or cut to exactly 80 characters to
                        ' fill the header.
                        Dim SolNam As String = Mid(_DesStr & StrDup(80, " "), 1, 80)
                        ' The triangle count follows the header as a 32-bit Integer.
                        Dim SolCnt As Integer = _TriLst.Count

                        Dim FilNum As Integer = FreeFile()
                        FileOpen(FilNum, FilNam, Microsoft.VisualBasic.OpenMode.Binary)
                        FilePut(FilNum, SolNam)
                        FilePut(FilNum, SolCnt)
                        For Idx0 As Integer = 0 To _TriLst.Count - 1
                            Dim Pnt1 As Point3d = _PntLst(_TriLst(Idx0).Id1)
                            Dim Pnt2 As Point3d = _PntLst(_TriLst(Idx0).Id2)
                            Dim Pnt3 As Point3d = _PntLst(_TriLst(Idx0).Id3)
                            Dim NrmX As Double = (Pnt2.Y - Pnt1.Y) * (Pnt3.Z - Pnt1.Z) - (Pnt3.Y - Pnt1.Y) * (Pnt2.Z - Pnt1.Z)
                            Dim NrmY As Double = (Pnt2.Z - Pnt1.Z) * (Pnt3.X - Pnt1.X) - (Pnt3.Z - Pnt1.Z) * (Pnt2.X - Pnt1.X)
                            Dim NrmZ As Double = (Pnt2.X - Pnt1.X) * (Pnt3.Y - Pnt1.Y) - (Pnt3.X - Pnt1.X) * (Pnt2.Y - Pnt1.Y)
                            Dim TriNrm As New Point3d(NrmX, NrmY, NrmZ)
                            ' Each record holds the normal, then the three corners as Singles,
                            ' then a zero Short: 12 + 36 + 2 = 50 bytes, the record size the
                            ' binary import expects.
                            FilePut(FilNum, CSng(TriNrm.X))
                            FilePut(FilNum, CSng(TriNrm.Y))
                            FilePut(FilNum, CSng(TriNrm.Z))
                            Dim CurPnt As Point3d = New Point3d(0, 0, 0)
                            ' Corners are written in Id1, Id2, Id3 order, the same order used for
                            ' the normal.
                            For Idx1 As Byte = 0 To 2
                                Select Case Idx1
                                    Case 0 : CurPnt = _PntLst(_TriLst(Idx0).Id1)
                                    Case 1 : CurPnt = _PntLst(_TriLst(Idx0).Id2)
                                    Case 2 : CurPnt = _PntLst(_TriLst(Idx0).Id3)
                                End Select
                                FilePut(FilNum, CSng(CurPnt.X))
                                FilePut(FilNum, CSng(CurPnt.Y))
                                FilePut(FilNum, CSng(CurPnt.Z))
                            Next
                            FilePut(FilNum, CShort(0))
                        Next
                        FileClose(FilNum)
                        ExpOk = True
                End Select

        End Select

        If ExpOk Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Writing MESH File ... " & Now.Subtract(T1).TotalSeconds.ToString("0.000 Seconds"), True)
            GenSystem.DoEvents()
        Else
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Writing MESH File ... Error Occurred!", True)
            GenSystem.DoEvents()
        End If

        Return ExpOk
    End Function
    ' ################################################################ PRIVATE METHODS
    Private Function NameToString(ColNam As String) As String
        ' Unlisted names keep this fallback, which equals the EMPTY entry; the match is on the
        ' upper-cased name, so red and RED both give 255,255,0,0.
        Dim ColStr As String = "255,128,128,128"
        Dim BasNam As String = ColNam.ToUpper
        Select Case BasNam
            Case "BLACK" : ColStr = "255,0,0,0"
            Case "BLUE" : ColStr = "255,0,0,255"
            Case "DKGREY" : ColStr = "255,64,64,64"
            ' GLASS is the one entry whose leading value is not 255.
            Case "GLASS" : ColStr = "128,201,219,220"
            Case "GOLD" : ColStr = "255,255,215,0"
            Case "GREEN" : ColStr = "255,0,128,0"
            Case "ORANGE" : ColStr = "255,255,165,0"
            Case "PURPLE" : ColStr = "255,128,0,128"
            Case "RED" : ColStr = "255,255,0,0"
            Case "WHITE" : ColStr = "255,255,255,255"
            Case "YELLOW" : ColStr = "255,128,128,0"
        End Select
        Return ColStr
    End Function

    ''' <summary>
    ''' Drops every triangle with any index outside 0 to point count − 1, e.g. with 4 points the
    ''' triangle (1,2,4) is removed; the point list itself is untouched, so points no triangle uses
    ''' remain.
    ''' </summary>
    Private Sub RemoveOutOfRangeTriangles()
        Dim PntCnt As Integer = _PntLst.Count
        _TriLst.RemoveAll(Function(CurTri) CurTri.Id1 < 0 OrElse CurTri.Id1 >= PntCnt OrElse
                                           CurTri.Id2 < 0 OrElse CurTri.Id2 >= PntCnt OrElse
                                           CurTri.Id3 < 0 OrElse CurTri.Id3 >= PntCnt)
    End Sub

    ''' <summary>
    ''' Widens the running bounding box to take in one point; each parser calls it once for every
    ''' point it appends, so STL corners merged by IndexOf are counted only once.
    ''' </summary>
    Private Sub UpdateExtents(AddPnt As Point3d)
        _MinNor = Math.Min(_MinNor, AddPnt.Y)
        _MaxNor = Math.Max(_MaxNor, AddPnt.Y)
        _MinEas = Math.Min(_MinEas, AddPnt.X)
        _MaxEas = Math.Max(_MaxEas, AddPnt.X)
        _MinElv = Math.Min(_MinElv, AddPnt.Z)
        _MaxElv = Math.Max(_MaxElv, AddPnt.Z)
    End Sub

End Class
