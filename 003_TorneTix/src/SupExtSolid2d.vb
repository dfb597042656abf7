' Reads and writes the four vertices of a 2D Solid in perimeter order and counts its distinct
' points.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Public Module SupExtSolid2d
#Region "IsTriangle"
    <System.Runtime.CompilerServices.Extension()>
    Public Function IsTriangle(ByVal SolObj As Solid) As Boolean
        ' Returns true only when exactly three points remain after UniquePoints passes the four
        ' vertices through SupExtPoint3d.PurgeDups.
        Dim UniPts As List(Of Point3d) = SolObj.UniquePoints
        Return UniPts.Count = 3
    End Function
#End Region

#Region "GetCorners"
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetCorners(ByVal SolObj As Solid) As List(Of Point3d)

        Dim AcRtn As New List(Of Point3d)

        'Solids define corners in a bowtie pattern which would cause error unless addressed
        'Also the first point listed for a solid is bottom left not bottom right (get's confusing)
        AcRtn.Add(SolObj.GetPointAt(0))
        AcRtn.Add(SolObj.GetPointAt(1))
        AcRtn.Add(SolObj.GetPointAt(3))
        AcRtn.Add(SolObj.GetPointAt(2))

        Return AcRtn

    End Function
#End Region
#Region "SetCorners"
    <System.Runtime.CompilerServices.Extension()>
    Public Sub SetCorners(ByVal SolObj As Solid, ByVal PntLst As List(Of Point3d))

        SolObj.SetPointAt(0, PntLst(0))
        SolObj.SetPointAt(1, PntLst(1))
        ' This swap is the inverse of GetCorners: list items 3 and 2 go to vertices 2 and 3.
        ' Passing GetCorners output straight back leaves the solid unchanged, and the list needs
        ' at least four points.
        SolObj.SetPointAt(2, PntLst(3))
        SolObj.SetPointAt(3, PntLst(2))

    End Sub
#End Region

#Region "UniquePoints"
    <System.Runtime.CompilerServices.Extension()>
    Public Function UniquePoints(ByVal SolObj As Solid) As List(Of Point3d)

        Dim UniPts As New List(Of Point3d)
        For PntInd As Integer = 0 To 3
            UniPts.Add(SolObj.GetPointAt(PntInd))
        Next
        SupExtPoint3d.PurgeDups(UniPts, False)
        Return UniPts

    End Function
#End Region

End Module
