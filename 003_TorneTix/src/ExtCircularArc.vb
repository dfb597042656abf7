Imports Autodesk.AutoCAD
Imports Runtime = System.Runtime
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Math
Imports DotNetSupp

Public Module ExtCircularArc

#Region "Properties"

	Public Enum ArcDirection As Integer
		ClockWise = 1
		CounterClockWise = -1
	End Enum

	Public Enum TurnDirection As Integer
		Right = 1
		Left = -1
	End Enum

#End Region

#Region "CircularArc2d Extension Properties"

	' Get the Arc length of the CircularArc2d.
	<Runtime.CompilerServices.Extension()>
	Public Function ArcLength(ByVal CirArc As Geometry.CircularArc2d) As Double
		' EndAngle is used as the swept angle in radians. For R 50 and 0.5 rad the length is 25.
		Return CirArc.EndAngle * CirArc.Radius
	End Function

	' Get Middle Point of the Arc
	<Runtime.CompilerServices.Extension()>
	Public Function ArcMidPoint(ByVal CirArc As Geometry.CircularArc2d) As Geometry.Point2d
		Return CirArc.EvaluatePoint(CirArc.EndAngle * 0.5)
	End Function

	' Get Bulge Factor of the CircularArc2d.
	<Runtime.CompilerServices.Extension()>
	Public Function BulgeFactor(ByVal CirArc As Geometry.CircularArc2d) As Double
		Dim Bulge As Double = Tan(CirArc.EndAngle * 0.25)
		' Clockwise arcs take the inverted value of tan(sweep/4). For a half circle, tan(π/4) = 1.
		If CirArc.Clockwise Then Bulge = Bulge.Inverted
		Return Bulge
	End Function

	' Get Chord Azimuth of the CircularArc2d.
	<Runtime.CompilerServices.Extension()>
	Public Function ChordAzimuth(ByVal CirArc As Geometry.CircularArc2d) As Double
		Return SupExtMath.Azimuth(CirArc.StartPoint.To3D, CirArc.EndPoint.To3D)
	End Function

	' Get Chord Distance of the CircularArc2d.
	<Runtime.CompilerServices.Extension()>
	Public Function ChordDistance(ByVal CirArc As Geometry.CircularArc2d) As Double
		' For R 100 and a sweep of 60°: 2·100·sin 30° = 100.
		Return 2 * CirArc.Radius * Math.Sin(CirArc.EndAngle * 0.5)
	End Function

	' Check if an Circular Arc2d is Clockwise Oriented.
	<Runtime.CompilerServices.Extension()>
	Public Function Clockwise(ByVal CirArc As Geometry.CircularArc2d) As Boolean
		' Get Possibly Three Different Points that Lie on the Circle.
		Dim Pt1 As Geometry.Point3d = CirArc.StartPoint.To3D
		' Start, mid and end are distinct points unless the sweep is zero. Their order decides the
		' orientation.
		Dim Pt2 As Geometry.Point3d = CirArc.ArcMidPoint.To3D
		Dim Pt3 As Geometry.Point3d = CirArc.EndPoint.To3D

		' Check if Points are Clockwise or CounterClockWise
		Return SupExtPoint3d.Clockwise({Pt1, Pt2, Pt3}.ToList)
	End Function

	' Get Curve Direction of the CircularArc2d.
	<Runtime.CompilerServices.Extension()>
	Public Function CurveDirection(ByVal CirArc As Geometry.CircularArc2d) As Double
		Return SupExtMath.Azimuth(CirArc.Center.To3D, CirArc.EvaluatePoint(CirArc.EndAngle * 0.5).To3D)
	End Function

	' Get External Distance of the CircularArc2d.
	<Runtime.CompilerServices.Extension()>
	Public Function ExternalDistance(ByVal CirArc As Geometry.CircularArc2d) As Double
		' At a sweep of π, Cos(π/2) is 0 and 1/Cos would blow up, so 0 is returned instead.
		If GenDouble.FuzzEqual(CirArc.EndAngle, PI, 0.00000001) Then Return 0
		' For R 100 and a sweep of 90°: 100·(1/0.7071 − 1) = 41.42.
		Return CirArc.Radius * (1 / Cos(CirArc.EndAngle / 2) - 1)
	End Function

	' Get Interior Angle of the CircularArc2d.
	<Runtime.CompilerServices.Extension()>
	Public Function InteriorAngle(ByVal CirArc As Geometry.CircularArc2d) As Double
		Return CirArc.EndAngle
	End Function

	' Get Middle Ordinate of the CircularArc2d.
	<Runtime.CompilerServices.Extension()>
	Public Function MiddleOrdinate(ByVal CirArc As Geometry.CircularArc2d) As Double
		' For R 100 and a sweep of 90°: 100·(1 − 0.7071) = 29.29.
		Return CirArc.Radius * (1 - Cos(CirArc.EndAngle / 2))
	End Function

	' Get the offset of CircularArc2d.
	<Runtime.CompilerServices.Extension()>
	Public Function Offset(ByVal CirArc As Geometry.CircularArc2d, ByVal OfsDis As Double) As CircularArc2d
		Return New CircularArc2d(CirArc.Center, CirArc.Radius + OfsDis, CirArc.StartAngle, CirArc.EndAngle, CirArc.ReferenceVector, CirArc.Clockwise)
	End Function

	' Get Tangent Length of the CircularArc2d.
	<Runtime.CompilerServices.Extension()>
	Public Function TangentLength(ByVal CirArc As Geometry.CircularArc2d) As Double
		' Abs keeps the length positive. For R 100 and a sweep of 90° the length is 100.
		Return Abs(Sin(CirArc.EndAngle / 2) / Cos(CirArc.EndAngle / 2) * CirArc.Radius)
	End Function

	' Get a database Arc from the CircularArc2d.
	<Runtime.CompilerServices.Extension()>
	Public Function ToArc(ByVal CirArc As Geometry.CircularArc2d) As DatabaseServices.Arc
		Return New DatabaseServices.Arc(CirArc.Center.To3D, CirArc.Radius, CirArc.StartAngle, CirArc.EndAngle)
	End Function

