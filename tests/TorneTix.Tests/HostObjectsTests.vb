Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.StandIn
Imports TorneTix
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>
''' Jobs that rest on what the host's objects keep and do: survey points read from a drawing, lidar files written when
''' compression is asked for, anonymous blocks made one after another, and tables sent from a grid.
''' Commands are called behind the licence check.
''' </summary>
Public Class HostObjectsTests

    Private Shared Function TempName(ByVal Ext As String) As String
        Dim Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "tt-hob-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(Dir)
        Return IO.Path.Combine(Dir, "data" & Ext)
    End Function

    Private Shared Function ModelEntities(Of T As Entity)(ByVal Db As Database) As List(Of T)
        Using Tr As Transaction = Db.TransactionManager.StartTransaction()
            Dim Ms As BlockTableRecord = CType(Tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Db), OpenMode.ForRead), BlockTableRecord)
            Return Ms.Cast(Of ObjectId)().Select(Function(Id) TryCast(Tr.GetObject(Id, OpenMode.ForRead), T)).Where(Function(E) E IsNot Nothing).ToList()
        End Using
    End Function

    ' PntRemSvy: a drawing file holding COGO point 7 (10,20,30 "MH", marked a survey point, as the survey database leaves it),
    ' ALL selected: the point is replaced by a plain point with the same number, place, description and id; 1 converted.
    <Fact>
    Public Sub PntRemSvy_ReplacesSurveyPoint()
        Dim Src As Document = TestHost.NewDrawing()
        Dim Id As ObjectId
        Using T As Transaction = Src.Database.TransactionManager.StartTransaction()
            Id = CivilApplication.ActiveDocument.CogoPoints.Add(New Point3d(10, 20, 30), "MH", False)
            CType(T.GetObject(Id, OpenMode.ForWrite), CogoPoint).PointNumber = 7
            T.Commit()
        End Using
        Dim Fil As String = TempName(".dwg")
        Src.Database.SaveAs(Fil, DwgVersion.Current)
        IO.File.WriteAllText(Fil, IO.File.ReadAllText(Fil).Replace("  SurveyPoint = False", "  SurveyPoint = True"))
        TestHost.NewDrawing("ALL")
        Dim Db As New Database(False, True)
        Db.ReadDwgFile(Fil, IO.FileShare.Read, True, "")
        Dim Doc As Document = AcApp.DocumentManager.AddDocument(Db, "Survey.dwg")
        Assert.True(Assert.Single(ModelEntities(Of CogoPoint)(Db)).IsSurveyPoint)
        PntCmdUtils.UnlockSurvey()
        Assert.Contains("DS> Converted 1, Unlocked 0 Points", TestHost.Output.ToString())
        Dim Pnt As CogoPoint = Assert.Single(ModelEntities(Of CogoPoint)(Db))
        Assert.False(Pnt.IsSurveyPoint)
        Assert.Equal(7UI, Pnt.PointNumber)
        Assert.Equal(New Point3d(10, 20, 30), Pnt.Location)
        Assert.Equal("MH", Pnt.RawDescription)
        Assert.Equal(Id.Handle, Pnt.ObjectId.Handle)
    End Sub

    ' SurLidCnv: a .xyz cloud of three points picked: a .laz beside it (the records written plain), which reads back with
    ' those three points.
    <Fact>
    Public Sub SurLidCnv_ConvertsXyzCloud()
        TestHost.NewDrawing()
        Dim Xyz As String = TempName(".xyz")
        IO.File.WriteAllLines(Xyz, {"1000.25,2000.5,10.75", "1010,2005.25,12.5", "1020.5,2010.75,15.25"})
        FormDriver.AnswerNextFileDialog(Xyz)
        SurLidarUtils.ConvertFiles()
        Using LidRdr As New LidarReader
            Assert.True(LidRdr.Open(IO.Path.ChangeExtension(Xyz, ".laz")), TestHost.Output.ToString())
            Assert.Equal({"1000.25,2000.5,10.75", "1010,2005.25,12.5", "1020.5,2010.75,15.25"},
                         LidRdr.AllPointCoords.Select(Function(P) String.Format(Globalization.CultureInfo.InvariantCulture, "{0:0.###},{1:0.###},{2:0.###}", P.X, P.Y, P.Z)).OrderBy(Function(S) S).ToArray())
        End Using
    End Sub

    ' ImgGeoIns: two photos tagged 34 N 117 W and 34.01 N 117 W at scale 1 in UTM 11N: two multileaders, each with its own
    ' block holding its photo, at 500000,3762155.978 and (0.01 degree of meridian arc at 34 N, 1109.22 m, times 0.9996)
    ' 500000,3763264.76.
    <Fact>
    Public Sub ImgGeoIns_InsertsTwoPhotos()
        Dim Doc As Document = TestHost.NewDrawing("1")
        Project.DwgCodeSet("UTM84-11N")
        Dim Dir As String = IO.Path.GetDirectoryName(TempName(""))
        Dim Fil1 As String = ImagesTests.GeoJpeg(IO.Path.Combine(Dir, "one.jpg"), 34, -117)
        Dim Fil2 As String = ImagesTests.GeoJpeg(IO.Path.Combine(Dir, "two.jpg"), 34.01, -117)
        FormDriver.AnswerNextFileDialog(Fil1, Fil2)
        ImgCmdUtils.GeoInsert()
        Dim Ldrs As List(Of MLeader) = ModelEntities(Of MLeader)(Doc.Database).OrderBy(Function(L) L.GetFirstVertex(0).Y).ToList()
        Assert.Equal(2, Ldrs.Count)
        Assert.Equal({500000.0, 500000.0}, Ldrs.Select(Function(L) Math.Round(L.GetFirstVertex(0).X, 2)).ToArray())
        Assert.Equal(3762155.978, Ldrs(0).GetFirstVertex(0).Y, 1)
        Assert.Equal(3763264.76, Ldrs(1).GetFirstVertex(0).Y, 1)
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Photos As String() = Ldrs.Select(Function(L) CType(Tr.GetObject(CType(Tr.GetObject(CType(Tr.GetObject(L.BlockContentId, OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId)().Single(), OpenMode.ForRead), RasterImage).ImageDefId, OpenMode.ForRead), RasterImageDef).SourceFileName).ToArray()
            Assert.Equal({Fil1, Fil2}, Photos)
        End Using
        Assert.NotEqual(Ldrs(0).BlockContentId, Ldrs(1).BlockContentId)
    End Sub

    ' PntDwgImp's "send to table" button (TbrTbl) on a drawing of points 1 and 2, corner picked at 100,200: a table there of
    ' four rows (title, header, the two points) by three columns, holding the grid's headers and values.
    <Fact>
    Public Sub PntDwgImp_SendsGridToTable()
        Dim Src As Document = TestHost.NewDrawing()
        Using T As Transaction = Src.Database.TransactionManager.StartTransaction()
            CivilApplication.ActiveDocument.CogoPoints.Add(New Point3d(10, 20, 1), "MH", False)
            CivilApplication.ActiveDocument.CogoPoints.Add(New Point3d(30, 40, 2), "TR", False)
            T.Commit()
        End Using
        Dim Fil As String = TempName(".dwg")
        Src.Database.SaveAs(Fil, DwgVersion.Current)
        Dim Doc As Document = TestHost.NewDrawing("100,200")
        FormDriver.OnNextDialog(Sub(F As Form)
                                    Dim Dlg As PntDwgImport = CType(F, PntDwgImport)
                                    FormDriver.AnswerNextFileDialog(Fil)
                                    Dlg.DwgSel.PerformClick()
                                    Dlg.TbrTbl.PerformClick()
                                    Dlg.Close()
                                End Sub)
        Using Dlg As New PntDwgImport()
            AcApp.ShowModalDialog(Dlg)
        End Using
        Dim Tbl As Table = Assert.Single(ModelEntities(Of Table)(Doc.Database))
        Assert.Equal(New Point3d(100, 200, 0), Tbl.Position)
        Assert.Equal(4, Tbl.Rows.Count)
        Assert.Equal(3, Tbl.Columns.Count)
        Dim Got As String() = Enumerable.Range(1, 3).Select(Function(R) String.Join("|", Enumerable.Range(0, 3).Select(Function(C) Tbl.Cells(R, C).TextString))).ToArray()
        Assert.Equal({"*|Number|Name", "True|1|", "True|2|"}, Got)
    End Sub

End Class
