Option Strict Off
Option Explicit On
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Math
Imports DotNetSupp
Imports TinSupport
Namespace SurfaceModel
''' <summary>
''' This is a regular elevation grid. Node (r, c) lies at _ExtBox.MinPoint plus (c × _CelWid, r ×
''' _CelHgt), and its elevation is _ElvDat(r, c), with row 0 on the south edge. Nodes holding
''' _NulVal are voids and are skipped by reads, contours, faces and volumes.
''' </summary>
Public Class GridSurface

    Private _CurNam As String = ""
    'current surface name

    Private _DesStr As Object = ""
    'description string

    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private _EchRes As Boolean = True
    'echo results flag

    Private _PrjCod As String = ""
    'projection/coordinate code string

    Private _CelWid As Double = 0.0#
    'cell width in map units

    Private _CelHgt As Double = 0.0#
    'cell height (spacing) in map units

    Private _DatTim As Date = Now
    'date and time of last revision

    Private _ExtBox As New Extents3d
    'surface bounding box (read only)

    Private _NumRow As Integer = 0
    'number of rows

    Private _NumCol As Integer = 0
    'number of columns

    Private _NulVal As Double = -32767
    'code value for void data values

    Private _Rotate As Double = 0.0#
    'rotation angle (degrees)

    Private _LnkFil As String = ""
    'linked file path

    Private _ElvDat(,) As Double
    'elevation data

    Private _ValSur As Boolean = False
    'validity flag

    '-----------------------------

    Private Const GrdHdrAid As String = "DSMW_GRIDHEADER"
    'xrecord header app id

    Public Sub ApplyBoundary(BndPts As List(Of Point3d), BndTyp As Integer)

        '-----------------------
        'Purpose:   Applies void to points in or out of boundary

        '   Inputs: BndPts      Boundary closed points list
        '           BndTyp      1: Void data outside boundary
        '                       2: Void data inside boundary

        '-----------------------

        Dim InnPnt As Boolean = False
        'inside point flag

        '-----------------------

        If BndPts Is Nothing Then Exit Sub
        ' Fewer than three points cannot form a polygon, so the grid is left unchanged.
        If BndPts.Count < 3 Then Exit Sub

        '-----------------------

        Dim BndExt As Extents3d = SupExtPoint3d.Extents(BndPts)
        'pline extents

        Dim CurNor As Double = _ExtBox.MinPoint.Y
        'current node northing

        For TmpRow As Integer = 0 To _NumRow - 1 Step 1
            ' Easting starts one cell west because the width is added before each use, which puts
            ' column 0 on MinPoint.X.
            Dim CurEas As Double = _ExtBox.MinPoint.X - _CelWid
            'current node easting
            For TmpCol As Integer = 0 To _NumCol - 1 Step 1
                CurEas += _CelWid
                ' Void nodes are never tested, so a boundary can only remove data, never restore
                ' it.
                If _ElvDat(TmpRow, TmpCol) <> _NulVal Then
                    Dim CurNod As New Point3d(CurEas, CurNor, 0)
                    'current node location
                    InnPnt = SupExtMath.PntInPoly(CurNod, BndExt, BndPts, True)
                    ' Type 1 keeps data inside and type 2 keeps data outside. Any other type
                    ' changes nothing.
                    If BndTyp = 1 And InnPnt = False Then
                        _ElvDat(TmpRow, TmpCol) = _NulVal
                    ElseIf BndTyp = 2 And InnPnt = True Then
                        _ElvDat(TmpRow, TmpCol) = _NulVal
                    End If
                End If
            Next TmpCol
            CurNor += _CelHgt
        Next TmpRow

    End Sub

    Public Sub ApplyBoundaries(BndCol As List(Of KeyValuePair(Of Integer, List(Of Point3d))))

        '-----------------------

        'Purpose:   Applies voids based on polygons

        '-----------------------

        For Each BndPgy As KeyValuePair(Of Integer, List(Of Point3d)) In BndCol
            ' Key is the boundary type and Value the polygon. Voiding depends only on each node's
            ' position, so the result is the same in any list order.
            ApplyBoundary(BndPgy.Value, BndPgy.Key)
        Next BndPgy

    End Sub

    Public Function ApplyInvDist(PntLst As List(Of Point3d), _
                                 SrcRad As Double, _
                                 Optional PowVal As Double = 1.0#) As Boolean

        '-----------------------

        'Purpose:   Applies Inverse Distance:
        '           Must initialize range prior to calling

        '   Inputs: PntLst  Points List
        '           SrcRad  Search radius
        '           PowVal  Inverse Power Value

        '   Output: Function returns True if OK

        '-----------------------

        ApplyInvDist = False    'assume failure

        '-----------------------

        Dim InvTol As Double = 0.01
        'denominator tolerance for coincident points
        '   increase this if running into divide by zero exception

        '-----------------------

        Dim CurEas As Double
        'current grid node easting

        Dim CurNor As Double
        'current grid node northing

        Dim DatSum As Double
        'elevation data sum

        Dim InvSum As Double
        'inverse sum

        Dim ElvVal As Double
        'current elevation value

        Dim VolMin As Double = Double.MaxValue
        'minimum volume

        Dim VolMax As Double = Double.MinValue
        'maximum volume

        '-----------------------

        ProgressInit(ActEdt(), "Applying InvDist:", _NumRow)

        ' The grid counts, box and spacing must already be set by the constructor or SetParms.
        ' Every node tests every point, so the cost grows as rows × columns × points.
        For TmpRow As Integer = 0 To _NumRow - 1 Step 1
            CurNor = _ExtBox.MinPoint.Y + TmpRow * _CelHgt
            For TmpCol As Integer = 0 To _NumCol - 1 Step 1
                CurEas = _ExtBox.MinPoint.X + TmpCol * _CelWid
                DatSum = 0.0#
                InvSum = 0.0#
                ' A node with no point within SrcRad keeps −32767 and is left out of the Z range.
                ElvVal = -32767
                Dim CoiPnt As Boolean = False
                'coincident point flag
                For Each TmpPt As Point3d In PntLst
                    Dim NodDst As Double = SupExtMath.Distance(TmpPt, New Point3d(CurEas, CurNor, 0), False)
                    If NodDst <= SrcRad Then
                        ' A point within InvTol of the node on both axes supplies its Z directly
                        ' and ends the search. Otherwise at least one offset is at least InvTol,
                        ' so DelSqr is at least 0.0001 and the divisor is never zero.
                        If Abs(TmpPt.X - CurEas) < InvTol Then
                            If Abs(TmpPt.Y - CurNor) < InvTol Then
                                ElvVal = TmpPt.Z
                                CoiPnt = True
                                Exit For
                            End If
                        End If
                        Dim DelEas As Double = TmpPt.X - CurEas
                        Dim DelNor As Double = TmpPt.Y - CurNor
                        Dim DelSqr As Double = DelEas * DelEas + DelNor * DelNor
                        ' Raising the squared distance to PowVal / 2 gives distance^PowVal without
                        ' a square root. Example: power 2 with offsets 3 and 4 gives DelSqr 25,
                        ' the same as 5², for a weight of 1/25.
                        Dim PowDst As Double = Math.Pow(DelSqr, PowVal * 0.5)
                        DatSum += TmpPt.Z / PowDst
                        InvSum += 1.0 / PowDst
                    End If
                Next TmpPt
                ' This is the weighted mean of the points in range. Example with power 1: Z 10 at
                ' distance 1 and Z 20 at distance 2 give (10 + 10) / (1 + 0.5) = 13.333.
                If CoiPnt = False And InvSum > 0.0# Then _
                   ElvVal = DatSum / InvSum
                If ElvVal <> -32767 Then
                    VolMin = Min(VolMin, ElvVal)
                    VolMax = Max(VolMax, ElvVal)
                End If
                _ElvDat(TmpRow, TmpCol) = ElvVal
            Next TmpCol
            ProgressBump(ActEdt())
        Next TmpRow

        ProgressStop(ActEdt())

        '-----------------------

        SetMinZ(_ExtBox, VolMin)
        'set base elevation

        SetMaxZ(_ExtBox, VolMax)
        'set top elevation

        _DesStr = "C3DTools Inverse Distance, Power:" & PowVal.ToString
        'description string

        _DatTim = Now
        'date and time

        _ValSur = True
        'set flag
        ApplyInvDist = True

    End Function

    Public Function ApplyTriangle(TriPt1 As Point3d, _
                                  TriPt2 As Point3d, _
                                  TriPt3 As Point3d) As Boolean

        '-----------------------

        'Purpose:   Applies values from single triangle

        '   Inputs: TriPt1      Triangle point one
        '           TriPt2      Triangle point two
        '           TriPt3      Triangle point three

        '   Output  Function returns True if triangle is on surface

        '-----------------------

        ApplyTriangle = False   'assume triangle off-surface

        '-----------------------

        Dim InnPnt As Boolean = False
        'current point in triangle flag

        Dim TriLst As New List(Of Point3d) _
                     From {TriPt1, TriPt2, TriPt3}
        'triangle list

        Dim TriExt As Extents3d = SupExtPoint3d.Extents(TriLst)
        'triangle extents

        '-----------------------

        Dim MinInd As Integer = Row(TriExt.MinPoint.Y, -1)
        ' The triangle extents are widened outward to whole nodes. Indices that fall outside the
        ' grid are skipped below.
        Dim MinCol As Integer = Column(TriExt.MinPoint.X, -1)
        Dim MaxInd As Integer = Row(TriExt.MaxPoint.Y, +1)
        Dim MaxCol As Integer = Column(TriExt.MaxPoint.X, +1)

        Dim CurNor As Double
        'current northing

        Dim CurEas As Double
        'current easting

        For IndNam As Integer = MinInd To MaxInd Step 1
            If IndNam >= 0 And IndNam < _NumRow Then
                CurNor = _ExtBox.MinPoint.Y + IndNam * _CelHgt
                For ColNam As Integer = MinCol To MaxCol Step 1
                    If ColNam >= 0 And ColNam < _NumCol Then
                        CurEas = _ExtBox.MinPoint.X + ColNam * _CelWid
                        InnPnt = False
                        Dim WinSid(2) As Integer
                        'winding side (0 is in-line, 1 is left, -1 is right)
                        Dim TmpPnt As New Point3d(CurEas, CurNor, 0)
                        'current point for tin grid elevation
                        WinSid(0) = SupExtPoint3d.WhichSide(TmpPnt, TriLst(0), TriLst(1))
                        WinSid(1) = SupExtPoint3d.WhichSide(TmpPnt, TriLst(1), TriLst(2))
                        WinSid(2) = SupExtPoint3d.WhichSide(TmpPnt, TriLst(2), TriLst(0))
                        ' Three equal side results mean the node is inside for either vertex
                        ' order, so clockwise and anticlockwise triangles both work. The ElseIf
                        ' also accepts a node lying on the line through any edge.
                        If WinSid(1) = WinSid(0) And WinSid(2) = WinSid(0) Then
                            InnPnt = True
                        ElseIf WinSid(0) = 0 Or WinSid(1) = 0 Or WinSid(2) = 0 Then
                            InnPnt = True
                        End If

                        '-----------------------

                        If InnPnt = True Then
                            Dim TmpStr As New Point3d(CurEas, CurNor, 32500)
                            'test intersection string start
                            Dim TmpEnd As Point3d = New Point3d(CurEas, CurNor, 32000)
                            'test intersection string end
                            Dim TmpImp As New Point3d        'intersection
                            ' Only a positive intersection result writes the node. Otherwise the
                            ' existing value, whether void or from an earlier triangle, is kept.
                            If SupExtMath.RayPlaneIntersect(TmpStr, TmpEnd, _
                                          TriLst(0), TriLst(1), TriLst(2), TmpImp) > 0 Then _
                                _ElvDat(IndNam, ColNam) = TmpImp.Z
                            ' The function reports True when any node falls inside, even if no
                            ' intersection was written.
                            ApplyTriangle = True
                        End If

                    End If
                Next    'next column
            End If
        Next    'next index name

    End Function

    Public Function ApplyTriangulation(TinSur As TinSurface) As Boolean

        '-----------------------
        'Purpose:   Assigns values from triangulated surface

        '   Inputs: TinSur      Triangulated surface

        '   Output: Function returns true if assigned
        '-----------------------

        ApplyTriangulation = False  'assume failure
        'assigned flag

        Dim PntLst As List(Of Point3d) = TinSur.Points
        'point list

        Dim TriLst As List(Of TinTriangle) = TinSur.GetTriangleIds
        'triangle list

        Dim PnTmp1 As Point3d
        'triangle point one

        Dim PnTmp2 As Point3d
        'triangle point two

        Dim PnTmp3 As Point3d
        'triangle point three

        '-----------------------

        ProgressInit(ActEdt(), "Applying Triangulation: ", TriLst.Count)
        'initialize progress meter

        For TriNam As Integer = 0 To TriLst.Count - 1 Step 1
            ' Id1 to Id3 index into TinSur.Points. A node covered by several triangles keeps the
            ' value from the last one applied. Nodes outside every triangle keep their previous
            ' value.
            PnTmp1 = PntLst(TriLst(TriNam).Id1)
            'triangle point one
            PnTmp2 = PntLst(TriLst(TriNam).Id2)
            'triangle point two
            PnTmp3 = PntLst(TriLst(TriNam).Id3)
            'triangle point three
            ApplyTriangle(PnTmp1, PnTmp2, PnTmp3)
            ProgressBump(ActEdt())
        Next

        '-----------------------

        ProgressStop(ActEdt())
        'stop progress meter

        UpdateBounds()
        'update object bounds

        _ValSur = True
        'set flag
        ApplyTriangulation = True

    End Function

    Public ReadOnly Property CelHgt() As Double

        '-----------------------
        'Purpose:   Grid Surface Cell Height (read only)
        '           in map units

        '   Output: Returns cell height value in map unit
        '-----------------------

        Get
            CelHgt = _CelHgt
        End Get

    End Property

    Public ReadOnly Property CelWid() As Double

        '-----------------------
        'Purpose:   Grid Surface Cell Width (read only)
        '           in map units

        '   Output: Returns cell width value in map units
        '-----------------------

        Get
            CelWid = _CelWid
        End Get

    End Property

    Public Function Contours(ConInt As List(Of Double), _
                    Optional BndCol As List(Of KeyValuePair(Of Integer, List(Of Point3d))) = Nothing) _
                    As List(Of List(Of Point3d))

        '-----------------------
        'Purpose:   Computes series of contour polylines from
        '           three dimensional surface with no breaklines

        '   Inputs: ConInt      Contour elevation values
        '           BndCol      Optional list of boundary polygons to crop geometry

        '   Output: Function returns list of contour point lists

        '-----------------------

        Contours = New List(Of List(Of Point3d))
        'contour list

        If ConInt.Count = 0 Then Exit Function

        ' Column i sits at MinPoint.X + i × CelWid and row j at MinPoint.Y + j × CelHgt, so row 0
        ' is the south edge of the grid.
        Dim DatEas(_NumCol - 1) As Double
        'easting data array

        For EasInd As Integer = 0 To _NumCol - 1 Step 1
            DatEas(EasInd) = _ExtBox.MinPoint.X + EasInd * _CelWid
        Next EasInd

        Dim DatNor(_NumRow - 1) As Double
        'northing data array

        For NorInd As Integer = 0 To _NumRow - 1 Step 1
            DatNor(NorInd) = _ExtBox.MinPoint.Y + NorInd * _CelHgt
        Next NorInd

        ' Index 0 is the cell centre and 1–4 are the corners. Values here are heights relative to
        ' the current contour level, not raw elevations.
        Dim ElvDat(5) As Double
        'elevation data array (center cell + four boundary cells)

        Dim EasDat(5) As Double
        'easting data array

        Dim NorDat(5) As Double
        'northing data array

        Dim Sw(5) As Integer
        'switch flags (-1, 0, +1)

        Dim ColInd(4) As Integer
        'column index factor

        Dim RowInd(4) As Integer
        'row index factor

        ColInd(0) = 0 : ColInd(1) = 1 : ColInd(2) = 1 : ColInd(3) = 0
        'loads ColInd array using boundary order

        RowInd(0) = 0 : RowInd(1) = 0 : RowInd(2) = 1 : RowInd(3) = 1
        'loads RowInd array using boundary order

        Dim CntTab(3, 3, 3) As Integer
        'contouring case table indexed by switch flags + 1

        CntTab(0, 0, 0) = 0
        ' The three indices are the sign flags plus one of the current corner, the centre node and
        ' the next corner. Codes 1–3 draw along a triangle edge whose two ends lie on the level.
        ' Codes 4–6 run from the one vertex on the level (corner, centre, next corner) to the
        ' opposite edge. Codes 7–9 cross two edges, and 0 draws nothing.
        CntTab(0, 0, 1) = 0
        CntTab(0, 0, 2) = 8
        CntTab(0, 1, 0) = 0
        CntTab(0, 1, 1) = 2
        CntTab(0, 1, 2) = 5
        CntTab(0, 2, 0) = 7
        CntTab(0, 2, 1) = 6
        CntTab(0, 2, 2) = 9
        CntTab(1, 0, 0) = 0
        CntTab(1, 0, 1) = 3
        CntTab(1, 0, 2) = 4
        CntTab(1, 1, 0) = 1
        CntTab(1, 1, 1) = 3
        CntTab(1, 1, 2) = 1
        CntTab(1, 2, 0) = 4
        CntTab(1, 2, 1) = 3
        CntTab(1, 2, 2) = 0
        CntTab(2, 0, 0) = 9
        CntTab(2, 0, 1) = 6
        CntTab(2, 0, 2) = 7
        CntTab(2, 1, 0) = 5
        CntTab(2, 1, 1) = 2
        CntTab(2, 1, 2) = 0
        CntTab(2, 2, 0) = 8
        CntTab(2, 2, 1) = 0
        CntTab(2, 2, 2) = 0

        Dim SegWrk As New List(Of Segment)
        'segment work collection

        ProgressInit(ActEdt(), "Evaluating: ", _NumRow - 1)
        'initialize progress meter

        For RowNam As Integer = _NumRow - 2 To 0 Step -1

            ' Each cell is taken from its south-west node (RowNam, ColNam), so the last row and
            ' column start no cell.
            For ColNam As Integer = 0 To _NumCol - 2

                '-----------------------

                Dim LowZs As Double     'lowest z-value for specific index
                Dim HigZs As Double     'highest z-value for specific index

                ' The corner minimum and maximum let a cell skip every level at once.
                LowZs = Min(Min(_ElvDat(RowNam, ColNam), _ElvDat(RowNam + 1, ColNam)), _
                            Min(_ElvDat(RowNam, ColNam + 1), _ElvDat(RowNam + 1, ColNam + 1)))

                HigZs = Max(Max(_ElvDat(RowNam, ColNam), _ElvDat(RowNam + 1, ColNam)), _
                            Max(_ElvDat(RowNam, ColNam + 1), _ElvDat(RowNam + 1, ColNam + 1)))

                ' The quick test treats ConInt(0) as the lowest level and the last entry as the
                ' highest, so ConInt must be in ascending order. A cell whose minimum or maximum
                ' equals the void code is skipped. This catches a void corner only while the void
                ' code lies outside the range of real elevations.
                If HigZs >= ConInt(0) And LowZs <= ConInt(ConInt.Count - 1) And _
                   LowZs <> _NulVal And HigZs <> _NulVal Then

                    '-----------------------

                    For ZInd As Integer = 0 To ConInt.Count - 1 Step 1

                        ' The range is half-open. A level equal to the highest corner is not
                        ' contoured in that cell, and a flat cell yields no segments. Example:
                        ' corners 10, 10, 12, 12 give segments for levels 10 and 11 but not 12.
                        If ConInt(ZInd) >= LowZs And ConInt(ZInd) < HigZs Then
                            'intersecting plane is within zrange

                            '-----start of loading boundary data array

                            For PntInd As Integer = 4 To 0 Step -1

                                ' The loop runs from 4 down to 0 so all four corners are loaded
                                ' before node 0 averages them. Counting upward would average
                                ' values left over from the previous cell or level.
                                If PntInd > 0 Then
                                    ' Corner PntInd uses RowInd/ColInd entry PntInd − 1, giving
                                    ' south-west, south-east, north-east, north-west. Walking from
                                    ' 1 to 4 goes round the cell.
                                    ElvDat(PntInd) = _ElvDat(RowNam + RowInd(PntInd - 1), ColNam + ColInd(PntInd - 1)) - ConInt(ZInd)
                                    EasDat(PntInd) = DatEas(ColNam + ColInd(PntInd - 1))
                                    NorDat(PntInd) = DatNor(RowNam + RowInd(PntInd - 1))
                                Else    'node 0 is average of four boundaries
                                    ' The centre is the mean of the four corner offsets. Example:
                                    ' corners −1, 1, 3 and 1 give a centre of 1.
                                    ElvDat(0) = 0.25 * (ElvDat(1) + ElvDat(2) + ElvDat(3) + ElvDat(4))
                                    EasDat(0) = 0.5 * (DatEas(ColNam) + DatEas(ColNam + 1))
                                    NorDat(0) = 0.5 * (DatNor(RowNam) + DatNor(RowNam + 1))
                                End If

                                ' Sw holds the sign of each node against the level: +1 above, −1
                                ' below, 0 exactly on it.
                                Sw(PntInd) = 0 'assume intersecting plane

                                If ElvDat(PntInd) > 0 Then
                                    Sw(PntInd) = 1
                                ElseIf ElvDat(PntInd) < 0 Then
                                    Sw(PntInd) = -1
                                End If

                            Next PntInd

                            '******************* begin contour generation pass ***********************

                            For SetInd As UInteger = 1 To 4 Step 1
                                ' Each cell is split into four triangles, each made of corner
                                ' SetInd, the centre and the next corner. Corner 4 wraps back to
                                ' corner 1.
                                Dim WorkBias As Integer = CInt(SetInd)          'current boundary node
                                Dim WorkNext As Integer = 0                     'center node
                                Dim LastFlag As Integer = CInt(IIf(SetInd <> 4, _
                                         SetInd + 1, 1))                        'next boundary node

                                Dim CntGen As Integer = _
                                CntTab(Sw(WorkBias) + 1, Sw(WorkNext) + 1, Sw(LastFlag) + 1)
                                'contouring case code

                                If CntGen <> 0 Then
                                    '------------------------------

                                    Dim AriBns As Double    'x 'abscissa at starting point
                                    Dim OrdBns As Double    'y 'ordinate at starting point
                                    Dim AriEns As Double    'x 'abscissa at ending point
                                    Dim OrdEns As Double    'y 'ordinate at ending point

                                    Select Case CntGen
                                        ' In codes 1–3 both ends already lie on the level, so node
                                        ' coordinates are used directly.
                                        Case 1
                                            AriBns = EasDat(WorkBias)
                                            OrdBns = NorDat(WorkBias)
                                            AriEns = EasDat(WorkNext)
                                            OrdEns = NorDat(WorkNext)

                                        Case 2
                                            AriBns = EasDat(WorkNext)
                                            OrdBns = NorDat(WorkNext)
                                            AriEns = EasDat(LastFlag)
                                            OrdEns = NorDat(LastFlag)

                                        Case 3
                                            AriBns = EasDat(LastFlag)
                                            OrdBns = NorDat(LastFlag)
                                            AriEns = EasDat(WorkBias)
                                            OrdEns = NorDat(WorkBias)

                                        ' These formulas find the zero point between two nodes by
                                        ' linear interpolation: x = (e2·x1 − e1·x2) / (e2 − e1).
                                        ' Example: e1 = −1 at x1 = 0 and e2 = 3 at x2 = 4 give (0
                                        ' + 4) / 4 = 1. The table only picks an interpolated edge
                                        ' whose two ends have opposite signs, so the divisor is
                                        ' never zero.
                                        Case 4
                                            AriBns = EasDat(WorkBias)
                                            OrdBns = NorDat(WorkBias)
                                            AriEns = (ElvDat(LastFlag) * EasDat(WorkNext) - _
                                            ElvDat(WorkNext) * EasDat(LastFlag)) / _
                                            (ElvDat(LastFlag) - ElvDat(WorkNext))
                                            OrdEns = (ElvDat(LastFlag) * NorDat(WorkNext) - _
                                            ElvDat(WorkNext) * NorDat(LastFlag)) / _
                                            (ElvDat(LastFlag) - ElvDat(WorkNext))

                                        Case 5
                                            AriBns = EasDat(WorkNext)
                                            OrdBns = NorDat(WorkNext)
                                            AriEns = (ElvDat(WorkBias) * EasDat(LastFlag) - _
                                            ElvDat(LastFlag) * EasDat(WorkBias)) / _
                                            (ElvDat(WorkBias) - ElvDat(LastFlag))
                                            OrdEns = (ElvDat(WorkBias) * NorDat(LastFlag) - _
                                            ElvDat(LastFlag) * NorDat(WorkBias)) / _
                                            (ElvDat(WorkBias) - ElvDat(LastFlag))

                                        Case 6
                                            AriBns = EasDat(LastFlag)
                                            OrdBns = NorDat(LastFlag)
                                            AriEns = (ElvDat(WorkNext) * EasDat(WorkBias) - _
                                            ElvDat(WorkBias) * EasDat(WorkNext)) / _
                                            (ElvDat(WorkNext) - ElvDat(WorkBias))
                                            OrdEns = (ElvDat(WorkNext) * NorDat(WorkBias) - _
                                            ElvDat(WorkBias) * NorDat(WorkNext)) / _
                                            (ElvDat(WorkNext) - ElvDat(WorkBias))

                                        Case 7
                                            AriBns = (ElvDat(WorkNext) * EasDat(WorkBias) - _
                                            ElvDat(WorkBias) * EasDat(WorkNext)) / _
                                            (ElvDat(WorkNext) - ElvDat(WorkBias))
                                            OrdBns = (ElvDat(WorkNext) * NorDat(WorkBias) - _
                                            ElvDat(WorkBias) * NorDat(WorkNext)) / _
                                            (ElvDat(WorkNext) - ElvDat(WorkBias))
                                            AriEns = (ElvDat(LastFlag) * EasDat(WorkNext) - _
                                            ElvDat(WorkNext) * EasDat(LastFlag)) / _
                                            (ElvDat(LastFlag) - ElvDat(WorkNext))
                                            OrdEns = (ElvDat(LastFlag) * NorDat(WorkNext) - _
                                            ElvDat(WorkNext) * NorDat(LastFlag)) / _
                                            (ElvDat(LastFlag) - ElvDat(WorkNext))

                                        Case 8
                                            AriBns = (ElvDat(LastFlag) * EasDat(WorkNext) - _
                                            ElvDat(WorkNext) * EasDat(LastFlag)) / _
                                            (ElvDat(LastFlag) - ElvDat(WorkNext))
                                            OrdBns = (ElvDat(LastFlag) * NorDat(WorkNext) - _
                                            ElvDat(WorkNext) * NorDat(LastFlag)) / _
                                            (ElvDat(LastFlag) - ElvDat(WorkNext))
                                            AriEns = (ElvDat(WorkBias) * EasDat(LastFlag) - _
                                            ElvDat(LastFlag) * EasDat(WorkBias)) / _
                                            (ElvDat(WorkBias) - ElvDat(LastFlag))
                                            OrdEns = (ElvDat(WorkBias) * NorDat(LastFlag) - _
                                            ElvDat(LastFlag) * NorDat(WorkBias)) / _
                                            (ElvDat(WorkBias) - ElvDat(LastFlag))

                                        Case 9
                                            AriBns = (ElvDat(WorkBias) * EasDat(LastFlag) - _
                                            ElvDat(LastFlag) * EasDat(WorkBias)) / _
                                            (ElvDat(WorkBias) - ElvDat(LastFlag))
                                            OrdBns = (ElvDat(WorkBias) * NorDat(LastFlag) - _
                                            ElvDat(LastFlag) * NorDat(WorkBias)) / _
                                            (ElvDat(WorkBias) - ElvDat(LastFlag))
                                            AriEns = (ElvDat(WorkNext) * EasDat(WorkBias) - _
                                            ElvDat(WorkBias) * EasDat(WorkNext)) / _
                                            (ElvDat(WorkNext) - ElvDat(WorkBias))
                                            OrdEns = (ElvDat(WorkNext) * NorDat(WorkBias) - _
                                            ElvDat(WorkBias) * NorDat(WorkNext)) / _
                                            (ElvDat(WorkNext) - ElvDat(WorkBias))
                                    End Select

                                    '-----------------------

                                    Dim TmpHms As New Segment      'new contour segment

                                    ' Segment Z is the level itself. TagDbl copies the same
                                    ' Double, so the exact equality used for grouping below
                                    ' matches.
                                    TmpHms.BegPnt = New Point3d(AriBns, OrdBns, ConInt(ZInd))
                                    'segment beginning point

                                    TmpHms.EndPnt = New Point3d(AriEns, OrdEns, ConInt(ZInd))
                                    'segment ending point

                                    TmpHms.TagDbl = ConInt(ZInd)
                                    'segment tagged value (elevation)

                                    SegWrk.Add(TmpHms)
                                    'add segment to work collection

                                End If  'contouring code <> 0
                            Next 'next switch index
                            '******************* end contour generation pass *************************
                        End If  'elevation within grid cell bounds

                        '-----------------------

                    Next ZInd   'next contour value

                End If

            Next ColNam 'next column
            ProgressBump(ActEdt())

        Next RowNam 'next row

        '-----------------------

        ProgressStop(ActEdt())
        'stop progress meter

        If Not BndCol Is Nothing Then
            ' Segments are split at every boundary first, so CleanupBounds receives pieces already
            ' cut at the boundary edges.
            If BndCol.Count > 0 Then
                For Each BndPgy As KeyValuePair(Of Integer, List(Of Point3d)) In BndCol
                    SegmentList.BreakCrossing(SegWrk, BndPgy.Value)
                Next BndPgy
                SegmentList.CleanupBounds(SegWrk, BndCol)
            End If
        End If

        ProgressInit(ActEdt(), "Contouring: ", ConInt.Count)
        'initialize progress meter

        For ZInd As Integer = 0 To ConInt.Count - 1 Step 1
            ' Segments are grouped by exact equality with each level. A repeated value in ConInt
            ' gathers the same segments again.
            Dim TmpHms As New List(Of Segment)
            For Each TmpSeg As Segment In SegWrk
                If TmpSeg.TagDbl = ConInt(ZInd) Then TmpHms.Add(TmpSeg)
            Next TmpSeg
            Contours.AddRange(SegmentList.JoinVectors(TmpHms))
            ProgressBump(ActEdt())
        Next ZInd

        ProgressStop(ActEdt())
        'stop progress meter

    End Function

    Public Property DatTim As Date
        Get
            DatTim = _DatTim
        End Get
        Set(value As Date)
            _DatTim = value
            'date and time of last revision
        End Set
    End Property

    Public Property Description() As String
        '-----------------------
        'Purpose:   Grid Surface Description

        '   Output: Returns string value with trim() method
        '   Input:  Has a string value
        '-----------------------

        Get
            Description = GenStrings.StripTerminator(_DesStr.ToString).Trim
        End Get

        Set(value As String)
            _DesStr = value
        End Set

    End Property

    Public Function DoDrawables() As Integer

        '-----------------------
        'Purpose:   Creates drawable entities from surface

        '   Output: Function returns number of drawables created
        '-----------------------

        DoDrawables = 0
        'assume not drawable

        '-----------------------

        Dim DbsTrn As Transaction = ActDbs.TransactionManager.TopTransaction
        ' This needs a transaction already started by the caller, since new objects are registered
        ' with TopTransaction. There is one block per surface name, and it is emptied on a rerun
        ' so the new geometry replaces the old.
        Dim BlkTbl As BlockTableRecord = BlockRecByName(ActDbs, _CurNam, OpenMode.ForWrite)
        'block table record

        If BlkTbl Is Nothing Then
            BlkTbl = CType(BlockAdd(ActDbs, _CurNam).GetObject(OpenMode.ForWrite), BlockTableRecord)
        Else
            EmptyContents(BlkTbl, Nothing)
        End If
        BlkTbl.Comments = "C3DTools Surface Geometry Block"

        '-----------------------

        Dim LyrObj As ObjectId

        ' All corner tics together count as one drawable.
        If MapDefault.SurDrwBnd = True Then

            LyrObj = LayerAdd(ActDbs, _CurNam & "_BOUNDS", 1)
            'bounds layer objectid

            For Each TmpSeg As Segment In CornerTics(_ExtBox)

                Dim NewObj As ObjectId = AddLine(BlkTbl, TmpSeg.BegPnt, TmpSeg.EndPnt)
                Dim TmpEnt As Line = CType(NewObj.GetObject(OpenMode.ForWrite), Line)
                'temporary bounds entity

                TmpEnt.LayerId = LyrObj

            Next

            DoDrawables += 1
            'add to counter

        End If

        '-----------------------

        If MapDefault.SurDrwTin = True Then

            LyrObj = LayerAdd(ActDbs, _CurNam & "_FACES", 9)
            'faces layer objectid

            For Each TmpQdr As Quadrangle In Quadrangles()

                ' Face vertices follow the Quadrangle order: south-west, north-west, north-east,
                ' south-east.
                Using TmpFac As New Face()

                    TmpFac.SetDatabaseDefaults()

                    TmpFac.SetVertexAt(0, TmpQdr.PointA)
                    TmpFac.SetVertexAt(1, TmpQdr.PointB)
                    TmpFac.SetVertexAt(2, TmpQdr.PointC)
                    TmpFac.SetVertexAt(3, TmpQdr.PointD)

                    TmpFac.LayerId = LyrObj
                    'set layer

                    BlkTbl.AppendEntity(TmpFac)
                    'add drawable to block table record

                    DbsTrn.AddNewlyCreatedDBObject(TmpFac, True)
                    'add to transaction object

                    DoDrawables += 1
                    'add counter

                End Using

            Next TmpQdr

        End If

        '-----------------------

        If MapDefault.SurDrwCon Then

            ' SurDrwInt must be greater than zero for the level loop below to end.
            Dim ConSiz As Single = MapDefault.SurDrwInt
            'contour size
            Dim ConMaj As Single = CType(ConSiz * 5.0#, Single)
            'contour major

            '-----------------------

            Dim ConLst As New List(Of Double)
            'contour elevation list

            Dim BotElv As Double = GenDouble.RoundBy(_ExtBox.MinPoint.Z, -ConSiz)
            'round bottom elevation by contour interval
            Dim TopElv As Double = GenDouble.RoundBy(_ExtBox.MaxPoint.Z, ConSiz)
            'round top elevation by contour interval

            For Offset As Double = BotElv To TopElv Step ConSiz
                ' Levels step from BotElv to TopElv by one contour interval.
                ConLst.Add(Offset)
            Next Offset

            '-----------------------

            Dim MajObj As ObjectId = LayerAdd(ActDbs, _CurNam & "_CONTMAJ", 5)
            Dim MinObj As ObjectId = LayerAdd(ActDbs, _CurNam & "_CONTMIN", 8)
            'layer objectids

            Dim CtrLst As List(Of List(Of Point3d)) = Contours(ConLst, Nothing)
            'contour list

            For Each ContainerItem As List(Of Point3d) In CtrLst

                ' Rounding to three decimals before Mod removes floating drift. A level is major
                ' when it is a multiple of five intervals. Example: interval 2 gives a major
                ' spacing of 10, so 30 mod 10 = 0 is major and 32 mod 10 = 2 is minor.
                Dim Elevat As Double = Round(ContainerItem.Item(0).Z, 3)
                Dim ElvMod As Double = Elevat Mod ConMaj 'micro differences only

                Dim Lay3Ds As ObjectId = CType(IIf(Abs(ElvMod) < 0.0001, MajObj, MinObj), ObjectId)
                'contour layer objectid

                Using CnrPly As New Polyline()

                    CnrPly.SetDatabaseDefaults()
                    CnrPly.LayerId = CType(IIf(Abs(ElvMod) < 0.0001, MajObj, MinObj), ObjectId)
                    CnrPly.ColorIndex = CInt(IIf(Abs(ElvMod) < 0.0001, MapDefault.SurColMaj, MapDefault.SurColMin))
                    CnrPly.Elevation = Elevat

                    CnrPly.Plinegen = True  'set polyline generation flag

                    For Each FvePnt As Point3d In ContainerItem
                        ' Vertices are flattened to 2D, and the height is carried by the polyline
                        ' Elevation.
                        CnrPly.AddVertexAt(CnrPly.NumberOfVertices, SupExtPoint3d.To2D(FvePnt), 0, 0, 0)
                    Next FvePnt

                    BlkTbl.AppendEntity(CnrPly)
                    'add drawable to block table record

                    DbsTrn.AddNewlyCreatedDBObject(CnrPly, True)
                    'add to transaction object

                    DoDrawables += 1
                    'add counter

                End Using   'next contour

            Next  'next contour level

        End If

        '-----------------------

        If DoDrawables > 0 Then
            ' The reference is inserted at the origin because the block geometry is already in
            ' world coordinates.
            Dim ActSpc As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
            'active space
            Dim BkRId As New Point3d
            'location
            Dim BkRef As New BlockReference(BkRId, BlkTbl.ObjectId)
            'block reference
            BkRef.SetDatabaseDefaults()
            'set database defaults

            ActSpc.AppendEntity(BkRef)
            'append block reference to model space
            DbsTrn.AddNewlyCreatedDBObject(BkRef, True)
            'add to transactions
        End If

        '-----------------------

    End Function

    Public Property EchoOutput As Boolean
        Get
            EchoOutput = _EchRes
            'echo results to command line flag
        End Get

        Set(value As Boolean)
            _EchRes = value
            'echo results to command line flag
        End Set
    End Property

    ''' <summary>
    ''' Off-surface points return the literal −32767, whatever _NulVal holds. A point inside the box
    ''' can also return a stored void value.
    ''' </summary>
    Public Function ElevationAt(ChkPnt As Point3d) As Double

        '-----------------------
        'Purpose:   Returns elevation at user selected point

        ' Argument: ChkPnt   Selected point

        'Output     Function returns elevation as double if
        '           surface contains point
        '           Function returns -32767 if off-surface
        '-----------------------

        ElevationAt = -32767.0#
        'assume invalid

        Dim MinInd As Integer   'minimum row index
        Dim MinCol As Integer   'minimum column index
        Dim MaxInd As Integer   'maximum row index
        Dim MaxCol As Integer   'maximum column index

        Dim MinPnt As Point3d   'minimum point
        Dim MaxPnt As Point3d   'maximum point

        Dim LftBtm As Point3d   'left bottom
        Dim RgtBtm As Point3d   'right bottom
        Dim RgtTop As Point3d   'right top
        Dim LftTop As Point3d   'left top

        Dim TriOne As Triangle
        'first triangle
        Dim TriTwo As Triangle
        'second triangle
        Dim TriUse As Triangle
        'use triangle

        '-----------------------

        If SupExtExtents3d.Encloses(_ExtBox, ChkPnt, True) = True Then

            ' Low and high indices bracket the point. Equal pairs mean the point lies on a grid
            ' line.
            MinInd = Row(ChkPnt.Y, -1)
            MinCol = Column(ChkPnt.X, -1)
            MaxInd = Row(ChkPnt.Y, +1)
            MaxCol = Column(ChkPnt.X, +1)

            If MinInd.Equals(MaxInd) = True And MinCol.Equals(MaxCol) = True Then
                ' A point exactly on a node returns the stored value, void code included.
                ElevationAt = _ElvDat(MinInd, MinCol)
            ElseIf MinInd.Equals(MaxInd) = True Then
                'same row
                MinPnt = NodeLocation(MinInd, MinCol)
                MaxPnt = NodeLocation(MinInd, MaxCol)
                ' On a single grid line, the height is interpolated between the two neighbouring
                ' nodes.
                ElevationAt = SupExtPoint3d.PntElevOnLine(MinPnt, MaxPnt, ChkPnt)
            ElseIf MinCol.Equals(MaxCol) = True Then
                'same column
                MinPnt = NodeLocation(MinInd, MinCol)
                MaxPnt = NodeLocation(MaxInd, MinCol)
                ElevationAt = SupExtPoint3d.PntElevOnLine(MinPnt, MaxPnt, ChkPnt)
            Else    'triangulate
                ' The cell is split along the diagonal from (MinInd, MinCol) to (MaxInd, MaxCol),
                ' and both triangles share that diagonal.
                LftBtm = NodeLocation(MinInd, MinCol)
                'left bottom corner point
                RgtBtm = NodeLocation(MaxInd, MinCol)
                'right bottom corner point
                RgtTop = NodeLocation(MaxInd, MaxCol)
                'right top corner point
                LftTop = NodeLocation(MinInd, MaxCol)
                'left top corner point

                TriOne = New Triangle(LftBtm, RgtBtm, RgtTop, 0)
                'left triangle
                TriTwo = New Triangle(LftBtm, RgtTop, LftTop, 0)
                'right triangle

                TriUse = CType(IIf(TriOne.Encloses(ChkPnt, False), TriOne, TriTwo), Triangle)
                'use triangle

                If SupExtPoint3d.Elevations(TriUse.Points).Contains(_NulVal) = False Then
                    'no null values found

                    Dim TmpStr As New Point3d(ChkPnt.X, ChkPnt.Y, 32500)
                    'test intersection string start
                    Dim TmpEnd As Point3d = New Point3d(ChkPnt.X, ChkPnt.Y, 32000)
                    'test intersection string end
                    Dim TmpImp As New Point3d        'intersection

                    ' The vertical test line from Z 32500 to 32000 only sets the direction. The
                    ' result is replaced only when RayPlaneIntersect reports a positive value.
                    If SupExtMath.RayPlaneIntersect(TmpStr, TmpEnd, _
                                                    TriUse.PointA, TriUse.PointB, _
                                                    TriUse.PointC, TmpImp) > 0 Then _
                        ElevationAt = TmpImp.Z

                End If

            End If

        End If

    End Function

    Public Function ElevationAt(RowInd As Integer, ColInd As Integer) As Double

        '-----------------------
        'Purpose:   Returns elevation at RowInd, ColInd

        ' Argument: RowInd   Row index
        '           ColInd   Column index

        'Output     Function returns stored elevation value
        '-----------------------

        Return _ElvDat(RowInd, ColInd)

    End Function

    Public ReadOnly Property Extents As Extents3d
        Get
            Extents = _ExtBox
        End Get
    End Property

    Public Function GetPoints() As List(Of Point3d)

        '-----------------------
        'Purpose:   Returns three dimensional points list

        '           Ignores points where elevation = _NulVal

        'Output     Function returns point list
        '-----------------------

        GetPoints = New List(Of Point3d)
        'point list

        '-----------------------

        For IndNam As Long = 0 To _NumRow - 1 Step 1
            Dim CurNor As Double = _ExtBox.MinPoint.Y + IndNam * _CelHgt
            'current northing
            For ColNam As Long = 0 To _NumCol - 1 Step 1
                If _ElvDat(IndNam, ColNam) <> _NulVal Then
                    Dim CurEas As Double = _ExtBox.MinPoint.X + ColNam * _CelWid
                    'current easting
                    GetPoints.Add(New Point3d(CurEas, CurNor, _ElvDat(IndNam, ColNam)))
                End If
            Next ColNam
        Next IndNam

    End Function

    Public Function GetPoints(ExtBox As Extents3d) As List(Of Point3d)

        '-----------------------
        'Purpose:   Returns three dimensional points list
        '           Ignores points where elevation = _NulVal
        '           Ignores points outside of ExtBox

        ' Argument: ExtBox   Input bounding box

        'Output     Function returns point list within
        '           the bounding box
        '-----------------------

        GetPoints = New List(Of Point3d)
        'point list

        '-----------------------

        For IndNam As Long = 0 To _NumRow - 1 Step 1
            Dim CurNor As Double = _ExtBox.MinPoint.Y + IndNam * _CelHgt
            'current northing
            For ColNam As Long = 0 To _NumCol - 1 Step 1
                ' Node positions come from the surface box, and the argument box only filters
                ' them.
                If _ElvDat(IndNam, ColNam) <> _NulVal Then
                    Dim CurEas As Double = _ExtBox.MinPoint.X + ColNam * _CelWid
                    'current easting
                    Dim TmpPnt As New Point3d(CurEas, CurNor, _ElvDat(IndNam, ColNam))
                    'current point
                    If SupExtExtents3d.Encloses(ExtBox, TmpPnt, True) = True Then
                        GetPoints.Add(New Point3d(CurEas, CurNor, _ElvDat(IndNam, ColNam)))
                    End If
                End If
            Next ColNam
        Next IndNam

    End Function

    Public Function Intersection(PriPnt As Point3d, SecPnt As Point3d) As Point3d

        '-----------------------
        'Purpose:   Intersection of segment with surface

        '   Inputs: PriPnt      Segment start point
        '           SecPnt      Segment end point

        'Output     Function returns the origin point
        '-----------------------

        Intersection = Point3d.Origin

    End Function

    Public Property IsValid As Boolean

        '-----------------------
        'Purpose:   Surface validity

        'Output     Returns flag True if surface data is valid
        'Input      Set to true to indicate surface data is valid
        '-----------------------

        Get
            IsValid = _ValSur
        End Get

        Set(value As Boolean)
            _ValSur = value
        End Set

    End Property

    Public Function LoadFile(FilNam As String) As Boolean

        '-----------------------
        'Purpose:   Reads grid surface file and assigns values

        '   Inputs: FilNam      Grid file path name

        '   Output: Function returns true if read properly
        '-----------------------

        Dim GrdHed As New GridSupport.GridHeader
        'grid header blackbox

        Dim DatBuf(,) As Double = Nothing
        'data array

        '-----------------------

        EchoString(ActEdt(), "DS> Importing File ... ", False)
        ' DoEvents lets the command line repaint before the read blocks.
        GenSystem.DoEvents()

        '-----------------------

        LoadFile = ComSurFileIO.ReadGridFile(FilNam, GrdHed, DatBuf, False)
        'read header and array

        If LoadFile = True Then
            ' The header must be transferred first because it sets the counts, spacing and box
            ' that the data relies on.
            HeaderGet(GrdHed)
            ' Clone gives the surface its own array, so later edits do not touch DatBuf.
            _ElvDat = CType(DatBuf.Clone, Double(,))
            _ValSur = True
            'set validity flag (surface has data)
        End If

        '-----------------------

        EchoString(ActEdt(), "DS> Importing File ... Done.", True)
        GenSystem.DoEvents()

    End Function

    Public Function LoadGrid(KeyNam As String) As Boolean

        '-----------------------
        'Purpose:   Attempts to read grid surface
        '           from active drawing or linked file

        '   Inputs: KeyNam      Named dictionary xrecord key name

        'Output     Function returns True if successful, otherwise false
        '-----------------------

        LoadGrid = False        'assume failure

        ' Keys look like "GRD[name]EMB" or "GRD[name]LNK". The last three characters choose
        ' embedded or linked data, and the surface name is the text between the brackets.
        If KeyNam.IsValid Then  'valid key string
            Dim Cd3Obj As DBDictionary = CType(ActDbs.NamedObjectsDictionaryId.GetObject(OpenMode.ForRead), DBDictionary)
            'named object dictionary
            If Cd3Obj.Contains("C3DTools") Then
                'dictionary exists
                Dim Cd3Dic As DBDictionary = CType(Cd3Obj.GetAt("C3DTools").GetObject(OpenMode.ForRead), DBDictionary)
                'tool dictionary
                Select Case Right(KeyNam, 3)
                    Case "EMB"
                        'embedded key
                        Dim TmrStr As Date = Now
                        'timer start
                        EchoString(ActEdt(), "DS> Reading GRID from Drawing ... ", False)
                        Dim EasMin As Double
                        'min easting
                        Dim NorMin As Double
                        'min northing
                        Dim ElvMin As Double
                        'min elevation
                        Dim EasMax As Double
                        'max easting
                        Dim NorMax As Double
                        'max northing
                        Dim ElvMax As Double
                        'max elevation
                        Using TmpXrc As Xrecord = CType(Cd3Dic.GetAt(KeyNam).GetObject(OpenMode.ForRead), Xrecord)
                            ' Header entries are read by position and must match the order
                            ' SaveGrid writes them. 0 is the app name, 1 the version, 2 the
                            ' description, 3 the projection, 4 the timestamp, 5–7 the minimum
                            ' corner, 8–10 the maximum corner, 11 rows, 12 columns, 13 cell width,
                            ' 14 cell height, 15 rotation and 16 the void code.
                            Dim HdrBuf As Array = TmpXrc.GetXDataForApplication(GrdHdrAid).AsArray
                            'header array
                            _CurNam = GenStrings.Extract(KeyNam, "[", "]")
                            'surface name
                            _DesStr = HdrBuf(2).Value
                            'description
                            _PrjCod = CStr(HdrBuf(3).Value)
                            ' The timestamp is the yyyyMMddHHmmss text written by SaveGrid.
                            ' Characters 0–3 are the year, 4–5 the month, 6–7 the day, 8–9 the
                            ' hour, 10–11 the minute and 12–13 the second. Option Strict Off
                            ' converts each substring to an integer.
                            _DatTim = New Date(HdrBuf(4).Value.ToString.Substring(0, 4), _
                                               HdrBuf(4).Value.ToString.Substring(4, 2), _
                                               HdrBuf(4).Value.ToString.Substring(6, 2), _
                                               HdrBuf(4).Value.ToString.Substring(8, 2), _
                                               HdrBuf(4).Value.ToString.Substring(10, 2), _
                                               HdrBuf(4).Value.ToString.Substring(12, 2))
                            'date time string

                            EasMin = CType(HdrBuf(5).Value, Double)
                            NorMin = CType(HdrBuf(6).Value, Double)
                            ElvMin = CType(HdrBuf(7).Value, Double)
                            EasMax = CType(HdrBuf(8).Value, Double)
                            NorMax = CType(HdrBuf(9).Value, Double)
                            ElvMax = CType(HdrBuf(10).Value, Double)
                            ' The row and column counts must be read before the elevation array is
                            ' allocated below.
                            _NumRow = CType(HdrBuf(11).Value, Integer)
                            _NumCol = CType(HdrBuf(12).Value, Integer)
                            _CelWid = CType(HdrBuf(13).Value, Double)
                            _CelHgt = CType(HdrBuf(14).Value, Double)
                            _Rotate = CType(HdrBuf(15).Value, Double)
                            _NulVal = CType(HdrBuf(16).Value, Double)
                            '-----------------------
                            Dim NodNum As Integer = 1
                            'node number
                            Dim ColNam As Integer
                            'column name
                            Dim RowNam As Integer
                            'row name
                            Dim DatBuf As Array = TmpXrc.Data.AsArray
                            'data array
                            _ElvDat = New Double(_NumRow - 1, _NumCol - 1) {}
                            ' Entry 0 of the data is the "GRDDAT1" marker, so node values start at
                            ' index 1, stored row by row from the south row. Example with 3
                            ' columns: row 0 reads entries 1–3 and row 1 reads entries 4–6.
                            For RowNam = 0 To _NumRow - 1 Step 1
                                For ColNam = 0 To _NumCol - 1 Step 1
                                    _ElvDat(RowNam, ColNam) = DatBuf(NodNum + ColNam).Value
                                Next ColNam
                                NodNum += _NumCol
                            Next RowNam
                            '-----------------------
                        End Using
                        Dim MinPnt As New Point3d(EasMin, NorMin, ElvMin)
                        Dim MaxPnt As New Point3d(EasMax, NorMax, ElvMax)
                        _ExtBox = New Extents3d(MinPnt, MaxPnt)
                        ' An empty link path marks the surface as embedded in the drawing.
                        _LnkFil = ""
                        _ValSur = True
                        'validated
                        Dim TmpSec As String
                        TmpSec = Now.Subtract(TmrStr).TotalSeconds.ToString("0.000")
                        'timer stop
                        EchoString(ActEdt(), "DS> Reading GRID from Drawing ... " & TmpSec & " Seconds.", True)
                        '-----------------------
                    Case "LNK"
                        Dim LnkPth As String = ""
                        'link path
                        Using TmpXrc As Xrecord = CType(Cd3Dic.GetAt(KeyNam).GetObject(OpenMode.ForRead), Xrecord)
                            Dim ResBuf As ResultBuffer = TmpXrc.Data
                            ' Entry 0 is the "GRDLNK1" marker and entry 1 is the path, the layout
                            ' SaveLink writes.
                            LnkPth = ResBuf.AsArray(1).Value.ToString
                            ResBuf.Dispose()
                        End Using
                        ' A relative link is resolved against the folder of the current drawing.
                        If GenSystem.IsRelativeName(LnkPth) = True Then
                            LnkPth = GenSystem.GetRelativeRev(DwgFull(ActEdt()), LnkPth)
                        End If
                        If IO.File.Exists(LnkPth) = True Then
                            ' When LoadFile succeeds, its header transfer replaces _DatTim with
                            ' the file header's value. The write time set here remains only if the
                            ' read fails.
                            _DatTim = IO.Directory.GetLastWriteTime(LnkPth)
                            If LoadFile(LnkPth) = True Then
                                _LnkFil = LnkPth
                                _ValSur = True
                            End If
                        End If
                End Select
            End If
        End If

        '-----------------------

        'validity property is false upon failure, true upon success
        LoadGrid = _ValSur

    End Function

    Public Property LinkFile As String
        Get
            LinkFile = _LnkFil
            'linked file name
        End Get

        Set(value As String)
            _LnkFil = value
            'linked file name
        End Set

    End Property

    Public ReadOnly Property MeanElevation() As Double

        '-----------------------
        'Purpose:      Calculates mean elevation of surface

        ' Output:      Function returns elevation average
        '-----------------------

        Get

            Dim ElvLst As List(Of Double) = New List(Of Double)
            'elevation list

            For RowNam As Integer = 0 To _NumRow - 1 Step 1
                For ColNam As Integer = 0 To _NumCol - 1 Step 1
                    ' Void nodes are left out of the mean.
                    If _ElvDat(RowNam, ColNam).Equals(_NulVal) = False Then
                        ElvLst.Add(_ElvDat(RowNam, ColNam))
                    End If
                Next ColNam
            Next RowNam

            MeanElevation = GenDouble.Average(ElvLst)

        End Get
    End Property

    Public Property Name() As String
        '-----------------------
        'Purpose:   Grid Surface Name (main identifier)

        '   Output: Returns string value
        '   Input:  Has a string value
        '-----------------------

        Get
            Name = _CurNam
        End Get

        Set(value As String)
            _CurNam = value
        End Set

    End Property

    Sub New()

        '-----------------------

        MyBase.New()

        '-----------------------

    End Sub

    Sub New(SurNam As String, BoxExt As Extents3d, TarSiz As Double)

        '-----------------------
        'Purpose:   Creates new Grid Surface given surface name,
        '           bounding box and cell size

        '   Inputs: SurNam      Surface name
        '           BoxExt      Bounding box extents
        '           TarSiz      Target cell size in map units

        '-----------------------

        MyBase.New()

        _CurNam = SurNam

        ' The division result is rounded to the nearest integer (even on ties), and one is added
        ' for the far edge node. Example: height 100 and size 10 give 11 rows, while 95 / 10 + 1 =
        ' 10.5 rounds to 10.
        _NumRow = CType(Height(BoxExt) / TarSiz + 1.0#, Integer)
        'number of rows

        _NumCol = CType(Width(BoxExt) / TarSiz + 1.0#, Integer)
        'number of columns

        _CelHgt = TarSiz
        'cell height (spacing) in currently used file units
        _CelWid = TarSiz
        'cell width (spacing) in currently used file units

        '-----------------------

        Dim BotNor As Double = SupExtExtents3d.Center(BoxExt).Y - _NumRow * TarSiz * 0.5
        'bottom northing

        Dim TopNor As Double = SupExtExtents3d.Center(BoxExt).Y + _NumRow * TarSiz * 0.5
        'top northing

        Dim LftEas As Double = SupExtExtents3d.Center(BoxExt).X - _NumCol * TarSiz * 0.5
        'left easting

        Dim RgtEas As Double = SupExtExtents3d.Center(BoxExt).X + _NumCol * TarSiz * 0.5
        'right easting

        Dim MinPnt As New Point3d(LftEas, BotNor, BoxExt.MinPoint.Z)
        Dim MaxPnt As New Point3d(RgtEas, TopNor, BoxExt.MaxPoint.Z)
        ' The box is centred on the input centre and spans count × TarSiz. Example: 11 rows of 10
        ' give a height of 110, from centre − 55 to centre + 55.
        _ExtBox = New Extents3d(MinPnt, MaxPnt)
        'new extents

        '-----------------------

        _NulVal = CType(-32767, Double)
        'initialize to null

        ReDim _ElvDat(_NumRow - 1, _NumCol - 1)
        'dimension array

        For TmpRow As Integer = 0 To _NumRow - 1 Step 1
            For TmpCol As Integer = 0 To _NumCol - 1 Step 1
                ' Every node starts void, so later fills only change the nodes they cover.
                _ElvDat(TmpRow, TmpCol) = _NulVal
            Next TmpCol
        Next TmpRow

    End Sub

    Public ReadOnly Property NulVal As Double
        Get
            NulVal = _NulVal
        End Get
    End Property

    ' number of columns
    Public ReadOnly Property NumCol As Integer
        Get
            NumCol = _NumCol
        End Get
    End Property

    ' number of rows
    Public ReadOnly Property NumRow As Integer
        Get
            NumRow = _NumRow
        End Get
    End Property


    Public Property PrjCod() As String

        '-----------------------
        'Purpose:   Surface projection/coordinate code

        '   Output: Returns string value
        '   Input:  Has a string variable as value
        '-----------------------

        Get
            PrjCod = _PrjCod
        End Get

        Set(value As String)
            _PrjCod = value
        End Set

    End Property

    Public Function Quadrangles() As List(Of Quadrangle)

        '-----------------------
        'Purpose:   Returns grid cells whose four corners
        '           all hold valid elevations

        'Output     Function returns quadrangle list
        '-----------------------

        Quadrangles = New List(Of Quadrangle)
        'quadrangle list

        '-----------------------

        Dim BotNor As Double = _ExtBox.MinPoint.Y
        'start northing

        For IndNam As Integer = 0 To _NumRow - 2 Step 1
            Dim LftEas As Double = _ExtBox.MinPoint.X
            'start easting
            For ColNam As Integer = 0 To _NumCol - 2 Step 1

                ' A cell is kept only when all four corners hold data. Corners are ordered
                ' south-west, north-west, north-east, south-east.
                If _ElvDat(IndNam, ColNam) <> _NulVal Then
                    If _ElvDat(IndNam + 1, ColNam) <> _NulVal Then
                        If _ElvDat(IndNam + 1, ColNam + 1) <> _NulVal Then
                            If _ElvDat(IndNam, ColNam + 1) <> _NulVal Then
                                Dim BotLft As New Point3d(LftEas, BotNor, _ElvDat(IndNam, ColNam))
                                Dim TopLft As New Point3d(LftEas, BotNor + _CelHgt, _ElvDat(IndNam + 1, ColNam))
                                Dim TopRgt As New Point3d(LftEas + _CelWid, BotNor + _CelHgt, _ElvDat(IndNam + 1, ColNam + 1))
                                Dim BotRgt As New Point3d(LftEas + _CelWid, BotNor, _ElvDat(IndNam, ColNam + 1))
                                Quadrangles.Add(New Quadrangle(BotLft, TopLft, TopRgt, BotRgt))
                            End If
                        End If
                    End If
                End If
                ' The running easting and northing advance for skipped cells too, so positions
                ' stay aligned with the indices.
                LftEas += _CelWid
            Next ColNam
            BotNor += _CelHgt
        Next IndNam

    End Function

    Public ReadOnly Property Rotation As Double
        Get
            Rotation = _Rotate
            'rotation angle in degrees
        End Get
    End Property

    Public Function SaveFile(FilNam As String, Optional FilOpt As Integer = 0) As Boolean

        '-----------------------
        'Purpose:   Writes grid surface to file

        '  Inputs:  FilNam      Grid file path name
        '           FilOpt      Export options

        '   Output: Function returns true if written
        '-----------------------

        SaveFile = False 'assume failure

        '-----------------------

        If _ValSur = True Then  'Valid surface, proceed with save
            ' Only a surface marked valid is written. Otherwise the function returns False without
            ' touching the file.
            Dim GriFil As New GridFile
            'grid surface file object

            With GriFil
                '-----------------------
                'binary items
                .CellHeight = _CelHgt
                .CellWidth = _CelWid
                .Creator = "AlreMex MapWorks"
                .DateTime = _DatTim
                .Description = CStr(_DesStr)
                .EchoOutput = _EchRes
                .MinPoint = _ExtBox.MinPoint
                .MaxPoint = _ExtBox.MaxPoint
                .NullValue = _NulVal
                .ColumnCount = _NumCol
                .RowCount = _NumRow
                '-----------------------
                'text items required by text file
                .ProjectCode = _PrjCod
                .Rotation = _Rotate
                '-----------------------

                .Elevations = _ElvDat
                'set data array

                .Export(FilNam, FilOpt)
                'export file option

            End With

            GriFil = Nothing
            'release instance

            SaveFile = True

            '-----------------------
        End If

    End Function

    Public Function SaveGrid(SurNam As String) As Boolean

        '-----------------------
        'Purpose:   Saves grid to drawing

        '   Output: Function returns true if successful, otherwise false
        '-----------------------

        SaveGrid = False 'assume failure

        '-----------------------

        If _ValSur = True And SurNam.IsValid Then

            '-----------------------
            Dim TmrStr As Date = Now
            'timer start

            EchoString(ActEdt(), "DS> Saving GRID in Drawing ... ", False)
            GenSystem.DoEvents()
            '-----------------------

            Dim HedBuf As New ResultBuffer
            ' The header goes into XData under GrdHdrAid, and node values go into the xrecord
            ' data. LoadGrid reads both by position, so the order of these Add calls is part of
            ' the stored format. The date is written as yyyyMMddHHmmss, the form LoadGrid slices
            ' back apart.
            HedBuf.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, GrdHdrAid))
            'add appid
            HedBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "1.0"))
            'add version
            HedBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, _DesStr.Trim))
            'add description
            HedBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, _PrjCod))
            'add projection
            HedBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, _DatTim.ToString("yyyyMMddHHmmss")))
            'add date and time
            HedBuf.Add(New TypedValue(DxfCode.ExtendedDataReal, _ExtBox.MinPoint.X))
            HedBuf.Add(New TypedValue(DxfCode.ExtendedDataReal, _ExtBox.MinPoint.Y))
            HedBuf.Add(New TypedValue(DxfCode.ExtendedDataReal, _ExtBox.MinPoint.Z))
            'add minimum point
            HedBuf.Add(New TypedValue(DxfCode.ExtendedDataReal, _ExtBox.MaxPoint.X))
            HedBuf.Add(New TypedValue(DxfCode.ExtendedDataReal, _ExtBox.MaxPoint.Y))
            HedBuf.Add(New TypedValue(DxfCode.ExtendedDataReal, _ExtBox.MaxPoint.Z))
            'add maximum point
            HedBuf.Add(New TypedValue(DxfCode.ExtendedDataInteger32, _NumRow))
            HedBuf.Add(New TypedValue(DxfCode.ExtendedDataInteger32, _NumCol))
            HedBuf.Add(New TypedValue(DxfCode.ExtendedDataReal, _CelWid))
            HedBuf.Add(New TypedValue(DxfCode.ExtendedDataReal, _CelHgt))
            HedBuf.Add(New TypedValue(DxfCode.ExtendedDataReal, _Rotate))
            HedBuf.Add(New TypedValue(DxfCode.ExtendedDataReal, _NulVal))
            '-----------------------------
            Dim NumTot As Integer = _NumRow * NumCol
            'number of total values
            Dim NodLst As List(Of TypedValue) = New List(Of TypedValue)(NumTot)
            'node data list
            NodLst.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "GRDDAT1"))
            'flag elevation data
            For TmpRow As Integer = 0 To _NumRow - 1 Step 1
                For TmpCol As Integer = 0 To _NumCol - 1 Step 1
                    ' Nodes are written row by row, south row first, after the "GRDDAT1" marker.
                    ' The key is "GRD[SurNam]EMB", which LoadGrid splits back into the name and
                    ' the EMB suffix.
                    NodLst.Add(New TypedValue(DxfCode.ExtendedDataReal, _ElvDat(TmpRow, TmpCol)))
                Next TmpCol
            Next TmpRow
            '-----------------------------
            RegAppAdd(ActDbs, GrdHdrAid)
            'add regapp to drawing
            Dim EmbNam As String = "GRD[" & SurNam & "]EMB"
            'embedded grid dictionary key name
            Dim XDcObj As ObjectId = SupExtDatabase.XRecordSet(ActDbs, "C3DTools", EmbNam, _
                                                  New ResultBuffer(NodLst.ToArray))
            'add or get xrecord data

            Dim CurXrc As Xrecord = CType(XDcObj.GetObject(OpenMode.ForWrite), Xrecord)
            'xrecord object

            CurXrc.Data = New ResultBuffer(NodLst.ToArray)
            ' XData can only be attached once its application name is registered in the drawing,
            ' which RegAppAdd does above.
            CurXrc.XData = HedBuf

            Dim TmpSec As String = Now.Subtract(TmrStr).TotalSeconds.ToString("0.000")
            'timer stop

            EchoString(ActEdt(), "DS> Saving GRID from Drawing ... " & TmpSec & " Seconds.", True)

            SaveGrid = True
        End If

    End Function

    Public Function SaveLink(FilNam As String) As Boolean

        '-----------------------
        'Purpose:   Defines link in Drawing

        Dim RelPth As String = GenSystem.GetRelativePath(DwgFull(ActEdt()), FilNam)
        ' The link key uses the file name without extension. Links to files with the same name in
        ' different folders therefore share one key.
        Dim GrdNam As String = IO.Path.GetFileNameWithoutExtension(FilNam)
        Dim HdrBuf As New ResultBuffer
        ' The marker goes at entry 0 and the path at entry 1, the positions LoadGrid reads.
        HdrBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "GRDLNK1"))
        'add version
        HdrBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, RelPth))
        'add filepath
        Dim LnkNam As String = "GRD[" & GrdNam & "]LNK"
        'linked key name
        SupExtDatabase.XRecordSet(ActDbs, "C3DTools", LnkNam, HdrBuf)
        'add or get xrecord data
        HdrBuf.Dispose()
        '-----------------------
        SaveLink = True
    End Function

    Public Sub SetNull(Optional NulVal As Double = -32767.0#)

        '-----------------------
        'Purpose:   Sets null (void) value and fills
        '           the data array with it

        '   Input:  NulVal      Double parameter to set as null
        '-----------------------

        _NulVal = NulVal
        'update value

        ReDim _ElvDat(_NumRow - 1, _NumCol - 1)
        'dimension array

        For TmpRow As Integer = 0 To _NumRow - 1 Step 1
            ' ReDim without Preserve drops the old data, so every node ends up holding the void
            ' code.
            For TmpCol As Integer = 0 To _NumCol - 1 Step 1
                _ElvDat(TmpRow, TmpCol) = _NulVal
            Next TmpCol
        Next TmpRow

    End Sub

    Public Sub SetParms(SurNam As String, _
                        BoxExt As Extents3d, _
                        RowHgt As Double, _
                        ColWid As Double)

        '-----------------------
        'Purpose:   Sets surface parameters (scale)
        '           Assumes user has created a bounds surface

        '   Inputs: SurNam      Surface name
        '           BoxExt      Overall bounds extents
        '           RowHgt      Cell height in map units
        '           ColWid      Cell width in map units

        '-----------------------

        _CurNam = SurNam
        ' The box is used as given, and the first node sits on its minimum corner.
        _ExtBox = BoxExt
        'assign extents

        _NumCol = CType(Width(_ExtBox) / ColWid + 1.0#, Integer)
        'number of columns
        _NumRow = CType(Height(_ExtBox) / RowHgt + 1.0#, Integer)
        'number of rows

        _CelWid = ColWid
        'assign cell width and height
        _CelHgt = RowHgt
        ' This must follow the row and column counts, because SetNull redimensions the array from
        ' them and discards any existing values.
        SetNull()
        'set null (void) and assign data array

    End Sub

    Public Sub SetValue(RowInd As Integer, ColInd As Integer, _
                        SetElv As Double)

        '-----------------------
        'Purpose:   Sets individual elevation value given array index

        '   Inputs: RowInd          Row Index
        '           ColInd          Column Index
        '           SetElv          Elevation Value
        '-----------------------

        _ElvDat(RowInd, ColInd) = SetElv

    End Sub

    Public Sub SetValue(PntLoc As Point3d)

        '-----------------------
        'Purpose:   Transfer individual value from point

        '           Ignores points outside bounds

        '   Inputs: PntLoc          Input point
        '-----------------------

        If SupExtExtents3d.Encloses(_ExtBox, PntLoc, True) = True Then
            ' RetRng 0 returns the lower index, so a point lands on the south-west node of its
            ' cell, not the nearest node. Example: MinPoint.X 100, CelWid 5 and X 114.9 give
            ' column 2 (110), not 3.
            Dim RowInd As Integer = Row(PntLoc.Y, 0)
            'row index
            Dim ColInd As Integer = Column(PntLoc.X, 0)
            'column index
            _ElvDat(RowInd, ColInd) = PntLoc.Z
        End If

    End Sub

    Public Sub SetValues(SetVal As Double,
       Optional BndPts As List(Of Point3d) = Nothing)

        '-----------------------
        'Purpose:   Sets values
        '           If BndPts is not nothing,
        '           Ignores points outside bounds polygon

        '   Inputs: SetVal          Input set value
        '           BndPts          Closed boundary polygon
        '-----------------------

        If BndPts Is Nothing Then
            For RowInd As Integer = 0 To _NumRow - 1 Step 1
                For ColInd As Integer = 0 To _NumCol - 1 Step 1
                    _ElvDat(RowInd, ColInd) = SetVal
                Next ColInd
            Next RowInd
        Else
            For RowInd As Integer = 0 To _NumRow - 1 Step 1
                Dim CurNor As Double = _ExtBox.MinPoint.Y + RowInd * _CelHgt
                'current northing
                For ColInd As Integer = 0 To _NumCol - 1 Step 1
                    Dim CurEas As Double = _ExtBox.MinPoint.X + ColInd * _CelWid
                    'current easting
                    If SupExtMath.PntInPoly(New Point3d(CurEas, CurNor, 0), SupExtPoint3d.Extents(BndPts), BndPts, True) = True Then _
                    _ElvDat(RowInd, ColInd) = SetVal
                Next
            Next
        End If

    End Sub
    Public Function StatDict(ExtPrm As Boolean) As Dictionary(Of String, String)

        '-----------------------
        'Purpose:   Returns string value report dictionary

        'Output     Function returns string:string value  dictionary
        '-----------------------

        StatDict = New Dictionary(Of String, String)

        StatDict.Add("SurfaceName", _CurNam)                            'Name
        StatDict.Add("SurfaceType", "GridSurface")                      'Type
        StatDict.Add("Description", CStr(_DesStr))                      'Description
        StatDict.Add("MinNorthing", _ExtBox.MinPoint.Y.ToString("0.00"))  'MinNorthing
        StatDict.Add("MinEasting", _ExtBox.MinPoint.X.ToString("0.00"))   'MinEasting
        StatDict.Add("MaxNorthing", _ExtBox.MaxPoint.Y.ToString("0.00"))   'MaxNorthing
        StatDict.Add("MaxEasting", _ExtBox.MaxPoint.X.ToString("0.00"))    'MaxEasting
        StatDict.Add("MinElevation", _ExtBox.MinPoint.Z.ToString("0.00"))  'MinElevation
        StatDict.Add("MaxElevation", _ExtBox.MaxPoint.Z.ToString("0.00"))  'MaxElevation
        ' The mean is recomputed on every call by scanning the whole grid.
        StatDict.Add("MeanElevation", MeanElevation.ToString("0.00"))   'MeanElevation
        StatDict.Add("RowCount", CStr(_NumRow))                         'RowCount
        StatDict.Add("ColCount", CStr(_NumCol))                         'ColCount
        StatDict.Add("CellWidth", _CelWid.ToString("0.0000"))          'CellWidth
        StatDict.Add("CellHeight", _CelHgt.ToString("0.0000"))          'CellHeight
        StatDict.Add("Rotation", _Rotate.ToString("0.0000"))            'Rotation
        StatDict.Add("CoordSystem", _PrjCod)                     'CoordSystem
        StatDict.Add("LinkedFile", _LnkFil)                             'LinkedFile
        StatDict.Add("Revision", _DatTim.ToString("F"))         'Revision
        StatDict.Add("NullValue", _NulVal.ToString)                     'NullValue


    End Function

    Public Sub UpdateBounds()

        '-----------------------
        'Purpose:   Updates z-extents

        '-----------------------

        Dim MaxZ As Double = Double.MinValue
        Dim MinZ As Double = Double.MaxValue

        For TmpRow As Integer = 0 To _NumRow - 1 Step 1
            For TmpCol As Integer = 0 To _NumCol - 1 Step 1
                ' Voids are left out of the range. Only Z is changed, and the plan extents are
                ' kept.
                If _ElvDat(TmpRow, TmpCol) <> _NulVal Then
                    MaxZ = Max(MaxZ, _ElvDat(TmpRow, TmpCol))
                    MinZ = Min(MinZ, _ElvDat(TmpRow, TmpCol))
                End If
            Next TmpCol
        Next TmpRow

        Dim MinPnt As Point3d
        Dim MaxPnt As Point3d

        ' With no valid node, Z min stays Double.MaxValue and Z max stays Double.MinValue.
        MinPnt = New Point3d(_ExtBox.MinPoint.X, _ExtBox.MinPoint.Y, MinZ)
        MaxPnt = New Point3d(_ExtBox.MaxPoint.X, _ExtBox.MaxPoint.Y, MaxZ)

        _ExtBox = New Extents3d(MinPnt, MaxPnt)

    End Sub

    ''' <summary>
    ''' Each cell is split along the diagonal from A (south-west) to C (north-east) into two
    ''' triangles. A triangle's volume is the mean of its three height differences times half the
    ''' cell area, which is sum × area / 6. Example: a 2 × 2 cell with differences 1, 1, 1 gives 3 ×
    ''' 4 / 6 = 2, that is mean 1 × area 2. When the plan extents differ, the default result is
    ''' returned with ValRes not set.
    ''' </summary>
    Public Function Volume(CmpGrd As GridSurface) As Triangulation.VolResults

        '-----------------------
        '   Purpose: Calculates cut and fill volume between current
        '            surface and comparison grid

        '   Inputs:  CmpGrd    Comparison Grid

        '  Output:   Function Returns volume results
        '-----------------------

        Volume = Nothing
        'initialize return value

        '-----------------------

        If SupExtExtents3d.To2D(_ExtBox).Equals(SupExtExtents3d.To2D(CmpGrd.Extents)) _
        = True Then 'compare both surfaces to prevent crashing below

            '----------------initialization pass-----------------
            Dim AreCel As Double = _CelWid * _CelHgt
            'cell area (product of width and height)

            For RowNam As Integer = 0 To _NumRow - 2 Step 1

                For ColNam As Integer = 0 To _NumCol - 2 Step 1

                    '----------------data extraction pass--------------
                    Dim NAReEv As Double = _ElvDat(RowNam, ColNam)
                    ' A is (row, col), B the node north of it, C north-east and D east.
                    Dim NBReEv As Double = _ElvDat(RowNam + 1, ColNam)
                    Dim NCReEv As Double = _ElvDat(RowNam + 1, ColNam + 1)
                    Dim NDReEv As Double = _ElvDat(RowNam, ColNam + 1)

                    ' The comparison grid is read by the same row and column indices. It must
                    ' share this grid's row and column counts and spacing, not just its plan
                    ' extents.
                    Dim NAUser As Double = CmpGrd.ElevationAt(RowNam, ColNam)
                    Dim NBUser As Double = CmpGrd.ElevationAt(RowNam + 1, ColNam)
                    Dim NCUser As Double = CmpGrd.ElevationAt(RowNam + 1, ColNam + 1)
                    Dim NDUser As Double = CmpGrd.ElevationAt(RowNam, ColNam + 1)
                    '----------------data calculation pass-------------
                    Dim DeltaA As Double = NAUser - NAReEv
                    Dim DeltaB As Double = NBUser - NBReEv
                    Dim DeltaC As Double = NCUser - NCReEv
                    Dim DeltaD As Double = NDUser - NDReEv
                    '----------------validity check pass---------------
                    Dim ValNA As Boolean = True
                    Dim ValNB As Boolean = True
                    Dim ValNC As Boolean = True
                    Dim ValND As Boolean = True

                    ' A node counts only when both surfaces hold data there. The comparison grid's
                    ' values are tested against this grid's void code.
                    If NAReEv = _NulVal Or NAUser = _NulVal Then
                        ValNA = False
                    End If
                    If NBReEv = _NulVal Or NBUser = _NulVal Then
                        ValNB = False
                    End If
                    If NCReEv = _NulVal Or NCUser = _NulVal Then
                        ValNC = False
                    End If
                    If NDReEv = _NulVal Or NDUser = _NulVal Then
                        ValND = False
                    End If

                    '--------------
                    Dim BotTri As Boolean = False
                    Dim RgtTri As Boolean = False
                    Dim LftTri As Boolean = False
                    Dim TopTri As Boolean = False
                    '--------------
                    If ValNA = True And ValNB = True And _
                       ValNC = True And ValND = True Then
                        ' With all four nodes valid, the cell uses triangles ABC and ACD. With
                        ' exactly one void node, exactly one of the four flags is set, naming the
                        ' triangle of the remaining three nodes. With two or more voids, the cell
                        ' adds nothing.
                        BotTri = True
                        RgtTri = True
                    Else
                        If ValNA = True And ValNB = True And ValNC = True Then
                            BotTri = True
                        End If
                        If ValNA = True And ValNC = True And ValND = True Then
                            RgtTri = True
                        End If
                        If ValNA = True And ValNB = True And ValND = True Then
                            LftTri = True
                        End If
                        If ValNB = True And ValNC = True And ValND = True Then
                            TopTri = True
                        End If
                    End If

                    '----------------vert calculation pass--------------
                    Dim TriAvgL As Double
                    'average triangles as if left
                    Dim TriAvgR As Double
                    'average triangles as if right

                    If BotTri Then
                        TriAvgL = (DeltaA + DeltaB + DeltaC) * AreCel / 6
                    End If
                    If RgtTri Then
                        TriAvgR = (DeltaA + DeltaC + DeltaD) * AreCel / 6
                    End If
                    If LftTri Then
                        TriAvgL = (DeltaA + DeltaB + DeltaD) * AreCel / 6
                    End If
                    If TopTri Then
                        TriAvgR = (DeltaB + DeltaC + DeltaD) * AreCel / 6
                    End If

                    '--------------left triangle--------------
                    If BotTri = True Or LftTri = True Then
                        If TriAvgL < 0 Then
                            Volume.CutAre += AreCel / 2
                            Volume.CutVol += Math.Abs(TriAvgL)
                        ElseIf TriAvgL > 0 Then
                            Volume.FilAre += AreCel / 2
                            Volume.FilVol += Math.Abs(TriAvgL)
                        Else
                            Volume.FltAre += AreCel / 2
                        End If
                    End If
                    '--------------right triangle-------------
                    If RgtTri = True Or TopTri = True Then
                        If TriAvgR < 0 Then
                            Volume.CutAre += AreCel / 2
                            Volume.CutVol += Math.Abs(TriAvgR)
                        ElseIf TriAvgR > 0 Then
                            Volume.FilAre += AreCel / 2
                            Volume.FilVol += Math.Abs(TriAvgR)
                        Else
                            Volume.FltAre += AreCel / 2
                        End If
                    End If

                Next ColNam 'next column
            Next RowNam 'next row

            ' ValRes is set whenever the extents matched, even if no cell contributed.
            Volume.ValRes = True
            'set validity result flag

        End If

    End Function

    Private Function Column(ChkEas As Double, _
                            RetRng As Integer) As Integer

        '-----------------------
        'Purpose:   Returns column index for easting

        '           Returns exact index if easting falls on a node,
        '           otherwise low or high index by RetRng

        '   Inputs: ChkEas      Easting
        '           RetRng      Range Session
        '                       -1: return low value
        '                       +1: return high value
        '                       0: return low value
        'Output:    Function returns column index
        '-----------------------

        Dim BasNum As Double = ChkEas - _ExtBox.MinPoint.X  'base number
        ' Example: MinPoint.X 100 and CelWid 5 give ratio 2.4 for easting 112, so the low index is
        ' 2 and the high is 3. Easting 110 gives 2 for any RetRng. A node counts as hit only when
        ' the floating ratio is exactly whole.
        Dim RatNum As Double = BasNum / _CelWid             'ratio
        Dim LowInt As Long = Fix(RatNum)                    'integer

        If LowInt = RatNum Then
            Return CInt(LowInt)
        Else
            Dim TopNam As Long = Fix(RatNum)
            Dim BasNam As Long = TopNam + 1
            ' Any RetRng other than 1 returns the low index.
            Return IIf(RetRng = 1, BasNam, TopNam)
        End If

    End Function

    Private Sub HeaderGet(UseHed As GridSupport.GridHeader)

        '-----------------------
        'Purpose:   Transfers grid header file data to class

        '   Inputs: UseHed      Grid header file blackbox
        '-----------------------

        _DesStr = UseHed.DesStr
        'description string
        _PrjCod = UseHed.PrjCod.ToString
        'project/coordinate code
        _CelWid = UseHed.CelWid
        'output cell width
        _CelHgt = UseHed.CelHgt
        'output cell height
        _DatTim = UseHed.DatTim
        'date and time


        _ExtBox = New Extents3d(New Point3d(UseHed.EasMin, UseHed.NorMin, UseHed.ElvMin), New Point3d(UseHed.EasMin, UseHed.NorMin, UseHed.ElvMin))
        ' The box is replaced by the header's minimum corner, then grown to take in its maximum
        ' corner, so nothing of an earlier grid's box remains.
        _ExtBox.AddPoint(New Point3d(UseHed.EasMax, UseHed.NorMax, UseHed.ElvMax))

        _NumRow = UseHed.NumRow
        'number of rows
        _NumCol = UseHed.NumCol
        'number of columns
        _Rotate = UseHed.Rotate
        'rotation angle (degrees)
        _NulVal = UseHed.NulVal
        'surface grid null value (voids)

    End Sub

    Private Sub HeaderSet(ByRef UseHed As GridSupport.GridHeader)

        '-----------------------
        'Purpose:   Transfers class data to header file

        '   Inputs: UseHed      Grid header file blackbox
        '-----------------------

        UseHed.CreNam = ""
        'file creator
        UseHed.HdrStr = "MapWorks Surface Grid"
        'header string
        UseHed.HdrVer = 1
        'header version
        UseHed.DesStr = CStr(_DesStr)
        'description string
        UseHed.PrjCod = GenStrings.ToInteger(_PrjCod)
        'enumerated project/coordinate code index
        UseHed.CelWid = _CelWid
        'output cell width
        UseHed.CelHgt = _CelHgt
        'output cell height
        UseHed.DatTim = _DatTim
        'date and time

        UseHed.EasMin = _ExtBox.MinPoint.X
        'minimum easting
        UseHed.NorMin = _ExtBox.MinPoint.Y
        'minimum northing
        UseHed.ElvMin = _ExtBox.MinPoint.Z
        'minimum elevation
        UseHed.EasMax = _ExtBox.MaxPoint.X
        'maximum easting
        UseHed.NorMax = _ExtBox.MaxPoint.Y
        'maximum northing
        UseHed.ElvMax = _ExtBox.MaxPoint.Z
        'maximum elevation

        UseHed.NumRow = _NumRow
        'number of rows
        UseHed.NumCol = _NumCol
        'number of columns
        UseHed.Rotate = _Rotate
        'rotation angle (degrees)
        UseHed.NulVal = _NulVal
        'surface grid null value (voids)

    End Sub

    Private Function NodeLocation(Row As Long, Col As Long) As Point3d

        '-----------------------
        'Purpose:   Defines coordinate location
        '           by node index and stored elevation

        '   Inputs: Row         Row index
        '           Col         Column index

        '-----------------------

        If Row < _NumRow And Col < _NumCol Then
            ' An index at or beyond the count returns the origin with Z 0.
            Dim LocEas As Double = _ExtBox.MinPoint.X + Col * _CelWid
            Dim LocNor As Double = _ExtBox.MinPoint.Y + Row * _CelHgt
            Dim LocElv As Double = _ElvDat(Row, Col)
            NodeLocation = New Point3d(LocEas, LocNor, LocElv)
        Else
            NodeLocation = New Point3d
        End If

    End Function

    Private Function Row(ChkNor As Double, _
                         RetRng As Integer) As Integer

        '-----------------------
        'Purpose:   Returns row index for northing

        '           Returns exact index if northing falls on a node,
        '           otherwise low or high index by RetRng

        '   Inputs: ChkNor      Northing
        '           RetRng      Range Session
        '                       -1: return low value
        '                       +1: return high value
        '                       0: return low value
        'Output:    Function returns row index
        '-----------------------

        Dim BasNum As Double = ChkNor - _ExtBox.MinPoint.Y  'base number
        Dim RatNum As Double = BasNum / _CelHgt             'ratio
        Dim LowInt As Integer = Fix(RatNum)                 'integer

        ' Same rule as Column, using northing and cell height.
        If LowInt.ToDouble = RatNum Then
            Return LowInt
        Else
            Dim TopNam As Integer = Fix(RatNum)
            Dim BasNam As Integer = TopNam + 1
            Return IIf(RetRng = 1, BasNam, TopNam)
        End If

    End Function

End Class
End Namespace
