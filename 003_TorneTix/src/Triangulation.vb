' Builds a 2D Delaunay triangulation of a point list by incremental (Bowyer–Watson) insertion,
' using only the X and Y of each point. Triangulate stores triangles as parallel arrays of vertex
' indices and circumcircle data, and seeds them with one large enclosing triangle. For each point
' it removes every triangle whose circumcircle contains the point and joins the exposed edges to
' it. CircumCircle supplies each centre and squared radius for that containment test. Finally,
' triangles touching the enclosing vertices are dropped, and an optional polygon test filters the
' rest.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Math

Public Module Triangulation

    Public Structure VolResults

        '''<summary>Shows if Valid Triangulation</summary>
        Public ValRes As Boolean

        '''<summary>Horizontal area of Cut</summary>
        Public CutAre As Double

        '''<summary>Volume of Cut</summary>
        Public CutVol As Double

        '''<summary>Horizontal area of Fill</summary>
        Public FilAre As Double

        '''<summary>Volume of Fill</summary>
        Public FilVol As Double

        '''<summary>Horizontal area of none</summary>
        Public NonAre As Double

        '''<summary>Horizontal area that is a flat area</summary>
        Public FltAre As Double

        '''<summary>Horizontal area that has primary direction sloping</summary>
        Public PriAre As Double

        '''<summary>Horizontal area that has secondary direction sloping</summary>
        Public SecAre As Double

        '''<summary>Total Surface Area of Triangles</summary>
        Public TotAre As Double

    End Structure

    Public Function Triangulate(ByVal PntLst As List(Of Point3d), Optional ByVal IsPoly As Boolean = True) As List(Of Triangle)
        Dim StaTim As Date = Now

        ' Works on a copy so that PntLst stays intact for the polygon test at the end. cPl is the
        ' count after SupExtPoint3d.PurgeDups, so every index below cPl is an input point.
        Dim Ppl As New List(Of Point3d)(PntLst.ToArray())
        Call SupExtPoint3d.PurgeDups(Ppl, False)

        Dim cPl As Integer = Ppl.Count

        Dim intri As UInteger
        Dim dup As UInteger
        Dim inte As UInteger

            ' One slot per triangle holds its vertex indices into Ppl and its circumcircle centre
            ' and squared radius. Capacity is fixed at 4*cPl+1 triangles, and ed0/ed1 hold up to
            ' 5*cPl+1 edges for one insertion.
            Dim v0(0 To (cPl * 4 + 1 - 1)) As UInteger
            Dim v1(0 To (cPl * 4 + 1 - 1)) As UInteger
            Dim v2(0 To (cPl * 4 + 1 - 1)) As UInteger
            Dim ccx(0 To (cPl * 4 + 1 - 1)) As Double
            Dim ccy(0 To (cPl * 4 + 1 - 1)) As Double
            Dim ccr(0 To (cPl * 4 + 1 - 1)) As Double

        Dim ed0(0 To (cPl * 5 + 1 - 1)) As Int32
        Dim ed1(0 To (cPl * 5 + 1 - 1)) As Int32

        Dim ext As Extents3d = SupExtPoint3d.Extents(Ppl)
        Dim cen As Point3d = SupExtExtents3d.Center(ext)

        ' The enclosing vertices go to indices cPl, cPl+1 and cPl+2. For extents of 10 by 10
        ' centred at (0,0), they are (-1900,-1100), (1900,-1100) and (0,2100).
        Ppl.Add(New Point3d(cen.X - 90 * (SupExtExtents3d.Width(ext) + SupExtExtents3d.Height(ext)) - 100, cen.Y - 50 * (SupExtExtents3d.Width(ext) + SupExtExtents3d.Height(ext)) - 100, 0))
            v0(0) = Ppl.Count - 1

        Ppl.Add(New Point3d(cen.X + 90 * (SupExtExtents3d.Width(ext) + SupExtExtents3d.Height(ext)) + 100, cen.Y - 50 * (SupExtExtents3d.Width(ext) + SupExtExtents3d.Height(ext)) - 100, 0))
            v1(0) = Ppl.Count - 1

        Ppl.Add(New Point3d(cen.X, cen.Y + 100 * (SupExtExtents3d.Width(ext) + SupExtExtents3d.Height(ext) + 1), 0))
            v2(0) = Ppl.Count - 1


            intri = 1

            Call CircumCircle(Ppl(v0(0)), Ppl(v1(0)), Ppl(v2(0)), _
                              ccx(0), ccy(0), ccr(0))

            Dim ti As Integer, ei As Integer, ej As Integer, _
                dx As Double, dy As Double, dist As Double, _
                pa As Integer, pb As Integer, f As Integer, _
                p As Integer

            ' Only input points are inserted; ti never reaches the enclosing vertices.
            For ti = 0 To cPl - 1

                Dim x As Double = Ppl(ti).X, y As Double = Ppl(ti).Y
                f = 0

                dup = 0

                Do Until f >= intri

                    dx = ccx(f) - x
                    dy = ccy(f) - y

                    dist = dx * dx + dy * dy

                    ' The comparison is strict, so a point exactly on a circumcircle leaves that
                    ' triangle in place.
                    If dist < ccr(f) Then ' inside circumcircle

                        ed0(dup) = v0(f)
                        ed1(dup) = v1(f)
                        dup += 1

                        ed0(dup) = v1(f)
                        ed1(dup) = v2(f)
                        dup += 1

                        ed0(dup) = v2(f)
                        ed1(dup) = v0(f)
                        dup += 1

                        ' The last triangle moves into slot f, and f steps back so that the moved
                        ' triangle is tested next.
                        intri -= 1
                        v0(f) = v0(intri)
                        v1(f) = v1(intri)
                        v2(f) = v2(intri)
                        ccx(f) = ccx(intri)
                        ccy(f) = ccy(intri)
                        ccr(f) = ccr(intri)

                        f -= 1

                    End If

                    f += 1

                Loop

                ' An edge shared by two removed triangles is listed once in each direction. Only
                ' such reversed pairs are marked -1, which leaves the boundary of the removed
                ' region.
                For ei = 0 To dup - 2
                    pa = ei + 1
                    For ej = pa To dup - 1
                        If ed0(ei) = ed1(ej) AndAlso _
                                ed1(ei) = ed0(ej) Then
                            ed0(ei) = -1
                            ed1(ei) = -1
                            ed0(ej) = -1
                            ed1(ej) = -1
                        End If
                    Next
                Next

                ' Each surviving edge, joined to point ti, forms a new triangle. If its points are
                ' collinear, ccr stays Double.MaxValue, so the next inserted point always removes
                ' it; inte counts these cases.
                For f = 0 To dup - 1
                    If ed0(f) >= 0 AndAlso ed1(f) >= 0 Then

                        v0(intri) = ed0(f)
                        v1(intri) = ed1(f)
                        v2(intri) = ti

                        If Not CircumCircle(Ppl(v0(intri)), _
                                Ppl(v1(intri)), _
                                Ppl(v2(intri)), _
                                ccx(intri), ccy(intri), ccr(intri)) Then
                            inte += 1
                        End If

                        intri += 1

                    End If

                Next

            Next

            ' purge any triangles connected to outer triangle vertices

            p = 0
            ' Uses the same swap-and-retest removal: any index of cPl or more is an enclosing
            ' vertex, and its triangle is discarded.
            Do Until p >= intri
                If v0(p) >= cPl OrElse v1(p) >= cPl _
                        OrElse v2(p) >= cPl Then
                    intri -= 1
                    v0(p) = v0(intri)
                    v1(p) = v1(intri)
                    v2(p) = v2(intri)
                    ccx(p) = ccx(intri)
                    ccy(p) = ccy(intri)
                    ccr(p) = ccr(intri)
                    p -= 1
                End If
                p += 1
            Loop


            Dim TriLst As New List(Of Triangle)

            If intri > 0 Then
                For p = 0 To intri - 1

            Dim Isin As Boolean = True

            Dim P1 As Point3d = Ppl(v0(p))
            Dim P2 As Point3d = Ppl(v1(p))
            Dim P3 As Point3d = Ppl(v2(p))
            Dim Tri1 As Triangle = New Triangle(P1, P2, P3, 0)

            ' With IsPoly, a triangle is kept only when SupExtPoint3d.Encloses places its centroid
            ' inside PntLst; with IsPoly False, every remaining triangle is returned.
            If IsPoly Then Isin = SupExtPoint3d.Encloses(PntLst, Tri1.Centroid(-1))

            If Isin Then TriLst.Add(Tri1)

        Next
    End If

    Return TriLst

