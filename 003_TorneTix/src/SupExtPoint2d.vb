' Extension helpers for AutoCAD Point2d values and lists, covering a validity test, rounding,
' lifting to Point3d, text output, duplicate removal and conversion to Point3d lists or a
' Point2dCollection. PurgeDups sorts a copy of the list with Point2dByXY so that equal points sit
' next to each other, then keeps one point from each run. Point2dByYX and SortPoints2d give other
' orderings for callers. CheckAdd and PurgeDups take their list ByRef, so PurgeDups can replace
' the caller's list variable with a new list.
Imports Autodesk.AutoCAD.Geometry

Public Module SupExtPoint2d

#Region " Queries "

  <Runtime.CompilerServices.Extension()> _
  Public Function IsValid(ByVal WrkPnt As Point2d) As Boolean

    IsValid = False

    If Math.Abs(WrkPnt.X) < 1.0E+20 Then
      If Math.Abs(WrkPnt.Y) < 1.0E+20 Then
        ' Both coordinates must be below 1E+20 in magnitude, which NaN also fails, and their sum
        ' must not be zero, so (0,0) is rejected but so is (3,-3).
        IsValid = (WrkPnt.X + WrkPnt.Y <> 0.0)
      End If
    End If

  End Function

#End Region


#Region " Duplication and Conversion "

  <Runtime.CompilerServices.Extension()> _
  Public Function Rounded(ByVal OrgPnt As Point2d, Optional ByVal NumDec As Integer = 2) As Point2d

    ' Math.Round with no mode rounds halves to even, so 2.125 becomes 2.12, not 2.13.
    Dim RndX As Double = Math.Round(OrgPnt.X, NumDec)
    Dim RndY As Double = Math.Round(OrgPnt.Y, NumDec)

    Rounded = New Point2d(RndX, RndY)

  End Function

  <Runtime.CompilerServices.Extension()> _
  Public Function To3D(ByVal CnvPnt As Point2d) As Point3d

    To3D = New Point3d(CnvPnt.X, CnvPnt.Y, 0.0)

  End Function

  <Runtime.CompilerServices.Extension()> _
  Public Function To3D(ByVal CnvPnt As Point2d, ByVal UseElv As Double) As Point3d

    To3D = New Point3d(CnvPnt.X, CnvPnt.Y, UseElv)

  End Function

  <Runtime.CompilerServices.Extension()> _
  Public Function ToStringXY(ByVal CnvPnt As Point2d, Optional ByVal FmtStr As String = "") As String

    Return CnvPnt.X.ToString(FmtStr) & "," & CnvPnt.Y.ToString(FmtStr)

  End Function

#End Region


