' Stand-in for the host's .NET API (Autodesk.AutoCAD.DatabaseServices): hatches, splines, ellipses, construction lines, leaders, multilines, dimensions, images.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    ' ---------------------------------------------------------------- hatch

    <Flags>
    Public Enum HatchLoopTypes
        [Default] = 0
        External = 1
        Polyline = 2
        Derived = 4
        Textbox = 8
        Outermost = 16
        NotClosed = 32
        SelfIntersecting = 64
        TextIsland = 128
        Duplicate = 256
    End Enum

    Public Enum HatchPatternType
        UserDefined = 0
        PreDefined = 1
        CustomDefined = 2
    End Enum

    Public Class BulgeVertex
        Public Property Vertex As Point2d
        Public Property Bulge As Double
        Public Sub New(ByVal Vertex As Point2d, ByVal Bulge As Double)
            Me.Vertex = Vertex : Me.Bulge = Bulge
        End Sub
    End Class

    Public Class BulgeVertexCollection
        Inherits List(Of BulgeVertex)
        Implements IDisposable
        Public Sub New()
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>One boundary loop of a hatch: as a bulge polyline, or as 2D curves (lines and arcs).</summary>
    Public Class HatchLoop
        Implements IDisposable
        Public Property LoopType As HatchLoopTypes
        Public ReadOnly Property Polyline As New BulgeVertexCollection()
        Public ReadOnly Property Curves As New Curve2dCollection()
        Public Sub New(ByVal LoopType As HatchLoopTypes)
            Me.LoopType = LoopType
        End Sub
        Public ReadOnly Property IsPolyline As Boolean
            Get
                Return (LoopType And HatchLoopTypes.Polyline) <> 0
            End Get
        End Property
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>A hatch: its pattern and its boundary loops (kept as bulge polylines in the hatch's plane).</summary>
    Public Class Hatch
        Inherits Entity
        Public Property PatternName As String = "SOLID"
        Public Property PatternType As HatchPatternType = HatchPatternType.PreDefined
        Public Property PatternScale As Double = 1
        Public Property PatternAngle As Double
        Public Property PatternSpace As Double = 1
        Public Property PatternDouble As Boolean
        Public Property Elevation As Double
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property Origin As Point2d
        Public Property Associative As Boolean
        Public Property Annotative As AnnotativeStates = AnnotativeStates.NotApplicable
        Public Property HatchStyle As Integer
        Friend LoopTypes As New StateList(Of HatchLoopTypes)
        Friend LoopCurved As New StateList(Of Boolean)
        Friend LoopStart As New StateList(Of Integer)
        Friend Verts As New StateList(Of Point2d)
        Friend Bulges As New StateList(Of Double)

        Public Sub New()
        End Sub
        Public Sub SetHatchPattern(ByVal PatType As HatchPatternType, ByVal Name As String)
            PatternType = PatType : PatternName = Name
        End Sub
        Public ReadOnly Property IsSolidFill As Boolean
            Get
                Return String.Equals(PatternName, "SOLID", StringComparison.OrdinalIgnoreCase)
            End Get
        End Property
        Public ReadOnly Property NumberOfLoops As Integer
            Get
                Return LoopTypes.Count
            End Get
        End Property
        Public Function LoopTypeAt(ByVal Index As Integer) As HatchLoopTypes
            Return LoopTypes(Index)
        End Function

        Private Sub AddLoop(ByVal Type As HatchLoopTypes, ByVal Pts As List(Of Point2d), ByVal Bs As List(Of Double), ByVal Curved As Boolean)
            LoopTypes.Add(Type) : LoopCurved.Add(Curved) : LoopStart.Add(Verts.Count)
            Verts.AddRange(Pts) : Bulges.AddRange(Bs)
        End Sub

        ''' <summary>A loop from closed curves (a polyline, a circle, or lines and arcs end to end), given by their ids.</summary>
        Public Sub AppendLoop(ByVal LoopType As HatchLoopTypes, ByVal DbObjIds As ObjectIdCollection)
            Dim Pts As New List(Of Point2d), Bs As New List(Of Double)
            Dim IsPoly As Boolean = False
            For Each Id As ObjectId In DbObjIds
                Dim C As Curve = TryCast(Id.Target, Curve)
                If C Is Nothing Then Throw New Runtime.Exception(ErrorStatus.InvalidInput, "hatch boundary is not a curve")
                If TypeOf C Is Polyline Then IsPoly = DbObjIds.Count = 1
                For Each S As Seg In C.Segs()
                    If S.P0.IsEqualTo(S.P1) AndAlso Not S.IsArc Then Continue For
                    If S.IsArc AndAlso Math.Abs(Math.Abs(S.Sweep) - 2 * Math.PI) < 0.000000001 Then
                        ' A full circle: two half arcs.
                        Dim Far As Point3d = S.PointAt(0.5)
                        Dim Sg As Double = Math.Sign(S.Sweep) * Math.Sign(If(S.Normal.Z = 0, 1, S.Normal.Z))
                        Pts.Add(New Point2d(S.P0.X, S.P0.Y)) : Bs.Add(Sg)
                        Pts.Add(New Point2d(Far.X, Far.Y)) : Bs.Add(Sg)
                        Continue For
                    End If
                    Pts.Add(New Point2d(S.P0.X, S.P0.Y))
                    Bs.Add(If(S.IsArc, Math.Tan(S.Sweep / 4) * Math.Sign(If(S.Normal.Z = 0, 1, S.Normal.Z)), 0))
                Next
                If Pts.Count > 0 AndAlso Elevation = 0 Then Elevation = C.StartPoint.Z
            Next
            AddLoop(LoopType Or If(IsPoly, HatchLoopTypes.Polyline, HatchLoopTypes.Default), Pts, Bs, Not IsPoly)
        End Sub
        Public Sub AppendLoop(ByVal LoopType As HatchLoopTypes, ByVal Vertices As Point2dCollection, ByVal BulgeValues As DoubleCollection)
            AddLoop(LoopType Or HatchLoopTypes.Polyline, Vertices.Cast(Of Point2d).ToList(), Enumerable.Range(0, Vertices.Count).Select(Function(I) If(BulgeValues Is Nothing OrElse I >= BulgeValues.Count, 0.0, BulgeValues(I))).ToList(), False)
        End Sub
        Public Sub AppendLoop(ByVal HLoop As HatchLoop)
            If HLoop.IsPolyline Then
                AddLoop(HLoop.LoopType, HLoop.Polyline.Select(Function(B) B.Vertex).ToList(), HLoop.Polyline.Select(Function(B) B.Bulge).ToList(), False)
            Else
                Dim Pts As New List(Of Point2d), Bs As New List(Of Double)
                For Each C As Curve2d In HLoop.Curves
                    Dim A As CircularArc2d = TryCast(C, CircularArc2d)
                    Pts.Add(C.StartPoint)
                    If A Is Nothing Then
                        Bs.Add(0)
                    Else
                        Dim Sw As Double = A.EndAngle - A.StartAngle
                        Bs.Add(Math.Tan(Sw / 4) * If(A.IsClockWise, -1, 1))
                    End If
                Next
                AddLoop(HLoop.LoopType, Pts, Bs, True)
            End If
        End Sub
        Public Sub RemoveLoopAt(ByVal Index As Integer)
            Dim S As Integer = LoopStart(Index), E As Integer = If(Index + 1 < LoopStart.Count, LoopStart(Index + 1), Verts.Count)
            Verts.RemoveRange(S, E - S) : Bulges.RemoveRange(S, E - S)
            LoopTypes.RemoveAt(Index) : LoopCurved.RemoveAt(Index) : LoopStart.RemoveAt(Index)
            For K As Integer = Index To LoopStart.Count - 1
                LoopStart(K) -= E - S
            Next
        End Sub

        ''' <summary>The loop at Index is replaced by the given loop.</summary>
        Public Sub SetLoopAt(ByVal Index As Integer, ByVal HLoop As HatchLoop)
            Dim S As Integer, E As Integer
            LoopRange(Index, S, E)
            AppendLoop(HLoop)
            Dim Last As Integer = LoopTypes.Count - 1, Ns As Integer = LoopStart(Last), Cnt As Integer = Verts.Count - Ns
            Dim Pts As List(Of Point2d) = Verts.GetRange(Ns, Cnt), Bs As List(Of Double) = Bulges.GetRange(Ns, Cnt)
            Verts.RemoveRange(Ns, Cnt) : Bulges.RemoveRange(Ns, Cnt)
            Verts.RemoveRange(S, E - S) : Bulges.RemoveRange(S, E - S)
            Verts.InsertRange(S, Pts) : Bulges.InsertRange(S, Bs)
            LoopTypes(Index) = LoopTypes(Last) : LoopCurved(Index) = LoopCurved(Last)
            LoopTypes.RemoveAt(Last) : LoopCurved.RemoveAt(Last) : LoopStart.RemoveAt(Last)
            For K As Integer = Index + 1 To LoopStart.Count - 1
                LoopStart(K) += Cnt - (E - S)
            Next
        End Sub

        Private Sub LoopRange(ByVal Index As Integer, ByRef S As Integer, ByRef E As Integer)
            If Index < 0 OrElse Index >= LoopTypes.Count Then Throw New Runtime.Exception(ErrorStatus.InvalidIndex)
            S = LoopStart(Index) : E = If(Index + 1 < LoopStart.Count, LoopStart(Index + 1), Verts.Count)
        End Sub

        Public Function GetLoopAt(ByVal Index As Integer) As HatchLoop
            Dim S As Integer, E As Integer
            LoopRange(Index, S, E)
            Dim L As New HatchLoop(LoopTypes(Index))
            If Not LoopCurved(Index) Then
                For K As Integer = S To E - 1
                    L.Polyline.Add(New BulgeVertex(Verts(K), Bulges(K)))
                Next
            Else
                For K As Integer = S To E - 1
                    Dim A As Point2d = Verts(K), B As Point2d = Verts(If(K + 1 < E, K + 1, S))
                    If Bulges(K) = 0 Then
                        L.Curves.Add(New LineSegment2d(A, B))
                    Else
                        Dim Sg As Seg = Seg.FromBulge(New Point3d(A.X, A.Y, 0), New Point3d(B.X, B.Y, 0), Bulges(K))
                        Dim Sa As Double = Math.Atan2(A.Y - Sg.C.Y, A.X - Sg.C.X)
                        Dim Sw As Double = 4 * Math.Atan(Math.Abs(Bulges(K)))
                        L.Curves.Add(New CircularArc2d(New Point2d(Sg.C.X, Sg.C.Y), Sg.R, 0, Sw, New Vector2d(Math.Cos(Sa), Math.Sin(Sa)), Bulges(K) < 0))
                    End If
                Next
            End If
            Return L
        End Function

        ''' <summary>Stand-in's own: the loop's pieces in world coordinates.</summary>
        Friend Function LoopSegs(ByVal Index As Integer) As List(Of Seg)
            Dim S As Integer, E As Integer
            LoopRange(Index, S, E)
            Dim M As Matrix3d = Matrix3d.PlaneToWorld(Normal)
            Dim Lst As New List(Of Seg)
            For K As Integer = S To E - 1
                Dim A As Point2d = Verts(K), B As Point2d = Verts(If(K + 1 < E, K + 1, S))
                Lst.Add(Seg.FromBulge(New Point3d(A.X, A.Y, Elevation), New Point3d(B.X, B.Y, Elevation), Bulges(K)).Transformed(M))
            Next
            Return Lst
        End Function

        ''' <summary>Even-odd: a loop inside an odd number of other loops is a hole.</summary>
        Public ReadOnly Property Area As Double
            Get
                Dim Total As Double = 0
                For I As Integer = 0 To NumberOfLoops - 1
                    Dim Segs As List(Of Seg) = LoopSegs(I)
                    If Segs.Count = 0 Then Continue For
                    Dim A As Double = Math.Abs(Segs.Sum(Function(S) S.TwiceArea())) / 2
                    Dim Depth As Integer = 0
                    For J As Integer = 0 To NumberOfLoops - 1
                        If J <> I AndAlso Inside(Segs(0).P0, LoopSegs(J)) Then Depth += 1
                    Next
                    Total += If(Depth Mod 2 = 0, A, -A)
                Next
                Return Total
            End Get
        End Property
        Private Shared Function Inside(ByVal P As Point3d, ByVal Segs As List(Of Seg)) As Boolean
            ' Crossings of a ray to +X with the loop's pieces (arcs sampled finely).
            Dim Pts As New List(Of Point3d)
            For Each S As Seg In Segs
                Dim N As Integer = If(S.IsArc, 64, 1)
                For K As Integer = 0 To N - 1
                    Pts.Add(S.PointAt(K / N))
                Next
            Next
            Dim C As Boolean = False
            For K As Integer = 0 To Pts.Count - 1
                Dim A As Point3d = Pts(K), B As Point3d = Pts((K + 1) Mod Pts.Count)
                If (A.Y > P.Y) <> (B.Y > P.Y) AndAlso P.X < A.X + (P.Y - A.Y) * (B.X - A.X) / (B.Y - A.Y) Then C = Not C
            Next
            Return C
        End Function

        ''' <summary>The stand-in draws no pattern lines: nothing to evaluate.</summary>
        Public Sub EvaluateHatch(ByVal UnderEstimateNumLines As Boolean)
        End Sub
        Public Function GetPlane() As Plane
            Return New Plane(Point3d.Origin + Normal.GetNormal() * Elevation, Normal)
        End Function
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Dim Lst As New List(Of Point3d)
            For I As Integer = 0 To NumberOfLoops - 1
                For Each S As Seg In LoopSegs(I)
                    Lst.AddRange(S.ExtremePoints())
                Next
            Next
            Return Lst
        End Function
        Public ReadOnly Property IsPlanar As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            ' The loops' points go to world, through the transform, and back to the new plane.
            Dim ToW As Matrix3d = Matrix3d.PlaneToWorld(Normal)
            Dim NewN As Vector3d = Normal.TransformBy(Transform).GetNormal()
            Dim ToP As Matrix3d = Matrix3d.WorldToPlane(NewN)
            Dim Sc As Double = Vector3d.XAxis.TransformBy(ToW).TransformBy(Transform).Length
            Dim Mirror As Boolean = Vector3d.XAxis.TransformBy(ToW).TransformBy(Transform).CrossProduct(Vector3d.YAxis.TransformBy(ToW).TransformBy(Transform)).DotProduct(NewN) < 0
            Dim NewElev As Double = 0
            For K As Integer = 0 To Verts.Count - 1
                Dim P As Point3d = New Point3d(Verts(K).X, Verts(K).Y, Elevation).TransformBy(ToW).TransformBy(Transform).TransformBy(ToP)
                Verts(K) = New Point2d(P.X, P.Y) : NewElev = P.Z
                If Mirror Then Bulges(K) = -Bulges(K)
            Next
            Dim O As Point3d = New Point3d(Origin.X, Origin.Y, Elevation).TransformBy(ToW).TransformBy(Transform).TransformBy(ToP)
            Origin = New Point2d(O.X, O.Y)
            If Verts.Count > 0 Then Elevation = NewElev Else Elevation = O.Z
            Normal = NewN
            PatternScale *= Sc
        End Sub
    End Class

    Public Class DoubleCollection
        Inherits List(Of Double)
        Public Sub New()
        End Sub
        Public Sub New(ByVal Values As Double())
            MyBase.New(Values)
        End Sub
    End Class

    ' ---------------------------------------------------------------- spline, ellipse, xline, ray

    Public Class NurbsData
        Public Property Degree As Integer
        Public Property Rational As Boolean
        Public Property Closed As Boolean
        Public Property Periodic As Boolean
        Public Property ControlPoints As Point3dCollection
        Public Property Knots As KnotCollection
        Public Property Weights As DoubleCollection
    End Class

    ''' <summary>
    ''' A spline kept by its fit points (or control points); the stand-in evaluates it as the polyline through
    ''' those points, and its control points are its fit points where it was made from fit points.
    ''' </summary>
    Public Class Spline
        Inherits Curve
        Friend FitPts As New StateList(Of Point3d)
        Friend CtrlPts As New StateList(Of Point3d)
        Friend ClosedFlag As Boolean
        Public Property Degree As Integer = 3
        Public Property IsRational As Boolean
        Public Property StartFitTangent As Vector3d
        Public Property EndFitTangent As Vector3d
        Public Property FitTolerance As Double
        Public Sub New()
        End Sub
        Public Sub New(ByVal FitPoints As Point3dCollection, ByVal Order As Integer, ByVal FitTolerance As Double)
            FitPts.AddRange(FitPoints.Cast(Of Point3d)()) : Degree = Math.Max(1, Order - 1) : Me.FitTolerance = FitTolerance
            ClosedFlag = FitPts.Count > 2 AndAlso FitPts(0).IsEqualTo(FitPts(FitPts.Count - 1))
        End Sub
        ''' <summary>Fit points, closed (periodic) or not; the stand-in keeps no knot parameterization.</summary>
        Public Sub New(ByVal FitPoints As Point3dCollection, ByVal IsPeriodic As Boolean, ByVal KnotParam As KnotParameterizationEnum, ByVal Degree As Integer, ByVal FitTolerance As Double)
            Me.New(FitPoints, Degree + 1, FitTolerance)
            ClosedFlag = ClosedFlag OrElse IsPeriodic
        End Sub
        Public Sub New(ByVal FitPoints As Point3dCollection, ByVal StartTangent As Vector3d, ByVal EndTangent As Vector3d, ByVal Order As Integer, ByVal FitTolerance As Double)
            Me.New(FitPoints, Order, FitTolerance)
            StartFitTangent = StartTangent : EndFitTangent = EndTangent
        End Sub
        ''' <summary>
        ''' The knot vector, the weights, the periodic flag and both tolerances are ignored here,
        ''' and only the control points are kept, so the spline is drawn through them as a polyline;
        ''' the host builds a NURBS curve from all of these arguments.
        ''' </summary>
        Public Sub New(ByVal Degree As Integer, ByVal Rational As Boolean, ByVal Closed As Boolean, ByVal Periodic As Boolean, ByVal ControlPoints As Point3dCollection, ByVal Knots As DoubleCollection, ByVal Weights As DoubleCollection, ByVal ControlPointTolerance As Double, ByVal KnotTolerance As Double)
            Me.Degree = Degree : IsRational = Rational : ClosedFlag = Closed
            CtrlPts.AddRange(ControlPoints.Cast(Of Point3d)())
        End Sub
        Public ReadOnly Property HasFitData As Boolean
            Get
                Return FitPts.Count > 0
            End Get
        End Property
        Public ReadOnly Property NumFitPoints As Integer
            Get
                Return FitPts.Count
            End Get
        End Property
        Public Function GetFitPointAt(ByVal Index As Integer) As Point3d
            Return FitPts(Index)
        End Function
        Public Sub SetFitPointAt(ByVal Index As Integer, ByVal Pt As Point3d)
            FitPts(Index) = Pt
        End Sub
        Private Function Pts() As List(Of Point3d)
            Return If(FitPts.Count > 0, FitPts.ToList(), CtrlPts.ToList())
        End Function
        Public ReadOnly Property NumControlPoints As Integer
            Get
                Return Pts().Count
            End Get
        End Property
        Public Function GetControlPointAt(ByVal Index As Integer) As Point3d
            Return Pts()(Index)
        End Function
        Public Sub SetControlPointAt(ByVal Index As Integer, ByVal Pt As Point3d)
            If FitPts.Count > 0 Then FitPts(Index) = Pt Else CtrlPts(Index) = Pt
        End Sub
        Public ReadOnly Property NurbsData As NurbsData
            Get
                ' Here Knots and Weights always come back empty and Periodic only copies the
                ' closed flag, unlike the host, whose NURBS data carries the spline's own knot
                ' vector and, for a rational spline, its weights.
                Return New NurbsData With {.Degree = Degree, .Rational = IsRational, .Closed = Closed, .Periodic = Closed, .ControlPoints = New Point3dCollection(Pts().ToArray()), .Knots = New KnotCollection(), .Weights = New DoubleCollection()}
            End Get
        End Property
        Friend Overrides Function ClosedCurve() As Boolean
            Return ClosedFlag
        End Function
        Friend Overrides Function Segs() As List(Of Seg)
            Dim P As List(Of Point3d) = Pts()
            If P.Count = 0 Then Throw New Runtime.Exception(ErrorStatus.InvalidInput, "spline without points")
            Dim Lst As New List(Of Seg)
            If P.Count = 1 Then Lst.Add(Seg.Line(P(0), P(0))) : Return Lst
            For I As Integer = 0 To P.Count - 2
                Lst.Add(Seg.Line(P(I), P(I + 1)))
            Next
            If ClosedFlag AndAlso Not P(0).IsEqualTo(P(P.Count - 1)) Then Lst.Add(Seg.Line(P(P.Count - 1), P(0)))
            Return Lst
        End Function
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            For I As Integer = 0 To FitPts.Count - 1
                FitPts(I) = FitPts(I).TransformBy(Transform)
            Next
            For I As Integer = 0 To CtrlPts.Count - 1
                CtrlPts(I) = CtrlPts(I).TransformBy(Transform)
            Next
        End Sub
        Public Function ToPolyline() As Curve
            Return New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection(Pts().ToArray()), ClosedFlag)
        End Function
        Public Overrides Sub Explode(ByVal EntitySet As DBObjectCollection)
            For Each S As Seg In Segs()
                EntitySet.Add(New Line(S.P0, S.P1))
            Next
        End Sub
    End Class

    ''' <summary>An ellipse (or elliptical arc); parameters are the ellipse's angles; lengths and points by a fine polygon (720 pieces a turn).</summary>
    Public Class Ellipse
        Inherits Curve
        Public Property Center As Point3d
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property MajorAxis As Vector3d = Vector3d.XAxis
        Public Property RadiusRatio As Double = 1
        Public Property StartAngle As Double
        Public Property EndAngle As Double = 2 * Math.PI
        Public Sub New()
        End Sub
        Public Sub New(ByVal Center As Point3d, ByVal UnitNormal As Vector3d, ByVal MajorAxis As Vector3d, ByVal RadiusRatio As Double, ByVal StartAngle As Double, ByVal EndAngle As Double)
            Me.Center = Center : Normal = UnitNormal : Me.MajorAxis = MajorAxis : Me.RadiusRatio = RadiusRatio : Me.StartAngle = StartAngle : Me.EndAngle = EndAngle
        End Sub
        Public ReadOnly Property MinorAxis As Vector3d
            Get
                Return Normal.GetNormal().CrossProduct(MajorAxis) * RadiusRatio
            End Get
        End Property
        Private ReadOnly Property Sweep As Double
            Get
                Dim S As Double = EndAngle - StartAngle
                While S <= 0
                    S += 2 * Math.PI
                End While
                Return S
            End Get
        End Property
        Private ReadOnly Property Pieces As Integer
            Get
                Return Math.Max(8, CInt(Math.Ceiling(720 * Sweep / (2 * Math.PI))))
            End Get
        End Property
        Friend Function PointAtAngle(ByVal A As Double) As Point3d
            Return Center + MajorAxis * Math.Cos(A) + MinorAxis * Math.Sin(A)
        End Function
        Friend Overrides Function ClosedCurve() As Boolean
            Return Math.Abs(Sweep - 2 * Math.PI) < 0.000000001
        End Function
        Friend Overrides Function Segs() As List(Of Seg)
            Dim N As Integer = Pieces
            Dim Lst As New List(Of Seg)
            For I As Integer = 0 To N - 1
                Lst.Add(Seg.Line(PointAtAngle(StartAngle + Sweep * I / N), PointAtAngle(StartAngle + Sweep * (I + 1) / N)))
            Next
            Return Lst
        End Function
        Friend Overrides Function ParamOf(ByVal I As Integer, ByVal T As Double) As Double
            Return StartAngle + Sweep * (I + T) / Pieces
        End Function
        Friend Overrides Sub PieceOf(ByVal Param As Double, ByRef I As Integer, ByRef T As Double)
            Dim U As Double = (Param - StartAngle) / Sweep * Pieces
            I = CInt(Math.Floor(U))
            If I >= Pieces Then I = Pieces - 1
            If I < 0 Then I = 0
            T = U - I
        End Sub
        Friend Overrides Function ParamRate(ByVal I As Integer) As Double
            Return Pieces / Sweep
        End Function
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            Center = Center.TransformBy(Transform)
            Dim Mn As Vector3d = MinorAxis.TransformBy(Transform)
            MajorAxis = MajorAxis.TransformBy(Transform)
            Normal = Normal.TransformBy(Transform).GetNormal()
            If MajorAxis.Length > 0 Then RadiusRatio = Mn.Length / MajorAxis.Length
        End Sub
    End Class

    ''' <summary>An infinite construction line; as a curve, a piece 1E6 long each way.</summary>
    Public Class Xline
        Inherits Curve
        Public Property BasePoint As Point3d
        Public Property UnitDir As Vector3d = Vector3d.XAxis
        Public Property SecondPoint As Point3d
            Get
                Return BasePoint + UnitDir.GetNormal()
            End Get
            Set(ByVal Value As Point3d)
                UnitDir = BasePoint.GetVectorTo(Value).GetNormal()
            End Set
        End Property
        Friend Overridable Function Reach() As Double
            Return 1000000.0
        End Function
        Friend Overrides Function Segs() As List(Of Seg)
            Return New List(Of Seg) From {Seg.Line(BasePoint - UnitDir.GetNormal() * Reach(), BasePoint + UnitDir.GetNormal() * 1000000.0)}
        End Function
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            BasePoint = BasePoint.TransformBy(Transform) : UnitDir = UnitDir.TransformBy(Transform).GetNormal()
        End Sub
    End Class

    ''' <summary>A ray; as a curve, a piece 1E6 long from its base point.</summary>
    Public Class Ray
        Inherits Xline
        Friend Overrides Function Reach() As Double
            Return 0
        End Function
    End Class

    ' ---------------------------------------------------------------- leaders

    ''' <summary>A leader: its vertices and the annotation it points to.</summary>
    Public Class Leader
        Inherits Curve
        Friend Vertices As New StateList(Of Point3d)
        Public Property Annotation As ObjectId
        Public Property HasArrowHead As Boolean = True
        Public Property IsSplined As Boolean
        Public Property Dimscale As Double = 1
        Public Property Dimasz As Double = 2.5
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property DimensionStyle As ObjectId
        Public Sub New()
        End Sub
        Public Function AppendVertex(ByVal Pt As Point3d) As Boolean
            Vertices.Add(Pt)
            Return True
        End Function
        Public ReadOnly Property NumVertices As Integer
            Get
                Return Vertices.Count
            End Get
        End Property
        Public Function VertexAt(ByVal Index As Integer) As Point3d
            Return Vertices(Index)
        End Function
        Public Sub SetVertexAt(ByVal Index As Integer, ByVal Pt As Point3d)
            Vertices(Index) = Pt
        End Sub
        ''' <summary>The stand-in draws nothing: the leader's points stand as they are.</summary>
        Public Sub EvaluateLeader()
        End Sub
        Friend Overrides Function Segs() As List(Of Seg)
            If Vertices.Count = 0 Then Throw New Runtime.Exception(ErrorStatus.InvalidInput, "leader without vertices")
            Dim Lst As New List(Of Seg)
            If Vertices.Count = 1 Then Lst.Add(Seg.Line(Vertices(0), Vertices(0))) : Return Lst
            For I As Integer = 0 To Vertices.Count - 2
                Lst.Add(Seg.Line(Vertices(I), Vertices(I + 1)))
            Next
            Return Lst
        End Function
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            For I As Integer = 0 To Vertices.Count - 1
                Vertices(I) = Vertices(I).TransformBy(Transform)
            Next
            Normal = Normal.TransformBy(Transform).GetNormal()
        End Sub
        Public Overrides Sub Explode(ByVal EntitySet As DBObjectCollection)
            For Each S As Seg In Segs()
                Dim L As New Line(S.P0, S.P1)
                L.SetPropertiesFrom(Me) : EntitySet.Add(L)
            Next
        End Sub
    End Class

    Public Enum TextAttachmentType
        AttachmentTopOfTop = 0
        AttachmentMiddleOfTop = 1
        AttachmentBottomOfTop = 2
        AttachmentBottomOfTopLine = 3
        AttachmentMiddle = 4
        AttachmentMiddleOfBottom = 5
        AttachmentBottomOfBottom = 6
        AttachmentBottomLine = 7
        AttachmentAllLine = 8
    End Enum

    Public Enum LeaderDirectionType
        UnknownLeader = 0
        LeftLeader = 1
        RightLeader = 2
        TopLeader = 3
        BottomLeader = 4
    End Enum

    ''' <summary>A multileader: leaders (each with a dogleg) of leader lines (each a list of vertices), and its text or block.</summary>
    <Autodesk.AutoCAD.Runtime.DxfName("MULTILEADER")>
    Public Class MLeader
        Inherits Entity
        Friend LineLeader As New StateList(Of Integer)
        Friend VertLine As New StateList(Of Integer)
        Friend Verts As New StateList(Of Point3d)
        Friend Doglegs As New StateList(Of Vector3d)
        Friend NumLeaders As Integer
        Public Property ContentType As ContentType = ContentType.MTextContent
        Public Property TextContents As String = ""
        Public Property TextLocation As Point3d
        Public Property TextHeight As Double = 2.5
        Public Property TextStyleName As String = ""
        Public Property TextAttachment As AttachmentPoint = AttachmentPoint.MiddleLeft
        Public Property TextWidth As Double
        Public Property TextRotation As Double
        Public Property ArrowSize As Double = 2.5
        Public Property LandingGap As Double = 2
        Public Property DoglegLength As Double = 8
        Public Property EnableDogleg As Boolean = True
        Public Property BlockContentId As ObjectId
        Public Property BlockPosition As Point3d
        Public Property BlockScale As Scale3d = New Scale3d(1)
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Friend AttachLeft As TextAttachmentType = TextAttachmentType.AttachmentMiddle
        Friend AttachRight As TextAttachmentType = TextAttachmentType.AttachmentMiddle
        Public Sub New()
        End Sub
        ''' <summary>A copy of the leader's text as an MText; setting takes the text, its place and height.</summary>
        <NoFile>
        Public Property MText As MText
            Get
                Dim M As New MText() With {.Contents = TextContents, .Location = TextLocation, .TextHeight = TextHeight, .TextStyleName = TextStyleName, .Attachment = TextAttachment, .Width = TextWidth, .Rotation = TextRotation, .Normal = Normal}
                Return M
            End Get
            Set(ByVal Value As MText)
                TextContents = Value.Contents : TextLocation = Value.Location : TextStyleName = Value.TextStyleName
                If Value.TextHeight > 0 Then TextHeight = Value.TextHeight
                TextAttachment = Value.Attachment : TextWidth = Value.Width : TextRotation = Value.Rotation
                ContentType = ContentType.MTextContent
            End Set
        End Property
        Public Function AddLeader() As Integer
            Doglegs.Add(Vector3d.XAxis)
            NumLeaders += 1
            Return NumLeaders - 1
        End Function
        Public Function AddLeaderLine(ByVal LeaderIndex As Integer) As Integer
            If LeaderIndex < 0 OrElse LeaderIndex >= NumLeaders Then Throw New Runtime.Exception(ErrorStatus.InvalidIndex)
            LineLeader.Add(LeaderIndex)
            Return LineLeader.Count - 1
        End Function
        Public Function AddLeaderLine(ByVal Pt As Point3d) As Integer
            If NumLeaders = 0 Then AddLeader()
            Dim L As Integer = AddLeaderLine(0)
            AddFirstVertex(L, Pt)
            Return L
        End Function
        Public ReadOnly Property LeaderLineCount As Integer
            Get
                Return LineLeader.Count
            End Get
        End Property
        Public ReadOnly Property LeaderCount As Integer
            Get
                Return NumLeaders
            End Get
        End Property
        Private Function LineVerts(ByVal LineIndex As Integer) As List(Of Integer)
            If LineIndex < 0 OrElse LineIndex >= LineLeader.Count Then Throw New Runtime.Exception(ErrorStatus.InvalidIndex)
            Return Enumerable.Range(0, VertLine.Count).Where(Function(K) VertLine(K) = LineIndex).ToList()
        End Function
        Public Sub AddFirstVertex(ByVal LineIndex As Integer, ByVal Pt As Point3d)
            Dim Ix As List(Of Integer) = LineVerts(LineIndex)
            Dim At As Integer = If(Ix.Count = 0, Verts.Count, Ix(0))
            Verts.Insert(At, Pt) : VertLine.Insert(At, LineIndex)
        End Sub
        Public Sub AddLastVertex(ByVal LineIndex As Integer, ByVal Pt As Point3d)
            Dim Ix As List(Of Integer) = LineVerts(LineIndex)
            Dim At As Integer = If(Ix.Count = 0, Verts.Count, Ix(Ix.Count - 1) + 1)
            Verts.Insert(At, Pt) : VertLine.Insert(At, LineIndex)
        End Sub
        Public Function GetFirstVertex(ByVal LineIndex As Integer) As Point3d
            Dim Ix As List(Of Integer) = LineVerts(LineIndex)
            If Ix.Count = 0 Then Throw New Runtime.Exception(ErrorStatus.InvalidIndex)
            Return Verts(Ix(0))
        End Function
        Public Function GetLastVertex(ByVal LineIndex As Integer) As Point3d
            Dim Ix As List(Of Integer) = LineVerts(LineIndex)
            If Ix.Count = 0 Then Throw New Runtime.Exception(ErrorStatus.InvalidIndex)
            Return Verts(Ix(Ix.Count - 1))
        End Function
        Public Function GetVertex(ByVal LineIndex As Integer, ByVal VertexIndex As Integer) As Point3d
            Return Verts(LineVerts(LineIndex)(VertexIndex))
        End Function
        Public Sub SetFirstVertex(ByVal LineIndex As Integer, ByVal Pt As Point3d)
            Verts(LineVerts(LineIndex)(0)) = Pt
        End Sub
        Public Sub SetLastVertex(ByVal LineIndex As Integer, ByVal Pt As Point3d)
            Dim Ix As List(Of Integer) = LineVerts(LineIndex)
            Verts(Ix(Ix.Count - 1)) = Pt
        End Sub
        Public Function VerticesCount(ByVal LineIndex As Integer) As Integer
            Return LineVerts(LineIndex).Count
        End Function
        Public Sub SetDogleg(ByVal LeaderIndex As Integer, ByVal Direction As Vector3d)
            Doglegs(LeaderIndex) = Direction
        End Sub
        Public Function GetDogleg(ByVal LeaderIndex As Integer) As Vector3d
            Return Doglegs(LeaderIndex)
        End Function
        Public Sub SetTextAttachmentType(ByVal Type As TextAttachmentType, ByVal Direction As LeaderDirectionType)
            If Direction = LeaderDirectionType.LeftLeader Then AttachLeft = Type Else AttachRight = Type
        End Sub
        Public Function GetTextAttachmentType(ByVal Direction As LeaderDirectionType) As TextAttachmentType
            Return If(Direction = LeaderDirectionType.LeftLeader, AttachLeft, AttachRight)
        End Function
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            Dim Sc As Double = Vector3d.XAxis.TransformBy(Transform).Length
            For I As Integer = 0 To Verts.Count - 1
                Verts(I) = Verts(I).TransformBy(Transform)
            Next
            For I As Integer = 0 To Doglegs.Count - 1
                Doglegs(I) = Doglegs(I).TransformBy(Transform).GetNormal()
            Next
            TextLocation = TextLocation.TransformBy(Transform) : BlockPosition = BlockPosition.TransformBy(Transform)
            Normal = Normal.TransformBy(Transform).GetNormal()
            TextHeight *= Sc : TextWidth *= Sc : ArrowSize *= Sc : LandingGap *= Sc : DoglegLength *= Sc
        End Sub
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Dim Lst As New List(Of Point3d)(Verts)
            If ContentType = ContentType.MTextContent AndAlso TextContents <> "" Then Lst.AddRange(MText.ExtentPoints())
            If ContentType = ContentType.BlockContent Then Lst.Add(BlockPosition)
            Return Lst
        End Function
        ''' <summary>The leader lines as polylines, the doglegs as lines, and the text.</summary>
        Public Overrides Sub Explode(ByVal EntitySet As DBObjectCollection)
            For L As Integer = 0 To LineLeader.Count - 1
                Dim Pc As New Point3dCollection(LineVerts(L).Select(Function(K) Verts(K)).ToArray())
                If Pc.Count > 1 Then EntitySet.Add(New Polyline3d(Poly3dType.SimplePoly, Pc, False))
            Next
            If ContentType = ContentType.MTextContent AndAlso TextContents <> "" Then EntitySet.Add(MText)
            For Each E As Entity In EntitySet
                If E.Layer = "" Then E.SetPropertiesFrom(Me)
            Next
        End Sub
    End Class

    ' ---------------------------------------------------------------- multiline, wipeout, images

    Public Enum MlineJustification
        Top = 0
        Zero = 1
        Bottom = 2
    End Enum

    ''' <summary>A multiline: its vertices, scale, justification and style.</summary>
    Public Class Mline
        Inherits Entity
        Friend Vertices As New StateList(Of Point3d)
        Public Property Scale As Double = 1
        Public Property Justification As MlineJustification = MlineJustification.Top
        Public Property Style As ObjectId
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property IsClosed As Boolean
        Public Sub New()
        End Sub
        Public ReadOnly Property NumberOfVertices As Integer
            Get
                Return Vertices.Count
            End Get
        End Property
        Public Function VertexAt(ByVal Index As Integer) As Point3d
            Return Vertices(Index)
        End Function
        Public Sub AppendSegment(ByVal NewVertex As Point3d)
            Vertices.Add(NewVertex)
        End Sub
        Public Sub MoveVertexAt(ByVal Index As Integer, ByVal NewPosition As Point3d)
            Vertices(Index) = NewPosition
        End Sub
        ''' <summary>Takes off the last vertex and hands it back.</summary>
        Public Sub RemoveLastSegment(ByRef LastVertex As Point3d)
            If Vertices.Count = 0 Then Throw New Runtime.Exception(ErrorStatus.InvalidIndex)
            LastVertex = Vertices(Vertices.Count - 1)
            Vertices.RemoveAt(Vertices.Count - 1)
        End Sub
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            For I As Integer = 0 To Vertices.Count - 1
                Vertices(I) = Vertices(I).TransformBy(Transform)
            Next
            Normal = Normal.TransformBy(Transform).GetNormal()
        End Sub
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return Vertices.ToList()
        End Function
        ''' <summary>The multiline's centre path as lines (the style's offsets are not drawn).</summary>
        Public Overrides Sub Explode(ByVal EntitySet As DBObjectCollection)
            For I As Integer = 0 To Vertices.Count - 2
                Dim L As New Line(Vertices(I), Vertices(I + 1))
                L.SetPropertiesFrom(Me) : EntitySet.Add(L)
            Next
        End Sub
    End Class

    ''' <summary>An image definition: its file and pixel size, kept in the ACAD_IMAGE_DICT dictionary.</summary>
    Public Class RasterImageDef
        Inherits DBObject
        Public Property SourceFileName As String = ""
        Friend PixelSize As Vector2d
        Friend LoadedFlag As Boolean
        Public Property ResolutionMMPerPixel As Vector2d
        Public Sub New()
        End Sub
        Public ReadOnly Property ActiveFileName As String
            Get
                Try
                    Return HostApplicationServices.Current.FindFile(SourceFileName, Db, FindFileHint.EmbeddedImageFile)
                Catch Ex As Runtime.Exception
                    Return SourceFileName
                End Try
            End Get
        End Property
        Public ReadOnly Property IsLoaded As Boolean
            Get
                Return LoadedFlag
            End Get
        End Property
        ''' <summary>Reads the image file's size in pixels.</summary>
        Public Sub Load()
            Dim F As String = ActiveFileName
            If Not IO.File.Exists(F) Then Throw New Runtime.Exception(ErrorStatus.FileNotFound, SourceFileName)
            Using Img As System.Drawing.Image = System.Drawing.Image.FromFile(F)
                PixelSize = New Vector2d(Img.Width, Img.Height)
            End Using
            LoadedFlag = True
        End Sub
        ''' <summary>
        ''' ModifyDatabase is ignored in this stub, and only the loaded flag is cleared.
        ''' </summary>
        Public Sub Unload(ByVal ModifyDatabase As Boolean)
            LoadedFlag = False
        End Sub
        Public ReadOnly Property Size As Vector2d
            Get
                Return PixelSize
            End Get
        End Property
        Public ReadOnly Property FileType As String
            Get
                Return IO.Path.GetExtension(SourceFileName).TrimStart("."c).ToUpperInvariant()
            End Get
        End Property
        ''' <summary>How many images show this definition.</summary>
        Public Function GetEntityCount(ByRef Locked As Boolean) As Integer
            Locked = False
            If Db Is Nothing Then Return 0
            Return Db.Objects.Values.Where(Function(O) Not O.IsErased AndAlso TypeOf O Is RasterImage AndAlso CType(O, RasterImage).ImageDefId.Target Is Me).Count()
        End Function
        Public Shared Function GetImageDictionary(ByVal Db As Database) As ObjectId
            Dim Nod As DBDictionary = CType(Db.NamedObjectsDictionaryId.Target, DBDictionary)
            Return If(Nod.Contains("ACAD_IMAGE_DICT"), Nod.GetAt("ACAD_IMAGE_DICT"), ObjectId.Null)
        End Function
        Public Shared Function CreateImageDictionary(ByVal Db As Database) As ObjectId
            Return Db.NodDictionary("ACAD_IMAGE_DICT").ObjectId
        End Function
    End Class

    ''' <summary>An image placed in the drawing: its corner and its width and height vectors (Orientation).</summary>
    <Autodesk.AutoCAD.Runtime.DxfName("IMAGE")>
    Public Class RasterImage
        Inherits Entity
        Public Property ImageDefId As ObjectId
        Private Ori As CoordinateSystem3d = New CoordinateSystem3d(Point3d.Origin, Vector3d.XAxis, Vector3d.YAxis)
        Private OriPix As Vector2d
        ''' <summary>
        ''' The corner and the whole image's width and height vectors. As the host keeps them per pixel, an image whose
        ''' definition is reloaded with another pixel count changes size with it.
        ''' </summary>
        Public Property Orientation As CoordinateSystem3d
            Get
                Dim D As RasterImageDef = Def()
                If D Is Nothing OrElse OriPix.X = 0 OrElse OriPix.Y = 0 OrElse D.Size.X = 0 OrElse D.Size.Y = 0 OrElse (D.Size.X = OriPix.X AndAlso D.Size.Y = OriPix.Y) Then Return Ori
                Return New CoordinateSystem3d(Ori.Origin, Ori.Xaxis * (D.Size.X / OriPix.X), Ori.Yaxis * (D.Size.Y / OriPix.Y))
            End Get
            Set(ByVal Value As CoordinateSystem3d)
                Ori = Value
                Dim D As RasterImageDef = Def()
                OriPix = If(D Is Nothing, New Vector2d(), D.Size)
            End Set
        End Property
        Public Property Brightness As SByte = 50
        Public Property Contrast As SByte = 50
        Public Property Fade As SByte
        Public Property ImageTransparency As Boolean
        Public Property ShowImage As Boolean = True
        Friend ClipPts As New StateList(Of Point2d)
        Public Sub New()
        End Sub
        Public Sub AssociateRasterDef(ByVal Def As RasterImageDef)
            ImageDefId = Def.ObjectId
        End Sub
        Private Function Def() As RasterImageDef
            Return TryCast(ImageDefId.Target, RasterImageDef)
        End Function
        Public ReadOnly Property Position As Point3d
            Get
                Return Orientation.Origin
            End Get
        End Property
        Public ReadOnly Property Width As Double
            Get
                Return Orientation.Xaxis.Length
            End Get
        End Property
        Public ReadOnly Property Height As Double
            Get
                Return Orientation.Yaxis.Length
            End Get
        End Property
        Public Property Rotation As Double
            Get
                Dim A As Double = Math.Atan2(Orientation.Xaxis.Y, Orientation.Xaxis.X)
                Return If(A < 0, A + 2 * Math.PI, A)
            End Get
            Set(ByVal Value As Double)
                ' Turns the width and height vectors about the image's normal, keeping their lengths.
                Dim Nrm As Vector3d = Orientation.Xaxis.CrossProduct(Orientation.Yaxis).GetNormal()
                Dim Rot As Matrix3d = Matrix3d.Rotation(Value - Rotation, Nrm, Point3d.Origin)
                Orientation = New CoordinateSystem3d(Orientation.Origin, Orientation.Xaxis.TransformBy(Rot), Orientation.Yaxis.TransformBy(Rot))
            End Set
        End Property
        ''' <summary>The image's size in pixels.</summary>
        Public ReadOnly Property ImageWidth As Double
            Get
                Return If(Def() Is Nothing, 0, Def().Size.X)
            End Get
        End Property
        Public ReadOnly Property ImageHeight As Double
            Get
                Return If(Def() Is Nothing, 0, Def().Size.Y)
            End Get
        End Property
        ''' <summary>Drawing units per pixel along the image's width and height.</summary>
        Public ReadOnly Property Scale As Vector2d
            Get
                Return New Vector2d(If(ImageWidth = 0, 0, Width / ImageWidth), If(ImageHeight = 0, 0, Height / ImageHeight))
            End Get
        End Property
        Public ReadOnly Property Name As String
            Get
                Dim D As RasterImageDef = Def()
                If D Is Nothing Then Return ""
                Dim Dict As DBDictionary = TryCast(D.Owner, DBDictionary)
                Return If(Dict Is Nothing, IO.Path.GetFileNameWithoutExtension(D.SourceFileName), Dict.NameAt(D.ObjectId))
            End Get
        End Property
        Public ReadOnly Property Path As String
            Get
                Return If(Def() Is Nothing, "", Def().SourceFileName)
            End Get
        End Property
        Public ReadOnly Property IsClipped As Boolean
            Get
                Return ClipPts.Count > 0
            End Get
        End Property
        ''' <summary>
        ''' The clip type is ignored in this stub, and the points are kept just as given, unlike the
        ''' host, where a rectangular clip is given by two opposite corners.
        ''' </summary>
        Public Sub SetClipBoundary(ByVal Type As Integer, ByVal Points As Point2dCollection)
            ClipPts.Clear() : ClipPts.AddRange(Points.Cast(Of Point2d)())
        End Sub
        ''' <summary>Pixel column and row (rows counted down from the top, whole numbers at pixel centres, the whole image from -0.5) to the drawing.</summary>
        Public ReadOnly Property PixelToModelTransform As Matrix3d
            Get
                Dim Pw As Double = If(ImageWidth = 0, 1, ImageWidth), Ph As Double = If(ImageHeight = 0, 1, ImageHeight)
                Dim U As Vector3d = Orientation.Xaxis / Pw, V As Vector3d = Orientation.Yaxis / -Ph
                Dim N As Vector3d = Orientation.Xaxis.CrossProduct(Orientation.Yaxis).GetNormal()
                Dim O As Point3d = Orientation.Origin + Orientation.Yaxis + (U + V) * 0.5
                Return New Matrix3d(New Double() {U.X, V.X, N.X, O.X, U.Y, V.Y, N.Y, O.Y, U.Z, V.Z, N.Z, O.Z, 0, 0, 0, 1})
            End Get
        End Property
        ''' <summary>The corners, closed (five points): lower left, upper left, upper right, lower right (the order the program's corner users index).</summary>
        Public Function GetVertices() As Point3dCollection
            Dim O As Point3d = Orientation.Origin, U As Vector3d = Orientation.Xaxis, V As Vector3d = Orientation.Yaxis
            Return New Point3dCollection(New Point3d() {O, O + V, O + U + V, O + U, O})
        End Function
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            Orientation = New CoordinateSystem3d(Orientation.Origin.TransformBy(Transform), Orientation.Xaxis.TransformBy(Transform), Orientation.Yaxis.TransformBy(Transform))
        End Sub
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return GetVertices().Cast(Of Point3d)().ToList()
        End Function
    End Class

    ''' <summary>A wipeout: a masking polygon (its boundary points in the plane of its normal).</summary>
    Public Class Wipeout
        Inherits RasterImage
        Friend Boundary As New StateList(Of Point3d)
        Public Sub New()
        End Sub
        Public Sub SetFrom(ByVal Points As Point2dCollection, ByVal Normal As Vector3d)
            Boundary.Clear()
            Dim M As Matrix3d = Matrix3d.PlaneToWorld(Normal)
            For Each P As Point2d In Points
                Boundary.Add(New Point3d(P.X, P.Y, 0).TransformBy(M))
            Next
            If Boundary.Count > 0 Then
                Dim E As New Extents3d()
                For Each P As Point3d In Boundary
                    E.AddPoint(P)
                Next
                Orientation = New CoordinateSystem3d(E.MinPoint, New Vector3d(E.MaxPoint.X - E.MinPoint.X, 0, 0), New Vector3d(0, E.MaxPoint.Y - E.MinPoint.Y, 0))
            End If
        End Sub
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            MyBase.TransformBy(Transform)
            For I As Integer = 0 To Boundary.Count - 1
                Boundary(I) = Boundary(I).TransformBy(Transform)
            Next
        End Sub
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return If(Boundary.Count > 0, Boundary.ToList(), MyBase.ExtentPoints())
        End Function
    End Class

    ' ---------------------------------------------------------------- dimensions

    ''' <summary>A dimension: its text (empty: the measurement), style and the variables the code sets.</summary>
    Public MustInherit Class Dimension
        Inherits Entity
        Public Property DimensionText As String = ""
        Public Property DimensionStyle As ObjectId
        Public Property TextPosition As Point3d
        Public Property TextRotation As Double
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property Dimscale As Double = 1
        Public Property Dimse1 As Boolean
        Public Property Dimse2 As Boolean
        Public Property Dimtih As Boolean = True
        Public Property Dimtoh As Boolean = True
        Public Property Dimtxt As Double = 2.5
        Public Property Dimasz As Double = 2.5
        Public Property Dimdec As Integer = 4
        Public MustOverride ReadOnly Property Measurement As Double
        ''' <summary>The text shown: DimensionText with &lt;&gt; replaced by the measurement, or the measurement.</summary>
        Public ReadOnly Property FormattedMeasurement As String
            Get
                Dim M As String = Measurement.ToString("F" & Dimdec, Globalization.CultureInfo.InvariantCulture)
                If DimensionText = "" Then Return M
                Return DimensionText.Replace("<>", M)
            End Get
        End Property
        Friend MustOverride Function DefPoints() As List(Of Point3d)
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            TextPosition = TextPosition.TransformBy(Transform)
            Normal = Normal.TransformBy(Transform).GetNormal()
            MoveDefPoints(Transform)
        End Sub
        Friend MustOverride Sub MoveDefPoints(ByVal M As Matrix3d)
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Dim Lst As List(Of Point3d) = DefPoints()
            Lst.Add(TextPosition)
            Return Lst
        End Function
    End Class

    Public Class AlignedDimension
        Inherits Dimension
        Public Property XLine1Point As Point3d
        Public Property XLine2Point As Point3d
        Public Property DimLinePoint As Point3d
        Public Property Oblique As Double
        Public Sub New()
        End Sub
        Public Sub New(ByVal XLine1Point As Point3d, ByVal XLine2Point As Point3d, ByVal DimLinePoint As Point3d, ByVal DimensionText As String, ByVal DimensionStyle As ObjectId)
            Me.XLine1Point = XLine1Point : Me.XLine2Point = XLine2Point : Me.DimLinePoint = DimLinePoint
            Me.DimensionText = If(DimensionText, "") : Me.DimensionStyle = DimensionStyle
            ' The text is placed midway between the two extension line points, not near the
            ' dimension line that the host places it on.
            TextPosition = New Point3d((XLine1Point.X + XLine2Point.X) / 2, (XLine1Point.Y + XLine2Point.Y) / 2, (XLine1Point.Z + XLine2Point.Z) / 2)
        End Sub
        Public Overrides ReadOnly Property Measurement As Double
            Get
                Return XLine1Point.DistanceTo(XLine2Point)
            End Get
        End Property
        Friend Overrides Function DefPoints() As List(Of Point3d)
            Return New List(Of Point3d) From {XLine1Point, XLine2Point, DimLinePoint}
        End Function
        Friend Overrides Sub MoveDefPoints(ByVal M As Matrix3d)
            XLine1Point = XLine1Point.TransformBy(M) : XLine2Point = XLine2Point.TransformBy(M) : DimLinePoint = DimLinePoint.TransformBy(M)
        End Sub
    End Class

    Public Class OrdinateDimension
        Inherits Dimension
        Public Property UsingXAxis As Boolean
        Public Property Origin As Point3d
        Public Property DefiningPoint As Point3d
        Public Property LeaderEndPoint As Point3d
        Public Sub New()
        End Sub
        Public Sub New(ByVal UseXAxis As Boolean, ByVal DefiningPoint As Point3d, ByVal LeaderEndPoint As Point3d, ByVal DimText As String, ByVal DimStyle As ObjectId)
            UsingXAxis = UseXAxis : Me.DefiningPoint = DefiningPoint : Me.LeaderEndPoint = LeaderEndPoint
            DimensionText = If(DimText, "") : DimensionStyle = DimStyle : TextPosition = LeaderEndPoint
        End Sub
        Public Overrides ReadOnly Property Measurement As Double
            Get
                Return If(UsingXAxis, Math.Abs(DefiningPoint.X - Origin.X), Math.Abs(DefiningPoint.Y - Origin.Y))
            End Get
        End Property
        Friend Overrides Function DefPoints() As List(Of Point3d)
            Return New List(Of Point3d) From {DefiningPoint, LeaderEndPoint}
        End Function
        Friend Overrides Sub MoveDefPoints(ByVal M As Matrix3d)
            Origin = Origin.TransformBy(M) : DefiningPoint = DefiningPoint.TransformBy(M) : LeaderEndPoint = LeaderEndPoint.TransformBy(M)
        End Sub
    End Class

End Namespace
