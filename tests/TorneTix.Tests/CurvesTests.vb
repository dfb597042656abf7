Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.StandIn
Imports TorneTix
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>The Curves area: one test a job (what the command calls, behind the licence check), then the rules they rest on.</summary>
Public Class CurvesTests

    ''' <summary>Appends an entity to model space; returns its id.</summary>
    Friend Shared Function AddEnt(ByVal Doc As Document, ByVal Ent As Entity) As ObjectId
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Ms As BlockTableRecord = CType(T.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database), OpenMode.ForWrite), BlockTableRecord)
            Dim Oid As ObjectId = Ms.AppendEntity(Ent)
            T.AddNewlyCreatedDBObject(Ent, True)
            T.Commit()
            Return Oid
        End Using
    End Function

    Private Shared Function Arcs(ByVal Doc As Document) As List(Of Arc)
        Return FiguresTests.AllOf(Of Arc)(Doc)
    End Function

    Private Shared Function Near(ByVal A As Point3d, ByVal X As Double, ByVal Y As Double, Optional ByVal Tol As Double = 0.0001) As Boolean
        Return Math.Abs(A.X - X) < Tol AndAlso Math.Abs(A.Y - Y) < Tol
    End Function

    ' CrvGenCom: the quarter arc 0..90 degrees of radius 10 gets its complement, the arc from 90 back round to 0 (three quarters).
    <Fact>
    Public Sub ComplementOfArc()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddEnt(Doc, New Arc(Point3d.Origin, 10, 0, Math.PI / 2))
        HostIO.Feed(FiguresTests.H(Oid))
        CrvCmdUtils.Complement()
        Dim Lst As List(Of Arc) = Arcs(Doc)
        Assert.Equal(2, Lst.Count)
        Assert.Equal(Math.PI / 2, Lst(0).EndAngle, 9)
        Assert.Equal(Math.PI / 2, Lst(1).StartAngle, 9)
        Assert.Equal(0.0, Lst(1).EndAngle, 9)
        Assert.Equal(15 * Math.PI, Lst(1).Length, 6)
    End Sub

    ' CrvGenDrl: segment 0,0 -> 100,0, Left, radius 100, arc length 50: the arc leaves 100,0 tangent, centre 100,100.
    <Fact>
    Public Sub ArcFromDirectionRadiusLength()
        Dim Doc As Document = TestHost.NewDrawing("0,0", "100,0", "Left", "100", "50")
        CrvCmdUtils.DirRadLen()
        Dim A As Arc = Arcs(Doc).Single()
        Assert.True(Near(A.Center, 100, 100), A.Center.ToString())
        Assert.Equal(100.0, A.Radius, 6)
        Assert.Equal(50.0, A.Length, 6)
        Assert.True(Near(A.StartPoint, 100, 0) OrElse Near(A.EndPoint, 100, 0))
    End Sub

    ' CrvDrwTan: Arc, the line 10,10 -> 110,10 picked near 110,10, then the end point 210,110: the arc leaves 110,10 along the line
    ' (centre 110,110, radius 100); the redrawn copy of the line is erased again, the picked line stays.
    <Fact>
    Public Sub TangentArcFromLine()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddEnt(Doc, New Line(New Point3d(10, 10, 0), New Point3d(110, 10, 0)))
        HostIO.Feed("Arc", FiguresTests.H(Oid) & " 100,10", "210,110")
        CrvCmdUtils.DrawTangent()
        Dim A As Arc = Arcs(Doc).Single()
        Assert.True(Near(A.Center, 110, 110), A.Center.ToString())
        Assert.Equal(100.0, A.Radius, 6)
        Assert.True(Near(A.StartPoint, 110, 10) AndAlso Near(A.EndPoint, 210, 110), A.StartPoint.ToString() & " " & A.EndPoint.ToString())
        Assert.Equal(Oid, FiguresTests.AllOf(Of Line)(Doc).Single().ObjectId)
    End Sub

    ' CrvQuiFit: five picked points at 0, 60, 120, 180 and 240 degrees on the circle of radius 15 round -20,30, then Enter:
    ' the best-fit arc has that centre and radius and runs through the picks, from 0 to 240 degrees.
    <Fact>
    Public Sub QuickFitArc()
        Dim Picks As String() = {0, 60, 120, 180, 240}.Select(Function(D) (-20 + 15 * Math.Cos(D * Math.PI / 180)) & "," & (30 + 15 * Math.Sin(D * Math.PI / 180))).ToArray()
        Dim Doc As Document = TestHost.NewDrawing(Picks.Concat({""}).ToArray())
        CrvCmdUtils.QuickFit()
        Dim A As Arc = Arcs(Doc).Single()
        Assert.True(Near(A.Center, -20, 30), A.Center.ToString())
        Assert.Equal({15, 0, 240}, {Math.Round(A.Radius, 6), Math.Round(A.StartAngle * 180 / Math.PI, 6), Math.Round(A.EndAngle * 180 / Math.PI, 6)})
    End Sub

    ' CrvQuiFit with three picks at 0, 120 and 240 degrees on the circle of radius 10 round 50,50, then Enter: the arc
    ' through the three picks, centre 50,50 r 10, from 60,50 (0 degrees) to 45,41.34 (240 degrees), 240 degrees long.
    <Fact>
    Public Sub QuickFitThreePicks()
        Dim Doc As Document = TestHost.NewDrawing("60,50", (50 - 5) & "," & (50 + 5 * Math.Sqrt(3)), (50 - 5) & "," & (50 - 5 * Math.Sqrt(3)), "")
        CrvCmdUtils.QuickFit()
        Dim A As Arc = Arcs(Doc).Single()
        Assert.True(Near(A.Center, 50, 50), A.Center.ToString())
        Assert.Equal(10.0, A.Radius, 6)
        Assert.Equal(40 * Math.PI / 3, A.Length, 6)
        Assert.True(Near(A.StartPoint, 60, 50) AndAlso Near(A.EndPoint, 45, 50 - 5 * Math.Sqrt(3)), A.StartPoint.ToString() & " " & A.EndPoint.ToString())
    End Sub

    ' CrvQuiFit with only two points: nothing is drawn and the user is told.
    <Fact>
    Public Sub QuickFitNeedsThreePoints()
        Dim Doc As Document = TestHost.NewDrawing("10,0", "0,10", "")
        CrvCmdUtils.QuickFit()
        Assert.Empty(Arcs(Doc))
        Assert.Contains("Insufficient Points Picked", FiguresTests.Out())
    End Sub

    ' CrvGenPpp: 10,0 then 0,10 then -10,0: the half circle of radius 10 round 0,0 through the top.
    <Fact>
    Public Sub ArcThroughThreePoints()
        Dim Doc As Document = TestHost.NewDrawing("10,0", "0,10", "-10,0")
        CrvCmdUtils.PntPntPnt()
        Dim A As Arc = Arcs(Doc).Single()
        Assert.True(Near(A.Center, 0, 0), A.Center.ToString())
        Assert.Equal(10.0, A.Radius, 6)
        Assert.Equal(10 * Math.PI, A.Length, 6)
        Assert.True(Near(A.GetPointAtDist(A.Length / 2), 0, 10))
    End Sub

    ' CrvGenRdd: begin 0,0, radius 10, in toward the radius point at 90 degrees (north), out to the end at 0 degrees (east):
    ' centre 0,10, end 10,10, a quarter arc.
    <Fact>
    Public Sub ArcFromRadiusAndDirections()
        Dim Doc As Document = TestHost.NewDrawing("0,0", "10", "90", "0")
        CrvCmdUtils.RadDirDir()
        Dim A As Arc = Arcs(Doc).Single()
        Assert.True(Near(A.Center, 0, 10), A.Center.ToString())
        Assert.Equal(10.0, A.Radius, 6)
        Assert.Equal(5 * Math.PI, A.Length, 6)
        Assert.True((Near(A.StartPoint, 0, 0) AndAlso Near(A.EndPoint, 10, 10)) OrElse (Near(A.StartPoint, 10, 10) AndAlso Near(A.EndPoint, 0, 0)))
    End Sub

    ' CrvGenRpp: left end -10,0, right end 10,0, radius 10: a half circle between them, centre 0,0.
    <Fact>
    Public Sub ArcFromRadiusAndEnds()
        Dim Doc As Document = TestHost.NewDrawing("-10,0", "10,0", "10")
        CrvCmdUtils.RadPntPnt()
        Dim A As Arc = Arcs(Doc).Single()
        Assert.True(Near(A.Center, 0, 0), A.Center.ToString())
        Assert.Equal(10.0, A.Radius, 6)
        Assert.Equal(10 * Math.PI, A.Length, 6)
    End Sub

    ' CrvGenPtt: through 58,54, tangent to two lines meeting at their end 50,50 ((50,50)-(150,50) picked near 70,50 and
    ' (50,50)-(50,150) picked near 50,70): of the circles (54,54) r 4 and (70,70) r 20 the one touching nearer the first
    ' pick, centre 70,70 r 20, from 180 to 270 degrees (tangent at 50,70 and 70,50).
    <Fact>
    Public Sub ArcThroughPointTangentToTwo()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim L1 As ObjectId = AddEnt(Doc, New Line(New Point3d(50, 50, 0), New Point3d(150, 50, 0)))
        Dim L2 As ObjectId = AddEnt(Doc, New Line(New Point3d(50, 50, 0), New Point3d(50, 150, 0)))
        HostIO.Feed("58,54", FiguresTests.H(L1) & " 70,50", FiguresTests.H(L2) & " 50,70")
        CrvCmdUtils.PntTanTan()
        Dim A As Arc = Arcs(Doc).Single()
        Assert.True(Near(A.Center, 70, 70), A.Center.ToString())
        Assert.Equal({20, 180, 270}, {Math.Round(A.Radius, 6), Math.Round(A.StartAngle * 180 / Math.PI, 6), Math.Round(A.EndAngle * 180 / Math.PI, 6)})
    End Sub

    ' CrvGenPtt with the picks near the far ends of (0,0)-(100,0) and (0,0)-(60,80), through 30,10: centres on the bisector
    ' (2t,t) r t with (30-2t)^2+(10-t)^2=t^2, t 25 or 10; the one nearer the first pick, centre 50,25 r 25, tangent at 30,40
    ' (180-atan(3/4) = 143.130102 degrees) and 50,0 (270 degrees).
    <Fact>
    Public Sub ArcThroughPointTangentToTwoPickedAtFarEnds()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim L1 As ObjectId = AddEnt(Doc, New Line(New Point3d(0, 0, 0), New Point3d(100, 0, 0)))
        Dim L2 As ObjectId = AddEnt(Doc, New Line(New Point3d(0, 0, 0), New Point3d(60, 80, 0)))
        HostIO.Feed("30,10", FiguresTests.H(L1) & " 95,0", FiguresTests.H(L2) & " 57,76")
        CrvCmdUtils.PntTanTan()
        Dim A As Arc = Arcs(Doc).Single()
        Assert.True(Near(A.Center, 50, 25), A.Center.ToString())
        Assert.Equal({25, 143.130102, 270}, {Math.Round(A.Radius, 6), Math.Round(A.StartAngle * 180 / Math.PI, 6), Math.Round(A.EndAngle * 180 / Math.PI, 6)})
    End Sub

    ' CrvGenPtt on a T, (0,0)-(100,0) ending on the middle of (0,-50)-(0,100), picked near 10,0 and 0,12, through 30,10:
    ' centres (t,t) r t with (30-t)^2+(10-t)^2=t^2, t = 40 -/+ sqrt(600); the one nearer the first pick, t 15.505103,
    ' tangent at (t,0) (270 degrees) and (0,t) (180 degrees).
    <Fact>
    Public Sub ArcThroughPointTangentToATee()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim L1 As ObjectId = AddEnt(Doc, New Line(New Point3d(0, 0, 0), New Point3d(100, 0, 0)))
        Dim L2 As ObjectId = AddEnt(Doc, New Line(New Point3d(0, -50, 0), New Point3d(0, 100, 0)))
        HostIO.Feed("30,10", FiguresTests.H(L1) & " 10,0", FiguresTests.H(L2) & " 0,12")
        CrvCmdUtils.PntTanTan()
        Dim A As Arc = Arcs(Doc).Single()
        Assert.True(Near(A.Center, 15.505103, 15.505103), A.Center.ToString())
        Assert.Equal({15.505103, 270, 180}, {Math.Round(A.Radius, 6), Math.Round(A.StartAngle * 180 / Math.PI, 6), Math.Round(A.EndAngle * 180 / Math.PI, 6)})
    End Sub

    ' CrvGenPtt beside a north-south line: vertex (0.1,50), (0.1,50)-(69.3820323,90) (angle 30 degrees, 80 long) picked 75 out,
    ' (0.1,50)-(0.1,-30) picked at 0.1,-25, through 30 from the vertex at -45 degrees (21.3132034,28.7867966). The lines meet at
    ' 120 degrees, so the centre is d out on the bisector (60 degrees off each) with r = d sin 60; through the pass point
    ' d^2 - 240 cos15 d + 3600 = 0, d = 120 cos15 + 60 sqrt(1 + sqrt3) = 215.084598 (the far one, nearer the pick):
    ' r 186.268726, centre (0.1 + r, 50 - d/2) = (186.368726,-57.542299), tangent at 120 and 180 degrees.
    <Fact>
    Public Sub ArcThroughPointTangentBesideANorthSouthLine()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim L1 As ObjectId = AddEnt(Doc, New Line(New Point3d(0.1, 50, 0), New Point3d(69.3820323, 90, 0)))
        Dim L2 As ObjectId = AddEnt(Doc, New Line(New Point3d(0.1, 50, 0), New Point3d(0.1, -30, 0)))
        HostIO.Feed("21.3132034,28.7867966", FiguresTests.H(L1) & " 65.0519053,87.5", FiguresTests.H(L2) & " 0.1,-25")
        CrvCmdUtils.PntTanTan()
        Dim A As Arc = Arcs(Doc).Single()
        Assert.True(Near(A.Center, 186.368726, -57.542299), A.Center.ToString())
        Assert.Equal({186.2687, 120, 180}, {Math.Round(A.Radius, 4), Math.Round(A.StartAngle * 180 / Math.PI, 4), Math.Round(A.EndAngle * 180 / Math.PI, 4)})
    End Sub

    ' CrvCalDia: "Radius, Length" with R 100 and L 50 gives delta 28.64788976 degrees and chord 2R sin(delta/2).
    <Fact>
    Public Sub CurveCalculatorRadiusLength()
        TestHost.NewDrawing()
        Dim Chd As String = "", Dlt As String = ""
        FormDriver.OnNextDialog(Sub(F)
                                    Dim Frm As CrvCalcDia = CType(F, CrvCalcDia)
                                    Frm.CmdLst.Text = "Radius, Length"
                                    Frm.RadDis.Text = "100"
                                    Frm.ArcLen.Text = "50"
                                    Frm.CalVal.PerformClick()
                                    Chd = Frm.ChdLen.Text : Dlt = Frm.DelAng.Text
                                    Frm.Close()
                                End Sub)
        AcApp.ShowModalDialog(New CrvCalcDia())
        Assert.Equal(28.64788976, CDbl(Dlt), 6)
        Assert.Equal(200 * Math.Sin(0.25), CDbl(Chd), 6)
    End Sub

End Class
