' Stand-in for the host's .NET API (Autodesk.AutoCAD.DatabaseServices): curves (line, arc, circle, polylines) with real maths.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum Intersect
        OnBothOperands = 0
        ExtendThis = 1
        ExtendArgument = 2
        ExtendBoth = 3
        ExtendNone = 0
    End Enum

    ''' <summary>A curve: its pieces (lines and circular arcs) and a parameter over them.</summary>
    Partial Public MustInherit Class Curve
        Inherits Entity

        ''' <summary>Stand-in's own: the pieces of the curve in order.</summary>
        Friend MustOverride Function Segs() As List(Of Seg)
        ''' <summary>Stand-in's own: the parameter at piece I, local T; default the piece index plus T.</summary>
        Friend Overridable Function ParamOf(ByVal I As Integer, ByVal T As Double) As Double
            Return I + T
        End Function
        Friend Overridable Sub PieceOf(ByVal Param As Double, ByRef I As Integer, ByRef T As Double)
            Dim N As Integer = Segs().Count
            I = CInt(Math.Floor(Param))
            If I >= N Then I = N - 1
            If I < 0 Then I = 0
            T = Param - I
        End Sub
        ''' <summary>Stand-in's own: the parameter's rate per unit t on piece I.</summary>
        Friend Overridable Function ParamRate(ByVal I As Integer) As Double
            Return 1
        End Function
        ''' <summary>Stand-in's own: the part of the curve from P0 to P1 (P1 below P0 on a closed curve: across its start).</summary>
        Friend Overridable Function SubCurve(ByVal P0 As Double, ByVal P1 As Double) As Curve
            ' Curve types without their own override throw here, so GetSplitCurves fails for them
            ' in this stub, while the host also splits curve types such as ellipses and splines.
            Throw New Runtime.Exception(ErrorStatus.NotApplicable, "GetSplitCurves of " & Me.GetType().Name)
        End Function

        Private Function Tol() As Double
            Dim Pts = ExtentPoints()
            If Pts Is Nothing OrElse Not Pts.Any() Then Return 0.000001
            Dim Sz As Double = 0
            For Each P As Point3d In Pts
                Sz = Math.Max(Sz, Math.Max(Math.Abs(P.X), Math.Max(Math.Abs(P.Y), Math.Abs(P.Z))))
            Next
            Return 0.000001 * Math.Max(1, Sz)
        End Function

        Public ReadOnly Property Closed As Boolean
            Get
                Return ClosedCurve()
            End Get
        End Property
        ''' <summary>Stand-in's own: whether the curve closes on itself.</summary>
        Friend Overridable Function ClosedCurve() As Boolean
            Return False
        End Function
        Public ReadOnly Property IsPeriodic As Boolean
            Get
                Return Closed
            End Get
        End Property
        Public Overridable ReadOnly Property StartParam As Double
            Get
                Return ParamOf(0, 0)
            End Get
        End Property
        Public Overridable ReadOnly Property EndParam As Double
            Get
                Return ParamOf(Segs().Count - 1, 1)
            End Get
        End Property
        Public Overridable ReadOnly Property StartPoint As Point3d
            Get
                Return Segs()(0).P0
            End Get
        End Property
        Public Overridable ReadOnly Property EndPoint As Point3d
            Get
                Dim S As List(Of Seg) = Segs()
                Return S(S.Count - 1).P1
            End Get
        End Property
        Public ReadOnly Property IsPlanar As Boolean
            Get
                Dim Pts As New List(Of Point3d)
                For Each S As Seg In Segs()
                    Pts.Add(S.P0) : Pts.Add(S.P1)
                    If S.IsArc Then Pts.Add(S.PointAt(0.5))
                Next
                If Pts.Count < 4 Then Return True
                Dim N As New Vector3d(0, 0, 0)
                For I As Integer = 1 To Pts.Count - 2
                    N = Pts(0).GetVectorTo(Pts(I)).CrossProduct(Pts(0).GetVectorTo(Pts(I + 1)))
                    If N.Length > 0.000000001 Then Exit For
                Next
                If N.Length <= 0.000000001 Then Return True
                N = N.GetNormal()
                Return Pts.All(Function(P) Math.Abs(Pts(0).GetVectorTo(P).DotProduct(N)) <= Tol())
            End Get
        End Property

        Public Function GetPointAtParameter(ByVal Param As Double) As Point3d
            CheckParam(Param)
            Dim I As Integer, T As Double
            PieceOf(Param, I, T)
            Return Segs()(I).PointAt(T)
        End Function

        Private Sub CheckParam(ByVal Param As Double)
            Dim Eps As Double = 0.000000001 * Math.Max(1, Math.Abs(EndParam))
            If Param < StartParam - Eps OrElse Param > EndParam + Eps Then Throw New Runtime.Exception(ErrorStatus.InvalidInput, "parameter out of range")
        End Sub

        Public Function GetParameterAtPoint(ByVal Pt As Point3d) As Double
            Dim I As Integer, T As Double
            Dim P As Point3d = Nearest(Pt, False, I, T)
            If P.DistanceTo(Pt) > Tol() Then Throw New Runtime.Exception(ErrorStatus.InvalidInput, "point not on curve")
            Return ParamOf(I, T)
        End Function

        Public Function GetDistanceAtParameter(ByVal Param As Double) As Double
            CheckParam(Param)
            Dim I As Integer, T As Double
            PieceOf(Param, I, T)
            Dim S As List(Of Seg) = Segs()
            Dim D As Double = 0
            For K As Integer = 0 To I - 1
                D += S(K).Length
            Next
            Return D + S(I).Length * T
        End Function

        Public Function GetParameterAtDistance(ByVal Dist As Double) As Double
            Dim S As List(Of Seg) = Segs()
            Dim Total As Double = S.Sum(Function(X) X.Length)
            If Dist < -Tol() OrElse Dist > Total + Tol() Then Throw New Runtime.Exception(ErrorStatus.InvalidInput, "distance out of range")
            Dim D As Double = Math.Max(0, Dist)
            For K As Integer = 0 To S.Count - 1
                Dim L As Double = S(K).Length
                If D <= L OrElse K = S.Count - 1 Then Return ParamOf(K, If(L = 0, 0, Math.Min(1, D / L)))
                D -= L
            Next
            Return EndParam
        End Function

        Public Function GetPointAtDist(ByVal Dist As Double) As Point3d
            Return GetPointAtParameter(GetParameterAtDistance(Dist))
        End Function

        Public Function GetDistAtPoint(ByVal Pt As Point3d) As Double
            Return GetDistanceAtParameter(GetParameterAtPoint(Pt))
        End Function

        Public Function GetFirstDerivative(ByVal Param As Double) As Vector3d
            Dim I As Integer, T As Double
            PieceOf(Param, I, T)
            Return Segs()(I).DerivAt(T) / ParamRate(I)
        End Function
        Public Function GetFirstDerivative(ByVal Pt As Point3d) As Vector3d
            Return GetFirstDerivative(GetParameterAtPoint(Pt))
        End Function

        ''' <summary>Stand-in's own: may the first piece run back from its start / the last on past its end?</summary>
        Friend Overridable Function CanExtend() As Boolean
            Return Not Closed
        End Function

        Private Function Nearest(ByVal Pt As Point3d, ByVal Extend As Boolean, ByRef BestI As Integer, ByRef BestT As Double) As Point3d
            Dim S As List(Of Seg) = Segs()
            Dim Best As Point3d = S(0).P0, BestD As Double = Double.MaxValue
            For K As Integer = 0 To S.Count - 1
                Dim Ex As Boolean = Extend AndAlso CanExtend()
                Dim T As Double = S(K).ClosestT(Pt, Ex AndAlso K = 0, Ex AndAlso K = S.Count - 1)
                Dim P As Point3d = S(K).PointAt(T)
                Dim D As Double = P.DistanceTo(Pt)
                If D < BestD - 0.000000000001 Then BestD = D : Best = P : BestI = K : BestT = T
            Next
            Return Best
        End Function

        Public Function GetClosestPointTo(ByVal Pt As Point3d, ByVal Extend As Boolean) As Point3d
            Dim I As Integer, T As Double
            Return Nearest(Pt, Extend, I, T)
        End Function

        ''' <summary>
        ''' Extend is ignored here when Direction is not zero, and the search keeps to the curve's
        ''' own parameter range; the host extends the curve when Extend is set.
        ''' </summary>
        Public Function GetClosestPointTo(ByVal Pt As Point3d, ByVal Direction As Vector3d, ByVal Extend As Boolean) As Point3d
            ' Nearest as seen along Direction: project the curve and the point on the plane normal to Direction.
            If Direction.Length = 0 Then Return GetClosestPointTo(Pt, Extend)
            Dim Dn As Vector3d = Direction.GetNormal()
            Dim ViewD As Func(Of Double, Double) = Function(Par As Double)
                                                       Dim W As Vector3d = Pt.GetVectorTo(GetPointAtParameter(Par))
                                                       Return (W - Dn * W.DotProduct(Dn)).Length
                                                   End Function
            Dim BestK As Integer = 0, BestD As Double = Double.MaxValue
            Dim N As Integer = 2000, Stp As Double = (EndParam - StartParam) / N
            For K As Integer = 0 To N
                Dim D As Double = ViewD(StartParam + Stp * K)
                If D < BestD Then BestD = D : BestK = K
            Next
            ' The best sample is refined between its neighbours (ternary search) to the exact nearest point.
            Dim Lo As Double = StartParam + Stp * Math.Max(0, BestK - 1), Hi As Double = StartParam + Stp * Math.Min(N, BestK + 1)
            For It As Integer = 1 To 100
                Dim M1 As Double = Lo + (Hi - Lo) / 3, M2 As Double = Hi - (Hi - Lo) / 3
                If ViewD(M1) <= ViewD(M2) Then Hi = M2 Else Lo = M1
            Next
            Return GetPointAtParameter((Lo + Hi) / 2)
        End Function

        Public Overridable ReadOnly Property Area As Double
            Get
                Dim Sum As Double = 0
                For Each S As Seg In Segs()
                    Sum += S.TwiceArea()
                Next
                If Not Closed Then Sum += EndPoint.X * StartPoint.Y - StartPoint.X * EndPoint.Y
                Return Math.Abs(Sum) / 2
            End Get
        End Property

        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Dim Lst As New List(Of Point3d)
            For Each S As Seg In Segs()
                Lst.AddRange(S.ExtremePoints())
            Next
            Return Lst
        End Function

        ''' <summary>
        ''' Both graphics system markers are ignored in this stub, while the host uses them to
        ''' narrow the intersection to a sub-entity.
        ''' </summary>
        Public Sub IntersectWith(ByVal Other As Entity, ByVal Mode As Intersect, ByVal Points As Point3dCollection, ByVal ThisGraphicSystemMarker As IntPtr, ByVal OtherGraphicSystemMarker As IntPtr)
            IntersectCurves(Me, Other, Mode, Points)
        End Sub
        Public Sub IntersectWith(ByVal Other As Entity, ByVal Mode As Intersect, ByVal Points As Point3dCollection, ByVal ThisGraphicSystemMarker As Long, ByVal OtherGraphicSystemMarker As Long)
            IntersectCurves(Me, Other, Mode, Points)
        End Sub

        ''' <summary>Stand-in's own: crossings in the XY plane where both curves are at the same height.</summary>
        Friend Shared Sub IntersectCurves(ByVal A As Curve, ByVal Other As Entity, ByVal Mode As Intersect, ByVal Points As Point3dCollection)
            Dim B As Curve = TryCast(Other, Curve)
            ' This stub throws for any entity that is not a curve, while the host also intersects
            ' curves with other entities such as block references.
            If B Is Nothing Then Throw New Runtime.Exception(ErrorStatus.NotApplicable, "IntersectWith " & Other.GetType().Name)
            Dim ExA As Boolean = (Mode = Intersect.ExtendThis OrElse Mode = Intersect.ExtendBoth) AndAlso A.CanExtend()
            Dim ExB As Boolean = (Mode = Intersect.ExtendArgument OrElse Mode = Intersect.ExtendBoth) AndAlso B.CanExtend()
            Dim Sa As List(Of Seg) = A.Segs(), Sb As List(Of Seg) = B.Segs()
            Dim Tl As Double = Math.Max(A.Tol(), B.Tol())
            For I As Integer = 0 To Sa.Count - 1
                For J As Integer = 0 To Sb.Count - 1
                    Dim Ea As Boolean() = {ExA AndAlso I = 0, ExA AndAlso I = Sa.Count - 1}
                    Dim Eb As Boolean() = {ExB AndAlso J = 0, ExB AndAlso J = Sb.Count - 1}
                    For Each Tt In Sa(I).CrossXY(Sb(J), Ea, Eb)
                        Dim Pa As Point3d = Sa(I).PointAt(Tt(0)), Pb As Point3d = Sb(J).PointAt(Tt(1))
                        If Math.Abs(Pa.Z - Pb.Z) > Tl Then Continue For
                        If Not Points.Any(Function(Q) Q.DistanceTo(Pa) <= Tl) Then Points.Add(Pa)
                    Next
                Next
            Next
        End Sub

        Public Function GetSplitCurves(ByVal Points As Point3dCollection) As DBObjectCollection
            Dim Pars As New List(Of Double)
            For Each P As Point3d In Points
                Pars.Add(GetParameterAtPoint(GetClosestPointTo(P, False)))
            Next
            Return SplitAt(Pars)
        End Function

        Public Function GetSplitCurves(ByVal Params As IEnumerable(Of Double)) As DBObjectCollection
            Return SplitAt(Params.ToList())
        End Function

        Private Function SplitAt(ByVal Pars As List(Of Double)) As DBObjectCollection
            Dim Eps As Double = 0.000000001 * Math.Max(1, Math.Abs(EndParam))
            Dim Cuts As New List(Of Double)
            For Each P As Double In Pars.OrderBy(Function(X) X)
                If P < StartParam - Eps OrElse P > EndParam + Eps Then Continue For
                If Cuts.Count = 0 OrElse P - Cuts(Cuts.Count - 1) > Eps Then Cuts.Add(Math.Max(StartParam, Math.Min(EndParam, P)))
            Next
            Dim Res As New DBObjectCollection()
            If Closed Then
                If Cuts.Count > 1 AndAlso Cuts(Cuts.Count - 1) >= EndParam - Eps AndAlso Cuts(0) <= StartParam + Eps Then Cuts.RemoveAt(Cuts.Count - 1)
                If Cuts.Count = 0 Then Return Res
                For K As Integer = 0 To Cuts.Count - 2
                    Res.Add(Finish(SubCurve(Cuts(K), Cuts(K + 1))))
                Next
                Res.Add(Finish(SubCurve(Cuts(Cuts.Count - 1), Cuts(0))))
            Else
                Cuts.RemoveAll(Function(C) C <= StartParam + Eps OrElse C >= EndParam - Eps)
                Dim Ends As New List(Of Double) From {StartParam}
                Ends.AddRange(Cuts) : Ends.Add(EndParam)
                For K As Integer = 0 To Ends.Count - 2
                    Res.Add(Finish(SubCurve(Ends(K), Ends(K + 1))))
                Next
            End If
            Return Res
        End Function

        Private Function Finish(ByVal C As Curve) As Curve
            C.SetPropertiesFrom(Me)
            Return C
        End Function

        Public Overridable Function GetOffsetCurves(ByVal OffsetDist As Double) As DBObjectCollection
            ' Curve types without their own override throw here, while the host also offsets curve
            ' types such as ellipses and splines.
            Throw New Runtime.Exception(ErrorStatus.NotApplicable, "GetOffsetCurves of " & Me.GetType().Name)
        End Function

        Public Sub ReverseCurve()
            Reverse()
        End Sub
        Friend Overridable Sub Reverse()
            ' Curve types without their own override throw here, while the host also reverses
            ' curve types such as ellipses and splines.
            Throw New Runtime.Exception(ErrorStatus.NotApplicable, "ReverseCurve of " & Me.GetType().Name)
        End Sub

        ''' <summary>Stand-in's own: the plain length of all pieces.</summary>
        Friend Function SegLength() As Double
            Return Segs().Sum(Function(S) S.Length)
        End Function
    End Class

    Public Class Line
        Inherits Curve
        Public Shadows Property StartPoint As Point3d
        Public Shadows Property EndPoint As Point3d
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property Thickness As Double
        Public Sub New()
        End Sub
        Public Sub New(ByVal StartPoint As Point3d, ByVal EndPoint As Point3d)
            Me.StartPoint = StartPoint : Me.EndPoint = EndPoint
        End Sub
        Friend Overrides Function Segs() As List(Of Seg)
            Return New List(Of Seg) From {Seg.Line(StartPoint, EndPoint)}
        End Function
        Friend Overrides Function ParamOf(ByVal I As Integer, ByVal T As Double) As Double
            Return T * Length
        End Function
        Friend Overrides Sub PieceOf(ByVal Param As Double, ByRef I As Integer, ByRef T As Double)
            I = 0 : T = If(Length = 0, 0, Param / Length)
        End Sub
        Friend Overrides Function ParamRate(ByVal I As Integer) As Double
            Return If(Length = 0, 1, Length)
        End Function
        Friend Overrides Function SubCurve(ByVal P0 As Double, ByVal P1 As Double) As Curve
            Return New Line(GetPointAtParameter(P0), GetPointAtParameter(P1))
        End Function
        Public ReadOnly Property Length As Double
            Get
                Return StartPoint.DistanceTo(EndPoint)
            End Get
        End Property
        Public ReadOnly Property Delta As Vector3d
            Get
                Return StartPoint.GetVectorTo(EndPoint)
            End Get
        End Property
        Public ReadOnly Property Angle As Double
            Get
                Return Ocs.AngleOf(Delta, Normal)
            End Get
        End Property
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            ' Only the two points are moved here; Normal keeps its old value, while the host
            ' transforms a line's normal with it.
            StartPoint = StartPoint.TransformBy(Transform) : EndPoint = EndPoint.TransformBy(Transform)
        End Sub
        Friend Overrides Sub Reverse()
            Dim P As Point3d = StartPoint : StartPoint = EndPoint : EndPoint = P
        End Sub
        Public Overrides Function GetOffsetCurves(ByVal OffsetDist As Double) As DBObjectCollection
            ' A positive distance goes to the right of the direction (seen from the normal).
            Dim Rgt As Vector3d = Delta.CrossProduct(Normal).GetNormal() * OffsetDist
            Dim L As New Line(StartPoint + Rgt, EndPoint + Rgt)
            L.SetPropertiesFrom(Me)
            Return New DBObjectCollection() From {L}
        End Function
    End Class

    ''' <summary>An arc around Center in the plane of Normal, counter-clockwise from StartAngle to EndAngle (angles in that plane's own axes).</summary>
    Public Class Arc
        Inherits Curve
        Public Property Center As Point3d
        Public Property Radius As Double
        Public Property StartAngle As Double
        Public Property EndAngle As Double
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property Thickness As Double
        Public Sub New()
        End Sub
        Public Sub New(ByVal Center As Point3d, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double)
            Me.Center = Center : Me.Radius = Radius : Me.StartAngle = StartAngle : Me.EndAngle = EndAngle
        End Sub
        Public Sub New(ByVal Center As Point3d, ByVal Normal As Vector3d, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double)
            Me.New(Center, Radius, StartAngle, EndAngle)
            Me.Normal = Normal
        End Sub
        Public ReadOnly Property TotalAngle As Double
            Get
                Dim S As Double = EndAngle - StartAngle
                While S <= 0 : S += 2 * Math.PI : End While
                While S > 2 * Math.PI : S -= 2 * Math.PI : End While
                Return S
            End Get
        End Property
        Friend Overrides Function Segs() As List(Of Seg)
            Dim U As Vector3d = Ocs.Direction(StartAngle, Normal)
            Return New List(Of Seg) From {Seg.Arc(Center, Radius, U, Normal.GetNormal().CrossProduct(U), TotalAngle)}
        End Function
        Friend Overrides Function ParamOf(ByVal I As Integer, ByVal T As Double) As Double
            Return StartAngle + T * TotalAngle
        End Function
        Friend Overrides Sub PieceOf(ByVal Param As Double, ByRef I As Integer, ByRef T As Double)
            I = 0 : T = (Param - StartAngle) / TotalAngle
        End Sub
        Friend Overrides Function ParamRate(ByVal I As Integer) As Double
            Return TotalAngle
        End Function
        Friend Overrides Function SubCurve(ByVal P0 As Double, ByVal P1 As Double) As Curve
            Return New Arc(Center, Normal, Radius, P0, P1)
        End Function
        Public ReadOnly Property Length As Double
            Get
                Return Radius * TotalAngle
            End Get
        End Property
        ''' <summary>
        ''' A non-uniform scale still gives an arc here, with the radius scaled by the length of the
        ''' transformed start direction, while the host throws for an arc scaled non-uniformly.
        ''' </summary>
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            Dim S As Seg = Segs()(0).Transformed(Transform)
            SetFromSeg(S, Normal.TransformBy(Transform))
        End Sub
        Friend Sub SetFromSeg(ByVal S As Seg, ByVal WantNormal As Vector3d)
            Dim N As Vector3d = S.Normal.GetNormal()
            Dim P0 As Point3d = S.P0, P1 As Point3d = S.P1
            If N.DotProduct(WantNormal) < 0 Then
                ' Mirrored: keep the normal's side and run the other way round.
                N = N.Negate() : Dim Q As Point3d = P0 : P0 = P1 : P1 = Q
            End If
            Center = S.C : Radius = S.R : Normal = N
            StartAngle = Ocs.AngleOf(S.C.GetVectorTo(P0), N)
            EndAngle = Ocs.AngleOf(S.C.GetVectorTo(P1), N)
        End Sub
        Friend Overrides Sub Reverse()
            Normal = Normal.Negate()
            Dim Sa As Double = Ocs.AngleOf(Center.GetVectorTo(EndPoint), Normal), Ea As Double = Ocs.AngleOf(Center.GetVectorTo(StartPoint), Normal)
            StartAngle = Sa : EndAngle = Ea
        End Sub
        Public Overrides Function GetOffsetCurves(ByVal OffsetDist As Double) As DBObjectCollection
            Dim Res As New DBObjectCollection()
            If Radius + OffsetDist > 0 Then
                Dim A As New Arc(Center, Normal, Radius + OffsetDist, StartAngle, EndAngle)
                A.SetPropertiesFrom(Me)
                Res.Add(A)
            End If
            Return Res
        End Function
    End Class

    Public Class Circle
        Inherits Curve
        Public Property Center As Point3d
        Public Property Radius As Double
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property Thickness As Double
        Public Sub New()
        End Sub
        Public Sub New(ByVal Center As Point3d, ByVal Normal As Vector3d, ByVal Radius As Double)
            Me.Center = Center : Me.Normal = Normal : Me.Radius = Radius
        End Sub
        <NoFile>
        Public Property Diameter As Double
            Get
                Return 2 * Radius
            End Get
            Set(ByVal Value As Double)
                Radius = Value / 2
            End Set
        End Property
        <NoFile>
        Public Property Circumference As Double
            Get
                Return 2 * Math.PI * Radius
            End Get
            Set(ByVal Value As Double)
                Radius = Value / (2 * Math.PI)
            End Set
        End Property
        Friend Overrides Function ClosedCurve() As Boolean
            Return True
        End Function
        Friend Overrides Function Segs() As List(Of Seg)
            Dim U As Vector3d = Ocs.Direction(0, Normal)
            Return New List(Of Seg) From {Seg.Arc(Center, Radius, U, Normal.GetNormal().CrossProduct(U), 2 * Math.PI)}
        End Function
        Friend Overrides Function ParamOf(ByVal I As Integer, ByVal T As Double) As Double
            Return T * 2 * Math.PI
        End Function
        Friend Overrides Sub PieceOf(ByVal Param As Double, ByRef I As Integer, ByRef T As Double)
            I = 0 : T = Param / (2 * Math.PI)
        End Sub
        Friend Overrides Function ParamRate(ByVal I As Integer) As Double
            Return 2 * Math.PI
        End Function
        Friend Overrides Function SubCurve(ByVal P0 As Double, ByVal P1 As Double) As Curve
            Return New Arc(Center, Normal, Radius, P0, P1)
        End Function
        Public Overrides ReadOnly Property Area As Double
            Get
                Return Math.PI * Radius * Radius
            End Get
        End Property
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            Dim U As Vector3d = Ocs.Direction(0, Normal).TransformBy(Transform)
            Dim N As Vector3d = Normal.TransformBy(Transform)
            ' A non-uniform scale still gives a circle here, with the radius scaled by the length
            ' of the transformed OCS X axis, while the host throws for a circle scaled
            ' non-uniformly.
            Center = Center.TransformBy(Transform) : Radius *= U.Length : Normal = N.GetNormal()
        End Sub
        Public Overrides Function GetOffsetCurves(ByVal OffsetDist As Double) As DBObjectCollection
            Dim Res As New DBObjectCollection()
            If Radius + OffsetDist > 0 Then
                Dim C As New Circle(Center, Normal, Radius + OffsetDist)
                C.SetPropertiesFrom(Me)
                Res.Add(C)
            End If
            Return Res
        End Function
    End Class

    ''' <summary>Stand-in's own: offsets a chain of pieces sideways (positive to the right) in the XY plane and joins the neighbours.</summary>
    Friend NotInheritable Class OffsetChain
        ''' <summary>Returns each offset piece's start and end points and, for arcs, its bulge.</summary>
        Friend Shared Function Offset(ByVal Pieces As List(Of Seg), ByVal Dist As Double, ByVal Closed As Boolean) As List(Of Seg)
            Dim Off As New List(Of Seg)
            For Each S As Seg In Pieces
                If Not S.IsArc Then
                    Dim D As Vector3d = S.P0.GetVectorTo(S.P1)
                    Dim Rg As Vector3d = New Vector3d(D.Y, -D.X, 0).GetNormal() * Dist
                    Off.Add(Seg.Line(S.P0 + Rg, S.P1 + Rg))
                Else
                    ' Right of a counter-clockwise arc is outwards.
                    Dim Ccw As Boolean = S.Normal.Z > 0
                    Dim NewR As Double = S.R + If(Ccw, Dist, -Dist)
                    If NewR <= 0 Then Continue For
                    Off.Add(Seg.Arc(S.C, NewR, S.U, S.V, S.Sweep))
                End If
            Next
            ' Join each piece to the next at their crossing nearest to the shared corner.
            Dim N As Integer = Off.Count
            For K As Integer = 0 To If(Closed, N - 1, N - 2)
                Dim A As Seg = Off(K), B As Seg = Off((K + 1) Mod N)
                If A.P1.DistanceTo(B.P0) < 0.00000001 Then Continue For ' pieces that already meet (a tangent join) keep their ends
                Dim Corner As Point3d = A.P1
                Dim Best As Point3d = Corner, BestD As Double = Double.MaxValue, Found As Boolean
                For Each Tt In A.CrossXY(B, {True, True}, {True, True})
                    Dim P As Point3d = A.PointAt(Tt(0))
                    Dim Dd As Double = P.DistanceTo(Corner) + P.DistanceTo(B.P0)
                    If Dd < BestD Then BestD = Dd : Best = P : Found = True
                Next
                If Found Then
                    Off(K) = Trim(A, A.P0, New Point3d(Best.X, Best.Y, A.P1.Z))
                    Off((K + 1) Mod N) = Trim(B, New Point3d(Best.X, Best.Y, B.P0.Z), B.P1)
                End If
            Next
            Return Off
        End Function
        Private Shared Function Trim(ByVal S As Seg, ByVal P0 As Point3d, ByVal P1 As Point3d) As Seg
            If Not S.IsArc Then Return Seg.Line(P0, P1)
            Dim U As Vector3d = S.C.GetVectorTo(P0).GetNormal()
            Dim V As Vector3d = S.Normal.GetNormal().CrossProduct(U)
            Dim W As Vector3d = S.C.GetVectorTo(P1)
            Dim Ang As Double = Math.Atan2(W.DotProduct(V), W.DotProduct(U))
            If Ang <= 0 Then Ang += 2 * Math.PI
            Dim R As Seg = Seg.Arc(S.C, S.R, U, V, Ang)
            R.P0 = P0 : R.P1 = P1
            Return R
        End Function
        ''' <summary>The bulge of a piece (0 for a line), signed by its turn about +Z.</summary>
        Friend Shared Function BulgeOf(ByVal S As Seg) As Double
            If Not S.IsArc Then Return 0
            Dim B As Double = Math.Tan(S.Sweep / 4)
            Return If(S.Normal.Z >= 0, B, -B)
        End Function
    End Class

End Namespace
