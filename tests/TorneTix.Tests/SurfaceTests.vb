Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.StandIn
Imports Lt = BitMiracle.LibTiff.Classic
Imports TorneTix
Imports CivDb = Autodesk.Civil.DatabaseServices

' The Surfaces area: surface commands (SurCmdUtils), surface files (TIN/grid), lidar files and the lidar editor palette,
' EPA SWMM input. Each test builds its input in the stand-in, feeds the lines a user would type and calls what the
' command calls (behind the licence check).
Public Class SurfaceTests

    Private Shared Function TempName(ByVal Ext As String) As String
        Dim Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "tt-sur-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(Dir)
        Return IO.Path.Combine(Dir, "data" & Ext)
    End Function

    ''' <summary>A TIN surface named Name from the points given as x,y,z triples.</summary>
    Private Shared Function MakeTin(ByVal Db As Database, ByVal Name As String, ParamArray Xyz As Double()) As ObjectId
        Dim Id As ObjectId
        Using Tr As Transaction = Db.TransactionManager.StartTransaction()
            Id = CivDb.TinSurface.Create(Db, Name)
            Dim Sur As CivDb.TinSurface = CType(Tr.GetObject(Id, OpenMode.ForWrite), CivDb.TinSurface)
            Dim Col As New Point3dCollection
            For I As Integer = 0 To Xyz.Length - 1 Step 3
                Col.Add(New Point3d(Xyz(I), Xyz(I + 1), Xyz(I + 2)))
            Next
            Sur.AddVertices(Col)
            Tr.Commit()
        End Using
        Return Id
    End Function

    Private Shared Function ModelEntities(Of T As Entity)(ByVal Db As Database) As List(Of T)
        Dim Res As New List(Of T)
        Using Tr As Transaction = Db.TransactionManager.StartTransaction()
            Dim Bt As BlockTable = CType(Tr.GetObject(Db.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim Ms As BlockTableRecord = CType(Tr.GetObject(Bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
            For Each Id As ObjectId In Ms
                Dim Ent As T = TryCast(Tr.GetObject(Id, OpenMode.ForRead), T)
                If Ent IsNot Nothing Then Res.Add(Ent)
            Next
        End Using
        Return Res
    End Function

    Private Shared Function Ctl(Of T As Control)(ByVal Owner As Control, ByVal Name As String) As T
        Return CType(Owner.Controls.Find(Name, True)(0), T)
    End Function

    ' SurDrwBnd: the only surface is taken without a prompt; its triangles are merged into one closed outline.
    <Fact>
    Public Sub SurDrwBnd_DrawsTheSurfaceOutline()
        Dim Doc As Document = TestHost.NewDrawing()
        MakeTin(Doc.Database, "EG", 0, 0, 10, 20, 0, 11, 20, 10, 12, 0, 10, 13, 10, 5, 15)
        SurCmdUtils.DrawBoundary()
        Dim Pls As List(Of Polyline) = ModelEntities(Of Polyline)(Doc.Database)
        Assert.Single(Pls)
        Assert.True(Pls(0).Closed)
        Assert.Equal(200.0, Pls(0).Area, 6)
    End Sub

    ' SurLidEdt: the palette lists a file's classes with their counts; Reclassify gives the checked class the new number,
    ' Delete drops the checked class's points, each rewriting the file.
    <Fact>
    Public Sub SurLidEdt_PaletteReclassifiesAndDeletesClasses()
        Dim FilNam As String = TempName(".las")
        Using LidWrt As New LidarWriter
            LidWrt.HasIntensity = True
            LidWrt.SetPoint(100, 200, 10) : LidWrt.SetClass(2) : LidWrt.AddPoint()
            LidWrt.SetPoint(101, 200, 11) : LidWrt.AddPoint()
            LidWrt.SetPoint(102, 201, 12) : LidWrt.SetClass(6) : LidWrt.AddPoint()
            LidWrt.SetPoint(103, 202, 13) : LidWrt.SetClass(5) : LidWrt.AddPoint()
            Assert.True(LidWrt.SaveAs(FilNam))
        End Using
        TestHost.NewDrawing()
        Using Pal As New SurLidarEdit
            Ctl(Of TextBox)(Pal, "LidFil").Text = FilNam
            Ctl(Of Button)(Pal, "LidLod").PerformClick()
            Dim ClsLst As CheckedListBox = Ctl(Of CheckedListBox)(Pal, "ClsLst")
            Assert.Equal({"Class 002 (2)", "Class 005 (1)", "Class 006 (1)"}, ClsLst.Items.Cast(Of String).ToArray)
            Assert.StartsWith("4 Points", Ctl(Of Label)(Pal, "LidInf").Text)
            ClsLst.SetItemChecked(2, True)
            Ctl(Of NumericUpDown)(Pal, "ClsNew").Value = 2
            Ctl(Of Button)(Pal, "ClsRec").PerformClick()
            Assert.Equal({"Class 002 (3)", "Class 005 (1)"}, ClsLst.Items.Cast(Of String).ToArray)
            ClsLst.SetItemChecked(1, True)
            Ctl(Of Button)(Pal, "ClsDel").PerformClick()
            Assert.Equal({"Class 002 (3)"}, ClsLst.Items.Cast(Of String).ToArray)
        End Using
        Using LidRdr As New LidarReader
            Assert.True(LidRdr.Open(FilNam))
            Assert.Equal(3UI, LidRdr.PointCount)
            Assert.Equal({2, 2, 2}, LidRdr.AllPointClass.ToArray)
        End Using
    End Sub

    Private Shared Function Hex(ByVal Id As ObjectId) As String
        Return Id.Handle.ToString()
    End Function

    Private Shared Function WriteLas(ByVal FilNam As String, ParamArray XyzC As Double()) As String
        Using LidWrt As New LidarWriter
            LidWrt.HasIntensity = True
            LidWrt.HasColor = True
            For I As Integer = 0 To XyzC.Length - 1 Step 4
                LidWrt.SetPoint(XyzC(I), XyzC(I + 1), XyzC(I + 2)) : LidWrt.SetClass(CInt(XyzC(I + 3))) : LidWrt.AddPoint()
            Next
            Assert.True(LidWrt.SaveAs(FilNam))
        End Using
        Return FilNam
    End Function

    Private Shared Function ReadLas(ByVal FilNam As String) As List(Of Point3d)
        Using LidRdr As New LidarReader
            Assert.True(LidRdr.Open(FilNam), TestHost.Output.ToString())
            Return LidRdr.AllPointCoords
        End Using
    End Function

    Private Shared Sub AssertNear(ByVal Expected As Point3d, ByVal Actual As Point3d, Optional ByVal Tol As Double = 0.002)
        Assert.True(Expected.DistanceTo(Actual) <= Tol, "expected " & Expected.ToString() & " got " & Actual.ToString())
    End Sub

    ' SurEdgPrc: the surface is picked, Delete with a maximum length of 15 drops the long edges out to the far point.
    <Fact>
    Public Sub SurEdgPrc_DeletesEdgesLongerThanTheMaximum()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Id As ObjectId = MakeTin(Doc.Database, "EG", 0, 0, 1, 10, 0, 2, 10, 10, 3, 0, 10, 4, 40, 5, 5)
        HostIO.Feed({Hex(Id), "Delete", "15"})
        SurCmdUtils.EdgeProcess()
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Sur As CivDb.TinSurface = CType(Tr.GetObject(Id, OpenMode.ForRead), CivDb.TinSurface)
            Assert.Equal(2, Sur.Triangles.Count)
            For Each Tri As CivDb.TinSurfaceTriangle In Sur.Triangles
                Assert.True(Tri.Vertex1.Location.X <= 10 AndAlso Tri.Vertex2.Location.X <= 10 AndAlso Tri.Vertex3.Location.X <= 10)
            Next
        End Using
    End Sub

    ' SurCnvTyp: a TIN picked and converted to a grid surface at interval 10 keeps the TIN's elevations at the grid nodes.
    <Fact>
    Public Sub SurCnvTyp_ConvertsTinToGrid()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Id As ObjectId = MakeTin(Doc.Database, "EG", 0, 0, 0, 100, 0, 100, 100, 100, 100, 0, 100, 0)
        HostIO.Feed({Hex(Id), "EGGRID", "10"})
        SurCmdUtils.Convert()
        Dim CivDoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Grd As CivDb.GridSurface = Nothing
            For Each SurId As ObjectId In CivDoc.GetSurfaceIds
                Dim Sur As CivDb.Surface = CType(Tr.GetObject(SurId, OpenMode.ForRead), CivDb.Surface)
                If Sur.Name = "EGGRID" Then Grd = CType(Sur, CivDb.GridSurface)
            Next
            Assert.NotNull(Grd)
            Assert.Equal(50.0, Grd.FindElevationAtXY(50, 50), 6)
            Assert.Equal(30.0, Grd.FindElevationAtXY(30, 70), 6)
        End Using
    End Sub

    ' SurStyVis: the first run gives every surface the "_No Display" style, the second gives each its own style back.
    <Fact>
    Public Sub SurStyVis_TogglesSurfacesToNoDisplayAndBack()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Id As ObjectId = MakeTin(Doc.Database, "EG", 0, 0, 0, 10, 0, 1, 0, 10, 2)
        Dim OwnSty As ObjectId
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            OwnSty = CType(Tr.GetObject(Id, OpenMode.ForRead), CivDb.Surface).StyleId
        End Using
        SurCmdUtils.Visibility()
        Dim CivDoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Assert.Equal(CivDoc.Styles.SurfaceStyles.Item("_No Display"), CType(Tr.GetObject(Id, OpenMode.ForRead), CivDb.Surface).StyleId)
        End Using
        SurCmdUtils.Visibility()
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Assert.Equal(OwnSty, CType(Tr.GetObject(Id, OpenMode.ForRead), CivDb.Surface).StyleId)
        End Using
    End Sub

    ' SurStyVis: EG and OG hidden by the first run, EG erased, second run: OG gets its own style back (the erased EG is
    ' skipped; opening it threw and the restore never ran).
    <Fact>
    Public Sub SurStyVis_RestoresAfterAHiddenSurfaceWasErased()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Eg As ObjectId = MakeTin(Doc.Database, "EG", 0, 0, 0, 10, 0, 1, 0, 10, 2)
        Dim Og As ObjectId = MakeTin(Doc.Database, "OG", 0, 0, 5, 10, 0, 6, 0, 10, 7)
        Dim OwnSty As ObjectId
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            OwnSty = CType(Tr.GetObject(Og, OpenMode.ForRead), CivDb.Surface).StyleId
        End Using
        SurCmdUtils.Visibility()
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Tr.GetObject(Eg, OpenMode.ForWrite).Erase()
            Tr.Commit()
        End Using
        SurCmdUtils.Visibility()
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Assert.Equal(OwnSty, CType(Tr.GetObject(Og, OpenMode.ForRead), CivDb.Surface).StyleId)
        End Using
    End Sub

    ' SurTinGrd: a TIN sampled at interval 10 over a window, written as an ESRI ASCII grid the grid file class reads back.
    <Fact>
    Public Sub SurTinGrd_WritesGridFileOfTheTin()
        Dim Doc As Document = TestHost.NewDrawing()
        MakeTin(Doc.Database, "EG", 0, 0, 0, 100, 0, 50, 100, 100, 50, 0, 100, 0)
        Dim FilNam As String = TempName(".asc")
        FormDriver.AnswerNextFileDialog(FilNam)
        HostIO.Feed({"10", "0,0", "100,100"})
        SurCmdUtils.TinToGrid()
        Assert.True(IO.File.Exists(FilNam))
        Dim Grd As New GridFile
        Grd.Import(FilNam)
        Assert.True(Grd.IsValid)
        Dim Pts As List(Of Point3d) = Grd.Points(1)
        Assert.NotEmpty(Pts)
        For Each P As Point3d In Pts
            Assert.Equal(P.X / 2, P.Z, 3)
        Next
        ' Right after the TIN's points were read by name (as SurPndSpl or SurIncVol read them): the grid file still holds
        ' the TIN's elevations.
        Doc = TestHost.NewDrawing()
        MakeTin(Doc.Database, "EG", 0, 0, 0, 100, 0, 50, 100, 100, 50, 0, 100, 0)
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Assert.Equal(4, TorneTix.Surfaces.GetPoints("EG").Count)
            Tr.Commit()
        End Using
        FilNam = TempName(".asc")
        FormDriver.AnswerNextFileDialog(FilNam)
        HostIO.Feed({"10", "0,0", "100,100"})
        SurCmdUtils.TinToGrid()
        Grd = New GridFile
        Grd.Import(FilNam)
        Pts = Grd.Points(1)
        Assert.NotEmpty(Pts)
        For Each P As Point3d In Pts
            Assert.Equal(P.X / 2, P.Z, 3)
        Next
    End Sub

    ' SurLidRot: two lidar files picked, base point 100,200 and 90 degrees clockwise: each " (Rotated)" copy holds its
    ' points turned about the base point, elevations and classes kept.
    <Fact>
    Public Sub SurLidRot_WritesRotatedCopies()
        TestHost.NewDrawing()
        Dim Fil1 As String = WriteLas(TempName(".las"), 100, 210, 5, 2, 100, 205, 6, 6)
        HostIO.Feed({"100,200", "90"})
        FormDriver.AnswerNextFileDialog(Fil1)
        SurLidarUtils.Rotate()
        Dim Pts As List(Of Point3d) = ReadLas(DotNetSupp.GenSystem.FileNameAppended(Fil1, " (Rotated)", ".laz"))
        Assert.Equal(2, Pts.Count)
        AssertNear(New Point3d(110, 200, 5), Pts(0))
        AssertNear(New Point3d(105, 200, 6), Pts(1))
    End Sub

    ' SurLidScl: base point 100,200, factor 2, XY: the " (Scaled)" copy has plan positions scaled about the base point,
    ' elevations kept.
    <Fact>
    Public Sub SurLidScl_WritesScaledCopies()
        TestHost.NewDrawing()
        Dim Fil1 As String = WriteLas(TempName(".las"), 100, 210, 5, 2, 120, 205, 6, 6)
        HostIO.Feed({"100,200", "2", "XY"})
        FormDriver.AnswerNextFileDialog(Fil1)
        SurLidarUtils.Scale()
        Dim Pts As List(Of Point3d) = ReadLas(DotNetSupp.GenSystem.FileNameAppended(Fil1, " (Scaled)", ".laz"))
        Assert.Equal(2, Pts.Count)
        AssertNear(New Point3d(100, 220, 5), Pts(0))
        AssertNear(New Point3d(140, 210, 6), Pts(1))
    End Sub

    ' SurLidScl, dimension Z: a 3x3 cloud X 500..520, Y 700..720, Z 10..16, base 510,710, factor 3: plan positions kept,
    ' Z 30..48.
    <Fact>
    Public Sub SurLidScl_DimensionZScalesOnlyElevations()
        TestHost.NewDrawing()
        Dim XyzC As New List(Of Double)
        For I As Integer = 0 To 8 : XyzC.AddRange({500 + 10 * (I Mod 3), 700 + 10 * (I \ 3), 10 + 0.75 * I, 2}) : Next
        Dim Fil1 As String = WriteLas(TempName(".las"), XyzC.ToArray)
        HostIO.Feed({"510,710", "3", "Z"})
        FormDriver.AnswerNextFileDialog(Fil1)
        SurLidarUtils.Scale()
        Dim Pts As List(Of Point3d) = ReadLas(DotNetSupp.GenSystem.FileNameAppended(Fil1, " (Scaled)", ".laz"))
        Assert.Equal(9, Pts.Count)
        For I As Integer = 0 To 8 : AssertNear(New Point3d(500 + 10 * (I Mod 3), 700 + 10 * (I \ 3), 30 + 2.25 * I), Pts(I)) : Next
    End Sub

    ' SurLidCom: two files picked and a target named: the target holds the points of both.
    <Fact>
    Public Sub SurLidCom_CombinesFiles()
        TestHost.NewDrawing()
        Dim Fil1 As String = WriteLas(TempName(".las"), 1, 2, 3, 2)
        Dim Fil2 As String = WriteLas(TempName(".las"), 4, 5, 6, 2, 7, 8, 9, 6)
        Dim Target As String = TempName(".laz")
        FormDriver.AnswerNextFileDialog(Fil1, Fil2)
        FormDriver.AnswerNextFileDialog(Target)
        SurLidarUtils.CombineFiles()
        Dim Pts As List(Of Point3d) = ReadLas(Target)
        Assert.Equal(3, Pts.Count)
        AssertNear(New Point3d(7, 8, 9), Pts(2))
    End Sub

    ' SurLidSpl: Classes: one " (Class NNN)" file per class with that class's points.
    <Fact>
    Public Sub SurLidSpl_SplitsByClass()
        TestHost.NewDrawing()
        Dim Fil1 As String = WriteLas(TempName(".las"), 1, 2, 3, 2, 4, 5, 6, 6, 7, 8, 9, 2)
        FormDriver.AnswerNextFileDialog(Fil1)
        HostIO.Feed({"Classes"})
        SurLidarUtils.SplitFile()
        Assert.Equal(2, ReadLas(DotNetSupp.GenSystem.FileNameAppended(Fil1, " (Class 002)", ".laz")).Count)
        Assert.Equal(1, ReadLas(DotNetSupp.GenSystem.FileNameAppended(Fil1, " (Class 006)", ".laz")).Count)
    End Sub

    ' SurLidLst: with class counts, LidarReport.htm beside the files names each file, its point count and classes.
    <Fact>
    Public Sub SurLidLst_WritesReport()
        TestHost.NewDrawing()
        Dim Fil1 As String = WriteLas(TempName(".las"), 1, 2, 3, 2, 4, 5, 6, 6, 7, 8, 9, 2)
        FormDriver.AnswerNextFileDialog(Fil1)
        HostIO.Feed({"Yes"})
        ' The report is then opened with the desktop's viewer for .htm files; this machine has none.
        Try
            SurLidarUtils.ListReport()
        Catch Ex As System.ComponentModel.Win32Exception
        End Try
        Dim Report As String = IO.File.ReadAllText(IO.Path.Combine(IO.Path.GetDirectoryName(Fil1), "LidarReport.htm"))
        Assert.Contains("data", Report, StringComparison.OrdinalIgnoreCase)
        Assert.Contains("3", Report)
    End Sub

    ' SurLidTil: a file picked: a closed outline of its extents is drawn.
    <Fact>
    Public Sub SurLidTil_DrawsFileExtents()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Fil1 As String = WriteLas(TempName(".las"), 100, 200, 3, 2, 150, 260, 6, 6)
        FormDriver.AnswerNextFileDialog(Fil1)
        HostIO.Feed({"No"})
        SurLidarUtils.DrawTiles()
        Dim Ents As List(Of Entity) = ModelEntities(Of Entity)(Doc.Database)
        Assert.NotEmpty(Ents)
        Dim Ext As Extents3d = Ents(0).GeometricExtents
        AssertNear(New Point3d(100, 200, 0), New Point3d(Ext.MinPoint.X, Ext.MinPoint.Y, 0))
        AssertNear(New Point3d(150, 260, 0), New Point3d(Ext.MaxPoint.X, Ext.MaxPoint.Y, 0))
    End Sub

    Private Shared Function AddPoints(ByVal Db As Database, ParamArray Xyz As Double()) As List(Of ObjectId)
        Dim Ids As New List(Of ObjectId)
        Using Tr As Transaction = Db.TransactionManager.StartTransaction()
            Dim Bt As BlockTable = CType(Tr.GetObject(Db.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim Ms As BlockTableRecord = CType(Tr.GetObject(Bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            For I As Integer = 0 To Xyz.Length - 1 Step 3
                Dim Pnt As New DBPoint(New Point3d(Xyz(I), Xyz(I + 1), Xyz(I + 2)))
                Ids.Add(Ms.AppendEntity(Pnt))
                Tr.AddNewlyCreatedDBObject(Pnt, True)
            Next
            Tr.Commit()
        End Using
        Return Ids
    End Function

    ' SurExpPts: objects selected (points, one twice at elevation 0) and a .csv named: one x,y,z line per distinct point
    ' with an elevation.
    <Fact>
    Public Sub SurExpPts_WritesObjectPointsToCsv()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Ids As List(Of ObjectId) = AddPoints(Doc.Database, 0, 0, 10, 20, 0, 11, 20, 10, 12, 0, 10, 13, 20, 10, 12, 5, 5, 0)
        Dim FilNam As String = TempName(".csv")
        HostIO.Feed({String.Join(" ", Ids.Select(Function(I) Hex(I)))})
        FormDriver.AnswerNextFileDialog(FilNam)
        SurCmdUtils.ExportPts()
        Dim Lines As String() = IO.File.ReadAllLines(FilNam)
        Assert.Equal(4, Lines.Length)
        Dim Got As List(Of Point3d) = Lines.Select(Function(L) L.Split(","c)).Select(Function(P) New Point3d(Double.Parse(P(0), Globalization.CultureInfo.InvariantCulture), Double.Parse(P(1), Globalization.CultureInfo.InvariantCulture), Double.Parse(P(2), Globalization.CultureInfo.InvariantCulture))).ToList
        Assert.Contains(New Point3d(20, 10, 12), Got)
        Assert.Contains(New Point3d(0, 0, 10), Got)
    End Sub

    ' SurLidMak: a target named, Objects, three points selected: the lidar file holds those points.
    <Fact>
    Public Sub SurLidMak_WritesDrawingPointsToLidar()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Ids As List(Of ObjectId) = AddPoints(Doc.Database, 100, 200, 5, 110, 205, 6, 120, 210, 7)
        Dim Target As String = TempName(".laz")
        FormDriver.AnswerNextFileDialog(Target)
        HostIO.Feed({"Objects", String.Join(" ", Ids.Select(Function(I) Hex(I)))})
        SurLidarUtils.DrawingMake()
        Dim Pts As List(Of Point3d) = ReadLas(Target)
        Assert.Equal(3, Pts.Count)
        AssertNear(New Point3d(120, 210, 7), Pts.OrderBy(Function(P) P.X).Last)
    End Sub

    ' SurMulCmd: the surfaces selected, Snapshot gives each a snapshot, Unsnap takes it away.
    <Fact>
    Public Sub SurMulCmd_SnapshotsAndUnsnapsSurfaces()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Id1 As ObjectId = MakeTin(Doc.Database, "A", 0, 0, 0, 10, 0, 1, 0, 10, 2)
        Dim Id2 As ObjectId = MakeTin(Doc.Database, "B", 0, 0, 5, 10, 0, 6, 0, 10, 7)
        HostIO.Feed({"ALL", "Snapshot"})
        SurCmdUtils.MultiCommands()
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Assert.True(CType(Tr.GetObject(Id1, OpenMode.ForRead), CivDb.Surface).HasSnapshot)
            Assert.True(CType(Tr.GetObject(Id2, OpenMode.ForRead), CivDb.Surface).HasSnapshot)
        End Using
        HostIO.Feed({Hex(Id2), "Unsnap"})
        SurCmdUtils.MultiCommands()
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Assert.True(CType(Tr.GetObject(Id1, OpenMode.ForRead), CivDb.Surface).HasSnapshot)
            Assert.False(CType(Tr.GetObject(Id2, OpenMode.ForRead), CivDb.Surface).HasSnapshot)
        End Using
    End Sub

    ' SurQuiMak: four points selected, Standard: a new TIN surface through them.
    <Fact>
    Public Sub SurQuiMak_MakesTinFromSelectedPoints()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Ids As List(Of ObjectId) = AddPoints(Doc.Database, 0, 0, 10, 50, 0, 20, 50, 50, 30, 0, 50, 20)
        HostIO.Feed({String.Join(" ", Ids.Select(Function(I) Hex(I))), "Standard"})
        SurCmdUtils.QuickMake()
        Dim CivDoc As Autodesk.Civil.ApplicationServices.CivilDocument = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
        Assert.Equal(1, CivDoc.GetSurfaceIds.Count)
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Sur As CivDb.TinSurface = CType(Tr.GetObject(CivDoc.GetSurfaceIds(0), OpenMode.ForRead), CivDb.TinSurface)
            Assert.Equal(4, Sur.Vertices.Count)
            Assert.Equal(15.0, Sur.FindElevationAtXY(25, 0), 6)
        End Using
    End Sub

    Private Shared Function AddPolyline(ByVal Db As Database, ParamArray Xy As Double()) As ObjectId
        Using Tr As Transaction = Db.TransactionManager.StartTransaction()
            Dim Bt As BlockTable = CType(Tr.GetObject(Db.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim Ms As BlockTableRecord = CType(Tr.GetObject(Bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim Pl As New Polyline
            For I As Integer = 0 To Xy.Length - 1 Step 2
                Pl.AddVertexAt(I \ 2, New Point2d(Xy(I), Xy(I + 1)), 0, 0, 0)
            Next
            Pl.Closed = True
            Dim Id As ObjectId = Ms.AppendEntity(Pl)
            Tr.AddNewlyCreatedDBObject(Pl, True)
            Tr.Commit()
            Return Id
        End Using
    End Function

    ' EpaSwmMak: one closed polyline selected and an .inp named: the input file has a subcatchment named by the
    ' polyline's handle, with its area in acres, and its outline. Where the culture writes a decimal comma (de-DE), the
    ' area, the outline and the dates are still written as SWMM reads them (10.000, 660.000, MM/dd/yyyy).
    <Theory>
    <InlineData("")>
    <InlineData("de-DE")>
    Public Sub EpaSwmMak_WritesSwmmInputFromPolygons(ByVal Cul As String)
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Id As ObjectId = AddPolyline(Doc.Database, 0, 0, 660, 0, 660, 660, 0, 660)
        Dim FilNam As String = TempName(".inp")
        HostIO.Feed({Hex(Id)})
        FormDriver.AnswerNextFileDialog(FilNam)
        Dim OldCul As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        If Cul <> "" Then Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(Cul)
        Try
            EpaSwmmCmdUtils.MakeInput()
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = OldCul
        End Try
        Dim Inp As String = IO.File.ReadAllText(FilNam)
        Assert.Contains("[SUBCATCHMENTS]", Inp)
        Assert.Contains("[SUBAREAS]", Inp)
        Dim Key As String = Id.Handle.Value.ToString("X").ToUpper
        Dim Lines As String() = Inp.Split({vbCrLf, vbLf}, StringSplitOptions.None)
        Dim SubLine As String = Lines.SkipWhile(Function(L) L <> "[SUBCATCHMENTS]").Skip(1).First(Function(L) L.StartsWith(Key))
        Assert.Contains(vbTab & "10.000 ", SubLine)
        Assert.Contains(Lines, Function(L) L.StartsWith(Key) AndAlso L.Contains(vbTab & "660.000 "))
        Assert.Contains(Lines, Function(L) Text.RegularExpressions.Regex.IsMatch(L, "^START_DATE\s+\d\d/\d\d/\d{4}$"))
    End Sub

    ' Grid files: each format GridFile.Export writes (ESRI ASCII, Surfer ASCII, GXF, float grid with header, the
    ' program's own .msg) reads back through Import with the same nodes and elevations; a null node stays null.
    <Theory>
    <InlineData(".asc")>
    <InlineData(".grd")>
    <InlineData(".gxf")>
    <InlineData(".flt")>
    <InlineData(".msg")>
    Public Sub GridFileWrittenIsReadBack(ByVal Ext As String)
        TestHost.NewDrawing()
        Dim Src As New GridFile
        Src.CellWidth = 5 : Src.CellHeight = 5 : Src.ColumnCount = 3 : Src.RowCount = 2
        Src.MinPoint = New Point3d(1002.5, 2002.5, 0) : Src.MaxPoint = New Point3d(1012.5, 2007.5, 0)
        Src.Elevations = New Double(,) {{10, 11, 12}, {13, Src.NullValue, 15}}
        Dim FilNam As String = TempName(Ext)
        Assert.True(Src.Export(FilNam, 2))
        Dim Got As New GridFile
        Got.Import(FilNam)
        Assert.True(Got.IsValid)
        Assert.Equal(3, Got.ColumnCount)
        Assert.Equal(2, Got.RowCount)
        Dim Pts As List(Of Point3d) = Got.Points(1)
        Assert.Equal(5, Pts.Count)
        Assert.Contains(New Point3d(1002.5, 2002.5, 10), Pts)
        Assert.Contains(New Point3d(1012.5, 2007.5, 15), Pts)
    End Sub

    ' Grid files: a format Export does not write (Carlson grid, option 1) gives False and no file.
    <Fact>
    Public Sub GridFileUnwrittenFormatGivesFalse()
        TestHost.NewDrawing()
        Dim Src As New GridFile With {.CellWidth = 1, .CellHeight = 1, .ColumnCount = 1, .RowCount = 1, .EchoOutput = False}
        Src.Elevations = New Double(,) {{1}}
        Dim FilNam As String = TempName(".grd")
        Assert.False(Src.Export(FilNam, 1))
        Assert.False(IO.File.Exists(FilNam))
        Assert.False(New GridFile().Export(TempName(".asc")))
    End Sub

    ' Grid files: a DTED level 1 tile of 3 x 3 posts from 35°S 118°W, its columns south to north 100 101 102,
    ' 110 111 112, 120 121 122 (big-endian): 3 rows and columns 3" apart, the first node half a cell in.
    <Fact>
    Public Sub GridFileReadsDtedTile()
        TestHost.NewDrawing()
        Dim FilNam As String = TempName(".dt1")
        Dim Dsi As String = ("DSI".PadRight(185) & "350000.0S1180000.0W").PadRight(281) & "00030003"
        Dim Byt As New List(Of Byte)(Text.Encoding.ASCII.GetBytes("UHL1".PadRight(80) & Dsi.PadRight(648) & "ACC".PadRight(2700)))
        For Col As Integer = 0 To 2
            Byt.AddRange(New Byte() {&HAA, 0, 0, CByte(Col), 0, CByte(Col), 0, 0})
            For Row As Integer = 0 To 2 : Byt.AddRange(New Byte() {0, CByte(100 + 10 * Col + Row)}) : Next
            Byt.AddRange(New Byte() {0, 0, 0, 0})
        Next
        IO.File.WriteAllBytes(FilNam, Byt.ToArray)
        Dim Got As New GridFile
        Got.Import(FilNam)
        Assert.True(Got.IsValid)
        Assert.Equal(3, Got.RowCount) : Assert.Equal(3, Got.ColumnCount)
        Assert.Equal(3 / 3600, Got.CellWidth, 9)
        Assert.Equal(-118 + 1.5 / 3600, Got.MinPoint.X, 9) : Assert.Equal(-35 + 1.5 / 3600, Got.MinPoint.Y, 9)
        Assert.Equal(100.0, Got.Elevations(0, 0)) : Assert.Equal(102.0, Got.Elevations(2, 0)) : Assert.Equal(121.0, Got.Elevations(1, 2))
    End Sub

    ' Grid files of other makers, each read through Import by hand-made input.
    <Fact>
    Public Sub GridFileReadsForeignGrids()
        TestHost.NewDrawing()
        ' Surfer 7 binary grid of 2 rows x 3 columns (10..15) followed by a fault-info section and its trace: the grid reads.
        Dim FilNam As String = TempName(".grd")
        Using Wrt As New IO.BinaryWriter(IO.File.Create(FilNam))
            Wrt.Write(&H42525344) : Wrt.Write(4) : Wrt.Write(1)
            Wrt.Write(&H44495247) : Wrt.Write(72) : Wrt.Write(2) : Wrt.Write(3)
            For Each Val As Double In {1000.0, 2000.0, 5.0, 5.0, 10.0, 15.0, 0.0, 1.70141E+38} : Wrt.Write(Val) : Next
            Wrt.Write(&H41544144) : Wrt.Write(48)
            For Val As Double = 10 To 15 : Wrt.Write(Val) : Next
            Wrt.Write(&H49544C46) : Wrt.Write(8) : Wrt.Write(1) : Wrt.Write(2)
            Wrt.Write(&H41544144) : Wrt.Write(36) : Wrt.Write(2)
            For Each Val As Double In {1000.0, 2000.0, 1010.0, 2005.0} : Wrt.Write(Val) : Next
        End Using
        Dim Got As New GridFile
        Got.Import(FilNam)
        Assert.True(Got.IsValid)
        Assert.Equal(2, Got.RowCount) : Assert.Equal(3, Got.ColumnCount)
        Assert.Equal(15.0, Got.Elevations(1, 2))
        ' E00 grid of 2 rows x 5 columns in 14-character fields, where a negative value touches the one before it, lower left -1000,-2000.
        FilNam = TempName(".e00")
        IO.File.WriteAllLines(FilNam, {"EXP  0 data.e00", "GRD  2", "         5         2 2-0.21474836470000E+10",
            " 0.10000000000000E+02 0.10000000000000E+02", "-0.10000000000000E+04-0.20000000000000E+04", "-0.95000000000000E+03-0.19800000000000E+04",
            " 1.1000000E+01-1.2000000E+01 1.3000000E+01 1.4000000E+01 1.5000000E+01",
            "-1.0000000E+00 2.0000000E+00 3.0000000E+00 4.0000000E+00 5.0000000E+00", "EOG", "EOS"})
        Got = New GridFile
        Got.Import(FilNam)
        Assert.Equal({-12.0, -1, 2, 3, 4, 5, 11, 13, 14, 15}, Got.Points.Select(Function(P) P.Z).OrderBy(Function(Z) Z))
        ' Its rows run from the top down: the first row is the northern one (y -1985), the last the southern one (y -1995).
        Assert.Contains(New Point3d(-985, -1985, -12), Got.Points) : Assert.Contains(New Point3d(-995, -1995, -1), Got.Points)
        ' GeoTIFF of 2 x 2 float cells 10 wide from 1000,2020 (rows 10 NaN / 12 13), in strips and in one tile: the NaN cell is null.
        For Each Til As Boolean In {False, True}
            FilNam = TempName(".tif")
            Using Tif As Lt.Tiff = Lt.Tiff.Open(FilNam, "w")
                Tif.MergeFieldInfo({New Lt.TiffFieldInfo(Lt.TiffTag.GEOTIFF_MODELPIXELSCALETAG, -1, -1, Lt.TiffType.DOUBLE, Lt.FieldBit.Custom, True, True, "ModelPixelScale"),
                                    New Lt.TiffFieldInfo(Lt.TiffTag.GEOTIFF_MODELTIEPOINTTAG, -1, -1, Lt.TiffType.DOUBLE, Lt.FieldBit.Custom, True, True, "ModelTiepoint")}, 2)
                Tif.SetField(Lt.TiffTag.IMAGEWIDTH, 2) : Tif.SetField(Lt.TiffTag.IMAGELENGTH, 2)
                Tif.SetField(Lt.TiffTag.BITSPERSAMPLE, 32) : Tif.SetField(Lt.TiffTag.SAMPLESPERPIXEL, 1)
                Tif.SetField(Lt.TiffTag.SAMPLEFORMAT, Lt.SampleFormat.IEEEFP)
                Tif.SetField(Lt.TiffTag.PHOTOMETRIC, Lt.Photometric.MINISBLACK)
                Tif.SetField(Lt.TiffTag.PLANARCONFIG, Lt.PlanarConfig.CONTIG)
                Tif.SetField(Lt.TiffTag.GEOTIFF_MODELPIXELSCALETAG, 3, New Double() {10, 10, 0})
                Tif.SetField(Lt.TiffTag.GEOTIFF_MODELTIEPOINTTAG, 6, New Double() {0, 0, 0, 1000, 2020, 0})
                Dim Pix As Single() = {10, Single.NaN, 12, 13}
                If Til Then
                    Tif.SetField(Lt.TiffTag.TILEWIDTH, 16) : Tif.SetField(Lt.TiffTag.TILELENGTH, 16)
                    Dim Buf(16 * 16 * 4 - 1) As Byte
                    For Ind As Integer = 0 To 3 : BitConverter.GetBytes(Pix(Ind)).CopyTo(Buf, ((Ind Mod 2) + 16 * (Ind \ 2)) * 4) : Next
                    Tif.WriteTile(Buf, 0, 0, 0, 0)
                Else
                    For Row As Integer = 0 To 1
                        Dim Buf(7) As Byte
                        BitConverter.GetBytes(Pix(2 * Row)).CopyTo(Buf, 0) : BitConverter.GetBytes(Pix(2 * Row + 1)).CopyTo(Buf, 4)
                        Tif.WriteScanline(Buf, Row)
                    Next
                End If
            End Using
            Got = New GridFile
            Got.Import(FilNam)
            Assert.Equal(Got.NullValue, Got.Elevations(1, 1))
            Assert.Equal({New Point3d(1005, 2005, 12), New Point3d(1015, 2005, 13), New Point3d(1005, 2015, 10)}, Got.Points)
        Next
        ' ASCII mesh grid (no DS tag) from 200,100 to 260,120 in 2 row and 3 column steps, 12 nodes 1..12: cells 20 wide, 10 high.
        FilNam = TempName(".grd")
        IO.File.WriteAllLines(FilNam, {"100", "200", "120", "260", "2", "3"}.Concat(Enumerable.Range(1, 12).Select(Function(Z) Z.ToString)))
        Got = New GridFile
        Got.Import(FilNam)
        Assert.Equal(20.0, Got.CellWidth) : Assert.Equal(10.0, Got.CellHeight)
        Assert.Contains(New Point3d(260, 120, 12), Got.Points)
    End Sub

    ' A grid link saved beside site.dwg, then drawing and grid file moved together to another folder: the link still loads.
    <Fact>
    Public Sub GridLinkFollowsMovedDrawing()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim AscNam As String = WriteAsc(TempName(".asc"))
        Dim Com As Autodesk.AutoCAD.Interop.AcadDocument = CType(Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication, Autodesk.AutoCAD.Interop.AcadApplication).ActiveDocument
        Com.SaveAs(IO.Path.Combine(IO.Path.GetDirectoryName(AscNam), "site.dwg"))
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Assert.True(New SurfaceModel.GridSurface().SaveLink(AscNam))
            Tr.Commit()
        End Using
        Dim NewNam As String = TempName(".asc")
        IO.File.Move(AscNam, NewNam)
        Com.SaveAs(IO.Path.Combine(IO.Path.GetDirectoryName(NewNam), "site.dwg"))
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Assert.True(New SurfaceModel.GridSurface().LoadGrid("GRD[data]LNK"))
            Tr.Commit()
        End Using
    End Sub

    ' A grid surface that held the grid 1002.5..1012.5 × 2002.5..2007.5 (10..15) loads one at 2.5..12.5 × 2.5..7.5 (20..25): its box is the new grid's alone.
    <Fact>
    Public Sub GridLoadReplacesExtents()
        TestHost.NewDrawing()
        Dim Grd As New SurfaceModel.GridSurface
        Assert.True(Grd.LoadFile(WriteAsc(TempName(".asc"))))
        Dim Src As New GridFile With {.CellWidth = 5, .CellHeight = 5, .ColumnCount = 3, .RowCount = 2, .MinPoint = New Point3d(2.5, 2.5, 0), .MaxPoint = New Point3d(12.5, 7.5, 0), .Elevations = New Double(,) {{20, 21, 22}, {23, 24, 25}}, .EchoOutput = False}
        Dim FilNam As String = TempName(".asc")
        Assert.True(Src.Export(FilNam, 2))
        Assert.True(Grd.LoadFile(FilNam))
        Assert.Equal({New Point3d(2.5, 2.5, 20), New Point3d(12.5, 7.5, 25)}, {Grd.Extents.MinPoint, Grd.Extents.MaxPoint})
    End Sub

    ' Surfaces drawn with only contours on (no bounds, no faces), interval 1: the ASCII grid 10..15 and a TIN 10..13
    ' each give their contours in a block inserted in model space.
    <Fact>
    Public Sub SurfacesDrawContoursOnly()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Grd As New SurfaceModel.GridSurface
        Assert.True(Grd.LoadFile(WriteAsc(TempName(".asc"))))
        Grd.Name = "G"
        Dim Tin As New SurfaceModel.TinSurface With {.Name = "T"}
        Tin.SetPoints(New List(Of Point3d) From {New Point3d(0, 0, 10), New Point3d(20, 0, 11), New Point3d(20, 10, 12), New Point3d(0, 10, 13)})
        Tin.SetTriangleIds(New List(Of TinSupport.TinTriangle) From {New TinSupport.TinTriangle With {.Id1 = 0, .Id2 = 1, .Id3 = 2}, New TinSupport.TinTriangle With {.Id1 = 0, .Id2 = 2, .Id3 = 3}})
        MapDefault.SurDrwBnd = False : MapDefault.SurDrwTin = False : MapDefault.SurDrwCon = True : MapDefault.SurDrwInt = 1
        Try
            Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
                Assert.True(Grd.DoDrawables() > 0)
                Assert.True(Tin.DoDrawables() > 0)
                Tr.Commit()
            End Using
            Assert.Equal(2, ModelEntities(Of BlockReference)(Doc.Database).Count)
        Finally
            MapDefault.SurDrwBnd = True : MapDefault.SurDrwCon = False : MapDefault.SurDrwInt = 2
        End Try
    End Sub

#Region "Surface commands (2)"

    Friend Shared Function Surfaces(ByVal Db As Database) As List(Of CivDb.Surface)
        Dim Res As New List(Of CivDb.Surface)
        Using Tr As Transaction = Db.TransactionManager.StartTransaction()
            For Each Id As ObjectId In Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument.GetSurfaceIds
                Res.Add(CType(Tr.GetObject(Id, OpenMode.ForRead), CivDb.Surface))
            Next
        End Using
        Return Res
    End Function

    Private Shared Function AddEntity(ByVal Db As Database, ByVal Ent As Entity) As ObjectId
        Using Tr As Transaction = Db.TransactionManager.StartTransaction()
            Dim Bt As BlockTable = CType(Tr.GetObject(Db.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim Ms As BlockTableRecord = CType(Tr.GetObject(Bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim Id As ObjectId = Ms.AppendEntity(Ent)
            Tr.AddNewlyCreatedDBObject(Ent, True)
            Tr.Commit()
            Return Id
        End Using
    End Function

    ''' <summary>The points of the plane z = Z0 + Sx·x on a grid of step Stp over [0, Size]².</summary>
    Private Shared Function PlaneXyz(ByVal Size As Double, ByVal Stp As Double, ByVal Z0 As Double, ByVal Sx As Double) As Double()
        Dim Res As New List(Of Double)
        For X As Double = 0 To Size + 0.000001 Step Stp
            For Y As Double = 0 To Size + 0.000001 Step Stp
                Res.AddRange({X, Y, Z0 + Sx * X})
            Next
        Next
        Return Res.ToArray
    End Function

    ''' <summary>An ESRI ASCII grid of 3 × 2 nodes, cell 5, lower-left node at 1002.5,2002.5 (z 10 11 12 / 13 14 15).</summary>
    Private Shared Function WriteAsc(ByVal FilNam As String) As String
        Dim Src As New GridFile
        Src.CellWidth = 5 : Src.CellHeight = 5 : Src.ColumnCount = 3 : Src.RowCount = 2
        Src.MinPoint = New Point3d(1002.5, 2002.5, 0) : Src.MaxPoint = New Point3d(1012.5, 2007.5, 0)
        Src.Elevations = New Double(,) {{10, 11, 12}, {13, 14, 15}}
        Src.EchoOutput = False
        Assert.True(Src.Export(FilNam, 2))
        Return FilNam
    End Function

    ' SurShoSta: the surface picked and List output: the statistics table is written to the command line with the
    ' point and triangle counts and the plan area.
    <Fact>
    Public Sub SurShoSta_ListsSurfaceStatistics()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim OldOut As Object = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "AppGenSet", "TblOut", "List")
        Dim Id As ObjectId = MakeTin(Doc.Database, "EG", 0, 0, 10, 10, 0, 11, 10, 10, 12, 0, 10, 13, 5, 5, 15)
        HostIO.Feed({Hex(Id), "List"})
        SurCmdUtils.ShowStats()
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", "AppGenSet", "TblOut", OldOut)
        Dim Txt As String = TestHost.Output.ToString()
        Assert.Contains("EG Details", Txt)
        Assert.Matches("Number of Points\s+5", Txt)
        Assert.Matches("Number of Triangles\s+4", Txt)
        Assert.Matches("2D Surface Area\s+100\.0000", Txt)
    End Sub

    ' SurDelPts: no limit, Contour rule at interval 1 and tolerance 0.01: the vertex 0.37 above its contour goes, the
    ' vertices on whole elevations stay.
    <Fact>
    Public Sub SurDelPts_ContourRuleDeletesOffContourPoints()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Id As ObjectId = MakeTin(Doc.Database, "EG", 0, 0, 10, 10, 0, 11, 10, 10, 12, 0, 10, 13, 5, 5, 10.37)
        HostIO.Feed({Hex(Id), "", "Contour", "1", "0.01"})
        SurCmdUtils.DeletePoints()
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Sur As CivDb.TinSurface = CType(Tr.GetObject(Id, OpenMode.ForRead), CivDb.TinSurface)
            Assert.Equal(4, Sur.Vertices.Count)
            For Each Vtx As CivDb.TinSurfaceVertex In Sur.Vertices
                Assert.Equal(Math.Round(Vtx.Location.Z), Vtx.Location.Z, 6)
            Next
        End Using
        ' Inside a limit square around the single vertex 5,5 at 10.37: that vertex goes and the four outside stay (the
        ' progress share of one vertex divided 0 by 0 and the command threw).
        Doc = TestHost.NewDrawing()
        Id = MakeTin(Doc.Database, "EG", 0, 0, 10, 10, 0, 11, 10, 10, 12, 0, 10, 13, 5, 5, 10.37)
        Dim Bnd As ObjectId = AddPolyline(Doc.Database, 4, 4, 6, 4, 6, 6, 4, 6)
        HostIO.Feed({Hex(Id), Hex(Bnd), "Contour", "1", "0.01"})
        SurCmdUtils.DeletePoints()
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Sur As CivDb.TinSurface = CType(Tr.GetObject(Id, OpenMode.ForRead), CivDb.TinSurface)
            Assert.Equal({10.0, 11, 12, 13}, Sur.Vertices.Cast(Of CivDb.TinSurfaceVertex).Select(Function(V) V.Location.Z).OrderBy(Function(Z) Z).ToArray)
        End Using
    End Sub

    ' SurDelPts: Relative rule, tolerances 1 and 0.1, High: of the close pairs 12/12.05 and 13/13.02 the lower ones go; the
    ' higher ones and the far points 20 and 30 stay.
    <Fact>
    Public Sub SurDelPts_RelativeHighKeepsTheHigherPoints()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Id As ObjectId = MakeTin(Doc.Database, "EG", 0, 0, 12, 0.5, 0, 12.05, 10, 10, 13, 10.5, 10, 13.02, 0, 10, 20, 10, 0, 30)
        HostIO.Feed({Hex(Id), "", "Relative", "1", "0.1", "High"})
        SurCmdUtils.DeletePoints()
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Sur As CivDb.TinSurface = CType(Tr.GetObject(Id, OpenMode.ForRead), CivDb.TinSurface)
            Assert.Equal({12.05, 13.02, 20, 30}, Sur.Vertices.Cast(Of CivDb.TinSurfaceVertex).Select(Function(V) V.Location.Z).OrderBy(Function(Z) Z).ToArray)
        End Using
        ' Tolerances 1 and 1 on the row A 20,20 at 10, B 20.8,20 at 10.5, C 21.6,20 at 11: B goes for the higher C; A,
        ' close only to B, stays, as do C and the far corners (the deleted B still took A with it).
        Doc = TestHost.NewDrawing()
        Id = MakeTin(Doc.Database, "EG", 20, 20, 10, 20.8, 20, 10.5, 21.6, 20, 11, 0, 0, 30, 50, 0, 40, 50, 50, 50, 0, 50, 60)
        HostIO.Feed({Hex(Id), "", "Relative", "1", "1", "High"})
        SurCmdUtils.DeletePoints()
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Sur As CivDb.TinSurface = CType(Tr.GetObject(Id, OpenMode.ForRead), CivDb.TinSurface)
            Assert.Equal({10.0, 11, 30, 40, 50, 60}, Sur.Vertices.Cast(Of CivDb.TinSurfaceVertex).Select(Function(V) V.Location.Z).OrderBy(Function(Z) Z).ToArray)
        End Using
    End Sub

    ' SurDelPts: Contour rule at interval 1 and tolerance 0.01: the vertex at 10.995 lies 0.005 below contour 11 and stays
    ' with the four on whole elevations (it was measured 0.995 above contour 10 and deleted).
    <Fact>
    Public Sub SurDelPts_ContourRuleKeepsPointJustBelowContour()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Id As ObjectId = MakeTin(Doc.Database, "EG", 0, 0, 10, 10, 0, 11, 10, 10, 12, 0, 10, 13, 5, 5, 10.995)
        HostIO.Feed({Hex(Id), "", "Contour", "1", "0.01"})
        SurCmdUtils.DeletePoints()
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Sur As CivDb.TinSurface = CType(Tr.GetObject(Id, OpenMode.ForRead), CivDb.TinSurface)
            Assert.Equal(5, Sur.Vertices.Count)
        End Using
    End Sub

    ' SurDrwMes: interval 50 over a 100 × 100 window of the plane z = 10 + x/10, Average labels: a 3 × 3 mesh of 4
    ' faces with the sampled elevations, and one label per cell holding the mean of its corners.
    <Fact>
    Public Sub SurDrwMes_DrawsSampledMeshWithAverageLabels()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Id As ObjectId = MakeTin(Doc.Database, "EG", PlaneXyz(100, 25, 10, 0.1))
        HostIO.Feed({Hex(Id), "50", "0,0", "100,100", "Average"})
        SurCmdUtils.DrawMesh()
        Dim Msh As SubDMesh = Assert.Single(ModelEntities(Of SubDMesh)(Doc.Database))
        Assert.Equal(9, Msh.Vertices.Count)
        For Each P As Point3d In Msh.Vertices
            Assert.Equal(10 + P.X / 10, P.Z, 6)
        Next
        Dim Labs As List(Of MText) = ModelEntities(Of MText)(Doc.Database)
        Assert.Equal(4, Labs.Count)
        Dim Lab As MText = Labs.Single(Function(M) Math.Abs(M.Location.X - 25) < 0.001 AndAlso Math.Abs(M.Location.Y - 25) < 0.001)
        Assert.Equal(12.5, Double.Parse(Lab.Contents, Globalization.CultureInfo.InvariantCulture), 6)
    End Sub

    ' SurDrwMes: the same window and Average labels on the plane z = -20 + x/10, all below zero: still one label per cell
    ' holding the mean of its corners (-17.5 at 25,25 from -20, -20, -15, -15; -12.5 at 75,25).
    <Fact>
    Public Sub SurDrwMes_AveragesNegativeElevations()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Id As ObjectId = MakeTin(Doc.Database, "EG", PlaneXyz(100, 25, -20, 0.1))
        HostIO.Feed({Hex(Id), "50", "0,0", "100,100", "Average"})
        SurCmdUtils.DrawMesh()
        Dim Labs As List(Of MText) = ModelEntities(Of MText)(Doc.Database)
        Assert.Equal(4, Labs.Count)
        Dim LabAt As Func(Of Double, Double, Double) = Function(X, Y) Double.Parse(Labs.Single(Function(M) Math.Abs(M.Location.X - X) < 0.001 AndAlso Math.Abs(M.Location.Y - Y) < 0.001).Contents, Globalization.CultureInfo.InvariantCulture)
        Assert.Equal(-17.5, LabAt(25, 25), 6)
        Assert.Equal(-12.5, LabAt(75, 25), 6)
        ' On z = -5 + x/10 the corners along x = 50 are at elevation 0 and count like any other (-2.5 from -5, -5, 0, 0).
        Doc = TestHost.NewDrawing()
        Id = MakeTin(Doc.Database, "EG", PlaneXyz(100, 25, -5, 0.1))
        HostIO.Feed({Hex(Id), "50", "0,0", "100,100", "Average"})
        SurCmdUtils.DrawMesh()
        Labs = ModelEntities(Of MText)(Doc.Database)
        Assert.Equal(-2.5, LabAt(25, 25), 6)
        Assert.Equal(2.5, LabAt(75, 25), 6)
    End Sub

    ' SurTrmBnd: a TIN over 0–100 trimmed by the square 15–65 at vertex interval: a second surface whose vertices all
    ' lie in the square, the first one left whole.
    <Fact>
    Public Sub SurTrmBnd_MakesTrimmedCopy()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Id As ObjectId = MakeTin(Doc.Database, "EG", PlaneXyz(100, 10, 50, 0.2))
        Dim Bnd As ObjectId = AddPolyline(Doc.Database, 15, 15, 65, 15, 65, 65, 15, 65)
        HostIO.Feed({Hex(Id), Hex(Bnd), "0"})
        SurCmdUtils.TrimBounds()
        Dim Surs As List(Of CivDb.Surface) = Surfaces(Doc.Database)
        Assert.Equal(2, Surs.Count)
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Org As CivDb.TinSurface = CType(Tr.GetObject(Id, OpenMode.ForRead), CivDb.TinSurface)
            Assert.Equal(121, Org.Vertices.Count)
            Dim Trm As CivDb.TinSurface = CType(Tr.GetObject(Surs.Single(Function(S) S.Name <> "EG").ObjectId, OpenMode.ForRead), CivDb.TinSurface)
            Assert.True(Trm.Vertices.Count >= 25)
            For Each Vtx As CivDb.TinSurfaceVertex In Trm.Vertices
                Assert.InRange(Vtx.Location.X, 14.999, 65.001)
                Assert.InRange(Vtx.Location.Y, 14.999, 65.001)
                Assert.Equal(50 + 0.2 * Vtx.Location.X, Vtx.Location.Z, 6)
            Next
        End Using
    End Sub

    ' SurFilImp: an ESRI ASCII grid file opened: a grid surface named after the file with the file's elevations.
    <Fact>
    Public Sub SurFilImp_ImportsGridFileAsSurface()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim FilNam As String = WriteAsc(TempName(".asc"))
        FormDriver.AnswerNextFileDialog(FilNam)
        SurCmdUtils.Import()
        Dim Sur As CivDb.Surface = Assert.Single(Surfaces(Doc.Database))
        Assert.Equal("data", Sur.Name)
        Assert.Equal(10.0, Sur.FindElevationAtXY(1002.5, 2002.5), 6)
        Assert.Equal(15.0, Sur.FindElevationAtXY(1012.5, 2007.5), 6)
    End Sub

    ' SurFilImp: a Trimble TIN file written by TinFile.Export, described "ttm by hand" (the valley A(200,100,30)
    ' B(230,92,50) C(260,100,30) D(230,108,50), faces ABC and ACD): a TIN surface described "ttm by hand", 42.5 at (230, 95).
    <Fact>
    Public Sub SurFilImp_KeepsTtmDescription()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim FilNam As String = TempName(".ttm")
        Dim Tin As New TinFile With {.Description = "ttm by hand", .Extents = New Extents3d(New Point3d(200, 92, 30), New Point3d(260, 108, 50))}
        Tin.Points = New List(Of Point3d) From {New Point3d(200, 100, 30), New Point3d(230, 92, 50), New Point3d(260, 100, 30), New Point3d(230, 108, 50)}
        Tin.Triangles = New List(Of TinSupport.TinTriangle) From {New TinSupport.TinTriangle With {.Id1 = 0, .Id2 = 1, .Id3 = 2}, New TinSupport.TinTriangle With {.Id1 = 0, .Id2 = 2, .Id3 = 3}}
        Assert.True(Tin.Export(FilNam))
        FormDriver.AnswerNextFileDialog(FilNam)
        SurCmdUtils.Import()
        Dim Sur As CivDb.Surface = Assert.Single(Surfaces(Doc.Database))
        Assert.Equal("ttm by hand", Sur.Description)
        Assert.Equal(42.5, Sur.FindElevationAtXY(230, 95), 6)
    End Sub

    ' TinFile, TTM: the same valley with its five edges AB BC CA CD DA written and read back: the same five edges. Then
    ' 32770 points (I, I Mod 7, 0) and the one triangle 0, 32768, 32769, past the 16-bit ids: read back as 0-32768-32769.
    <Fact>
    Public Sub TinFileTtmKeepsEdges()
        TestHost.NewDrawing()
        Dim FilNam As String = TempName(".ttm")
        Dim Tin As New TinFile With {.Extents = New Extents3d(New Point3d(200, 92, 30), New Point3d(260, 108, 50))}
        Tin.Points = New List(Of Point3d) From {New Point3d(200, 100, 30), New Point3d(230, 92, 50), New Point3d(260, 100, 30), New Point3d(230, 108, 50)}
        Tin.Triangles = New List(Of TinSupport.TinTriangle) From {New TinSupport.TinTriangle With {.Id1 = 0, .Id2 = 1, .Id3 = 2}, New TinSupport.TinTriangle With {.Id1 = 0, .Id2 = 2, .Id3 = 3}}
        Dim Ids As UInteger() = {0, 1, 1, 2, 2, 0, 2, 3, 3, 0}
        Tin.Edges = Enumerable.Range(0, 5).Select(Function(I) New TinSupport.TinEdge With {.Id1 = Ids(2 * I), .Id2 = Ids(2 * I + 1)}).ToList
        Assert.True(Tin.Export(FilNam))
        Dim Got As New TinFile
        Got.Import(FilNam)
        Assert.Equal({"0-1", "1-2", "2-0", "2-3", "3-0"}, Got.Edges.Select(Function(E) E.Id1 & "-" & E.Id2).ToArray)
        Tin = New TinFile With {.Extents = New Extents3d(New Point3d(0, 0, 0), New Point3d(32769, 6, 0))}
        Tin.Points = Enumerable.Range(0, 32770).Select(Function(I) New Point3d(I, I Mod 7, 0)).ToList
        Tin.Triangles = New List(Of TinSupport.TinTriangle) From {New TinSupport.TinTriangle With {.Id1 = 0, .Id2 = 32768, .Id3 = 32769}}
        Assert.True(Tin.Export(FilNam))
        Got = New TinFile
        Got.Import(FilNam)
        Assert.Equal({"0-32768-32769"}, Got.Triangles.Select(Function(T) T.Id1 & "-" & T.Id2 & "-" & T.Id3).ToArray)
    End Sub

    ' Carlson ADF set (big-endian): 4 points, elevation range 0-100, the second at 999 is skipped; triangles (1,3,4) and
    ' (1,2,3): the second uses the skipped point and is dropped, the first maps to points 0,1,2 and is stored reversed (2,1,0).
    <Fact>
    Public Sub TinFileAdfSkippedPointRemapsTriangles()
        TestHost.NewDrawing()
        Dim Dir As String = IO.Path.GetDirectoryName(TempName(".adf"))
        Dim BE = Function(B As Byte()) B.Reverse().ToArray
        Dim Put = Sub(Nam As String, Parts As IEnumerable(Of Byte())) IO.File.WriteAllBytes(IO.Path.Combine(Dir, Nam), Parts.SelectMany(Function(B) BE(B)).ToArray)
        Put("tdenv.adf", {BitConverter.GetBytes(4), BitConverter.GetBytes(2), BitConverter.GetBytes(0), BitConverter.GetBytes(0), BitConverter.GetBytes(0), BitConverter.GetBytes(0), BitConverter.GetBytes(0),
                          BitConverter.GetBytes(0.0F), BitConverter.GetBytes(100.0F), BitConverter.GetBytes(0), BitConverter.GetBytes(0.0), BitConverter.GetBytes(0.0), BitConverter.GetBytes(10.0), BitConverter.GetBytes(10.0)})
        Put("tnxy.adf", {0.0, 0.0, 10.0, 0.0, 10.0, 10.0, 0.0, 10.0}.Select(Function(V) BitConverter.GetBytes(V)))
        Put("tnz.adf", {10.0F, 999.0F, 20.0F, 30.0F}.Select(Function(V) BitConverter.GetBytes(V)))
        Put("tnod.adf", {1, 3, 4, 1, 2, 3}.Select(Function(V) BitConverter.GetBytes(V)))
        Dim Got As New TinFile
        Got.Import(IO.Path.Combine(Dir, "tnxy.adf"))
        Assert.Equal(3, Got.Points.Count)
        Assert.Equal({"2-1-0"}, Got.Triangles.Select(Function(T) T.Id1 & "-" & T.Id2 & "-" & T.Id3).ToArray)
    End Sub

    ' TriangleList.Volumes: pair 1 (same 50-unit footprint, raised 3) is 150 of fill; pair 2's footprints differ, so it
    ' counts as neither: fill stays 150 and its 50 units go to the no-change area. The flat base T(0, 0) against the same
    ' footprint with its third corner raised 10: primary surface area 50, secondary 50 x Sqrt(2) = 70.7107.
    <Fact>
    Public Sub TriangleVolumesMismatchedPairAddsNothing()
        Dim T = Function(X As Double, Z As Double) New TorneTix.Triangle(New Point3d(X, 0, Z), New Point3d(X + 10, 0, Z), New Point3d(X, 10, Z))
        Dim Res = TriangleList.Volumes(New List(Of TorneTix.Triangle) From {T(0, 0), T(20, 0)}, New List(Of TorneTix.Triangle) From {T(0, 3), T(50, 5)})
        Assert.Equal(150.0, Res.FilVol, 6)
        Assert.Equal(50.0, Res.NonAre, 6)
        Res = TriangleList.Volumes(New List(Of TorneTix.Triangle) From {T(0, 0)}, New List(Of TorneTix.Triangle) From {New TorneTix.Triangle(New Point3d(0, 0, 0), New Point3d(10, 0, 0), New Point3d(0, 10, 10))})
        Assert.Equal({50.0, 70.7107}, {Math.Round(Res.PriAre, 4), Math.Round(Res.SecAre, 4)})
    End Sub

    ' TriangleList.Maximized at 4 of the triangle (0,0,10) (10,0,10) (0,10,2): a copy at 4, 4, 2; the triangle given keeps 10.
    <Fact>
    Public Sub TriangleMaximizedCapsACopy()
        Dim Tri As New TorneTix.Triangle(New Point3d(0, 0, 10), New Point3d(10, 0, 10), New Point3d(0, 10, 2))
        Dim Cap As TorneTix.Triangle = Assert.Single(TriangleList.Maximized(New List(Of TorneTix.Triangle) From {Tri}, 4))
        Assert.Equal({4.0, 4.0, 2.0}, {Cap.PointA.Z, Cap.PointB.Z, Cap.PointC.Z})
        Assert.Equal(10.0, Tri.PointA.Z)
    End Sub

    ' TriangleList.WriteXML where the culture writes a decimal comma (de-DE): the corner X 1.5, Y 2.25, Z 3.75 is the point
    ' "2.25 1.5 3.75" (northing, easting, elevation).
    <Fact>
    Public Sub TriangleWriteXmlUsesDecimalPoint()
        TestHost.NewDrawing()
        Dim FilNam As String = TempName(".xml")
        Dim OldCul As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            TriangleList.WriteXML(New List(Of TorneTix.Triangle) From {New TorneTix.Triangle(New Point3d(1.5, 2.25, 3.75), New Point3d(10, 0, 0), New Point3d(0, 10, 0))}, FilNam)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = OldCul
        End Try
        Assert.Contains("<P id=""1"">2.25 1.5 3.75</P>", IO.File.ReadAllText(FilNam))
    End Sub

    ' SurMulDem: two DEM files, Separate: one grid surface per file; Combined: one TIN holding the file's nodes.
    <Fact>
    Public Sub SurMulDem_ImportsDemsSeparateAndCombined()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Fil1 As String = WriteAsc(TempName(".asc"))
        Dim Fil2 As String = IO.Path.Combine(IO.Path.GetDirectoryName(Fil1), "more.asc")
        IO.File.Copy(Fil1, Fil2)
        FormDriver.AnswerNextFileDialog(Fil1, Fil2)
        HostIO.Feed({"Separate"})
        SurCmdUtils.MultiDEM()
        Dim Surs As List(Of CivDb.Surface) = Surfaces(Doc.Database)
        Assert.Equal(2, Surs.Count)
        Assert.All(Surs, Sub(S) Assert.IsType(Of CivDb.GridSurface)(S))
        Assert.Equal(14.0, Surs(0).FindElevationAtXY(1007.5, 2007.5), 6)
        FormDriver.AnswerNextFileDialog(Fil1)
        HostIO.Feed({"Combined"})
        SurCmdUtils.MultiDEM()
        Surs = Surfaces(Doc.Database)
        Assert.Equal(3, Surs.Count)
        Dim Tin As CivDb.TinSurface = Surs.OfType(Of CivDb.TinSurface).Single
        Assert.Equal(6, Tin.Vertices.Count)
        Assert.Equal(12.0, Tin.FindElevationAtXY(1012.5, 2002.5), 6)
    End Sub

    ' SurPthAud: a grid surface from a DEM that has since moved into a folder under the drawing's: it is reported
    ' missing and its definition is pointed at the file found there; a DEM still in place is reported found.
    <Fact>
    Public Sub SurPthAud_FindsMovedDemFiles()
        TestHost.NewDrawing()
        Dim Fil1 As String = WriteAsc(TempName(".asc"))
        Dim DwgDir As String = IO.Path.GetDirectoryName(Fil1)
        Dim Doc As Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.AddDocument(New Database(True, False), IO.Path.Combine(DwgDir, "Site.dwg"))
        Dim Fil2 As String = WriteAsc(TempName(".asc"))
        Dim Moved As String = IO.Path.Combine(DwgDir, "dem", "moved.asc")
        Dim Gone As String = IO.Path.Combine(IO.Path.GetDirectoryName(Fil2), "moved.asc")
        IO.File.Copy(Fil2, Gone)
        Dim GridId As ObjectId
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            CivDb.GridSurface.CreateFromDEM(Doc.Database, Fil1)
            GridId = CivDb.GridSurface.CreateFromDEM(Doc.Database, Gone)
            Tr.Commit()
        End Using
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(Moved))
        IO.File.Move(Gone, Moved)
        SurCmdUtils.PathAudit()
        Dim Txt As String = TestHost.Output.ToString()
        Assert.Contains(Fil1 & " (Found)", Txt)
        Assert.Contains("Missing: " & Gone, Txt)
        Assert.Contains("Changed: " & Moved, Txt)
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Grd As CivDb.GridSurface = CType(Tr.GetObject(GridId, OpenMode.ForRead), CivDb.GridSurface)
            Assert.Equal(Moved, CType(Grd.DEMFilesDefinition.Item(0), CivDb.SurfaceOperationAddDEMFile).DEMFileName)
        End Using
    End Sub

    ' SurPntEdt: Boundary by a closed polyline round 10–60, Absolute 50: the four vertices inside are set to 50, the
    ' others keep their elevations.
    <Fact>
    Public Sub SurPntEdt_SetsVerticesInsideBoundary()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Id As ObjectId = MakeTin(Doc.Database, "EG", PlaneXyz(100, 25, 10, 0))
        Dim Bnd As ObjectId = AddPolyline(Doc.Database, 10, 10, 60, 10, 60, 60, 10, 60)
        HostIO.Feed({"Boundary", Hex(Bnd), "Absolute", "50"})
        SurCmdUtils.PointEdit()
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Sur As CivDb.TinSurface = CType(Tr.GetObject(Id, OpenMode.ForRead), CivDb.TinSurface)
            Dim High As List(Of Point3d) = Sur.Vertices.Cast(Of CivDb.TinSurfaceVertex).Select(Function(V) V.Location).Where(Function(P) P.Z > 10).ToList
            Assert.Equal(4, High.Count)
            Assert.All(High, Sub(P) Assert.Equal(50.0, P.Z, 6))
            Assert.All(High, Sub(P) Assert.InRange(P.X, 25, 50))
            Assert.Equal(10.0, Sur.FindElevationAtXY(75, 75), 6)
        End Using
    End Sub

    ' SurCnvSec: Tag: a mark point, station 100 and elevation 55.5: a station/elevation MText at the point.
    <Fact>
    Public Sub SurCnvSec_TagsSectionPoint()
        Dim Doc As Document = TestHost.NewDrawing()
        HostIO.Feed({"Tag", "10,20", "100", "55.5"})
        SurCmdUtils.SectToPlan()
        Dim Tag As MText = Assert.Single(ModelEntities(Of MText)(Doc.Database))
        Assert.Equal("100\P55.5", Tag.Contents)
        AssertNear(New Point3d(10, 20, 0), Tag.Location)
    End Sub

    ' SurCnvSec: Tag twice at interval 100, the first station typed as 250 over the offered 0, the second taken with
    ' Enter: the second default is the station entered plus the interval, so the tags read 250 and 350.
    <Fact>
    Public Sub SurCnvSec_NextTagStationFollowsTheStationEntered()
        Dim Doc As Document = TestHost.NewDrawing()
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", "SurCnvSec", "IntOpt", 100.0)
        HostIO.Feed({"Tag", "10,20", "250", "55.5", "30,20", "", ""})
        SurCmdUtils.SectToPlan()
        Assert.Equal({"250\P55.5", "350\P55.5"}, ModelEntities(Of MText)(Doc.Database).Select(Function(M) M.Contents).ToArray())
    End Sub

    ' SurConLab: Import of a .clc file with two label lines gives two contour label groups on the only surface; Export
    ' of all of them writes the same definition back.
    <Fact>
    Public Sub SurConLab_ImportsAndExportsContourLabels()
        Dim Doc As Document = TestHost.NewDrawing()
        MakeTin(Doc.Database, "EG", PlaneXyz(100, 50, 10, 0.1))
        Dim Clc As String = TempName(".clc")
        IO.File.WriteAllLines(Clc, {"Contour Label Definition", "1.0", "2", "2", "10,10", "90,10", "3", "10,50", "50,60", "90,50"})
        FormDriver.AnswerNextFileDialog(Clc)
        HostIO.Feed({"Import"})
        SurCmdUtils.ContourLabels()
        Assert.Contains("(2) of (2) Records Created.", TestHost.Output.ToString())
        Assert.Equal(2, ModelEntities(Of CivDb.SurfaceContourLabelGroup)(Doc.Database).Count)
        Dim Out As String = TempName(".clc")
        FormDriver.AnswerNextFileDialog(Out)
        HostIO.Feed({"Export", "ALL"})
        SurCmdUtils.ContourLabels()
        Assert.Equal(IO.File.ReadAllLines(Clc), IO.File.ReadAllLines(Out))
        ' The same file cut off inside its second group (3 points announced, 1 given): the first group is created and
        ' kept, the short one is counted but not created.
        Doc = TestHost.NewDrawing()
        MakeTin(Doc.Database, "EG", PlaneXyz(100, 50, 10, 0.1))
        IO.File.WriteAllLines(Clc, {"Contour Label Definition", "1.0", "2", "2", "10,10", "90,10", "3", "10,50"})
        FormDriver.AnswerNextFileDialog(Clc)
        HostIO.Feed({"Import"})
        SurCmdUtils.ContourLabels()
        Assert.Contains("(1) of (2) Records Created.", TestHost.Output.ToString())
        Assert.Single(ModelEntities(Of CivDb.SurfaceContourLabelGroup)(Doc.Database))
    End Sub

    ' SurElvLab: High: a spot elevation label at the surface's highest vertex.
    <Fact>
    Public Sub SurElvLab_LabelsHighPoint()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Id As ObjectId = MakeTin(Doc.Database, "EG", 0, 0, 10, 10, 0, 11, 10, 10, 12, 0, 10, 13, 5, 5, 17)
        HostIO.Feed({Hex(Id), "High"})
        SurCmdUtils.ElevLabels()
        Dim Lab As CivDb.SurfaceElevationLabel = Assert.Single(ModelEntities(Of CivDb.SurfaceElevationLabel)(Doc.Database))
        Assert.Equal(New Point2d(5, 5), Lab.Location)
        Assert.Equal(Id, Lab.FeatureId)
    End Sub

    ' SurElvLab: Import of an X,Y,Z file whose first line is the header "X,Y,Z": the header is skipped and the line
    ' 20,30,0 gives one spot label at 20,30 (the header's conversion threw and no label was made).
    <Fact>
    Public Sub SurElvLab_ImportSkipsTextHeader()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Id As ObjectId = MakeTin(Doc.Database, "EG", 0, 0, 10, 100, 0, 10, 100, 100, 10, 0, 100, 10)
        Dim Fil As String = TempName(".csv")
        IO.File.WriteAllLines(Fil, {"X,Y,Z", "20,30,0"})
        FormDriver.AnswerNextFileDialog(Fil)
        HostIO.Feed({Hex(Id), "Import"})
        SurCmdUtils.ElevLabels()
        Dim Lab As CivDb.SurfaceElevationLabel = Assert.Single(ModelEntities(Of CivDb.SurfaceElevationLabel)(Doc.Database))
        Assert.Equal(New Point2d(20, 30), Lab.Location)
    End Sub

    ' SurElvLab: Export to .csv where the culture writes a decimal comma: the label at 2.5,5 on a flat surface at 10 gives
    ' the line 2.5,5,10.
    <Fact>
    Public Sub SurElvLab_ExportUsesDecimalPoint()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Id As ObjectId = MakeTin(Doc.Database, "EG", 0, 0, 10, 100, 0, 10, 100, 100, 10, 0, 100, 10)
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            CivDb.SurfaceElevationLabel.Create(Id, New Point2d(2.5, 5))
            Tr.Commit()
        End Using
        Dim Fil As String = TempName(".csv")
        FormDriver.AnswerNextFileDialog(Fil)
        HostIO.Feed({Hex(Id), "Export", "ALL"})
        Dim OldCul As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            SurCmdUtils.ElevLabels()
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = OldCul
        End Try
        Assert.Equal({"2.5,5,10"}, IO.File.ReadAllLines(Fil))
    End Sub

    ' SurSlpLab: Add at two selected points (vertex interval): one slope label at each point.
    <Fact>
    Public Sub SurSlpLab_AddsSlopeLabelsAtObjects()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Id As ObjectId = MakeTin(Doc.Database, "EG", PlaneXyz(100, 50, 10, 0.1))
        Dim Pts As List(Of ObjectId) = AddPoints(Doc.Database, 20, 30, 0, 70, 40, 0)
        HostIO.Feed({Hex(Id), "Add", Hex(Pts(0)) & " " & Hex(Pts(1)), "0"})
        SurCmdUtils.SlopeLabels()
        Dim Labs As List(Of CivDb.SurfaceSlopeLabel) = ModelEntities(Of CivDb.SurfaceSlopeLabel)(Doc.Database)
        Assert.Equal(2, Labs.Count)
        Assert.Contains(New Point2d(20, 30), Labs.Select(Function(L) L.Location))
        Assert.Contains(New Point2d(70, 40), Labs.Select(Function(L) L.Location))
    End Sub

    ' SurSlpLab: Offset: a text picked as the linear object is refused and the line y = 50 from x 10 to 90 picked next is
    ' used; stations 0 to 80 at interval 40, offsets 10: a label pair at x 10, 50 and 90, at y 40 and 60 (the text was
    ' taken as a curve and the command threw).
    <Fact>
    Public Sub SurSlpLab_OffsetRefusesTextAsLinearObject()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Id As ObjectId = MakeTin(Doc.Database, "EG", PlaneXyz(100, 25, 10, 0.1))
        Dim Txt As New DBText With {.TextString = "A", .Position = New Point3d(50, 20, 0)}
        Dim TxtId As ObjectId = AddEntity(Doc.Database, Txt)
        Dim LinId As ObjectId = AddEntity(Doc.Database, New Line(New Point3d(10, 50, 0), New Point3d(90, 50, 0)))
        HostIO.Feed({Hex(Id), "Offset", Hex(TxtId), Hex(LinId), "0", "80", "40", "10", "10"})
        SurCmdUtils.SlopeLabels()
        Dim Labs As List(Of CivDb.SurfaceSlopeLabel) = ModelEntities(Of CivDb.SurfaceSlopeLabel)(Doc.Database)
        Assert.Equal({"10,40", "10,60", "50,40", "50,60", "90,40", "90,60"}, Labs.Select(Function(L) Math.Round(L.Location.X, 6) & "," & Math.Round(L.Location.Y, 6)).OrderBy(Function(T) T).ToArray())
    End Sub

    ' SurSlpLab: Offset along the same line with 0 typed at the distance interval: 0 is refused and 40 typed next gives
    ' the three label pairs (a zero step never advanced and the command hung).
    <Fact>
    Public Sub SurSlpLab_OffsetRefusesZeroInterval()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Id As ObjectId = MakeTin(Doc.Database, "EG", PlaneXyz(100, 25, 10, 0.1))
        Dim LinId As ObjectId = AddEntity(Doc.Database, New Line(New Point3d(10, 50, 0), New Point3d(90, 50, 0)))
        HostIO.Feed({Hex(Id), "Offset", Hex(LinId), "0", "80", "0", "40", "10", "10"})
        SurCmdUtils.SlopeLabels()
        Assert.Equal(6, ModelEntities(Of CivDb.SurfaceSlopeLabel)(Doc.Database).Count)
    End Sub

    ' SurFacCmd: Elevation / Elevate by 5 on all 3D faces: every corner 5 higher.
    <Fact>
    Public Sub SurFacCmd_ElevatesFaces()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Id As ObjectId = AddEntity(Doc.Database, New Face(New Point3d(0, 0, 1), New Point3d(10, 0, 2), New Point3d(10, 10, 3), New Point3d(0, 10, 4), True, True, True, True))
        HostIO.Feed({"Elevation", "ALL", "Elevate", "5"})
        SurCmdUtils.FaceCmds()
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Fce As Face = CType(Tr.GetObject(Id, OpenMode.ForRead), Face)
            For I As Short = 0 To 3
                Assert.Equal(I + 6.0, Fce.GetVertexAt(I).Z, 6)
            Next
        End Using
    End Sub

    ' SurFacCmd: Merge on triangle A (0,0 10,0 0,10), B (10,0 10,10 0,10) sharing A's edge 10,0-0,10 and C (0,0 0,10
    ' -10,5) sharing A's edge 0,0-0,10: A takes in B and becomes the square (area 100), B is erased, C stays (area 50).
    <Fact>
    Public Sub SurFacCmd_MergeJoinsATriangleWithOneNeighbour()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Tri As Func(Of Double(), Face) = Function(P) New Face(New Point3d(P(0), P(1), 0), New Point3d(P(2), P(3), 0), New Point3d(P(4), P(5), 0), New Point3d(P(4), P(5), 0), True, True, True, True)
        Dim A As ObjectId = AddEntity(Doc.Database, Tri({0, 0, 10, 0, 0, 10}))
        AddEntity(Doc.Database, Tri({10, 0, 10, 10, 0, 10}))
        Dim C As ObjectId = AddEntity(Doc.Database, Tri({0, 0, 0, 10, -10, 5}))
        HostIO.Feed({"Merge", "ALL"})
        SurCmdUtils.FaceCmds()
        Dim Fcs As List(Of Face) = ModelEntities(Of Face)(Doc.Database)
        Assert.Equal({A, C}, Fcs.Select(Function(F) F.ObjectId).ToArray())
        Dim Sq As Face = Fcs(0)
        Assert.Equal({New Point3d(0, 0, 0), New Point3d(10, 0, 0), New Point3d(10, 10, 0), New Point3d(0, 10, 0)}, Enumerable.Range(0, 4).Select(Function(I) Sq.GetVertexAt(CShort(I))).ToArray())
        Assert.Equal(New Point3d(-10, 5, 0), Fcs(1).GetVertexAt(2))
    End Sub

    ' SurFacCmd: Restore on the three 3D lines of the triangle (0,0,1) (10,0,2) (0,10,3) with DELOBJ 3 (delete all
    ' defining geometry): one 3D face through the three corners, and the lines erased.
    <Fact>
    Public Sub SurFacCmd_RestoreErasesTheLinesAtDelobj3()
        Dim Doc As Document = TestHost.NewDrawing()
        AddEntity(Doc.Database, New Line(New Point3d(0, 0, 1), New Point3d(10, 0, 2)))
        AddEntity(Doc.Database, New Line(New Point3d(10, 0, 2), New Point3d(0, 10, 3)))
        AddEntity(Doc.Database, New Line(New Point3d(0, 10, 3), New Point3d(0, 0, 1)))
        Autodesk.AutoCAD.ApplicationServices.Application.SetSystemVariable("DELOBJ", 3)
        HostIO.Feed({"Restore", "ALL"})
        SurCmdUtils.FaceCmds()
        Dim Fce As Face = Assert.Single(ModelEntities(Of Face)(Doc.Database))
        Dim Vts As Point3d() = Enumerable.Range(0, 4).Select(Function(I) Fce.GetVertexAt(CShort(I))).ToArray()
        Assert.Contains(New Point3d(0, 0, 1), Vts) : Assert.Contains(New Point3d(10, 0, 2), Vts) : Assert.Contains(New Point3d(0, 10, 3), Vts)
        Assert.Empty(ModelEntities(Of Line)(Doc.Database))
    End Sub

    ' SurValFil: the valley z = 100 + |x - 50|/2 + y/10 and a centerline 3D polyline (50,0,105)-(50,100,115) 5 above its
    ' floor, interval 25: at each plan station 0, 25 … 100 a level line across the valley between its walls, from
    ' (40, s, 105 + s/10) to (60, s, 105 + s/10).
    <Fact>
    Public Sub SurValFil_DrawsCrossLinesAtThePlanStations()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Xyz As New List(Of Double)
        For X As Double = 0 To 100 Step 10
            For Y As Double = 0 To 100 Step 10
                Xyz.AddRange({X, Y, 100 + Math.Abs(X - 50) / 2 + Y / 10})
            Next
        Next
        MakeTin(Doc.Database, "EG", Xyz.ToArray)
        Dim Cl As ObjectId = AddEntity(Doc.Database, New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection({New Point3d(50, 0, 105), New Point3d(50, 100, 115)}), False))
        HostIO.Feed({Hex(Cl), "25"})
        SurCmdUtils.ValleyFill()
        Dim Lns As List(Of Line) = ModelEntities(Of Line)(Doc.Database)
        Assert.Equal({0.0, 25, 50, 75, 100}, Lns.Select(Function(L) Math.Round(L.StartPoint.Y, 6)).OrderBy(Function(Y) Y).ToArray())
        For Each Ln As Line In Lns
            Assert.Equal(40.0, Math.Min(Ln.StartPoint.X, Ln.EndPoint.X), 6)
            Assert.Equal(60.0, Math.Max(Ln.StartPoint.X, Ln.EndPoint.X), 6)
            Assert.Equal(105 + Ln.StartPoint.Y / 10, Ln.StartPoint.Z, 6)
        Next
    End Sub

    ' dsmw_maketin: (dsmw_maketin '("data.asc") "LISPTIN" p1 p2) with a window round the upper row of the grid file:
    ' T, and a TIN named LISPTIN holding the three nodes inside the window.
    <Fact>
    Public Sub DsmwMakeTin_MakesTinFromFilePointsInWindow()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim FilNam As String = WriteAsc(TempName(".asc"))
        Dim OldDir As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = IO.Path.GetDirectoryName(FilNam)
        Dim Res As ResultBuffer
        Try
            Res = AppCommand.dsmw_makesurface(New ResultBuffer(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin), New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, "data.asc"),
                New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd), New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, "LISPTIN"),
                New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Point3d, New Point3d(1000, 2005, 0)), New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Point3d, New Point3d(1020, 2010, 0))))
        Finally
            Environment.CurrentDirectory = OldDir
        End Try
        Assert.Equal(CInt(Autodesk.AutoCAD.Runtime.LispDataType.T_atom), CInt(Res.AsArray(0).TypeCode))
        Dim Sur As CivDb.TinSurface = CType(Assert.Single(Surfaces(Doc.Database)), CivDb.TinSurface)
        Assert.Equal("LISPTIN", Sur.Name)
        Assert.Equal(3, Sur.Vertices.Count)
        Assert.All(Sur.Vertices.Cast(Of CivDb.TinSurfaceVertex), Sub(V) Assert.Equal(2007.5, V.Location.Y, 6))
    End Sub

#End Region

#Region "Lidar commands (2)"

    ' SurLidCnv: a .las file picked: a .laz beside it with the same points and classes.
    <Fact>
    Public Sub SurLidCnv_ConvertsLasToLaz()
        TestHost.NewDrawing()
        Dim Fil1 As String = WriteLas(TempName(".las"), 1, 2, 3, 2, 4, 5, 6, 6)
        FormDriver.AnswerNextFileDialog(Fil1)
        SurLidarUtils.ConvertFiles()
        Dim Laz As String = IO.Path.ChangeExtension(Fil1, ".laz")
        Dim Pts As List(Of Point3d) = ReadLas(Laz)
        Assert.Equal(2, Pts.Count)
        AssertNear(New Point3d(4, 5, 6), Pts(1))
        Using LidRdr As New LidarReader
            LidRdr.Open(Laz)
            Assert.Equal({2, 6}, LidRdr.AllPointClass.ToArray)
        End Using
    End Sub

    ' SurLidCnv: a coloured .pts scan picked: the .laz beside it keeps classes 2 and 6 and colours 200/100/50 and 10/20/30.
    <Fact>
    Public Sub SurLidCnv_KeepsColoursOfPtsScan()
        TestHost.NewDrawing()
        Dim Pts As String = TempName(".pts")
        IO.File.WriteAllLines(Pts, {"2", "1 2 3 2 200 100 50", "4 5 6 6 10 20 30"})
        FormDriver.AnswerNextFileDialog(Pts)
        SurLidarUtils.ConvertFiles()
        Using LidRdr As New LidarReader
            Assert.True(LidRdr.Open(IO.Path.ChangeExtension(Pts, ".laz")), TestHost.Output.ToString())
            Dim Got As New List(Of String)
            For I As Integer = 1 To 2
                LidRdr.GetPoint()
                Got.Add(LidRdr.Classification & " " & LidRdr.Color.R & "/" & LidRdr.Color.G & "/" & LidRdr.Color.B)
            Next
            Assert.Equal({"2 200/100/50", "6 10/20/30"}, Got.ToArray)
        End Using
    End Sub

    ' SurLidCrp: a file and a closed square picked: the " (Cropped)" copy keeps only the points inside the square.
    <Fact>
    Public Sub SurLidCrp_CropsToBoundary()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Fil1 As String = WriteLas(TempName(".las"), 5, 5, 1, 2, 15, 5, 2, 2, 8, 9, 3, 6)
        Dim Bnd As ObjectId = AddPolyline(Doc.Database, 0, 0, 10, 0, 10, 10, 0, 10)
        FormDriver.AnswerNextFileDialog(Fil1)
        HostIO.Feed({Hex(Bnd)})
        SurLidarUtils.CropBoundary()
        Dim Pts As List(Of Point3d) = ReadLas(DotNetSupp.GenSystem.FileNameAppended(Fil1, " (Cropped)", ".laz"))
        Assert.Equal(2, Pts.Count)
        AssertNear(New Point3d(5, 5, 1), Pts(0))
        AssertNear(New Point3d(8, 9, 3), Pts(1))
    End Sub

    ' SurLidCrp: the circle r 10 round 0,0 drawn as two half circles of bulge +1 (10,0 to -10,0 and back): the points 0,9
    ' and 0,-9 inside are kept, 20,0 outside is dropped.
    <Fact>
    Public Sub SurLidCrp_CropsToHalfCirclesOfBulgeOne()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Fil1 As String = WriteLas(TempName(".las"), 0, 9, 1, 2, 20, 0, 2, 2, 0, -9, 3, 2)
        Dim Bnd As ObjectId = AddPolyline(Doc.Database, 10, 0, -10, 0)
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Pl As Polyline = CType(Tr.GetObject(Bnd, OpenMode.ForWrite), Polyline)
            Pl.SetBulgeAt(0, 1) : Pl.SetBulgeAt(1, 1) : Tr.Commit()
        End Using
        FormDriver.AnswerNextFileDialog(Fil1)
        HostIO.Feed({Hex(Bnd)})
        SurLidarUtils.CropBoundary()
        Dim Pts As List(Of Point3d) = ReadLas(DotNetSupp.GenSystem.FileNameAppended(Fil1, " (Cropped)", ".laz"))
        Assert.Equal(2, Pts.Count)
        AssertNear(New Point3d(0, 9, 1), Pts(0))
        AssertNear(New Point3d(0, -9, 3), Pts(1))
    End Sub

    ' SurLidCol: a file and a red image over 0–10 picked: the " (Colored)" copy has the point over the image red,
    ' the point off it keeps its colour.
    <Fact>
    Public Sub SurLidCol_ColorsPointsFromImage()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Png As String = TempName(".png")
        Using Bmp As New Drawing.Bitmap(4, 4)
            Using G As Drawing.Graphics = Drawing.Graphics.FromImage(Bmp)
                G.Clear(Drawing.Color.Red)
            End Using
            Bmp.Save(Png, Drawing.Imaging.ImageFormat.Png)
        End Using
        Dim ImgId As ObjectId
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Def As RasterImageDef = SupExtDatabase.ImageLoad(Doc.Database, Png)
            Dim Img As New RasterImage
            Img.ImageDefId = Def.ObjectId
            Img.Orientation = New CoordinateSystem3d(Point3d.Origin, New Vector3d(10, 0, 0), New Vector3d(0, 10, 0))
            ImgId = SupExtDatabase.ModelSpace(Doc.Database, OpenMode.ForWrite).AppendEntity(Img)
            Tr.AddNewlyCreatedDBObject(Img, True)
            Img.AssociateRasterDef(Def)
            Tr.Commit()
        End Using
        Dim Fil1 As String = WriteLas(TempName(".las"), 5, 5, 1, 2, 50, 50, 2, 2)
        FormDriver.AnswerNextFileDialog(Fil1)
        HostIO.Feed({Hex(ImgId)})
        SurLidarUtils.ColorByImage()
        Using LidRdr As New LidarReader
            Assert.True(LidRdr.Open(DotNetSupp.GenSystem.FileNameAppended(Fil1, " (Colored)", ".laz")))
            LidRdr.GetPoint()
            Assert.Equal(Drawing.Color.Red.ToArgb, LidRdr.Color.ToArgb)
            LidRdr.GetPoint()
            Assert.NotEqual(Drawing.Color.Red.ToArgb, LidRdr.Color.ToArgb)
        End Using
    End Sub

    ' SurLidExt: Spots / Nearest at 100.01,200.01 then Enter, then eXit: a geo marker at the nearest class-2 point
    ' (the class-6 point there is passed over) labelled with its elevation, and the index cached beside the file.
    <Fact>
    Public Sub SurLidExt_MarksNearestSpot()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Fil1 As String = WriteLas(TempName(".las"), 100, 200, 5, 2, 110, 210, 6, 2, 100.01, 200.01, 9, 6)
        FormDriver.AnswerNextFileDialog(Fil1)
        HostIO.Feed({"Spots", "Nearest", "100.01,200.01", "", "eXit"})
        SurLidarUtils.ExtractOpts()
        Assert.True(IO.File.Exists(IO.Path.ChangeExtension(Fil1, ".tmp")))
        Dim Mrk As GeoPositionMarker = Assert.Single(ModelEntities(Of GeoPositionMarker)(Doc.Database))
        AssertNear(New Point3d(100, 200, 5), Mrk.Position)
        Assert.Equal("5.000", Mrk.MText.Contents)
    End Sub

    ' SurLidPad: ground (class 2) points on a 10-unit grid over 0–40 with none at the centre 20,20, where a building
    ' (class 6) point stands; minimum length 15 and area 100: the triangles with a side over 15 span the gap, and
    ' their union is drawn as one closed outline, the 200-unit diamond between the gap's neighbours.
    <Fact>
    Public Sub SurLidPad_DrawsPadOutline()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim XyzC As New List(Of Double)
        For X As Double = 0 To 40 Step 10
            For Y As Double = 0 To 40 Step 10
                If X = 20 AndAlso Y = 20 Then XyzC.AddRange({X, Y, 15, 6}) Else XyzC.AddRange({X, Y, 10, 2})
            Next
        Next
        Dim Fil1 As String = WriteLas(TempName(".las"), XyzC.ToArray)
        FormDriver.AnswerNextFileDialog(Fil1)
        HostIO.Feed({"15", "100"})
        SurLidarUtils.BuildingPads()
        Dim Pl As Polyline = Assert.Single(ModelEntities(Of Polyline)(Doc.Database))
        Assert.True(Pl.Closed)
        Assert.Equal(200.0, Pl.Area, 3)
        Dim Ext As Extents3d = Pl.GeometricExtents
        AssertNear(New Point3d(10, 10, 0), New Point3d(Ext.MinPoint.X, Ext.MinPoint.Y, 0))
        AssertNear(New Point3d(30, 30, 0), New Point3d(Ext.MaxPoint.X, Ext.MaxPoint.Y, 0))
    End Sub

    ' SurLidPlt: warning answered Yes, class 2 and a window round 0–10: one DBPoint per class-2 point inside.
    <Fact>
    Public Sub SurLidPlt_PlotsClassPointsInWindow()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Fil1 As String = WriteLas(TempName(".las"), 1, 2, 3, 2, 4, 5, 6, 6, 7, 8, 9, 2, 50, 50, 1, 2)
        FormDriver.AnswerNextMessageBox(DialogResult.Yes)
        FormDriver.AnswerNextFileDialog(Fil1)
        HostIO.Feed({"2", "0,0", "10,10"})
        SurLidarUtils.PlotPoints()
        Dim Pts As List(Of DBPoint) = ModelEntities(Of DBPoint)(Doc.Database)
        Assert.Equal(2, Pts.Count)
        AssertNear(New Point3d(1, 2, 3), Pts(0).Position)
        AssertNear(New Point3d(7, 8, 9), Pts(1).Position)
    End Sub

    ' SurLidPrj: a point at 117 W 34 N picked in LL84 and sent to UTM84-11N: the copy holds easting 500000 and
    ' northing 3762155.978.
    <Fact>
    Public Sub SurLidPrj_ReprojectsFile()
        TestHost.NewDrawing()
        Dim Fil1 As String = WriteLas(TempName(".las"), -117, 34, 10, 2)
        FormDriver.AnswerNextFileDialog(Fil1)
        HostIO.Feed({"LL84", "UTM84-11N"})
        SurLidarUtils.ProjectTo()
        Dim Target As String = IO.Path.GetDirectoryName(Fil1) & "\" & IO.Path.GetFileNameWithoutExtension(Fil1) & " (UTM84-11N).laz"
        Dim Pts As List(Of Point3d) = ReadLas(Target)
        AssertNear(New Point3d(500000, 3762155.978, 10), Assert.Single(Pts), 0.01)
    End Sub

#End Region

#Region "EPA SWMM dialogs"

    ''' <summary>A table section of a SWMM input file: header, dashes by the column widths, rows, blank line.</summary>
    Private Shared Function SwmmTable(ByVal Section As String, ByVal Widths As Integer(), ByVal Header As String(), ParamArray Rows As String()()) As String
        Dim Sb As New Text.StringBuilder
        Sb.AppendLine(Section)
        Sb.AppendLine(";;" & String.Join(" ", Header.Select(Function(H, I) H.PadRight(Widths(I)))))
        Sb.AppendLine(";;" & String.Join(" ", Widths.Select(Function(W) New String("-"c, W))))
        For Each Row As String() In Rows
            Sb.AppendLine(String.Join(" ", Row.Select(Function(V, I) V.PadRight(Widths(I) + 2))))
        Next
        Sb.AppendLine()
        Return Sb.ToString
    End Function

    ''' <summary>A SWMM input file: subcatchment S1 (outlet J1, area 5) with its polygon 0–100, junctions J1 at 100,200
    ''' and J2 at 500,200, J3 at 300,400, conduit C1 from J1 to J2.</summary>
    Private Shared Function WriteSwmm(ByVal FilNam As String) As String
        Dim Inp As String = "[TITLE]" & vbLf & vbLf &
            SwmmTable("[SUBCATCHMENTS]", {14, 16, 16, 8}, {"Name", "Rain Gage", "Outlet", "Area"}, {"S1", "RG1", "J1", "5"}) &
            SwmmTable("[JUNCTIONS]", {14, 10}, {"Name", "Elevation"}, {"J1", "100"}, {"J2", "95"}, {"J3", "97"}) &
            SwmmTable("[CONDUITS]", {14, 16, 16, 10}, {"Name", "From Node", "To Node", "Length"}, {"C1", "J1", "J2", "400"}) &
            SwmmTable("[COORDINATES]", {14, 18, 18}, {"Node", "X-Coord", "Y-Coord"}, {"J1", "100.000", "200.000"}, {"J2", "500.000", "200.000"}, {"J3", "300.000", "400.000"}) &
            SwmmTable("[POLYGONS]", {14, 18, 18}, {"Subcatchment", "X-Coord", "Y-Coord"}, {"S1", "0", "0"}, {"S1", "100", "0"}, {"S1", "100", "100"}, {"S1", "0", "100"})
        IO.File.WriteAllText(FilNam, Inp.Replace(vbCrLf, vbLf))
        Return FilNam
    End Function

    ' EpaSwmImp: an input file opened in the dialog and Accept: the subcatchment's outline on layer Polygons with its
    ' name/area label, the three nodes as geo markers on EPA-SWMM-COORDINATES, and conduit C1 drawn from J1 to J2.
    <Fact>
    Public Sub EpaSwmImp_DrawsCatchmentsNodesAndConduits()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Inp As String = WriteSwmm(TempName(".inp"))
        FormDriver.OnNextDialog(Sub(F)
                                    FormDriver.AnswerNextFileDialog(Inp)
                                    Ctl(Of Button)(F, "FilSel").PerformClick()
                                    Ctl(Of Button)(F, "Accept").PerformClick()
                                End Sub)
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New EpaSwmmImport())
        Dim Pls As List(Of Polyline) = ModelEntities(Of Polyline)(Doc.Database)
        Dim Gon As Polyline = Pls.Single(Function(P) P.Closed AndAlso P.Layer = "Polygons" AndAlso P.NumberOfVertices = 4)
        Assert.Equal(10000.0, Gon.Area, 6)
        Dim Con As Polyline = Pls.Single(Function(P) P.Layer = "EPA-SWMM-CONDUITS")
        AssertNear(New Point3d(100, 200, 0), Con.StartPoint)
        AssertNear(New Point3d(500, 200, 0), Con.EndPoint)
        Dim Mrks As List(Of GeoPositionMarker) = ModelEntities(Of GeoPositionMarker)(Doc.Database)
        Assert.Equal(3, Mrks.Count)
        Assert.All(Mrks, Sub(M) Assert.Equal("EPA-SWMM-COORDINATES", M.Layer))
        Dim Txts As List(Of String) = ModelEntities(Of MText)(Doc.Database).Select(Function(M) M.Contents).ToList
        Assert.Contains("C1", Txts)
        Assert.Contains(Txts, Function(T) T.StartsWith("S1") AndAlso T.Contains("5"))
    End Sub

    ' EpaSwmSur: the input file's coordinates fill the grid (name, northing, easting); the report's Node Depth Summary
    ' gives each node its elevation (columns 52–58); Accept with surface only: a TIN through the three nodes.
    <Fact>
    Public Sub EpaSwmSur_MakesSurfaceFromNodeElevations()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Inp As String = WriteSwmm(TempName(".inp"))
        Dim Rpt As String = IO.Path.ChangeExtension(Inp, ".rpt")
        Dim Row = Function(Nam As String, Elv As String) ("  " & Nam).PadRight(52) & Elv.PadLeft(7) & "     0  01:00"
        IO.File.WriteAllText(Rpt, String.Join(vbLf, {"", "  EPA STORM WATER MANAGEMENT MODEL", "", "  ******************", "  Node Depth Summary", "  ******************", "",
            "  ---------------------------------------------------------------------", "  Node                 Type       Depth    Depth      HGL   Occurrence",
            "  ---------------------------------------------------------------------", Row("J1", "101.500"), Row("J2", "96.000"), Row("J3", "98.250"), "", ""}))
        FormDriver.OnNextDialog(Sub(F)
                                    FormDriver.AnswerNextFileDialog(Inp)
                                    Ctl(Of Button)(F, "InpSel").PerformClick()
                                    FormDriver.AnswerNextFileDialog(Rpt)
                                    Ctl(Of Button)(F, "RepSel").PerformClick()
                                    Dim Sec As ComboBox = Ctl(Of ComboBox)(F, "SecLst")
                                    Sec.SelectedIndex = Sec.Items.IndexOf("Node Depth Summary")
                                    Ctl(Of Button)(F, "CalElv").PerformClick()
                                    Dim Grd As DataGridView = Ctl(Of DataGridView)(F, "PntGrd")
                                    Assert.Equal(3, Grd.RowCount)
                                    Assert.Equal("101.500", CStr(Grd.Item(3, 0).Value))
                                    Ctl(Of CheckBox)(F, "GenPts").Checked = False
                                    Ctl(Of CheckBox)(F, "GenSur").Checked = True
                                    Ctl(Of TextBox)(F, "SurNam").Text = "SWMM"
                                    Ctl(Of Button)(F, "Accept").PerformClick()
                                End Sub)
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New EpaSwmmSurface())
        Dim Sur As CivDb.TinSurface = CType(Assert.Single(Surfaces(Doc.Database)), CivDb.TinSurface)
        Assert.Equal("SWMM", Sur.Name)
        Assert.Equal(3, Sur.Vertices.Count)
        Assert.Equal(101.5, Sur.FindElevationAtXY(100, 200), 6)
        Assert.Equal(98.25, Sur.FindElevationAtXY(300, 400), 6)
    End Sub

