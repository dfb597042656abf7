' Keeps 3D points with a coarse XY grid index, so that queries can skip far points by comparing
' grid row and column before they measure distance. Points go in as plain coordinates. Audit then
' computes the extents, splits height and width into Divisions bands and stamps each point with
' its row and column. PointAt and PointNear rely on those extents and cell sizes, filter by
' PointType and measure distance in XY only. BinaryWrite and BinaryRead save and restore the
' indexed state, so a list that was read needs no Audit.
Imports System.IO

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports DotNetSupp

''' <summary>
''' Orders points by X, then by Y when X matches exactly, and ignores Z, so points that differ only
''' in Z compare equal. For example, (1,5) against (1,7) gives -1, and (2,0) against (1,9) gives 1.
''' </summary>
Public Class Compare3dByXY : Implements IComparer(Of Point3d)
   Public Function Compare(ByVal PntOne As Point3d, _
                           ByVal PntTwo As Point3d) As Integer Implements IComparer(Of Point3d).Compare
      If PntOne.X.Equals(PntTwo.X) Then
         If PntOne.Y.Equals(PntTwo.Y) Then Return 0
      End If
      If PntOne.X.Equals(PntTwo.X) Then
         If PntOne.Y < PntTwo.Y Then
            Return -1
         End If
      End If
      If PntOne.X < PntTwo.X Then
         Return -1
      End If
      ' Reached when X is greater, or when X is equal and Y is greater.
      Return 1
   End Function
End Class