#Region " Special Queries "

  ''' <summary>
  ''' Verifies whether the specified <paramref name="ChkPnt">
  ''' 2D point</paramref> is already part of the specified
  ''' <paramref name="WrkLst">working list of 2D points</paramref>
  ''' </summary>
  ''' <param name="WrkLst">
  ''' List of <see cref="Point2d">2D points</see></param>
  ''' <param name="ChkPnt">The <see cref="Point2d">2D point</see>
  ''' to be verified</param>
  <Runtime.CompilerServices.Extension()> _
  Public Sub CheckAdd(ByRef WrkLst As Generic.List(Of Point2d), ByVal ChkPnt As Point2d)
    ' IndexOf scans the whole list with Point2d's own equality, so each call costs time in
    ' proportion to the list length.
    If WrkLst.IndexOf(ChkPnt) = -1 Then WrkLst.Add(ChkPnt)
  End Sub

  <System.Runtime.CompilerServices.Extension()> _
  Public Sub PurgeDups(ByRef ChkPts As List(Of Point2d), Optional ByVal KepOrd As Boolean = False)

    Dim SrtLst As List(Of Point2d), UseLst As List(Of Point2d)

    If ChkPts.Count > 1 Then
      SrtLst = New List(Of Point2d)(ChkPts)
      SrtLst.Sort(AddressOf Point2dByXY)
      ' The first sorted point seeds the result; the loop meets it again but skips it because it
      ' equals PrvPnt. Example: (2,1),(1,5),(2,1) sorts to (1,5),(2,1),(2,1) and keeps two points.
      UseLst = New List(Of Point2d)({SrtLst(0)})
      Dim PrvPnt As Point2d = UseLst(0)
      For Each ChkPnt As Point2d In SrtLst
        If Not ChkPnt.Equals(PrvPnt) Then
          UseLst.Add(ChkPnt)
          PrvPnt = ChkPnt
        End If
      Next ChkPnt
      ' The caller's list is replaced only when a duplicate was dropped; otherwise it keeps its
      ' original order. Without KepOrd the result comes back sorted by X, then Y.
      If UseLst.Count < SrtLst.Count Then
        If KepOrd Then
          ' Rebuilds from the original order, keeping the first occurrence of each point.
          Dim ordLst As New List(Of Point2d)(UseLst.Count)
          For Each ChkPnt As Point2d In ChkPts
            If Not ordLst.Contains(ChkPnt) Then ordLst.Add(ChkPnt)
          Next
          ChkPts = ordLst
        Else
          ChkPts = UseLst
        End If
      End If
    End If

  End Sub

  <Runtime.CompilerServices.Extension()> _
  Public Function To3D(ByVal ChkLst As List(Of Point2d)) As List(Of Point3d)

    To3D = New List(Of Point3d)
    For Each CnvPnt As Point2d In ChkLst
      To3D.Add(New Point3d(CnvPnt.X, CnvPnt.Y, 0.0))
    Next CnvPnt

  End Function

  <Runtime.CompilerServices.Extension()> _
  Public Function ToCollection(ByVal ChkLst As List(Of Point2d)) As Point2dCollection
    ' An empty list gives a collection built with no arguments instead of one built from an empty
    ' array.
    If ChkLst.Count > 0 Then
      Return New Point2dCollection(ChkLst.ToArray)
    Else
      Return New Point2dCollection
    End If
  End Function


  Public Structure Point2dPair
    Dim Item1 As Point2d, Item2 As Point2d
  End Structure

  ''' <summary>
  ''' Orders by X ascending, then Y ascending, and returns 0 only when both coordinates are equal,
  ''' so (1,9) comes before (2,0).
  ''' </summary>
  Public Function Point2dByXY(ByVal PntOne As Point2d, ByVal PntTwo As Point2d) As Integer

    If PntOne.X = PntTwo.X AndAlso PntOne.Y = PntTwo.Y Then
      Return 0
    ElseIf PntOne.X < PntTwo.X Then
      Return -1
    ElseIf PntOne.X = PntTwo.X AndAlso PntOne.Y < PntTwo.Y Then
      Return -1
    Else : Return 1
    End If

  End Function

  ''' <summary>
  ''' Orders by Y ascending, then X ascending, so (9,1) comes before (0,2).
  ''' </summary>
  Public Function Point2dByYX(ByVal PntOne As Point2d, ByVal PntTwo As Point2d) As Integer

    If PntOne.Y = PntTwo.Y AndAlso PntOne.X = PntTwo.X Then
      Return 0
    ElseIf PntOne.Y < PntTwo.Y Then
      Return -1
    ElseIf PntOne.Y = PntTwo.Y AndAlso PntOne.X < PntTwo.X Then
      Return -1
    Else : Return 1
    End If

  End Function

#End Region

End Module


''' <summary>
''' Sorts by Y descending, then X ascending: (5,3) comes before (1,2), and (1,2) comes before (4,2).
''' </summary>
Friend Class SortPoints2d
  Implements System.Collections.Generic.IComparer(Of Point2d)

  Public Function Compare(ByVal PntOne As Point2d, ByVal PntTwo As Point2d) As Integer _
   Implements IComparer(Of Point2d).Compare

    If PntOne.Y = PntTwo.Y AndAlso PntOne.X = PntTwo.X Then
      Return 0
    ElseIf PntOne.Y > PntTwo.Y Then
      Return -1
    ElseIf PntOne.Y = PntTwo.Y AndAlso PntOne.X < PntTwo.X Then
      Return -1
    Else : Return 1
    End If

  End Function

End Class
