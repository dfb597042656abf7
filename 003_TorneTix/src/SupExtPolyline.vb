' Extension helpers for AutoCAD lightweight polylines. They read vertex data, find and reorder
' vertices, close nearly closed outlines, and drop collinear or unneeded vertices. They also
' convert 3D polylines to lightweight ones and build closed shadow outlines from four corner
' points. RemoveInline and Weed first collect indices against the unchanged geometry, then delete
' from the highest index down, so earlier deletions don't shift pending ones. Reverse relies on
' SetOrigin, which relies on IndexOf to pick the new start vertex. Audit and SetOrigin upgrade a
' read-open entity themselves; RemoveInline and Weed don't, so their caller must pass an entity
' already open for write.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Public Module SupExtPolyline

#Region "    'Check Polyline Object and fix if not Closed properly"

    ''' <summary>
    ''' Treats an open polyline whose last vertex sits on its first as closed. The duplicate last
    ''' vertex is dropped and the Closed flag is set instead, so the outline doesn't carry a
    ''' zero-length closing segment. Polylines already flagged closed are left untouched.
    ''' </summary>
    Public Sub Audit(ByRef PlnObj As Polyline)
        If PlnObj.Closed = True Then Exit Sub
        Dim StlPnt As Point3d = PlnObj.GetPoint3dAt(0)
        Dim EndPnt As Point3d = PlnObj.GetPoint3dAt(PlnObj.NumberOfVertices - 1)
        ' The gap is passed through GenDouble.RoundTo with 2 before the 0.05 test. Only a gap
        ' still under 0.05 after that counts as coincident.
        Dim PntDis As Double = GenDouble.RoundTo(SupExtPoint3d.DistanceTo(StlPnt, EndPnt, False), 2)
        If PntDis < 0.05 Then
            ' Removing a vertex needs write access, so an entity opened for read is upgraded
            ' first.
            If PlnObj.IsWriteEnabled = False Then PlnObj.UpgradeOpen()
            PlnObj.RemoveVertexAt(PlnObj.NumberOfVertices - 1)
            PlnObj.Closed = True
        End If
    End Sub

#End Region

#Region "    'Check if Polyline vertices are clockwise"

    <System.Runtime.CompilerServices.Extension> _
 Public Function Clockwise(ByVal PlnObj As Polyline) As Boolean
        Dim PntLst As New List(Of Point3d)
        For cnt As Integer = 0 To PlnObj.NumberOfVertices - 1
            PntLst.Add(PlnObj.GetPoint3dAt(cnt))
        Next
        Return SupExtPoint3d.Clockwise(PntLst)
    End Function

#End Region

#Region "    'Get Endpoints of Polyline Object"

    <System.Runtime.CompilerServices.Extension> _
 Public Function EndPoints(ByVal PlnObj As Polyline) As List(Of Point3d)
        Dim LstPnt As New List(Of Point3d)
        For cnt As Integer = 0 To PlnObj.NumberOfVertices - 1
            LstPnt.Add(PlnObj.GetPoint3dAt(cnt))
        Next
        Return LstPnt
    End Function

#End Region

#Region "    'Get First Index of Polyline Object"

    <System.Runtime.CompilerServices.Extension> _
 Public Function First(ByVal PlnObj As Polyline) As Integer
        Return 0
    End Function

#End Region

#Region "    'Get Point3dlist & Bulgelist from Polyline Object"

    <System.Runtime.CompilerServices.Extension> _
 Public Sub GetData(ByVal PlnObj As Polyline, ByRef PntLst As List(Of Point3d), ByRef BulLst As List(Of Double))
        PntLst = New List(Of Point3d)
        BulLst = New List(Of Double)
        For cnt As Integer = 0 To PlnObj.NumberOfVertices - 1
            PntLst.Add(PlnObj.GetPoint3dAt(cnt))
            BulLst.Add(PlnObj.GetBulgeAt(cnt))
        Next
    End Sub

#End Region

#Region "    'Get Last Index of Polyline Object"

    <System.Runtime.CompilerServices.Extension> _
 Public Function Last(ByVal PlnObj As Polyline) As Integer
        Return PlnObj.NumberOfVertices - 1
    End Function

#End Region

#Region "    'Get Entity's Index closest to point"

    ''' <summary>
    ''' Get Entity's Index closest to point
    ''' </summary>
    ''' <param name="PlnObj">DotNet Polyline Entity</param>
    ''' <param name="ChkPnt">Point to check</param>
    ''' <param name="TolVal">Tolerance Value</param>
    ''' <returns>Polyline's Node Index or -1</returns>
    <System.Runtime.CompilerServices.Extension> Public Function IndexOf(
 ByVal PlnObj As Polyline,
 ByVal ChkPnt As Point3d,
 Optional ByVal TolVal As Double = Double.MaxValue) As Integer
        ' Distances are measured in 2D, so Z is ignored. A vertex is taken only if it is within
        ' TolVal and strictly nearer than the best so far, so ties keep the lower index. Example:
        ' vertices (0,0) and (10,0) with check point (3,0) give index 0 at distance 3 when TolVal
        ' is 5, and -1 when TolVal is 2. With the default tolerance any non-empty polyline yields
        ' its nearest vertex.
        Dim IndVal As Integer = -1
        Dim ChkPnt2d As Point2d = ChkPnt.To2D
        Dim ShtDis As Double = Double.MaxValue
        For cnt As Integer = 0 To PlnObj.NumberOfVertices - 1
            Dim Pnt2d As Point2d = PlnObj.GetPoint2dAt(cnt)
            Dim ChkDis As Double = ChkPnt2d.GetDistanceTo(Pnt2d)
            If ChkDis <= TolVal Then
                If ChkDis < ShtDis Then
                    IndVal = cnt
                    ShtDis = ChkDis
                End If
            End If
        Next
        Return IndVal
    End Function

