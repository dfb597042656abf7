' Helpers that work on lists of Segment objects (begin and end points, bulge) to turn loose
' geometry into AutoCAD polylines. The usual path is BreakCrossing to split segments where they
' cross a boundary, then CleanupBounds to keep or drop the pieces by inside/outside rules, then
' JoinVectors to chain the survivors into point runs, and finally ToPolyline or Sequenced to build
' the polyline. BreakCrossing and CleanupBounds replace the caller's list through ByRef. CloseGaps
' and Normalized change the Segment objects themselves, which are shared reference objects.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Public Module SegmentList
    ''' <summary>
    ''' Splits each segment at the points where it crosses the boundary edges BndPts(j) to
    ''' BndPts(j+1). The boundary is walked as an open chain, so it only has a closing edge if its
    ''' last point repeats the first. For example, a segment from (0,0) to (10,0) crossed at x=3 and
    ''' x=7 becomes the pieces 0-3, 3-7 and 7-10.
    ''' </summary>
    Public Sub BreakCrossing(ByRef SegLst As List(Of Segment), BndPts As List(Of Point3d))
        '
        ' Breaks crossing segments
        '
        Dim IntSegLst As New List(Of Segment)
        Dim i As Integer
        For i = 0 To SegLst.Count - 1
            Dim ExtPntLst As New List(Of Point3d)
            Dim CurSeg As Segment = SegLst(i)
            ' A segment the helper reports as coincident with the boundary (within 0.01) is not
            ' split and passes through unchanged.
            If SupExtPoint3d.PntCoincident(BndPts, CurSeg.BegPnt, CurSeg.EndPnt, 0.01) = False Then
                Dim j As Integer
                For j = 0 To BndPts.Count - 2
                    Dim intPnt As New Point3d()
                    Dim intRes As Integer = SupExtMath.PntIntDirDir(CurSeg.BegPnt, CurSeg.EndPnt, BndPts(j), BndPts(j + 1), intPnt)
                    ' Only result code 1 from the intersection helper counts as a crossing.
                    If intRes = 1 Then
                        ' The intersection point takes its z from the segment's own line at that
                        ' spot, so the new pieces stay on the original segment.
                        Dim CurElv As Double = SupExtPoint3d.PntElevOnLine(CurSeg.BegPnt, CurSeg.EndPnt, intPnt)
                        SupExtPoint3d.SetElevAbsolute(intPnt, CurElv)
                        ExtPntLst.Add(intPnt)
                    End If
                Next
            End If
            If ExtPntLst.Count > 0 Then
                ' Sort origin
                SupExtPoint3d.SortByDist(ExtPntLst, CurSeg.BegPnt)
                ExtPntLst.Insert(0, CurSeg.BegPnt)
                ExtPntLst.Add(CurSeg.EndPnt)
                For j As Integer = 0 To ExtPntLst.Count - 2
                    Dim NewSeg As New Segment()
                    NewSeg.BegPnt = ExtPntLst(j + 0)
                    NewSeg.EndPnt = ExtPntLst(j + 1)
                    IntSegLst.Add(NewSeg)
                Next
            Else
                IntSegLst.Add(CurSeg)
            End If
        Next
        ' Replaces the caller's list with the split result.
        SegLst = New List(Of Segment)(IntSegLst.ToArray)
    End Sub
    ''' <summary>
    ''' Adds AddSeg only when no segment already has the same ends (fuzzy compared) in either
    ''' direction, so A-B and B-A count as duplicates.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub CheckAdd(ByRef SegLst As List(Of Segment), _
                        AddSeg As Segment)
        Dim HasIt As Boolean = False
        For Each Seg As Segment In SegLst
            If SupExtPoint3d.FuzzEquals(Seg.BegPnt, AddSeg.BegPnt, True) AndAlso SupExtPoint3d.FuzzEquals(Seg.EndPnt, AddSeg.EndPnt, True) Then
                HasIt = True
                Exit For
            ElseIf SupExtPoint3d.FuzzEquals(Seg.BegPnt, AddSeg.EndPnt, True) AndAlso SupExtPoint3d.FuzzEquals(Seg.EndPnt, AddSeg.BegPnt, True) Then
                HasIt = True
                Exit For
            End If
        Next
        If HasIt = False Then
            SegLst.Add(AddSeg)
        End If
    End Sub
    ''' <summary>
    ''' Filters segments against several boundaries, each paired with a type key. Key 1 keeps only
    ''' segments whose begin, middle and end points all lie inside the boundary. Key 2 drops
    ''' segments whose three points all lie inside. Any other key has no effect. Segments coincident
    ''' with a boundary are left alone.
    ''' </summary>
    Public Sub CleanupBounds(ByRef SegLst As List(Of Segment), BndCol As List(Of KeyValuePair(Of Integer, List(Of Point3d))))
        ' Boundaries are processed in ascending key order, so all type-1 tests run before type-2
        ' tests.
        BndCol.Sort(AddressOf CompareKeys)
        ' GudLst holds the indices of the surviving segments in ascending order; a segment dropped
        ' by one boundary is not tested against later ones.
        Dim GudLst As New List(Of Integer)
        Dim i As Integer
        For i = 0 To SegLst.Count - 1
            GudLst.Add(i)
        Next
        For Each Pr As KeyValuePair(Of Integer, List(Of Point3d)) In BndCol
            Dim TypInd As Integer = Pr.Key
            Dim BndPts As List(Of Point3d) = Pr.Value
            Dim BndExt As Extents3d = SupExtPoint3d.Extents(BndPts)
            For i = 0 To SegLst.Count - 1
                If GudLst.Contains(i) Then
                    Dim CurSeg As Segment = SegLst(i)
                    If SupExtPoint3d.PntCoincident(BndPts, CurSeg.BegPnt, CurSeg.EndPnt, 0.01) = False Then
                        Dim CurExt As Extents3d = SupExtPoint3d.Extents(BndPts)
                        ' Only three sample points are tested, so a segment that leaves the
                        ' boundary between them is judged by those points alone.
                        Dim BegIn As Boolean = SupExtMath.PntInPoly(CurSeg.BegPnt, BndExt, BndPts, True)
                        Dim MidIn As Boolean = SupExtMath.PntInPoly(CurSeg.MidPnt, BndExt, BndPts, True)
                        Dim EndIn As Boolean = SupExtMath.PntInPoly(CurSeg.EndPnt, BndExt, BndPts, True)
                        Select Case TypInd
                            Case 1 'Inside
                                If BegIn = True AndAlso MidIn = True AndAlso EndIn = True Then
                                Else
                                    GudLst.Remove(i)
                                End If
                            Case 2 'Outside
                                If BegIn = True AndAlso MidIn = True AndAlso EndIn = True Then
                                    GudLst.Remove(i)
                                End If
                        End Select
                    End If
                End If
            Next
        Next
        ' Rebuilding from GudLst keeps the surviving segments in their original order.
        Dim NewLst As New List(Of Segment)
        For Each Ind As Integer In GudLst
            NewLst.Add(SegLst(Ind))
        Next
        SegLst = New List(Of Segment)(NewLst.ToArray)
    End Sub
    ''' <summary>
    ''' True when some segment joins the two indices in either direction.
    ''' </summary>
    Public Function Contains(SegLst As List(Of Segment), IndOne As Integer, IndTwo As Integer) As Boolean
        Dim Res As Boolean = False
        For Each Seg As Segment In SegLst
            If Seg.BegInd.Equals(IndOne) Then
                If Seg.EndInd.Equals(IndTwo) Then
                    Res = True
                End If
            ElseIf Seg.BegInd.Equals(IndTwo) Then
                If Seg.EndInd.Equals(IndOne) Then
                    Res = True
                End If
            End If
            If Res = True Then Exit For
        Next
        Return Res
    End Function
    ''' <summary>
    ''' Point version of the check: the ends are compared fuzzily and in either direction.
    ''' </summary>
    Public Function Contains(SegLst As List(Of Segment), PntOne As Point3d, PntTwo As Point3d) As Boolean
        Dim Res As Boolean = False
        For Each Seg As Segment In SegLst
            If SupExtPoint3d.FuzzEquals(Seg.BegPnt, PntOne, True) Then
                If SupExtPoint3d.FuzzEquals(Seg.EndPnt, PntTwo, True) Then
                    Res = True
                End If
            ElseIf SupExtPoint3d.FuzzEquals(Seg.BegPnt, PntTwo, True) Then
                If SupExtPoint3d.FuzzEquals(Seg.EndPnt, PntOne, True) Then
                    Res = True
                End If
            End If
            If Res = True Then Exit For
        Next
        Return Res
    End Function
    ''' <summary>
    ''' Treats the list as a closed ring, so the last segment's end is paired with the first
    ''' segment's begin. When the gap is at most GapTol, both points move to their midpoint. For
    ''' example, an end at (0,0) and a next begin at (0.2,0) with a tolerance of 0.5 both become
    ''' (0.1,0). A single segment is joined to itself, and an empty list does nothing.
    ''' </summary>
    Public Sub CloseGaps(SegLst As List(Of Segment), GapTol As Double)
        '
        'Joins segments end points togather
        '
        For i = 0 To SegLst.Count - 1
            Dim IndexOne As Integer = i
            Dim IndexTwo As Integer = CInt(IIf(i = SegLst.Count - 1, 0, i + 1))
            Dim Dist As Double, NewPnt As Point3d
            Dim PntOne As Point3d = SegLst(IndexOne).EndPnt
            Dim PntTwo As Point3d = SegLst(IndexTwo).BegPnt
            Dist = SupExtMath.Distance(PntOne, PntTwo, False)
            If Dist <= GapTol Then
                NewPnt = SupExtPoint3d.HalfWayTo(PntOne, PntTwo)
                SegLst(IndexOne).EndPnt = NewPnt
                SegLst(IndexTwo).BegPnt = NewPnt
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns the segment whose ends match in the given direction. If it is stored the other way
    ''' round, its Reversed form is returned, so the result runs from BegPnt to EndPnt. Returns
    ''' Nothing when no segment matches.
    ''' </summary>
    Public Function FindByEnds(SegLst As List(Of Segment), BegPnt As Point3d, EndPnt As Point3d) As Segment
        Dim Res As Segment = Nothing
        For Each Seg As Segment In SegLst
            If SupExtPoint3d.FuzzEquals(Seg.BegPnt, BegPnt, True) Then
                If SupExtPoint3d.FuzzEquals(Seg.EndPnt, EndPnt, True) Then
                    Res = Seg
                    Exit For
                End If
            End If
            If SupExtPoint3d.FuzzEquals(Seg.BegPnt, EndPnt, True) Then
                If SupExtPoint3d.FuzzEquals(Seg.EndPnt, BegPnt, True) Then
                    Res = Seg.Reversed
                    Exit For
                End If
            End If
        Next
        Return Res
    End Function
    ''' <summary>
    ''' Tests every ordered pair of distinct segments, so each pair is checked both ways. The result
    ''' is True as soon as any pair intersects.
    ''' </summary>
    Public Function HasIntersects(SegLst As List(Of Segment)) As Boolean
        Dim Res As Boolean = False
        For i = 0 To SegLst.Count - 1
            For j As Integer = 0 To SegLst.Count - 1
                If i.Equals(j) = False Then
                    If SegLst(i).Intersects(SegLst(j)) = True Then
                        Res = True
                        Exit For
                    End If
                End If
            Next
        Next
        Return Res
    End Function
    ''' <summary>
    ''' Greedily chains segments into point runs. Each outer pass starts a new run from the lowest
    ''' unused segment. It then keeps scanning for an unused segment that touches either end of the
    ''' run, appending or prepending that segment's far point, flipped if needed, until nothing more
    ''' attaches. i counts the segments used, so the outer loop stops once all are used.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function JoinVectors(SegLst As List(Of Segment)) As List(Of List(Of Point3d))
        Dim i As Integer = 0
        Dim Res As New List(Of List(Of Point3d))
        ' BlList marks the segments already placed in a run; an empty input gives an empty array
        ' and an empty result.
        Dim BlList(0 To SegLst.Count - 1) As Boolean
        While i < SegLst.Count
            Dim Ex As Boolean = False, StartInd As Integer = 0
            ' Finds start point of semgents joint list

            For j As Integer = 0 To BlList.Length - 1
                If BlList(j) = False Then
                    StartInd = j : Exit For
                End If
            Next
            ' Joins polylines in list
            Dim JntLst As New List(Of Point3d)
            JntLst.Add(SegLst(StartInd).BegPnt)
            JntLst.Add(SegLst(StartInd).EndPnt)
            BlList(StartInd) = True
            i += 1
            Do
                Dim Fnd As Boolean = False
                For j As Integer = 0 To SegLst.Count - 1
                    If BlList(j) = False Then
                        ' The four tests are tried in a fixed order: run end to segment begin, run
                        ' start to segment end, run end to segment end, run start to segment
                        ' begin. Example: A (0,0)-(1,0) and B (2,0)-(1,0) chain to
                        ' (0,0),(1,0),(2,0) through the third test.
                        If SupExtPoint3d.FuzzEquals(JntLst(JntLst.Count - 1), SegLst(j).BegPnt, True) = True Then
                            JntLst.Add(SegLst(j).EndPnt)
                            BlList(j) = True
                            i += 1
                            Fnd = True
                            Exit For
                        ElseIf SupExtPoint3d.FuzzEquals(JntLst(0), SegLst(j).EndPnt, True) = True Then
                            JntLst.Insert(0, SegLst(j).BegPnt)
                            BlList(j) = True
                            i += 1
                            Fnd = True
                            Exit For
                        ElseIf SupExtPoint3d.FuzzEquals(JntLst(JntLst.Count - 1), SegLst(j).EndPnt, True) = True Then
                            JntLst.Add(SegLst(j).BegPnt)
                            BlList(j) = True
                            i += 1
                            Fnd = True
                            Exit For
                        ElseIf SupExtPoint3d.FuzzEquals(JntLst(0), SegLst(j).BegPnt, True) = True Then
                            JntLst.Insert(0, SegLst(j).EndPnt)
                            BlList(j) = True
                            i += 1
                            Fnd = True
                            Exit For
                        End If
                    End If
                Next
                If Fnd = False Then Ex = True
            Loop Until Ex = True
            Res.Add(JntLst)
        End While
        Return Res
    End Function
    ''' <summary>
    ''' Normalize is called on the shared Segment objects, so the input list's elements change too;
    ''' the returned list holds those same objects.
    ''' </summary>
    Public Function Normalized(SegLst As List(Of Segment)) As List(Of Segment)
        Dim Res As New List(Of Segment)
        For Each Seg As Segment In SegLst
            Seg.Normalize()
            Res.Add(Seg)
        Next
        Return Res
    End Function
    ''' <summary>
    ''' Uses only each segment's BegPnt and BulFac, in list order, so the list must already be
    ''' chained end to begin; the closing edge comes from the Closed flag.
    ''' </summary>
    Public Function Sequenced(SegLst As List(Of Segment), ClsPln As Boolean) As Polyline
        Dim RetPln As New Polyline()
        For i As Integer = 0 To SegLst.Count - 1
            RetPln.AddVertexAt(i, SupExtPoint3d.To2D(SegLst(i).BegPnt), SegLst(i).BulFac, 0, 0)
        Next
        RetPln.Closed = ClsPln
        Return RetPln
    End Function
    ''' <summary>
    ''' Builds a polyline from the first run JoinVectors returns; any other runs are not included.
    ''' </summary>
    Public Function ToPolyline(SegLst As List(Of Segment)) As Polyline
        '
        ' Next algoryphm is good only on close polylines
        '
        Dim JntLst As List(Of List(Of Point3d)) = JoinVectors(SegLst)
        Dim Pln As Polyline = SupExtPoint3d.ToPolyline(JntLst(0))
        ' Restores bulges by looking up the segment for each vertex pair; the last-to-first edge
        ' of a closed polyline is not covered by this loop.
        For i = 0 To Pln.NumberOfVertices - 2
            Dim PntOne As Point3d = Pln.GetPoint3dAt(i + 0)
            Dim PntTwo As Point3d = Pln.GetPoint3dAt(i + 1)
            Dim Seg As Segment = FindByEnds(SegLst, PntOne, PntTwo)
            If Seg IsNot Nothing Then
                Pln.SetBulgeAt(i, Seg.BulFac)
            End If
        Next
        SupExtPolyline.Audit(Pln)
        Return Pln
    End Function
    ''' <summary>
    ''' Orders the boundary pairs by ascending Key; used by CleanupBounds to sort its boundaries.
    ''' </summary>
    Private Function CompareKeys(PntOne As KeyValuePair(Of Integer, List(Of Point3d)), PntTwo As KeyValuePair(Of Integer, List(Of Point3d))) As Integer
        If PntOne.Key = PntTwo.Key Then
            Return 0
        ElseIf PntOne.Key < PntTwo.Key Then
            Return -1
        Else
            Return 1
        End If
    End Function
End Module
