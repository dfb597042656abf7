' Holds 3D points with a coarse row/column grid over their XY extents, so that lookups near a
' location only measure points whose grid cell lies close to that location's cell. Points enter
' through the constructors, Add or AddList, which mark the list as modified. Audit then rebuilds
' the extents, the cell size and every point's cell, and clears that flag. BinaryRead instead
' restores the points, cells and extents from a file. PointAt and PointNear depend on those cells,
' and both filter by PointType, whose per-point values come from SetTypeData.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' Orders points by X, then by Y, using exact equality; Z is ignored, so points differing only in Z
''' compare as equal.
''' </summary>
Public Class Compare3dByXY
    Implements IComparer(Of Point3d)

    Public Function Compare(PntOne As Point3d, PntTwo As Point3d) As Integer Implements IComparer(Of Point3d).Compare

        If PntOne.X.Equals(PntTwo.X) AndAlso
                PntOne.Y.Equals(PntTwo.Y) Then
            Return 0

        ElseIf PntOne.X.Equals(PntTwo.X) AndAlso
            PntOne.Y < PntTwo.Y Then
            Return -1

        ElseIf PntOne.X < PntTwo.X Then
            Return -1

        Else
            Return +1
        End If

    End Function
End Class

Public Class IndexedPointList
    Implements IDisposable

    ReadOnly Property Count As Integer
        Get
            Return _DatLst.Count
        End Get
    End Property
    ''' <summary>
    ''' Changing the number of divisions has no effect on cell size or stored cells until the next
    ''' Audit.
    ''' </summary>
    Public Property Divisions As Integer
        Get
            Return _NumDiv
        End Get
        Set(value As Integer)
            _NumDiv = value
        End Set
    End Property
    ReadOnly Property Extents As Extents3d
        Get
            Return _DatExt
        End Get
    End Property
    ''' <summary>
    ''' True only after Audit or BinaryRead; any constructor, Add or AddList makes it false again.
    ''' </summary>
    ReadOnly Property Indexed As Boolean
        Get
            Return Not _DatMod
        End Get
    End Property
    Public Property PointType As Integer
        Get
            Return _CurTyp
        End Get
        Set(value As Integer)
            _CurTyp = value
        End Set
    End Property

    Private _CurTyp As Integer = 0
    Private _DatExt As New Extents3d
    Private _DatLst As New List(Of Point3DX)
    ''' <summary>
    ''' True means the extents and the R/C cells no longer match the point list.
    ''' </summary>
    Private _DatMod As Boolean = False
    Private _NumDiv As Integer = 500
    Private _RowHgt As Double = 0.0
    Private _ColWid As Double = 0.0
    Private _Disposed As Boolean = False

    ''' <summary>
    ''' R and C are the point's grid row and column, and T is a type code compared against PointType
    ''' by the lookups.
    ''' </summary>
    Private Structure Point3DX
        Dim X As Double
        Dim Y As Double
        Dim Z As Double
        Dim R As Integer
        Dim C As Integer
        Dim T As Integer
    End Structure
    Protected Overridable Sub Dispose(ByVal Disposing As Boolean)
        If _Disposed = False Then
            If Disposing Then
                _DatLst.Clear()
                _DatLst = Nothing
            End If
        End If
        _Disposed = True
    End Sub

    Public Sub New()
        _DatLst = New List(Of Point3DX)
        _DatMod = True
    End Sub
    ''' <summary>
    ''' AddList already sets the modified flag; the extra assignment keeps the constructor
    ''' consistent with the parameterless one.
    ''' </summary>
    Public Sub New(PntLst As List(Of Point3d))
        _DatLst = New List(Of Point3DX)
        AddList(PntLst)
        _DatMod = True
    End Sub
    ''' <summary>
    ''' R, C and T stay 0 until Audit or SetTypeData fills them in.
    ''' </summary>
    Public Sub Add(AddPnt As Point3d)
        Dim AddPnt3DX As Point3DX

        AddPnt3DX.X = AddPnt.X
        AddPnt3DX.Y = AddPnt.Y
        AddPnt3DX.Z = AddPnt.Z

        _DatLst.Add(AddPnt3DX)
        _DatMod = True
    End Sub
    Public Sub AddList(AddLst As List(Of Point3d))
        ' One record is reused for every point; because it is a structure, List.Add stores a copy,
        ' so earlier entries are not overwritten.
        Dim AddRec As Point3DX = Nothing

        For Each CurPnt As Point3d In AddLst
            AddRec.X = CurPnt.X
            AddRec.Y = CurPnt.Y
            AddRec.Z = CurPnt.Z
            _DatLst.Add(AddRec)
        Next

        _DatMod = True
    End Sub
    Public Sub Audit()
        _DatExt = New Extents3d
        ' The extents start from the first point and then grow with AddPoint, so the box spans
        ' only the stored points.
        If _DatLst.Count > 0 Then _DatExt = New Extents3d(New Point3d(_DatLst(0).X, _DatLst(0).Y, _DatLst(0).Z), New Point3d(_DatLst(0).X, _DatLst(0).Y, _DatLst(0).Z))

        Dim CurPnt As Point3DX = Nothing

        For Each CurPnt In _DatLst
            _DatExt.AddPoint(New Point3d(CurPnt.X, CurPnt.Y, CurPnt.Z))
        Next

        ' Cell size is the extents' height and width as returned by SupExtExtents3d, each divided
        ' by Divisions; for example, a span of 1000 with 500 divisions gives 2-unit cells.
        _RowHgt = SupExtExtents3d.Height(_DatExt) / _NumDiv
        _ColWid = SupExtExtents3d.Width(_DatExt) / _NumDiv

        ' An empty list gives EndIdx -1, so the loop does not run.
        Dim EndIdx As Integer = Count - 1

        For CurIdx As Integer = 0 To EndIdx
            CurPnt = _DatLst(CurIdx)
            ' The Double-to-Integer conversion rounds to the nearest integer, with ties going to
            ' the even one, rather than truncating. A Y offset of 5 with a row height of 2 gives
            ' 2.5, so the point lands in row 2.
            CurPnt.R = (CurPnt.Y - _DatExt.MinPoint.Y) / _RowHgt
            CurPnt.C = (CurPnt.X - _DatExt.MinPoint.X) / _ColWid
            ' The element is a structure copy, so the changed copy must be written back or the
            ' cell would be lost.
            _DatLst(CurIdx) = CurPnt
        Next

        _DatMod = False

    End Sub
    Public Sub BinaryRead(FilNam As String)
        _DatLst.Clear()

        Dim CurPnt As Point3DX = Nothing

        Using Reader As New IO.BinaryReader(IO.File.Open(FilNam, IO.FileMode.Open, IO.FileAccess.Read))
            ' The file layout is the point count, then row height and column width, then the
            ' minimum and maximum XYZ, then per point X, Y and Z as doubles followed by R, C and T
            ' as 16-bit integers.
            Dim DatCnt As Int32 = Reader.ReadInt32()
            _RowHgt = Reader.ReadDouble()
            _ColWid = Reader.ReadDouble()
            Dim MinX As Double = Reader.ReadDouble()
            Dim MinY As Double = Reader.ReadDouble()
            Dim MinZ As Double = Reader.ReadDouble()
            Dim MaxX As Double = Reader.ReadDouble()
            Dim MaxY As Double = Reader.ReadDouble()
            Dim MaxZ As Double = Reader.ReadDouble()

            Dim MinPnt As New Point3d(MinX, MinY, MinZ)
            Dim MaxPnt As New Point3d(MaxX, MaxY, MaxZ)
            _DatExt = New Extents3d(MinPnt, MaxPnt)

            For RecIdx As Integer = 1 To DatCnt
                CurPnt.X = Reader.ReadDouble()
                CurPnt.Y = Reader.ReadDouble()
                CurPnt.Z = Reader.ReadDouble()
                CurPnt.R = Reader.ReadInt16()
                CurPnt.C = Reader.ReadInt16()
                CurPnt.T = Reader.ReadInt16()
                _DatLst.Add(CurPnt)
            Next

        End Using

        ' The stored cells and extents are trusted as read, so the list counts as indexed without
        ' running Audit.
        _DatMod = False

    End Sub
    Public Sub BinaryWrite(FilNam As String)
        Using Writer As New IO.BinaryWriter(IO.File.Open(FilNam, IO.FileMode.Create))
            ' This writes the same field order that BinaryRead expects.
            DotNetSupp.GenBinary.WriteInt32(Writer, _DatLst.Count, 1)
            DotNetSupp.GenBinary.WriteDouble(Writer, _RowHgt, 1)
            DotNetSupp.GenBinary.WriteDouble(Writer, _ColWid, 1)
            DotNetSupp.GenBinary.WriteDouble(Writer, _DatExt.MinPoint.X, 1)
            DotNetSupp.GenBinary.WriteDouble(Writer, _DatExt.MinPoint.Y, 1)
            DotNetSupp.GenBinary.WriteDouble(Writer, _DatExt.MinPoint.Z, 1)
            DotNetSupp.GenBinary.WriteDouble(Writer, _DatExt.MaxPoint.X, 1)
            DotNetSupp.GenBinary.WriteDouble(Writer, _DatExt.MaxPoint.Y, 1)
            DotNetSupp.GenBinary.WriteDouble(Writer, _DatExt.MaxPoint.Z, 1)
            For Each CurPnt As Point3DX In _DatLst
                DotNetSupp.GenBinary.WriteDouble(Writer, CurPnt.X, 1)
                DotNetSupp.GenBinary.WriteDouble(Writer, CurPnt.Y, 1)
                DotNetSupp.GenBinary.WriteDouble(Writer, CurPnt.Z, 1)
                ' CShort throws an OverflowException for values outside -32768 to 32767, so cell
                ' numbers and type codes must fit in 16 bits.
                DotNetSupp.GenBinary.WriteInt16(Writer, CShort(CurPnt.R), 1)
                DotNetSupp.GenBinary.WriteInt16(Writer, CShort(CurPnt.C), 1)
                DotNetSupp.GenBinary.WriteInt16(Writer, CShort(CurPnt.T), 1)
            Next
            Writer.Close()
        End Using

    End Sub
    Public Function PointAt(PntLoc As Point3d,
                       Optional SrcRad As Double = 100.0) As Point3d
        Dim RetPnt As Point3d = Nothing
        Dim CurDst As Double = 0.0
        Dim LstIdx As Integer = -1
        Dim SrcLst As New List(Of Point3d)

        ' The search window in cells is the radius divided by the cell size, with a minimum of 2.
        ' A radius of 100 with 2-unit rows gives 50, and the test below then allows 51.
        Dim RowDef As Integer = SrcRad / _RowHgt
        If RowDef < 2 Then RowDef = 2
        Dim ColDef As Integer = SrcRad / _ColWid
        If ColDef < 2 Then ColDef = 2

        Dim PntRow As Integer = (PntLoc.Y - _DatExt.MinPoint.Y) / _RowHgt
        Dim PntCol As Integer = (PntLoc.X - _DatExt.MinPoint.X) / _ColWid

        ' Candidates must match PointType, fall inside the cell window and lie within SrcRad in
        ' plan distance; Z is ignored.
        For LstIdx = 0 To _DatLst.Count - 1
            If _DatLst(LstIdx).T = _CurTyp Then
                If Math.Abs(_DatLst(LstIdx).R - PntRow) <= RowDef + 1 Then
                    If Math.Abs(_DatLst(LstIdx).C - PntCol) <= ColDef + 1 Then
                        Dim DX As Double = _DatLst(LstIdx).X - PntLoc.X
                        Dim DY As Double = _DatLst(LstIdx).Y - PntLoc.Y
                        CurDst = Math.Sqrt(DY * DY + DX * DX)
                        If CurDst <= SrcRad Then
                            SrcLst.Add(New Point3d(_DatLst(LstIdx).X, _DatLst(LstIdx).Y, _DatLst(LstIdx).Z))
                        End If
                    End If
                End If
            End If
        Next

        ' With fewer than three neighbours no triangulation is attempted, and the default Point3d
        ' is returned.
        If SrcLst.Count >= 3 Then
            Dim TriLst As List(Of Triangle) =
            Triangulation.Triangulate(SrcLst, False)

            For Each CurTri As Triangle In TriLst
                ' If more than one triangle encloses the location, the last one in the list sets
                ' the elevation.
                If CurTri.Encloses(PntLoc, True) Then
                    Dim CurElv As Double = CurTri.ElevationAt(PntLoc)
                    RetPnt = New Point3d(PntLoc.X, PntLoc.Y, CurElv)
                End If

            Next

        End If

        Return RetPnt

    End Function

    Public Function PointNear(SrcLoc As Point3d) As Point3d
        Dim RetPnt As Point3d
        Dim CurDst As Double = 0.0
        Dim LstIdx As Integer = -1
        Dim MinDst As Double = Double.MaxValue

        ' Only points in the same cell or an adjacent one are considered, so a nearest point more
        ' than about one cell away is not found.
        Dim PntRow As Integer = (SrcLoc.Y - _DatExt.MinPoint.Y) / _RowHgt
        Dim PntCol As Integer = (SrcLoc.X - _DatExt.MinPoint.X) / _ColWid

        For ScnIdx As Integer = 0 To _DatLst.Count - 1
            If _DatLst(ScnIdx).T = _CurTyp Then
                If Math.Abs(_DatLst(ScnIdx).R - PntRow) < 2 Then
                    If Math.Abs(_DatLst(ScnIdx).C - PntCol) < 2 Then
                        Dim DX As Double = _DatLst(ScnIdx).X - SrcLoc.X
                        Dim DY As Double = _DatLst(ScnIdx).Y - SrcLoc.Y
                        CurDst = Math.Sqrt(DY * DY + DX * DX)
                        If CurDst < MinDst Then
                            MinDst = CurDst
                            LstIdx = ScnIdx
                        End If
                    End If
                End If
            End If
        Next

        ' When no candidate was found, the default Point3d is returned.
        If LstIdx = -1 Then
            RetPnt = Nothing
        Else
            RetPnt = New Point3d(_DatLst(LstIdx).X, _DatLst(LstIdx).Y, _DatLst(LstIdx).Z)
        End If

        Return RetPnt

    End Function
    Public Sub SetTypeData(TypLst As List(Of Integer))
        Dim CurPnt As Point3DX

        ' Entry i of TypLst sets the type of point i. A longer TypLst throws when it runs past the
        ' point list, and a shorter one leaves the remaining types unchanged; the modified flag is
        ' not touched.
        For TypIdx As Integer = 0 To TypLst.Count - 1
            CurPnt = _DatLst(TypIdx)
            CurPnt.T = TypLst(TypIdx)
            _DatLst(TypIdx) = CurPnt
        Next

    End Sub
#Region "IDisposable Support"
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal Disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
