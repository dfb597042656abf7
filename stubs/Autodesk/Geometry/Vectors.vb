' Stand-in for the host's .NET API (Autodesk.AutoCAD.Geometry vectors): plain, real maths.
Namespace Autodesk.AutoCAD.Geometry

    Public Structure Vector3d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double
        Public Sub New(ByVal X As Double, ByVal Y As Double, ByVal Z As Double)
            _X = X : _Y = Y : _Z = Z
        End Sub
        Public Sub New(ByVal Xyz As Double())
            _X = Xyz(0) : _Y = Xyz(1) : _Z = If(Xyz.Length > 2, Xyz(2), 0)
        End Sub
        Public Sub New(ByVal Pln As Plane, ByVal V As Vector2d)
            Dim Cs As CoordinateSystem3d = Pln.GetCoordinateSystem()
            Dim R As Vector3d = Cs.Xaxis * V.X + Cs.Yaxis * V.Y
            _X = R.X : _Y = R.Y : _Z = R.Z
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
        Default Public ReadOnly Property Item(ByVal I As Integer) As Double
            Get
                Return If(I = 0, _X, If(I = 1, _Y, _Z))
            End Get
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(_X * _X + _Y * _Y + _Z * _Z)
            End Get
        End Property
        Public ReadOnly Property LengthSqrd As Double
            Get
                Return _X * _X + _Y * _Y + _Z * _Z
            End Get
        End Property
        Public ReadOnly Property IsZeroLength As Boolean
            Get
                Return Length <= Tolerance.[Global].EqualVector
            End Get
        End Property
        Public Function GetNormal() As Vector3d
            Dim L As Double = Length
            If L = 0 Then Return Me
            Return New Vector3d(_X / L, _Y / L, _Z / L)
        End Function
        ''' <summary>
        ''' Tol is ignored in this stub, so every non-zero vector is scaled to unit length. The
        ''' host's GetNormal leaves a vector shorter than Tol.EqualVector unnormalized.
        ''' </summary>
        Public Function GetNormal(ByVal Tol As Tolerance) As Vector3d
            Return GetNormal()
        End Function
        Public Function IsUnitLength() As Boolean
            Return Math.Abs(Length - 1) <= Tolerance.[Global].EqualVector
        End Function
        Public Function DotProduct(ByVal V As Vector3d) As Double
            Return _X * V.X + _Y * V.Y + _Z * V.Z
        End Function
        Public Function CrossProduct(ByVal V As Vector3d) As Vector3d
            Return New Vector3d(_Y * V.Z - _Z * V.Y, _Z * V.X - _X * V.Z, _X * V.Y - _Y * V.X)
        End Function
        Public Function Add(ByVal V As Vector3d) As Vector3d
            Return Me + V
        End Function
        Public Function Subtract(ByVal V As Vector3d) As Vector3d
            Return Me - V
        End Function
        Public Function MultiplyBy(ByVal F As Double) As Vector3d
            Return New Vector3d(_X * F, _Y * F, _Z * F)
        End Function
        Public Function DivideBy(ByVal F As Double) As Vector3d
            Return New Vector3d(_X / F, _Y / F, _Z / F)
        End Function
        Public Function Negate() As Vector3d
            Return New Vector3d(-_X, -_Y, -_Z)
        End Function
        ''' <summary>Angle between the two vectors, 0 to pi.</summary>
        Public Function GetAngleTo(ByVal V As Vector3d) As Double
            Dim D As Double = Length * V.Length
            If D = 0 Then Return 0
            Return Math.Acos(Math.Max(-1, Math.Min(1, DotProduct(V) / D)))
        End Function
        ''' <summary>Angle from this vector to V, 0 to 2 pi, counter-clockwise seen from the tip of RefVec.</summary>
        Public Function GetAngleTo(ByVal V As Vector3d, ByVal RefVec As Vector3d) As Double
            Dim Ang As Double = GetAngleTo(V)
            If CrossProduct(V).DotProduct(RefVec) < 0 Then Ang = 2 * Math.PI - Ang
            Return If(Ang >= 2 * Math.PI, 0, Ang)
        End Function
        ''' <summary>Angle of the vector projected on the plane, counter-clockwise from the plane's X axis, 0 to 2 pi.</summary>
        Public Function AngleOnPlane(ByVal Pln As Plane) As Double
            Dim Cs As CoordinateSystem3d = Pln.GetCoordinateSystem()
            Dim A As Double = Math.Atan2(DotProduct(Cs.Yaxis), DotProduct(Cs.Xaxis))
            Return If(A < 0, A + 2 * Math.PI, A)
        End Function
        ''' <summary>A unit vector perpendicular to this one (the arbitrary axis algorithm of the host's OCS).</summary>
        Public Function GetPerpendicularVector() As Vector3d
            Dim N As Vector3d = GetNormal()
            If Math.Abs(N.X) < 1 / 64 AndAlso Math.Abs(N.Y) < 1 / 64 Then Return YAxis.CrossProduct(N).GetNormal()
            Return ZAxis.CrossProduct(N).GetNormal()
        End Function
        Public Function IsParallelTo(ByVal V As Vector3d) As Boolean
            Return IsParallelTo(V, Tolerance.[Global])
        End Function
        Public Function IsParallelTo(ByVal V As Vector3d, ByVal Tol As Tolerance) As Boolean
            If IsZeroLength OrElse V.IsZeroLength Then Return False
            Return GetNormal().CrossProduct(V.GetNormal()).Length <= Tol.EqualVector
        End Function
        Public Function IsCodirectionalTo(ByVal V As Vector3d) As Boolean
            Return IsParallelTo(V) AndAlso DotProduct(V) > 0
        End Function
        Public Function IsPerpendicularTo(ByVal V As Vector3d) As Boolean
            Return IsPerpendicularTo(V, Tolerance.[Global])
        End Function
        Public Function IsPerpendicularTo(ByVal V As Vector3d, ByVal Tol As Tolerance) As Boolean
            If IsZeroLength OrElse V.IsZeroLength Then Return False
            Return Math.Abs(GetNormal().DotProduct(V.GetNormal())) <= Tol.EqualVector
        End Function
        ''' <summary>Rotation by Ang radians, counter-clockwise about Axis.</summary>
        Public Function RotateBy(ByVal Ang As Double, ByVal Axis As Vector3d) As Vector3d
            Return Matrix3d.Rotation(Ang, Axis, Point3d.Origin).ApplyVector(Me)
        End Function
        Public Function Mirror(ByVal Normal As Vector3d) As Vector3d
            Dim N As Vector3d = Normal.GetNormal()
            Return Me - N * (2 * DotProduct(N))
        End Function
        Public Function OrthoProject(ByVal Normal As Vector3d) As Vector3d
            Dim N As Vector3d = Normal.GetNormal()
            Return Me - N * DotProduct(N)
        End Function
        ''' <summary>The vector in the plane's own coordinates.</summary>
        Public Function Convert2d(ByVal Pln As Plane) As Vector2d
            Dim Cs As CoordinateSystem3d = Pln.GetCoordinateSystem()
            Return New Vector2d(DotProduct(Cs.Xaxis), DotProduct(Cs.Yaxis))
        End Function
        Public Function TransformBy(ByVal M As Matrix3d) As Vector3d
            Return M.ApplyVector(Me)
        End Function
        Public Function IsEqualTo(ByVal V As Vector3d) As Boolean
            Return (Me - V).Length <= Tolerance.[Global].EqualVector
        End Function
        Public Function IsEqualTo(ByVal V As Vector3d, ByVal Tol As Tolerance) As Boolean
            Return (Me - V).Length <= Tol.EqualVector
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
        Public Shared Operator *(ByVal M As Matrix3d, ByVal A As Vector3d) As Vector3d
            Return M.ApplyVector(A)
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
        Public Overrides Function Equals(ByVal Obj As Object) As Boolean
            Return TypeOf Obj Is Vector3d AndAlso IsEqualTo(DirectCast(Obj, Vector3d))
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return 0
        End Function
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
        Public Sub New(ByVal Xy As Double())
            _X = Xy(0) : _Y = Xy(1)
        End Sub
        Public Shared ReadOnly Property XAxis As Vector2d
            Get
                Return New Vector2d(1, 0)
            End Get
        End Property
        Public Shared ReadOnly Property YAxis As Vector2d
            Get
                Return New Vector2d(0, 1)
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal I As Integer) As Double
            Get
                Return If(I = 0, _X, _Y)
            End Get
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(_X * _X + _Y * _Y)
            End Get
        End Property
        ''' <summary>Angle from the X axis, counter-clockwise, 0 to 2 pi.</summary>
        Public ReadOnly Property Angle As Double
            Get
                Dim A As Double = Math.Atan2(_Y, _X)
                Return If(A < 0, A + 2 * Math.PI, A)
            End Get
        End Property
        Public ReadOnly Property IsZeroLength As Boolean
            Get
                Return Length <= Tolerance.[Global].EqualVector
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
        Public Function Negate() As Vector2d
            Return New Vector2d(-_X, -_Y)
        End Function
        Public Function MultiplyBy(ByVal F As Double) As Vector2d
            Return New Vector2d(_X * F, _Y * F)
        End Function
        ''' <summary>Counter-clockwise rotation by Ang radians.</summary>
        Public Function RotateBy(ByVal Ang As Double) As Vector2d
            Dim Co As Double = Math.Cos(Ang), Si As Double = Math.Sin(Ang)
            Return New Vector2d(_X * Co - _Y * Si, _X * Si + _Y * Co)
        End Function
        Public Function GetPerpendicularVector() As Vector2d
            Return New Vector2d(-_Y, _X)
        End Function
        ''' <summary>Angle between the two vectors, 0 to pi.</summary>
        Public Function GetAngleTo(ByVal V As Vector2d) As Double
            Dim D As Double = Length * V.Length
            If D = 0 Then Return 0
            Return Math.Acos(Math.Max(-1, Math.Min(1, DotProduct(V) / D)))
        End Function
        Public Function IsParallelTo(ByVal V As Vector2d) As Boolean
            If IsZeroLength OrElse V.IsZeroLength Then Return False
            Dim A As Vector2d = GetNormal(), B As Vector2d = V.GetNormal()
            Return Math.Abs(A.X * B.Y - A.Y * B.X) <= Tolerance.[Global].EqualVector
        End Function
        Public Function IsPerpendicularTo(ByVal V As Vector2d) As Boolean
            If IsZeroLength OrElse V.IsZeroLength Then Return False
            Return Math.Abs(GetNormal().DotProduct(V.GetNormal())) <= Tolerance.[Global].EqualVector
        End Function
        Public Function IsEqualTo(ByVal V As Vector2d) As Boolean
            Return (Me - V).Length <= Tolerance.[Global].EqualVector
        End Function
        Public Function ToArray() As Double()
            Return {_X, _Y}
        End Function
        Public Shared Operator +(ByVal A As Vector2d, ByVal B As Vector2d) As Vector2d
            Return New Vector2d(A.X + B.X, A.Y + B.Y)
        End Operator
        Public Shared Operator -(ByVal A As Vector2d, ByVal B As Vector2d) As Vector2d
            Return New Vector2d(A.X - B.X, A.Y - B.Y)
        End Operator
        Public Shared Operator -(ByVal A As Vector2d) As Vector2d
            Return A.Negate()
        End Operator
        Public Shared Operator *(ByVal A As Vector2d, ByVal F As Double) As Vector2d
            Return New Vector2d(A.X * F, A.Y * F)
        End Operator
        Public Shared Operator *(ByVal F As Double, ByVal A As Vector2d) As Vector2d
            Return New Vector2d(A.X * F, A.Y * F)
        End Operator
        Public Shared Operator /(ByVal A As Vector2d, ByVal F As Double) As Vector2d
            Return New Vector2d(A.X / F, A.Y / F)
        End Operator
        Public Shared Operator =(ByVal A As Vector2d, ByVal B As Vector2d) As Boolean
            Return A.IsEqualTo(B)
        End Operator
        Public Shared Operator <>(ByVal A As Vector2d, ByVal B As Vector2d) As Boolean
            Return Not A.IsEqualTo(B)
        End Operator
        Public Overrides Function Equals(ByVal Obj As Object) As Boolean
            Return TypeOf Obj Is Vector2d AndAlso IsEqualTo(DirectCast(Obj, Vector2d))
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return 0
        End Function
        Public Overrides Function ToString() As String
            Return "(" & _X.ToString(Globalization.CultureInfo.InvariantCulture) & "," & _Y.ToString(Globalization.CultureInfo.InvariantCulture) & ")"
        End Function
    End Structure

End Namespace
