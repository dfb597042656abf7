Imports System.Collections.Generic
Imports Autodesk.AutoCAD.Geometry

Public Module Vertex3dList

    ''' <summary>
    ''' Returns the area of the vertex list.
    ''' </summary>
    Public Function Area(ByVal VtxLst As List(Of Vertex3d)) As Double
        ' this area calculation routine takes into account polyline arcs as well
        ' + indicates anti-clockwise
        ' - indicates clockwise

        Area = 0
        ' Trapezoid (shoelace) sum. Kndx wraps to 0, so the last vertex joins the first even
        ' when the list does not repeat it. Example: (0,0),(1,0),(1,1),(0,1) sums to -1,
        ' giving area 1.
        For Indx As UInteger = 0 To VtxLst.Count - 1
            Dim Kndx As UInteger = CType(IIf(Indx < VtxLst.Count - 1, Indx + 1, 0), UInteger)
            Area = Area +
                   (VtxLst.Item(CType(Kndx, Integer)).Point.X - VtxLst.Item(CType(Indx, Integer)).Point.X) *
                   (VtxLst.Item(CType(Kndx, Integer)).Point.Y + VtxLst.Item(CType(Indx, Integer)).Point.Y) * 0.5
        Next Indx
        ' The sign is dropped here, so the arc corrections below take the orientation from
        ' Clockwise instead.
        Area = Math.Abs(Area)

        ' at this point we have just calculated the polygon area ignoring arcs.
        ' we have to add in the area taken by arcs, if we have them.

        ' 0 > Clockwise
        ' 0 < AntiClockwise
        Dim Clockwise As Boolean = SupExtPoint3d.Clockwise(Points(VtxLst))

        For Indx As UInteger = 0 To VtxLst.Count - 1
            Dim Kndx As UInteger = CType(IIf(Indx < VtxLst.Count - 1, Indx + 1, 0), UInteger)
            If Not VtxLst.Item(CType(Indx, Integer)).Bulge = 0 Then
                ' Segment area between the arc and its chord, from the bulge and the chord
                ' length. The arc is skipped when CrvSol is false.
                Using EcAct As New ExtCurveX("BC", VtxLst(CType(Indx, Integer)).Bulge,
                                             SupExtMath.Distance(VtxLst(CType(Indx, Integer)).Point,
                                                                 VtxLst(CType(Kndx, Integer)).Point, False))
                    If EcAct.CrvSol Then
                        ' An arc turning the same way as the outline bows outward and adds its
                        ' segment area; an arc turning the opposite way cuts into the polygon
                        ' and subtracts it.
                        If VtxLst(CType(Indx, Integer)).Bulge < 0 Then
                            Area += IIf(Clockwise, EcAct.SegAre, -EcAct.SegAre)
                        Else
                            Area += IIf(Clockwise, -EcAct.SegAre, EcAct.SegAre)
                        End If
                    End If
                End Using
            End If
        Next Indx
    End Function

    ''' <summary>
    ''' Returns deep clone of this list.
    ''' </summary>
    Public Function Clone(VtxLst As List(Of Vertex3d)) As List(Of Vertex3d)
        Clone = New List(Of Vertex3d)
        For Each CurVtx As Vertex3d In VtxLst
            ' New Vertex3d instances, so in-place edits such as Scale on the copy leave the
            ' source vertices alone.
            Clone.Add(New Vertex3d(CurVtx.Point, CurVtx.Bulge))
        Next
    End Function

    ''' <summary>
    ''' Indicates if the list closes.
    ''' </summary>
    ''' <returns>Error denotes no closure.</returns>
    Public Function ClosesBad(VtxLst As List(Of Vertex3d)) As Boolean
        ' True when the last point matches the first within 0.00000001. Unlike IsClosed, the
        ' tolerance is given explicitly. An empty list throws.
        Return SupExtMath.PntEqual(VtxLst.Item(VtxLst.Count - 1).Point, VtxLst.Item(0).Point, True, 0.00000001)
    End Function

    ''' <summary>
    ''' Returns a list of elevations.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Elevations(VtxLst As List(Of Vertex3d)) As List(Of Double)
        Elevations = New List(Of Double)
        For Each CurVtx As Vertex3d In VtxLst
            Elevations.Add(CurVtx.Point.Z)
        Next
    End Function

    ''' <summary>
    ''' Indicates if the vertex list contains bulges or not.
    ''' </summary>
    Public Function HasBulges(VtxLst As List(Of Vertex3d)) As Boolean
        HasBulges = False
        For Each ChkItm As Vertex3d In VtxLst
            If Not ChkItm.Bulge = 0 Then HasBulges = True : Exit For
        Next
    End Function

    ''' <summary>
    ''' Indicates this profiles contains duplicate points.
    ''' </summary>
    Public Function HasDuplicates(VtxLst As List(Of Vertex3d)) As Boolean
        HasDuplicates = False
        If VtxLst.Count > 1 Then
            ' Keyed on the points themselves, so any repeat counts, not only neighbours. A
            ' closed list that ends on its first point reports True.
            Dim PDic As New Dictionary(Of Point3d, Double)
            For Each ChkItm As Vertex3d In VtxLst
                If Not PDic.ContainsKey(ChkItm.Point) Then
                    PDic.Add(ChkItm.Point, ChkItm.Bulge)
                Else
                    Return True
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Returns the index of a point in the list, rounding is applied
    ''' </summary>
    ''' <param name="VtxLst"></param>
    ''' <param name="FndPnt">Point to find.</param>
    Public Function IndexOf(VtxLst As List(Of Vertex3d), FndPnt As Point3d) As Integer
        IndexOf = -1
        ' Only X and Y are matched, each rounded to AppSupport.AppPntDec places. Z is ignored,
        ' the first hit wins, and -1 means none was found.
        For ChkNam As Integer = 0 To VtxLst.Count - 1
            Dim ChkPnt As Vertex3d = VtxLst(ChkNam)
            ' Compare items.
            If DotNetSupp.GenDouble.RoundTo(ChkPnt.Point.X, AppSupport.AppPntDec).Equals(
                DotNetSupp.GenDouble.RoundTo(FndPnt.X, AppSupport.AppPntDec)) Then
                If DotNetSupp.GenDouble.RoundTo(ChkPnt.Point.Y, AppSupport.AppPntDec).Equals(
                    DotNetSupp.GenDouble.RoundTo(FndPnt.Y, AppSupport.AppPntDec)) Then
                    IndexOf = ChkNam
                    Exit For
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Indicates if this list is closed.
    ''' </summary>
    Public Function IsClosed(VtxLst As List(Of Vertex3d)) As Boolean
        If VtxLst.Item(VtxLst.Count - 1).Point.Equals(VtxLst.Item(0).Point) Then Return True Else Return False
    End Function

    ''' <summary>
    ''' Returns if the list is flat, that is all points are at the same elevation or not.
    ''' </summary>
    Public Function IsFlat(VtxLst As List(Of Vertex3d)) As Boolean
        IsFlat = True
        If VtxLst.Count > 1 Then
            Dim IniEle As Double = VtxLst.Item(0).Point.Z
            For Each CurVtx As Vertex3d In VtxLst
                ' There is no tolerance: any difference in Z, however small, makes the list
                ' not flat. Lists of zero or one vertex count as flat.
                If Math.Abs(CurVtx.Point.Z - IniEle) > 0 Then IsFlat = False : Exit For
            Next
        End If
    End Function

    ''' <summary>
    ''' Returns the length of the defined vertex list.
    ''' </summary>
    Public Function Length(VtxLst As List(Of Vertex3d)) As Double
        Length = 0
        ' Each vertex's bulge shapes the segment to the next vertex. The list is treated as
        ' open, so the last bulge is never used.
        For ChkNam As UInteger = 0 To VtxLst.Count - 2
            Dim StrLen As Double =
                    SupExtMath.Distance(VtxLst.Item(CType(ChkNam, Integer)).Point,
                                        VtxLst.Item(CType(ChkNam + 1, Integer)).Point, False)
            ' calculate the segment length & radius
            If VtxLst.Item(CType(ChkNam, Integer)).Bulge = 0 Then
                ' it's a straight line.
                Length += StrLen
            Else
                ' it's an arc.
                Dim AcTeta As Double = Math.Atan(Math.Abs(VtxLst.Item(CType(ChkNam, Integer)).Bulge)) * 4.0
                Dim AcRad As Double =
                        Math.Abs(StrLen / 2.0 / Math.Sin(Math.Atan(Math.Abs(VtxLst.Item(CType(ChkNam, Integer)).Bulge)) * 2.0))
                Length += AcTeta * AcRad
            End If
        Next ChkNam
    End Function

    ''' <summary>
    ''' Returns the list of points.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Points(VtxLst As List(Of Vertex3d)) As List(Of Point3d)
        Points = New List(Of Point3d)
        For Each CurVtx As Vertex3d In VtxLst
            Points.Add(CurVtx.Point)
        Next
    End Function

    ''' <summary>
    ''' Removes sequentially duplicate points from a vertex 3d list.
    ''' Where more than one point in the list are at the same location.
    ''' </summary>
    Public Sub PurgeDups(ByRef VtxLst As List(Of Vertex3d))
        If VtxLst.Count > 1 Then
            Dim FtmLst As New List(Of Vertex3d)({VtxLst.Item(0)})
            For Indx As Integer = 1 To VtxLst.Count - 1
                ' Only consecutive repeats are removed. A vertex that returns to an earlier,
                ' non-adjacent location is kept.
                If Not VtxLst.Item(Indx).Equals(FtmLst.Item(FtmLst.Count - 1)) Then FtmLst.Add(VtxLst.Item(Indx))
            Next Indx
            ' The caller's variable gets a new list; any other reference to the old list is
            ' unchanged.
            VtxLst = FtmLst
        End If
    End Sub

    ''' <summary>
    ''' Replaces arcs with a series of vectors.
    ''' </summary>
    ''' <param name="VtxLst">List of vectors to change</param>
    ''' <param name="MidOrd">Cord offset defintion</param>
    Public Sub RemoveArcs(ByRef VtxLst As List(Of Vertex3d), MidOrd As Double)
        Dim PntLst As New List(Of Point3d)
        ' For an arc, its start, its interpolated points from ExtCircularArc.Points using
        ' MidOrd, and then its end are added in order.
        For LopNdx As Integer = 0 To VtxLst.Count - 2
            If Not VtxLst(LopNdx).Bulge = 0 Then
                Dim BegPnt As Point3d = VtxLst(LopNdx + 0).Point
                Dim EndPnt As Point3d = VtxLst(LopNdx + 1).Point
                PntLst.Add(BegPnt)
                Using ExtArc As New ExtCurveX(BegPnt, EndPnt, VtxLst(LopNdx).Bulge)
                    Using GeoArc As New Autodesk.AutoCAD.Geometry.CircularArc3d(ExtArc.BegPnt, ExtArc.ArcMid,
                                                                                ExtArc.EndPnt)
                        Dim ArcLst As List(Of Point3d) = ExtCircularArc.Points(GeoArc, MidOrd)
                        For Each CurPnt As Point3d In ArcLst
                            PntLst.Add(CurPnt)
                        Next
                    End Using
                End Using
                If Not PntLst.Contains(EndPnt) Then PntLst.Add(EndPnt)
            Else
                ' Contains scans the whole list, so a point already present anywhere is not
                ' added again.
                If Not PntLst.Contains(VtxLst(LopNdx).Point) Then PntLst.Add(VtxLst(LopNdx).Point)
            End If
        Next LopNdx
        ' Appended unless a last arc already ended there, which keeps the closing point of a closed list.
        If Not SupExtPoint3d.Last(PntLst).Equals(VtxLst.Item(VtxLst.Count - 1).Point) Then PntLst.Add(VtxLst.Item(VtxLst.Count - 1).Point)
        ' Rebuilt from points alone, so no bulge is carried over.
        VtxLst = New List(Of Vertex3d)
        For Each CurPnt As Point3d In PntLst
            VtxLst.Add(New Vertex3d(CurPnt))
        Next
    End Sub

    ''' <summary>
    ''' Scales this list by the given factor about the provided origin point.
    ''' </summary>
    ''' <param name="VtxLst">List to Scale</param>
    ''' <param name="BasPnt">Base point to scale about</param>
    ''' <param name="SclFac">Scaling factor</param>
    Public Sub Scale(ByRef VtxLst As List(Of Vertex3d), BasPnt As Point3d, SclFac As Double)
        For LopNam As Integer = 0 To VtxLst.Count - 1
            Dim CurVtx As Vertex3d = VtxLst(LopNam)
            ' Each point is moved along its azimuth from BasPnt to the scaled distance. In
            ' plan, factor 2 moves (3,4) about (0,0) to (6,8). Bulges stay as they are, since
            ' uniform scaling keeps each arc's included angle.
            Dim AziVal As Double = SupExtMath.Azimuth(BasPnt, CurVtx.Point)
            Dim DisVal As Double = SupExtMath.Distance(BasPnt, CurVtx.Point, False)
            Dim SclDis As Double = DisVal * SclFac
            Dim SclPnt As Point3d = SupExtMath.PntPolar(BasPnt, AziVal, SclDis, Double.MinValue)
            VtxLst(LopNam).Point = SclPnt
        Next LopNam
    End Sub

    ''' <summary>
    ''' Reorders this list to set the provided origin point to the first position
    ''' </summary>
    ''' <param name="VtxLst">List of vector points.</param>
    ''' <param name="OrgPnt">New origin point</param>
    Public Sub SetOrigin(ByRef VtxLst As List(Of Vertex3d), OrgPnt As Point3d)
        Dim OrgNam As Integer = -1
        For ChkNam As Integer = 0 To VtxLst.Count - 1
            Dim ChkPnt As Vertex3d = VtxLst(ChkNam)
            ' Compare items.
            If SupExtPoint3d.Rounded(ChkPnt.Point, 6).Equals(SupExtPoint3d.Rounded(OrgPnt, 6)) Then
                OrgNam = ChkNam
                Exit For
            End If
        Next
        ' This rotates rather than sorts: an origin at index 2 turns A,B,C,D into C,D,A,B.
        ' When no vertex matches, the list is left unchanged.
        If OrgNam > -1 Then
            Dim FtmLst As New List(Of Vertex3d)
            For LopNam As Integer = OrgNam To VtxLst.Count - 1 : FtmLst.Add(VtxLst(LopNam)) : Next
            For LopNam As Integer = 0 To OrgNam - 1 : FtmLst.Add(VtxLst(LopNam)) : Next
            ' Cleared and refilled, so the caller keeps the same list instance, unlike
            ' PurgeDups and RemoveArcs.
            VtxLst.Clear()
            VtxLst.AddRange(FtmLst)
        End If
    End Sub

    ''' <summary>
    ''' Returns a Point3dCollection.
    ''' </summary>
    Public Function ToCollection(VtxLst As List(Of Vertex3d)) As Point3dCollection
        ToCollection = New Point3dCollection
        For Each CurVtx As Vertex3d In VtxLst
            ToCollection.Add(CurVtx.Point)
        Next
    End Function

End Module
