' Reads the vertices of many AutoCAD and Civil 3D curve types into lists of Vertex3d, each holding
' a point and a bulge, and writes such lists back to the entity. GetData is the shared entry
' point: GetProperties, FigClose, FigOrigin, FigReverse, FigStraighten and FigSegMinMax all start
' from the list it returns, and the editing routines change that list and pass it to SetData. A 3D
' polyline has no bulges of its own, so GetData and SetData store them as "Bulge" xdata, with a
' flag on the polyline and one real per vertex. Routines that open objects through the top
' transaction need one to be active when they are called.
Imports DotNetSupp

Public Module GenFigures
''' <summary>
''' Xdata application name used for 3D polyline bulges. SetData writes it on the polyline and on
''' every vertex, and GetData reads the same records back, so both sides must use this one name.
''' </summary>
Private Const BulApp = "Bulge"

''' <summary>
''' Comma-separated list of entity type names kept as a single string.
''' </summary>
Public Const FigSupObj = "ARC,AECC_AUTO_CORRIDOR_FEATURE_LINE,AECC_CATCHMENT,AECC_FEATURE_LINE,AECC_SVFIGURE,LINE,MLINE,POLYLINE,LWPOLYLINE,SPLINE"

'******************************************************************************************************************************************************************************************
Public Function GetData(ByVal PrcEnt As Autodesk.AutoCAD.DatabaseServices.Entity) As List(Of Vertex3d)
    ' Builds one Vertex3d per vertex, with the bulge of the segment that leaves that vertex.
    ' Bulges are copied where the entity stores them and estimated from the curve shape where it
    ' does not. An entity whose type matches no Case returns an empty list.
    Dim VtxLst As New List(Of Vertex3d)
    ' Dispatch uses the .NET runtime type name, so the Case labels are class names such as
    ' "Polyline3d", not DXF names.
    Dim SysNam As String = PrcEnt.GetType.Name
    Select Case SysNam
        Case "Arc"
            Dim ArcEnt As Autodesk.AutoCAD.DatabaseServices.Arc = PrcEnt
            ' Only the start vertex gets the arc's bulge; the end vertex has no outgoing segment.
            VtxLst.Add(New Vertex3d(ArcEnt.StartPoint, SupExtArc.Bulge(ArcEnt)))
            VtxLst.Add(New Vertex3d(ArcEnt.EndPoint))
        Case "Catchment"
            Dim CthEnt As Autodesk.Civil.DatabaseServices.Catchment = PrcEnt
            ' Catchment boundaries are read as plain points, so every segment comes back straight.
            Dim PtsLst As List(Of Autodesk.AutoCAD.Geometry.Point3d) = SupExtPntCollection.ToList3D(CthEnt.BoundaryPolyline3d)
            For Each ChkPnt As Autodesk.AutoCAD.Geometry.Point3d In PtsLst
                VtxLst.Add(New Vertex3d(ChkPnt))
            Next

        Case "Face"
            Dim FacEnt As Autodesk.AutoCAD.DatabaseServices.Face = PrcEnt
            ' Only the face's distinct corners are returned. SetElevList looks corners up by their
            ' index in this same list, so the two must stay in the same order.
            Dim PtsLst As List(Of Autodesk.AutoCAD.Geometry.Point3d) = SupExtFace.UniquePoints(FacEnt)
            For Each ChkPnt As Autodesk.AutoCAD.Geometry.Point3d In PtsLst
                VtxLst.Add(New Vertex3d(ChkPnt))
            Next

        Case "FeatureLine", "AutoFeatureLine", "AutoCorridorFeatureLine"
            Dim PfeEnt As Autodesk.Civil.DatabaseServices.FeatureLine = PrcEnt
            ' A feature line with EndParam 0 has no segments, and the list stays empty.
            If PfeEnt.EndParam > 0 Then
                ' One point is taken at each whole parameter, including EndParam itself. On a
                ' closed figure that last point repeats the start and is removed further down.
                For ChkDbl As Double = 0 To PfeEnt.EndParam Step 1
                    VtxLst.Add(New Vertex3d(PfeEnt.GetPointAtParameter(ChkDbl)))
                Next
                Dim IdxInt As Integer = 0
                ' For each segment k the point at parameter k+0.5 serves as the curve's midpoint,
                ' and Fix(ChkPar) gives k, the index of the segment's start vertex.
                For ChkPar As Double = 0.5 To PfeEnt.EndParam Step 1
                    Dim BulDbl As Double = 0.0
                    Dim ArcPt1 As Autodesk.AutoCAD.Geometry.Point3d = VtxLst(Fix(ChkPar) + 0).Point
                    Dim ArcPt2 As Autodesk.AutoCAD.Geometry.Point3d = VtxLst(Fix(ChkPar) + 1).Point
                    Dim ChdPnt As Autodesk.AutoCAD.Geometry.Point3d = SupExtPoint3d.HalfWayTo(ArcPt1, ArcPt2)
                    Dim ArcPnt As Autodesk.AutoCAD.Geometry.Point3d = PfeEnt.GetPointAtParameter(ChkPar)
                    ' If the curve midpoint matches the chord midpoint within 1e-8, the segment is
                    ' treated as straight and its bulge stays 0.
                    If SupExtMath.PntEqual(ChdPnt, ArcPnt, False, 0.00000001) = False Then
                        Dim ChdLen As Double = SupExtMath.Distance(ArcPt1, ArcPt2, False)
                        Dim BulLen As Double = SupExtMath.Distance(ChdPnt, ArcPnt, False)
                        ' Bulge is the sagitta divided by half the chord. Example: a half circle
                        ' from (0,0) to (2,0) has chord midpoint (1,0) and curve midpoint (1,1),
                        ' so 1 / (2*0.5) = 1.
                        BulDbl = BulLen / (ChdLen * 0.5)
                        ' The sign follows the side of the chord on which the curve midpoint lies.
                        ' A negative WhichSide result gives the inverted value.
                        If SupExtPoint3d.WhichSide(ArcPnt, ArcPt1, ArcPt2) < 0 Then BulDbl = BulDbl.Inverted
                    End If
                    ' IdxInt counts up with the segments, so segment k stores its bulge on vertex
                    ' k.
                    VtxLst(IdxInt).Bulge = BulDbl
                    IdxInt += 1
                Next
                ' Example: a closed line with 4 corners has EndParam 4. That gives 5 points, and
                ' bulges are set on indices 0 to 3, so dropping the 5th point leaves 4 vertices
                ' with 4 bulges.
                If PfeEnt.Closed Then VtxLst.RemoveAt(VtxLst.Count - 1)
            End If

        Case "Mline"
            Dim MlnEnt As Autodesk.AutoCAD.DatabaseServices.Mline = PrcEnt
            ' Multiline vertices are read as plain points with no bulges.
            For ChkInt As Integer = 0 To MlnEnt.NumberOfVertices - 1
                VtxLst.Add(New Vertex3d(MlnEnt.VertexAt(ChkInt)))
            Next

        Case "Line"
            Dim LinEnt As Autodesk.AutoCAD.DatabaseServices.Line = PrcEnt
            VtxLst.Add(New Vertex3d(LinEnt.StartPoint))
            VtxLst.Add(New Vertex3d(LinEnt.EndPoint))

        Case "Polyline"
            Dim PlnEnt As Autodesk.AutoCAD.DatabaseServices.Polyline = PrcEnt
            ' Lightweight polylines store their bulges, so each one is copied as it is.
            For ChkInt As Integer = 0 To PlnEnt.NumberOfVertices - 1
                VtxLst.Add(New Vertex3d(PlnEnt.GetPoint3dAt(ChkInt), PlnEnt.GetBulgeAt(ChkInt)))
            Next

        Case "Polyline2d"
            Dim PlnEnt As Autodesk.AutoCAD.DatabaseServices.Polyline2d = PrcEnt
            ' Vertices are read one object at a time, and erased ones are skipped. Only positions
            ' are taken, so all segments come back straight.
            For Each ObjIdn As Autodesk.AutoCAD.DatabaseServices.ObjectId In PlnEnt
                If ObjIdn.IsErased Then Continue For
                Dim VtxEnt As Autodesk.AutoCAD.DatabaseServices.Vertex2d = ObjIdn.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                VtxLst.Add(New Vertex3d(VtxEnt.Position))
            Next

        Case "Polyline3d"
            ' NoBulges ends up True when the polyline carries "Bulge" xdata with at least one
            ' entry. That is the flag SetData writes when any vertex has a bulge.
            Dim NoBulges As Boolean = False
            Dim PlnEnt As Autodesk.AutoCAD.DatabaseServices.Polyline3d = PrcEnt
            Dim XatNam As List(Of String) = SupExtEntity.XdataNames(PlnEnt)
            If XatNam.Contains(BulApp) Then
                Dim BulVal As Array = PlnEnt.GetXDataForApplication(BulApp).AsArray
                NoBulges = BulVal.Length > 0
            End If
            ' A simple polyline without that flag can be sampled at whole parameters; any other
            ' polyline has to be walked vertex by vertex.
            If PlnEnt.PolyType = Autodesk.AutoCAD.DatabaseServices.Poly3dType.SimplePoly And NoBulges = False Then
                For ChkDbl As Double = 0 To PlnEnt.EndParam Step 1
                    VtxLst.Add(New Vertex3d(PlnEnt.GetPointAtParameter(ChkDbl)))
                Next
                ' On a closed polyline EndParam lands back on the start, so that repeated point is dropped.
                If PlnEnt.Closed Then VtxLst.RemoveAt(VtxLst.Count - 1)
            Else
                Dim IsTop As Boolean = False
                ' Vertex objects are opened through the current top transaction if there is one,
                ' and otherwise through a transaction started here and owned by this method.
                Dim ActTrn As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.TopTransaction
                If ActTrn Is Nothing Then
                    ActTrn = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    IsTop = True
                End If
                Try
                For Each ObjIdn As Autodesk.AutoCAD.DatabaseServices.ObjectId In PlnEnt
                    If ObjIdn.IsErased Then Continue For
                    Dim BulDbl As Double = 0.0
                    ' Vertices are only opened for reading here, so the transaction needs no
                    ' commit.
                    Dim VtxEnt As Autodesk.AutoCAD.DatabaseServices.PolylineVertex3d = ActTrn.GetObject(ObjIdn, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    ' VtxTyp is 0 for control vertices and 1 for any other vertex type.
                    Dim VtxTyp As Integer = IIf((VtxEnt.VertexType = Autodesk.AutoCAD.DatabaseServices.Vertex3dType.ControlVertex), 0, 1)
                    Dim VxbBuf As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = Nothing
                    If NoBulges = True Then VxbBuf = VtxEnt.GetXDataForApplication(BulApp)
                    If VxbBuf IsNot Nothing Then
                        Dim VxbArr As Array = VxbBuf.AsArray
                        ' Element 0 of the vertex xdata is the application name, and element 1 is
                        ' the real bulge value that SetData wrote. A vertex without that xdata
                        ' keeps bulge 0.
                        BulDbl = CType(VxbArr(1), Autodesk.AutoCAD.DatabaseServices.TypedValue).Value
                    End If
                    VtxLst.Add(New Vertex3d(VtxEnt.Position, BulDbl, VtxTyp))
                Next
                Finally
                    ' Only a transaction started here is disposed. Disposing it without a commit
                    ' discards it, which loses nothing because nothing was changed.
                    If IsTop = True Then ActTrn.Dispose()
                End Try
            End If

        Case "Spline"
            Dim SplEnt As Autodesk.AutoCAD.DatabaseServices.Spline = PrcEnt
            ' Fit points are used when the spline has them; otherwise its control points serve as
            ' the vertices.
            If SplEnt.HasFitData Then
                For ChkInt As Integer = 0 To SplEnt.NumFitPoints - 1
                    VtxLst.Add(New Vertex3d(SplEnt.GetFitPointAt(ChkInt)))
                Next
            Else
                For ChkInt As Integer = 0 To SplEnt.NumControlPoints - 1
                    VtxLst.Add(New Vertex3d(SplEnt.GetControlPointAt(ChkInt)))
                Next
            End If
            ' Each segment gets an estimated bulge on its start vertex. The last vertex is not
            ' touched by this loop.
            For ChkInt As Integer = 0 To VtxLst.Count - 2
                Dim BegPnt As Autodesk.AutoCAD.Geometry.Point3d = VtxLst(ChkInt + 0).Point
                Dim BegPar As Double = SplEnt.GetParameterAtPoint(BegPnt)
                Dim EndPnt As Autodesk.AutoCAD.Geometry.Point3d = VtxLst(ChkInt + 1).Point
                Dim EndPar As Double = SplEnt.GetParameterAtPoint(EndPnt)
                ' The midpoint of the two spline parameters gives the point on the curve compared
                ' with the chord midpoint. Unlike the feature line case, no tolerance test is
                ' applied, so a straight span yields a bulge near zero rather than exactly zero.
                Dim ChdPar As Double = (BegPar + EndPar) * 0.5
                Dim ChdPnt As Autodesk.AutoCAD.Geometry.Point3d = SupExtPoint3d.HalfWayTo(BegPnt, EndPnt)
                Dim ArcPnt As Autodesk.AutoCAD.Geometry.Point3d = SplEnt.GetPointAtParameter(ChdPar)

                Dim ChdLen As Double = SupExtMath.Distance(BegPnt, EndPnt, False)
                Dim BulLen As Double = SupExtMath.Distance(ChdPnt, ArcPnt, False)
                Dim BulDbl As Double = BulLen / (ChdLen * 0.5)
                If SupExtPoint3d.WhichSide(ArcPnt, BegPnt, EndPnt) < 0 Then BulDbl = BulDbl.Inverted
                VtxLst(ChkInt).Bulge = BulDbl
            Next

        Case "SurveyFigure"
            Dim FigEnt As Autodesk.Civil.DatabaseServices.SurveyFigure = PrcEnt
            ' Same sampling and bulge estimation as the feature line case: whole parameters for
            ' vertices, half parameters for bulges, and the repeated closing point removed.
            If FigEnt.EndParam > 0 Then
                For ChkDbl As Double = 0 To FigEnt.EndParam Step 1
                    VtxLst.Add(New Vertex3d(FigEnt.GetPointAtParameter(ChkDbl)))
                Next

                Dim IdxInt As Integer = 0
                For IdxPar As Double = 0.5 To FigEnt.EndParam Step 1
                    Dim BulDbl As Double = 0.0
                    Dim ArcPt1 As Autodesk.AutoCAD.Geometry.Point3d = VtxLst(Fix(IdxPar) + 0).Point
                    Dim ArcPt2 As Autodesk.AutoCAD.Geometry.Point3d = VtxLst(Fix(IdxPar) + 1).Point
                    Dim ChdPnt As Autodesk.AutoCAD.Geometry.Point3d = SupExtPoint3d.HalfWayTo(ArcPt1, ArcPt2)
                    Dim ArcPnt As Autodesk.AutoCAD.Geometry.Point3d = FigEnt.GetPointAtParameter(IdxPar)
                    If SupExtMath.PntEqual(ChdPnt, ArcPnt, False, 0.00000001) = False Then
                        Dim ChdLen As Double = SupExtMath.Distance(ArcPt1, ArcPt2, False)
                        Dim BulLen As Double = SupExtMath.Distance(ChdPnt, ArcPnt, False)
                        BulDbl = BulLen / (ChdLen * 0.5)
                        If SupExtPoint3d.WhichSide(ArcPnt, ArcPt1, ArcPt2) < 0 Then BulDbl = BulDbl.Inverted
                    End If
                    VtxLst(IdxInt).Bulge = BulDbl
                    IdxInt += 1
                Next
                If FigEnt.Closed Then VtxLst.RemoveAt(VtxLst.Count - 1)
            End If

    End Select

    ' Callers index this list directly, so types with no Case give them an empty list.
    Return VtxLst

End Function
'******************************************************************************************************************************************************************************************
Public Function GetNameDesc(ByVal ChkEnt As Autodesk.AutoCAD.DatabaseServices.Entity) As GenStrings.StringPair
    ' The default name is the object's handle in hexadecimal (handle 675 gives "2A3"), and the
    ' default description is empty.
    Dim NamPar As New GenStrings.StringPair(ChkEnt.ObjectId.Handle.Value.ToString("X"), "")
    ' Dispatch here uses the runtime class name (for example "AeccDbAlignment"), not the .NET type
    ' name that GetData uses.
    Select Case ChkEnt.ObjectId.ObjectClass.Name
        Case "AeccDbAlignment"
            Dim AliEnt As Autodesk.Civil.DatabaseServices.Alignment = ChkEnt
            NamPar = New GenStrings.StringPair(AliEnt.Name, AliEnt.Description)
        Case "AeccDbCatchmentArea"
            Dim CthEnt As Autodesk.Civil.DatabaseServices.Catchment = ChkEnt
            NamPar = New GenStrings.StringPair(CthEnt.Name, CthEnt.Description)
        Case "AeccDbSvFigure"
            Dim SvfEnt As Autodesk.Civil.DatabaseServices.SurveyFigure = ChkEnt
            NamPar = New GenStrings.StringPair(SvfEnt.Name, SvfEnt.Description)
        Case "AeccDbFeatureLine", "AeccDbAutoCorridorFeatureLine"
            Dim FtlEnt As Autodesk.Civil.DatabaseServices.FeatureLine = ChkEnt
            NamPar = New GenStrings.StringPair(FtlEnt.Name, FtlEnt.Description)
        Case Else
            ' Other entities may carry a name and a description under the "DSMW_XDATA"
            ' application. Each key that is present replaces only its own half of the pair.
            Dim XrdDic As Dictionary(Of String, String) = SupExtEntity.GetExtended(ChkEnt, "DSMW_XDATA")
            If XrdDic.ContainsKey("NAME") Then NamPar.Item1 = XrdDic("NAME")
            If XrdDic.ContainsKey("DESC") Then NamPar.Item2 = XrdDic("DESC")
    End Select
    Return NamPar
End Function
'******************************************************************************************************************************************************************************************
Public Function GetProperties(ByVal PrcEnt As Autodesk.AutoCAD.DatabaseServices.Entity) As Dictionary(Of String, Object)
    ' Collects measurements of a figure into a dictionary keyed by short codes. Per-segment grade,
    ' slope angle and run-to-rise ratio go into lists for simple statistics and into sums weighted
    ' by each segment's flat length.
    Dim DatDic As New Dictionary(Of String, Object)
    Dim GrdLst As New List(Of Double)
    Dim SlpLst As New List(Of Double)
    Dim RatLst As New List(Of Double)

    Dim VtxLst As List(Of Vertex3d) = GetData(PrcEnt)
    ' MidLst is indexed by segment, in step with VtxLst, and supplies the third point for each arc
    ' segment.
    Dim MidLst As List(Of Autodesk.AutoCAD.Geometry.Point3d) = SupExtCurve.MidPoints(PrcEnt)

    Dim FltLen As Double
    Dim SlpLen As Double
    Dim HgtDvw As Double

    Dim GrdSum As Double
    Dim RatSum As Double
    Dim SlpSum As Double

    ' With fewer than two vertices this loop does not run, so the lists stay empty and all totals
    ' stay 0.
    For ChkInt As Integer = 0 To VtxLst.Count - 2
        Dim P1Pnt As Autodesk.AutoCAD.Geometry.Point3d = VtxLst(ChkInt + 0).Point
        Dim P2Pnt As Autodesk.AutoCAD.Geometry.Point3d = VtxLst(ChkInt + 1).Point

        Dim FltDbl As Double
        Dim SlpDbl As Double
        ' A segment with a bulge is measured along the circle through its two ends and its curve
        ' midpoint, giving both the flat and the sloped arc length.
        If VtxLst(ChkInt).Bulge <> 0 Then
            Using CirArc As New Autodesk.AutoCAD.Geometry.CircularArc3d(P1Pnt, MidLst(ChkInt), P2Pnt)
                FltDbl = ExtCircularArc.ArcLength2D(CirArc)
                SlpDbl = ExtCircularArc.ArcLength3D(CirArc)
            End Using
        Else
            FltDbl = SupExtMath.Distance(P1Pnt, P2Pnt, False)
            SlpDbl = SupExtMath.Distance(P1Pnt, P2Pnt, True)
        End If
        Dim HgtDbl As Double = P2Pnt.Z - P1Pnt.Z
        ' Grade is rise over flat run in percent. Example: run 10 and rise 2 give 20, a slope of
        ' atan(0.2), about 11.31 degrees, and a ratio of 10/2 = 5. A zero run gives 0 for grade
        ' and slope.
        Dim GrdDbl As Double = IIf(FltDbl > 0, (HgtDbl / FltDbl) * 100, 0)
        Dim SlpBld As Double = IIf(FltDbl > 0, GenConvert.Rad2Deg(Math.Atan(HgtDbl / FltDbl)), 0)
        ' The ratio is run over rise, always positive. A flat segment (rise 0) reports 0 instead
        ' of dividing by zero.
        Dim RatDbl As Double = IIf(HgtDbl <> 0, Math.Abs(FltDbl) / Math.Abs(HgtDbl), 0)

        FltLen += FltDbl
        SlpLen += SlpDbl

        ' Weighting by flat length: segments of run 10 at grade 20 and run 30 at grade 0 give (200
        ' + 0) / 40 = 5, while the simple average is 10.
        GrdSum += GrdDbl * FltDbl
        RatSum += RatDbl * FltDbl
        SlpSum += SlpBld * FltDbl

        GrdLst.Add(GrdDbl)
        RatLst.Add(RatDbl)
        SlpLst.Add(SlpBld)

    Next

    Dim NamPar As GenStrings.StringPair = GetNameDesc(PrcEnt)
    ' HgtDvw is the height change from the first vertex to the last. An empty vertex list makes
    ' this index throw, so callers need a figure with at least one vertex.
    HgtDvw = VtxLst(VtxLst.Count - 1).Point.Z - VtxLst(0).Point.Z

    DatDic.Add("AreFlt", SupExtEntity.Area2D(PrcEnt))

    ' Elevation statistics use every vertex once. Closed figures have already had their repeated
    ' closing point removed by GetData.
    DatDic.Add("ElvAvg", GenDouble.Average(Vertex3dList.Elevations(VtxLst)))
    DatDic.Add("ElvMax", GenDouble.Maximum(Vertex3dList.Elevations(VtxLst)))
    DatDic.Add("ElvMin", GenDouble.Minimum(Vertex3dList.Elevations(VtxLst)))
    DatDic.Add("ElvMed", GenDouble.Median(Vertex3dList.Elevations(VtxLst)))

    DatDic.Add("FigCls", SupExtEntity.IsClosed(PrcEnt))
    DatDic.Add("FigDes", NamPar.Item2)
    DatDic.Add("FigNam", NamPar.Item1)

    DatDic.Add("GrdAvg", GenDouble.Average(GrdLst))
    DatDic.Add("GrdMax", GenDouble.Maximum(GrdLst))
    DatDic.Add("GrdMin", GenDouble.Minimum(GrdLst))
    ' The overall grade, slope and ratio use only the end-to-end height change over the summed
    ' flat run, so rises and falls between the ends cancel out.
    DatDic.Add("GrdOvr", IIf(FltLen > 0, (HgtDvw / FltLen) * 100, 0))
    DatDic.Add("GrdWgt", GenDouble.DivideBy(GrdSum, FltLen))

    ' The total lengths come from the curve itself, not from the segment sums above.
    DatDic.Add("LenFlt", SupExtCurve.Length2D(PrcEnt))
    DatDic.Add("LenSlp", SupExtCurve.Length3D(PrcEnt))

    DatDic.Add("RatAvg", GenDouble.Average(RatLst))
    DatDic.Add("RatMax", GenDouble.Maximum(RatLst))
    DatDic.Add("RatMin", GenDouble.Minimum(RatLst))
    DatDic.Add("RatOvr", IIf(HgtDvw <> 0, Math.Abs(FltLen) / Math.Abs(HgtDvw), 0))
    DatDic.Add("RatWgt", GenDouble.DivideBy(RatSum, FltLen))

    DatDic.Add("SlpAvg", GenDouble.Average(SlpLst))
    DatDic.Add("SlpMax", GenDouble.Maximum(SlpLst))
    DatDic.Add("SlpMin", GenDouble.Minimum(SlpLst))
    DatDic.Add("SlpOvr", IIf(FltLen > 0, GenConvert.Rad2Deg(Math.Atan(HgtDvw / FltLen)), 0))
    DatDic.Add("SlpWgt", GenDouble.DivideBy(SlpSum, FltLen))

    ' The count follows GetData, so a closed figure is counted without its repeated start point.
    DatDic.Add("VtxCnt", VtxLst.Count)
    DatDic.Add("VtxClk", SupExtPoint3d.Clockwise(Vertex3dList.Points(VtxLst)))

    Return DatDic
End Function
'******************************************************************************************************************************************************************************************
Public Function SetData(ByVal PrcEnt As Autodesk.AutoCAD.DatabaseServices.Entity, ByVal VtxLst As List(Of Vertex3d)) As Boolean

    ' Writes a vertex list back onto the entity, using the same type-name dispatch as GetData. The
    ' top transaction is used directly when 3D polyline vertices are added, so one must be active.
    Dim ActTrn As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.TopTransaction
    Dim RtnBoo As Boolean = False

    ' The entity may arrive open for reading, as it does from GetData callers, so it is upgraded
    ' before any change.
    If PrcEnt.IsWriteEnabled = False Then PrcEnt.UpgradeOpen()

    Dim SysNam As String = PrcEnt.GetType.Name
    Select Case SysNam
        Case "Arc"
            Dim ArcEnt As Autodesk.AutoCAD.DatabaseServices.Arc = PrcEnt
            ' The new arc passes through the new first and last points and keeps the old arc's
            ' midpoint. Its centre, radius and angles are then copied onto the existing arc.
            Using CirArc As New Autodesk.AutoCAD.Geometry.CircularArc3d(VtxLst(0).Point, SupExtArc.MidPoint(ArcEnt), VtxLst(1).Point)
                Using ChgArc As Autodesk.AutoCAD.DatabaseServices.Arc = ExtCircularArc.ToArc2D(CirArc)
                    ArcEnt.Center = ChgArc.Center
                    ArcEnt.Radius = ChgArc.Radius
                    ArcEnt.StartAngle = ChgArc.StartAngle
                    ArcEnt.EndAngle = ChgArc.EndAngle
                End Using
            End Using
        Case "FeatureLine"
            Dim FtlEnt As Autodesk.Civil.DatabaseServices.FeatureLine = PrcEnt
            ' Feature line editing is left to CivFeature.FeatureUpdate, with the current closed
            ' state passed along.
            CivFeature.FeatureUpdate(PrcEnt.ObjectId, VtxLst, FtlEnt.Closed)
        Case "Line"
            Dim LinEnt As Autodesk.AutoCAD.DatabaseServices.Line = PrcEnt
            LinEnt.StartPoint = VtxLst(0).Point
            LinEnt.EndPoint = VtxLst(1).Point
        Case "Mline"
            Dim MlnEnt As Autodesk.AutoCAD.DatabaseServices.Mline = PrcEnt
            ' DifInt > 0 means the multiline has too many vertices and trailing ones are removed;
            ' below 0, vertices are appended. Example: 5 vertices and a list of 3 remove two from
            ' the end.
            Dim DifInt As Integer = MlnEnt.NumberOfVertices - VtxLst.Count
            For ChkInt As Integer = 1 To Math.Abs(DifInt) Step 1
                If DifInt > 0 Then
                    MlnEnt.RemoveLastSegment(MlnEnt.VertexAt(MlnEnt.NumberOfVertices - 1))
                ElseIf DifInt < 0 Then
                    ' Appended vertices start at the origin only to make room; the loop below
                    ' moves every vertex to its list point.
                    MlnEnt.AppendSegment(New Autodesk.AutoCAD.Geometry.Point3d)
                End If
            Next
            For ChkInt As Integer = 0 To MlnEnt.NumberOfVertices - 1
                MlnEnt.MoveVertexAt(ChkInt, VtxLst(ChkInt).Point)
            Next
            SupExtEntity.Update(MlnEnt)
        Case "Polyline"
            Dim PlnEnt As Autodesk.AutoCAD.DatabaseServices.Polyline = PrcEnt
            ' The vertex count is first made equal to the list length, so the SetPointAt and
            ' SetBulgeAt loop stays in range.
            Dim DifInt As Integer = PlnEnt.NumberOfVertices - VtxLst.Count
            For ChkInt As Integer = 1 To Math.Abs(DifInt) Step 1
                If DifInt > 0 Then
                    PlnEnt.RemoveVertexAt(PlnEnt.NumberOfVertices - 1)
                ElseIf DifInt < 0 Then
                    ' Inserting at index 0 is harmless because every point and bulge is
                    ' overwritten afterward.
                    PlnEnt.AddVertexAt(0, New Autodesk.AutoCAD.Geometry.Point2d, 0.0, 0.0, 0.0)
                End If
            Next
            For ChkInt As Integer = 0 To VtxLst.Count - 1
                ' Only X and Y are written; the lightweight polyline keeps its single existing
                ' elevation.
                PlnEnt.SetPointAt(ChkInt, SupExtPoint3d.To2D(VtxLst(ChkInt).Point))
                PlnEnt.SetBulgeAt(ChkInt, VtxLst(ChkInt).Bulge)
            Next

        Case "Polyline3d"
            Dim PlnEnt As Autodesk.AutoCAD.DatabaseServices.Polyline3d = PrcEnt
            Dim NewXrd As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
            ' When any vertex has a bulge, the polyline is marked with "Bulge" xdata. That entry
            ' is what GetData tests before reading bulges from the vertices.
            If Vertex3dList.HasBulges(VtxLst) Then
                Dim ActDbs As Autodesk.AutoCAD.DatabaseServices.Database = SupExtDatabase.ActDbs
                SupExtDatabase.RegAppAdd(ActDbs, BulApp)
                NewXrd = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
                NewXrd.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataRegAppName, BulApp))
                NewXrd.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString, "1.0"))
                PlnEnt.XData = NewXrd
            ElseIf SupExtEntity.XdataNames(PlnEnt).Contains(BulApp) Then
                NewXrd = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
                NewXrd.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataRegAppName, BulApp))
                PlnEnt.XData = NewXrd
            End If

            ' All existing vertices are erased and rebuilt from the list, which handles any change
            ' in vertex count.
            For Each ObjIdn As Autodesk.AutoCAD.DatabaseServices.ObjectId In PlnEnt
                If ObjIdn.IsErased Then Continue For
                Using PlnVtx As Autodesk.AutoCAD.DatabaseServices.PolylineVertex3d = ObjIdn.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                    PlnVtx.Erase()
                End Using
            Next

            ' Each new vertex takes the polyline's colour, and carries its bulge as a real in
            ' vertex xdata only when the list has bulges.
            For Each NewVtx As Vertex3d In VtxLst
                Using NewPls As New Autodesk.AutoCAD.DatabaseServices.PolylineVertex3d
                    NewPls.Position = NewVtx.Point
                    NewPls.Color = PlnEnt.Color
                    If Vertex3dList.HasBulges(VtxLst) = True Then
                        NewXrd = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
                        NewXrd.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataRegAppName, BulApp))
                        NewXrd.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataReal, NewVtx.Bulge))
                        NewPls.XData = NewXrd
                    End If
                    PlnEnt.AppendVertex(NewPls)
                    ' The new vertex must be added to the transaction, or it is never saved to the
                    ' database.
                    ActTrn.AddNewlyCreatedDBObject(NewPls, True)
                End Using
            Next

        Case "Spline"
            Dim SplEnt As Autodesk.AutoCAD.DatabaseServices.Spline = PrcEnt
            ' Fit points are replaced only when the counts match. A spline without fit data, or
            ' one with a different count, is left unchanged.
            If SplEnt.NumFitPoints = VtxLst.Count Then
                For ChkInt As Integer = 0 To SplEnt.NumFitPoints - 1
                    SplEnt.SetFitPointAt(ChkInt, VtxLst(ChkInt).Point)
                Next
            End If

        Case "SurveyFigure"
            Dim FreEnt As Autodesk.Civil.DatabaseServices.SurveyFigure = PrcEnt

    End Select

    Return RtnBoo
End Function
'******************************************************************************************************************************************************************************************
<System.Runtime.CompilerServices.Extension()>
Public Function SetElevList(ByVal PrcEnt As Autodesk.AutoCAD.DatabaseServices.Entity, ByVal ElvLst As List(Of Double)) As Boolean

    Dim RtnBoo As Boolean = False

    ' Applies one elevation per vertex, in the same vertex order that GetData returns.
    If PrcEnt.IsWriteEnabled = False Then PrcEnt.UpgradeOpen()

    Dim SysNam As String = PrcEnt.GetType.Name
    Select Case SysNam
        Case "Face"
            Dim FacEnt As Autodesk.AutoCAD.DatabaseServices.Face = PrcEnt
            ' Each of the four corners finds its elevation through its index among the distinct
            ' corners, so corners that share a position get the same value.
            Dim PtsLst As List(Of Autodesk.AutoCAD.Geometry.Point3d) = SupExtFace.UniquePoints(FacEnt)
            For ChkInt As Short = 0 To 3
                Dim FacPnt As Autodesk.AutoCAD.Geometry.Point3d = FacEnt.GetVertexAt(ChkInt)
                FacPnt.SetElevAbsolute(ElvLst(PtsLst.IndexOf(FacPnt)))
                FacEnt.SetVertexAt(ChkInt, FacPnt)
            Next

        Case "FeatureLine"
            Dim IdxInt As Integer = 0
            Dim FtlEnt As Autodesk.Civil.DatabaseServices.FeatureLine = PrcEnt
            Dim FtlObj = FtlEnt.AcadObject
            ' GetPoints returns a flat x,y,z array, so stepping 3 from index 2 visits every Z
            ' value.
            Dim PtsArr As Double() = FtlObj.GetPoints
            For ChkInt As Integer = 2 To PtsArr.Length Step 3
                ' The point array of a closed feature line repeats the start, but GetData dropped
                ' that point. Example: 4 distinct vertices give 5 points, so the fifth Z (index
                ' 14) reuses ElvLst(0).
                If FtlEnt.Closed And IdxInt = ElvLst.Count Then
                    PtsArr(ChkInt) = ElvLst(0)
                Else
                    PtsArr(ChkInt) = ElvLst(IdxInt)
                End If
                IdxInt += 1
            Next
            FtlObj.SetPointsElevation(PtsArr)

        Case "Line"
            Dim LinEnt As Autodesk.AutoCAD.DatabaseServices.Line = PrcEnt
            With LinEnt
                .StartPoint.SetElevAbsolute(ElvLst(0))
                .EndPoint.SetElevAbsolute(ElvLst(1))
            End With

        Case "Mline"
            Dim MlnEnt As Autodesk.AutoCAD.DatabaseServices.Mline = PrcEnt
            For ChkInt As Integer = 0 To MlnEnt.NumberOfVertices - 1
                Dim PlnPnt As Autodesk.AutoCAD.Geometry.Point3d = MlnEnt.VertexAt(ChkInt)
                PlnPnt.SetElevAbsolute(ElvLst(ChkInt))
                MlnEnt.MoveVertexAt(ChkInt, PlnPnt)
            Next

        Case "Polyline"
            Dim PlnEnt As Autodesk.AutoCAD.DatabaseServices.Polyline = PrcEnt
            ' A lightweight polyline has only one elevation, so the list's average is used.
            PlnEnt.Elevation = GenDouble.Average(ElvLst)

        Case "Polyline3d"
            Dim IdxInt As Integer = 0
            Dim PlnEnt As Autodesk.AutoCAD.DatabaseServices.Polyline3d = PrcEnt
            ' Vertices are matched to the list in database order, skipping erased ones, as GetData
            ' does.
            For Each ObjIdn As Autodesk.AutoCAD.DatabaseServices.ObjectId In PlnEnt
                If ObjIdn.IsErased Then Continue For
                Dim PlnVtx As Autodesk.AutoCAD.DatabaseServices.PolylineVertex3d = ObjIdn.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                With PlnVtx
                    Dim PlnPnt As Autodesk.AutoCAD.Geometry.Point3d = .Position
                    PlnPnt.SetElevAbsolute(ElvLst(IdxInt))
                    .Position = PlnPnt
                    IdxInt += 1
                End With
            Next

        Case "Spline"
            Dim SplEnt As Autodesk.AutoCAD.DatabaseServices.Spline = PrcEnt
            ' As in SetData, fit points change only when the counts match.
            If SplEnt.NumFitPoints = ElvLst.Count Then
                For ChkInt As Integer = 0 To SplEnt.NumFitPoints - 1
                    Dim SplPnt As Autodesk.AutoCAD.Geometry.Point3d = SplEnt.GetFitPointAt(ChkInt)
                    SplPnt.SetElevAbsolute(ElvLst(ChkInt))
                    SplEnt.SetFitPointAt(ChkInt, SplPnt)
                Next
            End If

        Case "SurveyFigure"
            Dim FreEnt As Autodesk.Civil.DatabaseServices.SurveyFigure = PrcEnt
            ' Elevations go to the figure's PI points by index, so the list must have at least as
            ' many entries.
            For ChkInt As Integer = 0 To FreEnt.PIPointsCount - 1
                FreEnt.SetPointElevation(ChkInt, ElvLst(ChkInt))
            Next
    End Select

    Return RtnBoo
End Function
'******************************************************************************************************************************************************************************************
Public Sub FigClose(ByVal FigOid As Autodesk.AutoCAD.DatabaseServices.ObjectId, Optional ByVal BldCls As Boolean = False)
    ' Closes an open figure, either straight back to the start or, with BldCls, through an extra
    ' point from SupExtPolyline.PolyBldgClose. The figure is opened through the top transaction,
    ' so one must be active.
    Dim ActTrn As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.TopTransaction
    Dim FigEnt As Autodesk.AutoCAD.DatabaseServices.Entity = ActTrn.GetObject(FigOid, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
    ' A figure that is already closed is left as it is.
    Dim RtnBoo As Boolean = SupExtEntity.IsClosed(FigEnt)
    If RtnBoo = False Then
        If BldCls = True Then
            Dim VtxLst As List(Of Vertex3d) = GetData(FigEnt)
            ' The closing point is computed from the figure's vertex points. If it is not valid,
            ' nothing is changed.
            Dim BldPnt As Autodesk.AutoCAD.Geometry.Point3d = SupExtPolyline.PolyBldgClose(Vertex3dList.Points(VtxLst))
            If SupExtPoint3d.IsValid(BldPnt) = True Then
                Select Case FigEnt.GetType.Name
                    Case "FeatureLine"
                        Dim FtlEnt As Autodesk.Civil.DatabaseServices.FeatureLine = FigEnt
                        ' The feature line is put back to read mode before the join command below,
                        ' which changes the same object.
                        FigEnt.DowngradeOpen()
                        Dim SpcOid As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null
                        ' The connecting polyline is created and committed in its own transaction,
                        ' so it exists in the drawing with an ObjectId before the command receives
                        ' it.
                        Using ActTrn2 As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            Dim SpcBtr As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                            Dim NewPts As New Autodesk.AutoCAD.Geometry.Point3dCollection
                            NewPts.Add(FtlEnt.EndPoint)
                            NewPts.Add(BldPnt)
                            NewPts.Add(FtlEnt.StartPoint)
                            ' The 3-point link runs end, closing point, start, so its ends meet
                            ' the feature line's two ends.
                            Using NewPls As New Autodesk.AutoCAD.DatabaseServices.Polyline3d(Autodesk.AutoCAD.DatabaseServices.Poly3dType.SimplePoly, NewPts, False)
                                NewPls.SetPropertiesFrom(FigEnt)
                                SpcBtr.AppendEntity(NewPls)
                                ActTrn2.AddNewlyCreatedDBObject(NewPls, True)
                                SpcOid = NewPls.ObjectId
                            End Using
                            ActTrn2.Commit()
                        End Using
                        ' The command gets the feature line, the new polyline and an empty string
                        ' that ends the selection.
                        Using CmdRsb As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
                            CmdRsb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.LispDataType.Text, "_JOINFEATURES"))
                            CmdRsb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.LispDataType.ObjectId, FigOid))
                            CmdRsb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.LispDataType.ObjectId, SpcOid))
                            CmdRsb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.LispDataType.Text, ""))
                            SupExtEditor.RunCommand(CmdRsb)
                        End Using
                    Case "Mline"
                        Dim MlnEnt As Autodesk.AutoCAD.DatabaseServices.Mline = FigEnt
                        ' The closing point becomes the last vertex, and the closing segment runs
                        ' from it back to the start.
                        MlnEnt.AppendSegment(BldPnt)
                        MlnEnt.IsClosed = True

                    Case "Polyline"
                        Dim PlnEnt As Autodesk.AutoCAD.DatabaseServices.Polyline = FigEnt
                        ' Added at the end of the vertex list in 2D with zero bulge and width, so
                        ' the new segments stay straight.
                        PlnEnt.AddVertexAt(PlnEnt.NumberOfVertices, SupExtPoint3d.To2D(BldPnt), 0.0, 0.0, 0.0)
                        PlnEnt.Closed = True

                    Case "Polyline2d"
                        Dim PlnEnt As Autodesk.AutoCAD.DatabaseServices.Polyline2d = FigEnt
                        Using VtxEnt As New Autodesk.AutoCAD.DatabaseServices.Vertex2d
                            VtxEnt.SetPropertiesFrom(PlnEnt)
                            VtxEnt.Position = BldPnt
                            PlnEnt.AppendVertex(VtxEnt)
                            ' The new vertex must be added to the transaction, or it is never
                            ' saved to the database.
                            ActTrn.AddNewlyCreatedDBObject(VtxEnt, True)
                        End Using
                        PlnEnt.Closed = True

                    Case "Polyline3d"
                        Dim PlnEnt As Autodesk.AutoCAD.DatabaseServices.Polyline3d = FigEnt
                        Using VtxEnt As New Autodesk.AutoCAD.DatabaseServices.PolylineVertex3d
                            VtxEnt.SetPropertiesFrom(PlnEnt)
                            VtxEnt.Position = BldPnt
                            PlnEnt.AppendVertex(VtxEnt)
                            ActTrn.AddNewlyCreatedDBObject(VtxEnt, True)
                        End Using
                        PlnEnt.Closed = True
                End Select

            End If
        Else

            Select Case FigEnt.GetType.Name
                Case "FeatureLine"
                    FigEnt.DowngradeOpen()
                    Dim FtlEnt As Autodesk.Civil.DatabaseServices.FeatureLine = FigEnt
                    ' Without a closing point, a straight two-point polyline from start to end is
                    ' built and joined the same way as above.
                    If FtlEnt.Closed = False Then
                        Dim SpcOid As Autodesk.AutoCAD.DatabaseServices.ObjectId = Autodesk.AutoCAD.DatabaseServices.ObjectId.Null
                        Using ActTrn2 As Autodesk.AutoCAD.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                            Dim SpcBtr As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                            Dim NewPts As New Autodesk.AutoCAD.Geometry.Point3dCollection
                            NewPts.Add(FtlEnt.StartPoint)
                            NewPts.Add(FtlEnt.EndPoint)
                            Using NewPls As New Autodesk.AutoCAD.DatabaseServices.Polyline3d(Autodesk.AutoCAD.DatabaseServices.Poly3dType.SimplePoly, NewPts, False)
                                NewPls.SetPropertiesFrom(FigEnt)
                                SpcBtr.AppendEntity(NewPls)
                                ActTrn2.AddNewlyCreatedDBObject(NewPls, True)
                                SpcOid = NewPls.ObjectId
                            End Using
                            ActTrn2.Commit()
                        End Using
                        Using CmdRsb As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
                            CmdRsb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.LispDataType.Text, "_JOINFEATURES"))
                            CmdRsb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.LispDataType.ObjectId, FigOid))
                            CmdRsb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.LispDataType.ObjectId, SpcOid))
                            CmdRsb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.LispDataType.Text, ""))
                            SupExtEditor.RunCommand(CmdRsb)
                        End Using
                    End If

                Case "Mline"
                    Dim MlnEnt As Autodesk.AutoCAD.DatabaseServices.Mline = FigEnt
                    MlnEnt.IsClosed = True

                Case "Polyline"
                    Dim PlnEnt As Autodesk.AutoCAD.DatabaseServices.Polyline = FigEnt
                    PlnEnt.Closed = True

                Case "Polyline2d"
                    Dim PlnEnt As Autodesk.AutoCAD.DatabaseServices.Polyline2d = FigEnt
                    PlnEnt.Closed = True

                Case "Polyline3d"
                    Dim PlnEnt As Autodesk.AutoCAD.DatabaseServices.Polyline3d = FigEnt
                    PlnEnt.Closed = True

                Case "Spline"
                    FigEnt.DowngradeOpen()
                    Using CmdRsb As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
                        ' Splines are closed by running the spline edit command with its close
                        ' option on the figure.
                        CmdRsb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.LispDataType.Text, "_SPLINEDIT"))
                        CmdRsb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.LispDataType.ObjectId, FigOid))
                        CmdRsb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.LispDataType.Text, "_C"))
                        CmdRsb.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.LispDataType.Text, ""))
                        SupExtEditor.RunCommand(CmdRsb)
                    End Using
            End Select
        End If
    End If
End Sub
'******************************************************************************************************************************************************************************************
Public Sub FigOrigin(ByVal FigOid As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByVal NewOrg As Autodesk.AutoCAD.Geometry.Point3d)
    ' Rotates the vertex order so that NewOrg becomes the first vertex, keeping the figure's
    ' shape. Nothing changes unless NewOrg equals one of the vertex points and is not already
    ' first.
    Dim FigEnt As Autodesk.AutoCAD.DatabaseServices.Entity = FigOid.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
    Dim VtxLst As List(Of Vertex3d) = GetData(FigEnt)
    Dim PntLst As List(Of Autodesk.AutoCAD.Geometry.Point3d) = Vertex3dList.Points(VtxLst)
    If PntLst.Contains(NewOrg) Then
        If PntLst(0).Equals(NewOrg) = False Then
            Dim NewIdx As Integer = PntLst.IndexOf(NewOrg)
            Dim NewLst As New List(Of Vertex3d)
            ' Example: vertices A,B,C,D with C as the new origin give C,D,A,B.
            For ChkInt As Integer = NewIdx To VtxLst.Count - 1 Step 1
                NewLst.Add(VtxLst(ChkInt))
            Next
            For ChkInt As Integer = 0 To NewIdx - 1 Step 1
                NewLst.Add(VtxLst(ChkInt))
            Next

            ' With two vertices the rotation reverses the single segment, so the bulge changes
            ' sign. NewLst(1) is the same object as VtxLst(0), so its bulge has to be read before
            ' that entry is zeroed on the next line.
            If PntLst.Count = 2 Then
                NewLst(0).Bulge = VtxLst(0).Bulge.Inverted
                NewLst(1).Bulge = 0
            End If
            SetData(FigEnt, NewLst)
        End If
    End If
End Sub
'******************************************************************************************************************************************************************************************
Public Sub FigReverse(ByVal FigOid As Autodesk.AutoCAD.DatabaseServices.ObjectId)
    Dim FigEnt As Autodesk.AutoCAD.DatabaseServices.Entity = FigOid.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
    ' GetData is called twice to get two separate sets of vertex objects. Writing reversed values
    ' over the list being read would lose values that are still needed.
    Dim OldLst As List(Of Vertex3d) = GetData(FigEnt)
    Dim RevLst As List(Of Vertex3d) = GetData(FigEnt)
    For Idx As Integer = 0 To OldLst.Count - 1
        ' Example: A(b0),B(b1),C(b2) becomes C,B,A with bulges inverted b1, inverted b0 and
        ' inverted b2. Each segment keeps its own bulge, inverted because it is now traversed the
        ' other way.
        RevLst(Idx).Point = OldLst(OldLst.Count - Idx - 1).Point
        If Idx < (OldLst.Count - 1) Then
            RevLst(Idx).Bulge = OldLst(OldLst.Count - Idx - 2).Bulge.Inverted
        Else
            RevLst(Idx).Bulge = OldLst(OldLst.Count - 1).Bulge.Inverted
        End If
    Next
    SetData(FigEnt, RevLst)
End Sub
'******************************************************************************************************************************************************************************************
Public Sub FigStraighten(ByVal FigOid As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByVal BegPnt As Autodesk.AutoCAD.Geometry.Point3d, ByVal EndPnt As Autodesk.AutoCAD.Geometry.Point3d)
    ' Removes every vertex strictly between the two given vertex points, leaving one segment
    ' between them.
    Dim FigEnt As Autodesk.AutoCAD.DatabaseServices.Entity = FigOid.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
    Dim VtxLst As List(Of Vertex3d) = GetData(FigEnt)

    Dim BegIdx As Integer = Vertex3dList.IndexOf(VtxLst, BegPnt)
    Dim EndIdx As Integer = Vertex3dList.IndexOf(VtxLst, EndPnt)
    ' The pair is ordered so that BegIdx is the smaller index, whichever point the caller gave
    ' first.
    If BegIdx > EndIdx Then
        GenSystem.SwapWith(Of Autodesk.AutoCAD.Geometry.Point3d)(BegPnt, EndPnt)
        GenSystem.SwapWith(Of Integer)(BegIdx, EndIdx)
    End If
    ' Removal runs backward so earlier indices stay valid. Example: BegIdx 1 and EndIdx 4 remove
    ' index 3, then 2.
    For ChkIdx As Integer = EndIdx - 1 To BegIdx + 1 Step -1
        VtxLst.RemoveAt(ChkIdx)
    Next
    SetData(FigEnt, VtxLst)
End Sub
'******************************************************************************************************************************************************************************************
Public Function FigGapMinMax(ByVal FigOid As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByVal MinMax As Integer) As SupExtPoint3d.Point3dPair
    ' Finds the shortest (MinMax = -1) or longest (MinMax = 1) flat distance between two sample
    ' points on the figure that are not neighbours in the sample list. Only pairs accepted by the
    ' PntIntersects test count.
    Dim MinMaxPar As New SupExtPoint3d.Point3dPair
    Dim BulBol As Boolean = False
    ' Lightweight polylines report bulges directly; any other figure is checked through its
    ' GetData vertex list.
    If FigOid.ObjectClass.Name = "AcDbPolyline" Then
        BulBol = CType(FigOid.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Polyline).HasBulges
    Else
        Dim FigEnt As Autodesk.AutoCAD.DatabaseServices.Entity = FigOid.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
        Dim VtxLst As List(Of Vertex3d) = GetData(FigEnt)
        BulBol = Vertex3dList.HasBulges(VtxLst)
    End If

    ' For curved figures searched for the longest gap, extra samples are taken every 0.25 drawing
    ' units of length along each segment.
    Dim BulDst As Double = 0.25
    Dim PntLst As New List(Of Double)
    Dim FigCrv As Autodesk.AutoCAD.DatabaseServices.Curve = FigOid.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
    ' Each whole parameter from the start up to EndParam - 1 is one sample, so a figure's end
    ' point is sampled only if it shares a position with an earlier vertex.
    For Dcl As Double = FigCrv.StartParam To FigCrv.EndParam - 1 Step 1
        PntLst.Add(Dcl)
        If BulBol Then
            If MinMax > 0 Then
                Dim T1 As Double = FigCrv.GetDistanceAtParameter(Dcl + 0.0001)
                Dim T2 As Double = FigCrv.GetDistanceAtParameter(Dcl + 0.9999)
                ' Example: a segment running from length 10 to 11.5 adds samples at 10.25, 10.5,
                ' 10.75, 11.0 and 11.25. The 0.0001 offsets keep T1 and T2 inside the segment.
                For Dst As Double = T1 + BulDst To T2 - BulDst Step BulDst
                    Dim Par As Double = FigCrv.GetParameterAtDistance(Dst)
                    PntLst.Add(Par)
                Next
            End If
        End If
    Next
    ' Sorting puts the extra samples between their vertex parameters, so list neighbours are also
    ' neighbours along the curve.
    PntLst.Sort()

    Dim DclLst As New List(Of Autodesk.AutoCAD.Geometry.Point3d)
    For Each ChkPar As Double In PntLst
        Dim ChkPnt As Autodesk.AutoCAD.Geometry.Point3d = FigCrv.GetPointAtParameter(ChkPar)
        ' Each sample is snapped onto the curve before it is measured.
        ChkPnt = FigCrv.GetClosestPointTo(ChkPnt, False)
        DclLst.Add(ChkPnt)
    Next

    ' Any MinMax other than 1 or -1 starts at Double.MaxValue and is never updated, which returns
    ' the empty default pair.
    Dim MinMaxLen As Double = IIf(MinMax = 1, Double.MinValue, Double.MaxValue)
    For IdxInt As Integer = 0 To DclLst.Count - 1
        Dim ChkPnt As Autodesk.AutoCAD.Geometry.Point3d = DclLst(IdxInt)

        For JdxInt As Integer = IdxInt To DclLst.Count - 1
            ' A point is never paired with itself or with its immediate neighbour in the list.
            If Math.Abs(IdxInt - JdxInt) <= 1 Then Continue For
            Dim SrcPnt As Autodesk.AutoCAD.Geometry.Point3d = DclLst(JdxInt)
            Dim MatLst As List(Of Autodesk.AutoCAD.Geometry.Point3d) = SupExtPoint3d.PntIntersects(DclLst, ChkPnt, SrcPnt, Nothing)
            ' Only pairs for which PntIntersects returns no points against the sample list are
            ' measured. Ties keep the first pair found.
            If MatLst.Count = 0 Then
                Dim ChkLen As Double = SupExtMath.Distance(ChkPnt, SrcPnt, False)
                If MinMax = -1 Then
                    If ChkLen < MinMaxLen Then
                        MinMaxPar = New SupExtPoint3d.Point3dPair(ChkPnt, SrcPnt)
                        MinMaxLen = ChkLen
                    End If
                ElseIf MinMax = 1 Then
                    If ChkLen > MinMaxLen Then
                        MinMaxPar = New SupExtPoint3d.Point3dPair(ChkPnt, SrcPnt)
                        MinMaxLen = ChkLen
                    End If
                End If

            End If
        Next
    Next

    Return MinMaxPar
End Function
'******************************************************************************************************************************************************************************************
Public Function FigSegMinMax(ByVal FigOid As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByVal MinMax As Integer) As SupExtPoint3d.Point3dPair
    ' Returns the end points of the shortest (MinMax = -1) or longest (MinMax = 1) straight
    ' segment, measured in plan.
    Dim MinMaxPar As New SupExtPoint3d.Point3dPair
    Dim FigEnt As Autodesk.AutoCAD.DatabaseServices.Entity = FigOid.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
    Dim VtxLst As List(Of Vertex3d) = GetData(FigEnt)
    ' Figures with any bulge are not measured, and the empty default pair is returned.
    If Vertex3dList.HasBulges(VtxLst) = False Then

        Dim MinMaxLen As Double = IIf(MinMax = 1, Double.MinValue, Double.MaxValue)
        For ChkInt As Integer = 0 To VtxLst.Count - 2
            Dim BegPnt As Autodesk.AutoCAD.Geometry.Point3d = VtxLst(ChkInt + 0).Point
            Dim EndPnt As Autodesk.AutoCAD.Geometry.Point3d = VtxLst(ChkInt + 1).Point
            ' Strict comparisons mean that among equal-length segments the earliest one is kept.
            Dim ChkLen As Double = SupExtMath.Distance(BegPnt, EndPnt, False)
            If MinMax = -1 Then
                If ChkLen < MinMaxLen Then
                    MinMaxPar = New SupExtPoint3d.Point3dPair(BegPnt, EndPnt)
                    MinMaxLen = ChkLen
                End If
            ElseIf MinMax = 1 Then
                If ChkLen > MinMaxLen Then
                    MinMaxPar = New SupExtPoint3d.Point3dPair(BegPnt, EndPnt)
                    MinMaxLen = ChkLen
                End If
            End If
        Next
    End If
    ' With fewer than two vertices, bulges present or an unknown MinMax value, the pair is still
    ' the default one created at the top.
    Return MinMaxPar
End Function
'******************************************************************************************************************************************************************************************

End Module