End Function

''' <summary>
''' Returns False when the three points are collinear, either all at one Y or with equal
''' perpendicular-bisector slopes. Otherwise r ends as the squared distance from P2 to (xc, yc),
''' matching the squared comparison in Triangulate; when False, r stays Double.MaxValue.
''' </summary>
Public Function CircumCircle( _
            ByVal P1 As Point3d, ByVal P2 As Point3d, _
            ByVal P3 As Point3d, _
            ByRef xc As Double, ByRef yc As Double, _
            ByRef r As Double) As Boolean

        Dim OK As Boolean = True

        Dim yDelA As Double = Abs(P1.Y - P2.Y)
        Dim yDelB As Double = Abs(P2.Y - P3.Y)

        ' A Y difference under an absolute tolerance of 1e-6 on both sides means all three points
        ' share one Y, so no centre exists.
        If yDelA < 0.000001 AndAlso yDelB < 0.000001 Then
            OK = False
            xc = P1.X
            yc = P1.Y
            r = Double.MaxValue

        ElseIf yDelA < 0.000001 Then

            ' P1-P2 is horizontal, so its bisector is vertical through its midpoint; yc comes from
            ' the P2-P3 bisector. For P1(0,0), P2(2,0), P3(0,2): m2 = 1, xc = 1, yc = 1 and r = 2.
            Dim m2 As Double = -(P3.X - P2.X) / (P3.Y - P2.Y)
            Dim mx2 As Double = (P2.X + P3.X) / 2.0
            Dim my2 As Double = (P2.Y + P3.Y) / 2.0

            xc = (P2.X + P1.X) / 2.0
            yc = m2 * (xc - mx2) + my2

        ElseIf yDelB < 0.000001 Then

            ' This is the mirror case: P2-P3 is horizontal, so xc is its midpoint.
            Dim m1 As Double = -(P2.X - P1.X) / (P2.Y - P1.Y)
            Dim mx1 As Double = (P1.X + P2.X) / 2.0
            Dim my1 As Double = (P1.Y + P2.Y) / 2.0

            xc = (P3.X + P2.X) / 2.0
            yc = m1 * (xc - mx1) + my1

        Else

            ' These are the slopes of the perpendicular bisectors; neither denominator is near
            ' zero, because both Y gaps passed the tolerance.
            Dim m1 As Double = -(P2.X - P1.X) / (P2.Y - P1.Y)
            Dim m2 As Double = -(P3.X - P2.X) / (P3.Y - P2.Y)

            ' Equal slopes mean parallel bisectors, so the points are collinear.
            If Abs(m1 - m2) < 0.000001 Then
                OK = False
                xc = P1.X
                yc = P1.Y
                r = Double.MaxValue
            Else
                Dim mx1 As Double = (P1.X + P2.X) / 2.0
                Dim mx2 As Double = (P2.X + P3.X) / 2.0
                Dim my1 As Double = (P1.Y + P2.Y) / 2.0
                Dim my2 As Double = (P2.Y + P3.Y) / 2.0

                ' Solves m1*(x-mx1)+my1 = m2*(x-mx2)+my2 for the point where the two bisectors
                ' cross.
                xc = (m1 * mx1 - m2 * mx2 + my2 - my1) / (m1 - m2)
                yc = m1 * (xc - mx1) + my1
            End If
        End If

        Dim dx As Double = P2.X - xc
        Dim dy As Double = P2.Y - yc
        If OK Then r = dx * dx + dy * dy

        Return OK

    End Function
End Module
