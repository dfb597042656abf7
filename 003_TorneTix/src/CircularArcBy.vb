' Builds AutoCAD CircularArc3d objects from survey-style curve data such as chord, radius, delta
' angle, arc length, tangent length or bulge, and always defines the arc by three points: start,
' mid-arc and end. Most public functions first reduce their inputs to a radius and a delta angle
' in degrees, then call CalcCommon. CalcCommon places the center beside the start point, square to
' the incoming tangent that runs from the back point to the start point. It then rotates around
' that center to get the mid and end points. CenterEnds, ChordBulge and ChordTangent instead
' offset a mid-arc point from the chord's midpoint.
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Public Module CircularArcBy
    ''' <summary>
    ''' Averages the two center-to-end distances for the radius, so ends that are not exactly
    ''' equidistant still give one circle. The mid-arc point lies on that circle in the direction of
    ''' the chord midpoint as seen from the center.
    ''' </summary>
    Public Function CenterEnds(ByVal BegPnt As Point3d, ByVal CenPnt As Point3d, ByVal EndPnt As Point3d) As CircularArc3d
        Dim LenVal As New List(Of Double)
        LenVal.Add(SupExtMath.Distance(CenPnt, BegPnt))
        LenVal.Add(SupExtMath.Distance(CenPnt, EndPnt))
        Dim RadVal As Double = GenDouble.Average(LenVal)

        Dim CirPnt As Point3d = SupExtPoint3d.HalfWayTo(BegPnt, EndPnt)
        Dim ApoPnt As Point3d = SupExtMath.PntPolar(CenPnt, SupExtMath.Azimuth(CenPnt, CirPnt), RadVal)
        Return New CircularArc3d(BegPnt, ApoPnt, EndPnt)
    End Function
    Public Function BulgeChord(ByVal BegPnt As Point3d, ByVal BakPnt As Point3d, ByVal BulFac As Double, ByVal ChdDis As Double, ByVal TrnDir As ExtCircularArc.TurnDirection) As CircularArc3d
        ' Bulge is tan(delta/4), so delta = 4·atan(|bulge|). For example, a bulge of 1 gives atan
        ' = 45° and delta = 180°.
        Dim IntAng As Double = GenConvert.Rad2Deg(System.Math.Atan(System.Math.Abs(BulFac)) * 4)
        ' Works out to R = (chord/2) / sin(delta/2). Bulge 1 with a chord of 10 gives R = 5 / sin
        ' 90° = 5.
        Dim RadVal As Double = System.Math.Abs((ChdDis / 2) / System.Math.Sin(System.Math.Atan(System.Math.Abs(BulFac)) * 2))
        Dim ApoPts As List(Of Point3d) = CalcCommon(BegPnt, BakPnt, IntAng, RadVal, TrnDir)
        Return New CircularArc3d(ApoPts(0), ApoPts(1), ApoPts(2))
    End Function
    Public Function ChordBulge(ByVal ChdBeg As Point3d, ByVal ChdEnd As Point3d, ByVal BulFac As Double, ByVal ArcDir As ExtCircularArc.ArcDirection) As CircularArc3d
        ' A zero bulge is a straight segment, so the function returns Nothing instead of an arc.
        If Not (BulFac = 0) Then
            Dim BegBrg As Double = SupExtMath.Azimuth(ChdBeg, ChdEnd)
            Dim ChdLen As Double = SupExtMath.Distance(ChdBeg, ChdEnd)
            Dim ChdMid As Point3d = SupExtPoint3d.HalfWayTo(ChdBeg, ChdEnd)
            Dim IntRad As Double = System.Math.Atan(System.Math.Abs(BulFac)) * 4
            Dim RadVal As Double = ChdLen / (2 * System.Math.Sin(IntRad / 2))
            ' The sagitta is how far mid-arc sits from the chord midpoint. Bulge 1 with chord 10
            ' gives delta π, R 5 and sagitta 5·(1 − cos 90°) = 5, a half circle.
            Dim SagVal As Double = RadVal * (1 - System.Math.Cos(IntRad / 2))
            Dim ApoPnt As Point3d = New Point3d
            ' The mid-arc point is pushed square to the chord, to one side or the other depending
            ' on the arc direction.
            If ArcDir = ExtCircularArc.ArcDirection.CounterClockWise Then
                ApoPnt = SupExtMath.PntPolar(ChdMid, SupExtMath.Azimuth(ChdBeg, ChdEnd) + 90, SagVal)
            ElseIf ArcDir = ExtCircularArc.ArcDirection.ClockWise Then
                ApoPnt = SupExtMath.PntPolar(ChdMid, SupExtMath.Azimuth(ChdBeg, ChdEnd) + 270, SagVal)
            End If
            Return New CircularArc3d(ChdBeg, ApoPnt, ChdEnd)
        End If
        Return Nothing
    End Function
    Public Function ChordDelta(ByVal BegPnt As Point3d, ByVal BakPnt As Point3d, ByVal ChdDis As Double, ByVal IntAng As Double, ByVal TrnDir As ExtCircularArc.TurnDirection) As CircularArc3d
        ' Uses R = chord / (2·sin(delta/2)) with delta in degrees. For example, chord 10 and delta
        ' 60° give 10 / (2·0.5) = 10.
        Dim RadVal As Double = ChdDis / (2 * System.Math.Sin(GenMath.Deg2Rad(IntAng) / 2))
        Dim ApoPts As List(Of Point3d) = CalcCommon(BegPnt, BakPnt, IntAng, RadVal, TrnDir)
        Return New CircularArc3d(ApoPts(0), ApoPts(1), ApoPts(2))
    End Function
    Public Function ChordRadius(ByVal BegPnt As Point3d, ByVal BakPnt As Point3d, ByVal ChdDis As Double, ByVal RadVal As Double, ByVal TrnDir As ExtCircularArc.TurnDirection) As CircularArc3d
        Dim BulRot As Double = IIf(TrnDir = ExtCircularArc.TurnDirection.Right, 90, 270)
        ' Arc length is 2R·asin(chord/2R), and delta is that length over R, in degrees. For
        ' example, chord 10 and radius 10 give about 10.47 and 60°. A chord longer than 2R has no
        ' such arc.
        Dim ArcLen As Double = 2 * RadVal * GenMath.ArcSin(ChdDis / (2 * RadVal))
        Dim IntAng As Double = GenDouble.ToDegrees(GenDouble.DivideBy(ArcLen, RadVal))
        Dim ApoPts As List(Of Point3d) = CalcCommon(BegPnt, BakPnt, IntAng, RadVal, TrnDir)
        Return New CircularArc3d(ApoPts(0), ApoPts(1), ApoPts(2))
    End Function
    ''' <summary>
    ''' BegEnd "B" treats the tangent as passing through the chord start; any other value uses the
    ''' chord end.
    ''' </summary>
    Public Function ChordTangent(ByVal ChdBeg As Point3d, ByVal ChdEnd As Point3d, ByVal TanPnt As Point3d, ByVal BegEnd As String) As CircularArc3d
        Dim BegBrg As Double = SupExtMath.Azimuth(ChdBeg, ChdEnd)
        Dim ChdLen As Double = SupExtMath.Distance(ChdBeg, ChdEnd)
        Dim ChdMid As Point3d = SupExtPoint3d.HalfWayTo(ChdBeg, ChdEnd)
        ' Second point on the chord's perpendicular bisector, which passes through the circle's
        ' center.
        Dim IntSlp As Point3d = SupExtMath.PntPolar(ChdMid, BegBrg + 90, 1)
        Dim TanSlp As Point3d = IIf(BegEnd = "B", ChdBeg, ChdEnd)
        Dim IntPnt As Point3d = New Point3d()
        ' Intersects the perpendicular bisector with the tangent line. The intersection is the
        ' point where the end tangents meet. A non-positive result is treated as no intersection,
        ' and the function returns Nothing.
        Dim IntInt As Integer = SupExtMath.PntIntDirDir(ChdMid, IntSlp, TanPnt, TanSlp, IntPnt)
        If Not (IntInt <= 0) Then
            Dim IntAng As Double = SupExtMath.Angle3P(IntPnt, ChdBeg, ChdEnd, True)
            ' Turns the angle at the intersection point into the central angle, within 0 to 180.
            IntAng = IIf(IntAng > 180, IntAng - 180, 180 - IntAng)
            Dim PntRad As Double = GenDouble.ToRadians(IntAng)
            Dim RadLen As Double = ChdLen / (2 * System.Math.Sin(PntRad / 2))
            Dim SagLen As Double = RadLen * (1 - System.Math.Cos(PntRad / 2))
            ' The mid-arc point lies on the bisector, on the same side of the chord as the tangent
            ' intersection.
            Dim ApoPnt As Point3d = SupExtMath.PntPolar(ChdMid, SupExtMath.Azimuth(ChdMid, IntPnt), SagLen)
            Return New CircularArc3d(ChdBeg, ApoPnt, ChdEnd)
        End If
        Return Nothing
    End Function
    Public Function DeltaLength(ByVal BegPnt As Point3d, ByVal BakPnt As Point3d, ByVal IntAng As Double, ByVal ArcLen As Double, ByVal TrnDir As ExtCircularArc.TurnDirection) As CircularArc3d
        ' R = arc length / delta in radians. For example, delta 90° and length 15.708 give R = 10.
        ' A zero delta gives an infinite radius.
        Dim RadVal As Double = ArcLen / GenMath.Deg2Rad(IntAng)
        Dim ApoPts As List(Of Point3d) = CalcCommon(BegPnt, BakPnt, IntAng, RadVal, TrnDir)
        Return New CircularArc3d(ApoPts(0), ApoPts(1), ApoPts(2))
    End Function
    Public Function DeltaRadius(ByVal BegPnt As Point3d, ByVal BakPnt As Point3d, ByVal IntAng As Double, ByVal RadVal As Double, ByVal TrnDir As ExtCircularArc.TurnDirection) As CircularArc3d
        Dim ApoPts As List(Of Point3d) = CalcCommon(BegPnt, BakPnt, IntAng, RadVal, TrnDir)
        Return New CircularArc3d(ApoPts(0), ApoPts(1), ApoPts(2))
    End Function
    Public Function DeltaTangent(ByVal BegPnt As Point3d, ByVal BakPnt As Point3d, ByVal IntAng As Double, ByVal TanLen As Double, ByVal TrnDir As ExtCircularArc.TurnDirection) As CircularArc3d
        ' Dividing sin by cos gives tan(delta/2), so R = T / tan(delta/2). For example, delta 90°
        ' and T 10 give R = 10.
        Dim RadVal As Double = TanLen / (System.Math.Sin(GenMath.Deg2Rad(IntAng) / 2) / System.Math.Cos(GenMath.Deg2Rad(IntAng) / 2))
        Dim ApoPts As List(Of Point3d) = CalcCommon(BegPnt, BakPnt, IntAng, RadVal, TrnDir)
        Return New CircularArc3d(ApoPts(0), ApoPts(1), ApoPts(2))
    End Function
    Public Function LengthRadius(ByVal BegPnt As Point3d, ByVal BakPnt As Point3d, ByVal ArcLen As Double, ByVal RadVal As Double, ByVal TrnDir As ExtCircularArc.TurnDirection) As CircularArc3d
        ' Delta = L/R in radians, converted to degrees. For example, L 15.708 and R 10 give 90°.
        Dim IntAng As Double = GenConvert.Rad2Deg(ArcLen / RadVal)
        Dim ApoPts As List(Of Point3d) = CalcCommon(BegPnt, BakPnt, IntAng, RadVal, TrnDir)
        Return New CircularArc3d(ApoPts(0), ApoPts(1), ApoPts(2))
    End Function
    Public Function RadiusTangent(ByVal BegPnt As Point3d, ByVal BakPnt As Point3d, ByVal RadVal As Double, ByVal TanLen As Double, ByVal TrnDir As ExtCircularArc.TurnDirection) As CircularArc3d
        ' Delta = 2·atan(T/R). A tangent length equal to the radius gives 90°.
        Dim IntAng As Double = GenConvert.Rad2Deg(2 * System.Math.Atan(TanLen / RadVal))
        Dim ApoPts As List(Of Point3d) = CalcCommon(BegPnt, BakPnt, IntAng, RadVal, TrnDir)
        Return New CircularArc3d(ApoPts(0), ApoPts(1), ApoPts(2))
    End Function
    ''' <summary>
    ''' Expects delta in degrees, because it is added to bearings measured in degrees. BakPnt must
    ''' differ from BegPnt so that the incoming bearing is defined. Callers rely on the list order:
    ''' start, mid-arc, end.
    ''' </summary>
    Private Function CalcCommon(ByVal BegPnt As Point3d, ByVal BakPnt As Point3d, ByVal IntAng As Double, ByVal RadVal As Double, ByVal TrnDir As ExtCircularArc.TurnDirection) As List(Of Point3d)
        Dim CenRot As Double = IIf(TrnDir = ExtCircularArc.TurnDirection.Right, 90, 270)
        ' The center lies one radius from the start, square to the incoming tangent. That keeps
        ' the arc tangent to the line from BakPnt at BegPnt.
        Dim CenPnt As Point3d = SupExtMath.PntPolar(BegPnt, SupExtMath.Azimuth(BakPnt, BegPnt) + CenRot, RadVal)
        Dim ArcLen As Double = GenDouble.ToRadians(IntAng) * RadVal
        Dim CenBrg As Double = SupExtMath.Azimuth(CenPnt, BegPnt)
        Dim ApoPnt As Point3d = Nothing
        Dim EndPnt As Point3d = Nothing
        ' Turning right adds half and then all of the delta to the center-to-start bearing;
        ' turning left subtracts them.
        If TrnDir = ExtCircularArc.TurnDirection.Right Then
            ApoPnt = SupExtMath.PntPolar(CenPnt, CenBrg + (IntAng * 0.5), RadVal)
            EndPnt = SupExtMath.PntPolar(CenPnt, CenBrg + (IntAng * 1), RadVal)
        ElseIf TrnDir = ExtCircularArc.TurnDirection.Left Then
            ApoPnt = SupExtMath.PntPolar(CenPnt, CenBrg - (IntAng * 0.5), RadVal)
            EndPnt = SupExtMath.PntPolar(CenPnt, CenBrg - (IntAng * 1), RadVal)
        End If
        Return New List(Of Point3d)({BegPnt, ApoPnt, EndPnt})
    End Function
End Module
