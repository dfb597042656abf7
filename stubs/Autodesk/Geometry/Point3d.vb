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
        Public Sub New(ByVal Pln As Plane, ByVal Pnt As Point2d)
            Dim Cs As CoordinateSystem3d = Pln.GetCoordinateSystem()
            Dim R As Point3d = Cs.Origin + Cs.Xaxis * Pnt.X + Cs.Yaxis * Pnt.Y
            _X = R.X : _Y = R.Y : _Z = R.Z
        End Sub
        ''' <summary>The point in the plane's own coordinates (projected along the plane's normal).</summary>
        Public Function Convert2d(ByVal Pln As Plane) As Point2d
            Dim Cs As CoordinateSystem3d = Pln.GetCoordinateSystem()
            Dim V As Vector3d = Me - Cs.Origin
            Return New Point2d(V.DotProduct(Cs.Xaxis), V.DotProduct(Cs.Yaxis))
        End Function
        Public Function OrthoProject(ByVal Pln As Plane) As Point3d
            Return Me - Pln.Normal * (Me - Pln.PointOnPlane).DotProduct(Pln.Normal)
        End Function
        Public Function Project(ByVal Pln As Plane, ByVal Dir As Vector3d) As Point3d
            Dim Den As Double = Dir.DotProduct(Pln.Normal)
            If Math.Abs(Den) <= Tolerance.[Global].EqualVector Then Return Me
            Return Me + Dir * ((Pln.PointOnPlane - Me).DotProduct(Pln.Normal) / Den)
        End Function
        Public Function MultiplyBy(ByVal F As Double) As Point3d
            Return New Point3d(_X * F, _Y * F, _Z * F)
        End Function
        Public Function DivideBy(ByVal F As Double) As Point3d
            Return New Point3d(_X / F, _Y / F, _Z / F)
        End Function
        Public Function ScaleBy(ByVal F As Double, ByVal C As Point3d) As Point3d
            Return C + (Me - C) * F
        End Function
        Public Function RotateBy(ByVal Ang As Double, ByVal Axis As Vector3d, ByVal C As Point3d) As Point3d
            Return Matrix3d.Rotation(Ang, Axis, C).Apply(Me)
        End Function
        Public Function Mirror(ByVal Pln As Plane) As Point3d
            Return Matrix3d.Mirroring(Pln).Apply(Me)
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
        Public Shared Operator *(ByVal P As Point3d, ByVal F As Double) As Point3d
            Return P.MultiplyBy(F)
        End Operator
        Public Shared Operator *(ByVal F As Double, ByVal P As Point3d) As Point3d
            Return P.MultiplyBy(F)
        End Operator
        Public Shared Operator /(ByVal P As Point3d, ByVal F As Double) As Point3d
            Return P.DivideBy(F)
        End Operator
        Public Overrides Function Equals(ByVal Obj As Object) As Boolean
            Return TypeOf Obj Is Point3d AndAlso IsEqualTo(DirectCast(Obj, Point3d))
        End Function
        ' Typed, so Nothing arrives as the default point (the origin), as callers comparing with Nothing count on.
        Public Overloads Function Equals(ByVal P As Point3d) As Boolean
            Return Me = P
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
        Public Sub New(ByVal Xy As Double())
            _X = Xy(0) : _Y = Xy(1)
        End Sub
        Default Public ReadOnly Property Item(ByVal I As Integer) As Double
            Get
                Return If(I = 0, _X, _Y)
            End Get
        End Property
        Public Function GetDistanceTo(ByVal P As Point2d) As Double
            Return DistanceTo(P)
        End Function
        Public Function GetAsVector() As Vector2d
            Return New Vector2d(_X, _Y)
        End Function
        Public Function Add(ByVal V As Vector2d) As Point2d
            Return Me + V
        End Function
        Public Function Subtract(ByVal V As Vector2d) As Point2d
            Return Me - V
        End Function
        Public Function MultiplyBy(ByVal F As Double) As Point2d
            Return New Point2d(_X * F, _Y * F)
        End Function
        Public Function DivideBy(ByVal F As Double) As Point2d
            Return New Point2d(_X / F, _Y / F)
        End Function
        Public Function ScaleBy(ByVal F As Double, ByVal C As Point2d) As Point2d
            Return C + (Me - C) * F
        End Function
        ''' <summary>Counter-clockwise rotation by Ang radians about C.</summary>
        Public Function RotateBy(ByVal Ang As Double, ByVal C As Point2d) As Point2d
            Return C + (Me - C).RotateBy(Ang)
        End Function
        Public Function ToArray() As Double()
            Return {_X, _Y}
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

End Namespace
