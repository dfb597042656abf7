Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.StandIn
Imports TorneTix

''' <summary>The Pipes/Networks/Structures area: one test a job (what the command calls, behind the licence check), then the rules they rest on.</summary>
Public Class PipesTests

    ''' <summary>A network "Storm" with a pipe (wall 0.1) along each pair of points, and a structure at each given location.</summary>
    Private Shared Function Network(ByVal Doc As Document, ByVal Pipes As Point3d()(), ByVal Structs As Point3d()) As List(Of ObjectId)
        Dim Ids As New List(Of ObjectId)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim NetId As ObjectId = Autodesk.Civil.DatabaseServices.Network.Create(CivilApplication.ActiveDocument, "Storm")
            Dim Net As Autodesk.Civil.DatabaseServices.Network = CType(T.GetObject(NetId, OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Network)
            For Each Pr As Point3d() In Pipes
                Dim Pid As ObjectId = ObjectId.Null
                Net.AddLinePipe(ObjectId.Null, ObjectId.Null, New LineSegment3d(Pr(0), Pr(1)), Pid, False)
                CType(T.GetObject(Pid, OpenMode.ForWrite), Pipe).WallThickness = 0.1
                Ids.Add(Pid)
            Next
            For Each Pt As Point3d In Structs
                Dim Sid As ObjectId = ObjectId.Null
                Net.AddStructure(ObjectId.Null, ObjectId.Null, Pt, 0, Sid, False)
                Ids.Add(Sid)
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

    ' PipSegPrp Slope: a pipe 0,0,100 -> 100,0,100 set to 2 percent holding its begin: the end rises to 102, the begin stays.
    <Fact>
    Public Sub SegmentSlopeHoldBegin()
        Dim Doc As Document = TestHost.NewDrawing("ALL", "Slope", "2", "Begin")
        Dim Ids As List(Of ObjectId) = Network(Doc, {New Point3d() {New Point3d(0, 0, 100), New Point3d(100, 0, 100)}}, {})
        PipCmdUtils.SegmentProps()
        Dim P As Pipe = PipeAt(Doc, Ids(0))
        Assert.Equal(100.0, P.StartPoint.Z, 9)
        Assert.Equal(102.0, P.EndPoint.Z, 9)
    End Sub

    ' PipSegPrp Slope holding the end: the begin moves to 98 instead.
    <Fact>
    Public Sub SegmentSlopeHoldEnd()
        Dim Doc As Document = TestHost.NewDrawing("ALL", "Slope", "2", "End")
        Dim Ids As List(Of ObjectId) = Network(Doc, {New Point3d() {New Point3d(0, 0, 100), New Point3d(100, 0, 100)}}, {})
        PipCmdUtils.SegmentProps()
        Dim P As Pipe = PipeAt(Doc, Ids(0))
        Assert.Equal(98.0, P.StartPoint.Z, 9)
        Assert.Equal(100.0, P.EndPoint.Z, 9)
    End Sub

    ' PipSegPrp Diameter: both selected pipes get inner diameter 1.5.
    <Fact>
    Public Sub SegmentDiameter()
        Dim Doc As Document = TestHost.NewDrawing("ALL", "Diameter", "1.5")
        Dim Ids As List(Of ObjectId) = Network(Doc, {New Point3d() {New Point3d(0, 0, 100), New Point3d(100, 0, 100)},
                                                     New Point3d() {New Point3d(100, 0, 100), New Point3d(200, 0, 99)}}, {})
        PipCmdUtils.SegmentProps()
        Assert.Equal({1.5, 1.5}, Ids.Select(Function(I) PipeAt(Doc, I).InnerDiameterOrWidth).ToArray())
        Assert.Contains("Total of [2] pipes found.", FiguresTests.Out())
    End Sub

    ' PipStrRen: two structures selected, method Station: the command counts them and leaves their names as they were
    ' (its rename step holds no code).
    <Fact>
    Public Sub RenameStructures()
        Dim Doc As Document = TestHost.NewDrawing("ALL", "Station")
        Dim Ids As List(Of ObjectId) = Network(Doc, {}, {New Point3d(0, 0, 100), New Point3d(50, 0, 99)})
        StrCmdUtils.Rename()
        Assert.Contains("Total of [2] structures selected.", FiguresTests.Out())
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Assert.Equal({"Structure - (1)", "Structure - (2)"}, Ids.Select(Function(I) CType(T.GetObject(I, OpenMode.ForRead), [Structure]).Name).ToArray())
            T.Commit()
        End Using
    End Sub

    ' PipStrRen with one structure: not enough to rename, the user is told.
    <Fact>
    Public Sub RenameStructuresNeedsTwo()
        Dim Doc As Document = TestHost.NewDrawing("ALL")
        Network(Doc, {}, {New Point3d(0, 0, 100)})
        StrCmdUtils.Rename()
        Assert.Contains("Insufficient number of structures selected !!!", FiguresTests.Out())
    End Sub

    ' PipSegPrp with no pipe selected: nothing is counted and no option is asked.
    <Fact>
    Public Sub SegmentPropsWithoutPipesAsksNothing()
        Dim Doc As Document = TestHost.NewDrawing("ALL", "Diameter", "1.5")
        Dim Ids As List(Of ObjectId) = Network(Doc, {}, {New Point3d(0, 0, 100)})
        PipCmdUtils.SegmentProps()
        Assert.DoesNotContain("pipes found", FiguresTests.Out())
        Assert.DoesNotContain("New Diameter", FiguresTests.Out())
    End Sub

    ' PipSegPrp Diameter: a pipe whose outer size is not larger than its inner one (no wall) is left as it was; the
    ' other selected pipe is resized.
    <Fact>
    Public Sub SegmentDiameterSkipsPipeWithoutWall()
        Dim Doc As Document = TestHost.NewDrawing("ALL", "Diameter", "1.5")
        Dim Ids As List(Of ObjectId) = Network(Doc, {New Point3d() {New Point3d(0, 0, 100), New Point3d(100, 0, 100)},
                                                     New Point3d() {New Point3d(100, 0, 100), New Point3d(200, 0, 99)}}, {})
        Dim Before As Double
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim P As Pipe = CType(T.GetObject(Ids(1), OpenMode.ForWrite), Pipe)
            P.WallThickness = 0
            Before = P.InnerDiameterOrWidth
            T.Commit()
        End Using
        PipCmdUtils.SegmentProps()
        Assert.Equal(1.5, PipeAt(Doc, Ids(0)).InnerDiameterOrWidth)
        Assert.Equal(Before, PipeAt(Doc, Ids(1)).InnerDiameterOrWidth)
    End Sub

End Class
