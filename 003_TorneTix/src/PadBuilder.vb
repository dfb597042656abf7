' Builds a grading model around a pad outline. Each pad vertex and edge sends out fixed-length
' vectors, which are then raised or lowered and cut off where they meet a named surface; their end
' points form the daylight boundary. From the pad top and those projected vectors, it makes paired
' finish and ground triangle lists and passes them to a volume routine. Calls must run in order:
' Initialize or MovePadBase clears the vector lists, BuildVectors fills OrgLst, ProjectVectors
' turns OrgLst into PrjLst, BuildBoundary reads PrjLst, and CalcVolumes reads PrjLst and PadPts.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Geometry

Imports DotNetSupp

Public Class PadBuilder

#Region "  Variables  "

    '---Parameters---
    Public AngSpc As Double = 10
    ''' <summary>
    ''' CutFac and FilFac scale VecLen into the rise or drop given to a vector's end in
    ''' ProjectVectors. AngSpc is the target angle between corner vectors, and LinSpc is the target
    ''' distance between edge vectors.
    ''' </summary>
    Public CutFac As Double = 1
    Public FilFac As Double = 1
    Public LinSpc As Double = 5
    Public SurNam As String = ""
    Public VecLen As Double = 50

    ''' <summary>
    ''' OrgLst holds the flat vectors from BuildVectors, and PrjLst holds their surface-cut versions
    ''' from ProjectVectors. PadPts is the clockwise pad outline, and BndPts holds the projected end
    ''' points in PrjLst order.
    ''' </summary>
    Private OrgLst As New List(Of Segment)
    Private PrjLst As New List(Of Segment)
    Private BndPts As New List(Of Point3d)
    Private PadPts As New List(Of Point3d)

    ''' <summary>
    ''' CalcVolumes fills these two lists together, so each ground triangle sits at the same index
    ''' as the finish triangle it was cloned from.
    ''' </summary>
    Private GrdLst As New List(Of Triangle)
    Private FinLst As New List(Of Triangle)

#End Region

#Region "  New Methods  "

