' Helpers that operate on lists of Triangle: draping points onto the surface, bounding boxes,
' neighbour and edge lookup, flattened or clamped copies, summary statistics, cut/fill volumes,
' bisector-based cell segments and LandXML export. Most routines take a triangle list and return
' new lists, so the input list itself is not replaced. Voronoi relies on GetEdges for the outer
' boundary, and WriteXML sorts its point list before it binary-searches it with a matching XY
' comparer. FindAllNeighbors and Voronoi report elapsed time through EchoString on ActEdt, and
' WriteXML reads the drawing units from ActEdt.
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp.GenStrings
Imports DotNetSupp.GenSystem
Imports DotNetSupp.GenDouble

Public Module TriangleList

    ''' <summary>
    ''' Per-triangle bounding box plus a range of grid rows and columns, widened by one cell on each
    ''' side, used by ElevatePoints as a cheap prefilter before the exact Encloses test.
    ''' </summary>
    Public Structure TriIndex
        Public ActExt As Autodesk.AutoCAD.DatabaseServices.Extents3d
        Public BotRow As Integer
        Public TopRow As Integer
        Public LftCol As Integer
        Public RgtCol As Integer
    End Structure


    ''' <summary>
    ''' Sets each point's Z to the elevation of the first triangle whose Encloses test passes, so
    ''' where triangles overlap the lowest list index wins. With UseInd a 251-line grid over the
    ''' overall extents discards most triangles before the exact test. Without it every triangle is
    ''' tested for every point.
    ''' </summary>
    Public Sub ElevatePoints(ByVal TriLst As List(Of Triangle),
                        ByRef PntLst As List(Of Point3d),
                        Optional ByVal UseInd As Boolean = True)

        If UseInd Then

            Dim Ext As New Autodesk.AutoCAD.DatabaseServices.Extents3d
            Dim IndLst As New List(Of TriIndex)
            For Each Tri In TriLst
                Dim ITr As New TriIndex
                ITr.ActExt = New Autodesk.AutoCAD.DatabaseServices.Extents3d
                ITr.ActExt.AddPoint(Tri.PointA)
                ITr.ActExt.AddPoint(Tri.PointB)
                ITr.ActExt.AddPoint(Tri.PointC)
                Ext.AddExtents(ITr.ActExt)
                IndLst.Add(ITr)
            Next

            ' 251 grid lines give 250 intervals, so an extent 500 units wide yields ColWth = 2.0.
            Dim Cnt As Integer = 251
            Dim RowHgt As Double = Ext.Height / (Cnt - 1)
            Dim ColWth As Double = Ext.Width / (Cnt - 1)

            For I As Integer = 0 To IndLst.Count - 1
                Dim ITr As TriIndex = IndLst(I)
                ' Example: a triangle whose min Y is 10 above the overall min and whose max Y is
                ' 15 above it, with RowHgt 2, gets BotRow = Floor(5) - 1 = 4 and TopRow =
                ' Ceiling(7.5) + 1 = 9.
                ITr.BotRow = Math.Floor((ITr.ActExt.MinPoint.Y - Ext.MinPoint.Y) / RowHgt) - 1
                ITr.LftCol = Math.Floor((ITr.ActExt.MinPoint.X - Ext.MinPoint.X) / ColWth) - 1
                ITr.RgtCol = Math.Ceiling((ITr.ActExt.MaxPoint.X - Ext.MinPoint.X) / ColWth) + 1
                ITr.TopRow = Math.Ceiling((ITr.ActExt.MaxPoint.Y - Ext.MinPoint.Y) / RowHgt) + 1
                IndLst(I) = ITr
            Next

            For I As Integer = 0 To PntLst.Count - 1
                ' Marker elevation kept for points that fall inside no triangle.
                Dim TriElv As Double = -32767
                ' Assigning a Double to an Integer rounds to the nearest value (ties to even)
                ' rather than flooring. A point 10.9 above the min with RowHgt 2 gives 5.45, which
                ' becomes row 5.
                Dim BotRow As Integer = (PntLst(I).Y - Ext.MinPoint.Y) / RowHgt
                Dim LftCol As Integer = (PntLst(I).X - Ext.MinPoint.X) / ColWth
                For J As Integer = 0 To IndLst.Count - 1
                    ' Strict comparisons against the padded bounds: with BotRow 4 and TopRow 9,
                    ' rows 5 to 8 pass. The one-cell padding keeps points on a triangle's box edge
                    ' inside this window despite the rounding above.
                    If BotRow > IndLst(J).BotRow AndAlso
                   BotRow < IndLst(J).TopRow Then
                        If LftCol > IndLst(J).LftCol AndAlso
                       LftCol < IndLst(J).RgtCol Then
                            ' The grid test only narrows candidates; this exact test decides, and
                            ' the first triangle that passes ends the search.
                            If TriLst(J).Encloses(PntLst(I), False) Then
                                TriElv = TriLst(J).ElevationAt(PntLst(I))
                                Exit For
                            End If
                        End If
                    End If
                Next
                ' Applied after the triangle loop, so points outside every triangle receive the
                ' -32767 marker.
                PntLst(I).SetElevAbsolute(TriElv)
            Next

        Else

            ' In this branch points enclosed by no triangle keep their existing Z, unlike the
            ' indexed branch, which writes the marker.
            For I As Integer = 0 To PntLst.Count - 1
                For Each Tri In TriLst
                    If Tri.Encloses(PntLst(I), False) Then
                        Dim DelZ As Double = Tri.ElevationAt(PntLst(I))
                        PntLst(I).SetElevAbsolute(DelZ)
                        Exit For
                    End If
                Next
            Next

        End If

    End Sub


    ''' <summary>
    ''' Bounding box of every vertex of every triangle in the list.
    ''' </summary>
    Public Function Extents(ByVal TriLst As List(Of Triangle)) As Autodesk.AutoCAD.DatabaseServices.Extents3d
        Dim ActExt As New Autodesk.AutoCAD.DatabaseServices.Extents3d
        For Each Tri In TriLst
            ActExt.AddPoint(Tri.PointA)
            ActExt.AddPoint(Tri.PointB)
            ActExt.AddPoint(Tri.PointC)
        Next
        Return ActExt
    End Function


    ''' <summary>
    ''' Returns one list per triangle, index-aligned with TriLst, holding the indices of the other
    ''' triangles that have any side pair with a nonzero CompareId. It applies the FindNeighbors
    ''' logic to every index. Every pair of triangles is compared, so cost grows with the square of
    ''' the count. DoEvents lets the editor show the progress message.
    ''' </summary>
    Public Function FindAllNeighbors(ByVal TriLst As List(Of Triangle)) As List(Of List(Of Integer))
        Dim SttTim As Date = Now()
        Call EchoString(ActEdt, "DS> Determining Neighbors ... ", False)
        Call DoEvents()
        Dim AllNgh As New List(Of List(Of Integer))
        For PriInd As Integer = 0 To TriLst.Count - 1
            Dim OutLst As New List(Of Integer)
            Dim PriSegLst As List(Of Segment) = TriLst(PriInd).Segments
            For TriInd As Integer = 0 To TriLst.Count - 1
                ' A triangle is never reported as its own neighbour.
                If PriInd.Equals(TriInd) Then Continue For
                Dim NgtInd As Integer = -1
                Dim NgtSegLst As List(Of Segment) = TriLst(TriInd).Segments
                For Each PriSeg In PriSegLst
                    For Each NgtSeg In NgtSegLst
                        ' A single nonzero CompareId between any side pair is enough to count the
                        ' triangle as a neighbour.
                        If PriSeg.CompareId(NgtSeg) <> 0 Then
                            NgtInd = TriInd
                            Exit For
                        End If
                    Next
                    ' Leaves the outer side loop once a match is found, so each neighbour index is
                    ' added once per triangle.
                    If NgtInd > -1 Then Exit For
                Next
                If NgtInd > -1 Then OutLst.Add(NgtInd)
            Next
            AllNgh.Add(OutLst)
        Next
        Call EchoString(ActEdt, "DS> Determining Neighbors ... " & Now.Subtract(SttTim).TotalSeconds.ToString("0.0000 Seconds"), True)
        Call DoEvents()
        Return AllNgh
    End Function


    ''' <summary>
    ''' Single-triangle version of FindAllNeighbors. It returns the indices of the other triangles
    ''' sharing a side with TriLst(PriInd), by the same CompareId test.
    ''' </summary>
    Public Function FindNeighbors(ByVal TriLst As List(Of Triangle), ByVal PriInd As Integer) As List(Of Integer)
        Dim OutLst As New List(Of Integer)
        Dim PriSegLst As List(Of Segment) = TriLst(PriInd).Segments
        For TriInd As Integer = 0 To TriLst.Count - 1
            If PriInd.Equals(TriInd) Then Continue For
            Dim NgtInd As Integer = -1
            Dim NgtSegLst As List(Of Segment) = TriLst(TriInd).Segments
            For Each PriSeg In PriSegLst
                For Each NgtSeg In NgtSegLst
                    If PriSeg.CompareId(NgtSeg) <> 0 Then
                        NgtInd = TriInd
                        Exit For
                    End If
                Next
                If NgtInd > -1 Then Exit For
            Next
            If NgtInd > -1 Then OutLst.Add(NgtInd)
        Next
        Return OutLst
    End Function


    ''' <summary>
    ''' Index of the first triangle whose Encloses test passes for EncPnt, or -1 when none does or
    ''' the list is empty.
    ''' </summary>
    Public Function FindTriangleAt(ByVal TriLst As List(Of Triangle),
                                   ByVal EncPnt As Point3d) As Integer
        Dim OutInd As Integer = -1
        For J As Integer = 0 To TriLst.Count - 1
            If TriLst(J).Encloses(EncPnt, False) Then
                OutInd = J
                Exit For
            End If
        Next
        Return OutInd
    End Function


    ''' <summary>
    ''' Builds new triangles with the same XY vertices and every Z set to NewElv (0 by default). The
    ''' input triangles are not modified.
    ''' </summary>
    Public Function Flattened(ByVal TriLst As List(Of Triangle),
                              Optional ByVal NewElv As Double = 0) As List(Of Triangle)
        Dim TriLglLst As New List(Of Triangle)
        For Each Tri In TriLst
            Dim Pta As Point3d = Tri.PointA
            Dim Ptb As Point3d = Tri.PointB
            Dim Ptc As Point3d = Tri.PointC
            Pta = New Point3d(Pta.X, Pta.Y, NewElv)
            Ptb = New Point3d(Ptb.X, Ptb.Y, NewElv)
            Ptc = New Point3d(Ptc.X, Ptc.Y, NewElv)
            TriLglLst.Add(New Triangle(Pta, Ptb, Ptc, 0))
        Next
        Return TriLglLst
    End Function


    ''' <summary>
    ''' Collects triangle sides keyed by their endpoint XY rounded to two decimals and counts how
    ''' many triangles supply each key. With IncAll False only keys seen once are returned, meaning
    ''' sides used by a single triangle, which are the boundary of the mesh. With IncAll True each
    ''' distinct side is returned once.
    ''' </summary>
    Public Function GetEdges(ByVal TriLst As List(Of Triangle),
                             Optional ByVal IncAll As Boolean = False) As List(Of Segment)
        Dim SegLst As New List(Of Segment)
        Dim DicCnr As New Dictionary(Of String, Integer)
        Dim DicSeg As New Dictionary(Of String, Segment)
        For Each Tri In TriLst
            Dim Sids As List(Of Segment) = Tri.Segments
            For Each Sid In Sids
                ' The key depends on which end is BegPnt, so a side shared by two triangles
                ' collapses to one key only if Normalize makes both copies agree.
                Sid.Normalize()
                ' Example: begin (1.234, 5.0) and end (3.0, 4.5) give "1.23|5.00|3.00|4.50". Z is
                ' not part of the key, and points that round alike share a key.
                Dim Key As String = Sid.BegPnt.X.ToString("0.00") & "|" & Sid.BegPnt.Y.ToString("0.00") & "|" &
                                    Sid.EndPnt.X.ToString("0.00") & "|" & Sid.EndPnt.Y.ToString("0.00")
                If Not DicCnr.ContainsKey(Key) Then
                    Call DicCnr.Add(Key, 1)
                    ' The first segment seen for a key is the one returned; later copies only
                    ' raise the count.
                    Call DicSeg.Add(Key, Sid)
                Else
                    Dim Val As Integer = DicCnr(Key)
                    DicCnr(Key) = Val + 1
                End If
            Next
        Next
        If IncAll Then
            For Each Kvp As KeyValuePair(Of String, Integer) In DicCnr
                SegLst.Add(DicSeg(Kvp.Key))
            Next
        Else
            For Each Kvp As KeyValuePair(Of String, Integer) In DicCnr
                If Kvp.Value = 1 Then SegLst.Add(DicSeg(Kvp.Key))
            Next
        End If
        Return SegLst
    End Function


    ''' <summary>
    ''' Returns the sides that leave TriPnt in every triangle having a vertex equal to it after
    ''' rounding to four decimals. Each segment starts at the matched vertex and ends at one of the
    ''' other two vertices.
    ''' </summary>
    Public Function GetEdgesAt(ByVal TriLst As List(Of Triangle),
                               ByVal TriPnt As Point3d) As List(Of Segment)
        Dim OutLst As New List(Of Segment)
        Dim NwPnt As Point3d = TriPnt.Rounded(4)
        For Each Tri In TriLst
            ' ElseIf means at most one vertex per triangle is matched, even if rounding makes two
            ' vertices equal TriPnt.
            If Tri.PointA.Rounded(4).Equals(NwPnt) Then
                Call OutLst.CheckAdd(New Segment(Tri.PointA, Tri.PointB))
                Call OutLst.CheckAdd(New Segment(Tri.PointA, Tri.PointC))
            ElseIf Tri.PointB.Rounded(4).Equals(NwPnt) Then
                Call OutLst.CheckAdd(New Segment(Tri.PointB, Tri.PointA))
                Call OutLst.CheckAdd(New Segment(Tri.PointB, Tri.PointC))
            ElseIf Tri.PointC.Rounded(4).Equals(NwPnt) Then
                Call OutLst.CheckAdd(New Segment(Tri.PointC, Tri.PointA))
                Call OutLst.CheckAdd(New Segment(Tri.PointC, Tri.PointB))
            End If
        Next
        Return OutLst
    End Function


    ''' <summary>
    ''' Returns Clone copies of the triangles, in the same order, with each vertex Z lowered to
    ''' MaxElv where it was higher. Example: Z values 12, 8, 15 with MaxElv 10 become 10, 8, 10.
    ''' </summary>
    Public Function Maximized(ByVal TriLst As List(Of Triangle),
                              ByVal MaxElv As Double) As List(Of Triangle)
        Dim TmpLst As New List(Of Triangle)
        For I As Integer = 0 To TriLst.Count - 1
            Dim OldTri As Triangle = TriLst(I)
            Dim NwTri As Triangle = OldTri.Clone
            NwTri.PointA.SetElevAbsolute(Math.Min(OldTri.PointA.Z, MaxElv))
            NwTri.PointB.SetElevAbsolute(Math.Min(OldTri.PointB.Z, MaxElv))
            NwTri.PointC.SetElevAbsolute(Math.Min(OldTri.PointC.Z, MaxElv))
            TmpLst.Add(NwTri)
        Next
        Return TmpLst
    End Function


    ''' <summary>
    ''' Gathers per-triangle plan and surface areas, slopes and side lengths, plus the distinct
    ''' vertex set. It returns a label-to-text dictionary with coordinates, areas, slopes and
    ''' lengths formatted to four decimals and slope locations to two.
    ''' </summary>
    Public Function Statistics(ByVal TriLst As List(Of Triangle)) As Dictionary(Of String, String)
        Dim TriA2d As New List(Of Double)
        Dim TriA3d As New List(Of Double)
        Dim TriSid As New List(Of Double)
        Dim TriSlp As New List(Of Double)
        Dim PntAll As New List(Of Point3d)
        Dim TotA2d As Double
        Dim TotA3d As Double
        Dim TriSlpMin As Double = Double.MaxValue
        Dim PntSlpMin As New Point3d
        Dim TriSlpMax As Double = Double.MinValue
        Dim PntSlpMax As New Point3d
        For Each Tri In TriLst
            PntAll.AddRange(Tri.Points)
            Dim TriA2dVal As Double = Tri.Area2D
            Dim TriA3DVal As Double = Tri.Area3D
            TotA2d += TriA2dVal
            TriA2d.Add(TriA2dVal)
            TotA3d += TriA3DVal
            TriA3d.Add(TriA3DVal)
            Dim TriSlpVal As Double = Tri.Slope
            TriSlp.Add(TriSlpVal)
            TriSid.Add(Tri.SideAB) : TriSid.Add(Tri.SideBC) : TriSid.Add(Tri.SideCA)
            ' Strict comparisons mean ties keep the first triangle reaching the extreme, and the
            ' reported location is that triangle's Centroid(-1).
            If TriSlpVal < TriSlpMin Then TriSlpMin = TriSlpVal : PntSlpMin = Tri.Centroid(-1)
            If TriSlpVal > TriSlpMax Then TriSlpMax = TriSlpVal : PntSlpMax = Tri.Centroid(-1)
        Next

        ' Removing duplicates makes the point count, elevation average and elevation median use
        ' each shared vertex once rather than once per triangle that uses it.
        Call SupExtPoint3d.PurgeDups(PntAll, False)
        Dim PntExt As Autodesk.AutoCAD.DatabaseServices.Extents3d = PntAll.Extents
        Dim PntElv As List(Of Double) = PntAll.Elevations

        Dim InfLst As New Dictionary(Of String, String)
        InfLst.Add("Number of Points: ", PntAll.Count.ToString)
        InfLst.Add("Minimum X Coordinate:", PntExt.MinPoint.X.ToString("F4"))
        InfLst.Add("Minimum Y Coordinate:", PntExt.MinPoint.Y.ToString("F4"))
        InfLst.Add("Maximum X Coordinate:", PntExt.MaxPoint.X.ToString("F4"))
        InfLst.Add("Maximum Y Coordinate:", PntExt.MaxPoint.Y.ToString("F4"))

        InfLst.Add("Minimimum Elevation:", PntExt.MinPoint.Z.ToString("F4"))
        InfLst.Add("Maximimum Elevation:", PntExt.MaxPoint.Z.ToString("F4"))
        InfLst.Add("Average Elevation:", PntElv.Average().ToString("F4"))
        InfLst.Add("Median Elevation:", PntElv.Median().ToString("F4"))

        InfLst.Add("Number of Triangles: ", TriLst.Count.ToString)
        InfLst.Add("Surface (Slope) Area:", TotA3d.ToString("F4"))
        InfLst.Add("Planar (Flat) Area:", TotA2d.ToString("F4"))
        InfLst.Add("Planar Area Minimum:", TriA2d.Minimum.ToString("F4"))
        InfLst.Add("Planar Area Maximum:", TriA2d.Maximum.ToString("F4"))
        InfLst.Add("Minimum Edge Length:", TriSid.Minimum.ToString("F4"))
        InfLst.Add("Maximum Edge Length:", TriSid.Maximum.ToString("F4"))
        InfLst.Add("Minimum Slope Value:", TriSlp.Minimum.ToString("F4"))
        InfLst.Add("Minimum Slope Point:", PntSlpMin.ToStringXYZ("F2"))
        InfLst.Add("Maximum Slope Value:", TriSlp.Maximum.ToString("F4"))
        InfLst.Add("Maximum Slope Point:", PntSlpMax.ToStringXYZ("F2"))
        InfLst.Add("Simple Average Slope:", TriSlp.Average().ToString("F4"))
        ' TriSlp, TriA2d and TriA3d each receive one entry per triangle in the same loop, so the
        ' weights line up with the slopes index for index.
        InfLst.Add("Weighted Avg2D Slope:", TriSlp.Average(TriA2d).ToString("F4"))
        InfLst.Add("Weighted Avg3D Slope:", TriSlp.Average(TriA3d).ToString("F4"))
        InfLst.Add("Median Slope Value:", TriSlp.Median.ToString("F4"))
        Return InfLst

    End Function


    ''' <summary>
    ''' Pairs BasLst(i) with CmpLst(i), so CmpLst must have at least as many entries. When the two
    ''' triangles match in plan, the volume between them is the mean vertex Z difference times the
    ''' base plan area, a vertical prism. Example: differences 1, 2 and 3 over a plan area of 10
    ''' give (1+2+3)*10/3 = 20, counted as fill.
    ''' </summary>
    Function Volumes(ByVal BasLst As List(Of Triangle),
                     ByVal CmpLst As List(Of Triangle)) As Triangulation.VolResults

        Volumes = New Triangulation.VolResults
        For Ind As Integer = 0 To BasLst.Count - 1

            Dim TriBas As Triangle = BasLst(Ind)
            Dim TriCmp As Triangle = CmpLst(Ind)

            Dim DifVal As Double = 0
            ' The nested checks compare A to A, B to B and C to C after rounding to five decimals.
            ' The same three points in a different order do not match, and such pairs keep DifVal
            ' 0.
            If SupExtPoint3d.To2D(TriBas.PointA.Rounded(5)).IsEqualTo(SupExtPoint3d.To2D(TriCmp.PointA.Rounded(5))) Then
                If SupExtPoint3d.To2D(TriBas.PointB.Rounded(5)).IsEqualTo(SupExtPoint3d.To2D(TriCmp.PointB.Rounded(5))) Then
                    If SupExtPoint3d.To2D(TriBas.PointC.Rounded(5)).IsEqualTo(SupExtPoint3d.To2D(TriCmp.PointC.Rounded(5))) Then
                        Dim DifA As Double = TriCmp.PointA.Z - TriBas.PointA.Z
                        Dim DifB As Double = TriCmp.PointB.Z - TriBas.PointB.Z
                        Dim DifC As Double = TriCmp.PointC.Z - TriBas.PointC.Z
                        ' Exact zero differences at all three vertices count as unchanged area.
                        ' Differences that cancel out also give DifVal 0 through the formula
                        ' below.
                        If DifA.Equals(0) AndAlso
                            DifB.Equals(0) AndAlso
                            DifC.Equals(0) Then
                            DifVal = 0
                        Else
                            DifVal = (DifA + DifB + DifC) * TriBas.Area2D / 3
                        End If
                    End If
                End If
            End If

            ' Plan area always comes from the base triangle, while SecAre sums the surface area of
            ' the compared triangle.
            Dim AreFlt As Double = TriBas.Area2D
            Dim AreSrf As Double = TriCmp.Area3D
            If DifVal = 0 Then
                Volumes.NonAre += AreFlt
            ElseIf DifVal < 0 Then
                Volumes.CutAre += AreFlt
                Volumes.CutVol += Math.Abs(DifVal)
            ElseIf DifVal > 0 Then
                Volumes.FilAre += AreFlt
                Volumes.FilVol += DifVal
            End If

            Volumes.FltAre += AreFlt
            Volumes.PriAre += TriBas.Area3D
            Volumes.SecAre += AreSrf


        Next
        ' TotAre is the sum of the unchanged, cut and fill plan areas classified above.
        Volumes.TotAre = Volumes.CutAre + Volumes.FilAre + Volumes.NonAre
        ' ValRes is set only after every pair has been processed.
        Volumes.ValRes = True

    End Function


    ''' <summary>
    ''' Builds segments joining triangle circumcentres across shared sides. For each triangle, the
    ''' perpendicular bisector of each side is built from left and right offset points, and the
    ''' three pairwise results of PntIntDirDir are compared. When they agree, the centre and the
    ''' bisectors are kept. Each bisector is then linked to the centres that lie along it.
    ''' </summary>
    Public Function Voronoi(ByVal TriLst As List(Of Triangle),
                           Optional ByVal TolDec As Integer = 8) As List(Of Segment)

        Dim SttTim As Date = Now()
        Call EchoString(ActEdt, "DS> Analyzing (" & TriLst.Count & ") Triangles ... ", False)
        Call DoEvents()

        Dim SegLst As New List(Of Segment)
        Dim EdgLst As List(Of Segment) = GetEdges(TriLst)
        ' Uses the first chain produced by joining the mesh boundary edges as the outline polygon,
        ' oriented clockwise, for the inside test below.
        Dim RawPtsVor As List(Of Point3d) = EdgLst.JoinVectors()(0)
        If Not RawPtsVor.Clockwise() Then RawPtsVor.Reverse()

        Dim bctr As New Point3d
        Dim ictr As New Point3d
        Dim cctr As New Point3d
        Dim SegCtr As New List(Of Segment)
        Dim PntCtr As New List(Of Point3d)

        For Each Tri In TriLst

            ' Clockwise triangles are reversed so that left and right offsets are taken with the
            ' same winding for every triangle.
            Dim PriNorTri As Boolean = Tri.Clockwise()
            If PriNorTri Then Tri.Reverse()

            ' Half of each side length is the distance used to offset the left and right points
            ' from that side.
            Dim diaa As Double = Distance(Tri.PointA, Tri.PointB, False) * 0.5
            Dim diab As Double = Distance(Tri.PointB, Tri.PointC, False) * 0.5
            Dim diac As Double = Distance(Tri.PointC, Tri.PointA, False) * 0.5

            Dim LA As Point3d = SupExtPoint3d.PointLeft(Tri.PointA, Tri.PointB, diaa, 0.5)
            Dim RA As Point3d = SupExtPoint3d.PointRight(Tri.PointA, Tri.PointB, diaa, 0.5)
            Dim LB As Point3d = SupExtPoint3d.PointLeft(Tri.PointB, Tri.PointC, diab, 0.5)
            Dim RB As Point3d = SupExtPoint3d.PointRight(Tri.PointB, Tri.PointC, diab, 0.5)
            Dim LC As Point3d = SupExtPoint3d.PointLeft(Tri.PointC, Tri.PointA, diac, 0.5)
            Dim RC As Point3d = SupExtPoint3d.PointRight(Tri.PointC, Tri.PointA, diac, 0.5)

            Dim PnxA As Integer = PntIntDirDir(RA, LA, RB, LB, bctr)
            Dim PnxB As Integer = PntIntDirDir(RB, LB, RC, LC, ictr)
            Dim PnxC As Integer = PntIntDirDir(RC, LC, RA, LA, cctr)

            ' Only when all three pairwise results agree to TolDec decimals (8 by default) is the
            ' point taken as the centre. Otherwise the triangle contributes nothing.
            If bctr.Rounded(TolDec).Equals(ictr.Rounded(TolDec)) Then
                If ictr.Rounded(TolDec).Equals(cctr.Rounded(TolDec)) Then
                    PntCtr.CheckAdd(bctr)
                    SegCtr.CheckAdd(New Segment(RA, LA))
                    SegCtr.CheckAdd(New Segment(RB, LB))
                    SegCtr.CheckAdd(New Segment(RC, LC))
                End If
            End If
        Next

        Dim CurAzm As Double = 0
        For Each Sid In SegCtr

            Dim ClsPntLng As New List(Of Point3d)
            Dim ClsPntSht As New List(Of Point3d)
            Dim MidPnt As Point3d = Sid.MidPnt
            ' A centre lying on this bisector sits in the direction of one of its two ends as seen
            ' from the side midpoint. Azimuths are rounded to TolDec so nearly collinear points
            ' compare equal.
            Dim CurAzmBeg As Double = RoundTo(MidPnt.Azimuth(Sid.BegPnt), TolDec)
            Dim CurAzmEnd As Double = RoundTo(MidPnt.Azimuth(Sid.EndPnt), TolDec)
            For Each VorPnt In PntCtr
                CurAzm = RoundTo(MidPnt.Azimuth(VorPnt), TolDec)
                ' Centres toward BegPnt are collected in ClsPntLng and those toward EndPnt in
                ' ClsPntSht.
                If CurAzm.Equals(CurAzmBeg) Then
                    ClsPntLng.Add(VorPnt)
                ElseIf CurAzm.Equals(CurAzmEnd) Then
                    ClsPntSht.Add(VorPnt)
                End If
            Next
            ' One centre on each side gives a segment crossing the midpoint. Two centres on one
            ' side are sorted by distance from the midpoint and joined. A single centre is joined
            ' to the midpoint only if it lies inside the boundary outline. Any other count adds
            ' nothing.
            If ClsPntLng.Count = 1 AndAlso
       ClsPntSht.Count = 1 Then
                SegLst.Add(New Segment(ClsPntLng(0), ClsPntSht(0), 0, 0))
            ElseIf ClsPntLng.Count = 2 And ClsPntSht.Count = 0 Then
                SupExtPoint3d.SortByDist(ClsPntLng, MidPnt)
                SegLst.Add(New Segment(ClsPntLng(0), ClsPntLng(1), 0, 0))
            ElseIf ClsPntLng.Count = 0 And ClsPntSht.Count = 2 Then
                SupExtPoint3d.SortByDist(ClsPntSht, MidPnt)
                SegLst.Add(New Segment(ClsPntSht(0), ClsPntSht(1), 0, 0))
            ElseIf ClsPntLng.Count = 1 And ClsPntSht.Count = 0 Then
                If SupExtPoint3d.Encloses(RawPtsVor, ClsPntLng(0)) Then
                    SegLst.Add(New Segment(ClsPntLng(0), MidPnt, 0, -1))
                End If
            ElseIf ClsPntLng.Count = 0 And ClsPntSht.Count = 1 Then
                If SupExtPoint3d.Encloses(RawPtsVor, ClsPntSht(0)) Then
                    SegLst.Add(New Segment(ClsPntSht(0), MidPnt, 0, -1))
                End If
            End If
        Next
        Call EchoString(ActEdt, "DS> Analyzing (" & TriLst.Count & ") Triangles ... " & Now.Subtract(SttTim).TotalSeconds.ToString("0.0000 Seconds"), True)
        Call DoEvents()
        Return SegLst
    End Function


    ''' <summary>
    ''' Writes a LandXML TIN surface. The distinct vertices are sorted by XY and written with ids
    ''' equal to their sorted position, and each face refers to its three vertices by those ids. It
    ''' returns True once the file is written; exceptions from file access are not caught here.
    ''' </summary>
    Function WriteXML(ByVal TriLst As List(Of Triangle),
                      ByVal FilNam As String,
                      Optional ByVal DesStr As String = "") As Boolean

        Dim PtsAll As New List(Of Autodesk.AutoCAD.Geometry.Point3d)
        For Each Tri In TriLst
            PtsAll.Add(Tri.PointA)
            PtsAll.Add(Tri.PointB)
            PtsAll.Add(Tri.PointC)
        Next
        Call PtsAll.PurgeDups(False)
        ' Sorting with Point3dByXY must match the Compare3dByXY ordering used by BinarySearch
        ' below, or faces would get wrong or negative ids.
        PtsAll.Sort(AddressOf SupExtPoint3d.Point3dByXY)

        Dim IPA, IPB, IPC, InsUni As Integer
        ' The Units block is written only for positive InsUnits, and only feet and meters get a
        ' unit element. Other positive values leave Units empty.
        InsUni = ActEdt.InsUnits
        Using SR As New IO.StreamWriter(FilNam, False, System.Text.Encoding.Default)
            Call SR.WriteLine("<?xml version='1.0'?>")
            ' The header element is a fixed literal, so its attributes do not change from one call
            ' to the next.
            Call SR.WriteLine("<LandXML xmlns='http://www.landxml.org/schema/LandXML-1.2' xmlns:xsi='http://www.w3.org/2001/XMLSchema-instance' xsi:schemaLocation='http://www.landxml.org/schema/LandXML-1.2 http://www.landxml.org/schema/LandXML-1.2/LandXML-1.2.xsd' date='2020-06-29' time='18:14:22' version='1.2' language='English' readOnly='false'>")
            Call SR.WriteLine("  <Project name='" & IO.Path.GetFileNameWithoutExtension(FilNam) & "'/>")
            If InsUni > 0 Then
                Call SR.WriteLine("  <Units>")
                Select Case InsUni
                    Case Autodesk.AutoCAD.DatabaseServices.UnitsValue.Feet
                        Call SR.WriteLine(StrDup(4, " ") & "<Imperial linearUnit='foot' areaUnit='squareFoot' volumeUnit='cubicYard' angularUnit='decimal degrees' directionUnit='decimal degrees' temperatureUnit='fahrenheit' pressureUnit='inHG'/>")
                    Case Autodesk.AutoCAD.DatabaseServices.UnitsValue.Meters
                        Call SR.WriteLine(StrDup(4, " ") & "<Metric linearUnit='meter' areaUnit='squareMeter' volumeUnit='cubicMeter' angularUnit='decimal degrees' directionUnit='decimal degrees' temperatureUnit='fahrenheit' pressureUnit='inHG'/>")
                End Select
                Call SR.WriteLine("  </Units>")
            End If
            ' The Application element carries the running assembly version from
            ' My.Application.Info.
            Call SR.WriteLine("  <Application name='C3DTools' version='" & My.Application.Info.Version.ToString & "' manufacturer='AlreMex LLC' manufacturerURL='www.alremex.com'/>")
            Call SR.WriteLine("  <Surfaces>")
            Call SR.WriteLine("    <Surface name=" & InQuotes(IO.Path.GetFileNameWithoutExtension(FilNam), """") & " desc=" & InQuotes(DesStr, """") & ">")
            Call SR.WriteLine("      <Definition surfType=" & InQuotes("TIN", """") & ">")
            Call SR.WriteLine("        <Pnts>")
            For N As Long = 0 To PtsAll.Count - 1
                ' Single quotes are swapped for double quotes, and InvariantCulture keeps a period
                ' as the decimal separator. Coordinates are written Y, X, Z: id 3 at X 100.5, Y
                ' 200.25, Z 10 becomes <P id="3">200.25 100.5 10</P>.
                Dim StrVal As String = String.Format(System.Globalization.CultureInfo.InvariantCulture, "          <P id='{0}'>{1} {2} {3}</P>".Replace("'", Chr(34)), N, PtsAll(N).Y, PtsAll(N).X, PtsAll(N).Z)
                Call SR.WriteLine(StrVal)
            Next
            Call SR.WriteLine("        </Pnts>")
            Call SR.WriteLine("        <Faces>")
            For Each Tri In TriLst
                ' BinarySearch returns a negative number for a vertex it cannot find, and that
                ' number would be written as the face id.
                IPA = PtsAll.BinarySearch(Tri.PointA, New Compare3dByXY)
                IPB = PtsAll.BinarySearch(Tri.PointB, New Compare3dByXY)
                IPC = PtsAll.BinarySearch(Tri.PointC, New Compare3dByXY)
                Call SR.WriteLine(String.Format("          <F>{0} {1} {2}</F>", IPA, IPB, IPC))
            Next
            Call SR.WriteLine("        </Faces>")
            Call SR.WriteLine("      </Definition>")
            Call SR.WriteLine("    </Surface>")
            Call SR.WriteLine("  </Surfaces>")
            Call SR.WriteLine("</LandXML>")
            SR.Close()
        End Using
        Return True

    End Function


End Module
