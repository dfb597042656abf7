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

    ' PipStrRen: structures at X 60, 10 and 35 (made in that order) on alignment Main along X. Station, prefix MH-, from 1:
    ' by station MH-1 (X 10), MH-2 (X 35), MH-3 (X 60). Then the X 35 and X 10 ones picked in that order, Picked, the
    ' prefix kept (Enter), from 5: MH-5 (X 35), MH-6 (X 10). Then all, Enter at the method (Picked, the last chosen), X
    ' from 1: in selection order X1 (X 60), X2 (X 10), X3 (X 35).
    <Fact>
    Public Sub RenameStructures()
        Dim Doc As Document = TestHost.NewDrawing("ALL", "Station", "MH-", "")
        Dim Ids As List(Of ObjectId) = Network(Doc, {}, {New Point3d(60, 0, 100), New Point3d(10, 0, 99), New Point3d(35, 0, 98)})
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim AliOid As ObjectId = Autodesk.Civil.DatabaseServices.Alignment.Create(CivilApplication.ActiveDocument, "Main", "", "0", "Standard", "Standard")
            CType(T.GetObject(AliOid, OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Alignment).Entities.AddFixedLine(New Point3d(0, 0, 0), New Point3d(100, 0, 0))
            For Each Sid As ObjectId In Ids
                CType(T.GetObject(Sid, OpenMode.ForWrite), [Structure]).RefAlignmentId = AliOid
            Next
            T.Commit()
        End Using
        Dim Names = Function() As String()
                        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
                            Return Ids.Select(Function(I) CType(T.GetObject(I, OpenMode.ForRead), [Structure]).Name).ToArray()
                        End Using
                    End Function
        StrCmdUtils.Rename()
        Assert.Contains("Total of [3] structures selected.", FiguresTests.Out())
        Assert.Equal({"MH-3", "MH-1", "MH-2"}, Names())
        HostIO.Feed(Ids(2).Handle.ToString() & " " & Ids(1).Handle.ToString(), "Picked", "", "5")
        StrCmdUtils.Rename()
        Assert.Equal({"MH-3", "MH-6", "MH-5"}, Names())
        HostIO.Feed("ALL", "", "X", "")
        StrCmdUtils.Rename()
        Assert.Equal({"X1", "X2", "X3"}, Names())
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
