' Holds a triangulated irregular network as a point list plus triangles that refer to those points
' by index, and derives edges, border, contours, spot elevations, volumes and drawing entities
' from the two lists. A surface is filled in one of three ways: SetPoints followed by Build (an
' in-class Delaunay pass or the TriangleNet mesher), ConvertGrid from a regular grid, or
' LoadTin/LoadFile from a drawing Xrecord or a file. ApplyBoundaries and ApplyBreakLines then edit
' the triangles in place. SetEdges derives the edge list from the triangles, and both Apply
' methods call it after editing. GetEdges, GetBorder and SaveFile only build the edge list when it
' is empty. SaveTin and LoadTin share one Xrecord layout, and SaveLink writes the key form that
' the LNK branch of LoadTin reads back.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace SurfaceModel
''' <summary>
''' Every TinTriangle and TinEdge stores integer positions into _PntLst, so any method that removes
''' or reorders points must also remap those ids. ApplyBoundaries does this remapping; adding points
''' at the end, as ApplyBreakLines does, keeps existing ids valid.
''' </summary>
Public Class TinSurface

    Private _CurNam As String = "" ' Name of the Surface being Worked On
    ''' <summary>
    ''' Holds the full dictionary key, such as "TIN[name]EMB", and is set only by LoadTin. _CurNam
    ''' holds just the bracketed part of that key.
    ''' </summary>
    Private _CurKey As String = ""
    Private _DesStr = ""
    Private _PrjCod As String = ""
    Private _DatTim As Date = Now
    Private _StoTim As Date = Now
    ''' <summary>
    ''' Build and SetPoints do not change this box in the same way: SetPoints recomputes it from the
    ''' points, and Build leaves it as it was. ElevationAt uses it as a quick reject before scanning
    ''' triangles, so a stale box can hide triangles.
    ''' </summary>
    Private _ExtBox As New Extents3d ' Boundary of Points in Surface

    ''' <summary>
    ''' A cache derived from _TriLst by SetEdges. Each entry is a point-index pair with the lower id
    ''' first, and its Int flag is True when more than one triangle shares the edge.
    ''' </summary>
    Private _EdgLst As New List(Of TinEdge)
    ''' <summary>
    ''' Set only by ApplyBoundaries, ApplyBreakLines and LoadTin, and reported by StatDict. After
    ''' Build or ConvertGrid it can differ from _TriLst.Count.
    ''' </summary>
    Private _TriCnt As UInteger
    Private _TriLst As New List(Of TinTriangle)

    ''' <summary>
    ''' Updated at the same places as _TriCnt and likewise reported by StatDict, so it is not kept
    ''' in step with _PntLst automatically.
    ''' </summary>
    Private _PntCnt As UInteger
    Private _PntLst As New List(Of Point3d)

    Private _RevNum As Integer = 0

    Private _LnkFil As String = ""

    ''' <summary>
    ''' Governs the echo text and progress meter in Contours only; Build and LoadTin use _PmtStr
    ''' instead.
    ''' </summary>
    Private _UsePrg As Boolean = True
    Private _ValSur As Boolean = False
    ''' <summary>
    ''' Set through ShowPrompt. When False, Build and LoadTin print nothing, which the nested
    ''' surfaces created by ApplyBreakLines rely on to stay quiet.
    ''' </summary>
    Private _PmtStr As Boolean = True

    Private _BndLst As New List(Of Point3d)

    Public ReadOnly Property Area2D As Double
        Get
            ' Takes the signed polygon area of the joined border chain, so the sign depends on the
            ' chain's winding; Math.Abs makes the result independent of direction. Only the first
            ' chain returned by GetBorder is measured.
            Return Math.Abs(SupExtPoint3d.Area(GetBorder()))
        End Get
    End Property

    Public Property BuildDate As Date
        Get
            Return _DatTim
        End Get
        Set(value As Date)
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

    Public ReadOnly Property Extents As Extents3d
        Get
            Return _ExtBox
        End Get
    End Property

    Public ReadOnly Property ID As String
        Get
            Return _CurKey
        End Get
    End Property

    Public Property IsValid As Boolean
        Get
            Return _ValSur
        End Get
        Set(ByVal value As Boolean)
            _ValSur = value
        End Set
    End Property

    Public Property LinkFile As String
        Get
            Return _LnkFil
        End Get
        Set(value As String)
            _LnkFil = value
        End Set
    End Property

    Public Property Name As String
        Get
            Return _CurNam
        End Get
        Set(ByVal value As String)
            _CurNam = value
        End Set
    End Property
    ''' <summary>
    ''' The getter hands out the internal list itself, not a copy, so callers that add or move
    ''' points change this surface directly. The setter swaps in a new list without recomputing
    ''' extents, counts or edges.
    ''' </summary>
    Public Property Points As List(Of Point3d)
        Get
            Return _PntLst
        End Get
        Set(value As List(Of Point3d))
            _PntLst = value
        End Set
    End Property
    Public Property PrjCod As String
        Get
            Return _PrjCod
        End Get
        Set(ByVal value As String)
            _PrjCod = value
        End Set
    End Property

    Public Property ShowProgress As Boolean
        Get
            Return _UsePrg
        End Get
        Set(value As Boolean)
            _UsePrg = value
        End Set
    End Property

#Region "Public Functions"

    ''' <summary>
    ''' Each pair's key selects the mode: key 1 is an exterior boundary and removes triangles whose
    ''' centroid lies outside it, and key 2 is an interior boundary and removes triangles whose
    ''' centroid lies inside it. Boundaries are applied one after another, each against the
    ''' triangles left by the one before. Lists with fewer than three points are skipped.
    ''' </summary>
    Public Sub ApplyBoundaries(BndLst As List(Of KeyValuePair(Of Integer, List(Of Point3d))))

        If BndLst.Count > 0 Then
            For Each BndKvp As KeyValuePair(Of Integer, List(Of Point3d)) In BndLst
                Dim DirFlg As Integer = BndKvp.Key '1 = Exterior, 2 = Interior
                Dim PntLst As List(Of Point3d) = BndKvp.Value
                If PntLst IsNot Nothing Then
                    If PntLst.Count > 2 Then
                        Dim TriFlg As Boolean = False
                        Dim TriPnt As New List(Of Point3d)
                        Dim TriHit As New List(Of TinTriangle)
                        ' The boundary extents are computed once per boundary and passed to
                        ' PntInPoly with every centroid, so the polygon test can use the box
                        ' before doing the full containment check.
                        Dim BndExt As Extents3d = SupExtPoint3d.Extents(PntLst)
                        For Each TriObj As TinTriangle In _TriLst
                            'Test if Centroid of Triangle is within Boundary
                            TriPnt.Clear()
                            TriPnt.Add(_PntLst(TriObj.Id1))
                            TriPnt.Add(_PntLst(TriObj.Id2))
                            TriPnt.Add(_PntLst(TriObj.Id3))
                            ' Only the centroid is tested, so a triangle that straddles the
                            ' boundary is kept or removed as a whole. None are clipped, which
                            ' leaves a jagged edge along the boundary line.
                            TriFlg = SupExtMath.PntInPoly(SupExtPoint3d.Centroid(TriPnt, SupExtPoint3d.CentroidMethod.Standard), BndExt, PntLst, False)
                            If DirFlg = 1 And Not TriFlg Then
                                TriHit.Add(TriObj)
                            ElseIf DirFlg = 2 And TriFlg Then
                                TriHit.Add(TriObj)
                            End If
                        Next TriObj
                        'Remove Triangles
                        For Each TriObj As TinTriangle In TriHit
                            _TriLst.Remove(TriObj)
                        Next TriObj

                        'Check for Cleaning Up Points
                        Dim PntUsd As New List(Of Integer)
                        For Each TriObj As TinTriangle In _TriLst
                            PntUsd.Add(TriObj.Id1)
                            PntUsd.Add(TriObj.Id2)
                            PntUsd.Add(TriObj.Id3)
                        Next

                        DotNetSupp.GenInteger.PurgeDups(PntUsd, False)
                        ' When fewer distinct indices are used than there are points, the points
                        ' are compacted. NewDict maps each old index to its new index. With five
                        ' points where point 2 is unused, the map is 0→0, 1→1, 3→2 and 4→3, and
                        ' the surviving points keep their relative order.
                        If PntUsd.Count < _PntLst.Count Then
                            'Some Points have to be deleted
                            'Build New Point List
                            Dim NewPnts As New List(Of Point3d)
                            Dim NewDict As New Dictionary(Of Integer, Integer)

                            For IntI = 0 To _PntLst.Count - 1
                                ' PntUsd.Contains is a linear search, so this compaction loop
                                ' costs points × used-points comparisons on large surfaces.
                                If PntUsd.Contains(IntI) Then
                                    NewDict.Add(IntI, NewPnts.Count)
                                    NewPnts.Add(_PntLst(IntI))
                                End If
                            Next IntI

                            ' The list is cleared and refilled rather than replaced, so any caller
                            ' holding the list from Points sees the compacted contents.
                            _PntLst.Clear()
                            _PntLst.AddRange(NewPnts.ToArray)

                            'Update IDs in Triangle List
                            For IntI = 0 To _TriLst.Count - 1
                                Dim TriObj As TinTriangle = _TriLst(IntI)
                                TriObj.Id1 = NewDict(TriObj.Id1)
                                TriObj.Id2 = NewDict(TriObj.Id2)
                                TriObj.Id3 = NewDict(TriObj.Id3)
                                _TriLst(IntI) = TriObj
                            Next

                        End If

                        'Set Counts
                        _PntCnt = _PntLst.Count
                        _TriCnt = _TriLst.Count

                        'Set Edges
                        SetEdges()

                    End If


                End If


            Next BndKvp


        End If
    End Sub
    ''' <summary>
    ''' Break lines are read from the entities in OidLst through GetTaggedData, filtered by the
    ''' given tag and the optional layer name. Each break polyline is inserted segment by segment by
    ''' splitting every triangle it crosses. Break segments that already coincide with an existing
    ''' TIN edge are only counted and reported afterwards as ignored.
    ''' </summary>
    Public Sub ApplyBreakLines(OidLst As List(Of ObjectId), Optional LayNam As String = "")
        Dim BrkCol As List(Of KeyValuePair(Of Integer, List(Of Point3d))) = Surfaces.GetTaggedData(OidLst, "DSCT_BREAKTAG", LayNam)

        If BrkCol.Count > 0 Then
            'Break The Leaders
            Dim SkpCnt As Integer = 0

            'Make a list of Segment Lists
            Dim ExgSeg As Segment
            ' Snapshot of the TIN edges as segments, taken once before any break is applied. Edges
            ' created by earlier break segments in this same call are therefore not in it.
            Dim ExgLst As New List(Of Segment)
            Dim Pnt1 As Point3d
            Dim Pnt2 As Point3d

            Dim PntLst As List(Of Point3d) = Me.Points
            For Each EdgObj As TinEdge In GetEdges()
                Pnt1 = PntLst(EdgObj.Id1)
                Pnt2 = PntLst(EdgObj.Id2)
                ExgSeg = New Segment(Pnt1, Pnt2)
                ExgLst.Add(ExgSeg)
            Next EdgObj


            'Loop thru exgLines
            For Each BrkKvp As KeyValuePair(Of Integer, List(Of Point3d)) In BrkCol
                Dim BrkDone As List(Of Point3d) = BrkKvp.Value
                'Loop thru the Break Leader to determine Broken Segments
                For IntI As Integer = 0 To BrkDone.Count - 2 Step 1
                    Dim StaBrk As Point3d = BrkDone(IntI + 0)
                    Dim EndBrk As Point3d = BrkDone(IntI + 1)

                    If SegmentList.Contains(ExgLst, StaBrk, EndBrk) = False Then

                        'Loop Into Triangle List
                        Dim NewTriLst As New List(Of TinTriangle)

                        For TriInd As Integer = 0 To _TriLst.Count - 1

                            Dim SrcPnt As New List(Of Point3d)
                            SrcPnt.Add(_PntLst(_TriLst(TriInd).Id1))
                            SrcPnt.Add(_PntLst(_TriLst(TriInd).Id2))
                            SrcPnt.Add(_PntLst(_TriLst(TriInd).Id3))

                            'THIS THE BREAK LOGIC
                            Dim IntPnt As Point3d
                            ' Visits the three sides of the triangle in turn: 0→1, 1→2 and 2→0.
                            ' InxNxt wraps index 2 back to 0.
                            For SrcIdx As Integer = 0 To 2 Step 1
                                Dim InxNxt As Integer = IIf(SrcIdx < 2, SrcIdx + 1, 0)
                                If SupExtMath.PntIntDirDir(StaBrk, EndBrk, SrcPnt(SrcIdx), SrcPnt(InxNxt), IntPnt) = 1 Then
                                    Dim NewElv As Double
                                    ' Key 1 takes the elevation from the break line at the
                                    ' crossing, so the break line's grade is imposed on the
                                    ' surface. Any other key keeps the surface elevation by
                                    ' interpolating along the triangle side that was cut.
                                    If BrkKvp.Key = 1 Then
                                        NewElv = SupExtPoint3d.PntElevOnLine(StaBrk, EndBrk, IntPnt)
                                    Else
                                        NewElv = SupExtPoint3d.PntElevOnLine(SrcPnt(SrcIdx), SrcPnt(InxNxt), IntPnt)
                                    End If
                                    SupExtPoint3d.SetElevAbsolute(IntPnt, NewElv)

                                    ' The new point is appended to the global list only if no
                                    ' existing point matches it in 2D. Appending at the end keeps
                                    ' every existing triangle id valid, and the later IndexOf
                                    ' lookups find either the new point or the earlier duplicate.
                                    If SupExtPoint3d.IndexOf(_PntLst, SupExtPoint3d.To2D(IntPnt)) = -1 Then
                                        _PntLst.Add(IntPnt)
                                    End If

                                    ' The same 2D check on the triangle's own local list prevents
                                    ' a crossing that lands on a vertex, or that is found on two
                                    ' sides, from being added twice.
                                    If SupExtPoint3d.IndexOf(SrcPnt, SupExtPoint3d.To2D(IntPnt)) = -1 Then
                                        SrcPnt.Add(IntPnt)
                                    End If
                                End If
                            Next SrcIdx

                            ' A triangle that gained at least one crossing point is
                            ' re-triangulated locally. Its three corners plus the crossing points
                            ' are meshed by a throwaway TinSurface. Build(True) skips the zero and
                            ' duplicate purge, and ShowPrompt(False) keeps it silent.
                            If SrcPnt.Count > 3 Then
                                Dim NewTin As New TinSurface
                                NewTin.ShowProgress = False
                                NewTin.ShowPrompt(False)

                                NewTin.SetPoints(SrcPnt)
                                NewTin.Build(True)

                                If NewTin._TriLst.Count > 0 Then
                                    For Each TriItm As TinTriangle In NewTin._TriLst
                                        Dim SrcPt1 As Point3d = NewTin._PntLst(TriItm.Id1)
                                        Dim SrcPt2 As Point3d = NewTin._PntLst(TriItm.Id2)
                                        Dim SrcPt3 As Point3d = NewTin._PntLst(TriItm.Id3)

                                        Dim SrcLst As New List(Of Point3d)
                                        SrcLst.Add(SrcPt1)
                                        SrcLst.Add(SrcPt2)
                                        SrcLst.Add(SrcPt3)

                                        ' Sub-triangles with a 2D area of 0.0001 or less are
                                        ' dropped so that slivers along the break line are not
                                        ' added.
                                        If Math.Abs(SupExtPoint3d.Area(SrcLst)) > 0.0001 Then
                                            Dim NewTri As TinTriangle
                                            NewTri = New TinTriangle
                                            ' Ids are recovered by a 2D lookup of each vertex in
                                            ' the global point list. This works because every
                                            ' local vertex is either an original corner or a
                                            ' crossing point already added to _PntLst above.
                                            NewTri.Id1 = SupExtPoint3d.IndexOf(_PntLst, SupExtPoint3d.To2D(SrcPt1))
                                            NewTri.Id2 = SupExtPoint3d.IndexOf(_PntLst, SupExtPoint3d.To2D(SrcPt2))
                                            NewTri.Id3 = SupExtPoint3d.IndexOf(_PntLst, SupExtPoint3d.To2D(SrcPt3))

                                            NewTriLst.Add(NewTri)
                                        End If
                                    Next
                                End If


                            Else
                                ' Triangles the break segment did not cross are carried over
                                ' unchanged.
                                NewTriLst.Add(_TriLst(TriInd))
                            End If
                        Next TriInd

                        ' The triangle list is replaced after each break segment, not once at the
                        ' end, so the next segment of the same break line is tested against
                        ' triangles that were already split.
                        _TriLst.Clear()
                        _TriLst.AddRange(NewTriLst.ToArray)

                        _PntCnt = _PntLst.Count
                        _TriCnt = _TriLst.Count
                        ' Refreshes the cached edges after each break segment. ExgLst, used for
                        ' the skip test, is not refreshed.
                        SetEdges()

                    Else
                        SkpCnt += 1
                    End If
                Next IntI
            Next
            If SkpCnt > 0 Then SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Total of [" & SkpCnt & "] Break Segments Ignored !!!", True)

        End If
    End Sub
    ''' <summary>
    ''' Loads the surface from a regular grid. Row IntV sits at MinPoint.Y + IntV × CelHgt, and
    ''' column IntC sits at MinPoint.X + IntC × CelWid. Only cells whose elevation differs from the
    ''' grid's null value become points. Each cell then yields two triangles when all four corners
    ''' exist, or one triangle when exactly three do.
    ''' </summary>
    Public Sub ConvertGrid(ByVal GrdObj As GridSurface)

        '   initialize TIN surface

        _PntLst.Clear()
        _TriLst.Clear()
        _ExtBox = GrdObj.Extents

        ' Maps each grid cell to its index in _PntLst, with −1 marking a null cell. This lets the
        ' triangle pass below skip holes without searching the point list.
        Dim PntIds(GrdObj.NumRow - 1, GrdObj.NumCol - 1) As Integer

        '   we are going to load the TIN with only valid points
        '   of the grid so we need to generate a valid points
        '   offset
        For IntV = 0 To GrdObj.NumRow - 1

            Dim DblN As Double = _ExtBox.MinPoint.Y + (IntV * GrdObj.CelHgt)

            '   scan columns

            For IntC = 0 To GrdObj.NumCol - 1

                Dim DblE As Double = _ExtBox.MinPoint.X + (IntC * GrdObj.CelWid)

                If GrdObj.ElevationAt(IntV, IntC) <> GrdObj.NulVal Then
                    _PntLst.Add(New Point3d(DblE, DblN, GrdObj.ElevationAt(IntV, IntC)))
                    PntIds(IntV, IntC) = _PntLst.Count - 1
                Else
                    PntIds(IntV, IntC) = -1
                End If

            Next IntC

        Next IntV

        '   build our triangle list
        SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Building Tin: ", GrdObj.NumRow)
        For IntR As UInteger = 0 To (GrdObj.NumRow - 2)

            For IntC As UInteger = 0 To (GrdObj.NumCol - 2)

                ' Names the cell corners: Lx/Ux are the lower and upper column, and Ly/Uy are the
                ' lower and upper row.
                Dim IdeLxLy As Integer = PntIds(IntR + 0, IntC + 0)
                Dim IdeLxUy As Integer = PntIds(IntR + 1, IntC + 0)
                Dim IdeUxUy As Integer = PntIds(IntR + 1, IntC + 1)
                Dim IdeUxLy As Integer = PntIds(IntR + 0, IntC + 1)

                Dim CrnFlg As Boolean = IIf(IdeLxLy > -1, True, False)
                Dim CrnFlg01 As Boolean = IIf(IdeLxUy > -1, True, False)
                Dim CrnFlg03 As Boolean = IIf(IdeUxUy > -1, True, False)
                Dim CrnFlg02 As Boolean = IIf(IdeUxLy > -1, True, False)

                Dim TriFlg01 As Boolean = False
                Dim TriFlg02 As Boolean = False
                Dim TriFlg03 As Boolean = False
                Dim TriFlg04 As Boolean = False

                ' With all four corners present, the cell is split along the LxLy–UxUy diagonal
                ' into TriFlg01 and TriFlg02. When one corner is missing, exactly one of the four
                ' three-corner tests succeeds. For example, if LxUy is null, only TriFlg02 (LxLy,
                ' UxUy, UxLy) is set. Two or more missing corners produce no triangle.
                If CrnFlg And CrnFlg01 And CrnFlg03 And CrnFlg02 Then
                    'all true
                    TriFlg01 = True
                    TriFlg02 = True
                Else
                    If CrnFlg And CrnFlg01 And CrnFlg03 Then
                        TriFlg01 = True
                    End If

                    If CrnFlg And CrnFlg03 And CrnFlg02 Then
                        TriFlg02 = True
                    End If

                    If CrnFlg And CrnFlg01 And CrnFlg02 Then
                        TriFlg03 = True
                    End If

                    If CrnFlg01 And CrnFlg03 And CrnFlg02 Then
                        TriFlg04 = True
                    End If
                End If

                If TriFlg01 Then
                    Dim TriObj As New TinTriangle
                    TriObj.Id1 = IdeLxLy
                    TriObj.Id2 = IdeLxUy
                    TriObj.Id3 = IdeUxUy
                    _TriLst.Add(TriObj)
                End If

                If TriFlg02 Then
                    Dim TriObj As New TinTriangle
                    TriObj.Id1 = IdeLxLy
                    TriObj.Id2 = IdeUxUy
                    TriObj.Id3 = IdeUxLy
                    _TriLst.Add(TriObj)
                End If

                If TriFlg03 Then
                    Dim TriObj As New TinTriangle
                    TriObj.Id1 = IdeLxLy
                    TriObj.Id2 = IdeLxUy
                    TriObj.Id3 = IdeUxLy
                    _TriLst.Add(TriObj)
                End If


                If TriFlg04 Then
                    Dim TriObj As New TinTriangle
                    TriObj.Id1 = IdeLxUy
                    TriObj.Id2 = IdeUxUy
                    TriObj.Id3 = IdeUxLy
                    _TriLst.Add(TriObj)
                End If

            Next IntC

            ' The meter is initialised with NumRow steps but is bumped once per row for NumRow−1
            ' rows.
            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)

        Next IntR
        SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

        ' The surface takes the grid's project code and date and is marked valid. _PntCnt, _TriCnt
        ' and the edge cache are not updated here.
        _PrjCod = GrdObj.PrjCod
        _DatTim = GrdObj.DatTim
        _ValSur = True
    End Sub
    ''' <summary>
    ''' Triangulates the current points into _TriLst with the method named by MapDefault.SurTinMth.
    ''' Unless PreAud is True, zero points and duplicates are purged first, which changes _PntLst
    ''' and so which indices the triangles refer to. Fewer than three points returns False and
    ''' leaves everything unchanged. With any other method name, no triangulation runs, yet the
    ''' surface is still marked valid and True is returned.
    ''' </summary>
    Public Function Build(PreAud As Boolean) As Boolean
        Dim RetFlg As Boolean = False

        If Not PreAud Then
            '   Fix Dups and Zeros
            SupExtPoint3d.PurgeZero(_PntLst)
            SupExtPoint3d.PurgeDups(_PntLst, False)
        End If
        If _PntLst.Count > 2 Then
            Dim StaTim As Date = Date.Now
            Dim TinMth As Integer = 0

            Select Case MapDefault.SurTinMth
                Case "Delaunay"

                    '   standard method (slower but more aggressive)
                    If _PmtStr Then
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Standard Triangulation ... ", False)
                        DotNetSupp.GenSystem.DoEvents()
                    End If

                    Dim IntT As Integer = 0
                    ' IntP is the number of real data points. Indices 0 to IntP−1 are data points,
                    ' and anything at IntP or above belongs to the enclosing super-triangle added
                    ' below.
                    Dim IntP As Integer = _PntLst.Count
                    Dim TmpPnt As New List(Of Point3d)
                    Dim IntM As UInteger
                    Dim TmpTrg As UInteger

                    '   set up the temporary point list and find minimum
                    '   and maximum data points
                    Dim KeyVa As UInteger
                    Dim ArrI() As UInteger
                    Dim ArrJ() As UInteger
                    Dim ArrK() As UInteger
                    Dim ArrX() As Double
                    Dim ArrY() As Double
                    Dim ArrR() As Double
                    Dim BadT() As Integer
                    Dim EdgT() As Integer
                    Dim SurExt As Extents3d
                    Dim SurCnt As Point3d
                    For Each UsePnt As Point3d In _PntLst
                        ' The triangulation runs in 2D, so elevations are dropped here. The
                        ' resulting ids still index _PntLst because TmpPnt keeps the same order.
                        TmpPnt.Add(New Point3d(UsePnt.X, UsePnt.Y, 0))
                    Next UsePnt

                    'Determine a Temporary Surface extents
                    IntM = TmpPnt.Count
                    ' Fixed-size working arrays: at most IntM × 4 live triangles and IntM × 5
                    ' cavity edges per inserted point. ArrI/ArrJ/ArrK hold vertex ids, and
                    ' ArrX/ArrY/ArrR hold each triangle's circumcircle centre and the value
                    ' compared against squared distance.
                    ReDim ArrI(IntM * 4)
                    ReDim ArrJ(IntM * 4)
                    ReDim ArrK(IntM * 4)
                    ReDim ArrX(IntM * 4)
                    ReDim ArrY(IntM * 4)
                    ReDim ArrR(IntM * 4)
                    ReDim BadT(IntM * 5)
                    ReDim EdgT(IntM * 5)

                    'Get the Width
                    SurExt = SupExtPoint3d.Extents(TmpPnt)
                    SurCnt = SupExtExtents3d.Center(SurExt)

                    '   set boundary buffer
                    TmpPnt.Add(
                    New Point3d(SurCnt.X - (90 * (SupExtExtents3d.Width(SurExt) + SupExtExtents3d.Height(SurExt))) - 100,
                                SurCnt.Y - (50 * (SupExtExtents3d.Width(SurExt) + SupExtExtents3d.Height(SurExt))) - 100, 0))

                    ' The three super-triangle vertices get indices IntM, IntM+1 and IntM+2, which
                    ' equal IntP, IntP+1 and IntP+2. This is what the cleanup pass later tests
                    ' with ">= IntP".
                    ArrI(0) = TmpPnt.Count - 1
                    TmpPnt.Add(
                    New Point3d(SurCnt.X + (90 * (SupExtExtents3d.Width(SurExt) + SupExtExtents3d.Height(SurExt))) + 100,
                                SurCnt.Y - (50 * (SupExtExtents3d.Width(SurExt) + SupExtExtents3d.Height(SurExt))) - 100, 0))

                    ArrJ(0) = TmpPnt.Count - 1
                    TmpPnt.Add(
                    New Point3d(SurCnt.X, SurCnt.Y + (100 * (SupExtExtents3d.Width(SurExt) + SupExtExtents3d.Height(SurExt) + 1)), 0))

                    ArrK(0) = TmpPnt.Count - 1
                    TmpTrg = 1

                    '   compute the center and radii of the first triangle
                    Triangulation.CircumCircle(TmpPnt(ArrI(0)), TmpPnt(ArrJ(0)), TmpPnt(ArrK(0)),
                                           ArrX(0), ArrY(0), ArrR(0))

                    SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Triangulating:", 100)
                    DotNetSupp.GenSystem.DoEvents()

                    '   process each data point, building a list of triangles
                    For IntI As Integer = 0 To IntP - 1

                        '   find all triangles whose circumcircle contains the
                        '   current point. First build a list of invalid triangles

                        Dim IntB As UInteger = 0
                        IntT = 0

                        ' Bowyer–Watson step: every triangle whose circumcircle contains the new
                        ' point is removed. Its three directed edges (BadT→EdgT) are recorded as
                        ' the walls of the cavity.
                        Do While IntT < TmpTrg

                            Dim Dx As Double = ArrX(IntT) - TmpPnt(IntI).X
                            Dim Dy As Double = ArrY(IntT) - TmpPnt(IntI).Y

                            ' Squared distance from the circumcentre is compared with ArrR
                            ' directly, so no square root is taken per test.
                            If ((Dx * Dx) + (Dy * Dy) < ArrR(IntT)) Then
                                BadT(IntB) = ArrI(IntT)
                                EdgT(IntB) = ArrJ(IntT)
                                IntB += 1S
                                BadT(IntB) = ArrJ(IntT)
                                EdgT(IntB) = ArrK(IntT)
                                IntB += 1S
                                BadT(IntB) = ArrK(IntT)
                                EdgT(IntB) = ArrI(IntT)
                                IntB += 1S
                                ' Removal by swap: the last live triangle is moved into slot IntT
                                ' and the count shrinks. IntT is then stepped back so that the
                                ' moved triangle is tested on the next pass.
                                TmpTrg -= 1S
                                ArrI(IntT) = ArrI(TmpTrg)
                                ArrJ(IntT) = ArrJ(TmpTrg)
                                ArrK(IntT) = ArrK(TmpTrg)
                                ArrX(IntT) = ArrX(TmpTrg)
                                ArrY(IntT) = ArrY(TmpTrg)
                                ArrR(IntT) = ArrR(TmpTrg)
                                IntT -= 1S
                            End If

                            IntT += 1S

                        Loop

                        '   now we need to find any duplicate edges in the bad
                        '   list. Those edges are shared by two (or more)
                        '   triangles in the list
                        For IntD = 0 To IntB - 2
                            For IntJ As Integer = IntD + 1 To IntB - 1 Step 1
                                If BadT(IntD) = EdgT(IntJ) AndAlso EdgT(IntD) = BadT(IntJ) Then
                                    BadT(IntD) = -1
                                    EdgT(IntD) = -1
                                    BadT(IntJ) = -1
                                    EdgT(IntJ) = -1
                                End If

                            Next IntJ
                        Next IntD


                        '   create new triangles from the edges of the remaining triangles
                        For IntE = 0 To IntB - 1
                            ' Each surviving rim edge is joined to point IntI to form a new
                            ' triangle, which refills the cavity as a fan. If the circumcircle
                            ' cannot be computed, the triangle is still kept.
                            If BadT(IntE) >= 0 AndAlso EdgT(IntE) >= 0 Then
                                ArrI(TmpTrg) = BadT(IntE)
                                ArrJ(TmpTrg) = EdgT(IntE)
                                ArrK(TmpTrg) = IntI
                                If Triangulation.CircumCircle(TmpPnt(ArrI(TmpTrg)), TmpPnt(ArrJ(TmpTrg)),
                                 TmpPnt(ArrK(TmpTrg)), ArrX(TmpTrg), ArrY(TmpTrg), ArrR(TmpTrg)) = False Then
                                    KeyVa += 1S
                                End If
                                TmpTrg += 1S
                            End If
                        Next IntE

                        ' Integer percentage of points done. The meter is only bumped and the UI
                        ' only pumped when the percentage changes, so at most about 100 updates
                        ' occur regardless of point count, matching the 100 steps passed to
                        ' ProgressInit.
                        Dim StaPrc As Integer = (IntI / IntP) * 100D

                        '   display progress
                        If StaPrc <> TinMth Then
                            SupExtEditor.SetStatus(SupExtEditor.ActEdt, StaPrc & "% Complete")
                            SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                            TinMth = StaPrc
                            DotNetSupp.GenSystem.DoEvents()

                        End If
                    Next IntI

                    SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                    SupExtEditor.SetStatus(SupExtEditor.ActEdt, "")

                    '   we should clean up our list
                    IntT = 0
                    ' Removes every triangle that uses a super-triangle vertex, using the same
                    ' swap-and-step-back pattern as above. What remains covers only the data
                    ' points.
                    Do While IntT < TmpTrg

                        If ArrI(IntT) >= IntP OrElse ArrJ(IntT) >= IntP OrElse ArrK(IntT) >= IntP Then

                            TmpTrg -= 1S
                            ArrI(IntT) = ArrI(TmpTrg)
                            ArrJ(IntT) = ArrJ(TmpTrg)
                            ArrK(IntT) = ArrK(TmpTrg)
                            ArrX(IntT) = ArrX(TmpTrg)
                            ArrY(IntT) = ArrY(TmpTrg)
                            ArrR(IntT) = ArrR(TmpTrg)
                            IntT -= 1

                        End If

                        IntT += 1

                    Loop

                    '   get the final TIN
                    _TriLst.Clear()
                    If TmpTrg > 0 Then

                        Dim NewTri As New TinTriangle
                        For IntT = 0 To TmpTrg - 1
                            Dim SrcPnt1 As Point3d = TmpPnt(ArrI(IntT))
                            Dim SrcPnt2 As Point3d = TmpPnt(ArrJ(IntT))
                            Dim SrcPnt3 As Point3d = TmpPnt(ArrK(IntT))

                            NewTri.Id1 = ArrI(IntT)
                            NewTri.Id2 = ArrJ(IntT)
                            NewTri.Id3 = ArrK(IntT)

                            _TriLst.Add(NewTri)
                        Next IntT

                    End If

                    If _PmtStr Then
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Standard Triangulation ... " &
                                      Date.Now.Subtract(StaTim).TotalSeconds.ToString("0.000 Seconds"), True)
                        DotNetSupp.GenSystem.DoEvents()
                    End If

                Case "Dwyer"

                    If _PmtStr Then
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> FastMesh Triangulation ... ", False)
                        DotNetSupp.GenSystem.DoEvents()
                    End If

                    '   construct mesh class instance and load point to tin system
                    Dim VrtCnt As Integer = 0
                    ' Each vertex's ID is set to its position in _PntLst, so GetVertex(n).ID can
                    ' be stored directly as a triangle id. Only X and Y are passed to the mesher.
                    Dim VrtLst As New List(Of TriangleNet.Geometry.Vertex)
                    For Each PntObj As Point3d In _PntLst
                        Dim NewVrt As New TriangleNet.Geometry.Vertex(PntObj.X, PntObj.Y, VrtCnt)
                        VrtLst.Add(NewVrt)
                        VrtCnt += 1
                    Next

                    Dim MshObj As New TriangleNet.Meshing.GenericMesher
                    ' The mesher may reorder or skip vertices, but triangle ids come from the
                    ' stored IDs, not from the mesher's own numbering.
                    Dim MshRes As TriangleNet.Meshing.IMesh = MshObj.Triangulate(VrtLst)
                    _TriLst.Clear()
                    '   construct the triangle list
                    Dim TriObj As New TinTriangle
                    For Each MshTri As TriangleNet.Topology.Triangle In MshRes.Triangles
                        TriObj.Id1 = MshTri.GetVertex(0).ID
                        TriObj.Id2 = MshTri.GetVertex(1).ID
                        TriObj.Id3 = MshTri.GetVertex(2).ID
                        _TriLst.Add(TriObj)
                    Next

                    '   stop timer and save elapsed ticks
                    If _PmtStr Then
                        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> FastMesh Triangulation ... " &
                                      Date.Now.Subtract(StaTim).TotalSeconds.ToString("0.000 Seconds"), True)
                        DotNetSupp.GenSystem.DoEvents()

                    End If

            End Select

            '   return the value and disable progress meter
            _ValSur = True
            RetFlg = True

        End If
        Return RetFlg
    End Function
    ''' <summary>
    ''' Returns contour polylines for each value in ConInt. Segments are cut from each triangle that
    ''' spans the value, optionally split and trimmed by the boundary lists, and then chained by
    ''' JoinVectors. An empty surface or an empty value list returns an empty list. Every returned
    ''' point carries the contour value as Z.
    ''' </summary>
    Public Function Contours(ConInt As List(Of Double), Optional BndCol As List(Of KeyValuePair(Of Integer, List(Of Point3d))) = Nothing) As List(Of List(Of Point3d))
        Dim StaTim As Date = Date.Now
        Dim RetLst As New List(Of List(Of Point3d))

        If _UsePrg Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Obtaining Contours ... ", False)
            DotNetSupp.GenSystem.DoEvents()
        End If

        If _PntLst.Count > 0 And _TriLst.Count > 0 And ConInt.Count > 0 Then

            If _UsePrg Then
                SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Contouring: ", ConInt.Count)
            End If

            For Each ConVal As Double In ConInt

                '   construct our master list of contour
                '   segments, then link them properly by scanning in a forward
                '   direction and backward direction.
                Dim ConLst As New List(Of Segment)

                For Each TriObj As TinTriangle In _TriLst

                    Dim Pnt01 As Point3d = _PntLst(TriObj.Id1)
                    Dim Pnt02 As Point3d = _PntLst(TriObj.Id2)
                    Dim Pnt03 As Point3d = _PntLst(TriObj.Id3)

                    Dim DblC As New List(Of Double)
                    DblC.Add(Pnt01.Z)
                    DblC.Add(Pnt02.Z)
                    DblC.Add(Pnt03.Z)

                    ' Cheap pre-filter on the triangle's Z range. The sign tests below still
                    ' decide whether a segment exists.
                    If DotNetSupp.GenDouble.Between(ConVal, DotNetSupp.GenDouble.Minimum(DblC), DotNetSupp.GenDouble.Maximum(DblC)) Then
                        '   calculate the elevation differences for the
                        '   three corners from the contour value
                        Dim DifE1 As Double = Pnt01.Z - ConVal
                        Dim DifE2 As Double = Pnt02.Z - ConVal
                        Dim DifE3 As Double = Pnt03.Z - ConVal

                        '   by default, we do not locate the contour
                        '   (triangle corners have same sign)
                        Dim NumC As Integer = -1

                        '   triangles where one corner is above/below and
                        '   the other two are on the opposite side have
                        '   contours that cut through them
                        '   we are interpolating
                        Dim IntX1 As Double
                        Dim IntY1 As Double
                        Dim IntX2 As Double
                        Dim IntY2 As Double

                        ' A vertex exactly at the contour value counts as both above and below. If
                        ' all three differences are ≥0 or all are ≤0, no segment is made; for
                        ' example, Z values 11, 12 and 13 at contour 11 give nothing.
                        If DifE1 >= 0 AndAlso DifE2 >= 0 AndAlso DifE3 >= 0 Then
                            '   all points are above the contour so there is no contour
                            NumC = 0
                        ElseIf DifE1 <= 0 AndAlso DifE2 <= 0 AndAlso DifE3 <= 0 Then
                            '   all points are below the contour
                            NumC = 0
                        ElseIf DifE1 <> 0 AndAlso Math.Sign(DifE1) <> Math.Sign(DifE2) AndAlso
                    Math.Sign(DifE1) <> Math.Sign(DifE3) Then
                            '   1 is above [either 2 and 3 are below]
                            '   or 1 is below [either 2 and 3 are above]
                            IntX1 = Pnt01.X - ((DifE1 * (Pnt03.X - Pnt01.X)) / (DifE3 - DifE1))
                            IntY1 = Pnt01.Y - ((DifE1 * (Pnt03.Y - Pnt01.Y)) / (DifE3 - DifE1))
                            IntX2 = Pnt01.X - ((DifE1 * (Pnt02.X - Pnt01.X)) / (DifE2 - DifE1))
                            IntY2 = Pnt01.Y - ((DifE1 * (Pnt02.Y - Pnt01.Y)) / (DifE2 - DifE1))
                            NumC = 2
                        ElseIf DifE2 <> 0 AndAlso Math.Sign(DifE2) <> Math.Sign(DifE1) AndAlso
                    Math.Sign(DifE2) <> Math.Sign(DifE3) Then
                            '   2 is above [either 1 or 3 is below]
                            '   or 2 is below [either 1 or 3 is above]
                            IntX1 = Pnt02.X - ((DifE2 * (Pnt03.X - Pnt02.X)) / (DifE3 - DifE2))
                            IntY1 = Pnt02.Y - ((DifE2 * (Pnt03.Y - Pnt02.Y)) / (DifE3 - DifE2))
                            IntX2 = Pnt02.X - ((DifE2 * (Pnt01.X - Pnt02.X)) / (DifE1 - DifE2))
                            IntY2 = Pnt02.Y - ((DifE2 * (Pnt01.Y - Pnt02.Y)) / (DifE1 - DifE2))
                            NumC = 2
                        ElseIf Math.Sign(DifE3) <> Math.Sign(DifE1) AndAlso
                    Math.Sign(DifE3) <> Math.Sign(DifE2) Then

                            '   3 is above [either 1 or 2 is below]
                            '   or 3 is below [either 1 or 2 is above]
                            IntX1 = Pnt03.X - ((DifE3 * (Pnt01.X - Pnt03.X)) / (DifE1 - DifE3))
                            IntY1 = Pnt03.Y - ((DifE3 * (Pnt01.Y - Pnt03.Y)) / (DifE1 - DifE3))
                            IntX2 = Pnt03.X - ((DifE3 * (Pnt02.X - Pnt03.X)) / (DifE2 - DifE3))
                            IntY2 = Pnt03.Y - ((DifE3 * (Pnt02.Y - Pnt03.Y)) / (DifE2 - DifE3))
                            NumC = 2
                        End If

                        If NumC = 2 Then

                            Dim NewSgm As Segment
                            NewSgm = New Segment
                            NewSgm.BegPnt = New Point3d(IntX1, IntY1, ConVal)
                            NewSgm.EndPnt = New Point3d(IntX2, IntY2, ConVal)
                            NewSgm.TagDbl = ConVal
                            ' Segments are collected into ConLst through CheckAdd rather than a
                            ' plain Add.
                            SegmentList.CheckAdd(ConLst, NewSgm)

                        End If

                    End If

                Next TriObj

                If ConLst.Count > 0 Then

                    If BndCol IsNot Nothing Then
                        If BndCol.Count > 0 Then
                            'Loop thru The Boundaries
                            For Each BndKvp As KeyValuePair(Of Integer, List(Of Point3d)) In BndCol
                                ' Each boundary first splits the segments where they cross it.
                                ' CleanupBounds then removes pieces using the whole boundary
                                ' collection.
                                SegmentList.BreakCrossing(ConLst, BndKvp.Value)
                            Next BndKvp

                            'Remove Any bits completely outside the boundary
                            SegmentList.CleanupBounds(ConLst, BndCol)

                        End If
                    End If

                    ' The chained polylines for this value are appended, so the result is grouped
                    ' by contour value in the order of ConInt.
                    RetLst.AddRange(SegmentList.JoinVectors(ConLst))
                End If

                If _UsePrg Then
                    SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                End If

            Next ConVal

            If _UsePrg Then
                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
            End If

        End If
        If _UsePrg Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Obtaining Contours ... " &
                                    Date.Now.Subtract(StaTim).TotalSeconds.ToString("0.000 Seconds"), True)
            DotNetSupp.GenSystem.DoEvents()
        End If

        Return RetLst
    End Function
    ''' <summary>
    ''' Writes the surface into a block named after the surface. An existing block definition is
    ''' emptied and reused, and a new one is created otherwise. Bounds tics, the TIN and contours
    ''' are each added according to MapDefault switches. A block reference at the origin is added to
    ''' model space only if something was drawn. It uses the database's top transaction, so a
    ''' transaction must already be open. The return value counts entities drawn, with the bounds
    ''' tics and the mesh counted as one each.
    ''' </summary>
    Public Function DoDrawables() As Integer
        Dim cnt As Integer = 0

        Dim LclTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.TopTransaction
        Dim LclBtr As BlockTableRecord = SupExtDatabase.BlockRecByName(SupExtDatabase.ActDbs, _CurNam, OpenMode.ForWrite)
        If LclBtr Is Nothing Then
            LclBtr = SupExtDatabase.BlockAdd(SupExtDatabase.ActDbs, _CurNam).GetObject(OpenMode.ForWrite)
        Else
            SupExtBlockRec.EmptyContents(LclBtr, Nothing)
        End If
        LclBtr.Comments = "C3DTools Surface Geometry Block"

        '   do surface bounds
        If MapDefault.SurDrwBnd Then
            Dim BndOid As ObjectId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, _CurNam & "_BOUNDS", 1)
            For Each SegObj As Segment In SupExtExtents3d.CornerTics(_ExtBox)
                Dim CurOid As ObjectId = SupExtBlockRec.AddLine(LclBtr, SegObj.BegPnt, SegObj.EndPnt)
                Dim CurLin As Line = CurOid.GetObject(OpenMode.ForWrite)
                CurLin.LayerId = BndOid
            Next SegObj
            cnt += 1
        End If

        '   do surface triangles
        If MapDefault.SurDrwTin Then

            Dim TinOld As ObjectId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, _CurNam & "_TRIANGLES", 9)
            ' Up to SurDrwMax triangles go into one SubDMesh. Larger TINs get one Face entity per
            ' triangle.
            If _TriLst.Count <= MapDefault.SurDrwMax Then
                '   version 12 or higher... use meshes: hideable, 
                '   shadeable, can gouraud-shade them. Use face
                '   records so that edges are shown
                Dim IdeLst As New Int32Collection
                For Each TriObj As TinTriangle In _TriLst
                    ' SubDMesh face data is a flat list of groups, each made of a vertex count
                    ' followed by that many vertex indices. Each triangle therefore adds 3 then
                    ' its three point ids, which index the vertex collection built from _PntLst.
                    IdeLst.Add(3)
                    IdeLst.Add(TriObj.Id1)
                    IdeLst.Add(TriObj.Id2)
                    IdeLst.Add(TriObj.Id3)
                Next TriObj

                Using NewMsh As New SubDMesh
                    NewMsh.SetDatabaseDefaults()
                    NewMsh.SetSubDMesh(SupExtPntCollection.ToCollection(_PntLst), IdeLst, 0)
                    NewMsh.LayerId = TinOld
                    LclBtr.AppendEntity(NewMsh)
                    LclTrn.AddNewlyCreatedDBObject(NewMsh, True)
                End Using
                cnt += 1
            Else
                '   create faces for each triangle
                For Each TriObj As TinTriangle In _TriLst
                    Using NewFce As New Face
                        NewFce.SetDatabaseDefaults()
                        NewFce.SetVertexAt(0, _PntLst(TriObj.Id1))
                        NewFce.SetVertexAt(1, _PntLst(TriObj.Id2))
                        NewFce.SetVertexAt(2, _PntLst(TriObj.Id3))
                        ' A Face has four corners, so the last corner repeats the first to form a
                        ' triangle.
                        NewFce.SetVertexAt(3, _PntLst(TriObj.Id1))
                        NewFce.LayerId = TinOld
                        LclBtr.AppendEntity(NewFce)
                        LclTrn.AddNewlyCreatedDBObject(NewFce, True)
                        cnt += 1
                    End Using
                Next TriObj
            End If
        End If

        '   if desired, do the contours
        If MapDefault.SurDrwCon Then

            '   contour interval
            Dim MinInt As Single = MapDefault.SurDrwInt
            ' Every fifth contour interval is a major contour. With SurDrwInt = 1, MajInt is 5, so
            ' 15 is major and 16 is minor.
            Dim MajInt As Single = MinInt * 5

            '   figure the range of elevations
            Dim ConLst As New List(Of Double)
            ' The contour range runs from the rounded minimum to the rounded maximum of the
            ' extents' Z in steps of the minor interval. It relies on _ExtBox holding the
            ' elevation range.
            Dim BegEly As Double = DotNetSupp.GenDouble.RoundBy(_ExtBox.MinPoint.Z, -MinInt)
            Dim EndEly As Double = DotNetSupp.GenDouble.RoundBy(_ExtBox.MaxPoint.Z, +MinInt)
            For DblE As Double = BegEly To EndEly Step MinInt
                ConLst.Add(DblE)
            Next DblE

            '   establish the major and minor contour levels in the database
            Dim MajOid As ObjectId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, _CurNam & "_CONTMAJ", 5)
            Dim MinOid As ObjectId = SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, _CurNam & "_CONTMIN", 8)

            Dim ConLin As List(Of List(Of Point3d)) = Contours(ConLst, Nothing)
            For Each ConLnk As List(Of Point3d) In ConLin

                Dim CurCon As Double = ConLnk(0).Z
                Dim ConFixed As Double = Math.Round(CurCon, 3)
                ' The rounded elevation is tested against the major interval with a 0.0001
                ' tolerance on the remainder, which absorbs floating error left after rounding to
                ' three decimals.
                Dim ConMod As Double = ConFixed Mod MajInt
                Dim DwgLay As ObjectId = IIf(Math.Abs(ConMod) < 0.0001, MajOid, MinOid)

                Using NewPly As New Polyline
                    NewPly.SetDatabaseDefaults()
                    NewPly.LayerId = IIf(Math.Abs(ConMod) < 0.0001, MajOid, MinOid)
                    NewPly.ColorIndex = IIf(Math.Abs(ConMod) < 0.0001, MapDefault.SurColMaj, MapDefault.SurColMin)
                    NewPly.Elevation = ConFixed
                    ' Plinegen set to True generates the linetype pattern continuously along the
                    ' whole polyline.
                    NewPly.Plinegen = True
                    For Each PntObj As Point3d In ConLnk
                        NewPly.AddVertexAt(NewPly.NumberOfVertices, SupExtPoint3d.To2D(PntObj), 0, 0, 0)
                    Next PntObj
                    LclBtr.AppendEntity(NewPly)
                    LclTrn.AddNewlyCreatedDBObject(NewPly, True)
                    cnt += 1
                End Using

            Next ConLnk
        End If

        If cnt > 0 Then
            Dim CurSpc As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
            Dim CurBlk As New BlockReference(New Point3d(0, 0, 0), LclBtr.ObjectId)
            CurBlk.SetDatabaseDefaults()
            CurSpc.AppendEntity(CurBlk)
            LclTrn.AddNewlyCreatedDBObject(CurBlk, True)
        End If
        Return cnt
    End Function
    ''' <summary>
    ''' Returns the elevation of the first triangle that encloses the point in plan. It returns
    ''' −32767 when the point is outside the extents box or no triangle encloses it. Callers such as
    ''' Volume treat that value as "off surface". The search is linear over all triangles.
    ''' </summary>
    Public Function ElevationAt(ChkPnt As Point3d) As Double
        '   returns the surface elevation at
        '   the point x,y. This function worked out
        '   much better than expected
        Dim RetVal As Double = -32767

        If SupExtExtents3d.Encloses(_ExtBox, ChkPnt, True) Then
            '> scan through our triangles.
            For Each TinTri As TinTriangle In _TriLst
                Dim TriObj As New Triangle(_PntLst(TinTri.Id1), _PntLst(TinTri.Id2),
                                       _PntLst(TinTri.Id3), 0)
                If TriObj.Encloses(ChkPnt, True) Then
                    '> only one triangle will enclose the point
                    RetVal = TriObj.ElevationAt(ChkPnt)
                    Exit For
                End If
            Next TinTri
        End If
        Return RetVal
    End Function
    ''' <summary>
    ''' Returns the first triangle that encloses (x, y) as an indexed Triangle carrying the three
    ''' point ids, or Nothing if none does. Elevation is ignored because the test point has Z = 0.
    ''' </summary>
    Public Function FindTriangleAtXY(ByVal x As Double, ByVal y As Double) As Triangle
        Dim RetTri As Triangle = Nothing
        Dim TstPnt As Point3d = New Point3d(x, y, 0)

        For Each TriObj As TinTriangle In _TriLst
            Dim Pnt1 As Point3d = _PntLst(TriObj.Id1)
            Dim Pnt2 As Point3d = _PntLst(TriObj.Id2)
            Dim Pnt3 As Point3d = _PntLst(TriObj.Id3)
            Dim IdePgn As New Triangle(Pnt1, Pnt2, Pnt3, TriObj.Id1, TriObj.Id2, TriObj.Id3)
            '> only one triangle will enclose our point
            If IdePgn.Encloses(TstPnt, False) Then
                RetTri = IdePgn
                Exit For
            End If
        Next TriObj

        Return RetTri
    End Function

    ''' <summary>
    ''' Border edges are those used by only one triangle (Int = False in the edge cache). They are
    ''' chained by JoinVectors, and only the first resulting chain is returned, so any further
    ''' loops, such as those around interior holes, are not included. The edge cache is built first
    ''' if it is empty.
    ''' </summary>
    Public Function GetBorder() As List(Of Point3d)
        Dim BorLst As New List(Of Point3d)
        If _EdgLst.Count = 0 Then SetEdges()

        Dim SegLst As New List(Of Segment)
        For IntI As Integer = 0 To _EdgLst.Count - 1
            If _EdgLst(IntI).Int = False Then
                Dim Pnt01 As Point3d = _PntLst(_EdgLst(IntI).Id1)
                Dim Pnt02 As Point3d = _PntLst(_EdgLst(IntI).Id2)
                SegLst.Add(New Segment(Pnt01, Pnt02, 0))
            End If
        Next IntI

        BorLst = SegmentList.JoinVectors(SegLst)(0)

        Return BorLst
    End Function
    ''' <summary>
    ''' Returns the cached edge list itself, built on first use. It is not rebuilt if triangles
    ''' changed after the cache was filled.
    ''' </summary>
    Public Function GetEdges() As List(Of TinEdge)
        If _EdgLst.Count = 0 Then SetEdges()
        Return _EdgLst
    End Function
    Public Function GetFaces() As List(Of Face)
        Dim FceLst As New List(Of Face)
        For Each TriObj As TinTriangle In _TriLst
            Dim Pnt01 As Point3d = _PntLst(TriObj.Id1)
            Dim Pnt02 As Point3d = _PntLst(TriObj.Id2)
            Dim Pnt03 As Point3d = _PntLst(TriObj.Id3)
            Dim Pnt04 As Point3d = Pnt01
            ' Each face repeats its first corner as the fourth, and the four True flags are passed
            ' to every edge's visibility argument.
            FceLst.Add(New Face(Pnt01, Pnt02, Pnt03, Pnt04, True, True, True, True))
        Next TriObj
        Return FceLst
    End Function
    ''' <summary>
    ''' Builds a header snapshot from the current fields via SetHeader. The private overload with a
    ''' parameter does the reverse and loads the fields from a header.
    ''' </summary>
    Public Function GetHeader() As OldHeader
        Dim HdrObj As New OldHeader
        SetHeader(HdrObj)
        Return HdrObj
    End Function
    ''' <summary>
    ''' Returns the points inside the box keyed by their index in _PntLst. This lets a caller edit
    ''' positions and write them back with PutIndexed without disturbing triangle ids.
    ''' </summary>
    Public Function GetIndexed(BoxExt As Extents3d) As Dictionary(Of Integer, Point3d)
        '   we need a method to get certain points ids
        '   for modifying their positions
        Dim RetDic As New Dictionary(Of Integer, Point3d)

        For IntI As Integer = 0 To _PntLst.Count - 1
            If SupExtExtents3d.Encloses(BoxExt, _PntLst(IntI), True) Then
                RetDic.Add(IntI, _PntLst(IntI))
            End If

        Next

        Return RetDic

    End Function
    Public Function GetLines() As List(Of Line)

        Dim LinLst As New List(Of Line)
        Dim SegLst As New List(Of Segment)

        For Each TriObj As TinTriangle In _TriLst
            Dim Pnt01 As Point3d = _PntLst(TriObj.Id1)
            Dim Pnt02 As Point3d = _PntLst(TriObj.Id2)
            Dim Pnt03 As Point3d = _PntLst(TriObj.Id3)

            ' Each shared edge would otherwise appear twice. SegmentList.Contains is checked
            ' before adding, so each edge becomes one Line.
            If SegmentList.Contains(SegLst, Pnt01, Pnt02) = False Then SegLst.Add(New Segment(Pnt01, Pnt02, 0))
            If SegmentList.Contains(SegLst, Pnt02, Pnt03) = False Then SegLst.Add(New Segment(Pnt02, Pnt03, 0))
            If SegmentList.Contains(SegLst, Pnt03, Pnt01) = False Then SegLst.Add(New Segment(Pnt03, Pnt01, 0))

        Next TriObj

        For Each SgmObj As Segment In SegLst
            LinLst.Add(New Line(SgmObj.BegPnt, SgmObj.EndPnt))
        Next
        Return LinLst
    End Function
    ''' <summary>
    ''' Returns copies of the points inside the box without their indices; use GetIndexed when the
    ''' changes must be written back.
    ''' </summary>
    Public Function GetPoints(BoxExt As Extents3d) As List(Of Point3d)
        '   I want a method to fetch subsets of the
        '   tin system or editing
        Dim RetLst As New List(Of Point3d)

        For Each PntObj As Point3d In _PntLst
            If SupExtExtents3d.Encloses(BoxExt, PntObj, True) Then
                RetLst.Add(PntObj)
            End If
        Next PntObj

        Return RetLst
    End Function
    ''' <summary>
    ''' Returns the live triangle list, so changes made by the caller change this surface directly.
    ''' </summary>
    Public Function GetTriangleIds() As List(Of TinTriangle)
        Return _TriLst
    End Function
    Public Function GetTrianglesBasic() As List(Of Triangle)

        Dim RetLst As New List(Of Triangle)

        For Each TinTri As TinTriangle In _TriLst
            Dim TriObj As New Triangle(_PntLst(TinTri.Id1), _PntLst(TinTri.Id2),
                                       _PntLst(TinTri.Id3), 0)
            RetLst.Add(TriObj)
        Next TinTri

        Return RetLst
    End Function
    ''' <summary>
    ''' The id-carrying Triangle constructor lets each result be traced back to point indices,
    ''' unlike GetTrianglesBasic.
    ''' </summary>
    Public Function GetTrianglesIndexed() As List(Of Triangle)
        '   I want a means of building a triangle list
        '   from the tin data, This is especially
        '   useful for contouring the surface

        Dim RetLst As New List(Of Triangle)
        For Each TinTri As TinTriangle In _TriLst
            Dim Pnt01 As Point3d = _PntLst(TinTri.Id1)
            Dim Pnt02 As Point3d = _PntLst(TinTri.Id2)
            Dim Pnt03 As Point3d = _PntLst(TinTri.Id3)
            Dim TriObj As New Triangle(Pnt01, Pnt02, Pnt03,
                                       TinTri.Id1, TinTri.Id2, TinTri.Id3)
            RetLst.Add(TriObj)
        Next
        Return RetLst
    End Function
    ''' <summary>
    ''' Intersects the line through PriPnt and SecPnt with each triangle's plane and returns the
    ''' first hit that lies on the SecPnt side of PriPnt in X. It returns Point3d.Origin when
    ''' nothing qualifies. When both points share the same X, IntDbg is False and only hits with X
    ''' at or below PriPnt.X are accepted.
    ''' </summary>
    Public Function Intersection(ByVal PriPnt As Point3d, ByVal SecPnt As Point3d) As Point3d
        '   how will we detect an intersection with the
        '   surface?
        Dim IntPnt As Point3d = Point3d.Origin
        ' Direction of the ray in X only. The later comparison keeps a hit when its X offset from
        ' PriPnt has the same sign as this one.
        Dim IntDbg As Boolean = IIf(SecPnt.X - PriPnt.X > 0, True, False)
        Dim CurPnt As Point3d

        For Each TinTri As TinTriangle In _TriLst
            '   normalize our triangle points
            If SupExtMath.RayPlaneIntersect(PriPnt, SecPnt,
               _PntLst(TinTri.Id1), _PntLst(TinTri.Id2),
               _PntLst(TinTri.Id3), CurPnt) = 1 Then
                '   we have a valid intersection. Does it follow the
                '   ray direction?
                If CurPnt.X - PriPnt.X > 0 = IntDbg Then
                    IntPnt = CurPnt
                    Exit For
                End If
            End If
        Next TinTri

        '   return 
        Return IntPnt
    End Function
    ''' <summary>
    ''' Reads a TIN file through ComSurFileIO and replaces points and triangles with its contents.
    ''' The surface name becomes the file name without extension. On a failed read, every field
    ''' stays as it was and False is returned.
    ''' </summary>
    Public Function LoadFile(ByVal FilNam As String) As Boolean
        Dim BasVal As Boolean = False

        Dim HdrObj As New OldHeader
        Dim EdgArr() As TinEdge = Nothing
        Dim TriArr() As TinTriangle = Nothing
        Dim PntArr() As Point3d = Nothing
        If ComSurFileIO.ReadTinFile(FilNam, HdrObj, EdgArr, TriArr, PntArr, False) Then
            ' The header's extents replace the current _ExtBox. Edges are replaced only when the
            ' file holds them.
            GetHeader(HdrObj)
            _PntLst = New List(Of Point3d)(PntArr)
            If EdgArr IsNot Nothing Then _EdgLst = New List(Of TinEdge)(EdgArr)
            _TriLst = New List(Of TinTriangle)(TriArr)

            ' _CurKey is not changed here, so a surface loaded from a file keeps whatever key it
            ' had before.
            _CurNam = IO.Path.GetFileNameWithoutExtension(FilNam)

            _ValSur = True
            BasVal = True
        End If

        Return BasVal
    End Function
    ''' <summary>
    ''' Reads a surface stored under KeyNam in the "C3DTools" entry of the drawing's named objects
    ''' dictionary. The last three characters select the storage form: "EMB" is an Xrecord holding
    ''' the whole TIN, and "LNK" is an Xrecord holding a file path. Other suffixes, a missing
    ''' dictionary or an invalid key return False. With HdrOnl set, the embedded form reads only
    ''' header values and counts and skips the arrays.
    ''' </summary>
    Public Function LoadTin(KeyNam As String, Optional HdrOnl As Boolean = False) As Boolean
        Dim FncVal As Boolean = False

        If DotNetSupp.GenStrings.IsValid(KeyNam) Then
            Dim DbaDic As DBDictionary = SupExtDatabase.ActDbs.NamedObjectsDictionaryId.GetObject(OpenMode.ForRead)
            If DbaDic.Contains("C3DTools") Then
                Dim C3IddDic As DBDictionary = DbaDic.GetAt("C3DTools").GetObject(OpenMode.ForRead)
                Select Case Right(KeyNam, 3)
                    Case "EMB"
                        '   get the time stamp
                        Dim StaTim As Date = Now
                        If _PmtStr Then
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Reading TIN from Drawing ... ", False)
                        End If

                        ' GetAt assumes KeyNam exists in the C3DTools dictionary. Only the
                        ' dictionary itself is checked above.
                        Using XreObj As Xrecord = C3IddDic.GetAt(KeyNam).GetObject(OpenMode.ForRead)

                            Dim ValDmp As String = ""


                            Dim ResBuf As ResultBuffer = XreObj.Data
                            Dim RbfArr As Array = ResBuf.AsArray()
                            ResBuf.Dispose()
                            Dim RbfCnt As Long = 0
                            '   get and verify version number
                            '   read header information
                            RbfCnt += 1S
                            _DatTim = DotNetSupp.GenStrings.ToDate(RbfArr(RbfCnt).Value.ToString)
                            RbfCnt += 1S
                            _DesStr = RbfArr(RbfCnt).Value
                            RbfCnt += 1S
                            _PrjCod = RbfArr(RbfCnt).Value
                            RbfCnt += 1S
                            _DatTim = DotNetSupp.GenStrings.ToDate(RbfArr(RbfCnt).Value.ToString)

                            '   get the extents
                            RbfCnt += 1S
                            Dim EasMin As Double = RbfArr(RbfCnt).Value
                            RbfCnt += 1S
                            Dim NorMin As Double = RbfArr(RbfCnt).Value
                            RbfCnt += 1S
                            Dim ElvMin As Double = RbfArr(RbfCnt).Value

                            RbfCnt += 1S
                            Dim EasMax As Double = RbfArr(RbfCnt).Value
                            RbfCnt += 1S
                            Dim NorMax As Double = RbfArr(RbfCnt).Value
                            RbfCnt += 1S
                            Dim ElvMax As Double = RbfArr(RbfCnt).Value

                            '   ignore triangle section tag
                            RbfCnt += 1S
                            ValDmp = RbfArr(RbfCnt).Value

                            RbfCnt += 1S
                            _TriCnt = RbfArr(RbfCnt).Value

                            If Not HdrOnl Then
                                '   read triangle information
                                _TriLst = New List(Of TinTriangle)(_TriCnt)
                                Dim TriElm As New TinTriangle
                                ' RbfCnt always points at the last slot consumed. Each triangle
                                ' reads the three slots after it and then advances by 3, which
                                ' leaves RbfCnt on the last id ready for the next "+= 1".
                                For IntI As Integer = 0 To _TriCnt - 1
                                    TriElm.Id1 = RbfArr(RbfCnt + 1S).Value
                                    TriElm.Id2 = RbfArr(RbfCnt + 2S).Value
                                    TriElm.Id3 = RbfArr(RbfCnt + 3S).Value
                                    _TriLst.Add(TriElm)
                                    RbfCnt += 3S
                                Next

                            Else
                                ' Header-only mode still advances past the triangle ids so that
                                ' the point section is found at the right slot.
                                RbfCnt += _TriCnt * 3S
                            End If

                            '   read point information
                            '   header first
                            RbfCnt += 1S
                            ValDmp = RbfArr(RbfCnt).Value

                            RbfCnt += 1S
                            _PntCnt = RbfArr(RbfCnt).Value

                            If Not HdrOnl Then

                                _PntLst = New List(Of Point3d)(_PntCnt)
                                Dim EasLoc As Double
                                Dim NorLoc As Double
                                Dim ElvLoc As Double
                                For IntI As Integer = 0 To _PntCnt - 1
                                    EasLoc = RbfArr(RbfCnt + 1S).Value
                                    NorLoc = RbfArr(RbfCnt + 2S).Value
                                    ElvLoc = RbfArr(RbfCnt + 3S).Value
                                    _PntLst.Add(New Point3d(EasLoc, NorLoc, ElvLoc))
                                    RbfCnt += 3S
                                Next

                                ' If any extent dimension stored in the record is zero within
                                ' 1e-8, the box is rebuilt from the loaded points. In header-only
                                ' mode the stored values are kept as read.
                                If DotNetSupp.GenDouble.FuzzEqual(DotNetSupp.GenDouble.Subtract(EasMax, EasMin), 0, 0.00000001) Or
                                DotNetSupp.GenDouble.FuzzEqual(DotNetSupp.GenDouble.Subtract(NorMax, NorMin), 0, 0.00000001) Or
                                DotNetSupp.GenDouble.FuzzEqual(DotNetSupp.GenDouble.Subtract(ElvMax, ElvMin), 0, 0.00000001) Then
                                    Dim ExtObj As New Extents3d
                                    For Each PntObj As Point3d In _PntLst
                                        ExtObj.AddPoint(PntObj)
                                    Next PntObj
                                    EasMin = ExtObj.MinPoint.X
                                    NorMin = ExtObj.MinPoint.Y
                                    ElvMin = ExtObj.MinPoint.Z
                                    EasMax = ExtObj.MaxPoint.X
                                    NorMax = ExtObj.MaxPoint.Y
                                    ElvMax = ExtObj.MaxPoint.Z
                                End If

                            Else
                                RbfCnt += _PntCnt * 3S
                            End If

                            Dim ExtMin As New Point3d(EasMin, NorMin, ElvMin)
                            Dim ExtMax As New Point3d(EasMax, NorMax, ElvMax)

                            _ExtBox = New Extents3d(ExtMin, ExtMax)
                            ' The surface name is the text between the brackets of the key; for
                            ' "TIN[Site]EMB" it is "Site".
                            _CurNam = DotNetSupp.GenStrings.Extract(KeyNam, "[", "]")
                            _CurKey = KeyNam

                            _LnkFil = ""
                            ' A header-only read leaves _ValSur unchanged, so validity still
                            ' reflects whatever triangles were loaded before.
                            If Not HdrOnl Then _ValSur = True

                        End Using

                        Dim TmpTim As String = Now.Subtract(StaTim).TotalSeconds.ToString("0.000")

                        If _PmtStr Then
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Reading TIN from Drawing ... " &
                                                TmpTim & " Seconds.", True)
                        End If
                        FncVal = True
                    Case "LNK"
                        Dim LnkFil As String = ""
                        Using xRec As Xrecord = C3IddDic.GetAt(KeyNam).GetObject(OpenMode.ForRead)
                            Dim ResBuf As ResultBuffer = xRec.Data
                            ' Slot 0 holds the "TINLNK1" tag written by SaveLink, and slot 1 holds
                            ' the file path.
                            LnkFil = ResBuf.AsArray(1).Value.ToString
                            ResBuf.Dispose()
                        End Using

                        If DotNetSupp.GenSystem.IsRelativeName(LnkFil) Then
                            ' A relative path is resolved against the full path of the current
                            ' drawing, so the link keeps working when the drawing and the file
                            ' move together.
                            LnkFil = DotNetSupp.GenSystem.GetRelativeRev(SupExtEditor.DwgFull(SupExtEditor.ActEdt), LnkFil)
                        End If
                        '   load the file
                        If IO.File.Exists(LnkFil) Then
                            ' This date is overwritten by LoadFile from the file's header when the
                            ' read succeeds. It remains only when the read fails.
                            _DatTim = IO.Directory.GetLastWriteTime(LnkFil)
                            FncVal = LoadFile(LnkFil)
                            _LnkFil = LnkFil
                        End If

                End Select

            End If

        End If

        Return FncVal


    End Function

    ''' <summary>
    ''' Compares this surface with CmpTin over CmpTin's triangles. FilLst receives CmpTin's
    ''' triangles as they are, and CutLst receives the same plan triangles lifted to this surface's
    ''' elevations. Triangles with any vertex off this surface go to both lists flattened to Z = 0,
    ''' so the two lists always stay the same length and in step before TriangleList.Volumes
    ''' compares them.
    ''' </summary>
    Public Function Volume(CmpTin As TinSurface) As Triangulation.VolResults
        Dim FncVal As New Triangulation.VolResults
        Dim Pt1, Pt2, Pt3 As Point3d

        Dim CutLst As New List(Of Triangle)
        Dim FilLst As New List(Of Triangle)
        Dim PntLst As List(Of Point3d) = CmpTin.Points

        For Each TriItm As TinTriangle In CmpTin.GetTriangleIds

            Dim PntA As Point3d = PntLst(TriItm.Id1)

            Dim PntB As Point3d = PntLst(TriItm.Id2)
            Dim PntC As Point3d = PntLst(TriItm.Id3)


            Dim ElvA As Double = ElevationAt(PntA)
            Dim ElvB As Double = ElevationAt(PntB)
            Dim ElvC As Double = ElevationAt(PntC)

            ' −32767 is the off-surface value from ElevationAt, so a genuine elevation of exactly
            ' −32767 is also treated as off the surface.
            If ElvA > -32767 AndAlso ElvB > -32767 AndAlso ElvC > -32767 Then
                FilLst.Add(New Triangle(PntA, PntB, PntC, 0))

                Pt1 = New Point3d(PntA.X, PntA.Y, ElvA)
                Pt2 = New Point3d(PntB.X, PntB.Y, ElvB)
                Pt3 = New Point3d(PntC.X, PntC.Y, ElvC)
                CutLst.Add(New Triangle(Pt1, Pt2, Pt3, 0))
            Else
                Dim NewTri As New Triangle(SupExtPoint3d.Flattened(PntA, 0), SupExtPoint3d.Flattened(PntB, 0),
                                           SupExtPoint3d.Flattened(PntC, 0), 0)
                CutLst.Add(NewTri)
                FilLst.Add(NewTri)

            End If

        Next

        Return TriangleList.Volumes(CutLst, FilLst)

    End Function

    ''' <summary>
    ''' Writes points back by index, typically the dictionary from GetIndexed. Triangles, extents
    ''' and the edge cache are not recomputed, so only positions change while the topology stays the
    ''' same.
    ''' </summary>
    Public Sub PutIndexed(ModDic As Dictionary(Of Integer, Point3d))
        For Each KvpObj As KeyValuePair(Of Integer, Point3d) In ModDic
            _PntLst(KvpObj.Key) = KvpObj.Value
        Next KvpObj
    End Sub

    ''' <summary>
    ''' Writes the surface with TinFile only when it is marked valid; otherwise it returns False
    ''' without touching the file. An existing file is backed up first. The edge cache is built if
    ''' it is empty so that the file carries edges. The project code is taken from
    ''' Project.DwgCodeGet, not from _PrjCod. OutOpt is not passed on; Export always receives 0.
    ''' </summary>
    Public Function SaveFile(ByVal FilNam As String, Optional ByVal OutOpt As Integer = 0) As Boolean
        Dim FncVal As Boolean = False

        If _ValSur Then

            '   save the original
            DotNetSupp.GenSystem.BackupFile(FilNam, True)
            '   is the edge list initialized
            If _EdgLst.Count = 0 Then SetEdges()
            '   save the surface
            Dim FilObj As New TinFile
            FilObj.Creator = "C3DTools"
            FilObj.DateTime = Now
            FilObj.Description = _DesStr
            FilObj.Edges = _EdgLst
            FilObj.Extents = _ExtBox
            FilObj.Points = _PntLst
            FilObj.ProjectCode = Project.DwgCodeGet()
            FilObj.Triangles = _TriLst
            FilObj.Units = SupExtDatabase.ActDbs.Lunits

            FncVal = FilObj.Export(FilNam, 0)

        End If

        Return FncVal
    End Function
    ''' <summary>
    ''' Stores only the file path, under the key "TIN[file name]LNK", in the C3DTools dictionary.
    ''' The LNK branch of LoadTin reads slot 1 of this record back. The return value is True whether
    ''' or not the write succeeded.
    ''' </summary>
    Public Function SaveLink(FilNam As String) As Boolean
        '   write the tin data to drawing and save for next time
        Dim resBuf As New ResultBuffer
        resBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "TINLNK1"))
        resBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, FilNam))

        Dim TinKey As String = "TIN[" & IO.Path.GetFileNameWithoutExtension(FilNam) & "]" & "LNK"
        SupExtDatabase.XRecordSet(SupExtDatabase.ActDbs, "C3DTools", TinKey, resBuf)
        resBuf.Dispose()

        Return True
    End Function
    ''' <summary>
    ''' Embeds the whole surface in the drawing as an Xrecord under "TIN[name]EMB". The record
    ''' layout is header tag, save time, description, project code, build date, six extent reals,
    ''' then the "TINTRI1" tag with count and ids, then the "TINPTS1" tag with count and X/Y/Z
    ''' values. LoadTin reads these slots by position, so the order must stay the same on both
    ''' sides.
    ''' </summary>
    Public Function SaveTin(Optional SurNam As String = "") As Boolean
        Dim FncVal As Boolean = False

        If DotNetSupp.GenStrings.IsValid(SurNam) Then
            '   make sure the surface has a valid name before storing
            _CurNam = SurNam

        End If

        ' A surface that is not valid, or that has no name even after applying SurNam, is not
        ' saved, and False is returned.
        If _ValSur And DotNetSupp.GenStrings.IsValid(_CurNam) Then

            Dim StaTim As Date = Now
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Saving TIN in Drawing ... ", False)
            DotNetSupp.GenSystem.DoEvents()

            ' The initial capacity only avoids early regrowth; the list still grows by 3 entries
            ' per triangle and 3 per point.
            Dim resBuf As List(Of TypedValue) = New List(Of TypedValue)(10000)
            resBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "TINHDR1"))

            ' Both stamps use the "yyyyMMddHHmmss" format, which LoadTin parses back with
            ' GenStrings.ToDate.
            resBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, Now.ToString("yyyyMMddHHmmss")))

            resBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, _DesStr.Trim))

            resBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, _PrjCod))
            resBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, _DatTim.ToString("yyyyMMddHHmmss")))
            resBuf.Add(New TypedValue(DxfCode.ExtendedDataReal, _ExtBox.MinPoint.X))

            resBuf.Add(New TypedValue(DxfCode.ExtendedDataReal, _ExtBox.MinPoint.Y))
            resBuf.Add(New TypedValue(DxfCode.ExtendedDataReal, _ExtBox.MinPoint.Z))

            resBuf.Add(New TypedValue(DxfCode.ExtendedDataReal, _ExtBox.MaxPoint.X))

            resBuf.Add(New TypedValue(DxfCode.ExtendedDataReal, _ExtBox.MaxPoint.Y))
            resBuf.Add(New TypedValue(DxfCode.ExtendedDataReal, _ExtBox.MaxPoint.Z))

            resBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "TINTRI1"))
            resBuf.Add(New TypedValue(DxfCode.ExtendedDataInteger32, _TriLst.Count))

            For Each TriObj As TinTriangle In _TriLst
                resBuf.Add(New TypedValue(DxfCode.ExtendedDataInteger32, TriObj.Id1))
                resBuf.Add(New TypedValue(DxfCode.ExtendedDataInteger32, TriObj.Id2))
                resBuf.Add(New TypedValue(DxfCode.ExtendedDataInteger32, TriObj.Id3))

            Next TriObj

            resBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "TINPTS1"))
            resBuf.Add(New TypedValue(DxfCode.ExtendedDataInteger32, _PntLst.Count))
            For Each PntObj As Point3d In _PntLst

                resBuf.Add(New TypedValue(DxfCode.ExtendedDataReal, PntObj.X))
                resBuf.Add(New TypedValue(DxfCode.ExtendedDataReal, PntObj.Y))
                resBuf.Add(New TypedValue(DxfCode.ExtendedDataReal, PntObj.Z))

            Next PntObj

            Dim TinKey As String = "TIN[" & _CurNam & "]" & "EMB"
            SupExtDatabase.XRecordSet(SupExtDatabase.ActDbs, "C3DTools", TinKey, New ResultBuffer(resBuf.ToArray))

            Dim EndTim As String = Now.Subtract(StaTim).TotalSeconds.ToString("0.000")
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Saving TIN in Drawing ... " & EndTim & " Seconds.", True)
            FncVal = True

        End If

        Return FncVal

    End Function
    ''' <summary>
    ''' Rebuilds _EdgLst from _TriLst. All three edges of every triangle are listed with the lower
    ''' id first and sorted, and each run of identical pairs collapses to one edge. The Int flag is
    ''' True when the run holds more than one copy, meaning an interior edge shared by two
    ''' triangles. For triangles (0,1,2) and (1,3,2), the result is (0,1) border, (0,2) border,
    ''' (1,2) interior, (1,3) border and (2,3) border.
    ''' </summary>
    Public Sub SetEdges()
        Dim IdeJnk As New TinEdge
        Dim EdgLst As New List(Of TinEdge)

        IdeJnk.Int = True

        '   build the edges from the triangles
        '   ensuring lower id comes first

        For Each IdeTri As TinTriangle In _TriLst
            Dim IntA As Integer = IdeTri.Id1
            Dim IntB As Integer = IdeTri.Id2
            ' Normalising the order lets the same edge from two neighbouring triangles compare
            ' equal, whichever way each triangle winds.
            If IntA > IntB Then DotNetSupp.GenSystem.SwapWith(IntA, IntB)

            Dim IntC As Integer = IdeTri.Id2
            Dim IntD As Integer = IdeTri.Id3
            If IntC > IntD Then DotNetSupp.GenSystem.SwapWith(IntC, IntD)

            Dim IntE As Integer = IdeTri.Id3
            Dim IntF As Integer = IdeTri.Id1
            If IntE > IntF Then DotNetSupp.GenSystem.SwapWith(IntE, IntF)

            IdeJnk.Id1 = IntA
            IdeJnk.Id2 = IntB
            EdgLst.Add(IdeJnk)

            IdeJnk.Id1 = IntC
            IdeJnk.Id2 = IntD
            EdgLst.Add(IdeJnk)

            IdeJnk.Id1 = IntE
            IdeJnk.Id2 = IntF
            EdgLst.Add(IdeJnk)
        Next IdeTri

        '   now sort our edge list and figure out the edges
        EdgLst.Sort(AddressOf EdgeComp)

        ' A sentinel pair larger than any real id is appended after sorting. Its mismatch flushes
        ' the last real run into _EdgLst; without it, the final edge would never be written.
        IdeJnk.Id1 = &H7FFFFFFF
        IdeJnk.Id2 = &H7FFFFFFF
        EdgLst.Add(IdeJnk)

        _EdgLst.Clear()

        Dim IntC5 As Short = 0
        ' The run starts at the first sorted pair. With no triangles, that pair is the sentinel
        ' itself, the loop only counts it, and _EdgLst stays empty.
        Dim edgA = CType(EdgLst(0).Id1, Integer)
        Dim edgB = CType(EdgLst(0).Id2, Integer)
        Dim TnsEdg As New TinEdge
        For Each EdgObj As TinEdge In EdgLst
            ' Consecutive equal pairs only raise the run count. The first mismatch writes out the
            ' finished run and starts a new run of length 1 at the current pair.
            If EdgObj.Id1 = edgA And EdgObj.Id2 = edgB Then
                IntC5 += 1S
            Else
                TnsEdg.Id1 = CType(edgA, Integer)
                TnsEdg.Id2 = CType(edgB, Integer)
                TnsEdg.Int = IIf(IntC5 > 1, True, False)
                _EdgLst.Add(TnsEdg)
                edgA = CType(EdgObj.Id1, Integer)
                edgB = CType(EdgObj.Id2, Integer)
                IntC5 = 1S
            End If
        Next EdgObj
    End Sub
    ''' <summary>
    ''' Copies the given points into the existing list and recomputes the extents from them.
    ''' Triangles are left as they were, so Build should follow before the ids are used again.
    ''' </summary>
    Public Sub SetPoints(TinPts As List(Of Point3d))
        _PntLst.Clear()
        _PntLst.AddRange(TinPts.ToArray)
        _ExtBox = SupExtPoint3d.Extents(_PntLst)
    End Sub
    ''' <summary>
    ''' Copies the triangles into the existing list. Ids are not checked against the point count,
    ''' and the edge cache is not refreshed.
    ''' </summary>
    Public Sub SetTriangleIds(TriLst As List(Of TinTriangle))
        _TriLst.Clear()
        _TriLst.AddRange(TriLst.ToArray)
    End Sub
    Public Sub ShowPrompt(ShoPmt As Boolean)
        _PmtStr = ShoPmt
    End Sub

    ''' <summary>
    ''' Returns display statistics as name/value strings. Point and triangle counts come from
    ''' _PntCnt and _TriCnt, which can differ from the actual list sizes after Build or ConvertGrid.
    ''' The extended statistics from TriangleList.Statistics are added only when ExtPrm is set and
    ''' the surface is valid. Their keys must not repeat the ones added here, because Dictionary.Add
    ''' throws on a duplicate key.
    ''' </summary>
    Public Function StatDict(ExtPrm As Boolean) As Dictionary(Of String, String)
        Dim RetDic As New Dictionary(Of String, String)
        RetDic.Add("SurfaceName", _CurNam)
        RetDic.Add("SurfaceType", "TinSurface")
        RetDic.Add("Description", _DesStr)
        RetDic.Add("RevisionNumber", _RevNum.ToString)
        RetDic.Add("RevisionDate", _DatTim.ToString("F"))
        RetDic.Add("MinNorthing", _ExtBox.MinPoint.Y.ToString("F2"))
        RetDic.Add("MinEasting", _ExtBox.MinPoint.X.ToString("F2"))
        RetDic.Add("MaxNorthing", _ExtBox.MaxPoint.Y.ToString("F2"))
        RetDic.Add("MaxEasting", _ExtBox.MaxPoint.X.ToString("F2"))
        RetDic.Add("MinElevation", _ExtBox.MinPoint.Z.ToString("F2"))
        RetDic.Add("MaxElevation", _ExtBox.MaxPoint.Z.ToString("F2"))
        RetDic.Add("NumberOfPoints", _PntCnt.ToString)
        RetDic.Add("NumberOfTriangles", _TriCnt.ToString)

        If ExtPrm Then
            If _ValSur Then

                Dim TriLst As New List(Of Triangle)
                For Each TriObj As TinTriangle In _TriLst
                    Dim Pnt01 As Point3d = _PntLst(TriObj.Id1)
                    Dim Pnt02 As Point3d = _PntLst(TriObj.Id2)
                    Dim Pnt03 As Point3d = _PntLst(TriObj.Id3)
                    Dim TstTri As New Triangle(Pnt01, Pnt02, Pnt03, 0)
                    TriLst.Add(New Triangle(Pnt01, Pnt02, Pnt03, 0))
                Next TriObj

                Dim TriDic As Dictionary(Of String, String) = TriangleList.Statistics(TriLst)
                For Each KvpObj As KeyValuePair(Of String, String) In TriDic
                    RetDic.Add(KvpObj.Key, KvpObj.Value)
                Next KvpObj

            End If

        End If
        RetDic.Add("CoordSystem", _PrjCod)
        RetDic.Add("LinkedFile", _LnkFil)

        Return RetDic
    End Function

    ''' <summary>
    ''' With MinLen = 0, all triangles are returned. Otherwise, a triangle is left out only when all
    ''' three plan side lengths are ≤ MinLen. For example, with MinLen 2, sides 1, 1.5 and 1.8 are
    ''' dropped, while sides 1, 1.5 and 2.5 are kept.
    ''' </summary>
    Public Function Triangles(Optional MinLen As Double = 0) As List(Of Triangle)
        Dim RetLst As New List(Of Triangle)

        If MinLen = 0 Then
            For Each TriObj As TinTriangle In _TriLst
                Dim Pnt01 As Point3d = _PntLst(TriObj.Id1)
                Dim Pnt02 As Point3d = _PntLst(TriObj.Id2)
                Dim Pnt03 As Point3d = _PntLst(TriObj.Id3)
                RetLst.Add(New Triangle(Pnt01, Pnt02, Pnt03, 0))
            Next
        Else
            For Each TriObj As TinTriangle In _TriLst
                Dim Pnt01 As Point3d = _PntLst(TriObj.Id1)
                Dim Pnt02 As Point3d = _PntLst(TriObj.Id2)
                Dim Pnt03 As Point3d = _PntLst(TriObj.Id3)

                Dim Sid01 As Double = SupExtMath.Distance(Pnt01, Pnt02, False)
                Dim Sid02 As Double = SupExtMath.Distance(Pnt02, Pnt03, False)
                Dim Sid03 As Double = SupExtMath.Distance(Pnt03, Pnt01, False)

                If Not (Sid01 <= MinLen And Sid02 <= MinLen) Or Sid03 > MinLen Then
                    RetLst.Add(New Triangle(Pnt01, Pnt02, Pnt03, 0))
                End If

            Next
        End If


        Return RetLst
    End Function

#End Region

#Region "Private Functions"
    ''' <summary>
    ''' Orders edges by Id1 and then by Id2. This places identical pairs next to each other, which
    ''' the run counting in SetEdges relies on.
    ''' </summary>
    Private Function EdgeComp(EdgOne As TinEdge, EdgTwo As TinEdge) As Integer
        If EdgOne.Id1 < EdgTwo.Id1 Then
            Return -1
        ElseIf EdgOne.Id1 > EdgTwo.Id1 Then
            Return 1
        Else
            If EdgOne.Id2 < EdgTwo.Id2 Then
                Return -1
            ElseIf EdgOne.Id2 > EdgTwo.Id2 Then
                Return 1
            Else
                Return 0
            End If
        End If
    End Function
    ''' <summary>
    ''' Loads the fields from a header. The extents start as a box collapsed on the stored minimum
    ''' corner and are then grown to include the maximum corner, so the result is a proper box even
    ''' if the header's minimum and maximum are swapped.
    ''' </summary>
    Private Sub GetHeader(ByVal UseHed As OldHeader)
        _DesStr = UseHed.DesStr
        _PrjCod = UseHed.PrjCod.ToString
        _DatTim = UseHed.DatTim
        _ExtBox = New Extents3d(New Point3d(UseHed.EasMin, UseHed.NorMin, UseHed.ElvMin), New Point3d(UseHed.EasMin, UseHed.NorMin, UseHed.ElvMin))
        _ExtBox.AddPoint(New Point3d(UseHed.EasMax, UseHed.NorMax, UseHed.ElvMax))
    End Sub
    ''' <summary>
    ''' Fills the given header from the current fields. The project code is converted to an integer
    ''' with GenStrings.ToInteger. The counts come from the actual list sizes, not from _PntCnt or
    ''' _TriCnt.
    ''' </summary>
    Private Sub SetHeader(ByRef UseHed As OldHeader)
        UseHed.CreNam = ""
        UseHed.HdrStr = "MapWorks Surface Tin"
        UseHed.HdrVer = 1
        UseHed.DesStr = _DesStr
        UseHed.PrjCod = DotNetSupp.GenStrings.ToInteger(_PrjCod)
        UseHed.DatTim = _DatTim
        UseHed.EasMin = _ExtBox.MinPoint.X
        UseHed.NorMin = _ExtBox.MinPoint.Y
        UseHed.ElvMin = _ExtBox.MinPoint.Z
        UseHed.EasMax = _ExtBox.MaxPoint.X
        UseHed.NorMax = _ExtBox.MaxPoint.Y
        UseHed.ElvMax = _ExtBox.MaxPoint.Z
        UseHed.NumEdg = _EdgLst.Count
        UseHed.NumPts = _PntLst.Count
        UseHed.NumTri = _TriLst.Count

    End Sub
#End Region

    Public Sub New()
        '   Add any additional code you require to
        '   initialize your class here
    End Sub
    ''' <summary>
    ''' Loads the surface immediately from the drawing entry named by SurKey. A failed load leaves a
    ''' blank, invalid surface without raising an error.
    ''' </summary>
    Public Sub New(SurKey As String)
        '   Add any additional code required to
        '   initialize your class here
        LoadTin(SurKey, False)

    End Sub
End Class
End Namespace
