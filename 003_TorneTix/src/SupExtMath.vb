Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Two angle conventions are used here. Azimuth, Angle3P, PntPolar and PntIsOnLine work in degrees
''' clockwise from north (+Y). AngleMath works in radians counterclockwise from +X. Everything
''' except the 3D distance, PntOnLine/PntPerpendicular elevations and RayPlaneIntersect is measured
''' in plan and ignores Z.
''' </summary>
Public Module SupExtMath
    Public Function Angle3P(ByVal HubPnt As Point3d, ByVal AngPt1 As Point3d, ByVal AngPt2 As Point3d, ByVal ClkWis As Boolean) As Double
        Dim StaAzi As Double = TorneTix.Azimuth(HubPnt, AngPt1)
        Dim EndAzi As Double = TorneTix.Azimuth(HubPnt, AngPt2)
        Dim RetAng As Double

        ' Set the azimuths appropriately
        If ClkWis Then
            ' Adding 360 keeps the sweep in 0 up to but not including 360. For clockwise from 350
            ' to 10: 370 - 350 = 20. Equal azimuths give 0.
            If EndAzi < StaAzi Then EndAzi += 360.0
            RetAng = EndAzi - StaAzi
        Else
            If EndAzi > StaAzi Then StaAzi += 360
            RetAng = StaAzi - EndAzi
        End If
        Return RetAng
    End Function
    Public Function AngleInt(ByVal HubPnt As Point3d, ByVal AngPt1 As Point3d, ByVal AngPt2 As Point3d) As Double
        ' This function calculates the internal angle between two line elements
        ' that share a common point.

        ' http://www.wikihow.com/Find-Missing-Angles-Between-Two-Sides-of-a-Triangle

        Dim d1 As Double = TorneTix.Distance(HubPnt, AngPt2)
        Dim d2 As Double = TorneTix.Distance(AngPt1, AngPt2)
        Dim d3 As Double = TorneTix.Distance(HubPnt, AngPt1)

        ' This is the law of cosines with d2 opposite the hub, so the result is 0..180 degrees
        ' regardless of turn direction. For hub (0,0), (1,0), (0,1): (2-1-1)/-2 = 0 → 90.
        Dim Arc As Double = (d2 ^ 2 - d1 ^ 2 - d3 ^ 2) / (-2 * d1 * d3)
        Dim Rad As Double = DotNetSupp.GenMath.ArcCosine(Arc)

        Return DotNetSupp.GenDouble.ToDegrees(Rad)
    End Function
    Public Function AngleMath(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d) As Double
        Dim RetAng As Double = 0
        ' Vertical lines are handled separately to avoid dividing by zero. Coincident points fall
        ' into the south branch.
        If BegPnt.X = EndPnt.X Then
            If BegPnt.Y < EndPnt.Y Then
                'north  
                RetAng = Math.PI / 2
            Else
                'south  
                RetAng = 3 * Math.PI / 2
            End If
        Else
            RetAng = Math.Atan((EndPnt.Y - BegPnt.Y) / (EndPnt.X - BegPnt.X))
            ' This restores the quadrant Atan loses. For DX=-1, DY=-1: π + π/4 = 5π/4. The result
            ' is in 0 up to but not including 2π.
            If BegPnt.X > EndPnt.X Then
                RetAng = Math.PI + RetAng
            Else
                If RetAng < 0 Then RetAng = 2 * Math.PI + RetAng
            End If
        End If

        Return RetAng
    End Function
    Public Function AngleMath(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double) As Double
        Dim RetAng As Double = 0
        If X1 = X2 Then
            If Y1 < Y2 Then
                'north  
                RetAng = Math.PI / 2
            Else
                'south  
                RetAng = 3 * Math.PI / 2
            End If
        Else
            RetAng = Math.Atan((Y2 - Y1) / (X2 - X1))
            If X1 > X2 Then
                RetAng = Math.PI + RetAng
            Else
                If RetAng < 0 Then RetAng = 2 * Math.PI + RetAng
            End If
        End If

        Return RetAng
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function Azimuth(ByVal Point1 As Point3d, ByVal Point2 As Point3d) As Double
        Dim RetAzi As Double = 0.0
        Dim DX As Double = Point2.X - Point1.X
        Dim DY As Double = Point2.Y - Point1.Y
        'Adjust Azimuth
        If DY <> 0.0 AndAlso DX <> 0.0 Then
            ' Atan covers only -90..90, so west-going lines get 180 added. For DX=-1, DY=1: 90 +
            ' 45 + 180 = 315. Coincident points return 0.
            RetAzi = 90.0 - (Math.Atan(DY / DX) * (180.0 / Math.PI))
            If DX < 0.0 Then RetAzi += 180.0
        ElseIf DY > 0.0 AndAlso DX = 0.0 Then
            RetAzi = 0.0
        ElseIf DY < 0.0 AndAlso DX = 0.0 Then
            RetAzi = 180.0
        ElseIf DY = 0.0 AndAlso DX < 0.0 Then
            RetAzi = 270.0
        ElseIf DY = 0.0 AndAlso DX > 0.0 Then
            RetAzi = 90.0
        End If

        Return RetAzi
    End Function
    Public Function AzimuthMiddle(ByVal HubPnt As Point3d, ByVal BakPnt As Point3d, ByVal ForPnt As Point3d, ByVal ClkWis As Boolean) As Double
        ' This function calculates that azimuth between to azimuths for any two line elements that form a PI.

        Dim RetAzi As Double = -1
        Dim BakAzi As Double = TorneTix.Azimuth(HubPnt, BakPnt)
        Dim ForAzi As Double = TorneTix.Azimuth(HubPnt, ForPnt)
        ' The angle is swept opposite to ClkWis. Half of it is added to the azimuth that lies on
        ' the far side of the sweep, which gives the bisector. For back 0, forward 90: false gives
        ' 45, and true gives the 270 sweep, so 90 + 135 = 225.
        Dim IntAng As Double = TorneTix.Angle3P(HubPnt, BakPnt, ForPnt, Not ClkWis)

        If ClkWis Then
            RetAzi = DotNetSupp.GenMath.AzimuthNormal(DotNetSupp.GenDouble.Add(ForAzi, DotNetSupp.GenDouble.DivideBy(IntAng, 2)))
        Else
            RetAzi = DotNetSupp.GenMath.AzimuthNormal(DotNetSupp.GenDouble.Add(BakAzi, DotNetSupp.GenDouble.DivideBy(IntAng, 2)))
        End If

        Return RetAzi
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function Distance(ByVal Point1 As Point3d, ByVal Point2 As Point3d, Optional ByVal Use3D As Boolean = False) As Double
        Dim DltNrt As Double = Point2.X - Point1.X
        Dim DltEst As Double = Point2.Y - Point1.Y

        ' By default Z is ignored and this is the plan distance.
        If Not Use3D Then
            Return Math.Sqrt(DltEst * DltEst + DltNrt * DltNrt)
        Else
            Dim DltElv As Double = Point2.Z - Point1.Z
            Return Math.Sqrt(DltEst * DltEst + DltNrt * DltNrt + DltElv * DltElv)
        End If
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function Distance(ByVal Point1 As Point3d, ByVal Point2 As Point3d, ByVal BulFac As Double) As Double
        ' With this function, the arc of a polyline can be computed

        Dim DltNrt As Double = Point2.X - Point1.X
        Dim DltEst As Double = Point2.Y - Point1.Y
        Dim MscDis As Double = Math.Sqrt(DltEst * DltEst + DltNrt * DltNrt)
        If BulFac <> 0 Then
            ' Bulge is tan(θ/4), so this is the included angle θ and the radius is half-chord /
            ' sin(θ/2). For bulge 1 and chord 2: θ = π, R = 1, arc = π. The sign of the bulge (arc
            ' direction) is dropped.
            Dim TncAng As Double = (Math.Atan(Math.Abs(BulFac)) * 4)
            Dim RadVal As Double = Math.Abs((((MscDis * 0.5) / Math.Sin((Math.Atan(Math.Abs(BulFac)) * 2)))))
            MscDis = Math.Abs((TncAng * RadVal))
        End If

        Return MscDis
    End Function
    Public Function GradePerc(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d) As Double
        Dim RetPer As Double = 0

        Dim DltElv As Double = EndPnt.Z - BegPnt.Z
        Dim HorDis As Double = Distance(BegPnt, EndPnt)

        If HorDis <> 0 Then
            ' Run is the plan distance. A rise of 2 over 50 gives 4. Points stacked vertically or
            ' coincident return 0.
            RetPer = (DltElv / HorDis) * 100.0
        Else
            RetPer = 0
        End If

        Return RetPer
    End Function
    Public Function PntEqual(ByVal ChkPt1 As Point3d, ByVal ChkPt2 As Point3d, ByVal ConElv As Boolean, Optional ByVal ErrDis As Double = 0.00000001) As Boolean
        Dim RetEql As Boolean
        RetEql = False
        ' Each axis is checked separately with a strict <, so the tolerance is a box, not a
        ' sphere, and ErrDis 0 never matches.
        If Math.Abs(ChkPt1.X - ChkPt2.X) < ErrDis Then
            If Math.Abs(ChkPt1.Y - ChkPt2.Y) < ErrDis Then
                If ConElv Then
                    If Math.Abs(ChkPt1.Z - ChkPt2.Z) < ErrDis Then
                        RetEql = True
                    End If
                Else
                    RetEql = True
                End If
            End If

        End If
        Return RetEql
    End Function
    Public Sub PntExtents(ByVal ChkPts As List(Of Point3d), ByRef MinPnt As Point3d, ByRef MaxPnt As Point3d)
        Dim MinNrt As Double = Double.MaxValue
        Dim MinEst As Double = Double.MaxValue
        Dim MinElv As Double = Double.MaxValue
        Dim MaxNrt As Double = Double.MinValue
        Dim MaxEst As Double = Double.MinValue
        Dim MaxElv As Double = Double.MinValue

        ' An empty list leaves MinPnt at Double.MaxValue and MaxPnt at Double.MinValue, so MinPnt
        ' ends up above MaxPnt.
        For Each RetPnt As Point3d In ChkPts
            MinEst = Math.Min(MinEst, RetPnt.X)
            MinNrt = Math.Min(MinNrt, RetPnt.Y)
            MinElv = Math.Min(MinElv, RetPnt.Z)
            MaxEst = Math.Max(MaxEst, RetPnt.X)
            MaxNrt = Math.Max(MaxNrt, RetPnt.Y)
            MaxElv = Math.Max(MaxElv, RetPnt.Z)
        Next

        MinPnt = New Point3d(MinEst, MinNrt, MinElv)
        MaxPnt = New Point3d(MaxEst, MaxNrt, MaxElv)
    End Sub
    <System.Runtime.CompilerServices.Extension()>
    Public Function PntInPoly(ByVal ChkPnt As Point3d, ByVal BndExt As Extents3d, ByVal PntLst As List(Of Point3d), Optional ByVal CntEdg As Boolean = False) As Boolean
        Dim RetBol As Boolean = False
        If SupExtExtents3d.Encloses(BndExt, ChkPnt, True) Then
            Dim TsdPnt As Point3d = New Point3d
            Dim TstPnt As Point3d = New Point3d
            Dim IntCnt As UInt32 = 0
            Dim IntVal As UInt32 = 0
            Dim NewPnt As List(Of Point3d) = New List(Of Point3d)
            ' Closed is given a copy, so the caller's PntLst is never the list passed to it.
            NewPnt.AddRange(PntLst)
            NewPnt = SupExtPoint3d.Closed(NewPnt, True, 0.00000001)
            ' The test ray runs toward +X to 10 units past the box, so it reaches every edge to
            ' the right of ChkPnt. Only X and Y matter to PntIntDirDir, so Z 0 is harmless.
            TsdPnt = New Point3d(BndExt.MaxPoint.X + 10, ChkPnt.Y, 0)
            For IntChk As UInt32 = 0 To NewPnt.Count - 2
                IntVal = TorneTix.PntIntDirDir(ChkPnt, TsdPnt, NewPnt.Item(IntChk), NewPnt.Item(IntChk + 1), TstPnt)
                ' A vertex on the ray (code 3 at the edge's start, 4 at its end) counts only for an
                ' edge whose other end is above it: once where the outline crosses there, twice or not
                ' at all where it only touches. An odd count means ChkPnt is inside.
                If IntVal = 1 Or (IntVal = 3 And NewPnt.Item(IntChk + 1).Y > NewPnt.Item(IntChk).Y) Or (IntVal = 4 And NewPnt.Item(IntChk).Y > NewPnt.Item(IntChk + 1).Y) Then IntCnt += 1
            Next
            If (IntCnt Mod 2) = 1 Then
                RetBol = True
            Else
                ' An even count still lets a point on a vertex or an edge count as inside when
                ' CntEdg is set.
                If CntEdg Then
                    For Each TstPtn As Point3d In NewPnt
                        If PntEqual(ChkPnt, TstPtn, False) Then
                            RetBol = True
                            Exit For
                        End If
                    Next
                    If Not RetBol Then
                        For IntChk As UInt32 = 0 To NewPnt.Count - 2
                            If TorneTix.PntIsOnLine(NewPnt.Item(IntChk), NewPnt.Item(IntChk + 1), ChkPnt) Then
                                RetBol = True
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If
        End If
        Return RetBol
    End Function
    Public Function PntIntDirDir(ByVal BasPt1 As Point3d, ByVal PrjPt1 As Point3d, ByVal BasPt2 As Point3d, ByVal PrjPt2 As Point3d, ByRef RetPnt As Point3d) As Integer
        ' http://www.vbforums.com/showthread.php?329013-Determining-the-intersection-of-four-points

        Dim x1 As Double = BasPt1.X
        Dim y1 As Double = BasPt1.Y
        Dim x2 As Double = PrjPt1.X
        Dim y2 As Double = PrjPt1.Y
        Dim x3 As Double = BasPt2.X
        Dim y3 As Double = BasPt2.Y
        Dim x4 As Double = PrjPt2.X
        Dim y4 As Double = PrjPt2.Y
        Dim mua As Double
        Dim mub As Double
        Dim denom As Double
        Dim numera As Double
        Dim numerb As Double
        Dim myx As Double
        Dim myy As Double
        Dim IntPtr As Integer = 0
        '1-Lines cross, 2-Lines don't cross, 3-Line2 start cross Line1, 4-Line2 end cross Line1, 5-Line1 start or end cross Line2

        numera = (y1 - y3) * (x4 - x3) - (x1 - x3) * (y4 - y3)
        numerb = (y1 - y3) * (x2 - x1) - (x1 - x3) * (y2 - y1)
        denom = (x2 - x1) * (y4 - y3) - (y2 - y1) * (x4 - x3)
        ' Parallel or collinear lines leave RetPnt untouched and return 0.
        If denom = 0 Then
            Exit Function
        End If
        ' mua is the position along BasPt1→PrjPt1 and mub along BasPt2→PrjPt2, where 0 is the
        ' start and 1 is the end. RetPnt is set even for code 2, where the lines meet outside the
        ' segments.
        mua = numera / denom
        mub = numerb / denom
        myx = (x1 + mua * (x2 - x1))
        myy = (y1 + mua * (y2 - y1))

        RetPnt = New Point3d(myx, myy, 0)

        If mua > 0 AndAlso mua < 1 AndAlso mub > 0 AndAlso mub < 1 Then
            IntPtr = 1
        ElseIf mua < 0 OrElse mua > 1 OrElse mub < 0 OrElse mub > 1 Then
            IntPtr = 2
        ElseIf PntEqual(RetPnt, BasPt2, False) Then
            IntPtr = 3
        ElseIf PntEqual(RetPnt, PrjPt2, False) Then
            IntPtr = 4
        Else
            IntPtr = 5
        End If

        Return IntPtr
    End Function
    Public Function PntIntDirDis(ByVal LinPt1 As Point3d, ByVal LinPt2 As Point3d, ByVal CenPnt As Point3d, ByVal Radius As Double, _
                                 ByRef SolPt1 As Point3d, ByRef SolPt2 As Point3d) As Integer
        ' http://www.vbforums.com/showthread.php?382157-Enhanced-line-circle-intersection-distance-formula

        Dim dx As Double = LinPt2.X - LinPt1.X
        Dim dy As Double = LinPt2.Y - LinPt1.Y

        Dim A As Double = dx * dx + dy * dy
        Dim B As Double = 2 * (dx * (LinPt1.X - CenPnt.X) + dy * (LinPt1.Y - CenPnt.Y))
        Dim c As Double = (LinPt1.X - CenPnt.X) * (LinPt1.X - CenPnt.X) + (LinPt1.Y - CenPnt.Y) * (LinPt1.Y - CenPnt.Y) - Radius * Radius
        Dim D As Double = B * B - 4 * A * c

        ' The line is infinite and t is not clamped to 0..1. When 0 is returned, SolPt1 and SolPt2
        ' are left unchanged.
        If A <= 0.0000001 Or D < 0 Then
            ' No intersections, we return 0 points.
            Return 0
        End If

        Dim t As Double
        ' Only an exact zero discriminant counts as tangent. A near-tangent line returns two
        ' almost equal points.
        If D = 0 Then
            ' One Intersection.
            t = -B / (2 * A)
            SolPt1 = New Point3d((LinPt1.X + t * dx), (LinPt1.Y + t * dy), 0)
            SolPt2 = New Point3d(0, 0, 0)
            Return 1
        Else
            ' Two interscetions
            t = (-B + Math.Sqrt(D)) / (2 * A)
            SolPt1 = New Point3d((LinPt1.X + t * dx), (LinPt1.Y + t * dy), 0)
            t = (-B - Math.Sqrt(D)) / (2 * A)
            SolPt2 = New Point3d((LinPt1.X + t * dx), (LinPt1.Y + t * dy), 0)
            Return 2
        End If
    End Function
    Public Function PntIntDisDis(ByVal PntOne As Point3d, ByVal DisOne As Double, ByVal PntTwo As Point3d, ByVal DisTwo As Double, _
                                 ByRef SolPt1 As Point3d, ByRef SolPt2 As Point3d) As Boolean
        Dim RetBol As Boolean = False

        Dim x0 As Double
        Dim y0 As Double
        Dim x1 As Double
        Dim y1 As Double
        Dim x2 As Double
        Dim Y2 As Double
        Dim a As Double
        Dim h As Double
        Dim rx As Double
        Dim ry As Double

        Dim D As Double = Distance(PntOne, PntTwo)

        ' Non intersecting
        If D > DisOne + DisTwo Then
            Return RetBol
        End If

        ' One circle within other 
        If D < Math.Abs(DisOne - DisTwo) Then
            Return RetBol
        End If

        x0 = PntOne.X
        y0 = PntOne.Y
        x1 = PntTwo.X
        y1 = PntTwo.Y

        ' VB is case-insensitive, so A is the a declared above. It is the distance from PntOne
        ' along the centre line to the chord midpoint, and h is half the chord. For centres (0,0)
        ' and (4,0) with radii 5 and 3: a = 4, h = 3, giving (4,3) and (4,-3).
        A = ((DisOne * DisOne) - (DisTwo * DisTwo) + (D * D)) / (2 * D)

        x2 = x0 + (x1 - x0) * A / D
        Y2 = y0 + (y1 - y0) * A / D
        h = Math.Sqrt((DisOne * DisOne) - (A * A))
        rx = -(y1 - y0) * (h / D)
        ry = (x1 - x0) * (h / D)

        ' SolPt1 lies to the left of the direction PntOne→PntTwo. Tangent circles give two equal
        ' points.
        SolPt1 = New Point3d((x2 + rx), (Y2 + ry), 0)
        SolPt2 = New Point3d((x2 - rx), (Y2 - ry), 0)

        RetBol = True

        Return RetBol
    End Function
    Public Function PntIsOnLine(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal ChkPnt As Point3d, Optional AngFuz As Double = 0.01) As Boolean
        ' This function checks to see if a point is on a line

        Dim RetBoo As Boolean = False
        Dim BegEnd As Double = TorneTix.Azimuth(BegPnt, EndPnt)
        Dim BegChk As Double = TorneTix.Azimuth(BegPnt, ChkPnt)
        ' The tolerance is an angle, so the allowed offset grows with distance from BegPnt. At 100
        ' units, 0.01° is about 0.017. Points behind BegPnt have the opposite azimuth, and points
        ' past EndPnt fail the distance test.
        If DotNetSupp.GenDouble.FuzzEqual(BegEnd, BegChk, AngFuz) Then
            Dim DisBeg As Double = TorneTix.Distance(BegPnt, ChkPnt)
            Dim DisSeg As Double = TorneTix.Distance(BegPnt, EndPnt)
            If DisBeg <= DisSeg Then RetBoo = True
        End If

        Return RetBoo
    End Function
    Public Function PntOnLine(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal HorDis As Double) As Point3d
        Dim RetPnt As Point3d
        If Not PntEqual(BegPnt, EndPnt, False) Then
            Dim SegAzi As Double = TorneTix.Azimuth(BegPnt, EndPnt)
            Dim SegDis As Double = TorneTix.Distance(BegPnt, EndPnt)
            Dim NewPnt As Point3d = TorneTix.PntPolar(BegPnt, SegAzi, HorDis)
            Dim PntDis As Double = TorneTix.Distance(BegPnt, EndPnt)
            ' HorDis is a plan distance and may go past EndPnt. Z is interpolated by the plan
            ' fraction. For Z 10→20 over 100 and HorDis 25, Z = 12.5.
            RetPnt = New Point3d(NewPnt.X, NewPnt.Y, BegPnt.Z + ((HorDis / PntDis) * (EndPnt.Z - BegPnt.Z)))
        Else
            ' If the ends coincide in plan, the point moves vertically by HorDis, upward only when
            ' EndPnt is higher.
            RetPnt = New Point3d(BegPnt.X, BegPnt.Y, BegPnt.Z + IIf(EndPnt.Z > BegPnt.Z, HorDis, -HorDis))
        End If
        Return RetPnt
    End Function
    Public Function PntPolar(ByVal BegPnt As Point3d, ByVal UseAzi As Double, ByVal UseDis As Double, Optional ByVal SetElv As Double = Double.MinValue) As Point3d
        Dim RetPnt As Point3d

        Dim CalNth As Double
        Dim CalEst As Double
        ' Azimuth runs clockwise from north, so Y takes the cosine and X the sine. Azimuth 90 with
        ' distance 10 adds 10 to X.
        CalNth = BegPnt.Y + UseDis * Math.Cos(UseAzi * (Math.PI / 180))
        CalEst = BegPnt.X + UseDis * Math.Sin(UseAzi * (Math.PI / 180))
        ' Double.MinValue means "keep BegPnt.Z", so that value itself can never be set as an
        ' elevation.
        Dim CalElv As Double = IIf(SetElv > Double.MinValue, SetElv, BegPnt.Z)

        RetPnt = New Point3d(CalEst, CalNth, CalElv)

        Return RetPnt
    End Function
    Public Function PntPerpendicular(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal PrjPnt As Point3d) As Point3d
        ' Returns the point along a line that intersects a line segment (between two points) at a
        ' perpedicular or 90 degree angle from a project point.

        ' http://stackoverflow.com/questions/17692922/how-to-project-a-point-onto-a-line

        Dim RetPnt As Point3d
        Dim b As Double
        ' b scales the normal (-dy, dx) that carries PrjPnt onto the line. For Beg (0,0), End
        ' (10,0), Prj (3,4): b = -0.4, giving (3,0).
        b = (((EndPnt.Y - BegPnt.Y) * (PrjPnt.X - BegPnt.X)) - ((EndPnt.X - BegPnt.X) * (PrjPnt.Y - BegPnt.Y))) / ((EndPnt.Y - BegPnt.Y) ^ 2 + (EndPnt.X - BegPnt.X) ^ 2)
        Dim X As Double
        Dim Y As Double
        X = PrjPnt.X - b * (EndPnt.Y - BegPnt.Y)
        Y = PrjPnt.Y + b * (EndPnt.X - BegPnt.X)

        Dim DltDis As Double = TorneTix.Distance(BegPnt, New Point3d(X, Y, 0))
        Dim SegDis As Double = TorneTix.Distance(BegPnt, EndPnt)
        Dim Z As Double = BegPnt.Z + ((DltDis / SegDis) * (EndPnt.Z - BegPnt.Z))

        RetPnt = New Point3d(X, Y, Z)
        Return RetPnt
    End Function
    Public Function RayPlaneIntersect(ByVal RayPt1 As Point3d, ByVal RayPt2 As Point3d, ByVal TriPt1 As Point3d, ByVal TriPt2 As Point3d, ByVal TriPt3 As Point3d, ByRef RetPnt As Point3d) As Integer
        ' This function calculates the intersecton of a straight line with a plane in three dimensional space

        ' http://www.dreamincode.net/forums/topic/226557-ray-tracing-line-plane-intersection-c-xna-bsp/

        Dim A As Double
        Dim b As Double
        Dim c As Double
        Dim d As Double
        Dim T As Double
        Dim m As Double
        Dim n As Double
        Dim IntNrm As Point3d
        Dim IntPtr As Integer = 0

        'Calculate plane
        A = (TriPt2.Y - TriPt1.Y) * (TriPt3.Z - TriPt1.Z) - (TriPt2.Z - TriPt1.Z) * (TriPt3.Y - TriPt1.Y)
        b = (TriPt2.Z - TriPt1.Z) * (TriPt3.X - TriPt1.X) - (TriPt2.X - TriPt1.X) * (TriPt3.Z - TriPt1.Z)
        c = (TriPt2.X - TriPt1.X) * (TriPt3.Y - TriPt1.Y) - (TriPt2.Y - TriPt1.Y) * (TriPt3.X - TriPt1.X)

        'Normalize the plane
        IntNrm = New Point3d(A, b, c)
        SupExtPoint3d.Normalize(IntNrm)

        ' Get d value
        d = (-IntNrm.X * TriPt1.X - IntNrm.Y * TriPt1.Y - IntNrm.Z * TriPt1.Z)

        'calculate
        m = IntNrm.X * (RayPt2.X - RayPt1.X) + IntNrm.Y * (RayPt2.Y - RayPt1.Y) + IntNrm.Z * (RayPt2.Z - RayPt1.Z)

        'Test if parallel
        If Math.Abs(m) > 0 Then
            'Get t
            n = -(d + IntNrm.X * RayPt1.X + IntNrm.Y * RayPt1.Y + IntNrm.Z * RayPt1.Z)
            T = n / m

            'Calculate intersection point
            A = RayPt1.X + T * (RayPt2.X - RayPt1.X)
            b = RayPt1.Y + T * (RayPt2.Y - RayPt1.Y)
            c = RayPt1.Z + T * (RayPt2.Z - RayPt1.Z)

            RetPnt = New Point3d(A, b, c)

            'Find out if the intersection point is within the first segmnet of the ray
            If T < 0 Or T > 1 Then
                'No it isn't
                ' If the plane is between the ray then there is no intersection between the ray and the triangle
                ' If the plane is behind the ray start then there coud be an intersection with the other triangle
                ' Set the intersection point and then find out if the point lies within the triangle
                Dim InTriangle As Boolean = False
                Dim Sides(2) As Integer
                Sides(0) = SupExtPoint3d.WhichSide(RetPnt, TriPt1, TriPt2)
                Sides(1) = SupExtPoint3d.WhichSide(RetPnt, TriPt2, TriPt3)
                Sides(2) = SupExtPoint3d.WhichSide(RetPnt, TriPt3, TriPt1)
                If Sides(1).Equals(Sides(0)) AndAlso Sides(2).Equals(Sides(0)) Then
                    InTriangle = True
                ElseIf Sides(0).Equals(0) OrElse Sides(1).Equals(0) OrElse Sides(2).Equals(0) Then
                    InTriangle = True
                End If

                ' If the triangle has been crossed then set the return point
                IntPtr = IIf(InTriangle, 1, 2)

            Else 'Intersection point is between first segment
                ' Find the sum of the angles between the intersection point and the Triangle points. If it's
                ' 360 degrees then the point is within the triangle else it is outside

                ' Create three vectors from the IntersectionPoint and the triangle points.
                Dim u As Point3d = New Point3d(TriPt1.X - A, TriPt1.Y - b, TriPt1.Z - c)
                SupExtPoint3d.Normalize(u)
                Dim v As Point3d = New Point3d(TriPt2.X - A, TriPt2.Y - b, TriPt2.Z - c)
                SupExtPoint3d.Normalize(v)
                Dim w As Point3d = New Point3d(TriPt3.X - A, TriPt3.Y - b, TriPt3.Z - c)
                SupExtPoint3d.Normalize(w)

                'Find angle between the first and second point
                Dim uv As Double = u.X * v.X + u.Y * v.Y + u.Z * v.Z
                'Find the angle between the second and third point
                Dim vw As Double = v.X * w.X + v.Y * w.Y + v.Z * w.Z
                ' Find the angle between the third and first point
                Dim wu As Double = w.X * u.X + w.Y * u.Y + w.Z * u.Z
                ' Calculate the sum of the angles
                'This calculated the sum of the angles between the measurement point and the points of the triangle.

                Dim RetAng As Double = (DotNetSupp.GenMath.ArcCosine(uv) + DotNetSupp.GenMath.ArcCosine(vw) + DotNetSupp.GenMath.ArcCosine(wu)) * (180 / Math.PI)

                'Test the sum of the angles
                If Math.Abs(RetAng - 360) > 0.00000001 Then
                    'Measurement point is outside triangle
                    IntPtr = 0
                Else
                    'Measurement point is inside triangle
                    IntPtr = 1
                End If
            End If
        End If

        Return IntPtr
    End Function
End Module