#End Region

#Region "CircularArc3d Extension Properties"

	' Get the Cotangent of the 3D CircularArc.
	<Runtime.CompilerServices.Extension()>
	Public Function ArcCotangent(ByVal CirArc As Geometry.CircularArc3d) As Double
		Dim CotVal As Double = Tan(CirArc.EndAngle * 0.25)
		' With t = tan(Δ/4), (1/t − t)/2 equals cot(Δ/2). For Δ 90°, t is 0.4142 and the result is
		' 1.
		Return (1 / CotVal - CotVal) * 0.5
	End Function

	' Get the Arc Length in Top View of the 3D CircularArc.
	<Runtime.CompilerServices.Extension()>
	Public Function ArcLength2D(ByVal CirArc As Geometry.CircularArc3d) As Double
		' Rebuilding the arc from three points projected to XY gives its length in plan, not along
		' the slope.
		Using CirArc2d As New Geometry.CircularArc2d(CirArc.StartPoint.To2D, CirArc.ArcMidPoint.To2D, CirArc.EndPoint.To2D)
			Dim CirArcStpPrm As Double = CirArc2d.GetParameterOf(CirArc2d.StartPoint)
			Dim CirArcEndPrm As Double = CirArc2d.GetParameterOf(CirArc2d.EndPoint)
			Return CirArc2d.GetLength(CirArcStpPrm, CirArcEndPrm)
		End Using
	End Function

	' Get the Arc length of the 3D CircularArc.
	<Runtime.CompilerServices.Extension()>
	Public Function ArcLength3D(ByVal CirArc As Geometry.CircularArc3d) As Double
		Return CirArc.GetLength(CirArc.StartAngle, CirArc.EndAngle, 0.00000001)
	End Function

	' Get the Mid Point of the 3D CircularArc.
	<Runtime.CompilerServices.Extension()>
	Public Function ArcMidPoint(ByVal CirArc As Geometry.CircularArc3d) As Geometry.Point3d
		Return CirArc.EvaluatePoint(CirArc.EndAngle * 0.5)
	End Function

	' Get Beginning Azimuth of a CircularArc3d.
	<Runtime.CompilerServices.Extension()>
	Public Function BeginAzimuth(ByVal CirArc As Geometry.CircularArc3d) As Double
		Return SupExtMath.Azimuth(CirArc.Center, CirArc.StartPoint)
	End Function

	' Get Bulge Factor of a CircularArc3d.
	<Runtime.CompilerServices.Extension()>
	Public Function BulgeFactor(ByVal CirArc As Geometry.CircularArc3d) As Double
		Dim Bulge As Double = Tan(CirArc.EndAngle * 0.25)
		If CirArc.Clockwise Then Bulge = Bulge.Inverted
		Return Bulge
	End Function

	' Get Chord Azimuth of a CircularArc3d.
	<Runtime.CompilerServices.Extension()>
	Public Function ChordAzimuth(ByVal CirArc As Geometry.CircularArc3d) As Double
		Return SupExtMath.Azimuth(CirArc.StartPoint, CirArc.EndPoint)
	End Function

	' Get Chord Distance of a CircularArc3d.
	<Runtime.CompilerServices.Extension()>
	Public Function ChordDistance(ByVal CirArc As Geometry.CircularArc3d) As Double
		Return 2 * CirArc.Radius * Sin(CirArc.EndAngle * 0.5)
	End Function

	' Get Mid Point of the Chord of a Circular Arc3d.
	<Runtime.CompilerServices.Extension()>
	Public Function ChordMidPoint(ByVal CirArc As Geometry.CircularArc3d) As Geometry.Point3d
		Return SupExtPoint3d.HalfWayTo(CirArc.StartPoint, CirArc.EndPoint)
	End Function

	' Check if Circular Arc3d is Clockwise Oriented.
	<Runtime.CompilerServices.Extension()>
	Public Function Clockwise(ByVal CirArc As Geometry.CircularArc3d) As Boolean
		' Get Possibly Three Different Points that Lies on the Circle.
		Dim Pt1 As Geometry.Point3d = CirArc.StartPoint
		Dim Pt2 As Geometry.Point3d = CirArc.ArcMidPoint
		Dim Pt3 As Geometry.Point3d = CirArc.EndPoint

		' Check if Points are Clockwise or CounterClockWise
		Return SupExtPoint3d.Clockwise({Pt1, Pt2, Pt3}.ToList)
	End Function

	' Get Curve Direction of CircularArc3d.
	<Runtime.CompilerServices.Extension()>
	Public Function CurveDirection(ByVal CirArc As Geometry.CircularArc3d) As Double
		Return SupExtMath.Azimuth(CirArc.Center, CirArc.EvaluatePoint(CirArc.EndAngle * 0.5))
	End Function

	' Get Degree of Curve of CircularArc3d.
	<Runtime.CompilerServices.Extension()>
	Public Function DegreeOfCurve(ByVal CirArc As Geometry.CircularArc3d) As Double
		' 100/R is the angle, in radians, subtended by an arc 100 units long. R 200 gives 0.5.
		Return (100 / CirArc.Radius).Rad2Deg
	End Function

	' Get Ending Azimuth of a CircularArc3d.
	<Runtime.CompilerServices.Extension()>
	Public Function EndAzimuth(ByVal CirArc As Geometry.CircularArc3d) As Double
		Return SupExtMath.Azimuth(CirArc.Center, CirArc.EndPoint)
	End Function

	' Get External Distance of CircularArc3d.
	<Runtime.CompilerServices.Extension()>
	Public Function ExternalDistance(ByVal CirArc As Geometry.CircularArc3d) As Double
		If GenDouble.FuzzEqual(CirArc.EndAngle, PI, 0.00000001) Then Return 0
		Return CirArc.Radius * (1 / Cos(CirArc.EndAngle / 2) - 1)
	End Function

	' Get Interior Angle of CircularArc3d.
	<Runtime.CompilerServices.Extension()>
	Public Function InteriorAngle(ByVal CirArc As Geometry.CircularArc3d) As Double
		Return CirArc.EndAngle
	End Function

	' Get Middle Ordinate of CircularArc3d.
	<Runtime.CompilerServices.Extension()>
	Public Function MiddleOrdinate(ByVal CirArc As Geometry.CircularArc3d) As Double
		Return CirArc.Radius * (1 - Cos(CirArc.EndAngle / 2))
	End Function

	' Get Offset of CircularArc3d.
	<Runtime.CompilerServices.Extension()>
	Public Function Offset(ByVal CirArc As Geometry.CircularArc3d, ByVal OfsDis As Double) As Geometry.CircularArc3d
		' Each point keeps its direction from the center and moves to the new radius. The arc is
		' then rebuilt through the three points.
		Dim PntSta As Geometry.Point3d = SupExtMath.PntPolar(CirArc.Center, SupExtMath.Azimuth(CirArc.Center, CirArc.StartPoint), CirArc.Radius + OfsDis, Double.MinValue)
		Dim PntMid As Geometry.Point3d = SupExtMath.PntPolar(CirArc.Center, SupExtMath.Azimuth(CirArc.Center, CirArc.ArcMidPoint), CirArc.Radius + OfsDis, Double.MinValue)
		Dim PntEnd As Geometry.Point3d = SupExtMath.PntPolar(CirArc.Center, SupExtMath.Azimuth(CirArc.Center, CirArc.EndPoint), CirArc.Radius + OfsDis, Double.MinValue)
		Return New Geometry.CircularArc3d(PntSta, PntMid, PntEnd)
	End Function

	' Get Point that Lies on Circular Arc3d by Distance Percentage
	'  0.0 -> StartPoint, 0.5 -> MidPoint, 1.0 -> EndPoint
	<Runtime.CompilerServices.Extension()>
	Public Function Point(ByVal CirArc As Geometry.CircularArc3d, ByVal DisPrm As Double) As Geometry.Point3d
		' DisPrm scales the swept angle, so values outside 0 to 1 give points beyond the arc ends.
		Return CirArc.EvaluatePoint(CirArc.EndAngle * DisPrm)
	End Function

	' Get Points that Lies on the CircularArc3d at regular intervals
	<Runtime.CompilerServices.Extension()>
	Public Function Points(ByVal CirArc As Geometry.CircularArc3d, Optional ByVal MidOrd As Double = 0.1) As List(Of Geometry.Point3d)
		Dim MthLst As New List(Of Geometry.Point3d)
		' The angle whose middle ordinate equals MidOrd is 2·acos((R − MidOrd)/R), and times R it
		' gives the arc length of one step. For example, R 100 and MidOrd 0.1 give 8.944, so an
		' arc 89.44 long is split into 10 steps.
		Dim AngInv As Double = CirArc.Radius * 2 * GenMath.ArcCosine((CirArc.Radius - MidOrd) / CirArc.Radius)
		' The step count is rounded up, so no chord's middle ordinate exceeds MidOrd. An arc shorter
		' than one step takes one step, so the loop never runs and an empty list is returned.
		Dim StpDis As Double = CirArc.EndAngle / Ceiling(CirArc.ArcLength3D / AngInv)

		' Iterate through the start and end angle at regular intervals
		For ArcAngle As Double = StpDis To CirArc.EndAngle - 0.0000001 Step StpDis
			MthLst.Add(CirArc.EvaluatePoint(ArcAngle))
		Next ArcAngle

		Return MthLst
	End Function

	' Get Point of Intersection of Circular Arc3d.
	<Runtime.CompilerServices.Extension()>
	Public Function PointOfIntersection(ByVal CirArc As Geometry.CircularArc3d) As Geometry.Point3d
		' At a sweep of π or more the tangents do not meet on the arc's side. Nothing for a
		' Point3d is the origin (0,0,0), not a null.
		If CirArc.EndAngle >= PI Then Return Nothing
		Dim ExtMid As Double = CirArc.Radius * (1 / Cos(CirArc.EndAngle / 2) - 1)
		Dim MidPnt As Geometry.Point3d = CirArc.EvaluatePoint(CirArc.EndAngle / 2)
		' The tangent intersection lies one external distance beyond the arc midpoint, along the
		' direction from the center.
		Return SupExtMath.PntPolar(MidPnt, SupExtMath.Azimuth(CirArc.Center, MidPnt), ExtMid, Double.MinValue)
	End Function

	' Get Secant Area of Circular Arc3d.
	<Runtime.CompilerServices.Extension()>
	Public Function SecantArea(ByVal CirArc As Geometry.CircularArc3d) As Double
		' Sector area is R²·Δ/2. For R 10 and Δ π/2 this is 78.54.
		Return Abs((CirArc.Radius * CirArc.Radius * CirArc.EndAngle) / 2)
	End Function

	' Get Segment Area of Circular Arc3d.
	<Runtime.CompilerServices.Extension()>
	Public Function SegmentArea(ByVal CirArc As Geometry.CircularArc3d) As Double
		' Segment area is R²·(Δ − sin Δ)/2. For R 10 and Δ π/2 this is 28.54.
		Return Abs(CirArc.Radius * CirArc.Radius * (CirArc.EndAngle - Sin(CirArc.EndAngle)) * 0.5)
	End Function

	' Get slope of an CircularArc3d element.
	<Runtime.CompilerServices.Extension()>
	Public Function Slope(ByVal CirArc As Geometry.CircularArc3d) As Double
		Dim DifEle As Double = GenDouble.Subtract(CirArc.EndPoint.Z, CirArc.StartPoint.Z)
		' IIf evaluates both branches, so ArcLength2D runs even when the rise is zero. The result
		' is rise over plan length, e.g. 2 over 100 gives 0.02.
		Return IIf(DifEle.Equals(0.0), 0.0, DifEle / CirArc.ArcLength2D)
	End Function

	' Set Weighted Elevation of the Circular Arc Based on PointsList
	<Runtime.CompilerServices.Extension()>
	Public Function SetWeighted(ByRef CirArc As Geometry.CircularArc3d,
								ByVal PntLst As List(Of Geometry.Point3d), ByVal WgtLst As List(Of Double)) As Boolean
		' Declare Variables
		Dim SucVal As Boolean = False

		' Check PointsList
		If PntLst.Count > 2 Then
			' Declare Variables
			Dim ArcSta As Geometry.Point3d = PntLst(0)
			Dim ArcEnd As Geometry.Point3d = PntLst(PntLst.Count - 1)
			Dim ArcMid As Geometry.Point3d

			' Get List of CircularArc3d
			Dim EleLst As New List(Of Geometry.CircularArc3d)
			' Each interior point, together with the fixed first and last points, defines one
			' trial arc. WgtLst is indexed per trial arc, so it needs at least PntLst.Count − 2
			' entries.
			For I As Integer = 1 To PntLst.Count - 2
				ArcMid = PntLst(I)
				EleLst.Add(New Geometry.CircularArc3d(ArcSta, ArcMid, ArcEnd))
			Next I

			' Get Weighted Origin Point
			Dim ElvLst As New List(Of Double)
			Dim SumX As Double = 0, SumY As Double = 0, SumZ As Double = 0
			Dim EleArc As Geometry.CircularArc3d, CirArcCen As Geometry.Point3d
			For I As Integer = 0 To EleLst.Count - 1
				EleArc = EleLst(I)
				CirArcCen = EleArc.Center
				SumX += CirArcCen.X * WgtLst(I)
				SumY += CirArcCen.Y * WgtLst(I)
				SumZ += CirArcCen.Z * WgtLst(I)
				' ElvLst collects the radii of the trial arcs, not elevations.
				ElvLst.Add(EleArc.Radius)
			Next I
			' The sums are divided by the number of trial arcs. With every weight 1 this gives the
			' plain mean of the centers.
			Dim NumEle As Double = EleLst.Count.ToDouble
			Dim AvgY As Double = SumY / NumEle
			Dim AvgX As Double = SumX / NumEle
			Dim AvgZ As Double = SumZ / NumEle
			Dim OriPnt As New Geometry.Point3d(AvgX, AvgY, AvgZ)

			' Calculate Radius
			Dim CirArcRDA As Double = GenDouble.Average(ElvLst, WgtLst)

			' Create a Circle to get Intersection Points
			Dim InsPnt1 As Geometry.Point3d = Nothing, InsPnt2 As Geometry.Point3d = Nothing
			' Circles of the averaged radius drawn about both end points meet at the two possible
			' centers. If PntIntDisDis finds no meeting, CirArc is left unchanged and False is
			' returned.
			If SupExtMath.PntIntDisDis(ArcSta, CirArcRDA, ArcEnd, CirArcRDA, InsPnt1, InsPnt2) Then
				' Get List of Intersection Points
				Dim InsDis1 As Double = SupExtMath.Distance(OriPnt, InsPnt1, False)
				Dim InsDis2 As Double = SupExtMath.Distance(OriPnt, InsPnt2, False)
				' Of the two candidate centers, the one nearer the weighted origin is kept.
				Dim TmpPnt As Geometry.Point3d = IIf(InsDis1 < InsDis2, InsPnt1, InsPnt2)

				' Get a Picked Point between the Ends
				Dim MidPnt As Geometry.Point3d = PntLst(PntLst.Count \ 2)
				Dim OriAzm As Double = SupExtMath.Azimuth(TmpPnt, MidPnt)

				' Get Point on the Arc
				Dim CenPnt As Geometry.Point3d = SupExtMath.PntPolar(TmpPnt, OriAzm, CirArcRDA, Double.MinValue)
				' ArcSta and ArcEnd were read before this reordering, so the ends stay fixed. The
				' first two entries of PntLst after SortByDist give the grade for CenPnt.
				SupExtPoint3d.SortByDist(PntLst, CenPnt)

				' Fix Mid Point Elevation on Grade
				SupExtPoint3d.SetElevOnGrade(CenPnt, PntLst(0), PntLst(1))

				' Create a CircularArc3d
				CirArc = New Geometry.CircularArc3d(ArcSta, CenPnt, ArcEnd)
				SucVal = True
			End If
		End If
		Return SucVal
	End Function

	' Get Tangent Length of a CircularArc3d.
	<Runtime.CompilerServices.Extension()>
	Public Function TangentLength(ByVal CirArc As Geometry.CircularArc3d) As Double
		Return Abs(Sin(CirArc.EndAngle / 2) / Cos(CirArc.EndAngle / 2) * CirArc.Radius)
	End Function