#End Region

#Region "    'Remove Inline Vertices of Polyline Object"

    ''' <summary>
    ''' Remove Inline Vertices of Polyline Object
    ''' </summary>
    ''' <param name="PlnObj">Polyline Object</param>
    <System.Runtime.CompilerServices.Extension> Public Sub RemoveInline(ByVal PlnObj As Polyline)
        If PlnObj.HasBulges = True Then Exit Sub
        'Go Through All Vertices and Check for Inline
        Dim WedLst As New List(Of Integer)
        'Check First Node
        If PlnObj.Closed = True Then
            Dim NodBfr As Point3d = PlnObj.GetPoint3dAt(PlnObj.NumberOfVertices - 1)
            Dim NodDat As Point3d = PlnObj.GetPoint3dAt(0)
            Dim NodNxt As Point3d = PlnObj.GetPoint3dAt(1)
            Dim FrtAng As Double = SupExtMath.Angle3P(NodDat, NodBfr, NodNxt, True)
            If GenDouble.FuzzEqual(FrtAng, 180.0, 0.01) = True Then
                WedLst.Add(0)
            End If
        End If
        'Loop Through In Between Nodes and Check For Inline
        For cnt As Integer = 1 To PlnObj.NumberOfVertices - 2
            Dim NodBfr As Point3d = PlnObj.GetPoint3dAt(cnt - 1)
            Dim NodDat As Point3d = PlnObj.GetPoint3dAt(cnt - 0)
            Dim NodNxt As Point3d = PlnObj.GetPoint3dAt(cnt + 1)
            Dim NodAng As Double = SupExtMath.Angle3P(NodDat, NodBfr, NodNxt, True)
            If GenDouble.FuzzEqual(NodAng, 180.0, 0.01) = True Then
                WedLst.Add(cnt)
            End If
        Next
        'Check Last Node if Closed
        If PlnObj.Closed = True Then
            Dim NodBfr As Point3d = PlnObj.GetPoint3dAt(PlnObj.NumberOfVertices - 2)
            Dim NodDat As Point3d = PlnObj.GetPoint3dAt(PlnObj.NumberOfVertices - 1)
            Dim NodNxt As Point3d = PlnObj.GetPoint3dAt(0)
            Dim LstAng As Double = SupExtMath.Angle3P(NodDat, NodBfr, NodNxt, True)
            If GenDouble.FuzzEqual(LstAng, 180.0, 0.01) = True Then
                WedLst.Add(PlnObj.NumberOfVertices - 1)
            End If
        End If
        'Sort and Remove Inline Vertices
        WedLst.Reverse()
        For Each VrtInd As Integer In WedLst
            PlnObj.RemoveVertexAt(VrtInd)
        Next
    End Sub