#Region "  Calculate Methods  "

    Public Sub BuildBoundary()

        ' Rebuilt from scratch on each call with one point per projected vector, so the boundary
        ' follows the order of PrjLst.
        BndPts.Clear()

        '---Set boundary---
        For Each Seg As Segment In PrjLst
            BndPts.Add(Seg.EndPnt)
        Next

    End Sub

    Public Sub BuildVectors()

        '---Create original vectors---
        For CntX As Integer = 0 To PadPts.Count - 1

            '---Create local variables---
            Dim BasPnt As Point3d = PadPts(CntX)
            ' Neighbour indices wrap, so vertex 0 pairs with the last vertex and the last vertex
            ' pairs with vertex 0.
            Dim PrvInt As Integer = IIf(CntX = 0, PadPts.Count - 1, CntX - 1)
            Dim PrvPnt As Point3d = PadPts(PrvInt)
            Dim NxtInt As Integer = IIf(CntX < PadPts.Count - 1, CntX + 1, 0)
            Dim NxtPnt As Point3d = PadPts(NxtInt)

            Dim PrvAzm As Double = SupExtMath.Azimuth(BasPnt, PrvPnt)
            Dim NxtAzm As Double = SupExtMath.Azimuth(BasPnt, NxtPnt)
            ' Adding 90 to the back azimuth and 270 to the forward azimuth gives the
            ' perpendiculars of the incoming and outgoing edges on the same side of the direction
            ' of travel. These two perpendiculars bound the corner's fan.
            Dim BegAzm As Double = PrvAzm + 90.0
            Dim EndAzm As Double = NxtAzm + 270.0
            Dim BegPnt As Point3d = SupExtMath.PntPolar(BasPnt, BegAzm, VecLen, Double.MinValue)
            Dim EndPnt As Point3d = SupExtMath.PntPolar(BasPnt, EndAzm, VecLen, Double.MinValue)

            ' The fan is split into steps of roughly AngSpc. For a 95 degree corner with AngSpc
            ' 10, CInt(9.5) gives 10 steps of 9.5 degrees.
            Dim Fwd2P As Double = SupExtMath.Angle3P(BasPnt, BegPnt, EndPnt, True)
            Dim Fwd2C As Integer = CInt(Fwd2P / AngSpc)
            Dim Fwd2S As Double = Fwd2P / Fwd2C

            Dim AzmLst As New List(Of Segment)

            ' The fan starts one step past BegAzm and stops half a step before the end, so the 95
            ' degree example gives 9 vectors at 9.5 to 85.5 degrees. The two end perpendiculars
            ' are left out because the edge stations of the neighbouring edges supply them.
            Dim Fwd2Ang As Double = BegAzm + Fwd2S
            Dim Fwd2E As Double = BegAzm + Fwd2P - (Fwd2S * 0.5)
            Dim Fwd2Inc As Double = Fwd2S
            For Fwd2Azm As Double = Fwd2Ang To Fwd2E Step Fwd2Inc
                Dim FwdVecEnd As Point3d = SupExtMath.PntPolar(BasPnt, Fwd2Azm, VecLen, Double.MinValue)
                Dim FwdVec As New Segment
                FwdVec.BegPnt = BasPnt
                FwdVec.EndPnt = FwdVecEnd
                AzmLst.Add(FwdVec)
            Next

            '---Snips into the pad?---
            Dim InPad As Boolean = False
            ' If any fan end falls inside the pad, the whole fan is dropped, and that corner keeps
            ' only the edge vectors that meet at it.
            For Each Seg As Segment In AzmLst
                If SupExtPoint3d.Encloses(PadPts, Seg.EndPnt) Then
                    InPad = True
                    Exit For
                End If
            Next

            '---Only add if outside---
            If InPad = False Then
                For Each Seg As Segment In AzmLst
                    OrgLst.Add(Seg)
                Next
            End If

            Dim CurDis As Double = 0.0
            Dim PrvPntDis As Double = SupExtMath.Distance(BasPnt, NxtPnt, False)

            ' Edge stations include both ends. An edge of 23 with LinSpc 5 gives CInt(4.6) = 5
            ' spaces of 4.6 and six perpendicular vectors, the last one starting on the next
            ' vertex.
            Dim LinCnt As Integer = CInt(PrvPntDis / LinSpc)
            Dim SpcDis As Double = PrvPntDis / LinCnt
            For LinInc As Integer = 0 To LinCnt
                Dim UseSeg As New Segment
                UseSeg.BegPnt = SupExtMath.PntPolar(BasPnt, NxtAzm, CurDis, Double.MinValue)
                UseSeg.EndPnt = SupExtMath.PntPolar(UseSeg.BegPnt, NxtAzm + 270.0, VecLen, Double.MinValue)
                OrgLst.Add(UseSeg)
                CurDis += SpcDis
            Next LinInc

        Next CntX

        ' OrgLst is appended to here and never cleared, so Initialize or MovePadBase must empty it
        ' before each call, or vectors accumulate.
        Dim CmpSeg As New Segment
        Dim LstLst As New List(Of Segment)
        Dim LstDic As New Dictionary(Of Integer, Segment)

        '---Create fillets---
        For OrgInc As Integer = 0 To OrgLst.Count - 1

            ' SegCnt counts this vector plus every other vector that starts at the same point. A
            ' count of exactly 2 marks two vectors that share a start with no fan between them;
            ' they are merged into one vector aimed at the midpoint of their ends.
            Dim SegCnt As Integer = 1

            Dim UseSeg As Segment = OrgLst(OrgInc)
            For Each LoopSeg As Segment In OrgLst
                If UseSeg.Equals(LoopSeg) = False Then
                    If LoopSeg.BegPnt.Equals(UseSeg.BegPnt) Then
                        CmpSeg = LoopSeg
                        SegCnt += 1
                    End If
                End If
            Next

            ' Checking LstLst stops the partner of an already merged pair from being merged again
            ' when the loop reaches it.
            If SegCnt = 2 AndAlso LstLst.Contains(UseSeg) = False Then
                Dim MidPnt As Point3d = SupExtPoint3d.HalfWayTo(UseSeg.EndPnt, CmpSeg.EndPnt)
                Dim NewSeg As New Segment(UseSeg.BegPnt, MidPnt)
                LstDic.Add(OrgInc, NewSeg)
                LstLst.Add(CmpSeg)
            End If

        Next OrgInc

        ' Replacements are applied by index only after the scan, and removals come last. This way
        ' OrgLst is not changed while it is enumerated, and the stored indices still point at the
        ' right items.
        For Each KeyPair As KeyValuePair(Of Integer, Segment) In LstDic
            OrgLst(KeyPair.Key) = KeyPair.Value
        Next

        For Each Seg As Segment In LstLst
            OrgLst.Remove(Seg)
        Next

    End Sub

    ''' <summary>
    ''' Returns an empty dictionary when any projected vectors cross; otherwise it returns seven
    ''' values, each formatted to one decimal.
    ''' </summary>
    Public Function CalcVolumes() As Dictionary(Of String, String)

        Dim ReturnDict As New Dictionary(Of String, String)

        '---Ensure no intersects---
        Dim TmpLst As New List(Of Segment)(GetVectors())
        If SegmentList.HasIntersects(TmpLst) = False Then

            '---Begin transaction---
            Using _
            Tr2 As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction

                ' Each vector start's elevation is read from the pad outline polyline, and the pad
                ' top is then triangulated from these points.
                Dim SurPly As Curve = TryCast(SupExtPoint3d.ToPolyline(PadPts), Curve)
                Dim SurPts As New List(Of Point3d)
                For Each Seg As Segment In TmpLst
                    Dim UsePnt As Point3d = Seg.BegPnt
                    SupExtPoint3d.SetElevAbsolute(UsePnt, SupExtCurve.ElevationAtPoint(SurPly, UsePnt))
                    SupExtPoint3d.CheckAdd(SurPts, UsePnt)
                Next

                GrdLst.Clear()
                FinLst = Triangulation.Triangulate(SurPts, True)

                '---Create ground/finish triangles---
                For Each Tri As Triangle In FinLst

                    ' Each ground triangle is a clone of a finish triangle with all three corners
                    ' given surface elevations.
                    Dim GrdTri As Triangle = Tri.Clone
                    GrdTri.ElevationA = Surfaces.ElevAtPoint(Tri.PointA, SurNam)
                    GrdTri.ElevationB = Surfaces.ElevAtPoint(Tri.PointB, SurNam)
                    GrdTri.ElevationC = Surfaces.ElevAtPoint(Tri.PointC, SurNam)
                    GrdLst.Add(GrdTri)

                Next

                '---Create ground/finish quadrilaterals---
                TmpLst.Add(TmpLst(0))
                ' With the first vector appended again, each vector pairs with the one before it
                ' and the last pairs with the first, so the side slopes close around the pad.
                Dim PrvSeg As Segment = TmpLst(0)
                For SegInc As Integer = 1 To TmpLst.Count - 1
                    Dim UseSeg As Segment = TmpLst(SegInc)

                    '---Same pnt---
                    If UseSeg.BegPnt.IsEqualTo(PrvSeg.BegPnt) Then

                        ' Vectors that share a start belong to a corner fan, so the wedge between
                        ' them is one triangle. The ground copy moves only corner A, the start, to
                        ' the surface and keeps the two vector ends as they are.
                        Dim TriB As New Triangle(UseSeg.BegPnt, UseSeg.EndPnt, PrvSeg.EndPnt, 0)
                        FinLst.Add(TriB)

                        Dim TriG As Triangle = TriB.Clone
                        TriG.ElevationA = Surfaces.ElevAtPoint(TriB.PointA, SurNam)
                        GrdLst.Add(TriG)

                    Else

                        ' Vectors with different starts bound an edge strip, which is split into
                        ' two triangles. In the ground copies, only the corners at vector starts
                        ' are moved to the surface.
                        Dim Tri1B As New Triangle(PrvSeg.BegPnt, PrvSeg.EndPnt, UseSeg.EndPnt, 0)
                        Dim Tri1G As Triangle = Tri1B.Clone
                        Tri1G.ElevationA = Surfaces.ElevAtPoint(PrvSeg.BegPnt, SurNam)

                        Dim Tri2B As New Triangle(PrvSeg.BegPnt, UseSeg.EndPnt, UseSeg.BegPnt, 0)
                        Dim Tri2G As Triangle = Tri2B.Clone
                        Tri2G.ElevationA = Surfaces.ElevAtPoint(PrvSeg.BegPnt, SurNam)
                        Tri2G.ElevationC = Surfaces.ElevAtPoint(UseSeg.BegPnt, SurNam)

                        FinLst.Add(Tri1B)
                        FinLst.Add(Tri2B)

                        GrdLst.Add(Tri1G)
                        GrdLst.Add(Tri2G)

                    End If

                    PrvSeg = UseSeg
                Next

                ' Ground and finish lists are passed as a pair, aligned by index as built above.
                Dim VolResults As Triangulation.VolResults
                VolResults = TriangleList.Volumes(GrdLst, FinLst)

                ReturnDict.Add("CutVol", VolResults.CutVol.ToString("0.0"))
                ReturnDict.Add("FilVol", VolResults.FilVol.ToString("0.0"))
                ReturnDict.Add("CutAre", VolResults.CutAre.ToString("0.0"))
                ReturnDict.Add("FilAre", VolResults.FilAre.ToString("0.0"))
                ReturnDict.Add("FltAre", VolResults.FltAre.ToString("0.0"))
                ReturnDict.Add("PriAre", VolResults.PriAre.ToString("0.0"))
                ReturnDict.Add("SecAre", VolResults.SecAre.ToString("0.0"))

                Tr2.Commit()
            End Using
        End If

        Return ReturnDict

    End Function

    ''' <summary>
    ''' Returns a copy closed by repeating the first point. An empty boundary throws here, so
    ''' BuildBoundary must have run on at least one vector.
    ''' </summary>
    Public Function GetBoundary() As List(Of Point3d)

        Dim ReturnLst As New List(Of Point3d)(BndPts)
        ReturnLst.Add(ReturnLst(0))

        Return ReturnLst

    End Function

    ''' <summary>
    ''' Returns the field itself rather than a copy.
    ''' </summary>
    Public Function GetFinishTri() As List(Of Triangle)

        Return FinLst

    End Function

    ''' <summary>
    ''' Returns the field itself; CalcVolumes clears and refills this same list, so a held reference
    ''' changes with it.
    ''' </summary>
    Public Function GetGroundTri() As List(Of Triangle)

        Return GrdLst

    End Function

    ''' <summary>
    ''' Applies the same closing rule as GetBoundary to the pad outline.
    ''' </summary>
    Public Function GetPadBase() As List(Of Point3d)

        Dim ReturnLst As New List(Of Point3d)(PadPts)
        ReturnLst.Add(ReturnLst(0))

        Return ReturnLst

    End Function

    ''' <summary>
    ''' Returns PrjLst itself, which CalcVolumes copies before appending to it.
    ''' </summary>
    Public Function GetVectors() As List(Of Segment)

        Return PrjLst

    End Function

    Public Sub ProjectVectors()

        PrjLst.Clear()

        '---Project vectors to surface---
        For Each Seg As Segment In OrgLst

            Dim BegPnt As Point3d = Seg.BegPnt
            Dim EndPnt As Point3d = Seg.EndPnt
            Dim EndElv As Double = EndPnt.Z

            ' Ground elevation is sampled under the vector's start. If the result is -32767 or
            ' less, projection is skipped and the vector is added as it stands.
            Dim EndPntExt As Double = Surfaces.ElevAtPoint(Seg.BegPnt, SurNam)

            If EndPntExt > -32767 Then

                ' Ground above the pad start means cut, so the end is raised by VecLen * CutFac,
                ' for example 50 * 1 = 50; otherwise it is lowered by VecLen * FilFac.
                If EndPntExt > Seg.BegPnt.Z Then
                    EndElv += VecLen * CutFac
                Else
                    EndElv -= VecLen * FilFac
                End If
                SupExtPoint3d.SetElevAbsolute(EndPnt, EndElv)

                Dim Int1st As Point3d = Surfaces.Intersection(SurNam, BegPnt, EndPnt)
                ' A result equal to the default Point3d is treated as no intersection, and the
                ' vector keeps its end.
                If Not Int1st.Equals(New Point3d) Then Seg.EndPnt = Int1st

            End If

            ' Every vector goes into PrjLst, projected or not, in OrgLst order.
            PrjLst.Add(Seg)

        Next

    End Sub

    Public Sub Initialize(ByVal UsePts As List(Of Point3d))

        ' List.Reverse works in place, so the caller's own list is reversed when it is not
        ' clockwise.
        If SupExtPoint3d.Clockwise(UsePts) = False Then UsePts.Reverse()
        PadPts = SupExtPoint3d.Closed(UsePts, False, 0.00000001)

        ' Vectors of any earlier outline are dropped before BuildVectors appends new ones.
        OrgLst.Clear()
        PrjLst.Clear()

    End Sub

    ''' <summary>
    ''' Shifts every pad vertex by the vector and clears the vector lists, which belong to the old
    ''' position until BuildVectors runs again.
    ''' </summary>
    Public Sub MovePadBase(ByVal OfsVec As Autodesk.AutoCAD.Geometry.Vector3d)

        For CntX As Integer = 0 To PadPts.Count - 1
            PadPts(CntX) = New Point3d _
            (PadPts(CntX).X + OfsVec.X, PadPts(CntX).Y + OfsVec.Y, PadPts(CntX).Z + OfsVec.Z)
        Next

        OrgLst.Clear()
        PrjLst.Clear()

    End Sub

#End Region

#End Region

End Class