#End Region

#Region "CircularArc Extension To ArcSegment"

	' Get 2D CircularArc2d from CircularArc3d.
	<Runtime.CompilerServices.Extension()>
	Public Function To2D(ByVal CirArc As Geometry.CircularArc3d) As Geometry.CircularArc2d
		' The 2D arc is always built counterclockwise, whatever the source orientation was.
		Return New Geometry.CircularArc2d(CirArc.Center.To2D, CirArc.Radius, CirArc.StartAngle, CirArc.EndAngle, New Geometry.Vector2d(CirArc.ReferenceVector.X, CirArc.ReferenceVector.Y), False)
	End Function

	' Get 2D Arc from CircularArc3d.
	<Runtime.CompilerServices.Extension()>
	Public Function ToArc2D(ByVal CirArc As Geometry.CircularArc3d) As DatabaseServices.Arc
		' Arc 2D
		Dim Center As Geometry.Point3d = CirArc.Center
		Dim SttPnt As Geometry.Point3d = CirArc.StartPoint
		Dim EndPnt As Geometry.Point3d = CirArc.EndPoint
		Dim Arc As New DatabaseServices.Arc
		Arc.Center = CirArc.Center
		Arc.Radius = CirArc.Radius
		' If Clockwise Start and End Points should be swapped.
		If Clockwise(CirArc) Then
			Arc.StartAngle = Center.To2D.GetVectorTo(EndPnt.To2D).Angle
			Arc.EndAngle = Center.To2D.GetVectorTo(SttPnt.To2D).Angle
		Else
			Arc.StartAngle = Center.To2D.GetVectorTo(SttPnt.To2D).Angle
			Arc.EndAngle = Center.To2D.GetVectorTo(EndPnt.To2D).Angle
		End If
		' Set Arc Normal.
		Arc.Normal = New Geometry.Vector3d(0, 0, 1)
		Return Arc
	End Function

	' Get 3D Arc from CircularArc3d.
	<Runtime.CompilerServices.Extension()>
	Public Function ToArc3D(ByVal CirArc As Geometry.CircularArc3d) As DatabaseServices.Arc
		' Get axis rotation angle & Arc Information
		Dim AxisAng As Double = CirArc.ReferenceVector.AngleOnPlane(New Geometry.Plane(CirArc.Center, CirArc.Normal))

		' Create New Arc
		Return New DatabaseServices.Arc(CirArc.Center, CirArc.Normal, CirArc.Radius, CirArc.StartAngle + AxisAng, CirArc.EndAngle + AxisAng)
	End Function

#End Region

#Region "Polyline Vertex Type Conversion"

	' Get the Arc Direction based on Given Bulge Value
	Public Function ArcDirFromBulge(ByVal BulVal As Double) As ArcDirection
		' A zero bulge matches neither branch and returns 0, which is neither enum member.
		' Positive bulge maps to CounterClockWise, whose value is −1.
		If BulVal < 0 Then
			Return ArcDirection.ClockWise
		ElseIf BulVal > 0 Then
			Return ArcDirection.CounterClockWise
		End If
	End Function

	' Get the Bulge Direction based on Given String
	Public Function TurnFromString(ByVal TrnDir As String) As TurnDirection
		' Right accepts "R" or "Right", but Left accepts only "Left". Any other string returns 0.
		If TrnDir = "R" OrElse TrnDir = "Right" Then
			Return TurnDirection.Right
		ElseIf TrnDir = "Left" Then
			Return TurnDirection.Left
		End If
	End Function

#End Region

End Module
