Imports Autodesk.AutoCAD.Geometry
Imports TorneTix

Public Class SupportPointTests

    ' SupExtPoint2d: duplicates go and the rest come sorted by X then Y (asked to keep the order, the list stays as it was), CheckAdd adds only new points, rounding and 3D lift.
    <Fact>
    Public Sub Point2dListHelpers()
        Dim Pts As New List(Of Point2d) From {New Point2d(5, 1), New Point2d(1, 1), New Point2d(5, 1), New Point2d(0, 2)}
        Dim Kept As New List(Of Point2d)(Pts)
        SupExtPoint2d.PurgeDups(Kept, True)
        Assert.Equal({New Point2d(5, 1), New Point2d(1, 1), New Point2d(0, 2)}, Kept.ToArray)
        Dim Sorted As New List(Of Point2d)(Pts)
        SupExtPoint2d.PurgeDups(Sorted)
        Assert.Equal({New Point2d(0, 2), New Point2d(1, 1), New Point2d(5, 1)}, Sorted.ToArray)
        SupExtPoint2d.CheckAdd(Sorted, New Point2d(1, 1))
        SupExtPoint2d.CheckAdd(Sorted, New Point2d(9, 9))
        Assert.Equal(4, Sorted.Count)
        Assert.Equal(New Point2d(1.24, 2.0), SupExtPoint2d.Rounded(New Point2d(1.2351, 1.996)))
        Assert.Equal(New Point3d(1, 2, 7), SupExtPoint2d.To3D(New Point2d(1, 2), 7))
        Dim Col As Point3dCollection = SupExtPntCollection.ToCollection(New List(Of Point3d) From {New Point3d(1, 2, 3), New Point3d(4, 5, 6)})
        Assert.Equal(New Point2d(4, 5), SupExtPntCollection.To2D(Col)(1))
    End Sub

    ' SupExtFace.Centroid of a face with four distinct corners: the mean of the four, (2,1,1) for this one.
    <Fact>
    Public Sub FaceCentroidOfFourCorners()
        Dim Quad As New Autodesk.AutoCAD.DatabaseServices.Face(New Point3d(0, 0, 0), New Point3d(4, 0, 0), New Point3d(4, 2, 4), New Point3d(0, 2, 0), True, True, True, True)
        Assert.Equal(New Point3d(2, 1, 1), SupExtFace.Centroid(Quad))
    End Sub

    ' SupExtPoint3d.Save writes X,Y,Z with a decimal point, also where the culture writes a decimal comma.
    <Fact>
    Public Sub SavePointsUsesDecimalPoint()
        Dim FilNam As String = IO.Path.GetTempFileName()
        Dim OldCul As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            SupExtPoint3d.Save(New List(Of Point3d) From {New Point3d(1.5, 2.25, -3)}, FilNam)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = OldCul
        End Try
        Assert.Equal({"1.5,2.25,-3"}, IO.File.ReadAllLines(FilNam))
    End Sub

End Class
