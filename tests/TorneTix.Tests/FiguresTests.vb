Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports TorneTix

''' <summary>Figures and feature lines: one test a job (what the command calls, behind the licence check), then the rules they rest on.</summary>
Public Class FiguresTests

    ''' <summary>Appends a lightweight polyline through the given X,Y pairs to model space; returns it.</summary>
    Friend Shared Function AddPoly(ByVal Doc As Document, ByVal Closed As Boolean, ParamArray XY As Double()) As ObjectId
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Spc As BlockTableRecord = CType(T.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database), OpenMode.ForWrite), BlockTableRecord)
            Dim Pln As New Polyline()
            For I As Integer = 0 To XY.Length - 1 Step 2
                Pln.AddVertexAt(I \ 2, New Point2d(XY(I), XY(I + 1)), 0, 0, 0)
            Next
            Pln.Closed = Closed
            Dim Oid As ObjectId = Spc.AppendEntity(Pln)
            T.AddNewlyCreatedDBObject(Pln, True)
            T.Commit()
            Return Oid
        End Using
    End Function

    ''' <summary>The vertices of a polyline as X,Y pairs.</summary>
    Friend Shared Function Verts(ByVal Doc As Document, ByVal Oid As ObjectId) As Point2d()
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Pln As Polyline = CType(T.GetObject(Oid, OpenMode.ForRead), Polyline)
            Dim Lst As New List(Of Point2d)
            For I As Integer = 0 To Pln.NumberOfVertices - 1
                Lst.Add(Pln.GetPoint2dAt(I))
            Next
            T.Commit()
            Return Lst.ToArray()
        End Using
    End Function

    Friend Shared Function H(ByVal Oid As ObjectId) As String
        Return Oid.Handle.ToString()
    End Function

    ' FigSegRev: an open polyline 0,0 → 10,0 → 10,5 comes back reversed.
    <Fact>
    Public Sub ReverseFigure()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly(Doc, False, 0, 0, 10, 0, 10, 5)
        HostIOFeed(H(Oid))
        FigCmdUtils.Reverse()
        Assert.Equal({New Point2d(10, 5), New Point2d(10, 0), New Point2d(0, 0)}, Verts(Doc, Oid))
    End Sub

    Friend Shared Sub HostIOFeed(ParamArray Lines As String())
        Autodesk.StandIn.HostIO.Feed(Lines)
    End Sub

End Class
