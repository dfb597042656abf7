' Stand-in for the host's .NET API (Autodesk.AutoCAD.DatabaseServices): a database curve's geometric curve.
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.DatabaseServices

    Partial Public MustInherit Class Curve

        ''' <summary>The curve as a geometric curve, with the same parameters.</summary>
        Public Function GetGeCurve() As Curve3d
            ' The host returns a matching geometry type (line segment, circular arc and so on);
            ' this stub always returns its own private wrapper.
            Return New GeCurve(CType(Clone(), Curve))
        End Function

        ''' <summary>Stand-in's own: a geometric curve over a copy of a database curve.</summary>
        Private NotInheritable Class GeCurve
            Inherits Curve3d
            Private ReadOnly Crv As Curve
            Friend Sub New(ByVal Crv As Curve)
                Me.Crv = Crv
            End Sub
            Public Overrides ReadOnly Property StartPoint As Point3d
                Get
                    Return Crv.StartPoint
                End Get
            End Property
            Public Overrides ReadOnly Property EndPoint As Point3d
                Get
                    Return Crv.EndPoint
                End Get
            End Property
            Friend Overrides Function ParamRange() As Double()
                Return {Crv.StartParam, Crv.EndParam}
            End Function
            Public Overrides Function EvaluatePoint(ByVal Param As Double) As Point3d
                Return Crv.GetPointAtParameter(Param)
            End Function
            Public Overrides Function GetParameterOf(ByVal Pnt As Point3d) As Double
                Dim I As Integer, T As Double
                Crv.Nearest(Pnt, False, I, T)
                Return Crv.ParamOf(I, T)
            End Function
            Public Overrides Function GetClosestPointTo(ByVal Pnt As Point3d) As PointOnCurve3d
                Return New PointOnCurve3d(Me, GetParameterOf(Pnt))
            End Function
            ''' <summary>
            ''' Tol is ignored here; the host uses it as the accuracy.
            ''' </summary>
            Public Overrides Function GetLength(ByVal FromParameter As Double, ByVal ToParameter As Double, ByVal Tol As Double) As Double
                Return Math.Abs(Crv.GetDistanceAtParameter(ToParameter) - Crv.GetDistanceAtParameter(FromParameter))
            End Function
            Public Overrides Function TransformBy(ByVal Transform As Matrix3d) As Entity3d
                Crv.TransformBy(Transform)
                Return Me
            End Function
        End Class

    End Class

End Namespace
