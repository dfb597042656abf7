' Stand-in for the host's .NET API (Autodesk.AutoCAD.Geometry 2D curves): plain, real maths.
Namespace Autodesk.AutoCAD.Geometry

    Public MustInherit Class Entity2d
        Implements IDisposable
        ''' <summary>
        ''' Does nothing in this stub; in the host, Entity2d wraps a native geometry object that
        ''' Dispose releases.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>
    ''' A curve by parameter over [StartParam, EndParam]. Lines and arcs answer exactly; other kinds fall back on
    ''' sampling their EvaluatePoint, refined by golden-section search (closest point) and Simpson's rule (length).
    ''' </summary>
    Public MustInherit Class Curve2d
        Inherits Entity2d
        Friend MustOverride ReadOnly Property StartParam As Double
        Friend MustOverride ReadOnly Property EndParam As Double
        Public MustOverride Function EvaluatePoint(ByVal Param As Double) As Point2d
        Public Overridable ReadOnly Property StartPoint As Point2d
            Get
                Return EvaluatePoint(StartParam)
            End Get
        End Property
        Public Overridable ReadOnly Property EndPoint As Point2d
            Get
                Return EvaluatePoint(EndParam)
            End Get
        End Property
        Public Overridable Function GetParameterOf(ByVal Pnt As Point2d) As Double
            Return ClosestParam(Pnt)
        End Function
        Public Overridable Function GetClosestPointTo(ByVal Pnt As Point2d) As PointOnCurve2d
            Return New PointOnCurve2d(Me, ClosestParam(Pnt))
        End Function
        ''' <summary>
        ''' Tol is ignored in this stub and the one-argument overload answers; the host uses the
        ''' given tolerance.
        ''' </summary>
        Public Function GetClosestPointTo(ByVal Pnt As Point2d, ByVal Tol As Tolerance) As PointOnCurve2d
            Return GetClosestPointTo(Pnt)
        End Function
        Public Overridable Function GetLength(ByVal FromParameter As Double, ByVal ToParameter As Double) As Double
            Dim N As Integer = 512
            Dim H As Double = (ToParameter - FromParameter) / N
            If H = 0 Then Return 0
            Dim Sum As Double = 0
            For I As Integer = 0 To N
                Dim W As Double = If(I = 0 OrElse I = N, 1, If(I Mod 2 = 1, 4, 2))
                Sum += W * Speed(FromParameter + I * H)
            Next
            Return Math.Abs(Sum * H / 3)
        End Function
        ''' <summary>
        ''' Tol is ignored in this stub and the two-argument overload answers; the host uses it to
        ''' set how accurate the computed length is.
        ''' </summary>
        Public Function GetLength(ByVal FromParameter As Double, ByVal ToParameter As Double, ByVal Tol As Double) As Double
            Return GetLength(FromParameter, ToParameter)
        End Function
        Public Function GetDistanceTo(ByVal Pnt As Point2d) As Double
            Return GetClosestPointTo(Pnt).Point.GetDistanceTo(Pnt)
        End Function
        Public Function IsOn(ByVal Pnt As Point2d) As Boolean
            Return IsOn(Pnt, Tolerance.[Global])
        End Function
        Public Function IsOn(ByVal Pnt As Point2d, ByVal Tol As Tolerance) As Boolean
            Return GetDistanceTo(Pnt) <= Tol.EqualPoint
        End Function
        Private Function Speed(ByVal T As Double) As Double
            Dim H As Double = 0.000001 * Math.Max(1, Math.Abs(EndParam - StartParam))
            Return EvaluatePoint(T + H).GetDistanceTo(EvaluatePoint(T - H)) / (2 * H)
        End Function
        Private Function ClosestParam(ByVal Pnt As Point2d) As Double
            Dim N As Integer = 256
            Dim A As Double = StartParam, B As Double = EndParam
            Dim Best As Integer = 0, BestDis As Double = Double.MaxValue
            For I As Integer = 0 To N
                Dim D As Double = EvaluatePoint(A + (B - A) * I / N).GetDistanceTo(Pnt)
                If D < BestDis Then BestDis = D : Best = I
            Next
            Dim Lo As Double = A + (B - A) * Math.Max(0, Best - 1) / N, Hi As Double = A + (B - A) * Math.Min(N, Best + 1) / N
            Dim G As Double = (Math.Sqrt(5) - 1) / 2
            For K As Integer = 1 To 100
                Dim M1 As Double = Hi - G * (Hi - Lo), M2 As Double = Lo + G * (Hi - Lo)
                If EvaluatePoint(M1).GetDistanceTo(Pnt) < EvaluatePoint(M2).GetDistanceTo(Pnt) Then Hi = M2 Else Lo = M1
            Next
            Return (Lo + Hi) / 2
        End Function
    End Class

    ''' <summary>
    ''' Unlike the host's class, which derives from Entity2d, this one stands alone, and its Dispose
    ''' does nothing.
    ''' </summary>
    Public Class PointOnCurve2d
        Implements IDisposable
        Public ReadOnly Property Curve As Curve2d
        Public ReadOnly Property Parameter As Double
        Public ReadOnly Property Point As Point2d
        Public Sub New(ByVal Curve As Curve2d, ByVal Parameter As Double)
            _Curve = Curve : _Parameter = Parameter : _Point = Curve.EvaluatePoint(Parameter)
        End Sub
        Public Function GetPoint() As Point2d
            Return _Point
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>A straight line through Org along Vec, parameter t at Org + Vec * t.</summary>
    Public MustInherit Class LinearEntity2d
        Inherits Curve2d
        Friend Org As Point2d
        Friend Vec As Vector2d
        Friend MustOverride Function InRange(ByVal T As Double) As Boolean
        Friend MustOverride Function Clamp(ByVal T As Double) As Double
        Public ReadOnly Property PointOnLine As Point2d
            Get
                Return Org
            End Get
        End Property
        ''' <summary>The vector the parameter runs along (a segment's: end point minus start point).</summary>
        Public ReadOnly Property Direction As Vector2d
            Get
                Return Vec
            End Get
        End Property
        Public Overrides Function EvaluatePoint(ByVal Param As Double) As Point2d
            Return Org + Vec * Param
        End Function
        Public Overrides Function GetParameterOf(ByVal Pnt As Point2d) As Double
            Dim L2 As Double = Vec.DotProduct(Vec)
            If L2 = 0 Then Return 0
            Return (Pnt - Org).DotProduct(Vec) / L2
        End Function
        Public Overrides Function GetClosestPointTo(ByVal Pnt As Point2d) As PointOnCurve2d
            Return New PointOnCurve2d(Me, Clamp(GetParameterOf(Pnt)))
        End Function
        Public Overrides Function GetLength(ByVal FromParameter As Double, ByVal ToParameter As Double) As Double
            Return Vec.Length * Math.Abs(ToParameter - FromParameter)
        End Function
        Public Function IsParallelTo(ByVal Lin As LinearEntity2d) As Boolean
            Return Vec.IsParallelTo(Lin.Vec)
        End Function
        Public Function IsPerpendicularTo(ByVal Lin As LinearEntity2d) As Boolean
            Return Vec.IsPerpendicularTo(Lin.Vec)
        End Function
        Friend Function InRange(ByVal T As Double, ByVal Tol As Tolerance) As Boolean
            Dim L As Double = Vec.Length
            Dim Eps As Double = If(L = 0, 0, Tol.EqualPoint / L)
            Return InRange(T) OrElse InRange(T - Eps) OrElse InRange(T + Eps)
        End Function
        ''' <summary>The crossing point of two lines; Nothing when they are parallel or miss each other's extent.</summary>
        Public Function IntersectWith(ByVal Lin As LinearEntity2d) As Point2d()
            Return IntersectWith(Lin, Tolerance.[Global])
        End Function
        Public Function IntersectWith(ByVal Lin As LinearEntity2d, ByVal Tol As Tolerance) As Point2d()
            If Vec.IsZeroLength OrElse Lin.Vec.IsZeroLength OrElse Vec.IsParallelTo(Lin.Vec) Then Return Nothing
            Dim Den As Double = Vec.X * Lin.Vec.Y - Vec.Y * Lin.Vec.X
            Dim W As Vector2d = Lin.Org - Org
            Dim S As Double = (W.X * Lin.Vec.Y - W.Y * Lin.Vec.X) / Den
            Dim T As Double = (W.X * Vec.Y - W.Y * Vec.X) / Den
            If Not InRange(S, Tol) OrElse Not Lin.InRange(T, Tol) Then Return Nothing
            Return {EvaluatePoint(S)}
        End Function
        Public Function IntersectWith(ByVal Arc As CircularArc2d) As Point2d()
            Return Arc.IntersectWith(Me)
        End Function
    End Class

    ''' <summary>An unbounded line.</summary>
    Public Class Line2d
        Inherits LinearEntity2d
        Public Sub New()
            Me.New(Point2d.Origin, New Vector2d(1, 0))
        End Sub
        Public Sub New(ByVal Pnt As Point2d, ByVal Dir As Vector2d)
            Org = Pnt : Vec = Dir
        End Sub
        Public Sub New(ByVal Pnt1 As Point2d, ByVal Pnt2 As Point2d)
            Org = Pnt1 : Vec = Pnt2 - Pnt1
        End Sub
        Friend Overrides ReadOnly Property StartParam As Double
            Get
                Return 0
            End Get
        End Property
        Friend Overrides ReadOnly Property EndParam As Double
            Get
                Return 1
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
    Public Class LineSegment2d
        Inherits LinearEntity2d
        Public Sub New()
            Me.New(Point2d.Origin, New Point2d(1, 0))
        End Sub
        Public Sub New(ByVal Pnt1 As Point2d, ByVal Pnt2 As Point2d)
            Org = Pnt1 : Vec = Pnt2 - Pnt1
        End Sub
        Public Sub New(ByVal Pnt As Point2d, ByVal Dir As Vector2d)
            Org = Pnt : Vec = Dir
        End Sub
        Friend Overrides ReadOnly Property StartParam As Double
            Get
                Return 0
            End Get
        End Property
        Friend Overrides ReadOnly Property EndParam As Double
            Get
                Return 1
            End Get
        End Property
        Public ReadOnly Property MidPoint As Point2d
            Get
                Return Org + Vec * 0.5
            End Get
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return Vec.Length
            End Get
        End Property
        Friend Overrides Function InRange(ByVal T As Double) As Boolean
            Return T >= 0 AndAlso T <= 1
        End Function
        Friend Overrides Function Clamp(ByVal T As Double) As Double
            Return Math.Max(0, Math.Min(1, T))
        End Function
    End Class

    ''' <summary>
    ''' A circular arc from StartAngle to EndAngle, the angles measured from ReferenceVector in the arc's direction
    ''' (clockwise when IsClockWise). The parameter is that angle. An arc through three points starts at angle 0 on
    ''' the first point, so EndAngle is its sweep.
    ''' </summary>
    Public Class CircularArc2d
        Inherits Curve2d
        Private _Center As Point2d
        Private _Radius As Double
        Private _StartAngle As Double
        Private _EndAngle As Double
        Private _RefVec As Vector2d
        Private _IsClockWise As Boolean
        ''' <summary>The unit circle.</summary>
        Public Sub New()
            Me.New(Point2d.Origin, 1)
        End Sub
        ''' <summary>A full circle, counter-clockwise.</summary>
        Public Sub New(ByVal Center As Point2d, ByVal Radius As Double)
            Me.New(Center, Radius, 0, 2 * Math.PI, New Vector2d(1, 0), False)
        End Sub
        Public Sub New(ByVal Center As Point2d, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal RefVec As Vector2d, ByVal IsClockWise As Boolean)
            _Center = Center : _Radius = Radius : _IsClockWise = IsClockWise
            _RefVec = If(RefVec.IsZeroLength, New Vector2d(1, 0), RefVec.GetNormal())
            _StartAngle = StartAngle : _EndAngle = EndAngle
            If _EndAngle < _StartAngle Then _EndAngle += 2 * Math.PI * Math.Ceiling((_StartAngle - _EndAngle) / (2 * Math.PI))
        End Sub
        ''' <summary>The arc from Pnt1 through Pnt2 to Pnt3; points on one line raise the host's error.</summary>
        Public Sub New(ByVal Pnt1 As Point2d, ByVal Pnt2 As Point2d, ByVal Pnt3 As Point2d)
            Dim Ax As Double = Pnt1.X - Pnt3.X, Ay As Double = Pnt1.Y - Pnt3.Y
            Dim Bx As Double = Pnt2.X - Pnt3.X, Bw As Double = Pnt2.Y - Pnt3.Y
            Dim Crs As Double = Ax * Bw - Ay * Bx
            If Math.Abs(Crs) <= Tolerance.[Global].EqualPoint * Math.Max(1, Math.Max(Math.Sqrt(Ax * Ax + Ay * Ay), Math.Sqrt(Bx * Bx + Bw * Bw))) Then Throw New Global.Autodesk.AutoCAD.Runtime.Exception(Global.Autodesk.AutoCAD.Runtime.ErrorStatus.InvalidInput, "collinear points")
            Dim A2 As Double = Ax * Ax + Ay * Ay, B2 As Double = Bx * Bx + Bw * Bw
            _Center = New Point2d(Pnt3.X + (Bw * A2 - Ay * B2) / (2 * Crs), Pnt3.Y + (Ax * B2 - Bx * A2) / (2 * Crs))
            _Radius = _Center.GetDistanceTo(Pnt1)
            _RefVec = (Pnt1 - _Center).GetNormal()
            Dim Trn As Vector2d = Pnt2 - Pnt1, Trn2 As Vector2d = Pnt3 - Pnt2
            _IsClockWise = (Trn.X * Trn2.Y - Trn.Y * Trn2.X) < 0
            _StartAngle = 0
            _EndAngle = AngleOf(Pnt3)
            If _EndAngle = 0 Then _EndAngle = 2 * Math.PI
        End Sub
        Public ReadOnly Property Center As Point2d
            Get
                Return _Center
            End Get
        End Property
        Public ReadOnly Property Radius As Double
            Get
                Return _Radius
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
        Public ReadOnly Property ReferenceVector As Vector2d
            Get
                Return _RefVec
            End Get
        End Property
        Public ReadOnly Property IsClockWise As Boolean
            Get
                Return _IsClockWise
            End Get
        End Property
        Friend Overrides ReadOnly Property StartParam As Double
            Get
                Return _StartAngle
            End Get
        End Property
        Friend Overrides ReadOnly Property EndParam As Double
            Get
                Return _EndAngle
            End Get
        End Property
        Private ReadOnly Property Perp As Vector2d
            Get
                Return If(_IsClockWise, New Vector2d(_RefVec.Y, -_RefVec.X), New Vector2d(-_RefVec.Y, _RefVec.X))
            End Get
        End Property
        ''' <summary>Angle of a point about the center, from the reference vector in the arc's direction, 0 to 2 pi.</summary>
        Private Function AngleOf(ByVal Pnt As Point2d) As Double
            Dim V As Vector2d = Pnt - _Center
            Dim A As Double = Math.Atan2(V.DotProduct(Perp), V.DotProduct(_RefVec))
            Return If(A < 0, A + 2 * Math.PI, A)
        End Function
        Private Function SweepTo(ByVal Pnt As Point2d) As Double
            Dim D As Double = AngleOf(Pnt) - _StartAngle
            D -= 2 * Math.PI * Math.Floor(D / (2 * Math.PI))
            Return D
        End Function
        Private Function OnArcAngle(ByVal Pnt As Point2d, ByVal Tol As Tolerance) As Boolean
            Dim Eps As Double = If(_Radius > 0, Tol.EqualPoint / _Radius, 0)
            Dim D As Double = SweepTo(Pnt)
            Return D <= _EndAngle - _StartAngle + Eps OrElse D >= 2 * Math.PI - Eps
        End Function
        Public Overrides Function EvaluatePoint(ByVal Param As Double) As Point2d
            Return _Center + _RefVec * (_Radius * Math.Cos(Param)) + Perp * (_Radius * Math.Sin(Param))
        End Function
        Public Overrides Function GetParameterOf(ByVal Pnt As Point2d) As Double
            Dim D As Double = SweepTo(Pnt)
            Dim Swp As Double = _EndAngle - _StartAngle
            ' A point off the arc takes the parameter of the nearer end's side.
            If D > Swp AndAlso D - Swp > 2 * Math.PI - D Then D -= 2 * Math.PI
            Return _StartAngle + D
        End Function
        Public Overrides Function GetClosestPointTo(ByVal Pnt As Point2d) As PointOnCurve2d
            If Pnt.GetDistanceTo(_Center) <= Tolerance.[Global].EqualPoint Then Return New PointOnCurve2d(Me, _StartAngle)
            Dim D As Double = SweepTo(Pnt)
            If D <= _EndAngle - _StartAngle Then Return New PointOnCurve2d(Me, _StartAngle + D)
            If StartPoint.GetDistanceTo(Pnt) <= EndPoint.GetDistanceTo(Pnt) Then Return New PointOnCurve2d(Me, _StartAngle)
            Return New PointOnCurve2d(Me, _EndAngle)
        End Function
        Public Overrides Function GetLength(ByVal FromParameter As Double, ByVal ToParameter As Double) As Double
            Return _Radius * Math.Abs(ToParameter - FromParameter)
        End Function
        ''' <summary>Crossings with a line (tangent points once); Nothing when there are none.</summary>
        Public Function IntersectWith(ByVal Lin As LinearEntity2d) As Point2d()
            Return IntersectWith(Lin, Tolerance.[Global])
        End Function
        Public Function IntersectWith(ByVal Lin As LinearEntity2d, ByVal Tol As Tolerance) As Point2d()
            If Lin.Vec.IsZeroLength Then Return Nothing
            Dim U As Vector2d = Lin.Vec.GetNormal()
            Dim Foot As Point2d = Lin.Org + U * (_Center - Lin.Org).DotProduct(U)
            Dim H As Double = Foot.GetDistanceTo(_Center)
            If H > _Radius + Tol.EqualPoint Then Return Nothing
            Dim S As Double = If(H >= _Radius, 0, Math.Sqrt(_Radius * _Radius - H * H))
            Dim Pts As Point2d() = If(S <= Tol.EqualPoint, {Foot}, {Foot - U * S, Foot + U * S})
            Dim Res As List(Of Point2d) = Pts.Where(Function(P) Lin.InRange(Lin.GetParameterOf(P), Tol) AndAlso OnArcAngle(P, Tol)).ToList()
            Return If(Res.Count = 0, Nothing, Res.ToArray())
        End Function
        ''' <summary>Crossings with another arc (touching points once); Nothing when there are none or the circles coincide.</summary>
        Public Function IntersectWith(ByVal Arc As CircularArc2d) As Point2d()
            Return IntersectWith(Arc, Tolerance.[Global])
        End Function
        Public Function IntersectWith(ByVal Arc As CircularArc2d, ByVal Tol As Tolerance) As Point2d()
            Dim D As Double = _Center.GetDistanceTo(Arc.Center)
            If D <= Tol.EqualPoint Then Return Nothing
            If D > _Radius + Arc.Radius + Tol.EqualPoint OrElse D < Math.Abs(_Radius - Arc.Radius) - Tol.EqualPoint Then Return Nothing
            Dim U As Vector2d = (Arc.Center - _Center) / D
            Dim A As Double = (D * D + _Radius * _Radius - Arc.Radius * Arc.Radius) / (2 * D)
            Dim H2 As Double = _Radius * _Radius - A * A
            Dim H As Double = If(H2 > 0, Math.Sqrt(H2), 0)
            Dim Bas As Point2d = _Center + U * A
            Dim W As New Vector2d(-U.Y, U.X)
            Dim Pts As Point2d() = If(H <= Tol.EqualPoint, {Bas}, {Bas + W * H, Bas - W * H})
            Dim Res As List(Of Point2d) = Pts.Where(Function(P) OnArcAngle(P, Tol) AndAlso Arc.IsOn(P, Tol)).ToList()
            Return If(Res.Count = 0, Nothing, Res.ToArray())
        End Function
    End Class

    ''' <summary>An elliptical arc: Center + MajorAxis * MajorRadius * cos t + MinorAxis * MinorRadius * sin t, t from StartAngle to EndAngle.</summary>
    Public Class EllipticalArc2d
        Inherits Curve2d
        Public ReadOnly Property Center As Point2d
        Public ReadOnly Property MajorAxis As Vector2d
        Public ReadOnly Property MinorAxis As Vector2d
        Public ReadOnly Property MajorRadius As Double
        Public ReadOnly Property MinorRadius As Double
        Public ReadOnly Property StartAngle As Double
        Public ReadOnly Property EndAngle As Double
        Public Sub New(ByVal Center As Point2d, ByVal MajorAxis As Vector2d, ByVal MinorAxis As Vector2d, ByVal MajorRadius As Double, ByVal MinorRadius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double)
            _Center = Center : _MajorAxis = MajorAxis.GetNormal() : _MinorAxis = MinorAxis.GetNormal()
            _MajorRadius = MajorRadius : _MinorRadius = MinorRadius : _StartAngle = StartAngle : _EndAngle = EndAngle
        End Sub
        Friend Overrides ReadOnly Property StartParam As Double
            Get
                Return _StartAngle
            End Get
        End Property
        Friend Overrides ReadOnly Property EndParam As Double
            Get
                Return _EndAngle
            End Get
        End Property
        Public Overrides Function EvaluatePoint(ByVal Param As Double) As Point2d
            Return _Center + _MajorAxis * (_MajorRadius * Math.Cos(Param)) + _MinorAxis * (_MinorRadius * Math.Sin(Param))
        End Function
    End Class

    ''' <summary>A non-rational B-spline, evaluated by de Boor's algorithm.</summary>
    Public Class NurbCurve2d
        Inherits Curve2d
        Private ReadOnly _Knots As Double()
        Private ReadOnly _Ctl As Point2d()
        Public ReadOnly Property Degree As Integer
        ''' <summary>
        ''' Periodic is ignored in this stub, so the curve is built as a plain non-periodic spline;
        ''' the host's constructor makes a periodic curve when it is True.
        ''' </summary>
        Public Sub New(ByVal Degree As Integer, ByVal Knots As KnotCollection, ByVal ControlPoints As Point2dCollection, ByVal Periodic As Boolean)
            _Degree = Degree : _Knots = Knots.ToArray() : _Ctl = ControlPoints.ToArray()
        End Sub
        Public ReadOnly Property NumControlPoints As Integer
            Get
                Return _Ctl.Length
            End Get
        End Property
        Public Function GetControlPointAt(ByVal Index As Integer) As Point2d
            Return _Ctl(Index)
        End Function
        Friend Overrides ReadOnly Property StartParam As Double
            Get
                Return _Knots(_Degree)
            End Get
        End Property
        Friend Overrides ReadOnly Property EndParam As Double
            Get
                Return _Knots(_Ctl.Length)
            End Get
        End Property
        Public Overrides Function EvaluatePoint(ByVal Param As Double) As Point2d
            Dim P As Integer = _Degree
            Dim T As Double = Math.Max(StartParam, Math.Min(EndParam, Param))
            Dim K As Integer = P
            While K < _Ctl.Length - 1 AndAlso T >= _Knots(K + 1)
                K += 1
            End While
            Dim D(P) As Point2d
            For J As Integer = 0 To P
                D(J) = _Ctl(J + K - P)
            Next
            For R As Integer = 1 To P
                For J As Integer = P To R Step -1
                    Dim Den As Double = _Knots(J + 1 + K - R) - _Knots(J + K - P)
                    Dim A As Double = If(Den = 0, 0, (T - _Knots(J + K - P)) / Den)
                    D(J) = New Point2d((1 - A) * D(J - 1).X + A * D(J).X, (1 - A) * D(J - 1).Y + A * D(J).Y)
                Next
            Next
            Return D(P)
        End Function
    End Class

End Namespace