Public Class IndexedPointList : Implements IDisposable


   ''' <summary>
   ''' R and C are the grid row and column set by Audit, and T is a point type. T stays 0 unless
   ''' SetTypeData assigns it, which matches the default PointType.
   ''' </summary>
   Private Structure Point3DX
      Dim X As Double
      Dim Y As Double
      Dim Z As Double
      Dim R As Integer
      Dim C As Integer
      Dim T As Integer
   End Structure

   Private _CurTyp As Integer = 0
   Private _DatExt As New Extents3d
   Private _DatLst As New List(Of Point3DX)
   ''' <summary>
   ''' True when points were added after the last Audit or BinaryRead, so the row and column values
   ''' are stale.
   ''' </summary>
   Private _DatMod As Boolean = False
   ''' <summary>
   ''' Number of bands along each axis, so the cell size is extent height or width divided by this.
   ''' </summary>
   Private _NumDiv As Integer = 500
   Private _RowHgt As Double = 0.0
   Private _ColWid As Double = 0.0
   Private _Disposed As Boolean = False

   ''' <summary>
   ''' Marked as not indexed even while empty, so Indexed is False until Audit runs.
   ''' </summary>
   Public Sub New()
      _DatLst = New List(Of Point3DX)
      _DatMod = True
   End Sub

   Public Sub New(ByVal PntLst As List(Of Point3d))
      _DatLst = New List(Of Point3DX)
      AddList(PntLst)
      _DatMod = True
   End Sub

   Public Sub Add(ByVal AddPnt As Point3d)
      Dim NewPnt As New Point3DX
      NewPnt.X = AddPnt.X
      NewPnt.Y = AddPnt.Y
      NewPnt.Z = AddPnt.Z
      _DatLst.Add(NewPnt)
      _DatMod = True
   End Sub
   Public Sub AddList(ByVal AddLst As List(Of Point3d))
      ' Because the structure is a value type, each Add stores a copy, so reusing NewPnt is sound;
      ' R, C and T stay 0.
      Dim NewPnt As New Point3DX
      For Each ChkPnt As Point3d In AddLst
         NewPnt.X = ChkPnt.X
         NewPnt.Y = ChkPnt.Y
         NewPnt.Z = ChkPnt.Z
         _DatLst.Add(NewPnt)
      Next
      _DatMod = True
   End Sub
   Public Sub Audit()
      _DatExt = New Extents3d

      Dim DatPnt As New Point3DX
      For Each Pnt As Point3DX In _DatLst
         _DatExt.AddPoint(New Point3d(Pnt.X, Pnt.Y, Pnt.Z))
      Next
      _RowHgt = Height(_DatExt) / _NumDiv
      _ColWid = Width(_DatExt) / _NumDiv

      ' The loop goes by index because items read from the list are copies, so each one is changed
      ' and then written back.
      Dim Pos As Integer = Count - 1
      For I As Integer = 0 To Pos
         DatPnt = _DatLst.Item(I)
         ' With a minimum Y of 0 and a row height of 2, Y=7.3 gives 3.65, which CInt rounds to 4.
         ' The maximum point rounds to Divisions, so rows run from 0 to Divisions.
         DatPnt.R = CInt((DatPnt.Y - (_DatExt.MinPoint.Y)) / _RowHgt)
         DatPnt.C = CInt((DatPnt.X - (_DatExt.MinPoint.X)) / _ColWid)
         _DatLst.Item(I) = DatPnt
      Next
      _DatMod = False
   End Sub

   Public Sub BinaryRead(ByVal FilNam As String)

      _DatLst.Clear()
      Dim DatPnt As New Point3DX

      ' The layout is an Int32 count, then row height, column width and six extents doubles, then
      ' three doubles and three Int16 values for each point; BinaryWrite produces the same order.
      Using Read As BinaryReader = New BinaryReader(File.Open(FilNam, FileMode.Open, FileAccess.Read))
         Dim Num As Integer = Read.ReadInt32
         _RowHgt = Read.ReadDouble
         _ColWid = Read.ReadDouble
         Dim MinX As Double = Read.ReadDouble
         Dim MinY As Double = Read.ReadDouble
         Dim MinZ As Double = Read.ReadDouble
         Dim MaxX As Double = Read.ReadDouble
         Dim MaxY As Double = Read.ReadDouble
         Dim MaxZ As Double = Read.ReadDouble
         Dim MinPnt As New Point3d(MinX, MinY, MinZ)
         Dim MaxPnt As New Point3d(MaxX, MaxY, MaxZ)
         _DatExt = New Extents3d(MinPnt, MaxPnt)
         For I As Integer = 1 To Num
            DatPnt.X = Read.ReadDouble
            DatPnt.Y = Read.ReadDouble
            DatPnt.Z = Read.ReadDouble
            DatPnt.R = Read.ReadInt16
            DatPnt.C = Read.ReadInt16
            DatPnt.T = Read.ReadInt16
            _DatLst.Add(DatPnt)
         Next
      End Using
      _DatMod = False

   End Sub

   ''' <summary>
   ''' Row, column and type are stored as Int16, and CShort throws OverflowException beyond that
   ''' range, so Divisions and types must stay within it.
   ''' </summary>
   Public Sub BinaryWrite(ByVal FilNam As String)
      Using Writ As BinaryWriter = New BinaryWriter(File.Open(FilNam, FileMode.Create))
         GenBinary.WriteInt32(Writ, _DatLst.Count, 1)
         GenBinary.WriteDouble(Writ, _RowHgt, 1)
         GenBinary.WriteDouble(Writ, _ColWid, 1)
         GenBinary.WriteDouble(Writ, _DatExt.MinPoint.X, 1)
         GenBinary.WriteDouble(Writ, _DatExt.MinPoint.Y, 1)
         GenBinary.WriteDouble(Writ, _DatExt.MinPoint.Z, 1)
         GenBinary.WriteDouble(Writ, _DatExt.MaxPoint.X, 1)
         GenBinary.WriteDouble(Writ, _DatExt.MaxPoint.Y, 1)
         GenBinary.WriteDouble(Writ, _DatExt.MaxPoint.Z, 1)
         For Each DatPnt As Point3DX In _DatLst
            GenBinary.WriteDouble(Writ, DatPnt.X, 1)
            GenBinary.WriteDouble(Writ, DatPnt.Y, 1)
            GenBinary.WriteDouble(Writ, DatPnt.Z, 1)
            GenBinary.WriteInt16(Writ, CShort(DatPnt.R), 1)
            GenBinary.WriteInt16(Writ, CShort(DatPnt.C), 1)
            GenBinary.WriteInt16(Writ, CShort(DatPnt.T), 1)
         Next
         Writ.Close()
      End Using
   End Sub

   Public ReadOnly Property Count() As Integer
      Get
         Count = _DatLst.Count
      End Get
   End Property

   Public Property Divisions() As Integer
      Get
         Divisions = _NumDiv
      End Get
      Set(ByVal value As Integer)
         ' A new value takes effect only at the next Audit, and Indexed is left unchanged.
         _NumDiv = value
      End Set
   End Property

   Public ReadOnly Property Extents() As Extents3d
      Get
         Extents = _DatExt
      End Get
   End Property

   Public ReadOnly Property Indexed() As Boolean
      Get
         Indexed = Not _DatMod
      End Get
   End Property

   ''' <summary>
   ''' Gathers points of the current type within SrcRad in XY, triangulates them and takes Z from a
   ''' triangle enclosing PntLoc. It returns (0,0,0) when fewer than three points are found or no
   ''' triangle encloses PntLoc. If several triangles qualify, the last one wins.
   ''' </summary>
   Public Function PointAt(ByVal PntLoc As Point3d, _
                           Optional ByVal SrcRad As Double = 100.0) As Point3d

      PointAt = New Point3d
      Dim SrcLst As New List(Of Point3d)

      ' A radius of 100 with a row height of 2 gives 50 rows, so rows within 51 are checked. The
      ' floor of 2 keeps neighbouring cells in play when the radius is smaller than a cell.
      Dim SrcRow As Integer = CInt(SrcRad / _RowHgt)
      If SrcRow < 2 Then SrcRow = 2
      Dim SrcCol As Integer = CInt(SrcRad / _ColWid)
      If SrcCol < 2 Then SrcCol = 2
      Dim CurRow As Integer = CInt((PntLoc.Y - _DatExt.MinPoint.Y) / _RowHgt)
      Dim CurCol As Integer = CInt((PntLoc.X - _DatExt.MinPoint.X) / _ColWid)

      For I As Integer = 0 To _DatLst.Count - 1
         If _DatLst.Item(I).T = _CurTyp Then
            If Math.Abs(_DatLst.Item(I).R - CurRow) <= SrcRow + 1 Then
               If Math.Abs(_DatLst.Item(I).C - CurCol) <= SrcCol + 1 Then
                  Dim DelX As Double = _DatLst.Item(I).X - PntLoc.X
                  Dim DelY As Double = _DatLst.Item(I).Y - PntLoc.Y
                  Dim Dist As Double = Math.Sqrt(DelY * DelY + DelX * DelX)
                  If Dist <= SrcRad Then
                     SrcLst.Add(New Point3d(_DatLst.Item(I).X, _DatLst.Item(I).Y, _DatLst.Item(I).Z))
                  End If
               End If
            End If
         End If
      Next

      If SrcLst.Count < 3 Then Exit Function
      Dim TriLst As List(Of Triangle) = Triangulation.Triangulate(SrcLst, False)
      For Each TriBrd As Triangle In TriLst
         If TriBrd.Encloses(PntLoc, True) Then
            Dim Z As Double = TriBrd.ElevationAt(PntLoc)
            PointAt = New Point3d(PntLoc.X, PntLoc.Y, Z)
         End If
      Next

   End Function

   ''' <summary>
   ''' Searches only the 3x3 block of cells around SrcLoc, so a nearest point further away is
   ''' missed. On a tie, the lower index is kept, and (0,0,0) is returned when nothing is found.
   ''' </summary>
   Public Function PointNear(ByVal SrcLoc As Point3d) As Point3d
      Dim Dist As Double = 0.0
      Dim DistNdx As Integer = -1
      Dim DistMin As Double = Double.MaxValue

      Dim CurRow As Integer = CInt((SrcLoc.Y - _DatExt.MinPoint.Y) / _RowHgt)
      Dim CurCol As Integer = CInt((SrcLoc.X - _DatExt.MinPoint.X) / _ColWid)

      For I As Integer = 0 To _DatLst.Count - 1
         If _DatLst.Item(I).T = _CurTyp Then
            If Math.Abs(_DatLst.Item(I).R - CurRow) < 2 Then
               If Math.Abs(_DatLst.Item(I).C - CurCol) < 2 Then
                  Dim DelX As Double = _DatLst.Item(I).X - SrcLoc.X
                  Dim DelY As Double = _DatLst.Item(I).Y - SrcLoc.Y
                  Dist = Math.Sqrt(DelY * DelY + DelX * DelX)
                  If Dist < DistMin Then
                     DistMin = Dist
                     DistNdx = I
                  End If
               End If
            End If
         End If
      Next

      If DistNdx = -1 Then
         PointNear = New Point3d
      Else
         PointNear = New Point3d(_DatLst.Item(DistNdx).X, _DatLst.Item(DistNdx).Y, _DatLst.Item(DistNdx).Z)
      End If

   End Function

   Public Property PointType() As Integer
      Get
         PointType = _CurTyp
      End Get
      Set(ByVal value As Integer)
         _CurTyp = value
      End Set
   End Property

   ''' <summary>
   ''' Assigns types by position. A TypLst longer than the point list throws
   ''' ArgumentOutOfRangeException, and a shorter one leaves the remaining types unchanged.
   ''' </summary>
   Public Sub SetTypeData(ByVal TypLst As List(Of Integer))
      Dim DatPnt As New Point3DX
      For I As Integer = 0 To TypLst.Count - 1
         DatPnt = _DatLst.Item(I)
         DatPnt.T = TypLst.Item(I)
         _DatLst.Item(I) = DatPnt
      Next
   End Sub

   Protected Overridable Overloads Sub Dispose(ByVal Disposing As Boolean)
      If _Disposed = False Then
         If Disposing = True Then
            ' After disposal _DatLst is Nothing, so any later member call that touches it throws
            ' NullReferenceException.
            _DatLst.Clear()
            _DatLst = Nothing
         End If
      End If
      _Disposed = True
   End Sub

   Public Overloads Sub Dispose() Implements IDisposable.Dispose
      Dispose(True)
      GC.SuppressFinalize(Me)
   End Sub

End Class
