Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.StandIn
Imports TorneTix
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Inv = System.Globalization.CultureInfo

''' <summary>
''' The Images area: world-file images (insert, tile outlines, world files written, reduced copies), geotagged photos
''' (placed as photo leaders or symbols, positions written back), the link preview and thumbnail palettes, tiles and WMS
''' maps from the local map server, and layouts plotted to images. Commands are called behind the licence check.
''' </summary>
Public Class ImagesTests

#Region "Helpers"

    Private Shared Function Ctl(Of T)(ByVal Frm As Object, ByVal Name As String) As T
        Dim Prp As PropertyInfo = Frm.GetType().GetProperty(Name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
        Return CType(Prp.GetValue(Frm), T)
    End Function

    Private Shared Sub Click(ByVal Frm As Object, ByVal Name As String)
        Dim Itm As Object = Ctl(Of Object)(Frm, Name)
        If TypeOf Itm Is ToolStripItem Then CType(Itm, ToolStripItem).PerformClick() Else CType(Itm, Button).PerformClick()
    End Sub

    Friend Shared Function NewFolder() As String
        Dim Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "tt-img-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(Dir)
        Return Dir
    End Function

    ''' <summary>A plain PNG of W x H pixels, with a world file (.pgw) when World is given.</summary>
    Private Shared Function Png(ByVal FilNam As String, ByVal W As Integer, ByVal H As Integer, ParamArray World As Double()) As String
        Using Bmp As New Bitmap(W, H)
            Using G As Graphics = Graphics.FromImage(Bmp) : G.Clear(Color.SteelBlue) : End Using
            Bmp.Save(FilNam, Imaging.ImageFormat.Png)
        End Using
        If World.Length = 6 Then IO.File.WriteAllLines(IO.Path.ChangeExtension(FilNam, ".pgw"), World.Select(Function(V) V.ToString(Inv.InvariantCulture)))
        Return FilNam
    End Function

    ''' <summary>A JPEG carrying an EXIF GPS block (latitude, longitude in degrees, south/west negative; image direction in whole degrees when given), as a camera writes it.</summary>
    Friend Shared Function GeoJpeg(ByVal FilNam As String, ByVal Lat As Double, ByVal Lon As Double, Optional ByVal ImgDir As Integer = -1) As String
        Using Bmp As New Bitmap(40, 30)
            Using G As Graphics = Graphics.FromImage(Bmp) : G.Clear(Color.Olive) : End Using
            Bmp.Save(FilNam, Imaging.ImageFormat.Jpeg)
        End Using
        Dim T As New List(Of Byte)
        Dim W16 As Action(Of Integer) = Sub(V) T.AddRange({CByte(V And &HFF), CByte((V >> 8) And &HFF)})
        Dim W32 As Action(Of Long) = Sub(V) T.AddRange(BitConverter.GetBytes(CUInt(V)))
        T.AddRange({&H49, &H49, &H2A, 0}) : W32(8)
        W16(1) : W16(&H8825) : W16(4) : W32(1) : W32(26) : W32(0)
        Dim EntCnt As Integer = If(ImgDir < 0, 4, 5)
        Dim DatOff As Integer = 26 + 2 + EntCnt * 12 + 4
        W16(EntCnt)
        W16(1) : W16(2) : W32(2) : T.AddRange({CByte(AscW(If(Lat < 0, "S", "N"))), 0, 0, 0})
        W16(2) : W16(5) : W32(3) : W32(DatOff)
        W16(3) : W16(2) : W32(2) : T.AddRange({CByte(AscW(If(Lon < 0, "W", "E"))), 0, 0, 0})
        W16(4) : W16(5) : W32(3) : W32(DatOff + 24)
        If ImgDir >= 0 Then W16(17) : W16(5) : W32(1) : W32(DatOff + 48)
        W32(0)
        For Each Deg As Double In {Math.Abs(Lat), Math.Abs(Lon)}
            Dim D As Integer = CInt(Math.Truncate(Deg)), M As Double = (Deg - D) * 60
            W32(D) : W32(1) : W32(CInt(Math.Truncate(M))) : W32(1) : W32(CLng(Math.Round((M - Math.Truncate(M)) * 60 * 10000))) : W32(10000)
        Next
        If ImgDir >= 0 Then W32(ImgDir) : W32(1)
        Dim App1 As New List(Of Byte)({&HFF, &HE1})
        Dim Len As Integer = 2 + 6 + T.Count
        App1.AddRange({CByte(Len >> 8), CByte(Len And &HFF)})
        App1.AddRange(System.Text.Encoding.ASCII.GetBytes("Exif")) : App1.AddRange({0, 0}) : App1.AddRange(T)
        Dim Jpg As Byte() = IO.File.ReadAllBytes(FilNam)
        IO.File.WriteAllBytes(FilNam, Jpg.Take(2).Concat(App1).Concat(Jpg.Skip(2)).ToArray())
        Return FilNam
    End Function

    ''' <summary>A fresh drawing in UTM 11N: 34 N on the central meridian 117 W lies at 500000, 3762155.978.</summary>
    Private Shared Function UtmDrawing(ParamArray Lines As String()) As Document
        Dim Doc As Document = TestHost.NewDrawing(Lines)
        Project.DwgCodeSet("UTM84-11N")
        Return Doc
    End Function
    Private Const NorthAt34 As Double = 3762155.978

    Friend Shared Function ModelEntities(Of T As Entity)(ByVal Db As Database) As List(Of T)
        Dim Res As New List(Of T)
        Using Tr As Transaction = Db.TransactionManager.StartTransaction
            Dim Ms As BlockTableRecord = Tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Db), OpenMode.ForRead)
            For Each Id As ObjectId In Ms
                Dim Ent As T = TryCast(Tr.GetObject(Id, OpenMode.ForRead), T)
                If Ent IsNot Nothing Then Res.Add(Ent)
            Next
            Tr.Commit()
        End Using
        Return Res
    End Function

    Friend Shared Function AddEntity(ByVal Db As Database, ByVal Ent As Entity) As ObjectId
        Using Tr As Transaction = Db.TransactionManager.StartTransaction
            Dim Ms As BlockTableRecord = Tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Db), OpenMode.ForWrite)
            Dim Id As ObjectId = Ms.AppendEntity(Ent)
            Tr.AddNewlyCreatedDBObject(Ent, True)
            Tr.Commit()
            Return Id
        End Using
    End Function

    ''' <summary>A circle of radius 5 at X,Y hyperlinked to the file.</summary>
    Private Shared Function LinkedCircle(ByVal Db As Database, ByVal X As Double, ByVal Y As Double, ByVal FilNam As String) As ObjectId
        Dim Cir As New Circle(New Point3d(X, Y, 0), Vector3d.ZAxis, 5)
        Dim Id As ObjectId = AddEntity(Db, Cir)
        Using Tr As Transaction = Db.TransactionManager.StartTransaction
            Dim Ent As Entity = Tr.GetObject(Id, OpenMode.ForWrite)
            Dim Lnk As New HyperLink With {.Name = FilNam}
            Ent.Hyperlinks.Add(Lnk)
            Tr.Commit()
        End Using
        Return Id
    End Function

    Private Shared Function Box(ByVal Pts As IEnumerable(Of Point3d)) As String
        Return String.Format(Inv.InvariantCulture, "{0:0.###},{1:0.###}-{2:0.###},{3:0.###}", Pts.Min(Function(P) P.X), Pts.Min(Function(P) P.Y), Pts.Max(Function(P) P.X), Pts.Max(Function(P) P.Y))
    End Function

    Private Shared Function Corners(ByVal Img As RasterImage) As List(Of Point3d)
        Return Img.GetVertices().Cast(Of Point3d).ToList()
    End Function

#End Region

#Region "Jobs"

    ' ImgWldCmd Insert: a 20 x 10 PNG with a world file of 0.5 units a pixel, upper-left pixel centre 1000.25,1999.75, is placed over 1000,1995-1010,2000.
    <Fact>
    Public Sub WorldCommandInsertsGeoReferencedImages()
        Dim Doc As Document = TestHost.NewDrawing("Insert")
        Dim FilNam As String = Png(IO.Path.Combine(NewFolder(), "ortho.png"), 20, 10, 0.5, 0, 0, -0.5, 1000.25, 1999.75)
        FormDriver.AnswerNextFileDialog(FilNam)
        ImgCmdUtils.WorldCommand()
        Dim Imgs As List(Of RasterImage) = ModelEntities(Of RasterImage)(Doc.Database)
        Assert.Single(Imgs)
        Assert.Equal("1000,1995-1010,2000", Box(Corners(Imgs(0))))
        Assert.Contains("Total of (1) images inserted", TestHost.Output.ToString())
    End Sub

    ' ImgWldCmd Tiles: the same image drawn as its outline (a closed red polyline) with its name at the middle.
    <Fact>
    Public Sub WorldCommandDrawsTileOutlines()
        Dim Doc As Document = TestHost.NewDrawing("Tiles")
        Dim FilNam As String = Png(IO.Path.Combine(NewFolder(), "tile7.png"), 20, 10, 0.5, 0, 0, -0.5, 1000.25, 1999.75)
        FormDriver.AnswerNextFileDialog(FilNam)
        ImgCmdUtils.WorldCommand()
        Dim Pl As Polyline = Assert.Single(ModelEntities(Of Polyline)(Doc.Database))
        Assert.True(Pl.Closed)
        Assert.Equal(1, Pl.ColorIndex)
        Assert.Equal("1000,1995-1010,2000", Box(Enumerable.Range(0, Pl.NumberOfVertices).Select(Function(I) Pl.GetPoint3dAt(I))))
        Dim Txt As MText = Assert.Single(ModelEntities(Of MText)(Doc.Database))
        Assert.Equal("tile7", Txt.Contents)
        Assert.Equal(1005.0, Txt.Location.X, 6)
        Assert.Equal(1997.5, Txt.Location.Y, 6)
    End Sub

    ' ImgWldCmd Make: an image placed in the drawing gets its world file written beside it, read back to the same place.
    <Fact>
    Public Sub WorldCommandMakeWritesWorldFiles()
        Dim Doc As Document = TestHost.NewDrawing("Insert")
        Dim FilNam As String = Png(IO.Path.Combine(NewFolder(), "ortho.png"), 20, 10, 0.5, 0, 0, -0.5, 1000.25, 1999.75)
        FormDriver.AnswerNextFileDialog(FilNam)
        ImgCmdUtils.WorldCommand()
        Dim WldFil As String = IO.Path.ChangeExtension(FilNam, ".pgw")
        IO.File.Delete(WldFil)
        HostIO.Feed({"Make", "ALL"})
        ImgCmdUtils.WorldCommand()
        Assert.True(IO.File.Exists(WldFil))
        Dim Wld As Double() = IO.File.ReadAllLines(WldFil).Where(Function(L) L.Trim.Length > 0).Select(Function(L) Double.Parse(L, Inv.InvariantCulture)).ToArray()
        Assert.Equal(6, Wld.Length)
        Assert.Contains("Total of (1) world files created", TestHost.Output.ToString())
        ' the file written places the image where it was
        HostIO.Feed({"Tiles"})
        FormDriver.AnswerNextFileDialog(FilNam)
        ImgCmdUtils.WorldCommand()
        Dim Pl As Polyline = Assert.Single(ModelEntities(Of Polyline)(Doc.Database))
        Assert.Equal("1000,1995-1010,2000", Box(Enumerable.Range(0, Pl.NumberOfVertices).Select(Function(I) Pl.GetPoint3dAt(I))))
    End Sub

    ' ImgChgRes: at 50 percent the 20 x 10 image is copied as "ortho (50%).png" of 10 x 5 pixels, the image repointed to it and kept the same size on the drawing.
    <Fact>
    Public Sub ResolutionWritesAReducedCopy()
        Dim Doc As Document = TestHost.NewDrawing("Insert")
        Dim FilNam As String = Png(IO.Path.Combine(NewFolder(), "ortho.png"), 20, 10, 0.5, 0, 0, -0.5, 1000.25, 1999.75)
        FormDriver.AnswerNextFileDialog(FilNam)
        ImgCmdUtils.WorldCommand()
        HostIO.Feed({"ALL", "50"})
        ImgCmdUtils.Resolution()
        Dim NewFil As String = IO.Path.Combine(IO.Path.GetDirectoryName(FilNam), "ortho (50%).png")
        Assert.True(IO.File.Exists(NewFil), TestHost.Output.ToString())
        Using Bmp As New Bitmap(NewFil)
            Assert.Equal(New Size(10, 5), Bmp.Size)
        End Using
        Dim Img As RasterImage = Assert.Single(ModelEntities(Of RasterImage)(Doc.Database))
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
            Dim Def As RasterImageDef = Tr.GetObject(Img.ImageDefId, OpenMode.ForRead)
            Assert.Equal(IO.Path.GetFullPath(NewFil), IO.Path.GetFullPath(Def.SourceFileName.Replace("\", "/")))
        End Using
        Assert.Equal("1000,1995-1010,2000", Box(Corners(Img)))
    End Sub

    ' ImgGeoIns: a photo tagged 34 N 117 W at scale 2 becomes a multileader pointing at 500000,3762155.978 with the photo as its block.
    <Fact>
    Public Sub GeoInsertPlacesPhotoLeaders()
        Dim Doc As Document = UtmDrawing("2")
        Dim FilNam As String = GeoJpeg(IO.Path.Combine(NewFolder(), "site.jpg"), 34, -117)
        FormDriver.AnswerNextFileDialog(FilNam)
        ImgCmdUtils.GeoInsert()
        Dim Ldr As MLeader = Assert.Single(ModelEntities(Of MLeader)(Doc.Database))
        Dim Pnt As Point3d = Ldr.GetFirstVertex(0)
        Assert.Equal(500000.0, Pnt.X, 2)
        Assert.Equal(NorthAt34, Pnt.Y, 1)
        Assert.Equal(ContentType.BlockContent, Ldr.ContentType)
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
            Dim Blk As BlockTableRecord = Tr.GetObject(Ldr.BlockContentId, OpenMode.ForRead)
            Dim Img As RasterImage = Tr.GetObject(Blk.Cast(Of ObjectId).Single(), OpenMode.ForRead)
            Dim Def As RasterImageDef = Tr.GetObject(Img.ImageDefId, OpenMode.ForRead)
            Assert.Equal(FilNam, Def.SourceFileName)
        End Using
    End Sub

    ' ImgSymPlc: the same photo gives a GpsCamera symbol at its position on layer ImgSymbols, hyperlinked to the photo.
    <Fact>
    Public Sub SymbolsPlacedAtPhotoPositions()
        Dim Doc As Document = UtmDrawing()
        Dim FilNam As String = GeoJpeg(IO.Path.Combine(NewFolder(), "site.jpg"), 34, -117)
        FormDriver.OnNextDialog(Sub(F)
                                    Ctl(Of ListBox)(F, "ImgLst").Items.Add(FilNam)
                                    Ctl(Of ComboBox)(F, "SymBlk").Text = "GpsCamera"
                                    Ctl(Of TextBox)(F, "SymSiz").Text = "2"
                                    Click(F, "Accept")
                                End Sub)
        AcApp.ShowModalDialog(New ImgSymbols())
        Dim Ref As BlockReference = Assert.Single(ModelEntities(Of BlockReference)(Doc.Database))
        Assert.Equal(500000.0, Ref.Position.X, 2)
        Assert.Equal(NorthAt34, Ref.Position.Y, 1)
        Assert.Equal("ImgSymbols", Ref.Layer)
        Assert.Equal(2.0, Ref.ScaleFactors.X, 6)
        Assert.Equal(FilNam, Ref.Hyperlinks(0).Name)
        Assert.Contains("Total of (1) image symbols placed", TestHost.Output.ToString())
    End Sub

    ' ImgGpsUpd: a camera block linked to a photo (taken at 33 N 118 W) and moved to 100 m east, 200 m north of 34 N 117 W
    ' (UTM 11N), 50 high, turned to azimuth 45, writes its position back into the photo, the original kept as a backup
    ' first. By hand: 200 m north at 34 N is 200 / (0.9996 x 6355385 m a radian) = 6.4936 s, 100 m east is
    ' 100 / (0.9996 x 6384823 m x cos 34.0018) = 3.8984 s; so 34 0' 6.49" N, 116 59' 56.10" W (seconds kept to 0.01),
    ' altitude 50 above sea level, image direction 45, datum WGS-84, version 2.2.0.0; the photo read back carries them.
    <Fact>
    Public Sub GpsUpdateRewritesLinkedPhotos()
        Dim Doc As Document = UtmDrawing()
        Dim Dir As String = NewFolder()
        Dim FilNam As String = GeoJpeg(IO.Path.Combine(Dir, "site.jpg"), 33, -118)
        Dim Ref As New BlockReference(New Point3d(500100, NorthAt34 + 200, 50), ObjectId.Null) With {.Rotation = Math.PI / 4}
        Dim Id As ObjectId = AddEntity(Doc.Database, Ref)
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
            CType(Tr.GetObject(Id, OpenMode.ForWrite), Entity).Hyperlinks.Add(New HyperLink With {.Name = FilNam})
            Tr.Commit()
        End Using
        HostIO.Feed({"ALL"})
        ImgCmdUtils.GpsUpdate()
        Assert.Contains("Total of (1) Images Updated", TestHost.Output.ToString())
        Assert.True(IO.Directory.GetFiles(Dir).Length >= 2, "a backup beside the photo")
        Using Bmp As New Bitmap(FilNam)
            Assert.Equal(New Size(40, 30), Bmp.Size)
            Dim Tag As Func(Of Integer, Imaging.PropertyItem) = Function(TagId) Bmp.PropertyItems.Single(Function(P) P.Id = TagId)
            Dim Longs As Func(Of Integer, Integer()) = Function(TagId) Enumerable.Range(0, Tag(TagId).Len \ 4).Select(Function(I) BitConverter.ToInt32(Tag(TagId).Value, I * 4)).ToArray()
            Assert.Equal({2, 2, 0, 0}, Tag(0).Value.Select(Function(B) CInt(B)).ToArray())
            Assert.Equal("N" & vbNullChar, System.Text.Encoding.ASCII.GetString(Tag(1).Value))
            Assert.Equal({34, 1, 0, 1, 649, 100}, Longs(2))
            Assert.Equal("W" & vbNullChar, System.Text.Encoding.ASCII.GetString(Tag(3).Value))
            Assert.Equal({116, 1, 59, 1, 5610, 100}, Longs(4))
            Assert.Equal({0}, Tag(5).Value.Select(Function(B) CInt(B)).ToArray())
            Assert.Equal({50, 1}, Longs(6))
            Assert.Equal({45, 1}, Longs(17))
            Assert.Equal("WGS-84" & vbNullChar, System.Text.Encoding.ASCII.GetString(Tag(18).Value))
        End Using
    End Sub

    ' ImgGpsUpd: a photo written at 15 m below sea level (magnitude 15/1, reference 1), its block then moved to elevation 0
    ' and written again: the altitude 0 is not written, so the photo keeps 15/1 and its reference stays 1 (below sea level).
    <Fact>
    Public Sub GpsUpdateAtZeroKeepsBelowSeaLevel()
        Dim Doc As Document = UtmDrawing()
        Dim FilNam As String = GeoJpeg(IO.Path.Combine(NewFolder(), "pole.jpg"), 34, -117)
        Dim Id As ObjectId = AddEntity(Doc.Database, New BlockReference(New Point3d(500000, NorthAt34, -15), ObjectId.Null))
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
            CType(Tr.GetObject(Id, OpenMode.ForWrite), Entity).Hyperlinks.Add(New HyperLink With {.Name = FilNam})
            Tr.Commit()
        End Using
        HostIO.Feed({"ALL"}) : ImgCmdUtils.GpsUpdate()
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
            CType(Tr.GetObject(Id, OpenMode.ForWrite), BlockReference).Position = New Point3d(500050, NorthAt34, 0)
            Tr.Commit()
        End Using
        HostIO.Feed({"ALL"}) : ImgCmdUtils.GpsUpdate()
        Using Bmp As New Bitmap(FilNam)
            Assert.Equal(New Byte() {1}, Bmp.GetPropertyItem(5).Value)
            Assert.Equal({15, 1}, {BitConverter.ToInt32(Bmp.GetPropertyItem(6).Value, 0), BitConverter.ToInt32(Bmp.GetPropertyItem(6).Value, 4)})
        End Using
    End Sub

    ' ImgLnkIns: with the palette up, the cursor over a circle linked to a PNG shows that picture and its name.
    <Fact>
    Public Sub LinkInspectPreviewsTheHoveredLink()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim FilNam As String = Png(IO.Path.Combine(NewFolder(), "manhole.png"), 30, 20)
        LinkedCircle(Doc.Database, 50, 50, FilNam)
        Using Host As New Form, Pal As New ImgLinkInspect()
            Host.Controls.Add(Pal)
            Host.Show()
            Doc.Editor.MoveCursor(New Point3d(55, 50, 0))
            Dim Pic As PictureBox = Ctl(Of PictureBox)(Pal, "PicBox")
            Assert.NotNull(Pic.Image)
            Assert.Equal(New Size(30, 20), Pic.Image.Size)
            Assert.Equal("manhole", Ctl(Of ToolStripItem)(Pal, "FilLbl").Text)
            Host.Close()
        End Using
    End Sub

    ' ImgThmRev: a scan lists one thumbnail for each object linked to an existing image; activating one zooms to its object.
    <Fact>
    Public Sub ThumbReviewListsLinkedImages()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Dir As String = NewFolder()
        LinkedCircle(Doc.Database, 50, 50, Png(IO.Path.Combine(Dir, "one.png"), 30, 20))
        Dim Two As ObjectId = LinkedCircle(Doc.Database, 500, 500, Png(IO.Path.Combine(Dir, "two.png"), 30, 20))
        LinkedCircle(Doc.Database, 900, 900, IO.Path.Combine(Dir, "gone.png"))
        Using Host As New Form, Pal As New ImgThumbReview()
            Host.Controls.Add(Pal)
            Host.Show()
            Click(Pal, "ThmScn")
            Dim Lst As ListView = Ctl(Of ListView)(Pal, "ThmLst")
            Assert.Equal({"one", "two"}, Lst.Items.Cast(Of ListViewItem).Select(Function(I) I.Text).ToArray())
            Assert.Equal("2 Images", Ctl(Of Object)(Pal, "ThmCnt").Text)
            Lst.Items(1).Selected = True
            Pal.GetType().GetMethod("ThmLst_ItemActivate", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Pal, {Lst, EventArgs.Empty})
            Dim Ctr As Point3d = CType(AcApp.GetSystemVariable("VIEWCTR"), Point3d)
            Assert.Equal(500.0, Ctr.X, 6)
            Assert.Equal(500.0, Ctr.Y, 6)
            Host.Close()
        End Using
    End Sub

    ''' <summary>The local map server's data: a 200 x 200 image over 117.01..116.99 W, 33.99..34.01 N (0.0001 degrees a pixel).</summary>
    Private Shared Function MapData() As String
        Dim Dir As String = NewFolder()
        Png(IO.Path.Combine(Dir, "source.png"), 200, 200)
        IO.File.WriteAllLines(IO.Path.Combine(Dir, "source.pgw"), {"0.0001", "0", "0", "-0.0001", "-117.00995", "34.00995"})
        Return Dir
    End Function

    ' ImgTmsTil: a 20-unit window about 500000,3762155.978 at level 17 from the map server program (started as the README says): each tile fetched is saved with its world file and inserted.
    <Fact>
    Public Sub TmsTilesFetchedAndInserted()
        Dim Doc As Document = UtmDrawing()
        Dim OutDir As String = NewFolder()
        Using Srv As New Responder("MapServer", MapData())
            FormDriver.OnNextDialog(Sub(F)
                                        Ctl(Of TextBox)(F, "TilSrv").Text = Srv.Address & "{z}/{x}/{y}.png"
                                        Ctl(Of NumericUpDown)(F, "TilLev").Value = 17
                                        Ctl(Of TextBox)(F, "WinMin").Text = "499990," & (NorthAt34 - 10).ToString(Inv.InvariantCulture)
                                        Ctl(Of TextBox)(F, "WinMax").Text = "500010," & (NorthAt34 + 10).ToString(Inv.InvariantCulture)
                                        Ctl(Of TextBox)(F, "TilFol").Text = OutDir
                                        Ctl(Of ComboBox)(F, "TilLay").Text = "Tiles"
                                        Click(F, "Accept")
                                    End Sub)
            AcApp.ShowModalDialog(New ImgTmsTiles())
            Srv.Dispose()
            Dim Imgs As List(Of RasterImage) = ModelEntities(Of RasterImage)(Doc.Database)
            Assert.True(Imgs.Count >= 1, TestHost.Output.ToString())
            Assert.Equal(Srv.Requests.Count, Imgs.Count)
            Assert.True(Srv.Requests.All(Function(R) R.StartsWith("GET /17/")))
            Assert.True(Imgs.All(Function(I) I.Layer = "Tiles"))
            Assert.Equal(Imgs.Count, IO.Directory.GetFiles(OutDir, "Tile_17_*.pgw").Length)
            ' the tiles together cover the window
            Dim All As List(Of Point3d) = Imgs.SelectMany(Function(I) Corners(I)).ToList()
            Assert.True(All.Min(Function(P) P.X) <= 499990 AndAlso All.Max(Function(P) P.X) >= 500010)
            Assert.True(All.Min(Function(P) P.Y) <= NorthAt34 - 10 AndAlso All.Max(Function(P) P.Y) >= NorthAt34 + 10)
        End Using
    End Sub

    ' ImgWmsGet: the same window as a 64 x 64 WMS map: one GetMap request with the window in degrees, the image saved with a world file and inserted over the window.
    <Fact>
    Public Sub WmsMapFetchedAndInserted()
        Dim Doc As Document = UtmDrawing()
        Dim ImgFil As String = IO.Path.Combine(NewFolder(), "wms.png")
        Using Srv As New Responder("MapServer", MapData())
            FormDriver.OnNextDialog(Sub(F)
                                        Ctl(Of TextBox)(F, "WmsSrv").Text = Srv.Address
                                        Ctl(Of TextBox)(F, "WmsLay").Text = "source"
                                        Ctl(Of ComboBox)(F, "WmsFmt").Text = "image/png"
                                        Ctl(Of NumericUpDown)(F, "WmsWid").Value = 64
                                        Ctl(Of NumericUpDown)(F, "WmsHgt").Value = 64
                                        Ctl(Of TextBox)(F, "WinMin").Text = "499990," & (NorthAt34 - 10).ToString(Inv.InvariantCulture)
                                        Ctl(Of TextBox)(F, "WinMax").Text = "500010," & (NorthAt34 + 10).ToString(Inv.InvariantCulture)
                                        Ctl(Of TextBox)(F, "ImgFil").Text = ImgFil
                                        Click(F, "Accept")
                                    End Sub)
            AcApp.ShowModalDialog(New ImgWmsBuild())
            Srv.Dispose()
            Assert.Single(Srv.Requests)
            Assert.Contains("REQUEST=GetMap", Srv.Requests(0))
            Using Bmp As New Bitmap(ImgFil)
                Assert.Equal(New Size(64, 64), Bmp.Size)
            End Using
            Assert.True(IO.File.Exists(IO.Path.ChangeExtension(ImgFil, ".pgw")))
            Dim Img As RasterImage = Assert.Single(ModelEntities(Of RasterImage)(Doc.Database))
            Dim Cor As List(Of Point3d) = Corners(Img)
            Assert.Equal(499990.0, Cor.Min(Function(P) P.X), 0)
            Assert.Equal(500010.0, Cor.Max(Function(P) P.X), 0)
            Assert.Equal(NorthAt34 - 10, Cor.Min(Function(P) P.Y), 0)
            Assert.Equal(NorthAt34 + 10, Cor.Max(Function(P) P.Y), 0)
        End Using
    End Sub

    ' ImgPltRas: each layout is plotted at 120 x 90 pixels to a PNG in the chosen folder with a world file beside it; the grid reports the result.
    <Fact>
    Public Sub PlotLayoutsToRasters()
        TestHost.NewDrawing()
        Dim OutDir As String = NewFolder() & IO.Path.DirectorySeparatorChar
        Dim Res As String = ""
        FormDriver.OnNextDialog(Sub(F)
                                    Ctl(Of CheckBox)(F, "OutRep").Checked = False
                                    Ctl(Of Object)(F, "OutFmt").Text = "PNG"
                                    Ctl(Of Object)(F, "OutFol").Text = OutDir
                                    Dim Grd As DataGridView = Ctl(Of DataGridView)(F, "PrcGrd")
                                    Assert.True(Grd.Rows.Count > 0)
                                    For Each Row As DataGridViewRow In Grd.Rows
                                        Row.Cells("WidPix").Value = 120 : Row.Cells("HgtPix").Value = 90
                                    Next
                                    Click(F, "Accept")
                                    Res = CStr(Grd.Item("ResCol", 0).Value)
                                End Sub)
        AcApp.ShowModalDialog(New ImgPltRasters())
        Assert.Equal("Plot File Complete", Res)
        Dim Pngs As String() = IO.Directory.GetFiles(OutDir, "*.png")
        Assert.NotEmpty(Pngs)
        Assert.True(IO.File.Exists(IO.Path.ChangeExtension(Pngs(0), ".pgw")))
        Using Bmp As New Bitmap(Pngs(0))
            Assert.Equal(New Size(120, 90), Bmp.Size)
        End Using
    End Sub

#End Region

End Class