#End Region

#Region "    'Reverse PolyLine"

    <System.Runtime.CompilerServices.Extension> _
 Public Sub Reverse(ByRef PlnObj As Polyline)
        Dim OldPnt As Point3d = PlnObj.StartPoint
        PlnObj = PlnObj.Clone
        PlnObj.ReverseCurve()
        ' After ReverseCurve the old start vertex is last. For a closed polyline, rotating it back
        ' to index 0 turns A,B,C,D into A,D,C,B; an open one stays D,C,B,A.
        If PlnObj.Closed = True Then SetOrigin(PlnObj, OldPnt)
    End Sub

#End Region

#Region "    'Set Start of Polyline to Specific Origin"

    ''' <summary>
    ''' Set Start of Polyline to Specific Origin
    ''' </summary>
    ''' <param name="PlnObj">Polyline Object</param>
    ''' <param name="NewOrg">New Origin</param>
    <System.Runtime.CompilerServices.Extension> Public Sub SetOrigin(
 ByRef PlnObj As Polyline,
 ByVal NewOrg As Point3d)
        ' Uses the default tolerance, so the nearest vertex becomes the start even when NewOrg is
        ' not exactly on a vertex.
        Dim ChkInd As Integer = IndexOf(PlnObj, NewOrg)
        ' All vertex data is copied out before any write-back, because writing in place would
        ' overwrite source vertices not yet read. Each bulge and width travels with its vertex, so
        ' segment shapes are kept. Example: with 4 vertices and ChkInd 2 the new order is 2,3,0,1.
        Dim NewLst_Pnts As New List(Of Point2d)(PlnObj.NumberOfVertices)
        Dim NewLst_Bulg As New List(Of Double)(PlnObj.NumberOfVertices)
        Dim NewLst_StaW As New List(Of Double)(PlnObj.NumberOfVertices)
        Dim NewLst_EndW As New List(Of Double)(PlnObj.NumberOfVertices)
        '[Step 01] - Process ChkInd to Last
        For ItmInd As Integer = ChkInd To PlnObj.NumberOfVertices - 1
            NewLst_Pnts.Add(PlnObj.GetPoint2dAt(ItmInd))
            NewLst_Bulg.Add(PlnObj.GetBulgeAt(ItmInd))
            NewLst_StaW.Add(PlnObj.GetStartWidthAt(ItmInd))
            NewLst_EndW.Add(PlnObj.GetEndWidthAt(ItmInd))
        Next ItmInd
        '[Step 02] - Process First to ChkInd
        For ItmInd As Integer = 0 To ChkInd - 1
            NewLst_Pnts.Add(PlnObj.GetPoint2dAt(ItmInd))
            NewLst_Bulg.Add(PlnObj.GetBulgeAt(ItmInd))
            NewLst_StaW.Add(PlnObj.GetStartWidthAt(ItmInd))
            NewLst_EndW.Add(PlnObj.GetEndWidthAt(ItmInd))
        Next ItmInd
        '[Step 03] - Apply Modifications to Object
        If PlnObj.IsWriteEnabled = False Then PlnObj.UpgradeOpen()
        ' The vertex count is unchanged, so each index is overwritten in place instead of vertices
        ' being removed and added.
        For ItmInd As Integer = 0 To PlnObj.NumberOfVertices - 1
            PlnObj.SetPointAt(ItmInd, NewLst_Pnts(ItmInd))
            PlnObj.SetBulgeAt(ItmInd, NewLst_Bulg(ItmInd))
            PlnObj.SetStartWidthAt(ItmInd, NewLst_StaW(ItmInd))
            PlnObj.SetEndWidthAt(ItmInd, NewLst_EndW(ItmInd))
        Next ItmInd
    End Sub

#End Region

#Region "    'Weed Vertexes of Polyline Object"

    ''' <summary>
    ''' Weed Vertexes using provided limits of Polyline Object
    ''' </summary>
    ''' <param name="PlnObj">Polyline Object to Check</param>
    ''' <param name="DefAng">Difference to Fist Azimuth</param>
    ''' <param name="MinDis">Minimum Distance between Nodes</param>
    ''' <param name="MaxDis">Maximum Distance between Nodes</param>
    <System.Runtime.CompilerServices.Extension> Public Sub Weed(
 ByRef PlnObj As Polyline,
 ByVal DefAng As Double,
 ByVal MinDis As Double,
 ByVal MaxDis As Double)
        ' OrgAzi is the azimuth of the last kept segment. It starts at 0, so the first segment is
        ' compared against azimuth 0.
        Dim OrgAzi As Double = 0.0
        Dim LetInd As New List(Of Integer)
        ' Each pass judges the segment leaving vertex ChkInd. A sharp enough turn keeps the vertex
        ' if the segment is at least MinDis long. A nearly straight run keeps it only if the
        ' segment reaches MaxDis. Either way the kept segment's azimuth becomes the new reference.
        ' Lengths are measured to the original next vertex, not from the last kept one.
        For ChkInd As Integer = 0 To PlnObj.NumberOfVertices - 2
            Dim NxtInd As Integer = IIf(ChkInd < PlnObj.NumberOfVertices, ChkInd + 1, 0)
            Dim ChkPnt As Point3d = PlnObj.GetPoint3dAt(ChkInd)
            Dim NxtPnt As Point3d = PlnObj.GetPoint3dAt(NxtInd)
            Dim ChkAzi As Double = SupExtMath.Azimuth(ChkPnt, NxtPnt)
            Dim ChkDis As Double = SupExtMath.Distance(ChkPnt, NxtPnt, False)
            ' The angular difference wraps around 360 and takes the shorter way round. Example:
            ' azimuths 350 and 10 give an absolute difference of 340, and min(340, 20) = 20.
            If Math.Min(Math.Abs(ChkAzi - OrgAzi) Mod 360.0, 360.0 - Math.Abs(ChkAzi - OrgAzi) Mod 360.0) >= DefAng Then
                If ChkDis >= MinDis Then
                    LetInd.Add(ChkInd)
                    OrgAzi = ChkAzi
                End If
            Else
                If ChkDis >= MaxDis Then
                    LetInd.Add(ChkInd)
                    OrgAzi = ChkAzi
                End If
            End If
        Next ChkInd
        ' The last vertex is always kept. Vertex 0 is kept only if its own segment passes the test
        ' above.
        LetInd.Add(PlnObj.NumberOfVertices - 1)
        Dim RemInd As New List(Of Integer)
        For ChkInd As Integer = 0 To PlnObj.NumberOfVertices - 1
            If LetInd.Contains(ChkInd) = False Then
                RemInd.Add(ChkInd)
            End If
        Next ChkInd
        ' RemInd was built in ascending order. Reversing it deletes from the end first, so the
        ' remaining indices still point at the right vertices.
        RemInd.Reverse()
        For Each VrtInd As Integer In RemInd
            PlnObj.RemoveVertexAt(VrtInd)
        Next VrtInd
    End Sub

