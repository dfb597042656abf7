Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.StandIn
Imports TorneTix
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>The General area: one test a job (what the command calls, behind the licence check), then the rules they rest on.</summary>
Public Class GeneralTests

    Private Shared Function AddEnt(ByVal Doc As Document, ByVal Ent As Entity) As ObjectId
        Return CurvesTests.AddEnt(Doc, Ent)
    End Function

    Private Shared Function R(ByVal P As Point3d) As String
        Return String.Format("{0:0.###},{1:0.###},{2:0.###}", P.X, P.Y, P.Z)
    End Function

    Private Shared Function LineOf(ByVal Doc As Document) As Line
        Return FiguresTests.AllOf(Of Line)(Doc).Single()
    End Function

    ' GenRotDwg: source direction azimuth 90 (east), target azimuth 0 (north), base 0,0: the line 0,0 -> 10,0 turns to 0,0 -> 0,10.
    <Fact>
    Public Sub RotateDrawing()
        Dim Doc As Document = TestHost.NewDrawing("Azimuth", "90", "Azimuth", "0", "0,0")
        AddEnt(Doc, New Line(New Point3d(0, 0, 0), New Point3d(10, 0, 0)))
        GenCmdUtils.RotateDwg()
        Assert.Equal("0,0,0 0,10,0", R(LineOf(Doc).StartPoint) & " " & R(LineOf(Doc).EndPoint))
    End Sub

    ' GenRotDwg: objects on a locked layer stay where they are.
    <Fact>
    Public Sub RotateDrawingSkipsLockedLayer()
        Dim Doc As Document = TestHost.NewDrawing("Azimuth", "90", "Azimuth", "0", "0,0")
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Lid As ObjectId = SupExtDatabase.LayerAdd(Doc.Database, "LOCK", -1)
            CType(T.GetObject(Lid, OpenMode.ForWrite), LayerTableRecord).IsLocked = True
            T.Commit()
        End Using
        AddEnt(Doc, New Line(New Point3d(0, 0, 0), New Point3d(10, 0, 0)) With {.Layer = "LOCK"})
        FormDriver.AnswerNextMessageBox(DialogResult.OK)
        GenCmdUtils.RotateDwg()
        Assert.Equal("10,0,0", R(LineOf(Doc).EndPoint))
    End Sub

    ' GenSclXyz: a 3D polyline scaled from 0,0 by X 2, Y 3, Z 4: 1,1,1 -> 2,3,4 and 2,2,2 -> 4,6,8.
    <Fact>
    Public Sub ScaleByAxis()
        Dim Doc As Document = TestHost.NewDrawing("ALL", "0,0", "2", "3", "4")
        Dim Oid As ObjectId = FiguresTests.AddPoly3d(Doc, False, 1, 1, 1, 2, 2, 2)
        GenCmdUtils.ScaleXYZ()
        Assert.Equal({"2,3,4", "4,6,8"}, FiguresTests.Verts3d(Doc, Oid).Select(Function(P) R(P)).ToArray())
    End Sub

    ' GenSclXyz from 0,0 by X 2, Y 3, Z 4 on a hatch (one polyline loop 0,0 10,0 10,10 0,10) and a spline given by control points
    ' 0,0,0 10,0,0 10,10,0: the loop becomes 0,0 20,0 20,30 0,30 and the control points 0,0,0 20,0,0 20,30,0.
    <Fact>
    Public Sub ScaleByAxisHatchAndSpline()
        Dim Doc As Document = TestHost.NewDrawing("ALL", "0,0", "2", "3", "4")
        Dim Hat As New Hatch()
        Hat.AppendLoop(HatchLoopTypes.Outermost, New Point2dCollection({New Point2d(0, 0), New Point2d(10, 0), New Point2d(10, 10), New Point2d(0, 10)}), New DoubleCollection({0, 0, 0, 0}))
        Dim Hid As ObjectId = AddEnt(Doc, Hat)
        Dim Cps As New Point3dCollection({New Point3d(0, 0, 0), New Point3d(10, 0, 0), New Point3d(10, 10, 0)})
        Dim Sid As ObjectId = AddEnt(Doc, New Spline(2, False, False, False, Cps, New DoubleCollection({0, 0, 0, 1, 1, 1}), New DoubleCollection(), 0, 0))
        GenCmdUtils.ScaleXYZ()
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Lop As HatchLoop = CType(T.GetObject(Hid, OpenMode.ForRead), Hatch).GetLoopAt(0)
            Assert.Equal({"0,0", "20,0", "20,30", "0,30"}, Lop.Polyline.Cast(Of BulgeVertex).Select(Function(B) B.Vertex.X & "," & B.Vertex.Y).ToArray())
            Dim Spl As Spline = CType(T.GetObject(Sid, OpenMode.ForRead), Spline)
            Assert.Equal({"0,0,0", "20,0,0", "20,30,0"}, Enumerable.Range(0, Spl.NumControlPoints).Select(Function(I) R(Spl.GetControlPointAt(I))).ToArray())
            T.Commit()
        End Using
    End Sub

    ' GenSclXyz with equal factors: nothing changes, the user is sent to SCALE.
    <Fact>
    Public Sub ScaleByAxisEqualFactors()
        Dim Doc As Document = TestHost.NewDrawing("ALL", "0,0", "2", "2", "2")
        Dim Oid As ObjectId = FiguresTests.AddPoly3d(Doc, False, 1, 1, 1, 2, 2, 2)
        GenCmdUtils.ScaleXYZ()
        Assert.Equal({"1,1,1", "2,2,2"}, FiguresTests.Verts3d(Doc, Oid).Select(Function(P) R(P)).ToArray())
        Assert.Contains("All scale factors are equal, use SCALE command!", FiguresTests.Out())
    End Sub

    ' GenSclUni: metres (6) to millimetres (4), base 0,0: a line to 1.5,2 reaches 1500,2000.
    <Fact>
    Public Sub ScaleByUnits()
        Dim Doc As Document = TestHost.NewDrawing("6", "4", "ALL", "0,0")
        AddEnt(Doc, New Line(New Point3d(0, 0, 0), New Point3d(1.5, 2, 0)))
        GenCmdUtils.ScaleUnits()
        Assert.Equal("1500,2000,0", R(LineOf(Doc).EndPoint))
        Assert.Contains("Resulting Scale Factor: 1000", FiguresTests.Out())
    End Sub

    ' GenSclUni with the same unit twice: factor 1, nothing is asked or scaled.
    <Fact>
    Public Sub ScaleByUnitsSameUnit()
        Dim Doc As Document = TestHost.NewDrawing("6", "6")
        AddEnt(Doc, New Line(New Point3d(0, 0, 0), New Point3d(1.5, 2, 0)))
        GenCmdUtils.ScaleUnits()
        Assert.Equal("1.5,2,0", R(LineOf(Doc).EndPoint))
        Assert.Contains("Resulting Scale Factor is 1.0, Aborting", FiguresTests.Out())
    End Sub

    ' UC: in a metre drawing, 2500 typed in millimetres (4) is sent on to the command line as 2.5 (then Enter).
    <Fact>
    Public Sub UnitConvertSendsValue()
        Dim Doc As Document = TestHost.NewDrawing("4", "2500")
        AcApp.SetSystemVariable("INSUNITS", 6)
        GenCmdUtils.UnitConvert()
        Assert.Contains("Resulting Scale Factor: 0.001", FiguresTests.Out())
        CommandRunner.RunPending()
        Assert.Contains("Command: 2.5", FiguresTests.Out())
    End Sub

End Class
