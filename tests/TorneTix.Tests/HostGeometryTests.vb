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

    ' FigClsOpt Building on an open feature line 0,0 → 10,0 → 10,5: the squared corner is 0,5 (square to both end
    ' segments), so the line runs on to 0,5 and back to 0,0 and is closed; the 3D polyline joined to it is gone.
    <Fact>
    Public Sub FigClsOpt_BuildingClosesFeatureLine()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Fid As ObjectId
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Fid = CivDb.FeatureLine.Create("Bldg", FiguresTests.AddPoly(Doc, False, 0, 0, 10, 0, 10, 5))
            Tr.Commit()
        End Using
        FiguresTests.HostIOFeed(FiguresTests.H(Fid), "Building")
        FigCmdUtils.Close()
        Dim Fl As CivDb.FeatureLine = FiguresTests.AllOf(Of CivDb.FeatureLine)(Doc).Single()
        Assert.True(Fl.Closed)
        Assert.Equal({"0,0", "10,0", "10,5", "0,5", "0,0"}, Fl.GetPoints(Autodesk.Civil.FeatureLinePointType.AllPoints).Cast(Of Point3d).Select(Function(P) String.Format("{0:0.###},{1:0.###}", P.X, P.Y)).ToArray())
        Assert.Empty(FiguresTests.AllOf(Of Polyline3d)(Doc))
    End Sub

    ' SurPndDes: a pond floor 50 x 30 at elevation 20 (x 100-150, y 100-130), offset 12 out (towards the program's pick
    ' point, the origin) at side slope 3 (ring top 24). Water h deep holds (50 + 6h)(30 + 6h) integrated: 1500h + 240h² + 12h³.
    ' The program takes the volume at 21 (1752), then interpolates from there: 22 (4056) gives 21 + 6248 / 2304 = 23.7118,
    ' then 23.1902, 23.3330 and, for 8000 within 0.5 %, 7969.3 at 23.29 (h 3.2926), the 7th pass; the shore there,
    ' 69.76 x 49.76, stays (area 3470.8).
    <Fact>
    Public Sub SurPndDes_SizesPondToTargetVolume()
        Dim Doc As Document = SizePond(50, 30, 20, 12, 3, 8000)
        Assert.Contains("Final Volume 7969.3 (-0.3837% Variance), Elevation 23.29, in 7 Iterations", FiguresTests.Out())
        Dim Shore As Polyline = FiguresTests.AllOf(Of Polyline)(Doc).Single()
        Assert.Equal(23.29, Shore.Elevation, 2)
        Assert.InRange(Shore.Area, 3470.7, 3470.9)
    End Sub

    ' SurPndDes's offset (Get3dOffsets) with the command echo off: a closed 10 x 10 feature line offset 2 towards -5,-5
    ' gives the one offset line, and CMDECHO is 0 again afterwards, as the user had it.
    <Fact>
    Public Sub SurPndDes_OffsetKeepsCommandEcho()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Fid As ObjectId
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Fid = CivDb.FeatureLine.Create("Pond", FiguresTests.AddPoly3d(Doc, True, 0, 0, 5, 10, 0, 5, 10, 10, 5, 0, 10, 5))
            Tr.Commit()
        End Using
        Application.SetSystemVariable("CMDECHO", 0)
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Assert.Single(CivCommon.Get3dOffsets(Fid, New Point3d(-5, -5, 0), 2, 1))
            Tr.Commit()
        End Using
        Assert.Equal(0, CInt(Application.GetSystemVariable("CMDECHO")))
    End Sub

    ' SurPndDes near the ring's top: floor 40 x 20 at 50, offset 10 at side slope 2 (ring top 55), V(h) = 800h + 120h² +
    ' 16h³/3 (capacity 7666.7), target 7000: 51 (925.3) and 52 (2122.7) point to 56.07, above the top, so the next pass is
    ' 54.999 (7664.3); then 54.6048, 54.7601, 54.6978 and 7016.2 at 54.72 (h 4.7226), the 8th pass; shore 58.89 x 38.89.
    <Fact>
    Public Sub SurPndDes_SizesPondNearRingTop()
        Dim Doc As Document = SizePond(40, 20, 50, 10, 2, 7000)
        Assert.Contains("Final Volume 7016.2 (0.2317% Variance), Elevation 54.72, in 8 Iterations", FiguresTests.Out())
        Assert.InRange(FiguresTests.AllOf(Of Polyline)(Doc).Single().Area, 2290.2, 2290.4)
    End Sub

    ' SurPndDes in a shallow ring: floor 40 x 20 at 300 (10,10 to 50,30), offset 6 at side slope 4 (ring top 301.5),
    ' V(h) = 800h + 240h² + 64h³/3 (1812 at 1.5), target 1500: 301 (1061.33), then 301.499 (1810.34), not 302 above the top;
    ' 301 + 0.499 x 438.67 / 749.00 = 301.2922 (1480.61), 301.3058 and 1501.3 at 301.31 (h 1.3058), the 5th pass; shore 50.45 x 30.45.
    ' Under 1 deep: floor 30 x 12 at 10, offset 6 at side slope 8 (ring top 10.75), V(h) = 360h + 336h² + 256h³/3 (495 at
    ' 0.75), target 420 (h 0.6725): 10 (0), then 10.749 (493.99) already holds volume, so sizing goes on from 10:
    ' 10 + 0.749 x 420 / 493.99 = 10.6368 (387.55); from there on from 10.749, the first pass with volume:
    ' 10.749 - 0.1122 x 73.99 / 106.45 = 10.6710 and 418.6 (h 0.6710), the 4th pass; shore 40.74 x 22.74.
    ' Small floors, side slope 10, the same way (h·V'/V near 2 at the answer: passes from 0 alone swing, late or for good):
    ' 6 x 6 at 30, offset 6 (ring 0.6), V(h) = 36h + 120h² + 400h³/3, target 60 (h 0.4813): 30.599 (93.28), 30.3853
    ' (39.31), 30.599 - 0.2137 x 33.28 / 53.96 = 30.4672 (56.62), 30.4794 (59.53), 59.9 at 30.48 (h 0.4811), the 6th pass;
    ' 10 x 4 at 88.2, offset 9 (ring 0.9), V(h) = 40h + 140h² + 400h³/3, target 200 (h 0.8191): 89.099 (245.98), 88.9309
    ' (156.11), 89.0130 (196.71), 199.8 at 89.02 (h 0.8188), the 5th; 20 x 6 at 37.85, offset 8 (ring 0.8), V(h) = 120h +
    ' 260h² + 400h³/3, target 250 (h 0.6894): 38.649 (329.88), 38.4555 (197.60), 38.5322 (245.18), 249.6 at 38.54, the 5th.
    <Theory>
    <InlineData(40, 20, 300, 6, 4, 1500, 10, 10, "Final Volume 1501.3 (0.0873% Variance), Elevation 301.31, in 5 Iterations", 1535.8, 1536.0)>
    <InlineData(30, 12, 10, 6, 8, 420, 100, 100, "Final Volume 418.6 (-0.3249% Variance), Elevation 10.67, in 4 Iterations", 926.1, 926.3)>
    <InlineData(6, 6, 30, 6, 10, 60, 9000, 9000, "Final Volume 59.9 (-0.1084% Variance), Elevation 30.48, in 6 Iterations", 243.9, 244.1)>
    <InlineData(10, 4, 88.2, 9, 10, 200, 600, 40, "Final Volume 199.8 (-0.1099% Variance), Elevation 89.02, in 5 Iterations", 537.3, 537.5)>
    <InlineData(20, 6, 37.85, 8, 10, 250, 140, -75, "Final Volume 249.6 (-0.1609% Variance), Elevation 38.54, in 5 Iterations", 667.9, 668.1)>
    Public Sub SurPndDes_SizesPondInShallowRing(W As Integer, D As Integer, Z As Double, Ofs As Integer, Slp As Integer, Tar As Integer, X0 As Integer, Y0 As Integer, Msg As String, AreaLo As Double, AreaHi As Double)
        Dim Doc As Document = SizePond(W, D, Z, Ofs, Slp, Tar, X0, Y0)
        Assert.Contains(Msg, FiguresTests.Out())
        Assert.InRange(FiguresTests.AllOf(Of Polyline)(Doc).Single().Area, AreaLo, AreaHi)
    End Sub

    ' SurPndDes on a closed feature line W x D at elevation Z (from X0,Y0), offset Ofs at side slope Slp, target Tar, 0.5 %.
    Private Shared Function SizePond(W As Double, D As Double, Z As Double, Ofs As Decimal, Slp As Decimal, Tar As Decimal, Optional X0 As Double = 100, Optional Y0 As Double = 100) As Document
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Fid As ObjectId
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Fid = CivDb.FeatureLine.Create("Pond", FiguresTests.AddPoly3d(Doc, True, X0, Y0, Z, X0 + W, Y0, Z, X0 + W, Y0 + D, Z, X0, Y0 + D, Z))
            Tr.Commit()
        End Using
        FiguresTests.HostIOFeed(FiguresTests.H(Fid))
        Autodesk.StandIn.FormDriver.OnNextDialog(Sub(F)
                                                     Dim C = Function(N As String) F.Controls.Find(N, True)(0)
                                                     CType(C("FeaPik"), Windows.Forms.Button).PerformClick()
                                                     CType(C("BegOfs"), Windows.Forms.NumericUpDown).Value = Ofs
                                                     CType(C("SidSlp"), Windows.Forms.NumericUpDown).Value = Slp
                                                     CType(C("TolVal"), Windows.Forms.NumericUpDown).Value = 0.5D
                                                     CType(C("MaxItr"), Windows.Forms.NumericUpDown).Value = 99
                                                     CType(C("TarVol"), Windows.Forms.NumericUpDown).Value = Tar
                                                     CType(C("Accept"), Windows.Forms.Button).PerformClick()
                                                 End Sub)
        Using Dlg As New SurPondDesign() : Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(Dlg) : End Using
        Return Doc
    End Function

    ' DrwBufZon: a polyline 10,5 → 20,5 buffered by 1: a 10 x 2 band and a circle of radius 1 at each end, united into one
    ' outline (back to its start) round a stadium of area 10 x 2 + pi = 23.1416 (the parts added up would be 20 + 2 pi).
    <Fact>
    Public Sub DrwBufZon_UnitesBandAndRings()
        Dim Doc As Document = TestHost.NewDrawing("ALL", "1")
        FiguresTests.AddPoly(Doc, False, 10, 5, 20, 5)
        DrwCmdUtils.BufferZone()
        Dim Outl As Polyline = FiguresTests.AllOf(Of Polyline)(Doc).Skip(1).Single()
        Assert.True(Outl.StartPoint.IsEqualTo(Outl.EndPoint))
        Assert.InRange(Outl.Area, 20 + Math.PI - 0.0001, 20 + Math.PI + 0.0001)
        Assert.Equal(New Point3d(9, 4, 0), Outl.GeometricExtents.MinPoint)
        Assert.Equal(New Point3d(21, 6, 0), Outl.GeometricExtents.MaxPoint)
    End Sub

    ' SurFacCmd Boundaries: two 10 x 10 faces side by side (x 0-10 and 10-20) dissolve into one outline 20 x 10, area 200.
    <Fact>
    Public Sub SurFacCmd_BoundariesDissolvesFaces()
        Dim Doc As Document = TestHost.NewDrawing("Boundaries", "ALL")
        CurvesTests.AddEnt(Doc, New Face(New Point3d(0, 0, 1), New Point3d(10, 0, 1), New Point3d(10, 10, 1), New Point3d(0, 10, 1), True, True, True, True))
        CurvesTests.AddEnt(Doc, New Face(New Point3d(10, 0, 1), New Point3d(20, 0, 1), New Point3d(20, 10, 1), New Point3d(10, 10, 1), True, True, True, True))
        SurCmdUtils.FaceCmds()
        Dim Outl As Polyline = FiguresTests.AllOf(Of Polyline)(Doc).Single()
        Assert.Equal(200.0, Outl.Area, 6)
        Assert.Equal({"0,0", "20,10"}, {Outl.GeometricExtents.MinPoint, Outl.GeometricExtents.MaxPoint}.Select(Function(P) String.Format("{0:0.###},{1:0.###}", P.X, P.Y)).ToArray())
    End Sub

    ' SurFacCmd Restore: two 10 x 10 squares side by side and a triangle to their right, exploded to lines (corner elevations
    ' 1 2 3 4, 2 5 6 3 and 5 7 6): three faces back, two on four corners and the triangle.
    <Fact>
    Public Sub SurFacCmd_RestoreRebuildsFacesFromLines()
        Dim Doc As Document = TestHost.NewDrawing("Restore", "ALL")
        Dim C As Point3d() = {New Point3d(0, 0, 1), New Point3d(10, 0, 2), New Point3d(10, 10, 3), New Point3d(0, 10, 4), New Point3d(20, 0, 5), New Point3d(20, 10, 6), New Point3d(30, 0, 7)}
        For Each E As Integer() In {({0, 1}), ({1, 2}), ({2, 3}), ({3, 0}), ({1, 4}), ({4, 5}), ({5, 2}), ({4, 6}), ({6, 5})}
            CurvesTests.AddEnt(Doc, New Line(C(E(0)), C(E(1))))
        Next
        SurCmdUtils.FaceCmds()
        Assert.Contains("DS> Restored (3) 3dFace Objects", FiguresTests.Out())
        Dim Zs As String() = FiguresTests.AllOf(Of Face)(Doc).Select(Function(F) String.Join(" ", Enumerable.Range(0, 4).Select(Function(I) F.GetVertexAt(CShort(I)).Z).Distinct().OrderBy(Function(Z) Z))).OrderBy(Function(T) T).ToArray()
        Assert.Equal({"1 2 3 4", "2 3 5 6", "5 6 7"}, Zs)
    End Sub

    ' SurFacCmd Location: a 4-corner face on the plane z = 1 + 0.1x + 0.1y over 0,0 - 10,10, picked at 5,2: a point at 1.7.
    <Fact>
    Public Sub SurFacCmd_LocationSamplesFourCornerFace()
        Dim Doc As Document = TestHost.NewDrawing("Location", "ALL", "5,2", "")
        CurvesTests.AddEnt(Doc, New Face(New Point3d(0, 0, 1), New Point3d(10, 0, 2), New Point3d(10, 10, 3), New Point3d(0, 10, 2), True, True, True, True))
        SurCmdUtils.FaceCmds()
        Dim Pnt As SurveyPoint = Points.GetAll().Single()
        Assert.Equal({5, 2, 1.7}, {Pnt.Easting, Pnt.Northing, Math.Round(Pnt.Elevation, 6)})
    End Sub

End Class