#End Region

#Region "Catchment report"

    ' SurCatRep with one catchment (from a drawing file, as the host's catchment tools left it: "Basin A", described
    ' "North lot", a 300 x 290.4 boundary at elevation 100 and a flow path from (60,80,120) down to (0,0,100)): the report
    ' lists it with its area (87120 = 2 acres), boundary point count (the four corners and the closing point again), flow path
    ' lengths (plan 100, 3D 101.980) and description, at the report's default three decimals.
    <Fact>
    Public Sub SurCatRep_ReportsOneCatchment()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Fil As String = TempName(".dwg")
        Doc.Database.SaveAs(Fil, DwgVersion.Current)
        Dim Spc As String = SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database).Handle.ToString()
        Dim Lns As New List(Of String)(IO.File.ReadAllLines(Fil))
        Lns.Insert(Lns.FindIndex(Function(L) L.StartsWith("OBJECT " & Spc & " ")) + 1, "  Entities[] = 100")
        Lns.AddRange({"OBJECT 100 Autodesk.Civil.DatabaseServices.Catchment " & Spc, "  Name = ""Basin A""", "  Description = ""North lot""",
                      "  Boundary[] = 0,0,100", "  Boundary[] = 300,0,100", "  Boundary[] = 300,290.4,100", "  Boundary[] = 0,290.4,100",
                      "  FlowPath[] = 60,80,120", "  FlowPath[] = 0,0,100"})
        IO.File.WriteAllLines(Fil, Lns)
        Dim Db As New Database(False, True)
        Db.ReadDwgFile(Fil, IO.FileShare.Read, True, "")
        Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.AddDocument(Db, "Catchments.dwg")
        FormDriver.Clear()
        Dim HtmFil As String = IO.Path.GetTempPath + "tempfile.htm"
        Dim Names As String() = {"CatAreAcr:", "CatBndCnt:", "CatFloFlt:", "CatFloSlp:"}
        FormDriver.OnNextDialog(Sub(F As Form)
                                    Dim Grd As DataGridView = Ctl(Of DataGridView)(F, "FldGrd")
                                    Dim Rows As List(Of DataGridViewRow) = Grd.Rows.Cast(Of DataGridViewRow).Where(Function(R) Names.Contains(CStr(R.Cells(0).Value))).ToList()
                                    Rows.ForEach(Sub(R) R.Cells(1).Value = True)
                                    CType(Ctl(Of ToolStrip)(F, "ParBar").Items("CatGen"), ToolStripButton).PerformClick()
                                    Rows.ForEach(Sub(R) R.Cells(1).Value = False)
                                End Sub)
        CommandRunner.Execute("SurCatRep")
        Dim Out As String = TestHost.Output.ToString()
        Assert.Contains("DS> Evaluating (1) Objects ... Done.", Out)
        Assert.DoesNotContain("Error in", Out)
        Dim Htm As String = IO.File.ReadAllText(HtmFil)
        Dim Cells As List(Of String) = Htm.Split({"<td"}, StringSplitOptions.None).Skip(1).Select(Function(C) Text.RegularExpressions.Regex.Replace(C.Substring(C.IndexOf(">"c) + 1), "<[^>]*>|&nbsp;", "").Trim()).ToList()
        Dim Row As List(Of String) = Cells.SkipWhile(Function(C) C <> "Basin A").ToList()
        Assert.Equal({"Basin A", "87120.000", "2.000", "5", "100.000", "101.980", "North lot"}, Row.Take(7).ToArray())
        ' a second catchment named "Basin A" too (a 30 x 30 half square, 450, flow path 10 long, flat) and both flow lengths
        ' headed "Len": both are listed and reported (with area and description, checked by default), the second header as "Len (2)"
        Lns.Insert(Lns.IndexOf("  Entities[] = 100") + 1, "  Entities[] = 101")
        Lns.AddRange({"OBJECT 101 Autodesk.Civil.DatabaseServices.Catchment " & Spc, "  Name = ""Basin A""", "  Boundary[] = 0,0,100",
                      "  Boundary[] = 30,0,100", "  Boundary[] = 30,30,100", "  FlowPath[] = 10,0,100", "  FlowPath[] = 0,0,100"})
        IO.File.WriteAllLines(Fil, Lns)
        Db = New Database(False, True)
        Db.ReadDwgFile(Fil, IO.FileShare.Read, True, "")
        Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.AddDocument(Db, "Catchments2.dwg")
        FormDriver.Clear()
        Dim Listed As String = ""
        FormDriver.OnNextDialog(Sub(F As Form)
                                    Listed = String.Join("|", Ctl(Of ListBox)(F, "CatLst").Items.Cast(Of String))
                                    Dim Grd As DataGridView = Ctl(Of DataGridView)(F, "FldGrd")
                                    Dim Rows As List(Of DataGridViewRow) = Grd.Rows.Cast(Of DataGridViewRow).Where(Function(R) {"CatFloFlt:", "CatFloSlp:"}.Contains(CStr(R.Cells(0).Value))).ToList()
                                    Dim Hdrs As List(Of Object) = Rows.Select(Function(R) R.Cells(2).Value).ToList()
                                    Rows.ForEach(Sub(R) R.Cells(1).Value = True)
                                    Rows.ForEach(Sub(R) R.Cells(2).Value = "Len")
                                    CType(Ctl(Of ToolStrip)(F, "ParBar").Items("CatGen"), ToolStripButton).PerformClick()
                                    Rows.ForEach(Sub(R) R.Cells(1).Value = False)
                                    For Idx As Integer = 0 To Rows.Count - 1 : Rows(Idx).Cells(2).Value = Hdrs(Idx) : Next
                                End Sub)
        CommandRunner.Execute("SurCatRep")
        Assert.Equal("Basin A|Basin A (2)", Listed)
        Htm = IO.File.ReadAllText(HtmFil)
        Assert.Contains("&nbsp;Len&nbsp;(2)&nbsp;", Htm)
        Cells = Htm.Split({"<td"}, StringSplitOptions.None).Skip(1).Select(Function(C) Text.RegularExpressions.Regex.Replace(C.Substring(C.IndexOf(">"c) + 1), "<[^>]*>|&nbsp;", "").Trim()).ToList()
        Row = Cells.SkipWhile(Function(C) C <> "Basin A").ToList()
        Assert.Equal({"Basin A", "87120.000", "100.000", "101.980", "North lot", "Basin A", "450.000", "10.000", "10.000", ""}, Row.Take(10).ToArray())
    End Sub

