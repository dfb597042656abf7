' Models a circular arc, deriving its radius, delta angle, bulge, chord, tangent, arc length,
' ordinates and areas from whichever pair of values a constructor supplies. The point-based
' constructors also find its center, midpoint and PI. Numeric fields start at -1, and SolveGeneral
' fills only those still negative, so values set first are kept. SolvePoints needs SolveGeneral's
' results and a signed bulge. SolveAlong returns nothing until SolvePoints has set PtsSol.
Imports System.ComponentModel
Imports TAS = Autodesk.AutoCAD.Geometry

Imports DotNetSupp

Public Class ExtCurveX
  Implements IDisposable
  <EditorBrowsable(EditorBrowsableState.Never), DebuggerBrowsable(DebuggerBrowsableState.Never)> Private Disposed As Boolean = False
  Public BulFac As Double 'bulge factor (arc tangent/4)
  Public CrvSol As Boolean 'flag for general curve solving process
  Public ArcCot As Double 'arc cotangent
  Public ArcLen As Double 'arc length
  Public ArcMid As TAS.Point3d 'getpoint mid-point of curve
  Public BegAzi As Double 'begin location azimuth
  Public BegPnt As TAS.Point3d 'start point
  Public BegCen As Double 'brg from begpnt to cenpnt
  Public CenEnd As Double 'brg from cenpnt to endpnt
  Public CenPnt As TAS.Point3d 'center of the curve
  Public ChdAzi As Double 'chord angle
  Public ChdDis As Double 'chord distance
  Public ChdMid As TAS.Point3d 'mid chord
  Public ClkWis As Boolean 'direction of the curve
  Public CrvDir As Double 'crv radial mid dir
  Public DegCrv As Double 'degree of curvature in degrees
  Public ExtDis As Double 'external distance
  Public EndAzi As Double 'end location azimuth
  Public EndPnt As TAS.Point3d 'end point
  Public IntAng As Double 'interior angle in radians
  Public IntPnt As TAS.Point3d 'PI extension point
  Public MidOrd As Double 'middle ordinate
  Public PtsSol As Boolean 'flag for calculating point locations
  Public Radius As Double 'radius
  Public SecAre As Double 'sector area
  Public SegAre As Double 'segment area
  Public TanLen As Double 'tangent length
  Public TotDeg As Double 'total degrees
  ''' <summary>
  ''' No disposable members are held, so disposal only sets the flag.
  ''' </summary>
  Protected Overridable Sub Dispose(Disposing As Boolean)
    If Not Me.Disposed Then
      If Disposing Then
      End If
    End If
    Me.Disposed = True
  End Sub
  Public Sub Dispose() Implements IDisposable.Dispose
    Me.Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub

  ''' <summary>
  ''' SolveGeneral treats -1 as an unsolved value, and it likewise treats a bulge of 0 as unknown.
  ''' </summary>
  Private Sub InitVars()
    ArcCot = -1.0R : ArcLen = -1.0R : BegAzi = -1.0R : BegCen = -1.0R : CenEnd = -1.0R : BulFac = 0.0R : ChdAzi = -1.0R : ChdDis = -1.0R
    ClkWis = False : CrvSol = False : DegCrv = -1.0R : EndAzi = -1.0R : ExtDis = -1.0R : IntAng = -1.0R : MidOrd = -1.0R : PtsSol = False
    SecAre = -1.0R : SegAre = -1.0R : Radius = -1.0R : TanLen = -1.0R : TotDeg = -1.0R
  End Sub
  Public Sub New()
    InitVars()
  End Sub
  ''' <summary>
  ''' The delta is four times the bulge's arc tangent, and the radius is chord/(2*sin(delta/2)); for
  ''' example, bulge 1 with a 10-unit chord gives 180° and radius 5. A zero bulge is a straight
  ''' segment and leaves everything unsolved.
  ''' </summary>
  Public Sub New(ChdBeg As TAS.Point3d, ChdEnd As TAS.Point3d, UseBul As Double)
    InitVars() : BegPnt = ChdBeg : EndPnt = ChdEnd : BulFac = UseBul
    ChdDis = SupExtMath.Distance(BegPnt, EndPnt, False)
    If UseBul <> 0.0R Then
      IntAng = Math.Atan(Math.Abs(UseBul)) * 4.0R
      Radius = Math.Abs(ChdDis / 2.0R / Math.Sin(Math.Atan(Math.Abs(UseBul)) * 2.0R))
      SolveGeneral() : SolvePoints()
    End If
  End Sub
  ''' <summary>
  ''' The center is found by intersecting the perpendicular bisectors of the two sub-chords, each
  ''' given by its midpoint and a point 5 units to one side. If neither pairing of sides yields a
  ''' positive intersection code, nothing is solved.
  ''' </summary>
  Public Sub New(ChdBeg As TAS.Point3d, CrvPnt As TAS.Point3d, ChdEnd As TAS.Point3d)
    InitVars() : BegPnt = ChdBeg : EndPnt = ChdEnd
    Dim Pnt1 As TAS.Point3d = SupExtMath.PntPolar(BegPnt, SupExtMath.Azimuth(BegPnt, CrvPnt), SupExtMath.Distance(BegPnt, CrvPnt, False) / 2.0R, Double.MinValue)
    Dim Pnt2 As TAS.Point3d = SupExtMath.PntPolar(CrvPnt, SupExtMath.Azimuth(CrvPnt, EndPnt), SupExtMath.Distance(CrvPnt, EndPnt, False) / 2.0R, Double.MinValue)
    Dim BndLn1 As TAS.Point3d = SupExtMath.PntPolar(Pnt1, SupExtMath.Azimuth(BegPnt, CrvPnt) + 90.0R, 5.0R, Double.MinValue)
    Dim BndLn2 As TAS.Point3d = SupExtMath.PntPolar(Pnt1, SupExtMath.Azimuth(BegPnt, CrvPnt) + 270.0R, 5.0R, Double.MinValue)
    Dim BndLn3 As TAS.Point3d = SupExtMath.PntPolar(Pnt2, SupExtMath.Azimuth(CrvPnt, EndPnt) + 90.0R, 5.0R, Double.MinValue)
    Dim BndLn4 As TAS.Point3d = SupExtMath.PntPolar(Pnt2, SupExtMath.Azimuth(CrvPnt, EndPnt) + 270.0R, 5.0R, Double.MinValue)
    Dim IntCod As Integer = SupExtMath.PntIntDirDir(Pnt1, BndLn2, Pnt2, BndLn4, CenPnt)
    If IntCod = 0 Then IntCod = SupExtMath.PntIntDirDir(Pnt1, BndLn1, Pnt2, BndLn3, CenPnt)
    If IntCod > 0 Then
      SupExtPoint3d.SetElevAbsolute(CenPnt, 0.0R)
      ClkWis = SupExtPoint3d.Clockwise(New List(Of TAS.Point3d)({BegPnt, CrvPnt, EndPnt}))
      IntAng = DotNetSupp.GenMath.Deg2Rad(SupExtMath.Angle3P(CenPnt, BegPnt, EndPnt, ClkWis))
      Radius = (SupExtMath.Distance(CenPnt, BegPnt, False) + SupExtMath.Distance(CenPnt, EndPnt, False)) * 0.5
      SolveGeneral()
      ' SolveGeneral derives a positive bulge, so it is negated for a clockwise arc because
      ' SolvePoints picks the center side from the bulge sign.
      If ClkWis Then BulFac = -BulFac
      SolvePoints()
    End If
  End Sub
  ''' <summary>
  ''' Solves only scalar properties, from a two-letter code and two values, with angles in degrees,
  ''' so PtsSol stays false. An unknown code leaves everything unsolved. For example, "RT" with 10
  ''' and 10 gives a delta of 2*atan(1) = 90°.
  ''' </summary>
  Public Sub New(PrcMth As String, PrmOne As Double, PrmTwo As Double)
    InitVars()
    Select Case PrcMth
      Case "BC" : BulFac = PrmOne : ChdDis = PrmTwo
        If BulFac <> 0.0R Then
          IntAng = Math.Atan(Math.Abs(BulFac)) * 4.0R
          Radius = Math.Abs(ChdDis / 2.0R / Math.Sin(Math.Atan(Math.Abs(BulFac)) * 2.0R))
          SolveGeneral() : End If
      Case "CD" : ChdDis = PrmOne : IntAng = GenMath.Deg2Rad(PrmTwo)
        Radius = ChdDis / (2.0R * Math.Sin(IntAng / 2.0R)) : SolveGeneral()
      Case "CR" : ChdDis = PrmOne : Radius = PrmTwo
        ArcLen = 2.0R * Radius * GenMath.ArcSin(ChdDis / (2.0R * Radius)) : IntAng = ArcLen / Radius : SolveGeneral()
      Case "DR" : IntAng = GenMath.Deg2Rad(PrmOne) : Radius = PrmTwo : SolveGeneral()
      Case "DL" : IntAng = GenMath.Deg2Rad(PrmOne) : ArcLen = PrmTwo : Radius = ArcLen / IntAng : SolveGeneral()
      Case "DT" : IntAng = GenMath.Deg2Rad(PrmOne) : TanLen = PrmTwo
        Radius = TanLen / (Math.Sin(IntAng / 2.0R) / Math.Cos(IntAng / 2.0R)) : SolveGeneral()
      Case "LR" : ArcLen = PrmOne : Radius = PrmTwo : IntAng = ArcLen / Radius : SolveGeneral()
      Case "RT" : Radius = PrmOne : TanLen = PrmTwo : IntAng = 2.0R * Math.Atan(TanLen / Radius) : SolveGeneral()
    End Select
  End Sub
  ''' <summary>
  ''' The step is the angle whose chord has a middle ordinate of DesMio, so each chord strays from
  ''' the arc by at most that much; radius 100 and DesMio 1 give 2*acos(0.99) ≈ 16.22°. The start
  ''' point is not returned.
  ''' </summary>
  Public Function SolveAlong(DesMio As Double) As List(Of TAS.Point3d)
    SolveAlong = New List(Of TAS.Point3d)
    If PtsSol Then
      Dim AziDel As Double = GenConvert.Rad2Deg(2.0R * GenMath.ArcCosine((Radius - DesMio) / Radius))
      ' A zero deviation gives a zero step, which would never advance the loop.
      If Not (AziDel > 0.0R) Then Exit Function
      If ClkWis Then
        ' Shifts the stored EndAzi by 360 so the azimuths run one way across north, and this
        ' change stays on the object.
        If EndAzi < BegAzi Then EndAzi += 360.0R
      Else
        If EndAzi > BegAzi Then EndAzi -= 360.0R
        AziDel = -AziDel
      End If
      For X As Double = BegAzi + AziDel To EndAzi Step AziDel
        SolveAlong.Add(SupExtMath.PntPolar(CenPnt, X, Radius, Double.MinValue))
      Next
    End If
  End Function
  ''' <summary>
  ''' Order matters here, since each line uses only values set above it; the areas and degree of
  ''' curvature are always recomputed.
  ''' </summary>
  Public Sub SolveGeneral()
    If BulFac = 0.0R Then BulFac = Math.Tan(IntAng / 4.0R)
    If IntAng < 0.0R Then IntAng = Math.Atan(Math.Abs(BulFac)) * 4.0R
    If ArcLen < 0.0R Then ArcLen = IntAng * Radius
    If ChdDis < 0.0R Then ChdDis = 2.0R * Radius * Math.Sin(IntAng / 2.0R)
    If TanLen < 0.0R Then TanLen = Math.Abs(Math.Sin(IntAng / 2.0R) / Math.Cos(IntAng / 2.0R) * Radius)
    If MidOrd < 0.0R Then MidOrd = Radius * (1.0R - Math.Cos(IntAng / 2.0R))
    If ExtDis < 0.0R Then
      ' At 180° cos(delta/2) is zero, so the external distance is set to 0 instead of dividing by
      ' it.
      If GenDouble.FuzzEqual(IntAng, Math.PI, 0.00000001) Then
        ExtDis = 0.0R
      Else
        ExtDis = Radius * (1.0R / Math.Cos(IntAng / 2.0R) - 1.0R)
      End If
    End If
    ' (1/b - b)/2 with b = tan(delta/4) equals cot(delta/2), so a half circle gives 0.
    If ArcCot < 0.0R Then ArcCot = (1.0R / BulFac - BulFac) * 0.5R
    If TotDeg < 0.0R Then TotDeg = GenConvert.Rad2Deg(IntAng)
    SecAre = Math.Abs(Radius * Radius * IntAng / 2.0R)
    SegAre = Math.Abs(Radius * Radius * (IntAng - Math.Sin(IntAng)) / 2.0R)
    DegCrv = GenConvert.Rad2Deg(100.0R / Radius)
    CrvSol = True
  End Sub
  ''' <summary>
  ''' The center lies R - MidOrd = R*cos(delta/2) from the chord midpoint, on the side opposite the
  ''' bulge; beyond 180° that distance is negative, which moves the center across the chord. ChdDis
  ''' is replaced by the measured distance.
  ''' </summary>
  Public Sub SolvePoints()
    ChdAzi = SupExtMath.Azimuth(BegPnt, EndPnt) : ChdDis = SupExtPoint3d.DistanceTo(BegPnt, EndPnt, False) : ChdMid = SupExtPoint3d.HalfWayTo(BegPnt, EndPnt)
    If BulFac > 0.0R Then '## counter-clockwise ##
      CenPnt = SupExtMath.PntPolar(ChdMid, SupExtMath.Azimuth(BegPnt, EndPnt) + 270.0R, Radius - MidOrd, Double.MinValue)
    Else '## clockwise ##
      CenPnt = SupExtMath.PntPolar(ChdMid, SupExtMath.Azimuth(BegPnt, EndPnt) + 90.0R, Radius - MidOrd, Double.MinValue)
    End If
    ' The arc midpoint lies on the bulge side of the chord, which the sign of the bulge gives.
    If BulFac > 0.0R Then CrvDir = ChdAzi + 90.0R Else CrvDir = ChdAzi + 270.0R
    ArcMid = SupExtMath.PntPolar(CenPnt, CrvDir, Radius, Double.MinValue)
    ' ExtDis + Radius equals R/cos(delta/2), the distance from the center to the PI.
    IntPnt = SupExtMath.PntPolar(CenPnt, CrvDir, ExtDis + Radius, Double.MinValue)
    BegAzi = SupExtMath.Azimuth(CenPnt, BegPnt) : EndAzi = SupExtMath.Azimuth(CenPnt, EndPnt)
    BegCen = SupExtMath.Azimuth(BegPnt, CenPnt) : CenEnd = SupExtMath.Azimuth(CenPnt, EndPnt)
    ClkWis = SupExtPoint3d.Clockwise(New List(Of TAS.Point3d)({BegPnt, ArcMid, EndPnt})) : PtsSol = True
  End Sub
End Class
