' Stand-in for the host's .NET API (Autodesk.AutoCAD.Geometry transforms and planes): plain, real maths.
Namespace Autodesk.AutoCAD.Geometry

    ''' <summary>A 4x4 affine transform, row-major.</summary>
    Public Structure Matrix3d
        Private M As Double()
        Public Sub New(ByVal Data As Double())
            M = CType(Data.Clone(), Double())
        End Sub
        Private ReadOnly Property D As Double()
            Get
                ' A Matrix3d made without data (the structure's default value) works as the
                ' identity here, while in the host all sixteen elements of a default Matrix3d are
                ' zero.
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
        ''' <summary>The translation part (last column).</summary>
        Public ReadOnly Property Translation As Vector3d
            Get
                Return New Vector3d(D(3), D(7), D(11))
            End Get
        End Property
        ''' <summary>The transformed world axes: origin from the last column, axes from the first three.</summary>
        Public ReadOnly Property CoordinateSystem3d As Global.Autodesk.AutoCAD.Geometry.CoordinateSystem3d
            Get
                Dim A As Double() = D
                Return New Global.Autodesk.AutoCAD.Geometry.CoordinateSystem3d(New Point3d(A(3), A(7), A(11)), New Vector3d(A(0), A(4), A(8)), New Vector3d(A(1), A(5), A(9)), New Vector3d(A(2), A(6), A(10)))
            End Get
        End Property
        Public Shared Function Displacement(ByVal V As Vector3d) As Matrix3d
            Return New Matrix3d({1, 0, 0, V.X, 0, 1, 0, V.Y, 0, 0, 1, V.Z, 0, 0, 0, 1})
        End Function
        Public Shared Function Scaling(ByVal F As Double, ByVal C As Point3d) As Matrix3d
            Return New Matrix3d({F, 0, 0, C.X * (1 - F), 0, F, 0, C.Y * (1 - F), 0, 0, F, C.Z * (1 - F), 0, 0, 0, 1})
        End Function
        ''' <summary>Counter-clockwise rotation by Ang radians about Axis through C.</summary>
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
        ''' <summary>Reflection in a plane.</summary>
        Public Shared Function Mirroring(ByVal Pln As Plane) As Matrix3d
            Dim N As Vector3d = Pln.Normal
            Dim O As Point3d = Pln.PointOnPlane
            Dim K As Double = 2 * O.GetAsVector().DotProduct(N)
            Return New Matrix3d({1 - 2 * N.X * N.X, -2 * N.X * N.Y, -2 * N.X * N.Z, K * N.X,
                                 -2 * N.Y * N.X, 1 - 2 * N.Y * N.Y, -2 * N.Y * N.Z, K * N.Y,
                                 -2 * N.Z * N.X, -2 * N.Z * N.Y, 1 - 2 * N.Z * N.Z, K * N.Z,
                                 0, 0, 0, 1})
        End Function
        ''' <summary>Reflection through a point.</summary>
        Public Shared Function Mirroring(ByVal P As Point3d) As Matrix3d
            Return New Matrix3d({-1, 0, 0, 2 * P.X, 0, -1, 0, 2 * P.Y, 0, 0, -1, 2 * P.Z, 0, 0, 0, 1})
        End Function
        ''' <summary>Reflection in a line (a half turn about it).</summary>
        Public Shared Function Mirroring(ByVal Lin As Line3d) As Matrix3d
            Return Rotation(Math.PI, Lin.Direction, Lin.PointOnLine)
        End Function
        ''' <summary>Maps the "from" coordinate system onto the "to" coordinate system.</summary>
        Public Shared Function AlignCoordinateSystem(ByVal FromOrigin As Point3d, ByVal FromXAxis As Vector3d, ByVal FromYAxis As Vector3d, ByVal FromZAxis As Vector3d,
                                                     ByVal ToOrigin As Point3d, ByVal ToXAxis As Vector3d, ByVal ToYAxis As Vector3d, ByVal ToZAxis As Vector3d) As Matrix3d
            Return FromAxes(ToOrigin, ToXAxis, ToYAxis, ToZAxis) * FromAxes(FromOrigin, FromXAxis, FromYAxis, FromZAxis).Inverse()
        End Function
        ''' <summary>From the plane's coordinates (X, Y on the plane, Z along the normal) to world coordinates.</summary>
        Public Shared Function PlaneToWorld(ByVal Pln As Plane) As Matrix3d
            Dim Cs As Global.Autodesk.AutoCAD.Geometry.CoordinateSystem3d = Pln.GetCoordinateSystem()
            Return FromAxes(Cs.Origin, Cs.Xaxis, Cs.Yaxis, Pln.Normal)
        End Function
        ''' <summary>As PlaneToWorld for the plane through the origin with this normal.</summary>
        Public Shared Function PlaneToWorld(ByVal Normal As Vector3d) As Matrix3d
            Return PlaneToWorld(New Plane(Point3d.Origin, Normal))
        End Function
        Public Shared Function WorldToPlane(ByVal Pln As Plane) As Matrix3d
            Return PlaneToWorld(Pln).Inverse()
        End Function
        Public Shared Function WorldToPlane(ByVal Normal As Vector3d) As Matrix3d
            Return PlaneToWorld(Normal).Inverse()
        End Function
        Private Shared Function FromAxes(ByVal O As Point3d, ByVal X As Vector3d, ByVal Y As Vector3d, ByVal Z As Vector3d) As Matrix3d
            Return New Matrix3d({X.X, Y.X, Z.X, O.X, X.Y, Y.Y, Z.Y, O.Y, X.Z, Y.Z, Z.Z, O.Z, 0, 0, 0, 1})
        End Function
        ''' <summary>The inverse (Gauss-Jordan with partial pivoting); a singular matrix raises the host's error.</summary>
        Public Function Inverse() As Matrix3d
            Dim A As Double() = ToArray()
            Dim R As Double() = Identity.ToArray()
            For Col As Integer = 0 To 3
                Dim Piv As Integer = Col
                For Row As Integer = Col + 1 To 3
                    If Math.Abs(A(Row * 4 + Col)) > Math.Abs(A(Piv * 4 + Col)) Then Piv = Row
                Next
                If Math.Abs(A(Piv * 4 + Col)) < 1.0E-300 Then Throw New Global.Autodesk.AutoCAD.Runtime.Exception(Global.Autodesk.AutoCAD.Runtime.ErrorStatus.InvalidInput, "Matrix3d is singular")
                If Piv <> Col Then
                    For K As Integer = 0 To 3
                        Dim T As Double = A(Col * 4 + K) : A(Col * 4 + K) = A(Piv * 4 + K) : A(Piv * 4 + K) = T
                        T = R(Col * 4 + K) : R(Col * 4 + K) = R(Piv * 4 + K) : R(Piv * 4 + K) = T
                    Next
                End If
                Dim P As Double = A(Col * 4 + Col)
                For K As Integer = 0 To 3
                    A(Col * 4 + K) /= P : R(Col * 4 + K) /= P
                Next
                For Row As Integer = 0 To 3
                    If Row <> Col Then
                        Dim F As Double = A(Row * 4 + Col)
                        If F <> 0 Then
                            For K As Integer = 0 To 3
                                A(Row * 4 + K) -= F * A(Col * 4 + K) : R(Row * 4 + K) -= F * R(Col * 4 + K)
                            Next
                        End If
                    End If
                Next
            Next
            Return New Matrix3d(R)
        End Function
        Public Function PostMultiplyBy(ByVal B As Matrix3d) As Matrix3d
            Return Me * B
        End Function
        Public Function PreMultiplyBy(ByVal B As Matrix3d) As Matrix3d
            Return B * Me
        End Function
        Public Function IsEqualTo(ByVal B As Matrix3d) As Boolean
            For I As Integer = 0 To 15
                If Math.Abs(D(I) - B.D(I)) > Tolerance.[Global].EqualVector Then Return False
            Next
            Return True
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
        Public Shared Operator =(ByVal A As Matrix3d, ByVal B As Matrix3d) As Boolean
            Return A.IsEqualTo(B)
        End Operator
        Public Shared Operator <>(ByVal A As Matrix3d, ByVal B As Matrix3d) As Boolean
            Return Not A.IsEqualTo(B)
        End Operator
        Public Overrides Function Equals(ByVal Obj As Object) As Boolean
            Return TypeOf Obj Is Matrix3d AndAlso IsEqualTo(DirectCast(Obj, Matrix3d))
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return 0
        End Function
        Friend Function Apply(ByVal P As Point3d) As Point3d
            Dim A As Double() = D
            Return New Point3d(A(0) * P.X + A(1) * P.Y + A(2) * P.Z + A(3), A(4) * P.X + A(5) * P.Y + A(6) * P.Z + A(7), A(8) * P.X + A(9) * P.Y + A(10) * P.Z + A(11))
        End Function
        Friend Function ApplyVector(ByVal V As Vector3d) As Vector3d
            Dim A As Double() = D
            Return New Vector3d(A(0) * V.X + A(1) * V.Y + A(2) * V.Z, A(4) * V.X + A(5) * V.Y + A(6) * V.Z, A(8) * V.X + A(9) * V.Y + A(10) * V.Z)
        End Function
    End Structure

    Public Structure Scale3d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double
        Public Sub New(ByVal Factor As Double)
            _X = Factor : _Y = Factor : _Z = Factor
        End Sub
        Public Sub New(ByVal X As Double, ByVal Y As Double, ByVal Z As Double)
            _X = X : _Y = Y : _Z = Z
        End Sub
        Default Public ReadOnly Property Item(ByVal I As Integer) As Double
            Get
                Return If(I = 0, _X, If(I = 1, _Y, _Z))
            End Get
        End Property
        Public Function ToArray() As Double()
            Return {_X, _Y, _Z}
        End Function
        Public Overrides Function ToString() As String
            Return "(" & _X.ToString(Globalization.CultureInfo.InvariantCulture) & "," & _Y.ToString(Globalization.CultureInfo.InvariantCulture) & "," & _Z.ToString(Globalization.CultureInfo.InvariantCulture) & ")"
        End Function
    End Structure

    Public Structure CoordinateSystem3d
        Public ReadOnly Property Origin As Point3d
        Public ReadOnly Property Xaxis As Vector3d
        Public ReadOnly Property Yaxis As Vector3d
        Public ReadOnly Property Zaxis As Vector3d
        Public Sub New(ByVal Origin As Point3d, ByVal XAxis As Vector3d, ByVal YAxis As Vector3d)
            _Origin = Origin : _Xaxis = XAxis : _Yaxis = YAxis : _Zaxis = XAxis.CrossProduct(YAxis).GetNormal()
        End Sub
        Friend Sub New(ByVal Origin As Point3d, ByVal XAxis As Vector3d, ByVal YAxis As Vector3d, ByVal ZAxis As Vector3d)
            _Origin = Origin : _Xaxis = XAxis : _Yaxis = YAxis : _Zaxis = ZAxis
        End Sub
    End Structure

    ''' <summary>An unbounded plane: a point on it, a unit normal, and its own X and Y axes.</summary>
    Public Class Plane
        Inherits Entity3d
        Private _Origin As Point3d
        Private _Normal As Vector3d
        Private _UAxis As Vector3d
        Private _VAxis As Vector3d
        ''' <summary>The world XY plane.</summary>
        Public Sub New()
            Me.New(Point3d.Origin, Vector3d.ZAxis)
        End Sub
        ''' <summary>The plane's X axis follows the host's arbitrary axis algorithm.</summary>
        Public Sub New(ByVal Origin As Point3d, ByVal Normal As Vector3d)
            If Normal.IsZeroLength Then Throw New Global.Autodesk.AutoCAD.Runtime.Exception(Global.Autodesk.AutoCAD.Runtime.ErrorStatus.InvalidInput, "zero normal")
            _Origin = Origin : _Normal = Normal.GetNormal()
            _UAxis = _Normal.GetPerpendicularVector()
            _VAxis = _Normal.CrossProduct(_UAxis).GetNormal()
        End Sub
        Public Sub New(ByVal Origin As Point3d, ByVal UAxis As Vector3d, ByVal VAxis As Vector3d)
            Dim N As Vector3d = UAxis.CrossProduct(VAxis)
            If N.IsZeroLength Then Throw New Global.Autodesk.AutoCAD.Runtime.Exception(Global.Autodesk.AutoCAD.Runtime.ErrorStatus.InvalidInput, "parallel axes")
            _Origin = Origin : _Normal = N.GetNormal() : _UAxis = UAxis.GetNormal()
            _VAxis = _Normal.CrossProduct(_UAxis).GetNormal()
        End Sub
        Public ReadOnly Property Normal As Vector3d
            Get
                Return _Normal
            End Get
        End Property
        Public ReadOnly Property PointOnPlane As Point3d
            Get
                Return _Origin
            End Get
        End Property
        Public Function GetCoordinateSystem() As CoordinateSystem3d
            Return New CoordinateSystem3d(_Origin, _UAxis, _VAxis, _Normal)
        End Function
        Public Function SignedDistanceTo(ByVal P As Point3d) As Double
            Return (P - _Origin).DotProduct(_Normal)
        End Function
        Public Function DistanceTo(ByVal P As Point3d) As Double
            Return Math.Abs(SignedDistanceTo(P))
        End Function
        Public Function IsOn(ByVal P As Point3d) As Boolean
            Return DistanceTo(P) <= Tolerance.[Global].EqualPoint
        End Function
        ''' <summary>The crossing point of a line with the plane; Nothing when parallel or (for a segment) out of reach.</summary>
        Public Function IntersectWith(ByVal Lin As LinearEntity3d) As Point3d()
            Dim Den As Double = Lin.Vec.DotProduct(_Normal)
            If Math.Abs(Den) <= Tolerance.[Global].EqualVector Then Return Nothing
            Dim T As Double = (_Origin - Lin.Org).DotProduct(_Normal) / Den
            If Not Lin.InRange(T) Then Return Nothing
            Return {Lin.Org + Lin.Vec * T}
        End Function
        Public Overrides Function TransformBy(ByVal Transform As Matrix3d) As Entity3d
            Dim O As Point3d = _Origin.TransformBy(Transform)
            Dim U As Vector3d = _UAxis.TransformBy(Transform), V As Vector3d = _VAxis.TransformBy(Transform)
            _Origin = O : _Normal = U.CrossProduct(V).GetNormal() : _UAxis = U.GetNormal()
            _VAxis = _Normal.CrossProduct(_UAxis).GetNormal()
            Return Me
        End Function
    End Class

End Namespace
