' Stand-in for the host's .NET API (Autodesk.AutoCAD.Geometry 3D curves): plain, real maths.
Namespace Autodesk.AutoCAD.Geometry

    Public MustInherit Class Entity3d
        Implements IDisposable
        Public MustOverride Function TransformBy(ByVal Transform As Matrix3d) As Entity3d
        Public Function ScaleBy(ByVal ScaleFactor As Double, ByVal WrtPoint As Point3d) As Entity3d
            Return TransformBy(Matrix3d.Scaling(ScaleFactor, WrtPoint))
        End Function
        ''' <summary>
        ''' Dispose does nothing in this stub, unlike the host, where geometry entities wrap native
        ''' objects that Dispose releases.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>A curve by parameter: EvaluatePoint, GetParameterOf, GetClosestPointTo and GetLength are exact in each kind.</summary>
    Public MustInherit Class Curve3d
        Inherits Entity3d
        Public MustOverride ReadOnly Property StartPoint As Point3d
        Public MustOverride ReadOnly Property EndPoint As Point3d
        Public MustOverride Function EvaluatePoint(ByVal Param As Double) As Point3d
        Public MustOverride Function GetParameterOf(ByVal Pnt As Point3d) As Double
        Public MustOverride Function GetClosestPointTo(ByVal Pnt As Point3d) As PointOnCurve3d
        Public MustOverride Function GetLength(ByVal FromParameter As Double, ByVal ToParameter As Double, ByVal Tol As Double) As Double
        Public Function GetLength(ByVal FromParameter As Double, ByVal ToParameter As Double) As Double
            Return GetLength(FromParameter, ToParameter, Tolerance.[Global].EqualPoint)
        End Function
        ''' <summary>
        ''' This stub ignores Tol and falls through to the one-argument overload, unlike the host,
        ''' whose overload uses the given tolerance in its closest-point search.
        ''' </summary>
        Public Function GetClosestPointTo(ByVal Pnt As Point3d, ByVal Tol As Tolerance) As PointOnCurve3d
            Return GetClosestPointTo(Pnt)
        End Function
        Public Function GetDistanceTo(ByVal Pnt As Point3d) As Double
            Return GetClosestPointTo(Pnt).Point.DistanceTo(Pnt)
        End Function
        Public Function IsOn(ByVal Pnt As Point3d) As Boolean
            Return IsOn(Pnt, Tolerance.[Global])
        End Function
        Public Function IsOn(ByVal Pnt As Point3d, ByVal Tol As Tolerance) As Boolean
            Return GetDistanceTo(Pnt) <= Tol.EqualPoint
        End Function
    End Class

    Public Class PointOnCurve3d
        Implements IDisposable
        Public ReadOnly Property Curve As Curve3d
        Public ReadOnly Property Parameter As Double
        Public ReadOnly Property Point As Point3d
        Public Sub New(ByVal Curve As Curve3d, ByVal Parameter As Double)
            _Curve = Curve : _Parameter = Parameter : _Point = Curve.EvaluatePoint(Parameter)
        End Sub
        Public Function GetPoint() As Point3d
            Return _Point
        End Function
        ''' <summary>
        ''' Dispose does nothing here either, unlike the host, where a point on a curve also wraps a
        ''' native object that Dispose releases.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>A straight line through Org along Vec, parameter t at Org + Vec * t.</summary>
    Public MustInherit Class LinearEntity3d
        Inherits Curve3d
        Friend Org As Point3d
        Friend Vec As Vector3d
        ''' <summary>Whether parameter T lies on the entity (a segment runs from 0 to 1).</summary>
        Friend MustOverride Function InRange(ByVal T As Double) As Boolean
        Friend MustOverride Function Clamp(ByVal T As Double) As Double
        Public ReadOnly Property PointOnLine As Point3d
            Get
                Return Org
            End Get
        End Property
        ''' <summary>The vector the parameter runs along (a segment's: end point minus start point).</summary>
        Public ReadOnly Property Direction As Vector3d
            Get
                Return Vec
            End Get
        End Property
        Public Overrides Function EvaluatePoint(ByVal Param As Double) As Point3d
            Return Org + Vec * Param
        End Function
        Public Overrides Function GetParameterOf(ByVal Pnt As Point3d) As Double
            Dim L2 As Double = Vec.LengthSqrd
            If L2 = 0 Then Return 0
            Return (Pnt - Org).DotProduct(Vec) / L2
        End Function
        Public Overrides Function GetClosestPointTo(ByVal Pnt As Point3d) As PointOnCurve3d
            Return New PointOnCurve3d(Me, Clamp(GetParameterOf(Pnt)))
        End Function
        Public Overrides Function GetLength(ByVal FromParameter As Double, ByVal ToParameter As Double, ByVal Tol As Double) As Double
            Return Vec.Length * Math.Abs(ToParameter - FromParameter)
        End Function
        Public Function IsParallelTo(ByVal Lin As LinearEntity3d) As Boolean
            Return Vec.IsParallelTo(Lin.Vec)
        End Function
        Public Function IsPerpendicularTo(ByVal Lin As LinearEntity3d) As Boolean
            Return Vec.IsPerpendicularTo(Lin.Vec)
        End Function
        Friend Function InRange(ByVal T As Double, ByVal Tol As Tolerance) As Boolean
            Dim L As Double = Vec.Length
            Dim Eps As Double = If(L = 0, 0, Tol.EqualPoint / L)
            Return InRange(T) OrElse InRange(T - Eps) OrElse InRange(T + Eps)
        End Function
        ''' <summary>The crossing point of two lines; Nothing when they are parallel, skew or miss each other's extent.</summary>
        Public Function IntersectWith(ByVal Lin As LinearEntity3d) As Point3d()
            Return IntersectWith(Lin, Tolerance.[Global])
        End Function
        Public Function IntersectWith(ByVal Lin As LinearEntity3d, ByVal Tol As Tolerance) As Point3d()
            If Vec.IsZeroLength OrElse Lin.Vec.IsZeroLength OrElse Vec.IsParallelTo(Lin.Vec, Tol) Then Return Nothing
            Dim W As Vector3d = Org - Lin.Org
            Dim A As Double = Vec.DotProduct(Vec), B As Double = Vec.DotProduct(Lin.Vec), C As Double = Lin.Vec.DotProduct(Lin.Vec)
            Dim D As Double = Vec.DotProduct(W), E As Double = Lin.Vec.DotProduct(W)
            Dim Den As Double = A * C - B * B
            Dim S As Double = (B * E - C * D) / Den
            Dim T As Double = (A * E - B * D) / Den
            Dim P1 As Point3d = EvaluatePoint(S), P2 As Point3d = Lin.EvaluatePoint(T)
            If P1.DistanceTo(P2) > Tol.EqualPoint Then Return Nothing
            If Not InRange(S, Tol) OrElse Not Lin.InRange(T, Tol) Then Return Nothing
            Return {P1}
        End Function
        Public Function IntersectWith(ByVal Arc As CircularArc3d) As Point3d()
            Return Arc.IntersectWith(Me)
        End Function
        Public Overrides Function TransformBy(ByVal Transform As Matrix3d) As Entity3d
            Org = Org.TransformBy(Transform)
            Vec = Vec.TransformBy(Transform)
            Return Me
        End Function
    End Class

    ''' <summary>An unbounded line.</summary>
    Public Class Line3d
        Inherits LinearEntity3d
        Public Sub New()
            Me.New(Point3d.Origin, Vector3d.XAxis)
        End Sub
        Public Sub New(ByVal Pnt As Point3d, ByVal Dir As Vector3d)
            Org = Pnt : Vec = Dir
        End Sub
        Public Sub New(ByVal Pnt1 As Point3d, ByVal Pnt2 As Point3d)
            Org = Pnt1 : Vec = Pnt2 - Pnt1
        End Sub
        Public Overrides ReadOnly Property StartPoint As Point3d
            Get
                Return Org
            End Get
        End Property
        Public Overrides ReadOnly Property EndPoint As Point3d
            Get
                Return Org + Vec
            End Get
        End Property
        Friend Overrides Function InRange(ByVal T As Double) As Boolean
            Return True
        End Function
        Friend Overrides Function Clamp(ByVal T As Double) As Double
            Return T
        End Function
    End Class

    ''' <summary>A bounded line, parameter 0 at its start and 1 at its end.</summary>
    Public Class LineSegment3d
        Inherits LinearEntity3d
        Public Sub New()
            Me.New(Point3d.Origin, New Point3d(1, 0, 0))
        End Sub
        Public Sub New(ByVal Pnt1 As Point3d, ByVal Pnt2 As Point3d)
            Org = Pnt1 : Vec = Pnt2 - Pnt1
        End Sub
        Public Sub New(ByVal Pnt As Point3d, ByVal Dir As Vector3d)
            Org = Pnt : Vec = Dir
        End Sub
        Public Overrides ReadOnly Property StartPoint As Point3d
            Get
                Return Org
            End Get
        End Property
        Public Overrides ReadOnly Property EndPoint As Point3d
            Get
                Return Org + Vec
            End Get
        End Property
        Public ReadOnly Property MidPoint As Point3d
            Get
                Return Org + Vec * 0.5
            End Get
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return Vec.Length
            End Get
        End Property
        Public Sub [Set](ByVal Pnt1 As Point3d, ByVal Pnt2 As Point3d)
            Org = Pnt1 : Vec = Pnt2 - Pnt1
        End Sub
        Friend Overrides Function InRange(ByVal T As Double) As Boolean
            Return T >= 0 AndAlso T <= 1
        End Function
        Friend Overrides Function Clamp(ByVal T As Double) As Double
            Return Math.Max(0, Math.Min(1, T))
        End Function
    End Class

    ''' <summary>
    ''' A circular arc: counter-clockwise about its Normal from StartAngle to EndAngle, the angles measured from
    ''' ReferenceVector. The parameter is that angle. An arc through three points starts at angle 0 on the first point.
    ''' </summary>
    Public Class CircularArc3d
        Inherits Curve3d
        Private _Center As Point3d
        Private _Normal As Vector3d
        Private _RefVec As Vector3d
        Private _Radius As Double
        Private _StartAngle As Double
        Private _EndAngle As Double
        ''' <summary>The unit circle in the XY plane.</summary>
        Public Sub New()
            Me.New(Point3d.Origin, Vector3d.ZAxis, 1)
        End Sub
        ''' <summary>A full circle.</summary>
        Public Sub New(ByVal Center As Point3d, ByVal Normal As Vector3d, ByVal Radius As Double)
            Me.New(Center, Normal, Normal.GetPerpendicularVector(), Radius, 0, 2 * Math.PI)
        End Sub
        Public Sub New(ByVal Center As Point3d, ByVal Normal As Vector3d, ByVal RefVec As Vector3d, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double)
            If Normal.IsZeroLength Then Throw New Global.Autodesk.AutoCAD.Runtime.Exception(Global.Autodesk.AutoCAD.Runtime.ErrorStatus.InvalidInput, "zero normal")
            _Center = Center : _Normal = Normal.GetNormal() : _Radius = Radius
            Dim R As Vector3d = RefVec.OrthoProject(_Normal)
            _RefVec = If(R.IsZeroLength, _Normal.GetPerpendicularVector(), R.GetNormal())
            _StartAngle = StartAngle : _EndAngle = EndAngle
            If _EndAngle < _StartAngle Then _EndAngle += 2 * Math.PI * Math.Ceiling((_StartAngle - _EndAngle) / (2 * Math.PI))
        End Sub
        ''' <summary>The arc from Pnt1 through Pnt2 to Pnt3; points on one line raise the host's error.</summary>
        Public Sub New(ByVal Pnt1 As Point3d, ByVal Pnt2 As Point3d, ByVal Pnt3 As Point3d)
            Dim A As Vector3d = Pnt1 - Pnt3, B As Vector3d = Pnt2 - Pnt3
            Dim AxB As Vector3d = A.CrossProduct(B)
            Dim Den As Double = 2 * AxB.LengthSqrd
            If AxB.Length <= Tolerance.[Global].EqualPoint * Math.Max(1, Math.Max(A.Length, B.Length)) Then Throw New Global.Autodesk.AutoCAD.Runtime.Exception(Global.Autodesk.AutoCAD.Runtime.ErrorStatus.InvalidInput, "collinear points")
            _Center = Pnt3 + (B * A.LengthSqrd - A * B.LengthSqrd).CrossProduct(AxB) / Den
            _Normal = (Pnt2 - Pnt1).CrossProduct(Pnt3 - Pnt2).GetNormal()
            _Radius = _Center.DistanceTo(Pnt1)
            _RefVec = (Pnt1 - _Center).GetNormal()
            _StartAngle = 0
            _EndAngle = AngleOf(Pnt3)
            If _EndAngle = 0 Then _EndAngle = 2 * Math.PI
        End Sub
        Public ReadOnly Property Center As Point3d
            Get
                Return _Center
            End Get
        End Property
        Public ReadOnly Property Radius As Double
            Get
                Return _Radius
            End Get
        End Property
        Public ReadOnly Property Normal As Vector3d
            Get
                Return _Normal
            End Get
        End Property
        Public ReadOnly Property ReferenceVector As Vector3d
            Get
                Return _RefVec
            End Get
        End Property
        Public ReadOnly Property StartAngle As Double
            Get
                Return _StartAngle
            End Get
        End Property
        Public ReadOnly Property EndAngle As Double
            Get
                Return _EndAngle
            End Get
        End Property
        Public Overrides ReadOnly Property StartPoint As Point3d
            Get
                Return EvaluatePoint(_StartAngle)
            End Get
        End Property
        Public Overrides ReadOnly Property EndPoint As Point3d
            Get
                Return EvaluatePoint(_EndAngle)
            End Get
        End Property
        Public Function GetPlane() As Plane
            Return New Plane(_Center, _Normal)
        End Function
        Private ReadOnly Property Perp As Vector3d
            Get
                Return _Normal.CrossProduct(_RefVec)
            End Get
        End Property
        ''' <summary>Angle of a point about the center, from the reference vector, 0 to 2 pi.</summary>
        Private Function AngleOf(ByVal Pnt As Point3d) As Double
            Dim V As Vector3d = Pnt - _Center
            Dim A As Double = Math.Atan2(V.DotProduct(Perp), V.DotProduct(_RefVec))
            Return If(A < 0, A + 2 * Math.PI, A)
        End Function
        ''' <summary>How far past the start angle a point lies, 0 to 2 pi.</summary>
        Private Function SweepTo(ByVal Pnt As Point3d) As Double
            Dim D As Double = AngleOf(Pnt) - _StartAngle
            D -= 2 * Math.PI * Math.Floor(D / (2 * Math.PI))
            Return D
        End Function
        Private Function OnArcAngle(ByVal Pnt As Point3d, ByVal Tol As Tolerance) As Boolean
            Dim Eps As Double = If(_Radius > 0, Tol.EqualPoint / _Radius, 0)
            Dim D As Double = SweepTo(Pnt)
            Return D <= _EndAngle - _StartAngle + Eps OrElse D >= 2 * Math.PI - Eps
        End Function
        Public Overrides Function EvaluatePoint(ByVal Param As Double) As Point3d
            Return _Center + _RefVec * (_Radius * Math.Cos(Param)) + Perp * (_Radius * Math.Sin(Param))
        End Function
        Public Overrides Function GetParameterOf(ByVal Pnt As Point3d) As Double
            Dim D As Double = SweepTo(Pnt)
            Dim Swp As Double = _EndAngle - _StartAngle
            ' A point off the arc takes the parameter of the nearer end's side.
            If D > Swp AndAlso D - Swp > 2 * Math.PI - D Then D -= 2 * Math.PI
            Return _StartAngle + D
        End Function
        Public Overrides Function GetClosestPointTo(ByVal Pnt As Point3d) As PointOnCurve3d
            Dim Q As Point3d = Pnt - _Normal * (Pnt - _Center).DotProduct(_Normal)
            If Q.DistanceTo(_Center) <= Tolerance.[Global].EqualPoint Then Return New PointOnCurve3d(Me, _StartAngle)
            Dim D As Double = SweepTo(Q)
            If D <= _EndAngle - _StartAngle Then Return New PointOnCurve3d(Me, _StartAngle + D)
            If StartPoint.DistanceTo(Pnt) <= EndPoint.DistanceTo(Pnt) Then Return New PointOnCurve3d(Me, _StartAngle)
            Return New PointOnCurve3d(Me, _EndAngle)
        End Function
        Public Overrides Function GetLength(ByVal FromParameter As Double, ByVal ToParameter As Double, ByVal Tol As Double) As Double
            Return _Radius * Math.Abs(ToParameter - FromParameter)
        End Function
        ''' <summary>Crossings with a line (tangent points once); Nothing when there are none.</summary>
        Public Function IntersectWith(ByVal Lin As LinearEntity3d) As Point3d()
            Return IntersectWith(Lin, Tolerance.[Global])
        End Function
        Public Function IntersectWith(ByVal Lin As LinearEntity3d, ByVal Tol As Tolerance) As Point3d()
            If Lin.Vec.IsZeroLength Then Return Nothing
            Dim Cand As New List(Of Point3d)
            Dim Den As Double = Lin.Vec.DotProduct(_Normal)
            If Math.Abs(Lin.Vec.GetNormal().DotProduct(_Normal)) > Tol.EqualVector Then
                Dim T As Double = (_Center - Lin.Org).DotProduct(_Normal) / Den
                Dim P As Point3d = Lin.EvaluatePoint(T)
                If Math.Abs(P.DistanceTo(_Center) - _Radius) <= Tol.EqualPoint AndAlso Lin.InRange(T, Tol) Then Cand.Add(P)
            ElseIf Math.Abs((Lin.Org - _Center).DotProduct(_Normal)) <= Tol.EqualPoint Then
                Dim U As Vector3d = Lin.Vec.GetNormal()
                Dim Foot As Point3d = Lin.Org + U * (_Center - Lin.Org).DotProduct(U)
                Dim H As Double = Foot.DistanceTo(_Center)
                If H <= _Radius + Tol.EqualPoint Then
                    Dim S As Double = If(H >= _Radius, 0, Math.Sqrt(_Radius * _Radius - H * H))
                    Dim Pts As Point3d() = If(S <= Tol.EqualPoint, {Foot}, {Foot - U * S, Foot + U * S})
                    For Each P As Point3d In Pts
                        If Lin.InRange(Lin.GetParameterOf(P), Tol) Then Cand.Add(P)
                    Next
                End If
            End If
            Dim Res As List(Of Point3d) = Cand.Where(Function(P) OnArcAngle(P, Tol)).ToList()
            Return If(Res.Count = 0, Nothing, Res.ToArray())
        End Function
        ''' <summary>Crossings with another arc (touching points once); Nothing when there are none or the circles coincide.</summary>
        Public Function IntersectWith(ByVal Arc As CircularArc3d) As Point3d()
            Return IntersectWith(Arc, Tolerance.[Global])
        End Function
        Public Function IntersectWith(ByVal Arc As CircularArc3d, ByVal Tol As Tolerance) As Point3d()
            Dim Cand As New List(Of Point3d)
            If _Normal.CrossProduct(Arc.Normal).Length <= Tol.EqualVector Then
                If Math.Abs((Arc.Center - _Center).DotProduct(_Normal)) > Tol.EqualPoint Then Return Nothing
                Dim D As Double = _Center.DistanceTo(Arc.Center)
                If D <= Tol.EqualPoint Then Return Nothing
                If D > _Radius + Arc.Radius + Tol.EqualPoint OrElse D < Math.Abs(_Radius - Arc.Radius) - Tol.EqualPoint Then Return Nothing
                Dim U As Vector3d = (Arc.Center - _Center) / D
                Dim A As Double = (D * D + _Radius * _Radius - Arc.Radius * Arc.Radius) / (2 * D)
                Dim H2 As Double = _Radius * _Radius - A * A
                Dim H As Double = If(H2 > 0, Math.Sqrt(H2), 0)
                Dim Bas As Point3d = _Center + U * A
                Dim W As Vector3d = _Normal.CrossProduct(U)
                If H <= Tol.EqualPoint Then
                    Cand.Add(Bas)
                Else
                    Cand.Add(Bas + W * H) : Cand.Add(Bas - W * H)
                End If
            Else
                ' The circles' planes meet in a line: the crossings lie on it.
                Dim N1 As Vector3d = _Normal, N2 As Vector3d = Arc.Normal
                Dim D1 As Double = N1.DotProduct(_Center.GetAsVector()), D2 As Double = N2.DotProduct(Arc.Center.GetAsVector())
                Dim N12 As Double = N1.DotProduct(N2)
                Dim Det As Double = 1 - N12 * N12
                Dim P0 As Point3d = Point3d.Origin + N1 * ((D1 - D2 * N12) / Det) + N2 * ((D2 - D1 * N12) / Det)
                Dim Pts As Point3d() = IntersectWith(New Line3d(P0, N1.CrossProduct(N2)), Tol)
                If Pts IsNot Nothing Then Cand.AddRange(Pts)
            End If
            Dim Res As List(Of Point3d) = Cand.Where(Function(P) OnArcAngle(P, Tol) AndAlso Arc.IsOn(P, Tol)).ToList()
            Return If(Res.Count = 0, Nothing, Res.ToArray())
        End Function
        Public Overrides Function TransformBy(ByVal Transform As Matrix3d) As Entity3d
            Dim R As Vector3d = (_RefVec * _Radius).TransformBy(Transform)
            Dim P As Vector3d = (Perp * _Radius).TransformBy(Transform)
            _Center = _Center.TransformBy(Transform)
            _Radius = R.Length
            _RefVec = R.GetNormal()
            _Normal = R.CrossProduct(P).GetNormal()
            Return Me
        End Function
    End Class

    ''' <summary>How a spline's knots follow its fit points (the host's values).</summary>
    Public Enum KnotParameterizationEnum
        Chord = 0
        SqrtChord = 1
        Uniform = 2
        CustomParameterization = 15
        NotDefinedParameterization = 16
    End Enum

End Namespace
