' Geometry helpers for AutoCAD Face entities: areas, perimeters, edge lengths, average elevation,
' centroid, normal, slope, direction and vertex edits. Most queries first call UniquePoints, and a
' count of three marks the face as a triangle that picks the triangle branch. Area3D relies on
' SubDivide, which builds a grid of new Face objects that the caller must dispose of. Flatten and
' Reverse change the vertices of the face they are given.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Module SupExtFace
    ''' <summary>
    ''' Splits the quad along the 0–2 diagonal into triangles 0-1-2 and 0-2-3 and adds their plan
    ''' areas. When vertex 3 repeats vertex 2, the second triangle adds no area.
    ''' </summary>
    Public Function Area2D(ByVal FacObj As Face) As Double
        Dim Tri1 As New Triangle(FacObj.GetVertexAt(0), FacObj.GetVertexAt(1), FacObj.GetVertexAt(2), 0)
        Dim Tri2 As New Triangle(FacObj.GetVertexAt(0), FacObj.GetVertexAt(2), FacObj.GetVertexAt(3), 0)
        Return Tri1.Area2D + Tri2.Area2D
    End Function
    ''' <summary>
    ''' Three unique points give one triangle. Four points are cut into a grid of sub-faces, each
    ''' split along its 0–2 diagonal, so a warped quad's area follows its surface. Any other count
    ''' returns 0.
    ''' </summary>
    Public Function Area3D(ByVal FacObj As Face) As Double
        Dim Tot As Double = 0.0
        Dim Pnts As List(Of Point3d) = UniquePoints(FacObj)
        Dim Tri As Triangle
        If Pnts.Count = 3 Then Tri = New Triangle(Pnts(0), Pnts(1), Pnts(2), 0) : Tot = Tri.Area3D
        If Pnts.Count = 4 Then
            Dim Fac As List(Of Face) = SubDivide(FacObj)
            For Each SubFac As Face In Fac
                Dim Tri1 As New Triangle(SubFac.GetVertexAt(0), SubFac.GetVertexAt(1), SubFac.GetVertexAt(2), 0)
                Dim Tri2 As New Triangle(SubFac.GetVertexAt(0), SubFac.GetVertexAt(2), SubFac.GetVertexAt(3), 0)
                Tot += Tri1.Area3D + Tri2.Area3D
            Next
            ' Sub-faces come from SubDivide and are not held by anything else, so they are
            ' disposed of here.
            For Each SubFac As Face In Fac : SubFac.Dispose() : Next
        End If
        Return Tot
    End Function
    Public Function Average(ByVal FacObj As Face) As Double
        ' For a triangle only the three unique Z values are averaged, so a repeated fourth vertex
        ' does not count twice.
        If IsTriangle(FacObj) = True Then
            Dim Pnts As List(Of Point3d) = UniquePoints(FacObj)
            Return (Pnts(0).Z + Pnts(1).Z + Pnts(2).Z) / 3
        Else
            Return (FacObj.GetVertexAt(0).Z + FacObj.GetVertexAt(1).Z + FacObj.GetVertexAt(2).Z + FacObj.GetVertexAt(3).Z) / 4
        End If
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function Centroid(ByVal FacObj As Face) As Point3d
        If IsTriangle(FacObj) = True Then
            Dim Pnts As List(Of Point3d) = UniquePoints(FacObj)
            Dim X As Double = (Pnts(0).X + Pnts(1).X + Pnts(2).X) / 3
            Dim Y As Double = (Pnts(0).Y + Pnts(1).Y + Pnts(2).Y) / 3
            Dim Z As Double = (Pnts(0).Z + Pnts(1).Z + Pnts(2).Z) / 3
            Return New Point3d(X, Y, Z)
        Else
            ' For a quad this is the mean of the four vertices, not an area-weighted centroid.
            Return SupExtPoint3d.Average(Points(FacObj))
        End If
    End Function
    ''' <summary>
    ''' Gives the azimuth of the normal as seen from the centroid. Normal is a zero vector for a
    ''' quad, so both points match there.
    ''' </summary>
    Public Function Direction(ByVal FacObj As Face) As Double
        Dim Pnt1 As Point3d = Centroid(FacObj)
        Dim Pnt2 As Point3d = Pnt1.Add(Normal(FacObj))
        Return Azimuth(Pnt1, Pnt2)
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Sub Flatten(ByRef FacObj As Face, ByVal SetElv As Double)
        For I As Integer = 0 To 3
            Dim Pnt0 As Point3d = FacObj.GetVertexAt(I)
            Dim PntFlat As New Point3d(Pnt0.X, Pnt0.Y, SetElv)
            FacObj.SetVertexAt(I, PntFlat)
        Next
    End Sub
    <System.Runtime.CompilerServices.Extension()>
    Public Function IsClockwise(ByVal FacObj As Face) As Boolean
        ' Winding is judged on the unique points only.
        Return SupExtPoint3d.Clockwise(UniquePoints(FacObj))
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function IsTriangle(ByVal FacObj As Face) As Boolean
        Return UniquePoints(FacObj).Count = 3
    End Function
    Public Function Lengths2D(ByVal FacObj As Face, Optional ByVal IncZer As Boolean = False) As List(Of Double)
        Dim Out As New List(Of Double)
        ' Index list 0,1,2,0 walks the three triangle edges 0-1, 1-2 and 2-0. Edge 2-3 and edge
        ' 3-0 are never measured.
        Dim Ind As New List(Of Integer) From {0, 1, 2, 0}
        For I As Integer = 0 To Ind.Count - 2
            Dim Dist As Double = Distance(FacObj.GetVertexAt(Ind(I + 0)),
                                          FacObj.GetVertexAt(Ind(I + 1)), False)
            ' Zero-length edges are dropped unless IncZer is set.
            If Dist > 0 Then Out.Add(Dist) Else If IncZer = True Then Out.Add(Dist)
        Next
        Return Out
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function Normal(ByVal FacObj As Face) As Vector3d
        ' Any face that is not a triangle returns the zero vector.
        Normal = New Vector3d() : If IsTriangle(FacObj) = False Then Exit Function
        Dim Pnts As List(Of Point3d) = UniquePoints(FacObj)
        ' A, B and C are the components of (P1−P0)×(P2−P0). For P0=(0,0,0), P1=(1,0,0), P2=(0,1,0)
        ' they come out as 0, 0, 1.
        Dim A As Double = (Pnts(1).Y - Pnts(0).Y) * (Pnts(2).Z - Pnts(0).Z) - (Pnts(2).Y - Pnts(0).Y) * (Pnts(1).Z - Pnts(0).Z)
        Dim B As Double = (Pnts(1).Z - Pnts(0).Z) * (Pnts(2).X - Pnts(0).X) - (Pnts(2).Z - Pnts(0).Z) * (Pnts(1).X - Pnts(0).X)
        Dim C As Double = (Pnts(1).X - Pnts(0).X) * (Pnts(2).Y - Pnts(0).Y) - (Pnts(2).X - Pnts(0).X) * (Pnts(1).Y - Pnts(0).Y)
        Dim D As Double = (A ^ 2 + B ^ 2 + C ^ 2) ^ 0.5
        ' Dividing by the length turns the cross product into a unit vector. Its sign follows the
        ' vertex order.
        A /= D : B /= D : C /= D
        Normal = New Vector3d(A, B, C)
    End Function
    ''' <summary>
    ''' Sums all four edges, closing with 3→0. For a triangle with a repeated vertex, one edge adds
    ''' nothing.
    ''' </summary>
    Public Function Perimeter2D(ByVal FacObj As Face) As Double
        Dim Total As Double = 0.0
        Total += Distance(FacObj.GetVertexAt(0), FacObj.GetVertexAt(1), False)
        Total += Distance(FacObj.GetVertexAt(1), FacObj.GetVertexAt(2), False)
        Total += Distance(FacObj.GetVertexAt(2), FacObj.GetVertexAt(3), False)
        Total += Distance(FacObj.GetVertexAt(3), FacObj.GetVertexAt(0), False)
        Return Total
    End Function
    Public Function Perimeter3D(ByVal FacObj As Face) As Double
        Dim Total As Double = 0.0
        Total += Distance(FacObj.GetVertexAt(0), FacObj.GetVertexAt(1), True)
        Total += Distance(FacObj.GetVertexAt(1), FacObj.GetVertexAt(2), True)
        Total += Distance(FacObj.GetVertexAt(2), FacObj.GetVertexAt(3), True)
        Total += Distance(FacObj.GetVertexAt(3), FacObj.GetVertexAt(0), True)
        Return Total
    End Function
    Public Function Points(ByVal FacObj As Face) As List(Of Point3d)
        Dim Out As New List(Of Point3d)
        For I As Integer = 0 To 3 : Out.Add(FacObj.GetVertexAt(I)) : Next
        Return Out
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Sub Reverse(ByVal FacObj As Face)
        Dim Lst As New List(Of Point3d)
        For I As Integer = 0 To 3 : Lst.Add(FacObj.GetVertexAt(I)) : Next
        Lst.Reverse()
        For I As Integer = 0 To 3 : FacObj.SetVertexAt(I, Lst(I)) : Next
    End Sub
    Public Function Slope(ByVal FacObj As Face) As Double
        Slope = Nothing
        Dim Pnts As List(Of Point3d) = UniquePoints(FacObj)
        ' A function returning Double gives 0 when it returns Nothing, so non-triangles yield 0.
        If Pnts.Count <> 3 Then Return Nothing
        Dim A As Double = (Pnts(1).Y - Pnts(0).Y) * (Pnts(2).Z - Pnts(0).Z) - (Pnts(2).Y - Pnts(0).Y) * (Pnts(1).Z - Pnts(0).Z)
        Dim B As Double = (Pnts(1).Z - Pnts(0).Z) * (Pnts(2).X - Pnts(0).X) - (Pnts(2).Z - Pnts(0).Z) * (Pnts(1).X - Pnts(0).X)
        Dim C As Double = (Pnts(1).X - Pnts(0).X) * (Pnts(2).Y - Pnts(0).Y) - (Pnts(2).X - Pnts(0).X) * (Pnts(1).Y - Pnts(0).Y)
        ' The grade in percent is the horizontal size of the cross product over its vertical part.
        ' For P0=(0,0,0), P1=(1,0,0), P2=(0,1,1) we get A=0, B=−1, C=1, so the result is 100. A
        ' negative C, from opposite winding, makes it negative.
        Return 100 * ((A ^ 2 + B ^ 2) ^ 0.5 / C)
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function SubDivide(ByVal FacObj As Face, Optional ByVal NumDiv As Integer = 100) As List(Of Face)
        Dim Fac As New List(Of Face)
        Dim RowP1 As New List(Of Point3d), RowP2 As New List(Of Point3d)
        ' NumDiv+1 points are sampled along edge 1→2 and along edge 0→3. With Dist=10 and
        ' NumDiv=2, Step is 5, giving points at 0, 5 and 10. The loop then stops at 15, which is
        ' past 10.5.
        Dim Dist As Double = Distance(FacObj.GetVertexAt(1), FacObj.GetVertexAt(2), False)
        Dim [Step] As Double = Dist / NumDiv
        Dim DistTot As Double = 0
        Do
            RowP1.Add(PntOnLine(FacObj.GetVertexAt(1), FacObj.GetVertexAt(2), DistTot))
            DistTot += [Step]
        Loop Until DistTot > Dist + ([Step] * 0.1) OrElse RowP1.Count > NumDiv
        Dist = Distance(FacObj.GetVertexAt(0), FacObj.GetVertexAt(3), False)
        [Step] = Dist / NumDiv
        DistTot = 0
        Do
            RowP2.Add(PntOnLine(FacObj.GetVertexAt(0), FacObj.GetVertexAt(3), DistTot))
            DistTot += [Step]
        Loop Until DistTot > Dist + ([Step] * 0.1) OrElse RowP2.Count > NumDiv
        '===============================================================================
        Dim Pnts(NumDiv, NumDiv)
        Dim I, J As Integer
        If RowP2.Count = RowP1.Count Then
            Dim ColP1, ColP2 As Point3d
            ' Each matching pair of edge points is joined by a column of NumDiv+1 points, stored
            ' in Pnts(J, I).
            For J = 0 To RowP2.Count - 1
                ColP1 = RowP2(J)
                ColP2 = RowP1(J)
                Dist = Distance(ColP1, ColP2, False)
                [Step] = Dist / NumDiv
                DistTot = 0
                I = 0
                Do
                    Pnts(J, I) = PntOnLine(ColP1, ColP2, DistTot)
                    DistTot += [Step]
                    I += 1
                Loop Until DistTot > Dist + ([Step] * 0.1) OrElse I > NumDiv
            Next
        End If
        ' Neighbouring grid points make NumDiv×NumDiv new faces. The default of 100 gives 10,000
        ' faces.
        For J = 0 To NumDiv - 1
            For I = 0 To NumDiv - 1
                Dim SubFac As New Face
                SubFac.SetVertexAt(0, Pnts(J + 0, I + 0))
                SubFac.SetVertexAt(1, Pnts(J + 0, I + 1))
                SubFac.SetVertexAt(2, Pnts(J + 1, I + 1))
                SubFac.SetVertexAt(3, Pnts(J + 1, I + 0))
                Fac.Add(SubFac)
            Next
        Next
        Return Fac
    End Function
    Public Function UniquePoints(ByVal FacObj As Face) As List(Of Point3d)
        Dim Out As New List(Of Point3d)
        ' Vertices are passed through CheckAdd in order 0–3. IsTriangle and the other triangle
        ' checks test for a resulting count of three.
        For I As Integer = 0 To 3 : SupExtPoint3d.CheckAdd(Out, FacObj.GetVertexAt(I)) : Next
        Return Out
    End Function
End Module
