' Converts AutoCAD and Civil 3D curve entities to and from one neutral vertex list, where each
' Vertex3d carries a point, a bulge for the segment that starts there and a flag, and builds
' figure statistics and edits on that list. GetData reads an entity by its runtime class name, and
' SetData and SetElevList write a list back the same way. FigOrigin, FigReverse and FigStraighten
' read with GetData, reshape the list and hand it to SetData. GetProperties turns the list into
' lengths, grades, slopes, ratios and elevation figures, while FigClose, FigGapMinMax and
' FigSegMinMax act on an ObjectId. Several methods take the database's top transaction or open
' objects through ObjectId.GetObject, so callers need a transaction running.
Imports Autodesk.Aec.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports System.Runtime.InteropServices

Public Module GenFigures

    ''' <summary>
    ''' 3D polylines have no arc segments of their own, so bulges are kept as extended data under
    ''' this name. SetData stamps the polyline with a marker record and each vertex with a real
    ''' value, and GetData reads them back only when the polyline carries that marker.
    ''' </summary>
    Private Const BulApp As String = "Bulge"    '> The extended data application name for arc bulges.

    '--  New figures in Civil3D 2015
    Public Const FigSupObj As String = "ARC,AECC_AUTO_CORRIDOR_FEATURE_LINE,AECC_CATCHMENT,AECC_FEATURE_LINE,AECC_SVFIGURE,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"

    '----------------------------------------------------------------------------------------------------------------------------------

    '>  Extract the coordinates list from the object depending on the object's nature.
    '>----------------------------------------------------------------------------------------------------------------------------------
    Public Function GetData(ByVal PrcEnt As Autodesk.AutoCAD.DatabaseServices.Entity) As List(Of Vertex3d)

        ' Dispatch is on the exact .NET class name, so any type not listed here yields an empty
        ' list, including classes derived from the listed ones. Feature lines, survey figures and
        ' splines store no bulges, so for them each segment's bulge is estimated from how far the
        ' curve's middle sits off the chord. Every bulge is stored on the vertex that starts its
        ' segment.
        Dim FcsVrt = New List(Of Vertex3d)
        Select Case PrcEnt.GetType.Name

            Case "Arc"

                With CType(PrcEnt, Arc)

                    ' Only the start vertex carries the arc's bulge; the end vertex keeps the
                    ' default, in line with the rule that a bulge describes the segment leaving
                    ' its vertex.
                    FcsVrt.Add(New Vertex3d(.StartPoint, SupExtArc.Bulge(CType(PrcEnt, Arc))))
                    FcsVrt.Add(New Vertex3d(.EndPoint))

                End With

            Case "Catchment"

                With CType(PrcEnt, Catchment)

                    ' A catchment is read through its 3D boundary polyline, and only positions are
                    ' taken from it.
                    For Each Pnt In SupExtPntCollection.ToList3D(CivCommon.BoundaryPolyline3D(CType(PrcEnt, Catchment)))

                        FcsVrt.Add(New Vertex3d(Pnt))

                    Next
                End With

            Case "Face"

                With CType(PrcEnt, Face)

                    ' Duplicate corners of the face collapse to one point each. SetElevList relies
                    ' on this same list and order to map elevations back to corners.
                    For Each PntVex In SupExtFace.UniquePoints(CType(PrcEnt, Face))

                        FcsVrt.Add(New Vertex3d(PntVex))

                    Next
                End With

            Case "FeatureLine", "AutoFeatureLine", "AutoCorridorFeatureLine"

                With CType(PrcEnt, FeatureLine)

                    ' An EndParam of zero gives no segment to sample, and the list stays empty.
                    If .EndParam > 0 Then

                        ' Stepping by one from 0 takes a sample at each whole parameter. On a
                        ' closed line the last sample, at EndParam, lands back on the start point.
                        For Sta As Double = 0 To .EndParam

                            FcsVrt.Add(New Vertex3d(.GetPointAtParameter(Sta)))

                        Next

                        Dim H1 As Double
                        Dim J = 0

                        ' Each half parameter (0.5, 1.5 and so on) is taken as the middle of the
                        ' segment from vertex Fix(Sta) to the next. If the curve there is off the
                        ' chord midpoint by more than 1e-8, the bulge is that offset divided by
                        ' half the chord. For example, a chord of 10 with the curve 2.5 off its
                        ' middle gives 2.5 / 5 = 0.5.
                        For Sta As Double = 0.5 To .EndParam

                            Dim Bul As Double = 0
                            Dim Pln1 As Point3d = FcsVrt(Fix(Sta) + 0).Point
                            Dim Pln2 As Point3d = FcsVrt(Fix(Sta) + 1).Point
                            Dim HPnt As Point3d = SupExtPoint3d.HalfWayTo(Pln1, Pln2)
                            Dim CPnt As Point3d = .GetPointAtParameter(Sta)

                            If Not SupExtMath.PntEqual(HPnt, CPnt, False, 0.00000001) Then

                                Dim H0 As Double
                                H0 = SupExtMath.Distance(Pln1, Pln2, False)
                                H1 = SupExtMath.Distance(HPnt, CPnt, False)
                                Bul = H1 / (H0 * 0.5)
                                ' When the curve's middle lies on the negative side of the chord
                                ' (WhichSide < 0), the bulge is passed through GenDouble.Inverted,
                                ' so the two turning directions give distinct values.
                                If SupExtPoint3d.WhichSide(CPnt, Pln1, Pln2) < 0 Then Bul = DotNetSupp.GenDouble.Inverted(Bul)

                            End If
                            ' J counts segments in step with Sta, so each bulge lands on the
                            ' segment's first vertex and the final vertex keeps 0.
                            FcsVrt(J).Bulge = Bul
                            J += 1

                        Next

                        ' Dropping the repeated start point leaves one vertex per corner. The
                        ' closing segment is then implied by the closed flag, and its bulge sits
                        ' on the last remaining vertex.
                        If .Closed Then FcsVrt.RemoveAt(FcsVrt.Count - 1)
                    End If
                End With

            Case "Mline"

                With CType(PrcEnt, Mline)

                    ' Only vertex positions are taken from a multiline.
                    For Sgm = 0 To .NumberOfVertices - 1

                        FcsVrt.Add(New Vertex3d(.VertexAt(Sgm)))

                    Next
                End With

            Case "Line"

                With CType(PrcEnt, Line)

                    FcsVrt.Add(New Vertex3d(.StartPoint))
                    FcsVrt.Add(New Vertex3d(.EndPoint))

                End With

            Case "Polyline"

                With CType(PrcEnt, Polyline)

                    For Vex = 0 To .NumberOfVertices - 1

                        FcsVrt.Add(New Vertex3d(.GetPoint3dAt(Vex), .GetBulgeAt(Vex)))

                    Next
                End With

            Case "Polyline2d"

                With CType(PrcEnt, Polyline2d)

                    ' Each enumerated item is a vertex ObjectId, opened through GetObject, which
                    ' needs an active transaction. Erased vertices are skipped, and only the
                    ' position of each vertex is read.
                    For Each ByVex In CType(PrcEnt, Polyline2d)

                        Dim VexId As ObjectId = CType(ByVex, ObjectId)

                        If Not VexId.IsErased Then

                            Dim Ver2d As Vertex2d = CType(VexId.GetObject(OpenMode.ForRead), Vertex2d)

                            FcsVrt.Add(New Vertex3d(Ver2d.Position))

                        End If
                    Next
                End With

            Case "Polyline3d"

                Dim Pl3HasDat As Boolean = False
                Dim Pl3Ent As Polyline3d = CType(PrcEnt, Polyline3d)

                With Pl3Ent

                    ' Bulge data counts only if the polyline's own xdata holds the marker
                    ' application with at least one item. The vertices are then read one by one
                    ' for their stored bulges.
                    If SupExtEntity.XdataNames(Pl3Ent).Contains(BulApp) Then

                        Dim BulDat As Array = .GetXDataForApplication(BulApp).AsArray()
                        Pl3HasDat = (BulDat.Length > 0)

                    End If

                    ' A simple polyline with no stored bulges is sampled at each whole parameter.
                    If .PolyType = Poly3dType.SimplePoly AndAlso Not Pl3HasDat Then

                        For Sta As Double = 0 To .EndParam
                            '-----------
                            Dim Stn As Double = Sta
                            ' The first and last samples are moved 1e-8 inside the parameter
                            ' range, so GetPointAtParameter is never asked for the exact ends.
                            If Stn.Equals(0) Then
                                Stn += 0.00000001
                            ElseIf Stn.Equals(.EndParam) Then
                                Stn -= 0.00000001
                            End If
                            '------------------------------------------------------
                            FcsVrt.Add(New Vertex3d(.GetPointAtParameter(Stn)))
                        Next

                    Else

                        ' Vertex objects are opened in the caller's top transaction when there is
                        ' one. Otherwise a transaction is started here and ExtErs records that
                        ' this method owns it, so the Finally block disposes only that transaction
                        ' and never the caller's.
                        Dim ExtErs As Boolean = False
                        Dim ExtTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.TopTransaction

                        If ExtTrn Is Nothing Then
                            ExtTrn = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            ExtErs = True
                        End If

                        Try
                        For Each PcbVex As ObjectId In Pl3Ent

                            If Not PcbVex.IsErased Then

                                Dim BulVal As Double = 0
                                Dim Pl3Vex As PolylineVertex3d = CType(ExtTrn.GetObject(PcbVex, OpenMode.ForRead), PolylineVertex3d)
                                ' Spline-fit and curve-fit 3D polylines list control vertices
                                ' alongside the generated ones. VtxFlg stores 0 for a control
                                ' vertex and 1 for any other, keeping that distinction in the
                                ' list.
                                Dim VtxFlg As Integer = CInt(IIf(Pl3Vex.VertexType = Vertex3dType.ControlVertex, 0, 1))

                                Dim VtxBuf As ResultBuffer = Nothing
                                ' Vertex xdata is looked up only when the polyline carries the
                                ' marker, and a vertex without it keeps bulge 0.
                                If Pl3HasDat Then VtxBuf = Pl3Vex.GetXDataForApplication(BulApp)

                                If VtxBuf IsNot Nothing Then

                                    Dim VtxDat As Array = VtxBuf.AsArray()

                                    ' Item 0 of the buffer is the application name record (code
                                    ' 1001), so item 1 is the real value that SetData writes for
                                    ' the vertex.
                                    BulVal = CDbl(CType(VtxDat(1), TypedValue).Value)

                                End If
                                FcsVrt.Add(New Vertex3d(Pl3Vex.Position, BulVal, VtxFlg))

                            End If
                        Next

                        Finally
                            If ExtErs Then ExtTrn.Dispose()
                        End Try

                    End If
                End With

            Case "Spline"

                With CType(PrcEnt, Spline)

                    ' Fit points are used when the spline has them; otherwise the control points
                    ' are taken.
                    If .HasFitData Then

                        For Vex = 0 To .NumFitPoints - 1

                            FcsVrt.Add(New Vertex3d(.GetFitPointAt(Vex)))

                        Next
                    Else

                        For Vex = 0 To .NumControlPoints - 1

                            FcsVrt.Add(New Vertex3d(.GetControlPointAt(Vex)))

                        Next
                    End If

                    ' Each consecutive pair is treated as one arc. The spline parameter halfway
                    ' between the two points' parameters gives the curve's middle, and the bulge
                    ' is its distance from the chord midpoint over half the chord. For example,
                    ' points 8 apart with the middle 1 off the chord give 1 / 4 = 0.25. There is
                    ' no tolerance check here, so any offset, however small, becomes the bulge.
                    For Vex = 0 To FcsVrt.Count - 2

                        Dim Pn1 As Point3d = FcsVrt(Vex + 0).Point
                        Dim Pn1St As Double = .GetParameterAtPoint(Pn1)
                        Dim Pn2 As Point3d = FcsVrt(Vex + 1).Point
                        Dim Pn2St As Double = .GetParameterAtPoint(Pn2)
                        Dim SpSta As Double = (Pn1St + Pn2St) * 0.5
                        Dim Blge As Double
                        Dim H1 As Double
                        Dim Hpn As Point3d = SupExtPoint3d.HalfWayTo(Pn1, Pn2)
                        Dim Spn As Point3d = .GetPointAtParameter(SpSta)
                        Dim H0 As Double = SupExtMath.Distance(Pn1, Pn2, False)
                        H1 = SupExtMath.Distance(Hpn, Spn, False)
                        Blge = H1 / (H0 * 0.5)

                        ' The side rule is the same as for feature lines: a middle on the negative
                        ' side of the chord sends the bulge through GenDouble.Inverted.
                        If SupExtPoint3d.WhichSide(Spn, Pn1, Pn2) < 0 Then Blge = DotNetSupp.GenDouble.Inverted(Blge)

                        FcsVrt(Vex).Bulge = Blge

                    Next
                End With

            Case "SurveyFigure"

                With CType(PrcEnt, SurveyFigure)

                    ' Survey figures are read exactly as feature lines are: a vertex at each whole
                    ' parameter, a bulge estimated at each half parameter, and the repeated start
                    ' point dropped when the figure is closed.
                    If .EndParam > 0 Then

                        For Sta As Double = 0 To .EndParam

                            FcsVrt.Add(New Vertex3d(.GetPointAtParameter(Sta)))

                        Next

                        Dim H1 As Double
                        Dim J = 0

                        For Sta As Double = 0.5 To .EndParam

                            Dim Bul As Double = 0
                            Dim Pln1 As Point3d = FcsVrt(Fix(Sta) + 0).Point
                            Dim Pln2 As Point3d = FcsVrt(Fix(Sta) + 1).Point
                            Dim HPnt As Point3d = SupExtPoint3d.HalfWayTo(Pln1, Pln2)
                            Dim CPnt As Point3d = .GetPointAtParameter(Sta)

                            If Not SupExtMath.PntEqual(HPnt, CPnt, False, 0.00000001) Then

                                Dim H0 As Double
                                H0 = SupExtMath.Distance(Pln1, Pln2, False)
                                H1 = SupExtMath.Distance(HPnt, CPnt, False)
                                Bul = H1 / (H0 * 0.5)
                                If SupExtPoint3d.WhichSide(CPnt, Pln1, Pln2) < 0 Then Bul = DotNetSupp.GenDouble.Inverted(Bul)

                            End If
                            FcsVrt(J).Bulge = Bul
                            J += 1

                        Next

                        If .Closed Then FcsVrt.RemoveAt(FcsVrt.Count - 1)
                    End If
                End With

        End Select

        ' An entity of any other class name returns the empty list created at the start.
        Return FcsVrt

    End Function

    '----------------------------------------------------------------------------------------------------------------------------------

    '>  Define the figure's name and the figure's description based on the named object's class.
    '>----------------------------------------------------------------------------------------------------------------------------------
    Public Function GetNameDesc(ByVal ChkEnt As Autodesk.AutoCAD.DatabaseServices.Entity) As DotNetSupp.GenStrings.StringPair
        ' The default name is the object's handle in hexadecimal with an empty description, kept
        ' when no case matches and no usable extended data is found. This switch uses the class
        ' name of the ObjectId, not the .NET type name used elsewhere in this module.
        Dim FgrNam As New DotNetSupp.GenStrings.StringPair(ChkEnt.ObjectId.Handle.Value.ToString("X"), "")

        Select Case ChkEnt.ObjectId.ObjectClass.Name

            Case "AeccDbAlignment"

                With CType(ChkEnt, Alignment)

                    FgrNam = New DotNetSupp.GenStrings.StringPair(.Name, .Description)

                End With

            Case "AeccDbCatchmentArea"

                With CType(ChkEnt, Catchment)

                    FgrNam = New DotNetSupp.GenStrings.StringPair(.Name, .Description)

                End With

            Case "AeccDbSvFigure"

                With CType(ChkEnt, SurveyFigure)

                    FgrNam = New DotNetSupp.GenStrings.StringPair(.Name, .Description)

                End With

            Case "AeccDbFeatureLine", "AeccDbAutoCorridorFeatureLine"

                With CType(ChkEnt, FeatureLine)

                    FgrNam = New DotNetSupp.GenStrings.StringPair(.Name, .Description)

                End With

            Case Else

                ' Other entities are looked up in the DSMW_XDATA extended data as key and value
                ' pairs. Because of the ElseIf, a DESC value is copied only when there is no NAME
                ' key, so with both present the description stays empty.
                With SupExtEntity.GetExtended(ChkEnt, "DSMW_XDATA")

                    If .ContainsKey("NAME") Then

                        FgrNam.Item1 = .Item("NAME")

                    ElseIf .ContainsKey("DESC") Then

                        FgrNam.Item2 = .Item("DESC")

                    End If
                End With
        End Select

        Return FgrNam

    End Function

    '----------------------------------------------------------------------------------------------------------------------------------

    '>  Returns a dictionary containing all figure's properties.
    '>----------------------------------------------------------------------------------------------------------------------------------
    Public Function GetProperties(ByVal PrcEnt As Autodesk.AutoCAD.DatabaseServices.Entity) As Dictionary(Of String, Object)

        ' Works on the GetData list and on the curve's segment midpoints, so the entity must be a
        ' Curve and MidPts must line up with VtxLst by segment index. Each segment yields a
        ' percent grade, a slope angle in degrees and a ratio of plan run to rise. These are kept
        ' per segment for the average, maximum and minimum, and also summed with plan-length
        ' weights for the weighted values.
        Dim FigPrp = New Dictionary(Of String, Object)
        Dim Grds = New List(Of Double)
        Dim Slps = New List(Of Double)
        Dim Rats = New List(Of Double)

        Dim VtxLst = GetData(PrcEnt)
        Dim MidPts = SupExtCurve.MidPoints(CType(PrcEnt, Curve))
        Dim FltLen, SlpLen As Double
        Dim GrdSum, RatSum, SlpSum As Double

        For Vex = 0 To VtxLst.Count - 2

            Dim P1 As Point3d = VtxLst(Vex + 0).Point
            Dim P2 As Point3d = VtxLst(Vex + 1).Point
            Dim BulArc As Double = VtxLst(Vex).Bulge
            Dim CrvFlg = (BulArc <> 0)
            Dim ArcFlt, ArcSlp As Double

            ' A segment with a bulge is rebuilt as the circular arc through its start, the
            ' matching entry of MidPts and its end. Its plan and 3D lengths therefore follow the
            ' arc rather than the chord.
            If CrvFlg Then

                Dim M1 As Point3d = MidPts(Vex)

                Using ExtArc As New CircularArc3d(P1, M1, P2)

                    ArcFlt = ExtCircularArc.ArcLength2D(ExtArc)
                    ArcSlp = ExtCircularArc.ArcLength3D(ExtArc)

                End Using

            Else

                ArcFlt = SupExtMath.Distance(P1, P2, False)
                ArcSlp = SupExtMath.Distance(P1, P2, True)

            End If

            FltLen += ArcFlt
            SlpLen += ArcSlp

            ' Per-segment figures use the rise D3 over the plan length. With a plan length of 50
            ' and a rise of 2, the grade is 2 / 50 * 100 = 4 %, the slope is atan(0.04) ≈ 2.29
            ' degrees and the ratio is 50 / 2 = 25. A zero plan length gives grade and slope 0,
            ' and a zero rise gives ratio 0, so neither divides by zero.
            Dim D3 As Double = P2.Z - P1.Z
            Dim GrdVex As Double = IIf(ArcFlt > 0, D3 / ArcFlt * 100, 0.0)
            Dim SlpVex As Double = IIf(ArcFlt > 0, DotNetSupp.GenConvert.Rad2Deg(Math.Atan(D3 / ArcFlt)), 0.0)
            Dim RatVex As Double = IIf(D3 <> 0, Math.Abs(ArcFlt) / Math.Abs(D3), 0.0)

            ' Weighting by plan length lets a long segment count more than a short one when the
            ' sums are divided by FltLen below.
            GrdSum += GrdVex * ArcFlt
            RatSum += RatVex * ArcFlt
            SlpSum += SlpVex * ArcFlt

            Grds.Add(GrdVex)
            Rats.Add(RatVex)
            Slps.Add(SlpVex)

        Next

        Dim FigNam As DotNetSupp.GenStrings.StringPair = GetNameDesc(PrcEnt)
        ' VtxLst must hold at least one vertex here. The overall values compare only the first and
        ' last elevations. For example, from 100 to 94 over a total plan length of 200, GrdOvr is
        ' -6 / 200 * 100 = -3 %, RatOvr is 200 / 6 ≈ 33.33 and SlpOvr is atan(-0.03) ≈ -1.72
        ' degrees.
        Dim LstVex As Point3d = VtxLst(VtxLst.Count - 1).Point
        Dim Dev3d = LstVex.Z - VtxLst(0).Point.Z

        With FigPrp

            .Add("AreFlt", SupExtEntity.Area2D(PrcEnt))                                          'Area in filtered view.
            .Add("ElvAvg", DotNetSupp.GenDouble.Average(Vertex3dList.Elevations(VtxLst)))
            .Add("ElvMax", DotNetSupp.GenDouble.Maximum(Vertex3dList.Elevations(VtxLst)))
            .Add("ElvMin", DotNetSupp.GenDouble.Minimum(Vertex3dList.Elevations(VtxLst)))
            .Add("ElvMed", DotNetSupp.GenDouble.Median(Vertex3dList.Elevations(VtxLst)))
            .Add("FigCls", SupExtEntity.IsClosed(PrcEnt))
            .Add("FigDes", FigNam.Item2)                                                          'Description.
            .Add("FigNam", FigNam.Item1)                                                          'Name.
            .Add("GrdAvg", DotNetSupp.GenDouble.Average(Grds))
            .Add("GrdMax", DotNetSupp.GenDouble.Maximum(Grds))
            .Add("GrdMin", DotNetSupp.GenDouble.Minimum(Grds))
            .Add("GrdOvr", IIf(FltLen > 0, Dev3d / FltLen * 100, 0.0))
            .Add("GrdWgt", DotNetSupp.GenDouble.DivideBy(GrdSum, FltLen))
            ' LenFlt and LenSlp are measured on the curve through SupExtCurve rather than taken
            ' from the loop's running sums.
            .Add("LenFlt", SupExtCurve.Length2D(CType(PrcEnt, Curve)))                           'Length in filtered view.
            .Add("LenSlp", SupExtCurve.Length3D(CType(PrcEnt, Curve)))                           'Length in slopped view.
            .Add("RatAvg", DotNetSupp.GenDouble.Average(Rats))
            .Add("RatMax", DotNetSupp.GenDouble.Maximum(Rats))
            .Add("RatMin", DotNetSupp.GenDouble.Minimum(Rats))
            .Add("RatOvr", IIf(Dev3d <> 0, Math.Abs(FltLen) / Math.Abs(Dev3d), 0.0))            'Overall declivity in slopped view.
            .Add("RatWgt", DotNetSupp.GenDouble.DivideBy(RatSum, FltLen))
            .Add("SlpAvg", DotNetSupp.GenDouble.Average(Slps))
            .Add("SlpMax", DotNetSupp.GenDouble.Maximum(Slps))
            .Add("SlpMin", DotNetSupp.GenDouble.Minimum(Slps))
            .Add("SlpOvr", IIf(FltLen > 0, DotNetSupp.GenConvert.Rad2Deg(Math.Atan(Dev3d / FltLen)), 0.0))
            .Add("SlpWgt", DotNetSupp.GenDouble.DivideBy(SlpSum, FltLen))
            .Add("VtxCnt", VtxLst.Count)
            .Add("VtxClk", SupExtPoint3d.Clockwise(Vertex3dList.Points(VtxLst)))

        End With

        Return FigPrp

    End Function

    '----------------------------------------------------------------------------------------------------------------------------------

    '>  Set full vertex list for the entity regardless of its nature.
    '>----------------------------------------------------------------------------------------------------------------------------------
    Public Function SetData(ByVal PrcEnt As Autodesk.AutoCAD.DatabaseServices.Entity, ByVal VtxLst As List(Of Vertex3d)) As Boolean

        ' Writes VtxLst back onto the entity, dispatching on the .NET class name as GetData does.
        ' The list is expected in GetData's form, so points, bulges and order line up. The top
        ' transaction is needed for new 3D polyline vertices, and the entity is upgraded to write
        ' before any change.
        Dim Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.TopTransaction
        Dim ErsFlg = False

        If PrcEnt.IsWriteEnabled = False Then PrcEnt.UpgradeOpen()

        Select Case PrcEnt.GetType.Name

            Case "Arc"

                With CType(PrcEnt, Arc)

                    ' The arc is rebuilt through the new start and end points and its own current
                    ' midpoint, so bulges in the list are ignored and the arc still passes through
                    ' that midpoint. Only the center, radius and two angles are copied from the
                    ' temporary 2D arc.
                    Using ExtArc As New CircularArc3d(VtxLst(0).Point, SupExtArc.MidPoint(CType(PrcEnt, Arc)), VtxLst(1).Point)

                        Using ArcTwo As Arc = ExtCircularArc.ToArc2D(ExtArc)

                            .Center = ArcTwo.Center
                            .Radius = ArcTwo.Radius
                            .StartAngle = ArcTwo.StartAngle
                            .EndAngle = ArcTwo.EndAngle

                        End Using
                    End Using
                End With

            Case "FeatureLine"

                With CType(PrcEnt, FeatureLine)

                    ' Feature lines are rewritten by CivFeature.FeatureUpdate with their current
                    ' closed flag. Only the class name FeatureLine reaches this case.
                    CivFeature.FeatureUpdate(PrcEnt.ObjectId, VtxLst, .Closed)

                End With

            Case "Line"

                With CType(PrcEnt, Line)

                    .StartPoint = VtxLst(0).Point
                    .EndPoint = VtxLst(1).Point

                End With

            Case "Mline"

                With CType(PrcEnt, Mline)

                    ' MlnCnt is the surplus of vertices over list entries. With 5 vertices and 3
                    ' entries, two trailing segments are removed. With 3 vertices and 5 entries,
                    ' two segments at the origin are appended. Every vertex is then moved to its
                    ' list position.
                    Dim MlnCnt As Integer = .NumberOfVertices - VtxLst.Count

                    For Itm = 1 To Math.Abs(MlnCnt)

                        If MlnCnt > 0 Then

                            .RemoveLastSegment(.VertexAt(.NumberOfVertices - 1))

                        ElseIf MlnCnt < 0 Then

                            .AppendSegment(New Point3d)

                        End If
                    Next
                    For Itm = 0 To .NumberOfVertices - 1

                        .MoveVertexAt(Itm, VtxLst(Itm).Point)

                    Next

                    SupExtEntity.Update(CType(PrcEnt, Mline))

                End With

            Case "Polyline"

                With CType(PrcEnt, Polyline)

                    ' The vertex count is matched first: surplus vertices are removed from the
                    ' end, and missing ones are inserted at index 0 as origin placeholders.
                    ' Positions and bulges are then overwritten for every list entry, so the
                    ' placeholders take real values.
                    Dim PolCnt As Integer = .NumberOfVertices - VtxLst.Count

                    For Itm = 1 To Math.Abs(PolCnt)

                        If PolCnt > 0 Then

                            .RemoveVertexAt(.NumberOfVertices - 1)

                        ElseIf PolCnt < 0 Then

                            .AddVertexAt(0, New Point2d, 0, 0, 0)

                        End If
                    Next
                    For Itm = 0 To VtxLst.Count - 1

                        ' A lightweight polyline stores plan points only, so each point is
                        ' flattened with To2D and the list's Z values are dropped here.
                        .SetPointAt(Itm, SupExtPoint3d.To2D(VtxLst(Itm).Point))
                        .SetBulgeAt(Itm, VtxLst(Itm).Bulge)

                    Next
                End With

            Case "Polyline3d"

                With CType(PrcEnt, Polyline3d)

                    ' When any vertex has a bulge, the polyline is stamped with the marker record
                    ' that GetData checks before it reads per-vertex bulges.
                    If Vertex3dList.HasBulges(VtxLst) Then

                        SupExtDatabase.RegAppAdd(SupExtDatabase.ActDbs, BulApp)

                        Dim PlDat As New ResultBuffer

                        PlDat.Add(New TypedValue(1001, BulApp))
                        PlDat.Add(New TypedValue(1000, "1.0"))

                        .XData = PlDat

                    End If

                    ' All live vertices are erased and each list entry is appended as a new
                    ' vertex, so the vertex count follows the list.
                    For Each PcbVex As ObjectId In CType(PrcEnt, Polyline3d)

                        If Not PcbVex.IsErased Then

                            Using PbVex As PolylineVertex3d = CType(PcbVex.GetObject(OpenMode.ForWrite), PolylineVertex3d)

                                PbVex.Erase()

                            End Using
                        End If
                    Next
                    For Each GvxVex As Vertex3d In VtxLst

                        Using PvxVex As New PolylineVertex3d

                            PvxVex.Position = GvxVex.Point
                            PvxVex.Color = .Color

                            ' Each new vertex gets its bulge as a real (code 1040) after the
                            ' application name, which is the item GetData reads at index 1.
                            If Vertex3dList.HasBulges(VtxLst) = True Then

                                Dim VtdDat As New ResultBuffer

                                VtdDat.Add(New TypedValue(1001, BulApp))
                                VtdDat.Add(New TypedValue(1040, GvxVex.Bulge))

                                PvxVex.XData = VtdDat

                            End If
                            ' The vertex is appended to the polyline first and only then added to
                            ' the transaction.
                            .AppendVertex(PvxVex)
                            Trn.AddNewlyCreatedDBObject(PvxVex, True)

                        End Using
                    Next
                End With

            Case "Spline"

                With CType(PrcEnt, Spline)

                    ' Only spline fit points are moved, and only when their count equals the list
                    ' count; otherwise the spline stays unchanged.
                    If .NumFitPoints = VtxLst.Count Then

                        For Itm = 0 To .NumFitPoints - 1

                            .SetFitPointAt(Itm, VtxLst(Itm).Point)

                        Next
                    End If
                End With

            Case "SurveyFigure"

                With CType(PrcEnt, SurveyFigure)

                End With
        End Select

        Return ErsFlg

    End Function

    '----------------------------------------------------------------------------------------------------------------------------------

    '>  Set elevation list for the entity regardless of its nature.
    '>----------------------------------------------------------------------------------------------------------------------------------
    Public Function SetElevList(ByVal PrcEnt As Autodesk.AutoCAD.DatabaseServices.Entity, ByVal ElvLst As List(Of Double)) As Boolean

        ' Sets elevations in the vertex order GetData produces, so ElvLst(k) belongs to the k-th
        ' vertex GetData would return. The entity is upgraded to write first.
        If PrcEnt.IsWriteEnabled = False Then PrcEnt.UpgradeOpen()

        Select Case PrcEnt.GetType.Name

            Case "Face"

                With CType(PrcEnt, Face)

                    ' Corners are matched to elevations through the unique-point list that GetData
                    ' returns for a face, so two corners on the same point take the same
                    ' elevation.
                    Dim FacPts As List(Of Point3d) = SupExtFace.UniquePoints(CType(PrcEnt, Face))

                    For Ix0 As Short = 0 To 3

                        Dim FacVex As Point3d = .GetVertexAt(Ix0)

                        ' Each corner takes the elevation of its unique point, as GetData lists them.
                        SupExtPoint3d.SetElevAbsolute(FacVex, ElvLst(FacPts.IndexOf(FacVex)))
                        '-----------------------------------
                        .SetVertexAt(Ix0, FacVex)

                    Next
                End With

            Case "FeatureLine"

                Dim Idx As Integer = 0

                With CType(PrcEnt, FeatureLine)

                    ' The feature line is driven through its late-bound COM object. GetPoints
                    ' returns a flat array of x, y, z triples, and SetPointsElevation takes it
                    ' back with only the z values changed.
                    Dim ComObj = CType(.AcadObject, Object)
                    Dim CPnts As Double() = CType(ComObj.GetPoints(), Double())

                    ' Starting at index 2 and stepping by 3 visits every z value. For example,
                    ' three points give a 9-item array with z values at indices 2, 5 and 8.
                    For Whl = 2 To CPnts.Length Step 3

                        ' A closed feature line can return one more point than the elevations
                        ' GetData produced, since GetData drops the repeated start. That extra
                        ' point takes ElvLst(0), the start elevation.
                        If .Closed And Idx = ElvLst.Count Then

                            CPnts(Whl) = ElvLst(0)

                        Else

                            CPnts(Whl) = ElvLst(Idx)

                        End If
                        Idx += 1

                    Next

                    ComObj.SetPointsElevation(CPnts)

                End With

            Case "Line"

                With CType(PrcEnt, Line)

                    ' Elevation 0 goes to the start point and elevation 1 to the end, the order in
                    ' which GetData lists them.
                    SupExtPoint3d.SetElevAbsolute(.StartPoint, ElvLst(0))
                    SupExtPoint3d.SetElevAbsolute(.EndPoint, ElvLst(1))

                End With

            Case "Mline"

                With CType(PrcEnt, Mline)

                    For Ix0 As Integer = 0 To .NumberOfVertices - 1

                        Dim LinVex As Point3d = .VertexAt(Ix0)

                        SupExtPoint3d.SetElevAbsolute(LinVex, ElvLst(Ix0))
                        '----------------------------------
                        .MoveVertexAt(Ix0, LinVex)

                    Next
                End With

            Case "Polyline"

                With CType(PrcEnt, Polyline)

                    ' A lightweight polyline has one elevation for all its vertices, so it takes
                    ' the list's average: 10, 12 and 14 give 12.
                    .Elevation = DotNetSupp.GenDouble.Average(ElvLst)

                End With

            Case "Polyline3d"

                Dim Ix0 As Integer = 0

                With CType(PrcEnt, Polyline3d)

                    ' Ix0 advances only for live vertices, so erased ones do not shift the mapping
                    ' from list to vertex.
                    For Each PcbVex As ObjectId In CType(PrcEnt, Polyline3d)

                        If Not PcbVex.IsErased Then

                            Dim Pl3Vex As PolylineVertex3d = CType(PcbVex.GetObject(OpenMode.ForWrite), PolylineVertex3d)
                            '-------------------------------------------------------------------------------------------
                            With Pl3Vex

                                SupExtPoint3d.SetElevAbsolute(.Position, ElvLst(Ix0))

                                Ix0 += 1

                            End With
                        End If
                    Next
                End With

            Case "Spline"

                With CType(PrcEnt, Spline)

                    ' As in SetData, only fit points are changed, and only when the counts agree.
                    If .NumFitPoints = ElvLst.Count Then

                        For Idx = 0 To .NumFitPoints - 1

                            Dim FitElv As Point3d = .GetFitPointAt(Idx)
                            '-----------------------------------------------
                            SupExtPoint3d.SetElevAbsolute(FitElv, ElvLst(Idx))
                            '-----------------------------------
                            .SetFitPointAt(Idx, FitElv)

                        Next
                    End If
                End With

        End Select

    End Function

    '----------------------------------------------------------------------------------------------------------------------------------

    '>  Close the specified figure.
    '>----------------------------------------------------------------------------------------------------------------------------------
    Public Sub FigClose(ByVal FigOid As ObjectId, Optional ByVal BldCls As Boolean = False)

        ' The figure is opened for write through the top transaction, so one must be running.
        ' Nothing happens when the entity already reports closed. With BldCls, a point from
        ' SupExtPolyline.PolyBldgClose is added before closing; without it, the figure is closed
        ' straight back to its start.
        Dim Trn As Transaction = SupExtDatabase.ActDbs.TransactionManager.TopTransaction
        Dim PrcEnt As Autodesk.AutoCAD.DatabaseServices.Entity = CType(Trn.GetObject(FigOid, OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.Entity)

        If Not SupExtEntity.IsClosed(PrcEnt) Then

            If BldCls Then

                Dim CrdLst As List(Of Vertex3d) = GetData(PrcEnt)
                ' The closing point is computed from the vertex points alone. A result that
                ' SupExtPoint3d.IsValid rejects leaves the figure untouched.
                Dim FcsPnt As Point3d = SupExtPolyline.PolyBldgClose(Vertex3dList.Points(CrdLst))

                If SupExtPoint3d.IsValid(FcsPnt) Then

                    Select Case PrcEnt.GetType.Name

                        Case "FeatureLine"

                            PrcEnt.DowngradeOpen()  '-- Downgrade open necessary to avoid "eWrongSubClass" exception.

                            With CType(PrcEnt, FeatureLine)

                                ' The closing point reaches the feature line through a 3D polyline
                                ' from its end point through that point back to its start, drawn
                                ' in model space in a separate transaction. That transaction is
                                ' committed before the join so the polyline exists in the database
                                ' when the command runs.
                                Dim JnfId As ObjectId = ObjectId.Null

                                '-------------------------------------------------------------------------------------------------
                                Using ExtTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                                    Dim BtrLay As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                                    Dim Pt3Col As New Point3dCollection
                                    '------------------------------------------------------------------

                                    Pt3Col.Add(.EndPoint) : Pt3Col.Add(FcsPnt) : Pt3Col.Add(.StartPoint)

                                    Using PlnRgn As New Polyline3d(Poly3dType.SimplePoly, Pt3Col, False)

                                        PlnRgn.SetPropertiesFrom(PrcEnt)
                                        BtrLay.AppendEntity(PlnRgn)
                                        ExtTrn.AddNewlyCreatedDBObject(PlnRgn, True)

                                        JnfId = PlnRgn.ObjectId

                                    End Using
                                    '--------------------------------------------------------------------------------------------------------
                                    ExtTrn.Commit()

                                End Using

                                ' The command is passed as a result buffer of editor tokens: 5005
                                ' marks a string and 5006 an entity name. _JOINFEATURES thus
                                ' receives the feature line and the new polyline, followed by an
                                ' empty string.
                                Using Cmnds As ResultBuffer = New ResultBuffer
                                    '--------------------------------------------
                                    Cmnds.Add(New TypedValue(5005, "_JOINFEATURES"))
                                    Cmnds.Add(New TypedValue(5006, FigOid))
                                    Cmnds.Add(New TypedValue(5006, JnfId))
                                    Cmnds.Add(New TypedValue(5005, ""))

                                    SupExtEditor.RunCommand(Cmnds)

                                End Using
                            End With

                        Case "Mline"

                            With CType(PrcEnt, Mline)

                                ' The closing point becomes the last vertex, and closing the
                                ' multiline adds the segment from that point back to the start.
                                .AppendSegment(FcsPnt) : .IsClosed = True

                            End With

                        Case "Polyline"

                            With CType(PrcEnt, Polyline)

                                ' The closing point is appended after the last vertex, flattened
                                ' to 2D with zero bulge and zero widths.
                                .AddVertexAt(.NumberOfVertices, SupExtPoint3d.To2D(FcsPnt), 0, 0, 0)
                                .Closed = True

                            End With

                        Case "Polyline2d"

                            With CType(PrcEnt, Polyline2d)

                                ' The new vertex copies the polyline's common entity properties
                                ' and is appended before it is added to the transaction; the
                                ' polyline is closed afterwards.
                                Using Ply2Vex As New Vertex2d

                                    Ply2Vex.SetPropertiesFrom(PrcEnt)
                                    Ply2Vex.Position = FcsPnt

                                    .AppendVertex(Ply2Vex)
                                    Trn.AddNewlyCreatedDBObject(Ply2Vex, True)

                                End Using
                                .Closed = True
                                '--------------

                            End With

                        Case "Polyline3d"

                            With CType(PrcEnt, Polyline3d)

                                ' The order matches the 2D polyline case: properties copied,
                                ' vertex appended, then registered with the transaction before the
                                ' polyline is closed.
                                Using Ply3Vex As PolylineVertex3d = New PolylineVertex3d

                                    Ply3Vex.SetPropertiesFrom(PrcEnt)
                                    Ply3Vex.Position = FcsPnt
                                    '-----------------------

                                    .AppendVertex(Ply3Vex)
                                    Trn.AddNewlyCreatedDBObject(Ply3Vex, True)

                                End Using
                                .Closed = True
                                '--------------

                            End With

                    End Select
                End If
            Else

                ' Without BldCls no point is added, and each listed type is closed its own way.
                ' Arcs, lines and unlisted types are left as they are.
                Select Case PrcEnt.GetType.Name

                    Case "FeatureLine"

                        PrcEnt.DowngradeOpen()  '-- Downgrade open necessary to avoid "eWrongSubClass" exception.

                        With CType(PrcEnt, FeatureLine)

                            ' A feature line is closed by joining it with a straight two-point 3D
                            ' polyline from its start to its end, built and committed first as in
                            ' the BldCls case.
                            If Not .Closed Then

                                Dim JnfId As ObjectId = ObjectId.Null

                                '-------------------------------------------------------------------------------------------------
                                Using ExtTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                                    Dim BtrLay As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                                    Dim Pt3Col As New Point3dCollection
                                    '------------------------------------------------------------------

                                    Pt3Col.Add(.StartPoint) : Pt3Col.Add(.EndPoint)

                                    Using PlnRgn As New Polyline3d(Poly3dType.SimplePoly, Pt3Col, False)

                                        PlnRgn.SetPropertiesFrom(PrcEnt)
                                        BtrLay.AppendEntity(PlnRgn)
                                        ExtTrn.AddNewlyCreatedDBObject(PlnRgn, True)

                                        JnfId = PlnRgn.ObjectId

                                    End Using
                                    '--------------------------------------------------------------------------------------------------------
                                    ExtTrn.Commit()

                                End Using

                                Using Cmnds As ResultBuffer = New ResultBuffer
                                    '--------------------------------------------
                                    Cmnds.Add(New TypedValue(5005, "_JOINFEATURES"))
                                    Cmnds.Add(New TypedValue(5006, FigOid))
                                    Cmnds.Add(New TypedValue(5006, JnfId))
                                    Cmnds.Add(New TypedValue(5005, ""))

                                    SupExtEditor.RunCommand(Cmnds)

                                End Using

                            End If
                        End With

                    Case "Mline"

                        CType(PrcEnt, Mline).IsClosed = True

                    Case "Polyline"
                        '------------

                        CType(PrcEnt, Polyline).Closed = True

                    Case "Polyline2d"
                        '-------------

                        CType(PrcEnt, Polyline2d).Closed = True

                    Case "Polyline3d"
                        '-------------

                        CType(PrcEnt, Polyline3d).Closed = True

                    Case "Spline"

                        ' The spline is downgraded to read, then closed through _SPLINEDIT with
                        ' its Close option followed by an empty response.
                        PrcEnt.DowngradeOpen()

                        Using Cmnds As ResultBuffer = New ResultBuffer

                            Cmnds.Add(New TypedValue(5005, "_SPLINEDIT"))
                            Cmnds.Add(New TypedValue(5006, FigOid))
                            Cmnds.Add(New TypedValue(5005, "_C"))
                            Cmnds.Add(New TypedValue(5005, ""))

                            SupExtEditor.RunCommand(Cmnds)

                        End Using

                End Select
            End If
        End If

    End Sub

    '----------------------------------------------------------------------------------------------------------------------------------

    Public Sub FigOrigin(ByVal FigOid As ObjectId, ByVal NewOrg As Point3d)

        ' Makes NewOrg the first vertex by rotating the list, so the path stays the same and only
        ' its starting point moves. NewOrg must equal one of the vertex points under Point3d
        ' equality. If it matches none, or is already first, nothing is written.
        Dim PrcEnt As Autodesk.AutoCAD.DatabaseServices.Entity = CType(FigOid.GetObject(OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.Entity)
        Dim VtxLst As List(Of Vertex3d) = GetData(PrcEnt)
        Dim CrdLst As List(Of Point3d) = Vertex3dList.Points(VtxLst)

        If CrdLst.Contains(NewOrg) Then

            If Not CrdLst(0).Equals(NewOrg) Then

                ' With 5 vertices and NewOrg at index 2, the new order is 2, 3, 4, 0, 1. Each
                ' vertex keeps its own bulge, so arcs still describe the same segments.
                Dim PosOrg As Integer = CrdLst.IndexOf(NewOrg)
                Dim NewVtx As New List(Of Vertex3d)
                '---------------------------------------------------------------

                For Ix0 As Integer = PosOrg To VtxLst.Count - 1

                    NewVtx.Add(VtxLst(Ix0))

                Next
                For Ix0 As Integer = 0 To PosOrg - 1

                    NewVtx.Add(VtxLst(Ix0))

                Next
                ' With two vertices, a rotation is the same as reversing the single segment. The
                ' first bulge is therefore inverted onto the new first vertex, and the last vertex
                ' gets 0.
                If CrdLst.Count = 2 Then

                    NewVtx(0).Bulge = DotNetSupp.GenDouble.Inverted(VtxLst(0).Bulge)

                    NewVtx(1).Bulge = 0
                    '------------------

                End If

                ' The rotated list is written back through SetData, so only types that SetData
                ' handles change.
                SetData(PrcEnt, NewVtx)

            End If
        End If

    End Sub

    '----------------------------------------------------------------------------------------------------------------------------------

    Public Sub FigReverse(ByVal FigOid As ObjectId)

        ' Reverses the vertex order and rewrites the figure through SetData.
        Dim PrcEnt As Autodesk.AutoCAD.DatabaseServices.Entity = CType(FigOid.GetObject(OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.Entity)
        Dim VtnLst As List(Of Vertex3d) = GetData(PrcEnt)
        ' GetData builds new Vertex3d objects on each call, so calling it twice gives two separate
        ' lists. RevLst entries can then be overwritten while VtnLst is still being read.
        Dim RevLst As List(Of Vertex3d) = GetData(PrcEnt)
        '------------------------------------------------

        For Idx = 0 To VtnLst.Count - 1

            RevLst(Idx).Point = VtnLst(VtnLst.Count - Idx - 1).Point

            ' After reversal, the segment that started at old vertex n-i-2 starts at new vertex i,
            ' so its bulge passes through GenDouble.Inverted for the opposite direction. With 4
            ' vertices, new vertex 0 takes the inverted bulge of old vertex 2. The last vertex
            ' takes the inverted bulge of the old last vertex, which belongs to the closing
            ' segment of a closed figure.
            If Idx < VtnLst.Count - 1 Then

                RevLst(Idx).Bulge = DotNetSupp.GenDouble.Inverted(VtnLst(VtnLst.Count - Idx - 2).Bulge)

            Else

                RevLst(Idx).Bulge = DotNetSupp.GenDouble.Inverted(VtnLst(VtnLst.Count - 1).Bulge)

            End If

        Next

        SetData(PrcEnt, RevLst)

    End Sub

    '----------------------------------------------------------------------------------------------------------------------------------

    Public Sub FigStraighten(ByVal FigOid As ObjectId, ByVal BegPnt As Point3d, ByVal EndPnt As Point3d)

        ' Removes every vertex strictly between BegPnt and EndPnt and writes the shortened list
        ' back through SetData.
        Dim PrcEnt As Autodesk.AutoCAD.DatabaseServices.Entity = CType(FigOid.GetObject(OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.Entity)
        Dim AdrLst As List(Of Vertex3d) = GetData(PrcEnt)
        Dim BegVxn, EndVxn As Integer

        BegVxn = Vertex3dList.IndexOf(AdrLst, BegPnt)
        EndVxn = Vertex3dList.IndexOf(AdrLst, EndPnt)

        ' The two points may be given in either order; swapping makes BegVxn the smaller index.
        If BegVxn > EndVxn Then

            DotNetSupp.GenSystem.SwapWith(BegPnt, EndPnt)
            DotNetSupp.GenSystem.SwapWith(BegVxn, EndVxn)

        End If

        ' Removal runs from the top index down so earlier indices stay valid. For example, with
        ' BegVxn 2 and EndVxn 6, vertices 5, 4 and 3 are removed. The vertex at BegVxn keeps its
        ' bulge, which now belongs to the joined segment.
        For Idx = EndVxn - 1 To BegVxn + 1 Step -1

            AdrLst.RemoveAt(Idx)

        Next

        SetData(PrcEnt, AdrLst)

    End Sub

    '----------------------------------------------------------------------------------------------------------------------------------

    Public Function FigGapMinMax(ByVal FigOid As ObjectId, ByVal MinMax As Integer) As SupExtPoint3d.Point3dPair

        ' MinMax 1 looks for the widest gap and -1 for the narrowest, measured in plan between
        ' points on the figure that are not next to each other. Any other value returns an empty
        ' pair.
        Dim MinMaxPnp As New SupExtPoint3d.Point3dPair

        '-- Get the most far apart vertexes coordinates in filtered view.
        '-------------------------------------------------------------------------

        Dim PolBlg = False

        ' Lightweight polylines report bulges directly; other entities are read through GetData to
        ' decide whether any segment is an arc.
        If FigOid.ObjectClass.Name = "AcDbPolyline" Then

            PolBlg = CType(FigOid.GetObject(OpenMode.ForRead), Polyline).HasBulges

        Else

            Dim FigEnt As Autodesk.AutoCAD.DatabaseServices.Entity = CType(FigOid.GetObject(OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.Entity)
            Dim VtxLst As List(Of Vertex3d) = GetData(FigEnt)

            PolBlg = Vertex3dList.HasBulges(VtxLst)

        End If

        Dim StgBeg, StgDst As Double
        '-------------------------------------------------------------------------------------
        StgDst = 0.25 : Dim StgLst = New List(Of Double)

        '-- On arc segments, densify custom stations list
        '   to increase precision into Min/Max vertices detection.
        '---------------------------------------------------------------

        With CType(FigOid.GetObject(OpenMode.ForRead), Curve)

            ' Takes one station per whole parameter from StartParam up to EndParam - 1. When there
            ' are arcs and the widest gap is wanted, extra stations are added every 0.25 units of
            ' length inside each segment. For a segment running from distance 10 to 11.2, these
            ' are 10.25, 10.5 and 10.75.
            For Sta As Double = .StartParam To .EndParam - 1

                StgLst.Add(Sta)

                If PolBlg AndAlso MinMax > 0 Then

                    ' The offsets 0.0001 and 0.9999 keep the measured distances just inside the
                    ' segment.
                    Dim DstBeg As Double = .GetDistanceAtParameter(Sta + 0.0001)
                    Dim DstEnd As Double = .GetDistanceAtParameter(Sta + 0.9999)

                    For Dst As Double = DstBeg + StgDst To DstEnd - StgDst Step StgDst

                        StgLst.Add(.GetParameterAtDistance(Dst))

                    Next
                End If
            Next

            ' Sorting puts the added stations back in path order, so neighbours in the list are
            ' neighbours along the curve for the adjacency test below.
            StgLst.Sort()

            '-- Define the list of points to compute distances between.
            '-----------------------------------------------------------

            Dim CrvPnt As Point3d
            Dim PosLst = New List(Of Point3d)

            For Each Sta In StgLst

                CrvPnt = .GetPointAtParameter(Sta)
                ' Each station point is snapped onto the curve with GetClosestPointTo before use.
                CrvPnt = .GetClosestPointTo(CrvPnt, False)

                PosLst.Add(CrvPnt)

            Next
            '-------------------------------------------------

            StgBeg = IIf(MinMax = 1, Double.MinValue, Double.MaxValue)
            '-----------------------------------------------------------------------------------------------------------------------

            For Pnx = 0 To PosLst.Count - 1

                Dim PtxBeg As Point3d = PosLst(Pnx)
                '--------------------------------------------------------------

                For Pny = Pnx To PosLst.Count - 1

                    ' Pairs made of the same point or adjacent points are skipped. Each other pair
                    ' is visited once, since Pny starts at Pnx.
                    If Math.Abs(Pnx - Pny) > 1 Then

                        Dim PtxEnd As Point3d = PosLst(Pny)

                        ' A pair counts only when SupExtPoint3d.PntIntersects returns no hits for
                        ' the line between the two points. StgDst is reused from here on to hold
                        ' the pair's plan distance.
                        If SupExtPoint3d.PntIntersects(PosLst, PtxBeg, PtxEnd, Nothing).Count = 0 Then

                            StgDst = SupExtMath.Distance(PtxBeg, PtxEnd, False)

                            '-- Inline vertexes must be discarded.
                            '------------------------------------------

                            If MinMax = -1 Then

                                ' Strict comparisons keep the first pair found on ties. StgBeg
                                ' starts at the opposite extreme, so the first pair that counts is
                                ' always taken.
                                If StgDst < StgBeg Then

                                    MinMaxPnp = New SupExtPoint3d.Point3dPair(PtxBeg, PtxEnd) : StgBeg = StgDst

                                End If

                            ElseIf MinMax = 1 Then

                                If StgDst > StgBeg Then

                                    MinMaxPnp = New SupExtPoint3d.Point3dPair(PtxBeg, PtxEnd) : StgBeg = StgDst

                                End If
                            End If
                        End If
                    End If
                Next
            Next
        End With

        Return MinMaxPnp

    End Function

    '----------------------------------------------------------------------------------------------------------------------------------

    Public Function FigSegMinMax(ByVal FigOid As ObjectId, ByVal MinMax As Integer) As SupExtPoint3d.Point3dPair

        ' Handles only figures with straight segments: if any vertex has a bulge, the empty pair
        ' is returned. Otherwise it returns the endpoints of the shortest (MinMax -1) or longest
        ' (MinMax 1) segment by plan length, keeping the first on ties. Only consecutive list
        ' entries are paired, so a closed figure's closing segment is not among them.
        Dim MaxPnp As New SupExtPoint3d.Point3dPair

        Dim FigEnt As Autodesk.AutoCAD.DatabaseServices.Entity = CType(FigOid.GetObject(OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.Entity)
        Dim VtxLst As List(Of Vertex3d) = GetData(FigEnt)

        If Not Vertex3dList.HasBulges(VtxLst) Then

            Dim SegLen, MaxLen As Double
            '---------------------------

            MaxLen = IIf(MinMax = 1, Double.MinValue, Double.MaxValue)

            For VnsSgm = 0 To VtxLst.Count - 2

                Dim VexBeg As Point3d = VtxLst(VnsSgm + 0).Point
                Dim VexEnd As Point3d = VtxLst(VnsSgm + 1).Point
                SegLen = SupExtMath.Distance(VexBeg, VexEnd, False)

                If MinMax = -1 Then

                    If SegLen < MaxLen Then MaxPnp = New SupExtPoint3d.Point3dPair(VexBeg, VexEnd) : MaxLen = SegLen

                ElseIf MinMax = 1 Then

                    If SegLen > MaxLen Then MaxPnp = New SupExtPoint3d.Point3dPair(VexBeg, VexEnd) : MaxLen = SegLen

                End If
            Next
        End If
        Return MaxPnp

    End Function

    '----------------------------------------------------------------------------------------------------------------------------------

End Module