#End Region

#Region "    'Create Polyline Object from 3dPolyline"

    <System.Runtime.CompilerServices.Extension> _
 Public Function NumberOfVertices(ByVal PlnObj As Polyline3d) As Integer
        NumberOfVertices = 0
        For Each ObjID As ObjectId In PlnObj
            Dim PV3d As PolylineVertex3d = ObjID.GetObject(OpenMode.ForRead)
            NumberOfVertices = NumberOfVertices + 1
        Next ObjID
    End Function

    <System.Runtime.CompilerServices.Extension> _
 Public Function ToPolyline(ByVal PlnObj As Polyline3d) As Polyline
        ToPolyline = New Polyline
        ToPolyline.SetPropertiesFrom(PlnObj)
        If PlnObj.Database Is Nothing = False Then
            ' A database-resident 3D polyline is read through its vertex objects.
            Dim LstInd As Integer = 0
            For Each ObjID As ObjectId In PlnObj
                Dim PV3d As PolylineVertex3d = ObjID.GetObject(OpenMode.ForRead)
                ToPolyline.AddVertexAt(LstInd, PV3d.Position.To2D, 0.0, 0.0, 0.0)
                LstInd = LstInd + 1
            Next ObjID
            ToPolyline.Closed = PlnObj.Closed
        Else
            ' Without a database the vertex objects can't be opened. Instead, points are sampled
            ' at whole-number parameters from 0 to EndParam and passed through Closed(False,
            ' 0.00000001) before becoming vertices.
            Dim LstPnt As New List(Of Point3d)
            For cnt As Double = 0 To PlnObj.EndParam
                LstPnt.Add(PlnObj.GetPointAtParameter(cnt))
            Next
            LstPnt = LstPnt.Closed(False, 0.00000001)
            For IndNum As Integer = 0 To LstPnt.Count - 1
                ToPolyline.AddVertexAt(IndNum, LstPnt(IndNum).To2D, 0.0, 0.0, 0.0)
            Next
            ToPolyline.Closed = PlnObj.Closed
        End If
    End Function

