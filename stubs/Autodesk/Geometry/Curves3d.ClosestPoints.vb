' Stand-in for the host's .NET API (Autodesk.AutoCAD.Geometry): the closest points between two curves.
Namespace Autodesk.AutoCAD.Geometry

    Partial Public MustInherit Class Curve3d

        ''' <summary>Stand-in's own: the parameters the curve runs between.</summary>
        Friend Overridable Function ParamRange() As Double()
            Return {GetParameterOf(StartPoint), GetParameterOf(EndPoint)}
        End Function

        ''' <summary>
        ''' The pair of closest points, the first on this curve and the second on Other: the nearest pair of
        ''' 65 samples along each, then alternate projection of each point onto the other curve until it settles.
        ''' </summary>
        Public Function GetClosestPointTo(ByVal Other As Curve3d) As PointOnCurve3d()
            Const N As Integer = 64
            Dim Ra As Double() = ParamRange(), Rb As Double() = Other.ParamRange()
            Dim BestA As Double = Ra(0), BestB As Double = Rb(0), BestD As Double = Double.MaxValue
            For I As Integer = 0 To N
                Dim Pa As Double = Ra(0) + (Ra(1) - Ra(0)) * I / N
                Dim Qa As Point3d = EvaluatePoint(Pa)
                For J As Integer = 0 To N
                    Dim Pb As Double = Rb(0) + (Rb(1) - Rb(0)) * J / N
                    Dim D As Double = Qa.DistanceTo(Other.EvaluatePoint(Pb))
                    If D < BestD Then BestD = D : BestA = Pa : BestB = Pb
                Next
            Next
            Dim PntA As Point3d = EvaluatePoint(BestA), PntB As Point3d = Other.EvaluatePoint(BestB)
            For K As Integer = 1 To 200
                Dim NewB As PointOnCurve3d = Other.GetClosestPointTo(PntA)
                Dim NewA As PointOnCurve3d = GetClosestPointTo(NewB.Point)
                Dim Moved As Double = NewA.Point.DistanceTo(PntA) + NewB.Point.DistanceTo(PntB)
                PntA = NewA.Point : PntB = NewB.Point : BestA = NewA.Parameter : BestB = NewB.Parameter
                If Moved <= Tolerance.[Global].EqualPoint Then Exit For
            Next
            Return {New PointOnCurve3d(Me, BestA), New PointOnCurve3d(Other, BestB)}
        End Function

    End Class

End Namespace
