Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports TorneTix
Imports DotNetSupp

''' <summary>
''' Projection and coordinates: the drawing is set to UTM zone 11 North (WGS84, metres), the alternate system is LL84.
''' On the central meridian (117 W) a UTM easting is 500000; latitude 34 N lies at northing 3762155.978.
''' </summary>
Public Class ProjectionTests

    Private Const DwgSys As String = "UTM84-11N"
    Private Const NorthAt34 As Double = 3762155.978

    ''' <summary>A fresh drawing in UTM 11N with LL84 as the alternate system.</summary>
    Private Shared Function UtmDrawing(ParamArray Lines As String()) As Document
        Dim Doc As Document = TestHost.NewDrawing(Lines)
        Project.DwgCodeSet(DwgSys)
        AppSupport.AppAltSys = "LL84" : AppSupport.AppAltDec = 6
        Return Doc
    End Function

    Private Shared Function Model(Of T As Entity)(Doc As Document) As List(Of T)
        Dim Res As New List(Of T)
        Using Trn As Transaction = Doc.Database.TransactionManager.StartTransaction
            Dim ModRec As BlockTableRecord = Trn.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database), OpenMode.ForRead)
            For Each EntOid As ObjectId In ModRec
                Dim Ent = TryCast(Trn.GetObject(EntOid, OpenMode.ForRead), T)
                If Ent IsNot Nothing Then Res.Add(Ent)
            Next
            Trn.Commit()
        End Using
        Return Res
    End Function

    Private Shared Function AddEnt(Doc As Document, Ent As Entity) As ObjectId
        Using Trn As Transaction = Doc.Database.TransactionManager.StartTransaction
            Dim ModRec As BlockTableRecord = Trn.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database), OpenMode.ForWrite)
            AddEnt = ModRec.AppendEntity(Ent)
            Trn.AddNewlyCreatedDBObject(Ent, True)
            Trn.Commit()
        End Using
    End Function

    Private Shared Function NewFolder() As String
        NewFolder = IO.Path.Combine(IO.Path.GetTempPath, "PrjTests-" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(NewFolder)
    End Function

    ' DwgCodeSet / DwgCodeGet / SystemAssigned: the drawing's system is kept in its geo location data (CGEOCS), a new drawing has none.
    <Fact>
    Public Sub DrawingSystemAssigned()
        TestHost.NewDrawing()
        Assert.False(Project.SystemAssigned)
        UtmDrawing()
        Assert.Equal(DwgSys, Project.DwgCodeGet)
        Assert.True(Project.SystemAssigned)
        Assert.True(Project.IsProjected(DwgSys))
        Assert.False(Project.IsProjected("LL84"))
        Dim SysDet As Project.PrjDatRec = Project.SystemDetails()
        Assert.Equal(32611, SysDet.EpsCod)
        Assert.Equal("P", SysDet.SysTyp)
    End Sub

    ' AC: a point typed in LL84 is sent to the pending prompt in drawing units.
    <Fact>
    Public Sub AltCoordEntrySendsDrawingPoint()
        UtmDrawing("-117,34")
        PrjCmdUtils.AltCrdEntry()
        Autodesk.StandIn.CommandRunner.RunPending()
        Dim Sent As String = TestHost.Output.ToString
        Dim SntMat = Text.RegularExpressions.Regex.Match(Sent, "Command: ([-0-9.E]+),([-0-9.E]+),([-0-9.E]+)")
        Assert.True(SntMat.Success, Sent)
        Assert.Equal(500000.0, Double.Parse(SntMat.Groups(1).Value, Globalization.CultureInfo.InvariantCulture), 3)
        Assert.Equal(NorthAt34, Double.Parse(SntMat.Groups(2).Value, Globalization.CultureInfo.InvariantCulture), 1)
    End Sub

    ' PrjAltUdp (and the AC2 update): picked COGO points get LL84 UDPs holding their latitude and longitude (radians).
    <Fact>
    Public Sub AltPointUdpWritesLatLon()
        Dim Doc = UtmDrawing()
        Dim PntOid As ObjectId
        Using Trn As Transaction = Doc.Database.TransactionManager.StartTransaction
            PntOid = CivilApplication.ActiveDocument.CogoPoints.Add(New Point3d(500000, NorthAt34, 12.5), False)
            Trn.Commit()
        End Using
        HostIOFeed(PntOid.Handle.ToString)
        PrjCmdUtils.AltPointUdp()
        Using Trn As Transaction = Doc.Database.TransactionManager.StartTransaction
            Dim ClsObj As UDPClassification = UDPClassificationCollection.GetPointUDPClassifications(Doc.Database).Item("C3DTools.AltCoord")
            Dim CgoPnt As CogoPoint = Trn.GetObject(PntOid, OpenMode.ForRead)
            Dim LatUdp As UDPDouble = ClsObj.UDPs("LL84_Northing")
            Assert.Equal(AttributeTypeInfoDoubleDataType.Latitude, LatUdp.DataType)
            Assert.Equal(34.0 * Math.PI / 180.0, CgoPnt.GetUDPValue(LatUdp), 7)
            Assert.Equal(-117.0 * Math.PI / 180.0, CgoPnt.GetUDPValue(CType(ClsObj.UDPs("LL84_Easting"), UDPDouble)), 7)
            Assert.Equal(12.5, CgoPnt.GetUDPValue(CType(ClsObj.UDPs("LL84_Elevation"), UDPDouble)), 6)
            Trn.Commit()
        End Using
        Assert.Contains("Points Updated: 1", TestHost.Output.ToString)
    End Sub

    Private Shared Sub HostIOFeed(ParamArray Lines As String())
        Autodesk.StandIn.HostIO.Feed(Lines)
    End Sub

    ' PrjAltLbl: each picked point gets a label with its LL84 latitude and longitude, until Enter.
    <Fact>
    Public Sub AltLabelsShowLatLon()
        Dim Doc = UtmDrawing("500000," & NorthAt34.ToString(Globalization.CultureInfo.InvariantCulture), "")
        AppSupport.AppAltSph = "<YD>;<XD>"
        PrjCmdUtils.AltLabels()
        Dim Lbl As MText = Model(Of MText)(Doc).Single
        Assert.Equal("34.000000;-117.000000", Lbl.Contents)
        Assert.Equal(New Point3d(500000, NorthAt34, 0), Lbl.Location)
    End Sub

    ' PrjExtOpt: another drawing file gets the system typed (Enter takes the drawing's own).
    <Fact>
    Public Sub ExternalDrawingGetsSystem()
        Dim DwgFil As String = IO.Path.Combine(NewFolder, "Other.dwg")
        Using OthDbs As New Database(True, True)
            OthDbs.SaveAs(DwgFil, DwgVersion.Current)
        End Using
        UtmDrawing("", DwgFil, "")
        PrjCmdUtils.SetExternalDwgs()
        Using ChkDbs As New Database(False, True)
            ChkDbs.ReadDwgFile(DwgFil, IO.FileShare.Read, True, "")
            Using Trn As Transaction = ChkDbs.TransactionManager.StartTransaction
                Dim GeoDat As GeoLocationData = Trn.GetObject(ChkDbs.GeoDataObject, OpenMode.ForRead)
                Assert.Equal(DwgSys, GeoDat.CoordinateSystem)
            End Using
        End Using
        Assert.Contains("Drawings Assigned: 1", TestHost.Output.ToString)
    End Sub

    ' PrjGeoInv: 1000 m of grid northing on the central meridian is 1000.4 m on the ellipsoid (scale 0.9996), azimuth north.
    <Fact>
    Public Sub GeoInverseOnMeridian()
        UtmDrawing("500000," & NorthAt34.ToString(Globalization.CultureInfo.InvariantCulture), "500000," & (NorthAt34 + 1000).ToString(Globalization.CultureInfo.InvariantCulture))
        PrjCmdUtils.GeoInverse()
        Dim OutStr As String = TestHost.Output.ToString
        Dim DisMat = Text.RegularExpressions.Regex.Match(OutStr, "Ellipsoid Distance \(m\): ([0-9.]+)  Forward Azimuth: ([0-9.]+)")
        Assert.True(DisMat.Success, OutStr)
        Assert.Equal(1000.0 / 0.9996, Double.Parse(DisMat.Groups(1).Value), 1)
        Assert.True(Double.Parse(DisMat.Groups(2).Value) < 0.001 Or Double.Parse(DisMat.Groups(2).Value) > 359.999)
        Assert.Contains("Grid Distance: 1000.000", OutStr)
    End Sub

    ' Vincenty inverse: one degree of longitude on the equator is 111319.49 m, azimuth 90.
    <Fact>
    Public Sub InverseOnEquator()
        Dim FwdAzi, RevAzi As Double
        Assert.Equal(111319.491, PrjCmdUtils.Inverse(0, 0, 0, 1, FwdAzi, RevAzi), 2)
        Assert.Equal(90.0, FwdAzi, 6)
        Assert.Equal(0.0, PrjCmdUtils.Inverse(10, 10, 10, 10, FwdAzi, RevAzi))
    End Sub

    ' PrjGooMap Point: a typed "lat,lon" becomes a point at its drawing place.
    <Fact>
    Public Sub GooMapPointFromLatLon()
        Dim Doc = UtmDrawing("Point", "34,-117")
        PrjCmdUtils.GooMapCmds()
        Dim Pnt As DBPoint = Model(Of DBPoint)(Doc).Single
        Assert.Equal(500000.0, Pnt.Position.X, 3)
        Assert.Equal(NorthAt34, Pnt.Position.Y, 1)
    End Sub

    ' PrjMrkCmd Add (and the AC1 update): a marker at the picked point, labelled with its LL84 place by the spherical template.
    <Fact>
    Public Sub GeoMarkerLabelledInAltSystem()
        Dim Doc = UtmDrawing("Add", "500000," & NorthAt34.ToString(Globalization.CultureInfo.InvariantCulture), "")
        AppSupport.AppAltSph = "<YD>/<XD>"
        PrjCmdUtils.GeoMrkCmds()
        Dim Mrk As GeoPositionMarker = Model(Of GeoPositionMarker)(Doc).Single
        Assert.Equal("34.000000/-117.000000", Mrk.Text)
        Assert.Equal("LL84", Mrk.Notes)
        'moved, then Update refreshes the label from the new place
        Using Trn As Transaction = Doc.Database.TransactionManager.StartTransaction
            Dim MrkW As GeoPositionMarker = Trn.GetObject(Mrk.ObjectId, OpenMode.ForWrite)
            MrkW.TransformBy(Matrix3d.Displacement(New Vector3d(0, 1000, 0)))
            Trn.Commit()
        End Using
        HostIOFeed("Update", Mrk.ObjectId.Handle.ToString)
        PrjCmdUtils.GeoMrkCmds()
        Assert.StartsWith("34.0090", Model(Of GeoPositionMarker)(Doc).Single.Text)
    End Sub

    ' PrjGtfExp then PrjGtfImp: stop points written to stops.txt with their latitude/longitude, and read back at the same places.
    <Fact>
    Public Sub GtfsStopsRoundTrip()
        Dim Doc = UtmDrawing()
        Dim PntOid As ObjectId = AddEnt(Doc, New DBPoint(New Point3d(500000, NorthAt34, 0)))
        Dim GtfFol As String = NewFolder()
        HostIOFeed(PntOid.Handle.ToString, GtfFol)
        PrjCmdUtils.GtfsExport()
        Dim StpLns() As String = IO.File.ReadAllLines(IO.Path.Combine(GtfFol, "stops.txt"))
        Assert.Equal("stop_id,stop_name,stop_lat,stop_lon", StpLns(0))
        Assert.Equal("1," & PntOid.Handle.ToString & ",34.0000000,-117.0000000", StpLns(1))
        IO.File.WriteAllLines(IO.Path.Combine(GtfFol, "stops.txt"), {"stop_id,stop_name,stop_lat,stop_lon", "7,Depot,34.0,-117.0", "8,Yard,34.001,-117.0"})
        Dim Imp = UtmDrawing(GtfFol)
        PrjCmdUtils.GtfsImport()
        Dim Pts As List(Of DBPoint) = Model(Of DBPoint)(Imp)
        Assert.Equal(2, Pts.Count)
        Assert.Equal(500000.0, Pts(0).Position.X, 3)
        Assert.Equal(NorthAt34, Pts(0).Position.Y, 1)
        Assert.Equal({"Depot", "Yard"}, Model(Of MText)(Imp).Select(Function(T) T.Contents).ToArray)
        Assert.Contains("Stops Read: 2", TestHost.Output.ToString)
    End Sub

    ' PrjGtfImp: a folder without stops.txt is refused.
    <Fact>
    Public Sub GtfsImportWithoutStops()
        Dim Doc = UtmDrawing(NewFolder)
        PrjCmdUtils.GtfsImport()
        Assert.Contains("No stops.txt found!", TestHost.Output.ToString)
        Assert.Empty(Model(Of Entity)(Doc))
    End Sub

    ' PrjOsmVue: a map link (#map=zoom/lat/lon) zooms the view to the tile round the place.
    <Fact>
    Public Sub OsmSetViewCentresOnPlace()
        UtmDrawing("https://www.openstreetmap.org/#map=16/34.0/-117.0")
        PrjCmdUtils.OsmSetView()
        Dim VewCtr As Point3d = Application.GetSystemVariable("VIEWCTR")
        Dim TilItm As Project.RowColItem = Project.TileNumbers(New Point3d(-117.0, 34.0, 0), 16)
        Dim TilPts As List(Of Point3d) = Project.FromLatLon(Project.TileExtents(TilItm, 16))
        Assert.InRange(VewCtr.X, TilPts.Min(Function(P) P.X), TilPts.Max(Function(P) P.X))
        Assert.InRange(VewCtr.Y, TilPts.Min(Function(P) P.Y), TilPts.Max(Function(P) P.Y))
        Assert.InRange(500000.0, TilPts.Min(Function(P) P.X), TilPts.Max(Function(P) P.X))
    End Sub

    ' PrjOsmImp, PrjGeoCod, PrjSlpTil against the local map service (the address kept under PrjWebSrv).
    <Fact>
    Public Sub WebServicesFromLocalData()
        Dim DatFol As String = NewFolder()
        IO.File.WriteAllLines(IO.Path.Combine(DatFol, "places.csv"), {"name,class,state,lat,lon,address", "Depot,building,CA,34.0,-117.0,1 Main Street"})
        IO.File.WriteAllText(IO.Path.Combine(DatFol, "map.osm"),
            "<osm version=""0.6""><node id=""1"" lat=""34.0"" lon=""-117.0""/><node id=""2"" lat=""34.001"" lon=""-117.0""/><node id=""3"" lat=""35.0"" lon=""-118.0""/><node id=""4"" lat=""35.001"" lon=""-118.0""/>" &
            "<way id=""10""><nd ref=""1""/><nd ref=""2""/><tag k=""highway"" v=""residential""/></way><way id=""11""><nd ref=""3""/><nd ref=""4""/></way></osm>")
        Using Srv As New GeoWebService.LocalGeoServer(DatFol)
            For Each SrvKey In {"GeoCod", "OsmMap", "SlpTil"}
                GenRegistry.RegPutValue(AppSupport.AppKey, "PrjWebSrv", SrvKey, Srv.BaseUrl)
            Next
            'OSM data in a box round the place: the way inside it, on a layer of its tag
            Dim Doc = UtmDrawing("499900," & (NorthAt34 - 100).ToString(Globalization.CultureInfo.InvariantCulture), "500100," & (NorthAt34 + 200).ToString(Globalization.CultureInfo.InvariantCulture))
            PrjCmdUtils.OsmGetData()
            Dim Way As Polyline = Model(Of Polyline)(Doc).Single
            Assert.Equal("OSM-HIGHWAY", Way.Layer)
            Assert.Equal(2, Way.NumberOfVertices)
            Assert.Equal(500000.0, Way.GetPoint2dAt(0).X, 3)
            Assert.Equal(NorthAt34, Way.GetPoint2dAt(0).Y, 1)
            'geocoding an address: a marker at its place
            Dim Geo = UtmDrawing("Main Street")
            PrjCmdUtils.GeoCoding()
            Dim Mrk As GeoPositionMarker = Model(Of GeoPositionMarker)(Geo).Single
            Assert.Equal(500000.0, Mrk.Position.X, 3)
            Assert.Equal(NorthAt34, Mrk.Position.Y, 1)
            Assert.Contains("Depot", Mrk.Text)
            'an address the service does not know
            UtmDrawing("Nowhere Road")
            PrjCmdUtils.GeoCoding()
            Assert.Contains("Address not found!", TestHost.Output.ToString)
            'slippy tiles: one outline a tile of the window, the tile fetched to the tile folder
            Dim TilItm As Project.RowColItem = Project.TileNumbers(New Point3d(-117.0, 34.0, 0), 12)
            Dim TilNam As String = "12_" & TilItm.ColVal & "_" & TilItm.RowVal & ".png"
            IO.Directory.CreateDirectory(IO.Path.Combine(DatFol, "tiles", "12", TilItm.ColVal.ToString))
            IO.File.WriteAllBytes(IO.Path.Combine(DatFol, "tiles", "12", TilItm.ColVal.ToString, TilItm.RowVal & ".png"), {137, 80, 78, 71})
            IO.File.Delete(IO.Path.Combine(IO.Path.GetTempPath, "SlippyTiles", TilNam))
            Dim Til = UtmDrawing("12", "500000," & NorthAt34.ToString(Globalization.CultureInfo.InvariantCulture), "500001," & (NorthAt34 + 1).ToString(Globalization.CultureInfo.InvariantCulture))
            PrjCmdUtils.SlippyTiles()
            Dim Tile As Polyline = Model(Of Polyline)(Til).Single
            Assert.True(Tile.Closed)
            Assert.Equal(4, Tile.NumberOfVertices)
            Assert.Contains("Tiles: 1", TestHost.Output.ToString)
            Assert.True(IO.File.Exists(IO.Path.Combine(IO.Path.GetTempPath, "SlippyTiles", TilNam)))
        End Using
    End Sub

    ' No service address set: nothing is fetched and the user is told.
    <Fact>
    Public Sub WebServiceNotSet()
        GenRegistry.RegPutValue(AppSupport.AppKey, "PrjWebSrv", "GeoCod", "")
        Dim Doc = UtmDrawing("Main Street")
        PrjCmdUtils.GeoCoding()
        Assert.Contains("Web service GeoCod not set!", TestHost.Output.ToString)
        Assert.Empty(Model(Of Entity)(Doc))
    End Sub

End Class