#End Region

#Region "    'Create Polyline Object of Building Footprint (Not in Use)"

    ''' <summary>
    ''' - Checks Score Line using Building Outline to Previous and Next Outline and Closes the Gap between them
    ''' </summary>
    <System.Runtime.CompilerServices.Extension> Public Function PolyBldgClose(ByRef PrcDat As List(Of Point3d)) As Point3d
        PolyBldgClose = New Point3d
        Dim IntPnt As Point3d = New Point3d
        If PrcDat.Count > 2 Then
            Dim FstNod As Point3d = PrcDat(0)
            Dim SndNod As Point3d = PrcDat(1)
            Dim LstNod As Point3d = PrcDat(PrcDat.Count - 1)
            Dim BfrNod As Point3d = PrcDat(PrcDat.Count - 2)
            Dim FstAzi As Double = SupExtMath.Azimuth(FstNod, SndNod)
            Dim LstAzi As Double = SupExtMath.Azimuth(LstNod, BfrNod)
            Dim MaxDis As Double = SupExtMath.Distance(FstNod, LstNod, False) * 100.0
            Dim FstPrp As Point3d = SupExtMath.PntPolar(FstNod, FstAzi + 90.0, MaxDis, Double.MinValue)
            Dim FstMns As Point3d = SupExtMath.PntPolar(FstNod, FstAzi + 270.0, MaxDis, Double.MinValue)
            Dim LstPrp As Point3d = SupExtMath.PntPolar(LstNod, LstAzi + 90.0, MaxDis, Double.MinValue)
            Dim LstMns As Point3d = SupExtMath.PntPolar(LstNod, LstAzi + 270.0, MaxDis, Double.MinValue)
            ' All four pairings of the two perpendicular directions are tried. The first pairing
            ' that PntIntDirDir reports as 1 supplies IntPnt and is used.
            If SupExtMath.PntIntDirDir(FstNod, FstPrp, LstNod, LstPrp, IntPnt) = 1 Then GoTo RetRes
            If SupExtMath.PntIntDirDir(FstNod, FstMns, LstNod, LstPrp, IntPnt) = 1 Then GoTo RetRes
            If SupExtMath.PntIntDirDir(FstNod, FstPrp, LstNod, LstMns, IntPnt) = 1 Then GoTo RetRes
            If SupExtMath.PntIntDirDir(FstNod, FstMns, LstNod, LstMns, IntPnt) = 1 Then GoTo RetRes
            ' When no pairing intersects, the jump skips the assignment below, so the result stays
            ' a default Point3d.
            GoTo NxtChk
RetRes:
            Dim ClsAzi As Double = SupExtMath.Azimuth(LstNod, FstNod)
            Dim ClsDis As Double = SupExtMath.Distance(LstNod, FstNod, False)
            Dim IntAzi As Double = SupExtMath.Azimuth(LstNod, IntPnt)
            Dim IntDis As Double = SupExtMath.Distance(LstNod, IntPnt, False)
            ' The azimuth gap is truncated to an integer. The elevation step runs only when the
            ' intersection lies more than one unit of azimuth off the straight closing direction
            ' and the point list passes IsFlat.
            Dim AzmDis As Integer = CInt(Math.Abs(ClsAzi - IntAzi))
            If AzmDis > 1.0 Then
                If SupExtPoint3d.IsFlat(PrcDat, -1) = True Then
                    SupExtPoint3d.SetElevAbsolute(IntPnt, PrcDat(0).Z)
                End If
            End If
        End If
        PolyBldgClose = IntPnt
NxtChk:
    End Function

#End Region

#Region "    'Shadowing Line"

    ''' <summary>
    ''' rounded corners line for shadow effect
    ''' </summary>
    Public Function PolyShadowRnd(ByVal PntLst As List(Of Point3d),
                                  ByVal PlnWid As Double,
                                  ByVal FilRad As Double) As Polyline
        ' PntLst must hold at least four corner points, indices 0 to 3. Each corner is cut back by
        ' FilRad along both adjacent edges, giving eight vertices.
        PolyShadowRnd = New Polyline(8)
        Dim StlPnt As Point3d = SupExtMath.PntPolar(PntLst(0), SupExtMath.Azimuth(PntLst(0), PntLst(1)), FilRad, Double.MinValue)
        Dim StrPnt As Point3d = SupExtMath.PntPolar(PntLst(0), SupExtMath.Azimuth(PntLst(0), PntLst(3)), FilRad, Double.MinValue)
        Dim ClPPnt As Point3d = SupExtMath.PntPolar(PntLst(1), SupExtMath.Azimuth(PntLst(1), PntLst(0)), FilRad, Double.MinValue)
        Dim CrVPnt As Point3d = SupExtMath.PntPolar(PntLst(1), SupExtMath.Azimuth(PntLst(1), PntLst(2)), FilRad, Double.MinValue)
        Dim CrSPnt As Point3d = SupExtMath.PntPolar(PntLst(2), SupExtMath.Azimuth(PntLst(2), PntLst(1)), FilRad, Double.MinValue)
        Dim CrWPnt As Point3d = SupExtMath.PntPolar(PntLst(2), SupExtMath.Azimuth(PntLst(2), PntLst(3)), FilRad, Double.MinValue)
        Dim EndSPnt As Point3d = SupExtMath.PntPolar(PntLst(3), SupExtMath.Azimuth(PntLst(3), PntLst(2)), FilRad, Double.MinValue)
        Dim EndNPnt As Point3d = SupExtMath.PntPolar(PntLst(3), SupExtMath.Azimuth(PntLst(3), PntLst(0)), FilRad, Double.MinValue)
        Dim StmPnt As Point3d = PntLst(3)
        ' A bulge of tan(22.5°) ≈ 0.41421356 draws a quarter-circle arc. The negative sign makes
        ' each corner arc turn clockwise, which rounds the 90-degree corners.
        Dim CurvFct As Double = -0.41421356
        ' Nothing passed for a Double means 0. Segments from vertices 0 to 2 have zero width. The
        ' arc at corner 2 tapers from 0 to PlnWid, the next edges run at full width, and the last
        ' segment tapers back to 0, so only two sides carry the shadow band.
        PolyShadowRnd.AddVertexAt(0, StlPnt.To2D, Nothing, Nothing, Nothing)
        PolyShadowRnd.AddVertexAt(1, ClPPnt.To2D, CurvFct, Nothing, Nothing)
        PolyShadowRnd.AddVertexAt(2, CrVPnt.To2D, Nothing, Nothing, Nothing)
        PolyShadowRnd.AddVertexAt(3, CrSPnt.To2D, CurvFct, Nothing, PlnWid)
        PolyShadowRnd.AddVertexAt(4, CrWPnt.To2D, Nothing, PlnWid, PlnWid)
        PolyShadowRnd.AddVertexAt(5, EndSPnt.To2D, CurvFct, PlnWid, PlnWid)
        PolyShadowRnd.AddVertexAt(6, EndNPnt.To2D, Nothing, PlnWid, PlnWid)
        PolyShadowRnd.AddVertexAt(7, StrPnt.To2D, CurvFct, PlnWid, Nothing)
        PolyShadowRnd.Closed = True
    End Function

    ''' <summary>
    ''' square corners line for shadow effect
    ''' </summary>
    Public Function PolyShadowSqr(ByVal PntLst As List(Of Point3d),
                                  ByVal PlnWid As Double) As Polyline
        ' Builds the square-cornered counterpart from the same four corners with six vertices.
        ' Corners 1 and 3 are used as they are. The start and corner 2 are offset along their
        ' edges by half or full PlnWid, depending on which edge.
        PolyShadowSqr = New Polyline(6)
        Dim StlPnt As Point3d = SupExtMath.PntPolar(PntLst(0), SupExtMath.Azimuth(PntLst(0), PntLst(1)), PlnWid * 0.5, Double.MinValue)
        Dim StrPnt As Point3d = SupExtMath.PntPolar(PntLst(0), SupExtMath.Azimuth(PntLst(0), PntLst(3)), PlnWid, Double.MinValue)
        Dim CrVPnt As Point3d = PntLst(1)
        Dim CrSPnt As Point3d = SupExtMath.PntPolar(PntLst(2), SupExtMath.Azimuth(PntLst(2), PntLst(1)), PlnWid * 0.5, Double.MinValue)
        Dim CrWPnt As Point3d = SupExtMath.PntPolar(PntLst(2), SupExtMath.Azimuth(PntLst(2), PntLst(3)), PlnWid, Double.MinValue)
        Dim StmPnt As Point3d = PntLst(3)
        ' Widths follow the same pattern as the rounded version. The first two segments have zero
        ' width, the segment from vertex 2 tapers up to PlnWid, the next ones stay at full width,
        ' and the closing segment tapers back to zero.
        PolyShadowSqr.AddVertexAt(0, StlPnt.To2D, Nothing, Nothing, Nothing)
        PolyShadowSqr.AddVertexAt(1, CrVPnt.To2D, 0.0, Nothing, Nothing)
        PolyShadowSqr.AddVertexAt(2, CrSPnt.To2D, 0.0, Nothing, PlnWid)
        PolyShadowSqr.AddVertexAt(3, CrWPnt.To2D, 0.0, PlnWid, PlnWid)
        PolyShadowSqr.AddVertexAt(4, StmPnt.To2D, 0.0, PlnWid, PlnWid)
        PolyShadowSqr.AddVertexAt(5, StrPnt.To2D, 0.0, PlnWid, Nothing)
        PolyShadowSqr.Closed = True
    End Function

#End Region

End Module
