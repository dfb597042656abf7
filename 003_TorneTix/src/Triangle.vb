' Holds a triangular surface facet as three Point3d vertices plus three per-vertex integers, and
' derives terrain measures from them: 2D and 3D area, unit normal, percent slope, aspect,
' elevation at a point, contour segments, and edge points reached from a point at a given grade.
' Most measures reuse the cross product (B−A)×(C−A), whose Z part is positive when the vertices
' run counterclockwise in plan, so vertex order matters. Clockwise tests that order, and Audited,
' Reverse and OrthoCenter change it. Segments builds the three edges afresh on each call, and
' ExitPoints and GradeRange walk them. Audited, OrthoCenter, Reverse, Flatten and the elevation
' setters change the vertices in place.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp.GenDouble
Imports DotNetSupp.GenSystem

Public Class Triangle

    ''' <summary>
    ''' Vertex A. PointA reads and writes this field; the 3D Point3d value is replaced whole, never
    ''' edited.
    ''' </summary>
    Private _P1 As Point3d
    Private _P2 As Point3d
    Private _P3 As Point3d
    Private _ID As Integer
    ''' <summary>
    ''' Integer carried with vertex A. Segments passes it to Segment with the edges that touch A. It
    ''' is -1 after the point constructors and 0 after the parameterless or list constructor.
    ''' </summary>
    Private _I1 As Integer
    Private _I2 As Integer
    Private _I3 As Integer

    Public ReadOnly Property Area2D() As Double
        Get
            Dim A As Double = Distance(Me.PointA, Me.PointB, False)
            Dim B As Double = Distance(Me.PointB, Me.PointC, False)
            Dim C As Double = Distance(Me.PointC, Me.PointA, False)
            Dim S As Double = (A + B + C) / 2
            ' Heron's formula on the three side lengths. For sides 3, 4 and 5, S = 6 and the area
            ' is √(6·3·2·1) = 6.
            Area2D = Math.Sqrt(S * (S - A) * (S - B) * (S - C))
        End Get
    End Property
    Public ReadOnly Property Area3D() As Double
        Get
            Dim A As Double = Me.PointB.X - Me.PointA.X
            Dim B As Double = Me.PointB.Y - Me.PointA.Y
            Dim C As Double = Me.PointB.Z - Me.PointA.Z
            Dim D As Double = Me.PointC.X - Me.PointA.X
            Dim E As Double = Me.PointC.Y - Me.PointA.Y
            Dim F As Double = Me.PointC.Z - Me.PointA.Z
            Dim G As Double = B * F - E * C
            Dim H As Double = -1 * (A * F - D * C)
            Dim I As Double = A * E - D * B
            Area3D = 0.5 * Math.Sqrt(G * G + H * H + I * I)
        End Get
    End Property
    Public ReadOnly Property Aspect As Double
        Get
            Dim NX As Double = (Me.PointB.Y - Me.PointA.Y) * (Me.PointC.Z - Me.PointA.Z) - (Me.PointC.Y - Me.PointA.Y) * (Me.PointB.Z - Me.PointA.Z)
            Dim NY As Double = (Me.PointB.Z - Me.PointA.Z) * (Me.PointC.X - Me.PointA.X) - (Me.PointC.Z - Me.PointA.Z) * (Me.PointB.X - Me.PointA.X)
            Dim NZ As Double = (Me.PointB.X - Me.PointA.X) * (Me.PointC.Y - Me.PointA.Y) - (Me.PointC.X - Me.PointA.X) * (Me.PointB.Y - Me.PointA.Y)
            ' Percent grade: the horizontal part of the normal over its vertical part. Its sign
            ' follows NZ, so clockwise vertices give a negative slope.
            Dim SLOPE As Double = 100 * ((NX ^ 2 + NY ^ 2) ^ 0.5 / NZ)
            Dim aspectValue As Double
            ' This is computed before any zero check; with Doubles a zero NX gives Infinity or NaN
            ' rather than an exception, and the NX = 0 branch below ignores A.
            Dim A As Double = Math.Atan(NY / NX)
            ' -1 marks a level facet.
            If SLOPE = 0 Then
                aspectValue = -1
            Else
                ' Converts radians to degrees. For the plane z = 0.1x with A(0,0,0), B(1,0,0.1),
                ' C(0,1,0): NX = -0.1, NY = 0, dia = 0, and NX < 0 gives 270.
                Dim dia As Double = A * 57.296
                If NX = 0 Then
                    aspectValue = IIf(NY < 0, 180, 360)
                Else
                    If NX > 0 Then
                        aspectValue = 90 - dia
                    Else
                        aspectValue = 270 - dia
                    End If
                End If
            End If
            Return aspectValue
        End Get
    End Property
    Public Function Audited() As Triangle
        Audited = Me
        ' Only a clockwise triangle is changed. Otherwise Me is returned untouched.
        If Clockwise() Then
            Dim PA As Point3d = Me.PointA
            Dim PB As Point3d = Me.PointB
            Dim PC As Point3d = Me.PointC
            Dim SA As Integer = _I1
            Dim SB As Integer = _I2
            Dim SC As Integer = _I3
            ' Swapping A and C, with their integers, turns the winding counterclockwise on Me
            ' itself. The returned copy goes through the three-point constructor and so carries -1
            ' integers.
            Me.PointA = PC
            _I1 = SC
            Me.PointC = PA
            _I3 = SA
            Dim T As New Triangle(Me.PointA, Me.PointB, Me.PointC)
            Audited = T
        End If
    End Function
    Public ReadOnly Property Centroid(Optional ByVal RndDec As Integer = -1) As Point3d
        Get
            Dim XC As Double = (Me.PointA.X + Me.PointB.X + Me.PointC.X) / 3
            Dim YC As Double = (Me.PointA.Y + Me.PointB.Y + Me.PointC.Y) / 3
            Dim ZC As Double = (Me.PointA.Z + Me.PointB.Z + Me.PointC.Z) / 3
            ' Any negative RndDec, the default -1, skips rounding. Otherwise each coordinate is
            ' rounded with RoundTo to that many decimals.
            If RndDec > -1 Then
                Centroid = New Point3d(RoundTo(XC, RndDec), RoundTo(YC, RndDec), RoundTo(ZC, RndDec))
            Else
                Centroid = New Point3d(XC, YC, ZC)
            End If
        End Get
    End Property
    Public Function Clockwise() As Boolean
        ' Z part of (B−A)×(C−A) in plan. For A(0,0), B(1,0), C(0,1) it is 1, so the result is
        ' False. Collinear points give 0 and also False.
        Clockwise = ((Me.PointB.X - Me.PointA.X) * (Me.PointC.Y - Me.PointA.Y) - (Me.PointC.X - Me.PointA.X) * (Me.PointB.Y - Me.PointA.Y)) < 0
    End Function
    Public Function Clone() As Triangle
        Dim P1 As Point3d = Me.PointA
        Dim P2 As Point3d = Me.PointB
        Dim P3 As Point3d = Me.PointC
        ' The ID argument has no effect: this constructor always sets _ID and the integers to -1,
        ' so the clone keeps only the points.
        Return New Triangle(P1, P2, P3, 0)
    End Function
    Function Contours(ByVal ConInt As Double) As List(Of Segment)
        Dim lstSeg As New List(Of Segment)
        Dim dblElevA, dblElevB, dblElevC As Double
        Dim dblMin As Double = Double.MaxValue
        Dim dblMax As Double = Double.MinValue
        dblMin = Math.Min(Me.PointA.Z, dblMin)
        dblMax = Math.Max(Me.PointA.Z, dblMax)
        dblMin = Math.Min(Me.PointB.Z, dblMin)
        dblMax = Math.Max(Me.PointB.Z, dblMax)
        dblMin = Math.Min(Me.PointC.Z, dblMin)
        dblMax = Math.Max(Me.PointC.Z, dblMax)
        ' The elevation range comes from RoundBy applied to the lowest Z with +ConInt and the
        ' highest Z with -ConInt. The loop below steps from one to the other by ConInt.
        Dim dblLo As Double = RoundBy(dblMin, ConInt)
        Dim dblHi As Double = RoundBy(dblMax, -ConInt)
        Dim X1, Y1, X2, Y2, X3, Y3 As Double
        For ELEV As Double = dblLo To dblHi Step ConInt
            ' Vertex heights relative to the current contour level. Their signs tell which side of
            ' the level each vertex lies on.
            dblElevA = Me.PointA.Z - ELEV
            dblElevB = Me.PointB.Z - ELEV
            dblElevC = Me.PointC.Z - ELEV
            ' A level with every vertex on or above it, or every vertex on or below it, does not
            ' cross the facet, so the two empty branches skip it.
            If dblElevA >= 0 AndAlso dblElevB >= 0 AndAlso dblElevC >= 0 Then
            ElseIf dblElevA <= 0 AndAlso dblElevB <= 0 AndAlso dblElevC <= 0 Then
            Else
                ' Finds the vertex whose sign differs from both others and interpolates linearly
                ' along its two edges. For Z of 10, 12 and 14 at level 11, the differences are -1,
                ' 1 and 3, so A is the odd one out. The segment runs from a quarter of the way
                ' along AC to halfway along AB.
                If Math.Sign(dblElevA) <> Math.Sign(dblElevB) AndAlso Math.Sign(dblElevA) <> Math.Sign(dblElevC) Then
                    X1 = Me.PointA.X - dblElevA * (Me.PointC.X - Me.PointA.X) / (dblElevC - dblElevA)
                    Y1 = Me.PointA.Y - dblElevA * (Me.PointC.Y - Me.PointA.Y) / (dblElevC - dblElevA)
                    X2 = Me.PointA.X - dblElevA * (Me.PointB.X - Me.PointA.X) / (dblElevB - dblElevA)
                    Y2 = Me.PointA.Y - dblElevA * (Me.PointB.Y - Me.PointA.Y) / (dblElevB - dblElevA)
                    lstSeg.Add(New Segment(X1, Y1, ELEV, X2, Y2, ELEV))
                ElseIf Math.Sign(dblElevB) <> Math.Sign(dblElevA) AndAlso Math.Sign(dblElevB) <> Math.Sign(dblElevC) Then
                    X1 = Me.PointB.X - dblElevB * (Me.PointC.X - Me.PointB.X) / (dblElevC - dblElevB)
                    Y1 = Me.PointB.Y - dblElevB * (Me.PointC.Y - Me.PointB.Y) / (dblElevC - dblElevB)
                    X2 = Me.PointB.X - dblElevB * (Me.PointA.X - Me.PointB.X) / (dblElevA - dblElevB)
                    Y2 = Me.PointB.Y - dblElevB * (Me.PointA.Y - Me.PointB.Y) / (dblElevA - dblElevB)
                    lstSeg.Add(New Segment(X1, Y1, ELEV, X2, Y2, ELEV))
                ElseIf Math.Sign(dblElevC) <> Math.Sign(dblElevA) AndAlso Math.Sign(dblElevC) <> Math.Sign(dblElevB) Then
                    X1 = Me.PointC.X - dblElevC * (Me.PointA.X - Me.PointC.X) / (dblElevA - dblElevC)
                    Y1 = Me.PointC.Y - dblElevC * (Me.PointA.Y - Me.PointC.Y) / (dblElevA - dblElevC)
                    X2 = Me.PointC.X - dblElevC * (Me.PointB.X - Me.PointC.X) / (dblElevB - dblElevC)
                    Y2 = Me.PointC.Y - dblElevC * (Me.PointB.Y - Me.PointC.Y) / (dblElevB - dblElevC)
                    lstSeg.Add(New Segment(X1, Y1, ELEV, X2, Y2, ELEV))
                End If
            End If
        Next
        Return lstSeg
    End Function
    Public ReadOnly Property ElevationAt(ByVal ChkPnt As Point3d) As Double
        Get
            'PointA: Reference point on the triangular plane 
            'PointB: Reference point on the triangular plane 
            'PointC: Reference point on the triangular plane 

            'ChkPnt: point on the triangular plane at which we want the elevation 
            Dim dblElev As Double
            Dim X1, Y1, Z1 As Double
            Dim X2, Y2, Z2 As Double
            Dim X3, Y3, Z3 As Double
            X1 = Me.PointA.X : Y1 = Me.PointA.Y : Z1 = Me.PointA.Z
            X2 = Me.PointB.X : Y2 = Me.PointB.Y : Z2 = Me.PointB.Z
            X3 = Me.PointC.X : Y3 = Me.PointC.Y : Z3 = Me.PointC.Z
            Dim A As Double = (Y2 - Y1) * (Z3 - Z1) - (Z2 - Z1) * (Y3 - Y1)
            Dim B As Double = (Z2 - Z1) * (X3 - X1) - (X2 - X1) * (Z3 - Z1)
            Dim C As Double = (X2 - X1) * (Y3 - Y1) - (Y2 - Y1) * (X3 - X1)
            Dim K1 As Double = A ^ 2 + B ^ 2 + C ^ 2
            Dim K2 As Double = K1 ^ 0.5
            Dim AX As Double = A / K2
            Dim BX As Double = B / K2
            Dim CX As Double = C / K2
            Dim K3 As Double = -AX * X1 - BX * Y1 - CX * Z1
            Dim NUM2 As Double = -(K3 + AX * ChkPnt.X + BX * ChkPnt.Y + CX)
            Dim DEN2 As Double = CX
            ' The numerator adds CX where the plane equation has CX·Z, so the quotient is the
            ' plane's Z minus 1. Adding 1 on the next line restores it. Only X and Y of ChkPnt are
            ' used.
            Dim ELEV As Double = NUM2 / DEN2
            dblElev = ELEV + 1
            Return dblElev
        End Get
    End Property
    Public Property ElevationA As Double
        Get
            Return Me.PointA.Z
        End Get
        Set(value As Double)
            ' Point3d cannot be edited in place, so the vertex is rebuilt with the new Z.
            Me.PointA = New Point3d(Me.PointA.X, Me.PointA.Y, value)
        End Set
    End Property
    Public Property ElevationB As Double
        Get
            Return Me.PointB.Z
        End Get
        Set(value As Double)
            Me.PointB = New Point3d(Me.PointB.X, Me.PointB.Y, value)
        End Set
    End Property
    Public Property ElevationC As Double
        Get
            Return Me.PointC.Z
        End Get
        Set(value As Double)
            Me.PointC = New Point3d(Me.PointC.X, Me.PointC.Y, value)
        End Set
    End Property
    Public Function Encloses(ByVal ChkPnt As Point3d, Optional ByVal IncEdg As Boolean = False) As Boolean
        Encloses = False
        ' D1, D2 and D3 are plan cross products of the point against edges BA, CB and AC. Only X
        ' and Y are used.
        Dim D1 As Double = (ChkPnt.X - Me.PointB.X) * (Me.PointA.Y - Me.PointB.Y) - (Me.PointA.X - Me.PointB.X) * (ChkPnt.Y - Me.PointB.Y)
        Dim D2 As Double = (ChkPnt.X - Me.PointC.X) * (Me.PointB.Y - Me.PointC.Y) - (Me.PointB.X - Me.PointC.X) * (ChkPnt.Y - Me.PointC.Y)
        Dim D3 As Double = (ChkPnt.X - Me.PointA.X) * (Me.PointC.Y - Me.PointA.Y) - (Me.PointC.X - Me.PointA.X) * (ChkPnt.Y - Me.PointA.Y)
        Dim hasneg As Boolean = (D1 < 0) OrElse (D2 < 0) OrElse (D3 < 0)
        Dim haspos As Boolean = (D1 > 0) OrElse (D2 > 0) OrElse (D3 > 0)
        ' The point is inside when no two signs disagree. A zero, meaning the point lies on an
        ' edge line, counts as inside, and so does every point when the triangle is collinear.
        Encloses = Not (hasneg AndAlso haspos)
        If IncEdg Then
            ' With IncEdg, points rounded to 5 decimals are also tested against each edge with a
            ' 0.01 tolerance through PntIsOnLine, so near-edge points count as enclosed too.
            Dim TR As Integer = 5
            Dim TL As Double = 0.01
            If PntIsOnLine(SupExtPoint3d.Rounded(Me.PointA, TR), SupExtPoint3d.Rounded(Me.PointB, TR), SupExtPoint3d.Rounded(ChkPnt, TR), TL) Then
                Encloses = True
            ElseIf PntIsOnLine(SupExtPoint3d.Rounded(Me.PointB, TR), SupExtPoint3d.Rounded(Me.PointC, TR), SupExtPoint3d.Rounded(ChkPnt, TR), TL) Then
                Encloses = True
            ElseIf PntIsOnLine(SupExtPoint3d.Rounded(Me.PointC, TR), SupExtPoint3d.Rounded(Me.PointA, TR), SupExtPoint3d.Rounded(ChkPnt, TR), TL) Then
                Encloses = True
            End If
        End If
    End Function
    Public Function ExitPoints(ByVal IntPnt As Point3d, ByVal ExtGrd As Double, Optional ByVal DecMth As Integer = 2) As List(Of Point3d)
        'Points on Triangle Surface with Given Gradient from a Point
        Dim lstPts As New List(Of Point3d)
        Dim lstTmp As New List(Of Point3d)
        Dim C As Point3d = Nothing
        Dim S As Double = 0
        ' Segments builds new Segment objects, so reversing ST below leaves the triangle's
        ' vertices unchanged.
        For Each ST In Me.Segments
            Dim SL As Double = ST.Length2D
            Dim FLT As Boolean = ST.IsFlat
            If Not FLT Then
                Dim I As Integer = 0
                ' The bisection assumes the grade from IntPnt rises as it moves toward the high
                ' end of the edge, so each sloping edge is first oriented uphill.
                If Not ST.IsUphill Then ST.Reverse()
                Dim LP As Double = 0
                Dim HP As Double = 1
                Dim PP As Double = 0.5
                ' Bisects the fraction of the edge length between LP and HP. It stops on a match
                ' at DecMth decimals, or when the interval narrows to 1e-8. Each edge adds at most
                ' one point.
                Do Until LP >= HP
                    Dim PN As Double = (LP + HP) * 0.5
                    C = PntOnLine(ST.BegPnt, ST.EndPnt, SL * PN)
                    S = GradePerc(IntPnt, C)
                    If FuzzEqual(HP, LP, 0.00000001) Then Exit Do
                    If RoundTo(S, DecMth).Equals(ExtGrd) Then
                        lstTmp.Add(C)
                        I += 1
                        Exit Do
                    ElseIf S < ExtGrd Then
                        LP = PN
                    ElseIf S > ExtGrd Then
                        HP = PN
                    End If
                Loop
                ' If the signed search found nothing, the edge is searched again, comparing
                ' magnitudes so a negative ExtGrd can match downhill grades.
                If I = 0 Then
                    'retry comparing absolute grades
                    LP = 0
                    HP = 1
                    PP = 0.5
                    Do Until LP >= HP
                        Dim PN As Double = (LP + HP) * 0.5
                        C = PntOnLine(ST.BegPnt, ST.EndPnt, SL * PN)
                        S = GradePerc(IntPnt, C)
                        If FuzzEqual(HP, LP, 0.00000001) Then Exit Do
                        If RoundTo(S, DecMth).Equals(ExtGrd) Then
                            lstTmp.Add(C)
                            Exit Do
                        Else
                            If Math.Abs(S) < Math.Abs(ExtGrd) Then
                                LP = PN
                            ElseIf Math.Abs(S) > Math.Abs(ExtGrd) Then
                                HP = PN
                            End If
                        End If
                    Loop
                End If
            Else
                Dim S1 As New List(Of Double)
                Dim S2 As New List(Of Point3d)
                ' A level edge has no uphill direction to bisect along, so it is sampled at
                ' SL/32000 intervals. Closest picks the sampled grade nearest ExtGrd, and its
                ' point is kept only if that grade rounds to ExtGrd.
                Dim DeltaD As Double = SL / 32000
                For D As Double = 0 To SL Step DeltaD
                    C = PntOnLine(ST.BegPnt, ST.EndPnt, D)
                    S = GradePerc(IntPnt, C)
                    S2.Add(C)
                    S1.Add(S)
                Next
                Dim N As Double = Closest(S1, ExtGrd, False)
                If RoundTo(N, DecMth) = ExtGrd Then
                    Dim I As Integer = S1.IndexOf(N)
                    lstTmp.Add(S2(I))
                End If
            End If
        Next
        ' Drops candidates within 0.0001 of IntPnt, as measured by Distance with False, so the
        ' start point itself is not returned.
        For Each Z In lstTmp
            If Distance(IntPnt, Z, False) > 0.0001 Then
                lstPts.Add(Z)
            End If
        Next
        Return lstPts
    End Function
    Public Sub Flatten()
        ' Sets every Z to 0 in place. After this, Slope is 0 and Aspect is -1 for any
        ' non-degenerate, counterclockwise triangle.
        Dim A As New Point3d(Me.PointA.X, Me.PointA.Y, 0)
        Dim B As New Point3d(Me.PointB.X, Me.PointB.Y, 0)
        Dim C As New Point3d(Me.PointC.X, Me.PointC.Y, 0)
        Me.PointA = A : Me.PointB = B : Me.PointC = C
    End Sub
    Public Function GradeRange(ByVal ChkPnt As Point3d, ByVal ExtGrd As Double) As List(Of Double)
        ' Always two items: index 0 is the lowest grade and index 1 the highest, sampled from
        ' ChkPnt to points 5% of the edge length apart along every edge.
        Dim R As List(Of Double) = New List(Of Double) 'Range  
        Dim LV As Double = Double.MaxValue
        Dim HV As Double = Double.MinValue
        For Each ST In Me.Segments
            Dim C As Point3d = Nothing
            Dim GS As Double = 0
            Dim SL As Double = ST.Length2D
            For PC As Double = 0 To 1 Step 0.05
                C = PntOnLine(ST.BegPnt, ST.EndPnt, SL * PC)
                GS = GradePerc(ChkPnt, C)
                LV = Math.Min(LV, GS)
                HV = Math.Max(HV, GS)
            Next
        Next
        R.Add(LV) : R.Add(HV)
        Return R
    End Function
    Public Function Intersect(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d) As Point3d
        Dim IntPnt As Point3d = Nothing : IntPnt = Nothing
        ' A return of 1 from RayPlaneIntersect means IntPnt holds the hit on the facet's plane.
        If RayPlaneIntersect(BegPnt, EndPnt, Me.PointA, Me.PointB, Me.PointC, IntPnt) = 1 Then
            Intersect = IntPnt
        Else
            ' Nothing on a Point3d structure gives its default value, the point (0,0,0).
            Intersect = Nothing
        End If
    End Function
    Public Function Intersections(ByVal SecTri As Triangle) As List(Of Point3d)
        'Intersect Surface Triangles
        Intersections = New List(Of Point3d)
        ' Two temporary AutoCAD Face entities, made with all edges visible, let IntersectWith find
        ' where the two facets cross. The Using blocks dispose them.
        Using acFace1 As New Face(Me.PointA, Me.PointB, Me.PointC, True, True, True, True)
            Using acFace2 As New Face(SecTri.PointA, SecTri.PointB, SecTri.PointC, True, True, True, True)
                Dim acPt3dCol As New Point3dCollection
                acFace1.IntersectWith(acFace2, Autodesk.AutoCAD.DatabaseServices.Intersect.OnBothOperands, acPt3dCol, IntPtr.Zero, IntPtr.Zero)
                Intersections = ToList3D(acPt3dCol)
            End Using
        End Using
    End Function
    Public Function MaxElev() As Double
        Dim ELEV As Double = Double.MinValue
        ELEV = Math.Max(Me.PointA.Z, ELEV)
        ELEV = Math.Max(Me.PointB.Z, ELEV)
        ELEV = Math.Max(Me.PointC.Z, ELEV)
        MaxElev = ELEV
    End Function
    Public Function MinElev() As Double
        Dim ELEV As Double = Double.MaxValue
        ELEV = Math.Min(Me.PointA.Z, ELEV)
        ELEV = Math.Min(Me.PointB.Z, ELEV)
        ELEV = Math.Min(Me.PointC.Z, ELEV)
        MinElev = ELEV
    End Function
    ''' <summary>
    ''' Leaves the points and integers at their defaults: zero coordinates and 0.
    ''' </summary>
    Public Sub New()
        _ID = -1
    End Sub
    ''' <summary>
    ''' ID is accepted but not stored; _ID is always set to -1.
    ''' </summary>
    Public Sub New(ByVal P1 As Point3d, ByVal P2 As Point3d, ByVal P3 As Point3d, Optional ByVal ID As Integer = 0)
        Me.PointA = P1
        Me.PointB = P2
        Me.PointC = P3
        _I1 = -1
        _I2 = -1
        _I3 = -1
        _ID = -1
    End Sub
    Public Sub New(ByVal P1 As Point3d, ByVal P2 As Point3d, ByVal P3 As Point3d, ByVal I1 As Integer, ByVal I2 As Integer, ByVal I3 As Integer)
        Me.PointA = P1
        Me.PointB = P2
        Me.PointC = P3
        _I1 = I1
        _I2 = I2
        _I3 = I3
        _ID = -1
    End Sub
    ''' <summary>
    ''' Any list without exactly three points leaves the triangle at its defaults, with _ID still 0.
    ''' </summary>
    Public Sub New(ByVal PntLst As List(Of Point3d))
        If PntLst.Count = 3 Then
            Me.PointA = PntLst.Item(0)
            Me.PointB = PntLst.Item(1)
            Me.PointC = PntLst.Item(2)
            _ID = -1
        End If
    End Sub
    Public ReadOnly Property Normal() As Vector3d
        Get
            Dim NX As Double = (Me.PointB.Y - Me.PointA.Y) * (Me.PointC.Z - Me.PointA.Z) - (Me.PointC.Y - Me.PointA.Y) * (Me.PointB.Z - Me.PointA.Z)
            Dim NY As Double = (Me.PointB.Z - Me.PointA.Z) * (Me.PointC.X - Me.PointA.X) - (Me.PointC.Z - Me.PointA.Z) * (Me.PointB.X - Me.PointA.X)
            Dim NZ As Double = (Me.PointB.X - Me.PointA.X) * (Me.PointC.Y - Me.PointA.Y) - (Me.PointC.X - Me.PointA.X) * (Me.PointB.Y - Me.PointA.Y)
            ' Normalises to unit length. Collinear vertices make D zero and the components NaN.
            Dim D As Double = ((NX ^ 2 + NY ^ 2 + NZ ^ 2) ^ 0.5)
            NX = NX / D : NY = NY / D : NZ = NZ / D
            Return New Vector3d(NX, NY, NZ)
        End Get
    End Property
    Public Function Offset(ByVal OfsVal As Double) As Triangle
        'A copy of the triangle is baseed on an offset upward value, and this value 
        'can be negative for an offset down value. 
        Dim TV As Vector3d = Normal()
        ' Each vertex moves along the unit normal by OfsVal. For counterclockwise vertices the
        ' normal points up, so a positive value raises the copy.
        Dim P1 As New Point3d(Me.PointA.X + TV.X * OfsVal, Me.PointA.Y + TV.Y * OfsVal, Me.PointA.Z + TV.Z * OfsVal)
        Dim P2 As New Point3d(Me.PointB.X + TV.X * OfsVal, Me.PointB.Y + TV.Y * OfsVal, Me.PointB.Z + TV.Z * OfsVal)
        Dim P3 As New Point3d(Me.PointC.X + TV.X * OfsVal, Me.PointC.Y + TV.Y * OfsVal, Me.PointC.Z + TV.Z * OfsVal)
        Offset = New Triangle(P1, P2, P3, 0)
    End Function
    Public Function OrthoCenter() As Point3d
        OrthoCenter = Nothing
        ' Reorders Me itself to counterclockwise, as Reverse does, before building the side lines.
        If Me.Clockwise Then Me.Reverse()
        Dim MAB As Double = TorneTix.Distance(Me.PointA, Me.PointB, False) * 0.5
        Dim MBC As Double = TorneTix.Distance(Me.PointB, Me.PointC, False) * 0.5
        Dim MCA As Double = TorneTix.Distance(Me.PointC, Me.PointA, False) * 0.5
        ' For each side, PointLeft and PointRight at half the side's length give two points.
        ' PntIntDirDir then intersects the lines through them pairwise.
        Dim A1 As Point3d = PointLeft(Me.PointA, Me.PointB, MAB, 1)
        Dim A2 As Point3d = PointRight(Me.PointA, Me.PointB, MAB, 1)
        Dim B1 As Point3d = PointLeft(Me.PointB, Me.PointC, MBC, 1)
        Dim B2 As Point3d = PointRight(Me.PointB, Me.PointC, MBC, 1)
        Dim C1 As Point3d = PointLeft(Me.PointC, Me.PointA, MCA, 1)
        Dim C2 As Point3d = PointRight(Me.PointC, Me.PointA, MCA, 1)
        Dim R1 As Integer : Dim AXIS1 As Point3d
        Dim R2 As Integer : Dim AXIS2 As Point3d
        Dim R3 As Integer : Dim AXIS3 As Point3d
        R1 = PntIntDirDir(A2, A1, B2, B1, AXIS1)
        R2 = PntIntDirDir(B2, B1, C2, C1, AXIS2)
        R3 = PntIntDirDir(C2, C1, A2, A1, AXIS3)
        ' A point is returned only when all three pairwise intersections agree under FuzzEquals.
        ' Otherwise the result is the default (0,0,0).
        If FuzzEquals(AXIS1, AXIS2, True) AndAlso FuzzEquals(AXIS2, AXIS3, True) Then
            OrthoCenter = AXIS1
        Else
            OrthoCenter = Nothing
        End If
    End Function
    Public Property PointA As Point3d
        Get
            Return _P1
        End Get
        Set(value As Point3d)
            _P1 = value
        End Set
    End Property
    Public Property PointB As Point3d
        Get
            Return _P2
        End Get
        Set(value As Point3d)
            _P2 = value
        End Set
    End Property
    Public Property PointC As Point3d
        Get
            Return _P3
        End Get
        Set(value As Point3d)
            _P3 = value
        End Set
    End Property
    Public ReadOnly Property Points As List(Of Point3d)
        Get
            ' A new list of copied Point3d values, so editing it does not change the triangle.
            Return New List(Of Point3d)(New Point3d() {_P1, _P2, _P3})
        End Get
    End Property
    Public Sub Reverse()
        ' Swapping B and C flips the winding and so the sign of Normal and Slope. _I2 and _I3 are
        ' left where they are.
        SwapWith(Of Point3d)(_P2, _P3)
    End Sub
    Public ReadOnly Property Segments() As List(Of Segment)
        Get
            Dim S As New List(Of Segment)
            ' Edges run A→B, B→C, C→A, each carrying the integers of its two end vertices.
            S.Add(New Segment(Me.PointA, Me.PointB, _I1, _I2))
            S.Add(New Segment(Me.PointB, Me.PointC, _I2, _I3))
            S.Add(New Segment(Me.PointC, Me.PointA, _I3, _I1))
            Return S
        End Get
    End Property
    Public ReadOnly Property SideAB As Double
        Get
            Return Distance(Me.PointA, Me.PointB, False)
        End Get
    End Property
    Public ReadOnly Property SideBC As Double
        Get
            Return Distance(Me.PointB, Me.PointC, False)
        End Get
    End Property
    Public ReadOnly Property SideCA As Double
        Get
            Return Distance(Me.PointC, Me.PointA, False)
        End Get
    End Property
    Public ReadOnly Property Slope As Double
        Get
            Dim NX As Double = (Me.PointB.Y - Me.PointA.Y) * (Me.PointC.Z - Me.PointA.Z) - (Me.PointC.Y - Me.PointA.Y) * (Me.PointB.Z - Me.PointA.Z)
            Dim NY As Double = (Me.PointB.Z - Me.PointA.Z) * (Me.PointC.X - Me.PointA.X) - (Me.PointC.Z - Me.PointA.Z) * (Me.PointB.X - Me.PointA.X)
            Dim NZ As Double = (Me.PointB.X - Me.PointA.X) * (Me.PointC.Y - Me.PointA.Y) - (Me.PointC.X - Me.PointA.X) * (Me.PointB.Y - Me.PointA.Y)
            ' Same normal and formula as the SLOPE value inside Aspect. A vertical facet, where NZ
            ' is 0, divides by zero and gives Infinity or NaN.
            Return 100 * ((NX ^ 2 + NY ^ 2) ^ 0.5 / NZ)
        End Get
    End Property

End Class
