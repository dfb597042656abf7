Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports TorneTix

''' <summary>The Points area: one test a job (commands called behind the licence check), then the rules they rest on.</summary>
Public Class PointsTests

    ''' <summary>The drawing's COGO points, by number.</summary>
    Private Shared Function Cogos(ByVal Doc As Document) As List(Of CogoPoint)
        Dim Lst As New List(Of CogoPoint)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            For Each Oid As ObjectId In CivilApplication.ActiveDocument.CogoPoints
                Lst.Add(CType(T.GetObject(Oid, OpenMode.ForRead), CogoPoint))
            Next
            T.Commit()
        End Using
        Return Lst.OrderBy(Function(P) P.PointNumber).ToList()
    End Function

    ''' <summary>Adds COGO points (x, y, z, description) to the drawing as a user would have them.</summary>
    Private Shared Function AddCogos(ByVal Doc As Document, ParamArray Pts As Object()()) As List(Of ObjectId)
        Dim Ids As New List(Of ObjectId)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            For Each P As Object() In Pts
                Ids.Add(CivilApplication.ActiveDocument.CogoPoints.Add(New Point3d(CDbl(P(0)), CDbl(P(1)), CDbl(P(2))), CStr(P(3)), False))
            Next
            T.Commit()
        End Using
        Return Ids
    End Function

    ' PntAddInt: from 0,0,100 to 10,0,105 starting at elevation 101 with increment 1, a point is made at each whole elevation up to 105.
    <Fact>
    Public Sub AddInterpolatedPoints()
        Dim Doc As Document = TestHost.NewDrawing("0,0,100", "10,0,105", "101", "1")
        PntCmdUtils.Interp()
        Dim Pts As List(Of CogoPoint) = Cogos(Doc)
        Assert.Equal({101.0, 102.0, 103.0, 104.0, 105.0}, Pts.Select(Function(P) Math.Round(P.Elevation, 6)).ToArray())
        Assert.Equal({2.0, 4.0, 6.0, 8.0, 10.0}, Pts.Select(Function(P) Math.Round(P.Easting, 6)).ToArray())
    End Sub

End Class