#End Region

#Region "Rules and error paths (2)"

    ' SurTrmBnd: a boundary of fewer than three points (a line) is refused with a message and no surface is made.
    <Fact>
    Public Sub SurTrmBnd_NeedsThreePointBoundary()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Id As ObjectId = MakeTin(Doc.Database, "EG", PlaneXyz(100, 50, 10, 0))
        Dim Lin As ObjectId = AddEntity(Doc.Database, New Line(New Point3d(10, 10, 0), New Point3d(60, 60, 0)))
        HostIO.Feed({Hex(Id), Hex(Lin), "0"})
        SurCmdUtils.TrimBounds()
        Assert.Contains("DS> Requires 3 or more points!", TestHost.Output.ToString())
        Assert.Single(Surfaces(Doc.Database))
    End Sub

    ' SurDrwMes: Enter at the label option draws the mesh without labels.
    <Fact>
    Public Sub SurDrwMes_EnterDrawsNoLabels()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Id As ObjectId = MakeTin(Doc.Database, "EG", PlaneXyz(100, 25, 10, 0.1))
        HostIO.Feed({Hex(Id), "50", "0,0", "100,100", ""})
        SurCmdUtils.DrawMesh()
        Assert.Single(ModelEntities(Of SubDMesh)(Doc.Database))
        Assert.Empty(ModelEntities(Of MText)(Doc.Database))
    End Sub

    ' SurConLab: an import file without the definition header creates nothing.
    <Fact>
    Public Sub SurConLab_ImportNeedsDefinitionHeader()
        Dim Doc As Document = TestHost.NewDrawing()
        MakeTin(Doc.Database, "EG", PlaneXyz(100, 50, 10, 0.1))
        Dim Clc As String = TempName(".clc")
        IO.File.WriteAllLines(Clc, {"Something Else", "1.0", "1", "2", "10,10", "90,10"})
        FormDriver.AnswerNextFileDialog(Clc)
        HostIO.Feed({"Import"})
        SurCmdUtils.ContourLabels()
        Assert.Contains("(0) of (0) Records Created.", TestHost.Output.ToString())
        Assert.Empty(ModelEntities(Of CivDb.SurfaceContourLabelGroup)(Doc.Database))
    End Sub

    ' dsmw_maketin: a path that does not exist is dropped; with no file left the function returns nil and makes nothing.
    <Fact>
    Public Sub DsmwMakeTin_MissingFileGivesNil()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Res As ResultBuffer = AppCommand.dsmw_makesurface(New ResultBuffer(New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin), New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, "no-such-file.asc"),
            New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd), New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, "LISPTIN"),
            New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Point3d, New Point3d(0, 0, 0)), New TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Point3d, New Point3d(10, 10, 0))))
        Assert.Equal(CInt(Autodesk.AutoCAD.Runtime.LispDataType.Nil), CInt(Res.AsArray(0).TypeCode))
        Assert.Empty(Surfaces(Doc.Database))
    End Sub

    ' SurLidExt: the index built on the first run is cached beside the file and loaded on the next.
    <Fact>
    Public Sub SurLidExt_ReusesCachedIndex()
        TestHost.NewDrawing()
        Dim Fil1 As String = WriteLas(TempName(".las"), 100, 200, 5, 2, 110, 210, 6, 2)
        FormDriver.AnswerNextFileDialog(Fil1)
        HostIO.Feed({"eXit"})
        SurLidarUtils.ExtractOpts()
        Assert.Contains("Building Data Index", TestHost.Output.ToString())
        TestHost.NewDrawing()
        FormDriver.AnswerNextFileDialog(Fil1)
        HostIO.Feed({"eXit"})
        SurLidarUtils.ExtractOpts()
        Assert.Contains("Loading Cached Data", TestHost.Output.ToString())
        Assert.DoesNotContain("Building Data Index", TestHost.Output.ToString())
    End Sub

    ' EpaSwmSur: Accept with fewer than three points refuses with a message and makes no surface.
    <Fact>
    Public Sub EpaSwmSur_NeedsThreePoints()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Msg As String = Nothing
        FormDriver.OnNextDialog(Sub(F)
                                    FormDriver.AnswerNextMessageBox(DialogResult.OK)
                                    Ctl(Of Button)(F, "Accept").Enabled = True
                                    Ctl(Of Button)(F, "Accept").PerformClick()
                                    Msg = TestHost.Output.ToString()
                                    F.Close()
                                End Sub)
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New EpaSwmmSurface())
        Assert.Contains("Insuffient Number of Points", Msg)
        Assert.Empty(Surfaces(Doc.Database))
    End Sub

