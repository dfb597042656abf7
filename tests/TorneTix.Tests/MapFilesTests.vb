Imports System.Reflection
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports System.Data
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.StandIn
Imports TorneTix
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>
''' The Map/GIS files area: objects exported to a shapefile, GIS files imported on a layer each, file extents drawn.
''' Each dialog is opened as its command opens it (behind the licence check) and driven through its controls.
''' </summary>
Public Class MapFilesTests

    Private Shared Function Ctl(Of T)(ByVal Frm As Object, ByVal Name As String) As T
        Dim Prp As PropertyInfo = Frm.GetType().GetProperty(Name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
        Return CType(Prp.GetValue(Frm), T)
    End Function

    Private Shared Sub Click(ByVal Frm As Object, ByVal Name As String)
        Dim Itm As Object = Ctl(Of Object)(Frm, Name)
        If TypeOf Itm Is ToolStripItem Then CType(Itm, ToolStripItem).PerformClick() Else CType(Itm, Button).PerformClick()
    End Sub

    Private Shared Function NewFolder() As String
        Dim Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "tt-map-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(Dir)
        Return Dir
    End Function

    Private Shared Function ModelEntities(Of T As Entity)(ByVal Db As Database) As List(Of T)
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

    Private Shared Function AddPolyline(ByVal Db As Database, ByVal Closed As Boolean, ParamArray Xy As Double()) As ObjectId
        Dim Pl As New Polyline()
        For I As Integer = 0 To Xy.Length - 1 Step 2
            Pl.AddVertexAt(I \ 2, New Point2d(Xy(I), Xy(I + 1)), 0, 0, 0)
        Next
        Pl.Closed = Closed
        Using Tr As Transaction = Db.TransactionManager.StartTransaction
            Dim Ms As BlockTableRecord = Tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Db), OpenMode.ForWrite)
            Dim Id As ObjectId = Ms.AppendEntity(Pl)
            Tr.AddNewlyCreatedDBObject(Pl, True)
            Tr.Commit()
            Return Id
        End Using
    End Function

    Private Shared Function Vertices(ByVal Pl As Polyline) As String
        Return String.Join(" ", Enumerable.Range(0, Pl.NumberOfVertices).Select(Function(I) String.Format(Globalization.CultureInfo.InvariantCulture, "{0:0.###},{1:0.###}", Pl.GetPoint2dAt(I).X, Pl.GetPoint2dAt(I).Y)))
    End Function

    ' MapFilExp: two open polylines selected and written to the shapefile base parcels: one file a geometry group (parcels_L2.shp, flat lines); read back they give the same vertices.
    <Fact>
    Public Sub ExportSelectedObjectsToShapefile()
        Dim Doc As Document = TestHost.NewDrawing("ALL")
        AddPolyline(Doc.Database, False, 0, 0, 10, 0, 10, 5)
        AddPolyline(Doc.Database, False, 20, 20, 30, 25)
        Dim Dir As String = NewFolder()
        FormDriver.OnNextDialog(Sub(F)
                                    Click(F, "ObjSel")
                                    Ctl(Of RadioButton)(F, "OptShp").Checked = True
                                    Ctl(Of TextBox)(F, "ShpPth").Text = Dir
                                    Ctl(Of TextBox)(F, "ShpBas").Text = "parcels"
                                    Click(F, "Accept")
                                End Sub)
        AcApp.ShowModalDialog(New MapExport())
        Dim ShpFil As String = IO.Path.Combine(Dir, "parcels_L2.shp")
        Assert.True(IO.File.Exists(ShpFil), TestHost.Output.ToString())
        Dim Back As New MapFile()
        Back.Import(ShpFil)
        Assert.True(Back.IsValid)
        Dim Pls As List(Of Polyline) = Back.Entities.OfType(Of Polyline).ToList()
        Assert.Equal({"0,0 10,0 10,5", "20,20 30,25"}, Pls.Select(Function(P) Vertices(P)).ToArray())
    End Sub

    ' MapFilImp: a Surfer boundary file with two lines is opened in the list and imported: two polylines on the layer named after the file.
    <Fact>
    Public Sub ImportGisFileOnItsLayer()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim FilNam As String = IO.Path.Combine(NewFolder(), "roads.bln")
        IO.File.WriteAllLines(FilNam, {"3,0", "0,0,5", "100,0,5", "100,50,5", "2,0", "10,10,0", "20,30,0"})
        FormDriver.AnswerNextFileDialog(FilNam)
        FormDriver.OnNextDialog(Sub(F)
                                    Click(F, "TbrOpn")
                                    Dim Grd As DataGridView = Ctl(Of DataGridView)(F, "PrcGrd")
                                    Assert.Equal(1, Grd.RowCount)
                                    Assert.Equal("roads", CStr(Grd.Item(1, 0).Value))
                                    Click(F, "Accept")
                                End Sub)
        AcApp.ShowModalDialog(New MapImport())
        Dim Pls As List(Of Polyline) = ModelEntities(Of Polyline)(Doc.Database)
        Assert.Equal({"0,0 100,0 100,50", "10,10 20,30"}, Pls.Select(Function(P) Vertices(P)).ToArray())
        Assert.True(Pls.All(Function(P) P.Layer = "roads"))
        Assert.Equal(5.0, Pls(0).Elevation, 6)
    End Sub

    ' MapFilImp: a KOF file of two numbered lines (09 91), each ended by 09 96 and 09 99, gives two polylines (east,north).
    <Fact>
    Public Sub ImportKofLinesWithEndRecords()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim FilNam As String = IO.Path.Combine(NewFolder(), "site.kof")
        IO.File.WriteAllLines(FilNam, {"09 91", "05 A 100 200 1", "05 B 110 200 1", "09 96", "09 99", "09 91", "05 C 100 300 1", "05 D 110 300 1", "09 96", "09 99"})
        FormDriver.AnswerNextFileDialog(FilNam)
        FormDriver.OnNextDialog(Sub(F)
                                    Click(F, "TbrOpn")
                                    Click(F, "Accept")
                                End Sub)
        AcApp.ShowModalDialog(New MapImport())
        Assert.Equal({"200,100 200,110", "300,100 300,110"}, ModelEntities(Of Polyline)(Doc.Database).Select(Function(P) Vertices(P)).ToArray())
    End Sub

    ' GeoJSON: a line feature with empty properties ends its vertices at the next feature's geometry word: one polyline of two vertices and the point.
    <Fact>
    Public Sub ImportGeoJsonLineWithoutProperties()
        Dim Doc As Document = TestHost.NewDrawing()
        Project.DwgCodeSet("UTM84-11N")
        Dim FilNam As String = IO.Path.Combine(NewFolder(), "trail.geojson")
        IO.File.WriteAllText(FilNam, "{""type"": ""FeatureCollection"", ""features"": [" & vbCrLf &
                             "{""type"": ""Feature"", ""geometry"": {""type"": ""LineString"", ""coordinates"": [[-117.0, 34.0], [-117.001, 34.001]]}, ""properties"": {}}," & vbCrLf &
                             "{""type"": ""Feature"", ""geometry"": {""type"": ""Point"", ""coordinates"": [-117.0, 34.0]}, ""properties"": {""name"": ""well""}}" & vbCrLf & "]}")
        Dim Map As New MapFile()
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
            Map.Import(FilNam)
            Tr.Commit()
        End Using
        Assert.True(Map.IsValid)
        Assert.Equal({"Polyline", "DBPoint"}, Map.Entities.Select(Function(E) E.GetType().Name).ToArray())
        Assert.Equal(2, CType(Map.Entities(0), Polyline).NumberOfVertices)
    End Sub

    ' FLT breaklines: "S1 2 3 KERB" starts a line described KERB and the next vertex has a negative X ("-4 5 6"): one 3D polyline
    ' from 1,2,3 to -4,5,6 whose data holds DESCRIPTION KERB.
    <Fact>
    Public Sub ImportFltVertexWithNegativeX()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim FilNam As String = IO.Path.Combine(NewFolder(), "brk.flt")
        IO.File.WriteAllText(FilNam, "# Autodesk User Defined Breakline File" & vbCrLf & "S1 2 3 KERB" & vbCrLf & "-4 5 6" & vbCrLf)
        Dim Map As New MapFile()
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
            Map.Import(FilNam)
            Tr.Commit()
        End Using
        Dim Pl As Polyline3d = Assert.Single(Map.Entities.OfType(Of Polyline3d))
        Assert.Equal({New Point3d(1, 2, 3), New Point3d(-4, 5, 6)}, {Pl.StartPoint, Pl.EndPoint})
        Assert.Equal("KERB", SupExtEntity.GetExtended(Pl, "DSMW_XDATA")("DESCRIPTION"))
    End Sub

    ' MapFilExp to GML: a polyline 0,0-10,5 gives a well-formed file, the id on its LineString and the envelope in X Y Z order.
    <Fact>
    Public Sub ExportGmlIsWellFormed()
        Dim Doc As Document = TestHost.NewDrawing("ALL")
        AddPolyline(Doc.Database, False, 0, 0, 10, 5)
        Dim FilNam As String = IO.Path.Combine(NewFolder(), "roads.gml")
        FormDriver.OnNextDialog(Sub(F)
                                    Click(F, "ObjSel")
                                    Ctl(Of RadioButton)(F, "OptOth").Checked = True
                                    Ctl(Of TextBox)(F, "TarFil").Text = FilNam
                                    Click(F, "Accept")
                                End Sub)
        AcApp.ShowModalDialog(New MapExport())
        Dim Gml As XDocument = XDocument.Load(FilNam)
        Dim Ns As XNamespace = "http://www.opengis.net/gml"
        Assert.Equal("0 0 0", Gml.Descendants(Ns + "lowerCorner").Single().Value)
        Assert.Equal("10 5 0", Gml.Descendants(Ns + "upperCorner").Single().Value)
        Assert.NotNull(Gml.Descendants(Ns + "LineString").Single().Attribute(Ns + "id"))
    End Sub

    ' MapFilExt: a LAS file of three points gives its extents as a closed outline at the top elevation, walls down to the lowest, and a label.
    <Fact>
    Public Sub FileExtentsOutlineAndLabel()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim FilNam As String = IO.Path.Combine(NewFolder(), "scan.las")
        Using LidWrt As New LidarWriter
            LidWrt.SetPoint(100, 200, 10) : LidWrt.SetClass(2) : LidWrt.AddPoint()
            LidWrt.SetPoint(150, 230, 25) : LidWrt.SetClass(2) : LidWrt.AddPoint()
            LidWrt.SetPoint(120, 260, 12) : LidWrt.SetClass(2) : LidWrt.AddPoint()
            Assert.True(LidWrt.SaveAs(FilNam))
        End Using
        FormDriver.AnswerNextFileDialog(FilNam)
        GenCmdUtils.FileExtents()
        Dim Pl As Polyline = Assert.Single(ModelEntities(Of Polyline)(Doc.Database))
        Assert.True(Pl.Closed)
        Dim Xs As Double() = Enumerable.Range(0, 4).Select(Function(I) Pl.GetPoint2dAt(I).X).ToArray()
        Dim Ys As Double() = Enumerable.Range(0, 4).Select(Function(I) Pl.GetPoint2dAt(I).Y).ToArray()
        Assert.Equal(100.0, Xs.Min(), 2) : Assert.Equal(150.0, Xs.Max(), 2)
        Assert.Equal(200.0, Ys.Min(), 2) : Assert.Equal(260.0, Ys.Max(), 2)
        Assert.Equal(25.0, Pl.Elevation, 2)
        Assert.Equal(-15.0, Pl.Thickness, 2)
        Dim Txt As String = String.Join("|", ModelEntities(Of MText)(Doc.Database).Select(Function(M) M.Contents))
        Assert.Contains("scan", Txt)
        Assert.Contains("(3) Points", Txt)
    End Sub

    ''' <summary>Makes the layer (if missing) and puts a polyline on it.</summary>
    Private Shared Function AddPolylineOn(ByVal Db As Database, ByVal LayNam As String, ByVal Closed As Boolean, ParamArray Xy As Double()) As ObjectId
        Using Tr As Transaction = Db.TransactionManager.StartTransaction
            Dim Lt As LayerTable = Tr.GetObject(Db.LayerTableId, OpenMode.ForWrite)
            If Not Lt.Has(LayNam) Then
                Dim Ltr As New LayerTableRecord With {.Name = LayNam}
                Lt.Add(Ltr)
                Tr.AddNewlyCreatedDBObject(Ltr, True)
            End If
            Tr.Commit()
        End Using
        Dim Id As ObjectId = AddPolyline(Db, Closed, Xy)
        Using Tr As Transaction = Db.TransactionManager.StartTransaction
            CType(Tr.GetObject(Id, OpenMode.ForWrite), Entity).Layer = LayNam
            Tr.Commit()
        End Using
        Return Id
    End Function

    ''' <summary>A shapefile written through the program's own ShapeFile: each record its shape (one point or a line), NAME and TYPE.</summary>
    Private Shared Sub WriteShapes(ByVal FilNam As String, ByVal ShpTyp As ShapeSupport.ShapeType, ByVal Recs As List(Of Tuple(Of Point3d(), String, String)))
        Using Shp As New ShapeFile
            Shp.Create(FilNam, ShpTyp)
            Shp.AddField("NAME", "C", 20, 0)
            Shp.AddField("TYPE", "C", 10, 0)
            For Each Rec As Tuple(Of Point3d(), String, String) In Recs
                If Rec.Item1.Length = 1 Then Shp.WritePoint(Rec.Item1(0)) Else Shp.WritePoints(New List(Of List(Of Point3d)) From {Rec.Item1.ToList()})
                Shp.WriteData(New Dictionary(Of String, String) From {{"NAME", Rec.Item2}, {"TYPE", Rec.Item3}})
            Next
        End Using
    End Sub

    Private Shared Function Rec(ByVal Name As String, ByVal Typ As String, ParamArray Xy As Double()) As Tuple(Of Point3d(), String, String)
        Dim Pts As New List(Of Point3d)
        For I As Integer = 0 To Xy.Length - 1 Step 2
            Pts.Add(New Point3d(Xy(I), Xy(I + 1), 0))
        Next
        Return Tuple.Create(Pts.ToArray(), Name, Typ)
    End Function

    ''' <summary>The shapefile manager keeps its import folder (listed on opening); a test puts the old one back.</summary>
    Private Shared Sub RestoreShapeFolder(ByVal OldFol As Object)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", "MapShpMan", "ImpFol", OldFol)
    End Sub

    ' MapShpMan: a folder with roads.shp (two lines, TYPE Main/Lane) and wells.shp (one point) is listed: two checked rows (03 Polyline2d,
    ' 01 Point) and the roads fields; the mapping Layer=Roads_[TYPE] is added and stored in the row; with groups on, the import gives two
    ' polylines on Roads_Main/Roads_Lane carrying their record as data, a point on the current layer, and one group per file.
    <Fact>
    Public Sub ShapefileManagerImportsFolderWithMappings()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim OldFol As Object = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "MapShpMan", "ImpFol", "")
        Dim Dir As String = NewFolder()
        WriteShapes(IO.Path.Combine(Dir, "roads.shp"), ShapeSupport.ShapeType.Polyline, New List(Of Tuple(Of Point3d(), String, String)) From {
                    Rec("First", "Main", 0, 0, 10, 0, 10, 5), Rec("Second", "Lane", 20, 20, 30, 25)})
        WriteShapes(IO.Path.Combine(Dir, "wells.shp"), ShapeSupport.ShapeType.Point, New List(Of Tuple(Of Point3d(), String, String)) From {
                    Rec("W1", "Deep", 7, 8)})
        Try
            FormDriver.OnNextDialog(Sub(F)
                                        Ctl(Of TextBox)(F, "ImpFol").Text = Dir
                                        Click(F, "ImpFil")
                                        Dim Grd As DataGridView = Ctl(Of DataGridView)(F, "ImpGrd")
                                        Assert.Equal(2, Grd.RowCount)
                                        Assert.Equal({"roads", "2", "03", "Polyline2d", "True"}, {1, 2, 3, 4, 0}.Select(Function(C) CStr(Grd.Item(C, 0).Value)).ToArray())
                                        Assert.Equal({"wells", "1", "01", "Point", "True"}, {1, 2, 3, 4, 0}.Select(Function(C) CStr(Grd.Item(C, 1).Value)).ToArray())
                                        ' the first row is current: its fields and the properties a polyline takes
                                        Dim Fld As DataGridView = Ctl(Of DataGridView)(F, "FldGrd")
                                        Assert.Equal({"NAME", "TYPE"}, Enumerable.Range(0, Fld.RowCount).Select(Function(R) CStr(Fld.Item(1, R).Value)).Where(Function(V) V IsNot Nothing).ToArray())
                                        Dim PrpNam As ToolStripComboBox = Ctl(Of ToolStripComboBox)(F, "PrpNam")
                                        Assert.Equal({"Elevation", "Layer", "Width"}, PrpNam.Items.Cast(Of String).OrderBy(Function(N) N).ToArray())
                                        PrpNam.Text = "Layer"
                                        Ctl(Of ToolStripComboBox)(F, "PrpVal").Text = "Roads_[TYPE]"
                                        Click(F, "PrpAdd")
                                        Click(F, "PrpUpd")
                                        Assert.Equal("Layer=Roads_[TYPE]", CStr(Grd.Item(5, 0).Value))
                                        Ctl(Of ToolStripButton)(F, "ImpGrp").Checked = True
                                        Click(F, "ImpPrc")
                                    End Sub)
            AcApp.ShowModalDialog(New MapShapeMan())
        Finally
            RestoreShapeFolder(OldFol)
        End Try
        Dim Pls As List(Of Polyline) = ModelEntities(Of Polyline)(Doc.Database)
        Assert.Equal({"0,0 10,0 10,5", "20,20 30,25"}, Pls.Select(Function(P) Vertices(P)).ToArray())
        Assert.Equal({"Roads_Main", "Roads_Lane"}, Pls.Select(Function(P) P.Layer).ToArray())
        Dim Pnt As DBPoint = Assert.Single(ModelEntities(Of DBPoint)(Doc.Database))
        Assert.Equal(New Point3d(7, 8, 0), Pnt.Position)
        Assert.Equal("0", Pnt.Layer)
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
            Dim Dat As Dictionary(Of String, String) = EntityData.GetDataDict(Pls(1).ObjectId, "PS¦roads")
            Assert.Equal("Second", Dat("NAME"))
            Assert.Equal("Lane", Dat("TYPE"))
            Dim Grps As DBDictionary = Tr.GetObject(Doc.Database.GroupDictionaryId, OpenMode.ForRead)
            Dim Roads As Group = Tr.GetObject(Grps.GetAt("roads (03)"), OpenMode.ForRead)
            Assert.Equal(Pls.Select(Function(P) P.ObjectId).ToArray(), Roads.GetAllEntityIds())
            Dim Wells As Group = Tr.GetObject(Grps.GetAt("wells (01)"), OpenMode.ForRead)
            Assert.Equal({Pnt.ObjectId}, Wells.GetAllEntityIds())
            Tr.Commit()
        End Using
    End Sub

    ' MapShpMan: roads.shp (one line 0,0-100,0) imported with the Alignment type gives one alignment, standing once in model space;
    ' wells.shp (one point, NAME W1) imported as CogoPoint with the mapping Description=[NAME] gives one COGO point described W1.
    ' lanes.shp (one record of two parts, TYPE Main) with the translation TYPE -> KIND and the mapping Layer=Roads_[TYPE] gives two
    ' polylines, both on Roads_Main and both carrying KIND Main.
    <Fact>
    Public Sub ShapefileManagerImportsLineAsAlignment()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim OldFol As Object = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "MapShpMan", "ImpFol", "")
        Dim Dir As String = NewFolder()
        WriteShapes(IO.Path.Combine(Dir, "roads.shp"), ShapeSupport.ShapeType.Polyline, New List(Of Tuple(Of Point3d(), String, String)) From {Rec("First", "Main", 0, 0, 100, 0)})
        WriteShapes(IO.Path.Combine(Dir, "wells.shp"), ShapeSupport.ShapeType.Point, New List(Of Tuple(Of Point3d(), String, String)) From {Rec("W1", "Deep", 7, 8)})
        Using Shp As New ShapeFile
            Shp.Create(IO.Path.Combine(Dir, "lanes.shp"), ShapeSupport.ShapeType.Polyline)
            Shp.AddField("TYPE", "C", 10, 0)
            Shp.WritePoints(New List(Of List(Of Point3d)) From {New List(Of Point3d) From {New Point3d(0, 0, 0), New Point3d(10, 0, 0)}, New List(Of Point3d) From {New Point3d(20, 0, 0), New Point3d(30, 5, 0)}})
            Shp.WriteData(New Dictionary(Of String, String) From {{"TYPE", "Main"}})
        End Using
        Try
            FormDriver.OnNextDialog(Sub(F)
                                        Ctl(Of TextBox)(F, "ImpFol").Text = Dir
                                        Click(F, "ImpFil")
                                        Ctl(Of DataGridView)(F, "ImpGrd").Item(5, 0).Value = "Layer=Roads_[TYPE]"
                                        Ctl(Of DataGridView)(F, "ImpGrd").Item(4, 1).Value = "Alignment"
                                        Ctl(Of DataGridView)(F, "ImpGrd").Item(4, 2).Value = "CogoPoint"
                                        Ctl(Of DataGridView)(F, "ImpGrd").Item(5, 2).Value = "Description=[NAME]"
                                        Ctl(Of DataGridView)(F, "TrnGrd").Rows.Add("TYPE", "KIND")
                                        Click(F, "ImpPrc")
                                    End Sub)
            AcApp.ShowModalDialog(New MapShapeMan())
        Finally
            RestoreShapeFolder(OldFol)
        End Try
        Dim Ali As Autodesk.Civil.DatabaseServices.Alignment = Assert.Single(ModelEntities(Of Autodesk.Civil.DatabaseServices.Alignment)(Doc.Database))
        Assert.Equal(100.0, Ali.Length, 6)
        Assert.Equal("W1", Assert.Single(ModelEntities(Of Autodesk.Civil.DatabaseServices.CogoPoint)(Doc.Database)).RawDescription)
        Dim Pls As List(Of Polyline) = ModelEntities(Of Polyline)(Doc.Database)
        Assert.Equal({"Roads_Main", "Roads_Main"}, Pls.Select(Function(P) P.Layer).ToArray())
        Assert.Equal({"Main", "Main"}, Pls.Select(Function(P) EntityData.GetDataDict(P.ObjectId, "PS¦lanes")("KIND")).ToArray())
    End Sub

    Private Shared Function KmlCoordinates(ByVal Kml As XElement) As List(Of Double())
        Return Kml.Descendants().Where(Function(E) E.Name.LocalName = "coordinates").
            SelectMany(Function(E) E.Value.Split({vbLf, vbCr, vbTab, " "}, StringSplitOptions.RemoveEmptyEntries)).
            Select(Function(T) T.Split(","c).Select(Function(V) Double.Parse(V, Globalization.CultureInfo.InvariantCulture)).ToArray()).ToList()
    End Function

    ''' <summary>Drives the publish wizard from its first page to Finish with one output kind and the layers given.</summary>
    Friend Shared Sub PublishWizard(ByVal F As Form, ByVal Output As String, ByVal OutFil As String, ParamArray Layers As String())
        Ctl(Of RadioButton)(F, Output).Checked = True
        Ctl(Of CheckBox)(F, "ShoNow").Checked = False
        Ctl(Of TextBox)(F, "FilNam").Text = OutFil
        Click(F, "PrgFor")
        Assert.Equal("TabGeo", Ctl(Of TabControl)(F, "TabCon").SelectedTab.Name)
        Ctl(Of RadioButton)(F, "GeoUsl").Checked = True
        Dim Lay As ListBox = Ctl(Of ListBox)(F, "GeoLay")
        Lay.ClearSelected()
        For Each LayNam As String In Layers
            Lay.SetSelected(Lay.Items.IndexOf(LayNam), True)
        Next
        Dim Pages As New List(Of String)
        Do While Ctl(Of Button)(F, "PrgFor").Text <> "Finish" AndAlso Pages.Count < 5
            Click(F, "PrgFor")
            Pages.Add(Ctl(Of TabControl)(F, "TabCon").SelectedTab.Name)
        Loop
        Assert.Equal("TabFin", Pages.Last())
        Click(F, "PrgFor")
    End Sub

    ' MapFilPub (KML): a UTM 11N drawing with an open polyline on Roads from the central meridian at 34 N and a square on layer 0;
    ' KML output with only Roads chosen gives a file with one folder "Roads" whose line starts at -117, 34 (lon, lat). The line's data
    ' OWNER City is in its placemark's description, and no table row stands in the folder itself.
    <Fact>
    Public Sub PublishLayersAsKml()
        Dim Doc As Document = TestHost.NewDrawing()
        Project.DwgCodeSet("UTM84-11N")
        Dim RoaId As ObjectId = AddPolylineOn(Doc.Database, "Roads", False, 500000, 3762155.978, 500000, 3763155.978, 501000, 3763155.978)
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
            Dim Roa As Entity = Tr.GetObject(RoaId, OpenMode.ForWrite)
            SupExtEntity.SetExtended(Roa, New Dictionary(Of String, String) From {{"OWNER", "City"}})
            Tr.Commit()
        End Using
        AddPolyline(Doc.Database, True, 499000, 3762000, 499100, 3762000, 499100, 3762100, 499000, 3762100)
        Dim OutFil As String = IO.Path.Combine(NewFolder(), "web.kml")
        FormDriver.OnNextDialog(Sub(F) PublishWizard(F, "OutKml", OutFil, "Roads"))
        AcApp.ShowModalDialog(New MapPublish())
        Assert.True(IO.File.Exists(OutFil), TestHost.Output.ToString())
        Dim Kml As XElement = XElement.Load(OutFil)
        Dim Folders As String() = Kml.Descendants().Where(Function(E) E.Name.LocalName = "Folder").Select(Function(E) E.Elements().First(Function(N) N.Name.LocalName = "name").Value).ToArray()
        Assert.Equal({"Roads"}, Folders)
        Assert.Empty(Kml.Descendants().Where(Function(E) E.Name.LocalName = "tr"))
        Assert.Contains("OWNER:</td><td><b>City", Assert.Single(Kml.Descendants().Where(Function(E) E.Name.LocalName = "description")).Value)
        Dim Crd As List(Of Double()) = KmlCoordinates(Kml)
        Assert.Equal(3, Crd.Count)
        Assert.Equal(-117.0, Crd(0)(0), 6)
        Assert.Equal(34.0, Crd(0)(1), 6)
        ' 1 km north on the meridian: longitude stays, latitude grows by about 0.009 degrees
        Assert.Equal(-117.0, Crd(1)(0), 6)
        Assert.InRange(Crd(1)(1) - 34.0, 0.0089, 0.0091)
        Assert.True(Crd(2)(0) > -117.0)
        ' The same export on a system whose culture writes decimal commas (de-DE): still three lon,lat pairs with decimal
        ' points, the first -117, 34.
        Dim OldCul As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Try
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            FormDriver.OnNextDialog(Sub(F) PublishWizard(F, "OutKml", OutFil, "Roads"))
            AcApp.ShowModalDialog(New MapPublish())
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = OldCul
        End Try
        Crd = KmlCoordinates(XElement.Load(OutFil))
        Assert.Equal({2, 2, 2}, Crd.Select(Function(C) C.Length))
        Assert.Equal(-117.0, Crd(0)(0), 6)
        Assert.Equal(34.0, Crd(0)(1), 6)
    End Sub

    ' MapFilPub (Leaflet): the same drawing published as a Leaflet page: an HTML file with the map, the Roads line as an L.polyline
    ' whose first point is [34, -117] (lat, lng), and nothing of the square on layer 0.
    <Fact>
    Public Sub PublishLayersAsLeafletPage()
        Dim Doc As Document = TestHost.NewDrawing()
        Project.DwgCodeSet("UTM84-11N")
        AddPolylineOn(Doc.Database, "Roads", False, 500000, 3762155.978, 500000, 3763155.978)
        AddPolyline(Doc.Database, True, 499000, 3762000, 499100, 3762000, 499100, 3762100, 499000, 3762100)
        Dim OutFil As String = IO.Path.Combine(NewFolder(), "web.htm")
        FormDriver.OnNextDialog(Sub(F) PublishWizard(F, "OutLea", OutFil, "Roads"))
        AcApp.ShowModalDialog(New MapPublish())
        Assert.True(IO.File.Exists(OutFil), TestHost.Output.ToString())
        Dim Htm As String = IO.File.ReadAllText(OutFil)
        Assert.Contains("L.map('map')", Htm)
        Dim Lines As String() = Htm.Split({vbLf}, StringSplitOptions.None).Select(Function(L) L.Trim()).ToArray()
        Dim At As Integer = Array.FindIndex(Lines, Function(L) L.StartsWith("L.polyline(["))
        Assert.True(At >= 0, Htm)
        Dim First As Double() = Lines(At + 1).Trim("["c, "]"c, ","c).Split(","c).Select(Function(V) Double.Parse(V, Globalization.CultureInfo.InvariantCulture)).ToArray()
        Assert.Equal(34.0, First(0), 6)
        Assert.Equal(-117.0, First(1), 6)
        Assert.Equal(1, Lines.Count(Function(L) L.StartsWith("L.polyline([")))
    End Sub

    ' MapFilPub web pages: a block TREE on the central meridian at 34 N; on the KML page of the wizard the image tree.png is picked
    ' into the empty icon grid (a new row) and the row named TREE. Leaflet and Google pages each show the block as one marker at
    ' [34, -117] (lat, lng) with the image's file URL as icon, and write no KML Placemark into the script. A block ROCK (a 1 km
    ' line north) at the same place, not in the grid, is drawn as its one line, from [34, -117].
    <Fact>
    Public Sub PublishBlockIconsAsMarkers()
        Dim Doc As Document = TestHost.NewDrawing()
        Project.DwgCodeSet("UTM84-11N")
        Dim BlkId As ObjectId = AlignmentTests.AddBlockDef(Doc.Database, "TREE")
        CurvesTests.AddEnt(Doc, New BlockReference(New Point3d(500000, 3762155.978, 0), BlkId))
        Dim RocId As ObjectId = AlignmentTests.AddBlockDef(Doc.Database, "ROCK")
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
            Dim Lin As New Line(New Point3d(0, 0, 0), New Point3d(0, 1000, 0))
            CType(Tr.GetObject(RocId, OpenMode.ForWrite), BlockTableRecord).AppendEntity(Lin) : Tr.AddNewlyCreatedDBObject(Lin, True) : Tr.Commit()
        End Using
        CurvesTests.AddEnt(Doc, New BlockReference(New Point3d(500000, 3762155.978, 0), RocId))
        Dim Dir As String = NewFolder()
        Dim Png As String = IO.Path.Combine(Dir, "tree.png")
        IO.File.WriteAllBytes(Png, {0})
        For Each Out As String In {"OutLea", "OutGmp"}
            Dim OutFil As String = IO.Path.Combine(Dir, Out & ".htm")
            FormDriver.OnNextDialog(Sub(F)
                                        CType(F, MapPublish).GmpKey.Text = "KEY"
                                        Dim Grd As DataGridView = Ctl(Of DataGridView)(F, "KmlGrd")
                                        Assert.Equal(0, Grd.RowCount)
                                        FormDriver.AnswerNextFileDialog(Png)
                                        Click(F, "KmlImg")
                                        Grd.Item("BlkNam", 0).Value = "TREE"
                                        ' the lookups leave out the grid's last row, its new-entry row: a blank row stands for it
                                        Grd.Rows.Add()
                                        PublishWizard(F, Out, OutFil, "0")
                                    End Sub)
            AcApp.ShowModalDialog(New MapPublish())
            Dim Htm As String = IO.File.ReadAllText(OutFil)
            Assert.DoesNotContain("<Placemark>", Htm)
            Dim Pat As String = If(Out = "OutLea", "markers\.push\(L\.marker\(\[([-\d.]+),([-\d.]+)\], \{icon: L\.icon\(\{iconUrl: '([^']*)'", "new google\.maps\.Marker\(\{position: new google\.maps\.LatLng\(([-\d.]+),([-\d.]+)\), icon: '([^']*)'")
            Dim Mrk As Text.RegularExpressions.Match = Assert.Single(Text.RegularExpressions.Regex.Matches(Htm, Pat).Cast(Of Text.RegularExpressions.Match))
            Assert.Equal({34.0, -117.0}, {1, 2}.Select(Function(G) Math.Round(Double.Parse(Mrk.Groups(G).Value, Globalization.CultureInfo.InvariantCulture), 6)).ToArray())
            Assert.Equal("file://" & Png, Mrk.Groups(3).Value)
            Pat = If(Out = "OutLea", "L\.polyline\(\[\s*\[([-\d.]+),([-\d.]+)\]", "new google\.maps\.Polyline\(\{\s*path: \[\s*new google\.maps\.LatLng\(([-\d.]+),([-\d.]+)\)")
            Mrk = Assert.Single(Text.RegularExpressions.Regex.Matches(Htm, Pat).Cast(Of Text.RegularExpressions.Match))
            Assert.Equal({34.0, -117.0}, {1, 2}.Select(Function(G) Math.Round(Double.Parse(Mrk.Groups(G).Value, Globalization.CultureInfo.InvariantCulture), 6)).ToArray())
        Next
    End Sub

    ' MapFilPub (KMZ): the image R&D.png inserted twice on layer 0 (10 m square, the second turned a quarter turn counter-clockwise),
    ' published zipped: the archive holds doc.kml and the image once (0_R&D.png); doc.kml reads as XML, with two overlays named "R&D"
    ' whose href is that image. Their rotations are 0 and 90; the turned one's box is the image unturned about its centre: its
    ' north-going side (10 m, 0.000090 degrees of latitude) spans east-west, its west-going side (0.000108 degrees of longitude) north-south.
    <Fact>
    Public Sub PublishImageTwiceAsKmz()
        Dim Doc As Document = TestHost.NewDrawing()
        Project.DwgCodeSet("UTM84-11N")
        Dim Dir As String = NewFolder()
        Dim Png As String = IO.Path.Combine(Dir, "R&D.png")
        Using Bmp As New Drawing.Bitmap(4, 4)
            Bmp.Save(Png, Drawing.Imaging.ImageFormat.Png)
        End Using
        For Each X As Double In {500000, 500100}
            Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
                Dim Def As RasterImageDef = SupExtDatabase.ImageLoad(Doc.Database, Png)
                Dim Img As New RasterImage With {.ImageDefId = Def.ObjectId}
                Img.Orientation = New CoordinateSystem3d(New Point3d(X, 3762155.978, 0), If(X = 500000, New Vector3d(10, 0, 0), New Vector3d(0, 10, 0)), If(X = 500000, New Vector3d(0, 10, 0), New Vector3d(-10, 0, 0)))
                SupExtDatabase.ModelSpace(Doc.Database, OpenMode.ForWrite).AppendEntity(Img)
                Tr.AddNewlyCreatedDBObject(Img, True)
                Img.AssociateRasterDef(Def)
                Tr.Commit()
            End Using
        Next
        Dim OutFil As String = IO.Path.Combine(Dir, "web.kmz")
        Try
            FormDriver.OnNextDialog(Sub(F)
                                        Ctl(Of RadioButton)(F, "KmlZip").Checked = True
                                        PublishWizard(F, "OutKml", OutFil, "0")
                                    End Sub)
            AcApp.ShowModalDialog(New MapPublish())
        Finally
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "MapFilPub", "KmlZip", False)
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "MapFilPub", "KmlAsc", True)
        End Try
        Assert.True(IO.File.Exists(OutFil), TestHost.Output.ToString())
        Dim UnzDir As String = NewFolder()
        DotNetSupp.GenCompression.DecompressZip(OutFil, UnzDir)
        Assert.Equal({"0_R&D.png", "doc.kml"}, IO.Directory.GetFiles(UnzDir).Select(Function(N) IO.Path.GetFileName(N)).OrderBy(Function(N) N, StringComparer.Ordinal).ToArray())
        Dim Kml As XElement = XElement.Load(IO.Path.Combine(UnzDir, "doc.kml"))
        Dim Ovl As XElement() = Kml.Descendants().Where(Function(E) E.Name.LocalName = "GroundOverlay").ToArray()
        Assert.Equal({"R&D|0_R&D.png", "R&D|0_R&D.png"}, Ovl.Select(Function(O) O.Elements().First(Function(E) E.Name.LocalName = "name").Value & "|" & O.Descendants().First(Function(E) E.Name.LocalName = "href").Value).ToArray())
        Dim Box As Func(Of XElement, String, Double) = Function(O, N) Double.Parse(O.Descendants().First(Function(E) E.Name.LocalName = N).Value, Globalization.CultureInfo.InvariantCulture)
        Assert.Equal({0.0, 90.0}, Ovl.Select(Function(O) Math.Round(Box(O, "rotation"), 2)).ToArray())
        Assert.Equal(0.00009, Box(Ovl(1), "east") - Box(Ovl(1), "west"), 6)
        Assert.Equal(0.000108, Box(Ovl(1), "north") - Box(Ovl(1), "south"), 6)
    End Sub

    ' MapFilGdb: its bundled Windows programs (FileGDBEXP/IMP.exe and the FileGDB API, unpacked from SupportExec.bin) write and read
    ' the file-geodatabase format; no small replacement does that, so the export is checked up to the hand-over. A UTM 11N drawing with
    ' an open polyline on Roads and a closed one on Lots, all selected: the grid lists LOTS_PG (Polygon) and ROADS_PL (Polyline) with
    ' their counts, EPSG 32611 and the drawing system; Accept writes the hand-over data set (tempfile.xml: a table per layer, the
    ' extents and the vertex list), then starting the missing program fails.
    <Fact>
    Public Sub GeodatabaseExportPreparesDataForBundledProgram()
        Dim Doc As Document = TestHost.NewDrawing("ALL")
        Project.DwgCodeSet("UTM84-11N")
        AddPolylineOn(Doc.Database, "Roads", False, 500000, 3762000, 500100, 3762000, 500100, 3762050)
        AddPolylineOn(Doc.Database, "Lots", True, 500200, 3762200, 500300, 3762200, 500300, 3762300)
        Dim XmlFil As String = IO.Path.GetTempPath() & "tempfile.xml"
        IO.File.Delete(XmlFil)
        Dim Failure As System.Exception = Nothing
        FormDriver.OnNextDialog(Sub(F)
                                    Dim Tab As TabControl = Ctl(Of TabControl)(F, "TabCon")
                                    Tab.SelectedTab = Tab.TabPages("ExpPag")
                                    Click(F, "ExpSel")
                                    Dim Grd As DataGridView = Ctl(Of DataGridView)(F, "ExpGrd")
                                    Dim Rows As String() = Enumerable.Range(0, Grd.RowCount).Select(Function(R) String.Join("|", Enumerable.Range(1, 5).Select(Function(C) CStr(Grd.Item(C, R).Value)))).ToArray()
                                    Assert.Equal({"LOTS_PG|1|Polygon|32611|UTM84-11N", "ROADS_PL|1|Polyline|32611|UTM84-11N"}, Rows)
                                    Ctl(Of TextBox)(F, "FilFol").Text = IO.Path.Combine(NewFolder(), "out.gdb")
                                    Failure = Xunit.Record.Exception(Sub() Click(F, "Accept"))
                                End Sub)
        AcApp.ShowModalDialog(New MapFileGdb())
        Assert.IsAssignableFrom(Of System.ComponentModel.Win32Exception)(Failure)
        Assert.True(IO.File.Exists(XmlFil))
        Dim Dat As New DataSet
        Dat.ReadXmlSchema(IO.Path.ChangeExtension(XmlFil, ".xsd"))
        Dat.ReadXml(XmlFil)
        IO.File.Delete(XmlFil) : IO.File.Delete(IO.Path.ChangeExtension(XmlFil, ".xsd"))
        Dim Prj As DataTable = Dat.Tables("_ALLPRJ_")
        Dim Roads As DataRow = Prj.Select("TblNam = 'ROADS_PL'").Single()
        Assert.Equal("Polyline", CStr(Roads("ShpTyp")))
        Assert.Equal(32611, CInt(Roads("EpsCod")))
        Assert.Equal({500000.0, 500100.0, 3762000.0, 3762050.0}, {CDbl(Roads("EasMin")), CDbl(Roads("EasMax")), CDbl(Roads("NorMin")), CDbl(Roads("NorMax"))})
        ' ROADS_PL's row points at its three vertices in the shared vertex list; the polygon stores its ring without the closing vertex
        Dim Row As DataRow = Dat.Tables("ROADS_PL").Rows(0)
        Dim Pts As DataTable = Dat.Tables("_ALLPTS_")
        Dim Xy As String() = Enumerable.Range(CInt(Row("_CRDBEG_")), CInt(Row("_CRDEND_")) - CInt(Row("_CRDBEG_")) + 1).
            Select(Function(I) Pts.Select("I = " & I).Single()).Select(Function(P) CDbl(P("X")) & "," & CDbl(P("Y"))).ToArray()
        Assert.Equal({"500000,3762000", "500100,3762000", "500100,3762050"}, Xy)
        Dim Lot As DataRow = Dat.Tables("LOTS_PG").Rows(0)
        Assert.Equal(3, CInt(Lot("_CRDEND_")) - CInt(Lot("_CRDBEG_")) + 1)
    End Sub

    ' Rules and error paths of the Map/GIS dialogs, each answered by a message and nothing done:
    ' the geodatabase dialog with nothing listed to import, or an export selection without an output folder; the shapefile manager
    ' with a folder that doesn't exist, and its export with no folder chosen; the publish wizard's Google output without an API key
    ' (stays on the first page), "selected objects" with none picked (stays on the geometry page), and Finish with no output file.
    <Fact>
    Public Sub MapDialogsRefuseIncompleteInput()
        Dim Doc As Document = TestHost.NewDrawing("ALL")
        Project.DwgCodeSet("UTM84-11N")
        AddPolylineOn(Doc.Database, "Roads", False, 500000, 3762000, 500100, 3762000)
        Dim Before As Integer = ModelEntities(Of Entity)(Doc.Database).Count

        FormDriver.OnNextDialog(Sub(F)
                                    Dim Tab As TabControl = Ctl(Of TabControl)(F, "TabCon")
                                    Tab.SelectedTab = Tab.TabPages("ImpPag")
                                    Click(F, "Accept")
                                    Assert.Contains("Nothing To Do!", TestHost.Output.ToString())
                                    Tab.SelectedTab = Tab.TabPages("ExpPag")
                                    Click(F, "ExpSel")
                                    Ctl(Of TextBox)(F, "FilFol").Text = ""
                                    Click(F, "Accept")
                                    Assert.Contains("No Output Folder Designated!", TestHost.Output.ToString())
                                    Assert.True(F.Visible)
                                End Sub)
        AcApp.ShowModalDialog(New MapFileGdb())

        Dim OldFol As Object = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "MapShpMan", "ImpFol", "")
        Try
            FormDriver.OnNextDialog(Sub(F)
                                        Ctl(Of TextBox)(F, "ImpFol").Text = IO.Path.Combine(NewFolder(), "missing")
                                        Click(F, "ImpFil")
                                        Assert.Contains("Invalid Import Folder Selected", TestHost.Output.ToString())
                                        Assert.Equal(0, Ctl(Of DataGridView)(F, "ImpGrd").RowCount)
                                        Dim Tab As TabControl = Ctl(Of TabControl)(F, "TabCon")
                                        Tab.SelectedTab = Tab.TabPages("TabExp")
                                        Ctl(Of TextBox)(F, "ExpFol").Text = ""
                                        Click(F, "ExpPrc")
                                        Assert.Contains("Invalid Output Folder Selected", TestHost.Output.ToString())
                                        Assert.True(F.Visible)
                                    End Sub)
            AcApp.ShowModalDialog(New MapShapeMan())
        Finally
            RestoreShapeFolder(OldFol)
        End Try

        FormDriver.OnNextDialog(Sub(F)
                                    Dim Tab As TabControl = Ctl(Of TabControl)(F, "TabCon")
                                    Ctl(Of RadioButton)(F, "OutGmp").Checked = True
                                    Ctl(Of TextBox)(F, "GmpKey").Text = ""
                                    Click(F, "PrgFor")
                                    Assert.Contains("Google API Key Blank", TestHost.Output.ToString())
                                    Assert.Equal("TabBeg", Tab.SelectedTab.Name)
                                    Ctl(Of RadioButton)(F, "OutKml").Checked = True
                                    Click(F, "PrgFor")
                                    Ctl(Of RadioButton)(F, "GeoUsd").Checked = True
                                    Click(F, "PrgFor")
                                    Assert.Contains("No Objects Selected", TestHost.Output.ToString())
                                    Assert.Equal("TabGeo", Tab.SelectedTab.Name)
                                    Ctl(Of RadioButton)(F, "GeoUsl").Checked = True
                                    Click(F, "PrgFor")
                                    Click(F, "PrgFor")
                                    Assert.Equal("TabFin", Tab.SelectedTab.Name)
                                    Ctl(Of TextBox)(F, "FilNam").Text = ""
                                    Click(F, "PrgFor")
                                    Assert.Contains("Output file is blank!", TestHost.Output.ToString())
                                End Sub)
        AcApp.ShowModalDialog(New MapPublish())
        Assert.Equal(Before, ModelEntities(Of Entity)(Doc.Database).Count)
    End Sub

    ' MapShpMan export: in Group Name mode a drawing group holding no objects, Empty (01), is listed; building the export tree gives
    ' the drawing node with the group's node (Object Data, Object Properties) and echoes that no data table matches it.
    <Fact>
    Public Sub ShapefileManagerExportTreeWithEmptyGroup()
        Dim Doc As Document = TestHost.NewDrawing()
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
            Dim Grps As DBDictionary = Tr.GetObject(Doc.Database.GroupDictionaryId, OpenMode.ForWrite)
            Dim Grp As New Group("", True)
            Grps.SetAt("Empty (01)", Grp)
            Tr.AddNewlyCreatedDBObject(Grp, True)
            Tr.Commit()
        End Using
        FormDriver.OnNextDialog(Sub(F)
                                    Dim Tab As TabControl = Ctl(Of TabControl)(F, "TabCon")
                                    Tab.SelectedTab = Tab.TabPages("TabExp")
                                    Dim Cbo As ToolStripComboBox = Ctl(Of ToolStripComboBox)(F, "ExpCbo")
                                    Cbo.SelectedIndex = -1
                                    Cbo.SelectedIndex = Cbo.Items.IndexOf("Group Name")
                                    Assert.Equal({"Empty (01)"}, Ctl(Of CheckedListBox)(F, "ExpLst").Items.Cast(Of String).ToArray())
                                    Click(F, "ExpCol")
                                    Dim Nod As TreeNode = Assert.Single(Assert.Single(Ctl(Of TreeView)(F, "ExpTre").Nodes.Cast(Of TreeNode)).Nodes.Cast(Of TreeNode))
                                    Assert.Equal("Empty (01)", Nod.Text)
                                    Assert.Equal({"Object Data", "Object Properties"}, Nod.Nodes.Cast(Of TreeNode).Select(Function(N) N.Text).ToArray())
                                    Assert.Contains("Collection [Empty (01)] Does Not Match Any Collection", TestHost.Output.ToString())
                                End Sub)
        AcApp.ShowModalDialog(New MapShapeMan())
    End Sub

    ' MapShpMan settings: a settings file (one "File¦Checked¦Draw¦Properties" line a row, "|" between mappings) opened with Import
    ' Settings sets the listed row (matched without case) and leaves the others; a line for a file not listed is ignored.
    <Fact>
    Public Sub ShapefileManagerReadsSettingsFile()
        TestHost.NewDrawing()
        Dim OldFol As Object = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "MapShpMan", "ImpFol", "")
        Dim Dir As String = NewFolder()
        WriteShapes(IO.Path.Combine(Dir, "roads.shp"), ShapeSupport.ShapeType.Polyline, New List(Of Tuple(Of Point3d(), String, String)) From {Rec("First", "Main", 0, 0, 10, 0)})
        WriteShapes(IO.Path.Combine(Dir, "wells.shp"), ShapeSupport.ShapeType.Point, New List(Of Tuple(Of Point3d(), String, String)) From {Rec("W1", "Deep", 7, 8)})
        Dim SmsFil As String = IO.Path.Combine(Dir, "setup.sms")
        IO.File.WriteAllLines(SmsFil, {"ROADS¦False¦Polyline3d¦Layer=Roads_[TYPE]|Description=[NAME]", "lakes¦True¦Point¦Layer=Water"})
        Try
            FormDriver.OnNextDialog(Sub(F)
                                        Ctl(Of TextBox)(F, "ImpFol").Text = Dir
                                        Click(F, "ImpFil")
                                        FormDriver.AnswerNextFileDialog(SmsFil)
                                        Click(F, "ImpImp")
                                        Dim Grd As DataGridView = Ctl(Of DataGridView)(F, "ImpGrd")
                                        Assert.Equal({"roads", "False", "Polyline3d", "Layer=Roads_[TYPE]" & vbCrLf & "Description=[NAME]"}, {1, 0, 4, 5}.Select(Function(C) CStr(Grd.Item(C, 0).Value)).ToArray())
                                        Assert.Equal({"wells", "True", "Point", ""}, {1, 0, 4, 5}.Select(Function(C) CStr(Grd.Item(C, 1).Value)).ToArray())
                                        ' the current row's mappings are shown in the property grid
                                        Dim Prp As DataGridView = Ctl(Of DataGridView)(F, "PrpGrd")
                                        Assert.Equal({"Layer=Roads_[TYPE]", "Description=[NAME]"}, Prp.Rows.Cast(Of DataGridViewRow).Where(Function(R) Not R.IsNewRow).Select(Function(R) CStr(R.Cells(0).Value) & "=" & CStr(R.Cells(1).Value)).ToArray())
                                    End Sub)
            AcApp.ShowModalDialog(New MapShapeMan())
        Finally
            RestoreShapeFolder(OldFol)
        End Try
    End Sub

End Class
