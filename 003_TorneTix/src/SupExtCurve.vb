' Geometry helpers for AutoCAD and Civil 3D curves. They measure plan and 3D lengths, areas and
' grades, find points at distances or percentages, give the direction, station and offset of a
' point, turn arcs into point runs or densified point lists, and build offset entities and bulged
' polylines. Most functions walk a curve's whole parameters as vertices and use the half parameter
' as the middle of each segment. Flattened is the shared base: Densified, DirectionAtPoint,
' PointAtDist, PointAtPerc and PointDistOffset pass through it to measure in plan. Offsets writes
' new entities into the curve's owner block and relies on a top transaction already open on the
' curve's database.
Imports System.Math
Imports DotNetSupp
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.PlottingServices
Imports Autodesk.Civil

Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports Autodesk.Civil.Settings
Imports Autodesk.Civil.Runtime

''' <summary>
''' Functions marked with the Extension attribute can also be called as methods on any Curve, for
''' example crv.Length2D() or crv.Points().
''' </summary>
Public Module SupExtCurve

    ''' <summary>
    ''' CurveSelect holds the selection-filter (DXF) names of the same types: AECC_FEATURE_LINE for
    ''' FeatureLine, LwPolyline for what the .NET type calls Polyline, and Polyline for both
    ''' Polyline2d and Polyline3d.
    ''' </summary>
    Public CurveTypes As String = "Arc,Circle,Ellipse,FeatureLine,Line,Mline,Polyline,Polyline2d,Polyline3d,Ray,Spline,Xline"
    Public CurveSelect As String = "Arc,Circle,Ellipse,AECC_FEATURE_LINE,Line,Mline,LwPolyline,Polyline,Ray,Spline,Xline"

    ''' <summary>
    ''' Plan area. A planar curve returns its own Area. Any other curve is projected along Z onto
    ''' the XY plane through the origin, and the projected curve's area is returned; the projection
    ''' and plane are disposed afterwards.
    ''' </summary>
    Public Function Area2D(CrvObj As Curve) As Double

        Area2D = 0

        If CrvObj.IsPlanar Then
            Area2D = CrvObj.Area
        Else
            Dim VecVal As New Vector3d(0, 0, 1)
            Dim OriPnt As New Point3d(0, 0, 0)
            Using PlnVal As New Plane(OriPnt, VecVal)
                Using CrvPrj As Curve = CrvObj.GetProjectedCurve(PlnVal, VecVal)
                    Area2D = CrvPrj.Area
                End Using
            End Using
        End If

    End Function
    ''' <summary>
    ''' Length along the curve between two points. Each point is turned into a parameter, and then
    ''' into a distance from the start. The absolute difference is returned, so the order of BegPnt
    ''' and EndPnt makes no difference. Both points are expected to lie on the curve.
    ''' </summary>
    Public Function Between(CrvObj As Curve, BegPnt As Point3d, EndPnt As Point3d) As Double

        Dim BegParam As Double = CrvObj.GetParameterAtPoint(BegPnt)
        Dim EndParam As Double = CrvObj.GetParameterAtPoint(EndPnt)

        Dim BegDist As Double = CrvObj.GetDistanceAtParameter(BegParam)
        Dim EndDist As Double = CrvObj.GetDistanceAtParameter(EndParam)

        Between = Abs(GenDouble.Subtract(EndDist, BegDist))

    End Function
    ''' <summary>
    ''' Nearest pair between two curves, found through their geometry-library curves. The first
    ''' returned point becomes Item1 and the second Item2. When the result doesn't hold exactly two
    ''' entries, the return value keeps its initial Nothing.
    ''' </summary>
    Public Function ClosestPoints(PriCrv As Curve, SecCrv As Curve) As SupExtPoint3d.Point3dPair

        ClosestPoints = Nothing

        Dim CrvPnt2 As PointOnCurve3d()
        CrvPnt2 = PriCrv.GetGeCurve.GetClosestPointTo(SecCrv.GetGeCurve)
        If CrvPnt2.Length = 2 Then
            ClosestPoints.Item1 = CrvPnt2(0).Point
            ClosestPoints.Item2 = CrvPnt2(1).Point
        End If

    End Function
    ''' <summary>
    ''' Lists where curved segments begin and end, as pairs of (distance along the curve, "BC" or
    ''' "EC"). A segment counts as curved when its half-parameter point misses the midpoint of its
    ''' two end vertices by more than 1e-8. Example: a polyline whose segment 1 is an arc from
    ''' distance 10 to 25 adds (10,"BC") and (25,"EC"), and straight segments add nothing. Two
    ''' curved segments in a row give an EC and a BC at the same distance.
    ''' </summary>
    Public Function CurveInfo(CrvObj As Curve) As List(Of KeyValuePair(Of Double, String))

        CurveInfo = New List(Of KeyValuePair(Of Double, String))

        ' A curve whose EndParam is 0 or less yields an empty list.
        If CrvObj.EndParam > 0 Then

            For ValCnt As Double = 0 To CrvObj.EndParam

                Dim PntVal As Point3d = CrvObj.GetPointAtParameter(ValCnt)

                ' The last vertex has no following segment, so it is only used as the end of the
                ' segment before it.
                If ValCnt < CrvObj.EndParam Then

                    Dim Pnt05 As Point3d = CrvObj.GetPointAtParameter(ValCnt + 0.5)
                    Dim Pnt10 As Point3d = CrvObj.GetPointAtParameter(ValCnt + 1)

                    Dim HalPnt As Point3d = SupExtPoint3d.HalfWayTo(PntVal, Pnt10)
                    ' True when the half-parameter point sits on the chord's midpoint, which is
                    ' how the segment is judged to be straight.
                    Dim CrvLin As Boolean = SupExtMath.PntEqual(Pnt05, HalPnt, True, 0.00000001)


                    If Not CrvLin Then

                        Dim BegDis As Double = CrvObj.GetDistanceAtParameter(ValCnt + 0)
                        Dim EndDis As Double = CrvObj.GetDistanceAtParameter(ValCnt + 1)

                        CurveInfo.Add(New KeyValuePair(Of Double, String)(BegDis, "BC"))
                        CurveInfo.Add(New KeyValuePair(Of Double, String)(EndDis, "EC"))

                    End If

                End If

            Next

        End If

    End Function
    ''' <summary>
    ''' Replaces arcs with runs of points. An arc becomes its start point, the points
    ''' ExtCircularArc.Points gives for AppSupport.AppMidOrd, and its end point. A Polyline with
    ''' bulges is rebuilt segment by segment. Any other curve, and a polyline without bulges, gives
    ''' its point at each whole parameter.
    ''' </summary>
    Public Function DeCurved(CrvObj As Curve) As List(Of Point3d)
        DeCurved = New List(Of Point3d)

        Dim SecPnt As Point3d
        Dim MidPnt As Point3d = Nothing
        ' Matching is by type name, so any type whose name ends in "Arc" takes this branch.
        If CrvObj.GetType.ToString.EndsWith("Arc") Then

            DeCurved.Add(CrvObj.StartPoint)

            ' The point at the middle parameter gives the third point the three-point
            ' CircularArc3d needs to reproduce the arc.
            SecPnt = CrvObj.GetPointAtParameter((CrvObj.StartParam + CrvObj.EndParam) * 0.5)

            Using GeArc As New CircularArc3d(CrvObj.StartPoint, SecPnt, CrvObj.EndPoint)

                DeCurved.AddRange(ExtCircularArc.Points(GeArc, AppSupport.AppMidOrd).ToArray)

            End Using

            DeCurved.Add(CrvObj.EndPoint)

        Else

            If TypeOf (CrvObj) Is Polyline Then

                Dim Pl As Polyline = CrvObj

                If Pl.HasBulges Then

                    DeCurved.Add(CrvObj.StartPoint)

                    Dim BegPnt As Point3d = CrvObj.StartPoint
                    Dim EndPnt As Point3d

                    ' Steps by half parameters. At a half parameter, MidPnt is set for the coming
                    ' segment. At a whole parameter, the segment ending at that vertex is written
                    ' out. Example: a two-segment polyline with parameters 0 to 2 is visited at
                    ' 0.5, 1, 1.5 and 2.
                    For ValCnt As Double = CrvObj.StartParam + 0.5 To CrvObj.EndParam Step 0.5

                        If GenDouble.Remainder(ValCnt, 1) = 0 Then

                            EndPnt = CrvObj.GetPointAtParameter(ValCnt)

                            ' A vertex equal to the last stored point is skipped, so a zero-length
                            ' segment adds nothing and BegPnt stays where it was.
                            If Not DeCurved.Item(DeCurved.Count - 1).IsEqualTo(EndPnt) Then
                                ' When the three points are collinear (an angle of 180 within
                                ' 0.0001), no arc is built, and the segment adds only its end
                                ' vertex.
                                If Not GenDouble.FuzzEqual(SupExtMath.Angle3P(MidPnt, BegPnt, EndPnt, True), 180.0, 0.0001) Then
                                    Using GeArc As CircularArc3d = New CircularArc3d(BegPnt, MidPnt, EndPnt)
                                        DeCurved.AddRange(ExtCircularArc.Points(GeArc, AppSupport.AppMidOrd).ToArray)
                                    End Using
                                End If
                                DeCurved.Add(EndPnt)
                                BegPnt = EndPnt
                            End If


                        Else

                            ' A straight segment gets MidPnt on its chord midpoint, which makes
                            ' the angle test above read 180 and skips the arc. A bulged segment
                            ' uses the curve's own half-parameter point.
                            If Pl.GetBulgeAt(Fix(ValCnt)).Equals(0) Then

                                EndPnt = CrvObj.GetPointAtParameter(ValCnt + 0.5)
                                MidPnt = SupExtPoint3d.HalfWayTo(BegPnt, EndPnt)

                            Else

                                MidPnt = CrvObj.GetPointAtParameter(ValCnt)

                            End If

                        End If

                    Next

                Else

                    For ValCnt As Double = CrvObj.StartParam To CrvObj.EndParam Step 1
                        DeCurved.Add(CrvObj.GetPointAtParameter(ValCnt))
                    Next

                End If

            Else

                For ValCnt As Double = CrvObj.StartParam To CrvObj.EndParam Step 1
                    DeCurved.Add(CrvObj.GetPointAtParameter(ValCnt))
                Next

            End If

            ' The end point is appended when the list doesn't already contain it, for example when
            ' the parameter loop stops short of EndParam.
            If Not DeCurved.Contains(CrvObj.EndPoint) Then
                DeCurved.Add(CrvObj.EndPoint)
            End If

        End If

    End Function
    ''' <summary>
    ''' Returns the curve's vertices plus extra points, so that plan gaps are split into nearly
    ''' equal parts of about TarDis. Added points are the points of CrvObj straight above or below
    ''' the flattened positions, so they keep CrvObj's elevations.
    ''' </summary>
    Public Function Densified(CrvObj As Curve, TarDis As Double) As List(Of Point3d)

        Densified = New List(Of Point3d)

        ' Spacing is measured on the flattened copy, so TarDis is a plan distance; the copy is
        ' disposed at the end.
        Dim CrvFlt As Curve = Flattened(CrvObj)

        ' The map is keyed by plan distance along CrvFlt and sorted, as the added points are; its
        ' vertex keys set the gaps to fill. The output order follows these keys, not the order of
        ' insertion.
        Dim ParDndLst As SortedDictionary(Of Double, Point3d) = New SortedDictionary(Of Double, Point3d)

        ' Only whole parameters are visited, so the map starts out holding just the vertices.
        For ParVal As Double = CrvFlt.StartParam To CrvFlt.EndParam

            Dim CrvDep As Double = CrvFlt.GetDistanceAtParameter(ParVal)
            ' CrvObj's point is the one seen from above the flattened point, as the two share no
            ' parameters where CrvFlt draws CrvObj's arcs as chords.
            Dim OrgPnt As Point3d = CrvObj.GetClosestPointTo(CrvFlt.GetPointAtParameter(ParVal), Vector3d.ZAxis, False)

            ' Vertices at the same distance, such as the ends of a zero-length segment, keep only
            ' the first.
            If Not ParDndLst.ContainsKey(CrvDep) Then : ParDndLst.Add(CrvDep, OrgPnt) : End If

        Next

        Dim ParNewLst As Dictionary(Of Double, Point3d) = New Dictionary(Of Double, Point3d)
        Dim ParLstNew As Double = Nothing
        ' -1 marks that no previous vertex distance exists yet, since distances along a curve are
        ' never negative.
        Dim ParLstOld As Double = -1

        For Each KvpVal As KeyValuePair(Of Double, Point3d) In ParDndLst
            If ParLstOld > -1 Then

                Dim KeyVal As Double = KvpVal.Key
                ' CInt rounds to the nearest whole number, with halves going to even. A 30 gap
                ' with TarDis 10 gives 3 parts, 25/10 gives 2, and anything under 5/10 gives 0,
                ' which leaves the gap whole.
                Dim KeyNum As Integer = CInt((KeyVal - ParLstOld) / TarDis)

                If KeyNum > 0 Then

                    Dim DisVal As Double = (KeyVal - ParLstOld) / KeyNum
                    Dim BegVal As Double = ParLstOld + DisVal
                    ' Ending 0.01 short of the next vertex keeps the step loop from adding a point
                    ' on that vertex. Example: a gap from 0 to 30 in steps of 10 adds points at 10
                    ' and 20 only.
                    Dim EndVal As Double = KeyVal - 0.01

                    For OfsVal As Double = BegVal To EndVal Step DisVal

                        ' Offsets at or past the flattened curve's plan length are skipped.
                        If OfsVal < Length2D(CrvFlt) Then

                            ParLstNew = CrvFlt.GetParameterAtDistance(OfsVal)
                            If Not ParNewLst.ContainsKey(OfsVal) Then : ParNewLst.Add(OfsVal, CrvObj.GetClosestPointTo(CrvFlt.GetPointAtParameter(ParLstNew), Vector3d.ZAxis, False)) : End If

                        End If

                    Next

                End If

            End If

            ParLstOld = KvpVal.Key

        Next

        ' New points are merged into the sorted map, so in the output they fall between the
        ' vertices they split.
        For Each KvpVal As KeyValuePair(Of Double, Point3d) In ParNewLst
            If Not ParDndLst.ContainsKey(KvpVal.Key) Then
                ParDndLst.Add(KvpVal.Key, KvpVal.Value)
            End If
        Next

        For Each KvpVal As KeyValuePair(Of Double, Point3d) In ParDndLst
            Densified.Add(KvpVal.Value)
        Next

        CrvFlt.Dispose()

    End Function
    ''' <summary>
    ''' Direction of travel near ChkPnt, as a SupExtMath.Azimuth. It is taken from ChkPnt to a point
    ''' SegFac parameter further along the curve. When the nearest point is within SegFac of
    ''' EndParam, it is taken instead from a point SegFac back to ChkPnt.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function DirectionAtPoint(CrvObj As Curve, ChkPnt As Point3d, Optional SegFac As Double = 0.01) As Double
        DirectionAtPoint = Double.NaN

        ' CrvObj is reassigned, so the rest of the function works on the flattened curve; the
        ' caller's variable is unaffected.
        If Not CrvObj.IsPlanar Then : CrvObj = Flattened(CrvObj) : End If

        Dim ClsPnt As Point3d = CrvObj.GetClosestPointTo(ChkPnt, Extend:=False)
        Dim ClsPar As Double = CrvObj.GetParameterAtPoint(ClsPnt)

        ' Near parameter 0, the sample is taken ahead of the nearest point.
        If GenDouble.FuzzEqual(ClsPar, 0, SegFac) Then

            Dim VarPar As Double = ClsPar + SegFac
            Dim VarPnt As Point3d = CrvObj.GetPointAtParameter(VarPar)

            DirectionAtPoint = SupExtMath.Azimuth(ChkPnt, VarPnt)

        ElseIf GenDouble.FuzzEqual(ClsPar, CrvObj.EndParam, SegFac) Then

            ' Near the end, a step forward would pass EndParam. The sample is taken behind
            ' instead, and the azimuth runs from it to ChkPnt to keep the same direction of
            ' travel.
            Dim VarPar As Double = ClsPar - SegFac
            Dim VarPnt As Point3d = CrvObj.GetPointAtParameter(VarPar)

            DirectionAtPoint = SupExtMath.Azimuth(VarPnt, ChkPnt)

        Else

            ' In the middle of the curve, the sample is taken ahead, as at the start.
            Dim VarPar = ClsPar + SegFac
            Dim VarPnt As Point3d = CrvObj.GetPointAtParameter(VarPar)

            DirectionAtPoint = SupExtMath.Azimuth(ChkPnt, VarPnt)

        End If

    End Function
    ''' <summary>
    ''' Tests each vertex of SecObj (its point at each whole parameter) against the polygon of
    ''' PriObj's vertices using SupExtPoint3d.Encloses. The per-vertex results are combined by
    ''' GenBoolean.AllTrue. Arcs on either curve are represented only by their end vertices.
    ''' </summary>
    Public Function Encloses(PriObj As Curve, SecObj As Curve) As Boolean

        Dim BolBull As List(Of Boolean) = New List(Of Boolean)

        Dim LstPri As List(Of Point3d) = Points(PriObj)
        Dim LstSec As List(Of Point3d) = Points(SecObj)

        For Each PntVal As Point3d In LstSec
            BolBull.Add(SupExtPoint3d.Encloses(LstPri, PntVal))
        Next

        Encloses = GenBoolean.AllTrue(BolBull)

    End Function
    ''' <summary>
    ''' Returns the Z of the curve point nearest ChkPnt in 3D, without extending the curve.
    ''' </summary>
    Public Function ElevationAtPoint(CrvObj As Curve, ChkPnt As Point3d) As Double

        Dim ClsPnt As Point3d = CrvObj.GetClosestPointTo(ChkPnt, Extend:=False)
        Dim ClsPar As Double = CrvObj.GetParameterAtPoint(ClsPnt)

        Return CrvObj.GetPointAtParameter(ClsPar).Z

    End Function
    ''' <summary>
    ''' Returns a new curve in the Z=0 plane. A FeatureLine is flattened through its BaseCurve. A
    ''' Polyline3d becomes a simple Polyline2d through its vertices; its segments are straight, so
    ''' nothing is lost. A curve with no depth is cloned and moved down. Any other curve is
    ''' projected onto the XY plane.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Flattened(CrvObj As Curve) As Curve

        Flattened = Nothing

        ' Branches are chosen by exact type name.
        Select Case CrvObj.GetType.Name
            Case "FeatureLine"

                Dim FltLin As FeatureLine = CrvObj
                Dim BasCrv As Curve = FltLin.BaseCurve
                Flattened = Flattened(BasCrv)

            Case "Polyline3d"

                ' Vertices are the points at whole parameters, passed to SupExtPoint3d.Flattened
                ' with an elevation of 0.
                Dim CrvLst As List(Of Point3d) = SupExtPoint3d.Flattened(Points(CrvObj), 0)
                Flattened = New Polyline2d(Poly2dType.SimplePoly, SupExtPntCollection.ToCollection(CrvLst), 0, CrvObj.Closed, 0, 0, Nothing)

            Case Else

                ' Zero depth in the extents means the curve is already horizontal, so only its
                ' elevation has to change.
                If SupExtExtents3d.Depth(CrvObj.GeometricExtents).Equals(0) Then

                    Flattened = CrvObj.Clone

                    ' The shift is minus the extents' lowest Z. Example: a flat curve at Z 12.5
                    ' moves by -12.5 to Z 0.
                    If Not CType(Flattened, Curve).StartPoint.Z = 0 Then : Dim ObjMov As Vector3d = New Vector3d(0, 0, -CrvObj.GeometricExtents.MinPoint.Z) : Flattened.TransformBy(Matrix3d.Displacement(ObjMov)) : End If

                Else

                    Dim VecVal As New Vector3d(0, 0, 1)
                    Dim OriPnt As New Point3d(0, 0, 0)
                    Dim PlnVal As New Plane(OriPnt, VecVal)

                    ' A Polyline is projected through a Polyline2d made by ConvertTo, which is
                    ' disposed once the projection exists.
                    If TypeOf (CrvObj) Is Polyline Then

                        Dim PlnCrv As Polyline = CrvObj
                        Using Pl2d As Polyline2d = PlnCrv.ConvertTo(False)
                            Flattened = Pl2d.GetProjectedCurve(PlnVal, VecVal)
                        End Using

                    Else

                        ' Other non-flat curves are projected orthogonally onto the XY plane.
                        Flattened = CrvObj.GetOrthoProjectedCurve(PlnVal)

                    End If

                End If

        End Select

    End Function
    ''' <summary>
    ''' Returns the slope between consecutive vertices (points at whole parameters), as
    ''' SupExtPoint3d.SlopeTo gives it, with one entry per segment. Coincident consecutive vertices
    ''' are skipped, so a zero-length segment adds no entry.
    ''' </summary>
    Public Function Grades(CrvObj As Curve) As List(Of Double)

        Grades = New List(Of Double)

        Dim PreVal As New Point3d(0, 0, 0)
        For ParVal As Double = CrvObj.StartParam To CrvObj.EndParam

            Dim CrvPnt As Point3d = CrvObj.GetPointAtParameter(ParVal)
            ' PreVal starts at the origin, so whether the first vertex is paired with that origin
            ' depends on what SupExtPoint3d.IsValid returns for it.
            If SupExtPoint3d.IsValid(PreVal) Then
                If Not CrvPnt.Equals(PreVal) Then : Grades.Add(SupExtPoint3d.SlopeTo(PreVal, CrvPnt)) : End If
            End If

            PreVal = CrvPnt

        Next

    End Function
    ''' <summary>
    ''' Plan length. When the extents' minimum and maximum Z are equal, the curve's own length is
    ''' returned; otherwise the length of its projection along Z. Example: a line from (0,0,0) to
    ''' (3,4,12) is 13 long, but its Length2D is 5.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Length2D(CrvObj As Curve) As Double

        Length2D = 0

        If CrvObj.GeometricExtents.MinPoint.Z = CrvObj.GeometricExtents.MaxPoint.Z Then
            Length2D = CrvObj.GetDistanceAtParameter(CrvObj.EndParam)
        Else
            Dim VecVal As New Vector3d(0, 0, 1)
            Dim OriPnt As New Point3d(0, 0, 0)
            Dim PlnVal As New Plane(OriPnt, VecVal)
            Using CrvPrj As Curve = CrvObj.GetProjectedCurve(PlnVal, VecVal)
                Length2D = CrvPrj.GetDistanceAtParameter(CrvPrj.EndParam)
            End Using
        End If

    End Function
    ''' <summary>
    ''' 3D length, read from the type's own length property for the four listed types; any other
    ''' curve returns 0.
    ''' </summary>
    Public Function Length3D(CrvObj As Curve) As Double

        Length3D = 0

        If TypeOf CrvObj Is Polyline Then
            Length3D = CType(CrvObj, Polyline).Length
        ElseIf TypeOf CrvObj Is Polyline2d Then
            Length3D = CType(CrvObj, Polyline2d).Length
        ElseIf TypeOf CrvObj Is Polyline3d Then
            Length3D = CType(CrvObj, Polyline3d).Length
        ElseIf TypeOf CrvObj Is FeatureLine Then
            Length3D = CType(CrvObj, FeatureLine).Length3D
        End If

    End Function
    ''' <summary>
    ''' Point at each half parameter 0.5, 1.5 and so on up to EndParam, which is halfway through
    ''' each segment's parameter range. A curve with EndParam below 0.5 gives an empty list.
    ''' </summary>
    Public Function MidPoints(CrvObj As Curve) As List(Of Point3d)

        MidPoints = New List(Of Point3d)

        For ValPar As Double = 0.5 To CrvObj.EndParam
            MidPoints.Add(CrvObj.GetPointAtParameter(ValPar))
        Next

    End Function
    ''' <summary>
    ''' Creates offset copies of a FeatureLine, Polyline or Polyline3d, adds them to the block that
    ''' owns CrvObj, and returns their ObjectIds; other types return an empty list. OfsHor is the
    ''' plan offset, and OfsVer is added to the elevations. A FloDir starting with "R" flips the
    ''' offset sign.
    ''' </summary>
    Public Function Offsets(CrvObj As Curve, FloDir As String, OfsHor As Double, OfsVer As Double) As List(Of ObjectId)

        Offsets = New List(Of ObjectId)

        Dim CrvDtb As Database = CrvObj.Database
        ' TopTransaction is Nothing when no transaction is open. The Polyline and Polyline3d
        ' branches add new objects through it.
        Dim TraVal As Transaction = CrvDtb.TransactionManager.TopTransaction

        ' Example: FloDir "Right" with OfsHor 5 passes -5 to GetOffsetCurves.
        Dim CrvOff As Double = IIf(FloDir.StartsWith("R"), GenDouble.Inverted(OfsHor), OfsHor)
        Dim CrvTyp As String = GenStrings.SplitLast(CrvObj.GetType.Name, "")

        If CrvTyp = "FeatureLine" Then

            Dim FltLin As FeatureLine = CrvObj
            ' The feature line is turned into a lightweight polyline. That polyline is committed
            ' to the owner block in its own transaction, offset, and erased at the end.
            Dim PolLin As Polyline = CivFeature.ToPolyline(FltLin)
            Dim LstDat As List(Of Vertex3d) = GenFigures.GetData(FltLin)
            ' The feature line's vertices with their elevations, used to give each offset vertex a
            ' height.
            Dim LstPnt As List(Of Point3d) = Vertex3dList.Points(LstDat)

            Using CrvTrn As Transaction = CrvDtb.TransactionManager.StartTransaction
                Dim CrvBtr As BlockTableRecord = CrvObj.BlockId.GetObject(OpenMode.ForWrite)
                CrvBtr.AppendEntity(PolLin)
                CrvTrn.AddNewlyCreatedDBObject(PolLin, True)
                CrvTrn.Commit()
            End Using

            Dim CrvCol As DBObjectCollection = PolLin.GetOffsetCurves(CrvOff)

            If CrvCol.Count > 0 Then

                Using CrvTrn As Transaction = CrvDtb.TransactionManager.StartTransaction

                    Dim CrvBtr As BlockTableRecord = CrvObj.BlockId.GetObject(OpenMode.ForWrite)

                    For Each itmDbs As DBObject In CrvCol

                        Dim itmLwn As Polyline = itmDbs
                        itmLwn.SetPropertiesFrom(FltLin)
                        CrvBtr.AppendEntity(itmLwn)
                        CrvTrn.AddNewlyCreatedDBObject(itmLwn, True)

                        Dim LstElv As List(Of Double) = New List(Of Double)

                        ' Each offset vertex takes the elevation of the source vertex whose plan
                        ' distance from it is closest to OfsHor, plus OfsVer. Example: with OfsHor
                        ' 5, source vertices 4.9 and 7 away differ by 0.1 and 2, so the first
                        ' vertex's Z plus OfsVer is used.
                        For Each VtxVal As Integer In GenInteger.Loop_To(0, itmLwn.NumberOfVertices - 1)

                            Dim VtxPnt As Point3d = itmLwn.GetPoint3dAt(VtxVal)

                            Dim ClsDis As Double = Double.MaxValue
                            Dim ClsElv As Double
                            Dim VaxDis As Double
                            Dim VaxOff As Double

                            For Each VtxPK As Integer In GenInteger.Loop_To(0, LstPnt.Count - 1)
                                VaxDis = SupExtMath.Distance(VtxPnt, LstPnt.Item(VtxPK), True)
                                VaxOff = Abs(VaxDis - OfsHor)
                                If VaxOff < ClsDis Then
                                    ClsElv = LstPnt.Item(VtxPK).Z + OfsVer
                                    ClsDis = VaxOff
                                End If
                            Next

                            LstElv.Add(ClsElv)

                        Next

                        ' A closed feature line repeats its start as its last point, which takes the start's elevation.
                        If itmLwn.Closed Then LstElv.Add(LstElv.Item(0))

                        ' The offset polyline becomes a feature line in the source's site and
                        ' style, and its elevations are then set from LstElv in vertex order.
                        Dim CrvIds As ObjectId = CivFeature.FeatureAdd(itmLwn.ObjectId, CivFeature.SiteName(FltLin), FltLin.StyleName, Nothing)
                        Dim CrvLin As FeatureLine = CrvIds.GetObject(OpenMode.ForWrite)

                        CivFeature.SetElevations(CrvLin, LstElv)

                        Offsets.Add(CrvIds)

                        itmDbs.Dispose()

                    Next

                    CrvTrn.Commit()

                End Using

            End If

            ' The temporary polyline is erased whether or not any offsets were made.
            PolLin.Erase()

        ElseIf CrvTyp = "Polyline" Then

            ' Offsets in this branch join the caller's transaction instead of a new one, and
            ' OfsVer moves each whole offset curve vertically.
            Dim CrvCol As DBObjectCollection = CrvObj.GetOffsetCurves(CrvOff)
            Dim CrvBtr As BlockTableRecord = CrvObj.BlockId.GetObject(OpenMode.ForWrite)

            For Each CrvDat As DBObject In CrvCol

                CrvBtr.AppendEntity(CrvDat)
                TraVal.AddNewlyCreatedDBObject(CrvDat, True)

                Dim CrvTmp As Autodesk.AutoCAD.DatabaseServices.Entity = CrvDat.ObjectId.GetObject(OpenMode.ForWrite)

                If Not OfsVer.Equals(0) Then

                    Dim CrvMov As Vector3d = New Vector3d(0, 0, OfsVer)
                    CrvTmp.TransformBy(Matrix3d.Displacement(CrvMov))

                End If

                Offsets.Add(CrvDat.ObjectId)

            Next

        ElseIf CrvTyp = "Polyline3d" Then

            ' The 3D polyline's vertices are laid out in plan in a temporary lightweight polyline
            ' and offset there. Each offset vertex then gets an elevation chosen as in the
            ' feature-line branch, and the result is rebuilt as a simple Polyline3d.
            Dim Pol3d As New DBObjectCollection
            Dim LstPnt As List(Of Point3d) = Points(CrvObj)

            Using PolObj As Polyline = New Polyline(LstPnt.Count)

                For PntVal As Integer = 0 To LstPnt.Count - 1
                    PolObj.AddVertexAt(PntVal, SupExtPoint3d.To2D(LstPnt(PntVal)), 0, 0, 0)
                Next

                PolObj.Closed = CrvObj.Closed
                ' The offset curves are produced before the temporary polyline is disposed.
                Pol3d = PolObj.GetOffsetCurves(CrvOff)

            End Using

            If Pol3d.Count > 0 Then

                Using CrvTrn As Transaction = CrvDtb.TransactionManager.StartTransaction

                    Dim CrvBtr As BlockTableRecord = CrvTrn.GetObject(CrvObj.BlockId, OpenMode.ForWrite)

                    For Each PolVal As DBObject In Pol3d

                        Dim PolObj As Polyline = PolVal

                        Dim TarPnt As New Point3d
                        Dim TarHgt As Double
                        Dim PolPnt As New Point3d
                        Dim PolDis As Double
                        Dim PolOfs As Double

                        Dim LstPol As List(Of Point3d) = New List(Of Point3d)

                        For PolPK As Integer = 0 To PolObj.NumberOfVertices - 1

                            TarPnt = PolObj.GetPoint3dAt(PolPK)
                            TarHgt = Double.MaxValue

                            For LstVal As Integer = 0 To LstPnt.Count - 1

                                PolDis = SupExtMath.Distance(TarPnt, LstPnt.Item(LstVal), True)
                                PolOfs = Abs(PolDis - OfsHor)

                                If PolOfs < TarHgt Then
                                    SupExtPoint3d.SetElevAbsolute(TarPnt, LstPnt.Item(LstVal).Z + OfsVer)
                                    TarHgt = PolOfs
                                End If

                            Next

                            LstPol.Add(TarPnt)

                        Next

                        ' The new Polyline3d takes its properties from CrvObj. It is added through
                        ' the caller's top transaction while the local CrvTrn is open, and CrvTrn
                        ' commits after all offsets are added.
                        Using Pl3d As Polyline3d = New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(LstPol), CrvObj.Closed)
                            Pl3d.SetDatabaseDefaults()
                            Pl3d.SetPropertiesFrom(CrvObj)
                            CrvBtr.AppendEntity(Pl3d)
                            TraVal.AddNewlyCreatedDBObject(Pl3d, True)
                            Offsets.Add(Pl3d.ObjectId)
                        End Using

                        PolVal.Dispose()

                    Next

                    CrvTrn.Commit()

                End Using

            End If

        End If

    End Function
    ''' <summary>
    ''' Point at distance DisVal from the start. With Use3D False, a non-planar curve is flattened
    ''' first, so DisVal is a plan distance. Distances within 0.005 of 0 or of the total length snap
    ''' to the exact start or end point. Example: on a curve 100 long, DisVal 99.996 returns
    ''' EndPoint. Any exception leaves the NaN point.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function PointAtDist(CrvObj As Curve, DisVal As Double, Optional Use3D As Boolean = True) As Point3d

        PointAtDist = New Point3d(Double.NaN, Double.NaN, Double.NaN)

        If Use3D = False And Not CrvObj.IsPlanar Then
            CrvObj = Flattened(CrvObj)
        End If

        Try
            Dim TarDis As Double = CrvObj.GetDistanceAtParameter(CrvObj.EndParam)
            If GenDouble.FuzzEqual(DisVal, 0, 0.005) Then
                PointAtDist = CrvObj.StartPoint
            ElseIf GenDouble.FuzzEqual(DisVal, TarDis, 0.005) Then
                PointAtDist = CrvObj.EndPoint
            Else
                PointAtDist = CrvObj.GetPointAtDist(DisVal)
            End If
        Catch Exc As System.Exception

        End Try

    End Function
    ''' <summary>
    ''' Returns one point per distance, in list order, with no snapping or flattening. Exceptions
    ''' from GetPointAtDist are not caught here.
    ''' </summary>
    Public Function PointsAtDist(CrvObj As Curve, DisLst As List(Of Double)) As List(Of Point3d)

        PointsAtDist = New List(Of Point3d)

        For Each DisVal As Double In DisLst
            PointsAtDist.Add(CrvObj.GetPointAtDist(DisVal))
        Next

    End Function
    ''' <summary>
    ''' PerVal within 0.001 of 0 returns the start, and within 0.001 of 100 the end. Any other value
    ''' multiplies the total length directly: on a curve 200 long, PerVal 0.25 gives the point at
    ''' distance 50. Any exception leaves the NaN point.
    ''' </summary>
    Public Function PointAtPerc(CrvObj As Curve, PerVal As Double, Optional Use3D As Boolean = True) As Point3d

        PointAtPerc = New Point3d(Double.NaN, Double.NaN, Double.NaN)

        If Use3D = False And Not CrvObj.IsPlanar Then
            CrvObj = Flattened(CrvObj)
        End If

        Try
            Dim TarDis As Double = CrvObj.GetDistanceAtParameter(CrvObj.EndParam)
            If GenDouble.FuzzEqual(PerVal, 0, 0.001) Then
                PointAtPerc = CrvObj.StartPoint
            ElseIf GenDouble.FuzzEqual(PerVal, 100, 0.001) Then
                PointAtPerc = CrvObj.EndPoint
            Else
                Dim TarVal As Double = TarDis * PerVal
                PointAtPerc = CrvObj.GetPointAtDist(TarVal)
            End If
        Catch Exc As System.Exception

        End Try

    End Function
    ''' <summary>
    ''' Station and offset of OfsPnt against the flattened curve. DisRes is the plan distance along
    ''' the curve to the nearest point. OfsRes is the distance from that point to OfsPnt, signed by
    ''' the side OfsPnt is on. Returns True once both are set.
    ''' </summary>
    Public Function PointDistOffset(CrvObj As Curve, OfsPnt As Point3d, ByRef DisRes As Double, ByRef OfsRes As Double) As Boolean

        PointDistOffset = False

        Using CrvFlt As Curve = Flattened(CrvObj)

            Dim ClsPnt As Point3d = CrvFlt.GetClosestPointTo(SupExtPoint3d.Flattened(OfsPnt, 0), Extend:=False)
            Dim ClsPar As Double = CrvFlt.GetParameterAtPoint(ClsPnt)

            DisRes = CrvFlt.GetDistanceAtParameter(ClsPar)
            OfsRes = SupExtMath.Distance(ClsPnt, OfsPnt)

            Dim ClsSid As Integer

            ' The side test needs a second point on the curve: 0.1 parameter behind the nearest
            ' point, or ahead of it when the nearest point is within 0.1 of parameter 0. The test
            ' point then lies on opposite sides in the two cases, so the sign rule flips too, and
            ' the same side of the curve gets the same sign either way.
            If ClsPar > 0.1 Then

                Dim TstPar As Double = ClsPar - 0.1
                Dim TstPnt As Point3d = CrvFlt.GetPointAtParameter(TstPar)

                ClsSid = SupExtPoint3d.WhichSide(OfsPnt, ClsPnt, TstPnt)
                If ClsSid > 0 Then
                    OfsRes = -OfsRes
                End If

            Else

                Dim TstPar As Double = ClsPar + 0.1
                Dim TstPnt As Point3d = CrvFlt.GetPointAtParameter(TstPar)

                ClsSid = SupExtPoint3d.WhichSide(OfsPnt, ClsPnt, TstPnt)
                If ClsSid < 0 Then
                    OfsRes = -OfsRes
                End If

            End If

            PointDistOffset = True

        End Using

    End Function
    ''' <summary>
    ''' Vertex list: the point at every whole parameter, stepping by 1 from StartParam up to
    ''' EndParam. Arcs contribute only their ends.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Points(CrvObj As Curve) As List(Of Point3d)

        Points = New List(Of Point3d)

        For ParVal As Double = CrvObj.StartParam To CrvObj.EndParam
            Points.Add(CrvObj.GetPointAtParameter(ParVal))
        Next

    End Function
    ''' <summary>
    ''' Parameter of the curve point nearest ChkPnt, searched without extending the curve. When the
    ''' curve's vertices aren't flat by SupExtPoint3d.IsFlat, the search runs on the projection onto
    ''' the XY plane, matching by plan position. The integer part of the result is the index of the
    ''' segment's start vertex.
    ''' </summary>
    Public Function Segment(CrvObj As Curve, ChkPnt As Point3d) As Double

        Dim ClsPnt As Point3d = Nothing
        Dim ClsVal As Double = Nothing

        Dim CrvExt As Extents3d = CrvObj.GeometricExtents
        Dim MinPnt As Point3d = CrvExt.MinPoint
        Dim MinZol As Double = MinPnt.Z

        If Not MinZol.Equals(CrvObj.GeometricExtents.MaxPoint.Z) Then

            Dim VecPrj As New Vector3d(0, 0, 1)
            Dim OriPnt As New Point3d(0, 0, 0)

            Dim PntLst As List(Of Point3d) = Points(CrvObj)

            If Not SupExtPoint3d.IsFlat(PntLst, -1) Then
                Using PlnObj As Plane = New Plane(OriPnt, VecPrj)
                    Using CrvPrj As Curve = CrvObj.GetProjectedCurve(PlnObj, VecPrj)
                        ' The clone outlives both Using blocks, and CrvObj refers to it from here
                        ' on.
                        CrvObj = CrvPrj.Clone
                    End Using
                End Using
            End If

        End If

        ClsPnt = CrvObj.GetClosestPointTo(ChkPnt, Extend:=False)
        ClsVal = CrvObj.GetParameterAtPoint(ClsPnt)

        Return ClsVal

    End Function
    ''' <summary>
    ''' Returns four vertex indices around ChkPnt's nearest point: the vertex before the segment,
    ''' the segment's start (Floor), its end (Ceiling), and the vertex after. -1 marks a neighbour
    ''' beyond the end of an open curve, and closed curves wrap around. Examples: an open curve with
    ''' EndParam 4 gives {1,2,3,4} for parameter 2.3 and {-1,0,1,2} for 0.4. A closed one with
    ''' EndParam 4 gives {2,3,0,1} for 3.5.
    ''' </summary>
    Public Function SegmentKeys(CrvObj As Curve, ChkPnt As Point3d) As List(Of Integer)

        SegmentKeys = New List(Of Integer)

        Dim ClsVal As Double = Segment(CrvObj, ChkPnt)
        Dim IntMin As Integer
        Dim IntMax As Integer
        Dim IntKe1 As Integer
        Dim IntKe2 As Integer

        Dim CrvEnd As Integer = 0

        ' On a closed curve, the last parameter repeats vertex 0, so the highest vertex index is
        ' EndParam - 1.
        If Not SupExtEntity.IsClosed(CrvObj) Then
            CrvEnd = GenDouble.ToInteger(CrvObj.EndParam)
        Else
            CrvEnd = GenDouble.ToInteger(GenDouble.Subtract(CrvObj.EndParam, 1))
        End If

        IntMin = Math.Floor(ClsVal)
        ' When the nearest point is exactly on a vertex, Floor and Ceiling are equal, so both
        ' middle entries name that vertex.
        IntMax = Math.Ceiling(ClsVal)

        ' An end index past the last vertex wraps to vertex 0.
        If IntMax > CrvEnd Then
            IntMax = 0
        End If

        If IntMin = 0 And Not CrvObj.Closed Then
            IntKe1 = -1
        ElseIf IntMin = 0 And CrvObj.Closed Then
            IntKe1 = CrvEnd
        Else
            IntKe1 = IntMin - 1
        End If

        If IntMax = CrvEnd And Not SupExtEntity.IsClosed(CrvObj) Then
            IntKe2 = -1
        ElseIf IntMax = CrvEnd And SupExtEntity.IsClosed(CrvObj) Then
            IntKe2 = 0
        Else
            IntKe2 = IntMax + 1
        End If

        SegmentKeys = New List(Of Integer)(New Integer() {IntKe1, IntMin, IntMax, IntKe2})

    End Function
    ''' <summary>
    ''' Builds a lightweight polyline, not added to any database, from the curve's points at whole
    ''' parameters counted from 0. Each segment gets a bulge worked out from its half-parameter
    ''' point.
    ''' </summary>
    Public Function ToPolyline(CrvObj As Curve) As Polyline

        Dim LstPnt As List(Of Point3d) = New List(Of Point3d)
        Dim LstBul As List(Of Double) = New List(Of Double)

        For PntVal As Double = 0 To CrvObj.EndParam
            LstPnt.Add(CrvObj.GetPointAtParameter(PntVal))
        Next

        For SegVal As Double = 0.5 To CrvObj.EndParam

            Dim BulFct As Double = 0

            Dim BegPnt As Point3d = LstPnt(Fix(SegVal) + 0)
            Dim EndPnt As Point3d = LstPnt(Fix(SegVal) + 1)

            Dim HalPnt As Point3d = SupExtPoint3d.HalfWayTo(BegPnt, EndPnt)
            Dim MidPnt As Point3d = CrvObj.GetPointAtParameter(SegVal)

            Dim CrvLin As Boolean = SupExtMath.PntEqual(HalPnt, MidPnt, True, 0.00000001)

            If Not CrvLin Then

                Dim DirDis As Double = SupExtMath.Distance(BegPnt, EndPnt)
                Dim DirOfs As Double = SupExtMath.Distance(HalPnt, MidPnt)

                ' The sagitta divided by half the chord. This equals the standard bulge
                ' tan(angle/4) when the half-parameter point is the arc's middle. Example: a chord
                ' of 10 with the half point 2.5 off the chord's midpoint gives 2.5/5 = 0.5.
                BulFct = DirOfs / (DirDis * 0.5)

                ' The bulge sign follows which side of the chord the half point lies on, as
                ' SupExtPoint3d.WhichSide reports it.
                If SupExtPoint3d.WhichSide(MidPnt, BegPnt, EndPnt) < 0 Then
                    BulFct = GenDouble.Inverted(BulFct)
                End If

            End If

            LstBul.Add(BulFct)

        Next

        ' The last vertex has no following segment, so it gets bulge 0; this also makes LstBul as
        ' long as LstPnt for the vertex loop below.
        LstBul.Add(0)

        ToPolyline = New Polyline(LstPnt.Count)
        ' Layer and other entity properties are copied from the source curve.
        ToPolyline.SetPropertiesFrom(CrvObj)

        For PltVal As Integer = 0 To LstPnt.Count - 1
            ToPolyline.AddVertexAt(PltVal, SupExtPoint3d.To2D(LstPnt(PltVal)), LstBul(PltVal), 0, 0)
        Next

        ToPolyline.Closed = CrvObj.Closed

    End Function

End Module
