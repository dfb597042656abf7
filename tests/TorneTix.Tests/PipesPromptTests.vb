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

    ' PipQuiEdt rules with structures: a pipe 0,0,100 -> 100,0,100 from a structure at 0,0 (rim 100, sump 100, floor 0.2).
    ' Begin invert 95: the pipe bottom falls below the sump, so the sump goes to the bottom less the floor thickness.
    ' Begin invert 101: the pipe top rises above the rim, a warning only (the sump is not raised).
    <Fact>
    Public Sub QuickEditLowersSumpAndWarnsOfRim()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = Pipes(Doc, {New Point3d(0, 0, 100), New Point3d(100, 0, 100)})(0)
        Dim Sid As ObjectId = ObjectId.Null
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Pip As Pipe = CType(T.GetObject(Oid, OpenMode.ForWrite), Pipe)
            Dim Net As Network = CType(T.GetObject(Pip.NetworkId, OpenMode.ForWrite), Network)
            Net.AddStructure(ObjectId.Null, ObjectId.Null, New Point3d(0, 0, 100), 0, Sid, False)
            CType(T.GetObject(Sid, OpenMode.ForWrite), [Structure]).FloorThickness = 0.2
            Pip.StartStructureId = Sid
            T.Commit()
        End Using
        Dim Hx As String = FiguresTests.H(Oid)
        HostIO.Feed({Hx & " 5,0", "95"})
        PipCmdUtils.QuickEdit()
        Dim P As Pipe = PipeAt(Doc, Oid)
        Assert.Contains("DS> Pipe start lower than begin structure, sump lowered !!!", FiguresTests.Out())
        Assert.DoesNotContain("higher than starting structure rim", FiguresTests.Out())
        Dim Sump As Double = ComPipes.StartBottom(P) - 0.2
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Assert.Equal(Sump, CType(T.GetObject(Sid, OpenMode.ForRead), [Structure]).SumpElevation, 9)
            T.Commit()
        End Using
        TestHost.Output.GetStringBuilder().Clear()
        HostIO.Feed({Hx & " 5,0", "101"})
        PipCmdUtils.QuickEdit()
        Assert.Contains("DS> Warning: Pipe start higher than starting structure rim !!!", FiguresTests.Out())
        Assert.DoesNotContain("sump lowered", FiguresTests.Out())
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Assert.Equal(Sump, CType(T.GetObject(Sid, OpenMode.ForRead), [Structure]).SumpElevation, 9)
            T.Commit()
        End Using
    End Sub

    ' PipQuiEdt: the pick position rounded to 0.1 percent picks the edit; 14.96 percent rounds to 15 and asks for the
    ' grade (holding the start, being before the middle), not the begin invert.
    <Fact>
    Public Sub QuickEditPickBandEdges()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = Pipes(Doc, {New Point3d(0, 0, 100), New Point3d(100, 0, 100)})(0)
        HostIO.Feed({FiguresTests.H(Oid) & " 14.96,0", "2"})
        PipCmdUtils.QuickEdit()
        Assert.Contains("Overall Grade (Hold Start)", FiguresTests.Out())
        Assert.DoesNotContain("Begin Invert", FiguresTests.Out())
        Dim P As Pipe = PipeAt(Doc, Oid)
        Assert.Equal(100.0, P.StartPoint.Z, 9)
        Assert.Equal(0.02, Math.Abs(P.EndPoint.Z - P.StartPoint.Z) / 100, 6)
    End Sub

    ' PipConFea with no pipes at all: refused like one pipe, no elevation basis asked.
    <Fact>
    Public Sub ConnectWithoutPipesRefused()
        TestHost.NewDrawing("ALL")
        PipCmdUtils.Connect()
        Assert.Contains("DS> Insufficient number of pipes selected !!!", FiguresTests.Out())
        Assert.DoesNotContain("Elevations", FiguresTests.Out())
    End Sub

End Class
