Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.StandIn
Imports TorneTix

''' <summary>The Pipes area, its pick-and-type jobs (PipConFea, PipQuiEdt): one test a job, then the rules they rest on.</summary>
Public Class PipesPromptTests

    ''' <summary>A network "Storm" with a pipe along each pair of points.</summary>
    Private Shared Function Pipes(ByVal Doc As Document, ParamArray Pairs As Point3d()()) As List(Of ObjectId)
        Dim Ids As New List(Of ObjectId)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim NetId As ObjectId = Network.Create(CivilApplication.ActiveDocument, "Storm")
            Dim Net As Network = CType(T.GetObject(NetId, OpenMode.ForWrite), Network)
            For Each Pr As Point3d() In Pairs
                Dim Pid As ObjectId = ObjectId.Null
                Net.AddLinePipe(ObjectId.Null, ObjectId.Null, New LineSegment3d(Pr(0), Pr(1)), Pid, False)
                Ids.Add(Pid)
            Next
            T.Commit()
        End Using
        Return Ids
    End Function

    Private Shared Function PipeAt(ByVal Doc As Document, ByVal Oid As ObjectId) As Pipe
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim P As Pipe = CType(T.GetObject(Oid, OpenMode.ForRead), Pipe)
            T.Commit()
            Return P
        End Using
    End Function

    ' PipConFea, Center: two pipes 0,0,100 -> 50,0,99 and (reversed) 100,0,98 -> 50,0,99: one feature line 0 -> 50 -> 100
    ' at the centreline elevations 100, 99, 98.
    <Fact>
    Public Sub ConnectPipesMakesFeatureLine()
        Dim Doc As Document = TestHost.NewDrawing("ALL", "Center")
        Pipes(Doc, {New Point3d(0, 0, 100), New Point3d(50, 0, 99)}, {New Point3d(100, 0, 98), New Point3d(50, 0, 99)})
        Try
            PipCmdUtils.Connect()
            Dim Fl As FeatureLine = FiguresTests.AllOf(Of FeatureLine)(Doc).Single()
            Dim Pts As Point3d() = Fl.GetPoints(Autodesk.Civil.FeatureLinePointType.AllPoints).Cast(Of Point3d)().ToArray()
            Dim Got As String = String.Join(" ", Pts.Select(Function(P) String.Format("{0:0.###},{1:0.###}", P.X, P.Z)))
            Assert.True(Got = "0,100 50,99 100,98" OrElse Got = "100,98 50,99 0,100", Got)
        Finally
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "PipConFea", "PriOpt", "Invert")
        End Try
    End Sub

    ' PipConFea with one pipe only: refused, nothing drawn.
    <Fact>
    Public Sub ConnectNeedsTwoPipes()
        Dim Doc As Document = TestHost.NewDrawing("ALL")
        Pipes(Doc, {New Point3d(0, 0, 100), New Point3d(50, 0, 99)})
        PipCmdUtils.Connect()
        Assert.Contains("DS> Insufficient number of pipes selected !!!", FiguresTests.Out())
        Assert.Empty(FiguresTests.AllOf(Of FeatureLine)(Doc))
    End Sub

    ' PipQuiEdt: a pipe 0,0,100 -> 100,0,100 picked near its begin (5%) gets begin invert 99; picked near its end (95%)
    ' end invert 97; picked in the middle right (60%) grade 1 percent holding the end.
    <Fact>
    Public Sub QuickEditInvertsAndGrade()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = Pipes(Doc, {New Point3d(0, 0, 100), New Point3d(100, 0, 100)})(0)
        Dim Hh As Double = PipeAt(Doc, Oid).InnerHeight * 0.5
        Dim Hx As String = FiguresTests.H(Oid)
        HostIO.Feed({Hx & " 5,0", "99", Hx & " 95,0", "97"})
        PipCmdUtils.QuickEdit()
        Dim P As Pipe = PipeAt(Doc, Oid)
        Assert.Equal(99.0, P.StartPoint.Z - Hh, 9)
        Assert.Equal(97.0, P.EndPoint.Z - Hh, 9)
        TestHost.Output.GetStringBuilder().Clear()
        HostIO.Feed({Hx & " 60,0", "1"})
        PipCmdUtils.QuickEdit()
        Assert.Contains("Overall Grade (Hold End)", FiguresTests.Out())
        P = PipeAt(Doc, Oid)
        Assert.Equal(97.0, P.EndPoint.Z - Hh, 9)
        Assert.Equal(0.01, Math.Abs(P.StartPoint.Z - P.EndPoint.Z) / 100, 6)
    End Sub

End Class
