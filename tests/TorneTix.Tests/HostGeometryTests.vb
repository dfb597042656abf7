Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports TorneTix
Imports CivDb = Autodesk.Civil.DatabaseServices

''' <summary>Jobs that rest on the host's own geometry work: region booleans, label explode, the feature line commands the
''' program sends to the host's command line. One test a job, through what the command calls (behind the licence check).</summary>
Public Class HostGeometryTests

    ' SurSlpLab Report (List) on the plane z = 10 + 0.03x + 0.04y: a one-point label at 50,50 shows the plane's slope
    ' sqrt(0.03² + 0.04²) = 5.00%, a two-point label from 0,0 to 100,0 rises 3 over 100 = 3.00%.
    <Fact>
    Public Sub SurSlpLab_ReportListsLabelSlopes()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Sid As ObjectId = FiguresTests.AddPlaneTin(Doc, 10, 0.03, 0.04)
        Dim L1 As ObjectId = CivDb.SurfaceSlopeLabel.Create(Sid, New Point2d(50, 50))
        Dim L2 As ObjectId = CivDb.SurfaceSlopeLabel.Create(Sid, New Point2d(0, 0), New Point2d(100, 0))
        FiguresTests.HostIOFeed(FiguresTests.H(Sid), "Report", FiguresTests.H(L1) & " " & FiguresTests.H(L2), "List")
        SurCmdUtils.SlopeLabels()
        Dim Rows As String() = FiguresTests.Out().Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(S) String.Join(" ", S.Split({" "c}, StringSplitOptions.RemoveEmptyEntries))).ToArray()
        Assert.Contains("1 50.00 50.00 5.00%", Rows)
        Assert.Contains("2 0.00 0.00 0.00 100.00 3.00%", Rows)
    End Sub

End Class