#End Region

#Region "Spill point, ground lidar, split solid"

    ' SurPndSpl: a bowl (z = 10 + r²/1250 on a 25-unit grid, rim low point 12 at the edge midpoints), window round it,
    ' Enter at the centre prompt: one group of red closed outlines, the centre marker round (50,50) and the spill
    ' contour just under the rim, and the final elevation reported.
    <Fact>
    Public Sub SurPndSpl_DrawsSpillContourGroup()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Old As Object() = {"ConInt", "PrjDis", "DenVal", "ShoRep"}.Select(Function(K) DotNetSupp.GenRegistry.RegGetValue("C3DTools", "SurPndSpl", K, Nothing)).ToArray()
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", "SurPndSpl", "ConInt", 0.5)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", "SurPndSpl", "ShoRep", False)
        Dim Xyz As New List(Of Double)
        For X As Integer = 0 To 100 Step 25
            For Y As Integer = 0 To 100 Step 25
                Xyz.AddRange({X, Y, 10 + ((X - 50) ^ 2 + (Y - 50) ^ 2) / 1250})
            Next
        Next
        MakeTin(Doc.Database, "POND", Xyz.ToArray())
        HostIO.Feed({"0,0", "100,100", ""})
        Try
            SurCmdUtils.SpillPoint()
        Finally
            For I As Integer = 0 To 3
                If Old(I) IsNot Nothing Then DotNetSupp.GenRegistry.RegPutValue("C3DTools", "SurPndSpl", {"ConInt", "PrjDis", "DenVal", "ShoRep"}(I), Old(I))
            Next
        End Try
        Dim Txt As String = TestHost.Output.ToString()
        Dim FinElv As Double = CDbl(Text.RegularExpressions.Regex.Match(Txt, "Final Elevation: ([0-9.]+)").Groups(1).Value)
        Assert.InRange(FinElv, 11.9, 12.0)
        Dim Key As String = Text.RegularExpressions.Regex.Match(Txt, "PolyContour Group: (\S+)").Groups(1).Value
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Dic As DBDictionary = CType(Tr.GetObject(Doc.Database.GroupDictionaryId, OpenMode.ForRead), DBDictionary)
            Dim Grp As Group = CType(Tr.GetObject(Dic.GetAt("DSCG_" & Key), OpenMode.ForRead), Group)
            Dim Pls As List(Of Polyline) = SupExtGroup.ObjectIds(Grp).Select(Function(I) CType(Tr.GetObject(I, OpenMode.ForRead), Polyline)).ToList()
            Assert.True(Pls.Count >= 3)
            Assert.All(Pls, Sub(P) Assert.True(P.Closed AndAlso P.ColorIndex = 1))
            Dim Mrk As Polyline = Pls(0)
            Assert.Equal(4, Mrk.NumberOfVertices)
            Assert.Equal(50.0, Mrk.GetPoint2dAt(0).X, 6)
            Assert.Equal(50.01, Mrk.GetPoint2dAt(0).Y, 6)
            Dim Spl As Polyline = Pls.Last()
            Assert.Equal(FinElv, Spl.Elevation, 2)
            ' the spill contour runs close to the rim: its extents nearly the whole window
            Assert.True(Spl.GeometricExtents.MaxPoint.X - Spl.GeometricExtents.MinPoint.X > 90)
        End Using
    End Sub

    ' SurLidGnd: drawing in UTM 11N, flat web terrain of 100.5 m (terrain tiles from the elevation responder started as the
    ' README says, terrain file at 100.5 over -118..-116, 33..35), three lidar points
    ' 0.2 above, 3.5 above and 1.5 below it, no buildings, tolerance 1: the grounded copy holds the first and the
    ' last, as class 2.
    <Fact>
    Public Sub SurLidGnd_WritesGroundOnlyCopy()
        Dim Doc As Document = TestHost.NewDrawing()
        Project.DwgCodeSet("UTM84-11N")
        Const N As Double = 3762155.978
        Dim OldFol As Object = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "AppGenSet", "WebFol", Nothing)
        Dim OldTol As Object = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "SurLidGnd", "ElvTol", Nothing)
        Dim WebFol As String = IO.Path.GetDirectoryName(TempName(".png"))
        MapDefault.GenWebFol = WebFol
        Dim FilNam As String = WriteLas(TempName(".las"), 500005, N + 5, 100.7, 1, 500010, N + 10, 104.0, 1, 500015, N + 15, 99.0, 5)
        FormDriver.AnswerNextFileDialog(FilNam)
        HostIO.Feed({"", "1"})
        Dim Rsp As New Responder("WebElev", "TORNETIX_WEBELEV", Responder.Terrain(-118, 33, 2, 2, 2, Function(Lon As Double, Lat As Double) 100.5))
        Try
            SurLidarUtils.ClassGround()
        Finally
            Rsp.Dispose()
            If OldFol IsNot Nothing Then DotNetSupp.GenRegistry.RegPutValue("C3DTools", "AppGenSet", "WebFol", OldFol)
            If OldTol IsNot Nothing Then DotNetSupp.GenRegistry.RegPutValue("C3DTools", "SurLidGnd", "ElvTol", OldTol)
        End Try
        Assert.Contains(Rsp.Requests, Function(R) R.Contains("/terrarium/15/"))
        Assert.Contains("Ground: 2, Other: 1", TestHost.Output.ToString())
        Dim OutFil As String = IO.Path.Combine(IO.Path.GetDirectoryName(FilNam), "data (Grounded).laz")
        Dim Pts As List(Of Point3d) = ReadLas(OutFil)
        Assert.Equal(2, Pts.Count)
        AssertNear(New Point3d(500005, N + 5, 100.7), Pts(0))
        AssertNear(New Point3d(500015, N + 15, 99.0), Pts(1))
        Using LidRdr As New LidarReader
            LidRdr.Open(OutFil)
            LidRdr.GetPoint()
            Assert.Equal(2, CInt(LidRdr.Classification))
        End Using
        ' no temporary reference surface is left in the drawing
        Assert.Empty(Surfaces(Doc.Database))
    End Sub

    ' SurSolSpl: a 10 × 10 × 10 box centred on the origin, split at the default (mid-height 0): its top and bottom
    ' faces become two TIN surfaces through Civil 3D's LandXML import (the ActiveX application and release the host
    ' sets up at start), at z 5 and -5, named by one key -TOP / -BOT, each reported Created.
    <Fact>
    Public Sub SurSolSpl_MakesTopAndBottomSurfaces()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Box As New Solid3d
        Box.CreateBox(10, 10, 10)
        Dim Id As ObjectId = AddEntity(Doc.Database, Box)
        HostIO.Feed({Hex(Id), ""})
        SurCmdUtils.SplitSolid()
        Dim Surs As List(Of CivDb.Surface) = Surfaces(Doc.Database)
        Assert.Equal(2, Surs.Count)
        Dim Top As CivDb.TinSurface = CType(Assert.Single(Surs.Where(Function(S) S.Name.EndsWith("-TOP"))), CivDb.TinSurface)
        Dim Bot As CivDb.TinSurface = CType(Assert.Single(Surs.Where(Function(S) S.Name.EndsWith("-BOT"))), CivDb.TinSurface)
        Assert.Equal(Top.Name.Replace("-TOP", ""), Bot.Name.Replace("-BOT", ""))
        Assert.Contains("DS> Top Surface [" & Top.Name & "] Created", TestHost.Output.ToString())
        Assert.Contains("DS> Bottom Surface [" & Bot.Name & "] Created", TestHost.Output.ToString())
        Assert.Equal(5, Top.Vertices.Count)
        Assert.All(Top.Vertices.Cast(Of CivDb.TinSurfaceVertex), Sub(V) Assert.Equal(5.0, V.Location.Z, 4))
        Assert.All(Bot.Vertices.Cast(Of CivDb.TinSurfaceVertex), Sub(V) Assert.Equal(-5.0, V.Location.Z, 4))
        Assert.Equal(10.0, Top.GetGeneralProperties().MaximumCoordinateX - Top.GetGeneralProperties().MinimumCoordinateX, 4)
    End Sub

#End Region

End Class
