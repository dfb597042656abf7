' Stand-in for the host's .NET API (Autodesk.AutoCAD.Geometry): plain, real maths.
Namespace Autodesk.AutoCAD.Geometry

    Public Class Tolerance
        Public Shared Property [Global] As New Tolerance(0.0000000001, 0.000000000001)
        Public ReadOnly Property EqualPoint As Double
        Public ReadOnly Property EqualVector As Double
        Public Sub New(ByVal EqualVector As Double, ByVal EqualPoint As Double)
            Me.EqualVector = EqualVector : Me.EqualPoint = EqualPoint
        End Sub
    End Class

    Public Structure Point3d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double
        Public Sub New(ByVal X As Double, ByVal Y As Double, ByVal Z As Double)
            _X = X : _Y = Y : _Z = Z
        End Sub
        Public Sub New(ByVal Xyz As Double())
            _X = Xyz(0) : _Y = Xyz(1) : _Z = If(Xyz.Length > 2, Xyz(2), 0)
        End Sub
        Public Shared ReadOnly Property Origin As Point3d
            Get
                Return New Point3d(0, 0, 0)
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal I As Integer) As Double
            Get
                Return If(I = 0, _X, If(I = 1, _Y, _Z))
            End Get
        End Property
        Public Function DistanceTo(ByVal P As Point3d) As Double
            Return Math.Sqrt((P.X - _X) ^ 2 + (P.Y - _Y) ^ 2 + (P.Z - _Z) ^ 2)
        End Function
        Public Function GetVectorTo(ByVal P As Point3d) As Vector3d
            Return New Vector3d(P.X - _X, P.Y - _Y, P.Z - _Z)
        End Function
        Public Function GetAsVector() As Vector3d
            Return New Vector3d(_X, _Y, _Z)
        End Function
        Public Function Add(ByVal V As Vector3d) As Point3d
            Return Me + V
        End Function
        Public Function Subtract(ByVal V As Vector3d) As Point3d
            Return Me - V
        End Function
        Public Function TransformBy(ByVal M As Matrix3d) As Point3d
            Return M.Apply(Me)
        End Function
        Public Function IsEqualTo(ByVal P As Point3d) As Boolean
            Return IsEqualTo(P, Tolerance.[Global])
        End Function
        Public Function IsEqualTo(ByVal P As Point3d, ByVal Tol As Tolerance) As Boolean
            Return DistanceTo(P) <= Tol.EqualPoint
        End Function
        Public Function ToArray() As Double()
            Return {_X, _Y, _Z}
        End Function
        Public Shared Operator +(ByVal P As Point3d, ByVal V As Vector3d) As Point3d
            Return New Point3d(P.X + V.X, P.Y + V.Y, P.Z + V.Z)
        End Operator
        Public Shared Operator -(ByVal P As Point3d, ByVal V As Vector3d) As Point3d
            Return New Point3d(P.X - V.X, P.Y - V.Y, P.Z - V.Z)
        End Operator
        Public Shared Operator -(ByVal A As Point3d, ByVal B As Point3d) As Vector3d
            Return New Vector3d(A.X - B.X, A.Y - B.Y, A.Z - B.Z)
        End Operator
        Public Shared Operator =(ByVal A As Point3d, ByVal B As Point3d) As Boolean
            Return A.IsEqualTo(B)
        End Operator
        Public Shared Operator <>(ByVal A As Point3d, ByVal B As Point3d) As Boolean
            Return Not A.IsEqualTo(B)
        End Operator
        Public Shared Operator *(ByVal M As Matrix3d, ByVal P As Point3d) As Point3d
            Return M.Apply(P)
        End Operator
        Public Overrides Function Equals(ByVal Obj As Object) As Boolean
            Return TypeOf Obj Is Point3d AndAlso IsEqualTo(DirectCast(Obj, Point3d))
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return 0
        End Function
        Public Overrides Function ToString() As String
            Return "(" & _X.ToString(Globalization.CultureInfo.InvariantCulture) & "," & _Y.ToString(Globalization.CultureInfo.InvariantCulture) & "," & _Z.ToString(Globalization.CultureInfo.InvariantCulture) & ")"
        End Function
    End Structure

    Public Structure Point2d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public Sub New(ByVal X As Double, ByVal Y As Double)
            _X = X : _Y = Y
        End Sub
        Public Shared ReadOnly Property Origin As Point2d
            Get
                Return New Point2d(0, 0)
            End Get
        End Property
        Public Function DistanceTo(ByVal P As Point2d) As Double
            Return Math.Sqrt((P.X - _X) ^ 2 + (P.Y - _Y) ^ 2)
        End Function
        Public Function GetVectorTo(ByVal P As Point2d) As Vector2d
            Return New Vector2d(P.X - _X, P.Y - _Y)
        End Function
        Public Function IsEqualTo(ByVal P As Point2d) As Boolean
            Return DistanceTo(P) <= Tolerance.[Global].EqualPoint
        End Function
        Public Function IsEqualTo(ByVal P As Point2d, ByVal Tol As Tolerance) As Boolean
            Return DistanceTo(P) <= Tol.EqualPoint
        End Function
        Public Shared Operator +(ByVal P As Point2d, ByVal V As Vector2d) As Point2d
            Return New Point2d(P.X + V.X, P.Y + V.Y)
        End Operator
        Public Shared Operator -(ByVal P As Point2d, ByVal V As Vector2d) As Point2d
            Return New Point2d(P.X - V.X, P.Y - V.Y)
        End Operator
        Public Shared Operator -(ByVal A As Point2d, ByVal B As Point2d) As Vector2d
            Return New Vector2d(A.X - B.X, A.Y - B.Y)
        End Operator
        Public Shared Operator =(ByVal A As Point2d, ByVal B As Point2d) As Boolean
            Return A.IsEqualTo(B)
        End Operator
        Public Shared Operator <>(ByVal A As Point2d, ByVal B As Point2d) As Boolean
            Return Not A.IsEqualTo(B)
        End Operator
        Public Overrides Function Equals(ByVal Obj As Object) As Boolean
            Return TypeOf Obj Is Point2d AndAlso IsEqualTo(DirectCast(Obj, Point2d))
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return 0
        End Function
        Public Overrides Function ToString() As String
            Return "(" & _X.ToString(Globalization.CultureInfo.InvariantCulture) & "," & _Y.ToString(Globalization.CultureInfo.InvariantCulture) & ")"
        End Function
    End Structure

    Public Structure Vector3d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double
        Public Sub New(ByVal X As Double, ByVal Y As Double, ByVal Z As Double)
            _X = X : _Y = Y : _Z = Z
        End Sub
        Public Shared ReadOnly Property XAxis As Vector3d
            Get
                Return New Vector3d(1, 0, 0)
            End Get
        End Property
        Public Shared ReadOnly Property YAxis As Vector3d
            Get
                Return New Vector3d(0, 1, 0)
            End Get
        End Property
        Public Shared ReadOnly Property ZAxis As Vector3d
            Get
                Return New Vector3d(0, 0, 1)
            End Get
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(_X * _X + _Y * _Y + _Z * _Z)
            End Get
        End Property
        Public Function GetNormal() As Vector3d
            Dim L As Double = Length
            If L = 0 Then Return Me
            Return New Vector3d(_X / L, _Y / L, _Z / L)
        End Function
        Public Function DotProduct(ByVal V As Vector3d) As Double
            Return _X * V.X + _Y * V.Y + _Z * V.Z
        End Function
        Public Function CrossProduct(ByVal V As Vector3d) As Vector3d
            Return New Vector3d(_Y * V.Z - _Z * V.Y, _Z * V.X - _X * V.Z, _X * V.Y - _Y * V.X)
        End Function
        Public Function MultiplyBy(ByVal F As Double) As Vector3d
            Return New Vector3d(_X * F, _Y * F, _Z * F)
        End Function
        Public Function Negate() As Vector3d
            Return New Vector3d(-_X, -_Y, -_Z)
        End Function
        Public Function GetAngleTo(ByVal V As Vector3d) As Double
            Dim D As Double = Length * V.Length
            If D = 0 Then Return 0
            Return Math.Acos(Math.Max(-1, Math.Min(1, DotProduct(V) / D)))
        End Function
        Public Function TransformBy(ByVal M As Matrix3d) As Vector3d
            Return M.ApplyVector(Me)
        End Function
        Public Function IsEqualTo(ByVal V As Vector3d) As Boolean
            Return (Me - V).Length <= Tolerance.[Global].EqualVector
        End Function
        Public Function ToArray() As Double()
            Return {_X, _Y, _Z}
        End Function
        Public Shared Operator +(ByVal A As Vector3d, ByVal B As Vector3d) As Vector3d
            Return New Vector3d(A.X + B.X, A.Y + B.Y, A.Z + B.Z)
        End Operator
        Public Shared Operator -(ByVal A As Vector3d, ByVal B As Vector3d) As Vector3d
            Return New Vector3d(A.X - B.X, A.Y - B.Y, A.Z - B.Z)
        End Operator
        Public Shared Operator -(ByVal A As Vector3d) As Vector3d
            Return A.Negate()
        End Operator
        Public Shared Operator *(ByVal A As Vector3d, ByVal F As Double) As Vector3d
            Return A.MultiplyBy(F)
        End Operator
        Public Shared Operator *(ByVal F As Double, ByVal A As Vector3d) As Vector3d
            Return A.MultiplyBy(F)
        End Operator
        Public Shared Operator /(ByVal A As Vector3d, ByVal F As Double) As Vector3d
            Return A.MultiplyBy(1 / F)
        End Operator
        Public Shared Operator =(ByVal A As Vector3d, ByVal B As Vector3d) As Boolean
            Return A.IsEqualTo(B)
        End Operator
        Public Shared Operator <>(ByVal A As Vector3d, ByVal B As Vector3d) As Boolean
            Return Not A.IsEqualTo(B)
        End Operator
        Public Overrides Function ToString() As String
            Return "(" & _X.ToString(Globalization.CultureInfo.InvariantCulture) & "," & _Y.ToString(Globalization.CultureInfo.InvariantCulture) & "," & _Z.ToString(Globalization.CultureInfo.InvariantCulture) & ")"
        End Function
    End Structure

    Public Structure Vector2d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public Sub New(ByVal X As Double, ByVal Y As Double)
            _X = X : _Y = Y
        End Sub
        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(_X * _X + _Y * _Y)
            End Get
        End Property
        Public ReadOnly Property Angle As Double
            Get
                Dim A As Double = Math.Atan2(_Y, _X)
                Return If(A < 0, A + 2 * Math.PI, A)
            End Get
        End Property
        Public Function GetNormal() As Vector2d
            Dim L As Double = Length
            If L = 0 Then Return Me
            Return New Vector2d(_X / L, _Y / L)
        End Function
        Public Function DotProduct(ByVal V As Vector2d) As Double
            Return _X * V.X + _Y * V.Y
        End Function
        Public Shared Operator +(ByVal A As Vector2d, ByVal B As Vector2d) As Vector2d
            Return New Vector2d(A.X + B.X, A.Y + B.Y)
        End Operator
        Public Shared Operator -(ByVal A As Vector2d, ByVal B As Vector2d) As Vector2d
            Return New Vector2d(A.X - B.X, A.Y - B.Y)
        End Operator
        Public Shared Operator *(ByVal A As Vector2d, ByVal F As Double) As Vector2d
            Return New Vector2d(A.X * F, A.Y * F)
        End Operator
    End Structure

    ''' <summary>A 4x4 affine transform, row-major.</summary>
    Public Structure Matrix3d
        Private M As Double()
        Public Sub New(ByVal Data As Double())
            M = CType(Data.Clone(), Double())
        End Sub
        Private ReadOnly Property D As Double()
            Get
                If M Is Nothing Then M = {1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1}
                Return M
            End Get
        End Property
        Public Shared ReadOnly Property Identity As Matrix3d
            Get
                Return New Matrix3d({1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1})
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Row As Integer, ByVal Col As Integer) As Double
            Get
                Return D(Row * 4 + Col)
            End Get
        End Property
        Public Function ToArray() As Double()
            Return CType(D.Clone(), Double())
        End Function
        Public Shared Function Displacement(ByVal V As Vector3d) As Matrix3d
            Return New Matrix3d({1, 0, 0, V.X, 0, 1, 0, V.Y, 0, 0, 1, V.Z, 0, 0, 0, 1})
        End Function
        Public Shared Function Scaling(ByVal F As Double, ByVal C As Point3d) As Matrix3d
            Return New Matrix3d({F, 0, 0, C.X * (1 - F), 0, F, 0, C.Y * (1 - F), 0, 0, F, C.Z * (1 - F), 0, 0, 0, 1})
        End Function
        Public Shared Function Rotation(ByVal Ang As Double, ByVal Axis As Vector3d, ByVal C As Point3d) As Matrix3d
            Dim U As Vector3d = Axis.GetNormal()
            Dim Co As Double = Math.Cos(Ang), Si As Double = Math.Sin(Ang), T As Double = 1 - Co
            Dim R As Double() = {T * U.X * U.X + Co, T * U.X * U.Y - Si * U.Z, T * U.X * U.Z + Si * U.Y,
                                 T * U.X * U.Y + Si * U.Z, T * U.Y * U.Y + Co, T * U.Y * U.Z - Si * U.X,
                                 T * U.X * U.Z - Si * U.Y, T * U.Y * U.Z + Si * U.X, T * U.Z * U.Z + Co}
            Dim Tx As Double = C.X - (R(0) * C.X + R(1) * C.Y + R(2) * C.Z)
            Dim Ty As Double = C.Y - (R(3) * C.X + R(4) * C.Y + R(5) * C.Z)
            Dim Tz As Double = C.Z - (R(6) * C.X + R(7) * C.Y + R(8) * C.Z)
            Return New Matrix3d({R(0), R(1), R(2), Tx, R(3), R(4), R(5), Ty, R(6), R(7), R(8), Tz, 0, 0, 0, 1})
        End Function
        Public Function PostMultiplyBy(ByVal B As Matrix3d) As Matrix3d
            Return Me * B
        End Function
        Public Function PreMultiplyBy(ByVal B As Matrix3d) As Matrix3d
            Return B * Me
        End Function
        Public Shared Operator *(ByVal A As Matrix3d, ByVal B As Matrix3d) As Matrix3d
            Dim R(15) As Double
            For I As Integer = 0 To 3
                For J As Integer = 0 To 3
                    For K As Integer = 0 To 3
                        R(I * 4 + J) += A.D(I * 4 + K) * B.D(K * 4 + J)
                    Next
                Next
            Next
            Return New Matrix3d(R)
        End Operator
        Friend Function Apply(ByVal P As Point3d) As Point3d
            Dim A As Double() = D
            Return New Point3d(A(0) * P.X + A(1) * P.Y + A(2) * P.Z + A(3), A(4) * P.X + A(5) * P.Y + A(6) * P.Z + A(7), A(8) * P.X + A(9) * P.Y + A(10) * P.Z + A(11))
        End Function
        Friend Function ApplyVector(ByVal V As Vector3d) As Vector3d
            Dim A As Double() = D
            Return New Vector3d(A(0) * V.X + A(1) * V.Y + A(2) * V.Z, A(4) * V.X + A(5) * V.Y + A(6) * V.Z, A(8) * V.X + A(9) * V.Y + A(10) * V.Z)
        End Function
    End Structure

    Public Class Point3dCollection
        Inherits List(Of Point3d)
        Public Sub New()
        End Sub
        Public Sub New(ByVal Pts As Point3d())
            MyBase.New(Pts)
        End Sub
    End Class

    Public Class Point2dCollection
        Inherits List(Of Point2d)
        Public Sub New()
        End Sub
        Public Sub New(ByVal Pts As Point2d())
            MyBase.New(Pts)
        End Sub
    End Class

End Namespace
