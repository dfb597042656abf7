' Models straight or arc segments between two 3D points, and quadrangles made of four such
' corners, on top of AutoCAD geometry types and the DotNetSupp helpers. Segment keeps its end
' points, optional vertex indices and a bulge factor. Comparisons, measurements, intersections,
' extension, reversal and rounding all read those fields. Each geometric query builds temporary
' LineSegment or CircularArc objects in Using blocks and keeps none of them. Quadrangle keeps four
' corners and derives its points, closing edge segments, vertex average, overlap test and offset
' copy from them. Reverse and Reversed swap the ends and negate the bulge together, so point order
' and bulge sign stay consistent.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Public Class Segment
    Public Property BegPnt As Point3d = Nothing
    Public Property EndPnt As Point3d = Nothing
    ''' <summary>
    ''' Both indices stay -1 unless the index-taking constructor sets them, so CompareId treats any
    ''' two segments built without indices as identical.
    ''' </summary>
    Public Property BegInd As Integer = -1
    Public Property EndInd As Integer = -1

    ''' <summary>
    ''' Zero selects the straight-line branch in IntersectPoint, Intersects, Length2D, Length3D and
    ''' MidPnt. Any other value builds an arc with CircularArcBy.ChordBulge, whose direction comes
    ''' from ExtCircularArc.ArcDirFromBulge and so from the sign.
    ''' </summary>
    Public Property BulFac As Double = 0

    ' Extra tag field
    Public Property TagDbl As Double

    Public Function Angle() As Double
        Return AngleMath(Me._BegPnt, Me._EndPnt)
    End Function

    ''' <summary>
    ''' Returns 1 for the same start and end, -1 for the same points in the opposite order and 0
    ''' otherwise, comparing only the 2D projections. Bulge is ignored. For example, (0,0,0)-(1,1,5)
    ''' against (1,1,0)-(0,0,2) gives -1.
    ''' </summary>
    Public Function Compare2d(CmpSeg As Segment) As Integer
        If SupExtPoint3d.To2D(Me.BegPnt).Equals(SupExtPoint3d.To2D(CmpSeg.BegPnt)) AndAlso SupExtPoint3d.To2D(Me.EndPnt).Equals(SupExtPoint3d.To2D(CmpSeg.EndPnt)) Then Return 1
        If SupExtPoint3d.To2D(Me.BegPnt).Equals(SupExtPoint3d.To2D(CmpSeg.EndPnt)) AndAlso SupExtPoint3d.To2D(Me.EndPnt).Equals(SupExtPoint3d.To2D(CmpSeg.BegPnt)) Then Return -1
        Return 0
    End Function

    Public Function Compare3d(CmpSeg As Segment) As Integer
        If Me.BegPnt.Equals(CmpSeg.BegPnt) AndAlso Me.EndPnt.Equals(CmpSeg.EndPnt) Then Return 1
        If Me.BegPnt.Equals(CmpSeg.EndPnt) AndAlso Me.EndPnt.Equals(CmpSeg.BegPnt) Then Return -1
        Return 0
    End Function

    ''' <summary>
    ''' Same 1, -1 or 0 scheme as Compare2d, applied to the vertex indices instead of coordinates.
    ''' </summary>
    Public Function CompareId(CmpSeg As Segment) As Integer
        If Me.BegInd.Equals(CmpSeg.BegInd) AndAlso Me.EndInd.Equals(CmpSeg.EndInd) Then Return 1
        If Me.BegInd.Equals(CmpSeg.EndInd) AndAlso Me.EndInd.Equals(CmpSeg.BegInd) Then Return -1
        Return 0
    End Function

    ''' <summary>
    ''' Scales the chord about one end and moves only the other end. For (0,0,0)-(1,0,0) with SclFac
    ''' 2 and BasBeg True, the end becomes (2,0,0). With BasBeg False, the start moves instead. The
    ''' bulge is left unchanged.
    ''' </summary>
    Public Sub Extend(SclFac As Double, Optional BasBeg As Boolean = True)
        Using LinSeg As New LineSegment3d(Me._BegPnt, Me._EndPnt)
            If BasBeg Then
                LinSeg.ScaleBy(SclFac, Me._BegPnt)
                Me._EndPnt = LinSeg.EndPoint()
            Else
                LinSeg.ScaleBy(SclFac, Me._EndPnt)
                Me._BegPnt = LinSeg.StartPoint()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Picks one of four branches from whether each bulge is zero. Arc branches flatten both
    ''' segments to Z 0 before intersecting, and line-line intersects the 2D projections. When
    ''' IntersectWith returns Nothing, the result stays the default Point2d created here.
    ''' </summary>
    Public Function IntersectPoint(CmpSeg As Segment) As Point2d
        Dim RetPnt As New Point2d()
        If Me.BulFac = 0 AndAlso CmpSeg.BulFac = 0 Then
            Using LinSeg1 As New LineSegment2d(SupExtPoint3d.To2D(Me._BegPnt), SupExtPoint3d.To2D(Me._EndPnt))
                Using LinSeg2 As New LineSegment2d(SupExtPoint3d.To2D(CmpSeg.BegPnt), SupExtPoint3d.To2D(CmpSeg.EndPnt))
                    Dim IntPnts() As Point2d = LinSeg1.IntersectWith(LinSeg2)
                    ' Only the first intersection is kept, although an arc can meet a line or
                    ' another arc twice.
                    If IntPnts IsNot Nothing Then RetPnt = IntPnts(0)
                End Using
            End Using
        ElseIf Me.BulFac = 0 AndAlso Not CmpSeg.BulFac = 0 Then
            Using LinSeg As New LineSegment3d(SupExtPoint3d.Flattened(Me._BegPnt, 0), SupExtPoint3d.Flattened(Me._EndPnt, 0))
                Using ArcCrc As CircularArc3d = CircularArcBy.ChordBulge(SupExtPoint3d.Flattened(CmpSeg.BegPnt, 0), SupExtPoint3d.Flattened(CmpSeg.EndPnt, 0), CmpSeg.BulFac, ExtCircularArc.ArcDirFromBulge(CmpSeg.BulFac))
                    Dim IntPnts() As Point3d = ArcCrc.IntersectWith(LinSeg)
                    If IntPnts IsNot Nothing Then RetPnt = SupExtPoint3d.To2D(IntPnts(0))
                End Using
            End Using
        ElseIf Not Me.BulFac = 0 AndAlso CmpSeg.BulFac = 0 Then
            Using ArcCrc As CircularArc3d = CircularArcBy.ChordBulge(SupExtPoint3d.Flattened(Me._BegPnt, 0), SupExtPoint3d.Flattened(Me._EndPnt, 0), Me._BulFac, ExtCircularArc.ArcDirFromBulge(Me._BulFac))
                Using LinSeg As New LineSegment3d(SupExtPoint3d.Flattened(CmpSeg.BegPnt, 0), SupExtPoint3d.Flattened(CmpSeg.EndPnt, 0))
                    Dim IntPnts() As Point3d = ArcCrc.IntersectWith(LinSeg)
                    If IntPnts IsNot Nothing Then RetPnt = SupExtPoint3d.To2D(IntPnts(0))
                End Using
            End Using
        ElseIf Not Me.BulFac = 0 AndAlso Not CmpSeg.BulFac = 0 Then
            Using ArcCrc1 As CircularArc3d = CircularArcBy.ChordBulge(SupExtPoint3d.Flattened(Me._BegPnt, 0), SupExtPoint3d.Flattened(Me._EndPnt, 0), Me._BulFac, ExtCircularArc.ArcDirFromBulge(Me._BulFac))
                Using ArcCrc2 As CircularArc3d = CircularArcBy.ChordBulge(SupExtPoint3d.Flattened(CmpSeg.BegPnt, 0), SupExtPoint3d.Flattened(CmpSeg.EndPnt, 0), CmpSeg.BulFac, ExtCircularArc.ArcDirFromBulge(CmpSeg.BulFac))
                    Dim IntPnts() As Point3d = ArcCrc1.IntersectWith(ArcCrc2)
                    If IntPnts IsNot Nothing Then RetPnt = SupExtPoint3d.To2D(IntPnts(0))
                End Using
            End Using
        End If
        Return RetPnt
    End Function

    ''' <summary>
    ''' Straight pairs are tested with PntIntDirDir on the original 3D points and count as
    ''' intersecting only when it returns 1. Any pair involving an arc depends on IsValid of the
    ''' IntersectPoint result.
    ''' </summary>
    Public Function Intersects(CmpSeg As Segment) As Boolean
        If Me.BulFac = 0 AndAlso CmpSeg.BulFac = 0 Then
            Return PntIntDirDir(Me.BegPnt, Me.EndPnt, CmpSeg.BegPnt, CmpSeg.EndPnt, Nothing) = 1
        Else
            Return IntersectPoint(CmpSeg).IsValid
        End If
    End Function

    ''' <summary>
    ''' Exact Z comparison with no rounding, unlike IsHorz and IsVert, which round to NumDec places
    ''' first.
    ''' </summary>
    Public Function IsFlat() As Boolean
        Return (Me.BegPnt.Z.Equals(Me.EndPnt.Z))
    End Function

    ''' <summary>
    ''' Compares rounded Y values. With the default of 5 places, Y values 1.000001 and 1.000004 both
    ''' become 1.00000, so the segment counts as horizontal.
    ''' </summary>
    Public Function IsHorz(Optional NumDec As Integer = 5) As Boolean
        Return (GenDouble.RoundTo(Me.BegPnt.Y, NumDec).Equals(GenDouble.RoundTo(Me.EndPnt.Y, NumDec)))
    End Function

    ''' <summary>
    ''' Strictly rising Z, so a flat segment returns False.
    ''' </summary>
    Public Function IsUphill() As Boolean
        Return (Me.BegPnt.Z < Me.EndPnt.Z)
    End Function

    Public Function IsVert(Optional NumDec As Integer = 5) As Boolean
        Return (GenDouble.RoundTo(Me.BegPnt.X, NumDec).Equals(GenDouble.RoundTo(Me.EndPnt.X, NumDec)))
    End Function

    ''' <summary>
    ''' For arcs, a three-point CircularArc2d is built through the start, MidPnt and end. Its length
    ''' is measured between the parameters of its own start and end points.
    ''' </summary>
    Public ReadOnly Property Length2D() As Double
        Get
            If Me.BulFac = 0 Then
                Return DistanceTo(Me._BegPnt, Me._EndPnt, False)
            Else
                Using ArcSeg As New CircularArc2d(SupExtPoint3d.To2D(Me._BegPnt), SupExtPoint3d.To2D(Me.MidPnt), SupExtPoint3d.To2D(Me._EndPnt))
                    Return ArcSeg.GetLength(ArcSeg.GetParameterOf(ArcSeg.StartPoint), ArcSeg.GetParameterOf(ArcSeg.EndPoint))
                End Using
            End If
        End Get
    End Property

    Public ReadOnly Property Length3D() As Double
        Get
            If Me.BulFac = 0 Then
                Return DistanceTo(Me._BegPnt, Me._EndPnt, True)
            Else
                Using ArcSeg As New CircularArc3d(Me._BegPnt, Me.MidPnt, Me._EndPnt)
                    ' 0.00000001 is the tolerance passed to GetLength for the arc measurement.
                    Return ArcSeg.GetLength(ArcSeg.GetParameterOf(ArcSeg.StartPoint), ArcSeg.GetParameterOf(ArcSeg.EndPoint), 0.00000001)
                End Using
            End If
        End Get
    End Property

    ''' <summary>
    ''' For a line, parameter 0.5 of the LineSegment3d is returned. For an arc, the arc is rebuilt
    ''' from the chord and bulge and evaluated at half of its EndAngle.
    ''' </summary>
    Public ReadOnly Property MidPnt() As Point3d
        Get
            If Me.BulFac = 0 Then
                Using LinSeg As New LineSegment3d(Me._BegPnt, Me.EndPnt)
                    Return LinSeg.EvaluatePoint(0.5)
                End Using
            Else
                Using ArcCrc As CircularArc3d = CircularArcBy.ChordBulge(Me._BegPnt, Me._EndPnt, Me._BulFac, ExtCircularArc.ArcDirFromBulge(Me._BulFac))
                    Return ArcCrc.EvaluatePoint(ArcCrc.EndAngle * 0.5)
                End Using
            End If
        End Get
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(BegPnt As Point3d, EndPnt As Point3d)
        MyBase.New()
        Me._BegPnt = BegPnt
        Me._EndPnt = EndPnt
    End Sub

    Public Sub New(BegPnt As Point3d, EndPnt As Point3d, BulFac As Double)
        MyBase.New()
        Me._BegPnt = BegPnt
        Me._EndPnt = EndPnt
        Me._BulFac = BulFac
    End Sub

    Public Sub New(BegPnt As Point3d, EndPnt As Point3d, BegInd As Integer, EndInd As Integer)
        MyBase.New()
        Me._BegPnt = BegPnt
        Me._EndPnt = EndPnt
        Me._BegInd = BegInd
        Me._EndInd = EndInd
    End Sub

    ''' <summary>
    ''' Both points are placed at Z 0.
    ''' </summary>
    Public Sub New(X1 As Double, Y1 As Double, X2 As Double, Y2 As Double)
        MyBase.New()
        Me._BegPnt = New Point3d(X1, Y1, 0)
        Me._EndPnt = New Point3d(X2, Y2, 0)
    End Sub

    Public Sub New(X1 As Double, Y1 As Double, Z1 As Double, X2 As Double, Y2 As Double, Z2 As Double)
        MyBase.New()
        Me._BegPnt = New Point3d(X1, Y1, Z1)
        Me._EndPnt = New Point3d(X2, Y2, Z2)
    End Sub

    ''' <summary>
    ''' Orders the ends so the segment runs toward larger X, or toward larger Y when X values are
    ''' exactly equal. Going through Reverse keeps indices and bulge consistent. For example,
    ''' (5,0)-(1,0) becomes (1,0)-(5,0).
    ''' </summary>
    Public Sub Normalize()
        If Me._EndPnt.X < Me._BegPnt.X Then
            Me.Reverse()
        ElseIf Me._EndPnt.X.Equals(Me._BegPnt.X) Then
            If Me._EndPnt.Y < Me._BegPnt.Y Then Me.Reverse()
        End If
    End Sub

    ''' <summary>
    ''' Negating the bulge keeps an arc on the same side after its ends are swapped.
    ''' </summary>
    Public Sub Reverse()
        GenSystem.SwapWith(Of Point3d)(Me._BegPnt, Me._EndPnt)
        GenSystem.SwapWith(Of Integer)(Me._BegInd, Me._EndInd)
        Me._BulFac = -Me._BulFac
    End Sub

    ''' <summary>
    ''' Builds a new segment and leaves this one unchanged. The indices are not carried over and
    ''' stay -1, and TagDbl is not copied.
    ''' </summary>
    Public Function Reversed() As Segment
        Return New Segment(Me._EndPnt, Me._BegPnt, -Me._BulFac)
    End Function

    ''' <summary>
    ''' Only the two points are rounded. Bulge, indices and TagDbl stay unchanged.
    ''' </summary>
    Public Sub RoundTo(Optional DecPlc As Integer = 2)
        Me._BegPnt = SupExtPoint3d.Rounded(Me._BegPnt, DecPlc)
        Me._EndPnt = SupExtPoint3d.Rounded(Me._EndPnt, DecPlc)
    End Sub

    Public ReadOnly Property Slope As Double
        Get
            Return Me._BegPnt.SlopeTo(Me._EndPnt)
        End Get
    End Property
End Class

Public Class Quadrangle
    Private _P1 As Point3d
    Private _P2 As Point3d
    Private _P3 As Point3d
    Private _P4 As Point3d

    Public Property PointA As Point3d
        Get
            Return Me._P1
        End Get
        Set(value As Point3d)
            Me._P1 = value
        End Set
    End Property

    Public Property PointB As Point3d
        Get
            Return Me._P2
        End Get
        Set(value As Point3d)
            Me._P2 = value
        End Set
    End Property

    Public Property PointC As Point3d
        Get
            Return Me._P3
        End Get
        Set(value As Point3d)
            Me._P3 = value
        End Set
    End Property

    Public Property PointD As Point3d
        Get
            Return Me._P4
        End Get
        Set(value As Point3d)
            Me._P4 = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a new list in A, B, C, D order on each call, so editing it does not change the
    ''' corners.
    ''' </summary>
    Public ReadOnly Property Points As List(Of Point3d)
        Get
            Return {Me.PointA, Me.PointB, Me.PointC, Me.PointD}.ToList
        End Get
    End Property

    ''' <summary>
    ''' Edges run A-B, B-C, C-D, D-A as new straight segments without indices, rebuilt on every
    ''' call.
    ''' </summary>
    Public ReadOnly Property Segments As List(Of Segment)
        Get
            Dim RetVal As New List(Of Segment)
            RetVal.Add(New Segment(Me.PointA, Me.PointB))
            RetVal.Add(New Segment(Me.PointB, Me.PointC))
            RetVal.Add(New Segment(Me.PointC, Me.PointD))
            RetVal.Add(New Segment(Me.PointD, Me.PointA))
            Return RetVal
        End Get
    End Property

    ''' <summary>
    ''' Plain average of the four corners. For (0,0), (4,0), (4,2), (0,2), it gives (2,1).
    ''' </summary>
    Public ReadOnly Property Centroid As Point3d
        Get
            Dim XVal As Double = (Me.PointA.X + Me.PointB.X + Me.PointC.X + Me.PointD.X) / 4
            Dim YVal As Double = (Me.PointA.Y + Me.PointB.Y + Me.PointC.Y + Me.PointD.Y) / 4
            Dim ZVal As Double = (Me.PointA.Z + Me.PointB.Z + Me.PointC.Z + Me.PointD.Z) / 4
            Return New Point3d(XVal, YVal, ZVal)
        End Get
    End Property

    ''' <summary>
    ''' Both quadrangles become temporary closed lightweight polylines built from their 2D
    ''' projections. Both are disposed after IntersectWith. The result is True only when
    ''' IntersectWith collects at least one point between the two outlines.
    ''' </summary>
    Public Function Intersects(ChkQua As Quadrangle) As Boolean
        Dim PlnPly1 As New Polyline(4)
        PlnPly1.AddVertexAt(0, SupExtPoint3d.To2D(Me.PointA), 0, 0, 0)
        PlnPly1.AddVertexAt(1, SupExtPoint3d.To2D(Me.PointB), 0, 0, 0)
        PlnPly1.AddVertexAt(2, SupExtPoint3d.To2D(Me.PointC), 0, 0, 0)
        PlnPly1.AddVertexAt(3, SupExtPoint3d.To2D(Me.PointD), 0, 0, 0)
        PlnPly1.Closed = True

        Dim PlnPly2 As New Polyline(4)
        PlnPly2.AddVertexAt(0, SupExtPoint3d.To2D(ChkQua.PointA), 0, 0, 0)
        PlnPly2.AddVertexAt(1, SupExtPoint3d.To2D(ChkQua.PointB), 0, 0, 0)
        PlnPly2.AddVertexAt(2, SupExtPoint3d.To2D(ChkQua.PointC), 0, 0, 0)
        PlnPly2.AddVertexAt(3, SupExtPoint3d.To2D(ChkQua.PointD), 0, 0, 0)
        PlnPly2.Closed = True

        Dim IntPnts As New Point3dCollection
        PlnPly1.IntersectWith(PlnPly2, Intersect.OnBothOperands, IntPnts, IntPtr.Zero, IntPtr.Zero)

        PlnPly1.Dispose()
        PlnPly2.Dispose()

        Return (IntPnts.Count > 0)
    End Function

    Public Sub New(P1 As Point3d, P2 As Point3d, P3 As Point3d, P4 As Point3d)
        MyBase.New()
        Me._P1 = P1
        Me._P2 = P2
        Me._P3 = P3
        Me._P4 = P4
    End Sub

    ''' <summary>
    ''' When the list does not hold exactly four points, all corners keep their default Point3d
    ''' value.
    ''' </summary>
    Public Sub New(PntLst As List(Of Point3d))
        MyBase.New()
        If PntLst.Count = 4 Then
            Me._P1 = PntLst(0)
            Me._P2 = PntLst(1)
            Me._P3 = PntLst(2)
            Me._P4 = PntLst(3)
        End If
    End Sub

    ''' <summary>
    ''' Each corner is moved twice by OfsDis using PntPolar: first along the Azimuth computed from
    ''' one neighbour to the corner, then along the Azimuth from the other neighbour. A starts from
    ''' B and D, B from A and C, C from D and B, and D from C and A. The result is a new Quadrangle,
    ''' and this one is unchanged.
    ''' </summary>
    Public Function Offset(OfsDis As Double) As Quadrangle
        Dim OfsPntA As Point3d = PntPolar(Me._P1, Azimuth(Me._P2, Me._P1), OfsDis, Double.MinValue)
        OfsPntA = PntPolar(OfsPntA, Azimuth(Me._P4, Me._P1), OfsDis, Double.MinValue)
        Dim OfsPntB As Point3d = PntPolar(Me._P2, Azimuth(Me._P1, Me._P2), OfsDis, Double.MinValue)
        OfsPntB = PntPolar(OfsPntB, Azimuth(Me._P3, Me._P2), OfsDis, Double.MinValue)
        Dim OfsPntC As Point3d = PntPolar(Me._P3, Azimuth(Me._P4, Me._P3), OfsDis, Double.MinValue)
        OfsPntC = PntPolar(OfsPntC, Azimuth(Me._P2, Me._P3), OfsDis, Double.MinValue)
        Dim OfsPntD As Point3d = PntPolar(Me._P4, Azimuth(Me._P3, Me._P4), OfsDis, Double.MinValue)
        OfsPntD = PntPolar(OfsPntD, Azimuth(Me._P1, Me._P4), OfsDis, Double.MinValue)

        Return New Quadrangle(OfsPntA, OfsPntB, OfsPntC, OfsPntD)
    End Function
End Class
