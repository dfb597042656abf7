Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports WinForms = System.Windows.Forms
Imports TorneTix
Imports DotNetSupp

''' <summary>
''' Projection and coordinates: the drawing is set to UTM zone 11 North (WGS84, metres), the alternate system is LL84.
''' On the central meridian (117 W) a UTM easting is 500000; latitude 34 N lies at northing 3762155.978.
''' </summary>
Public Class ProjectionTests
    Implements IDisposable

    Private Const DwgSys As String = "UTM84-11N"
    ' the settings these tests change, put back after each test
    Private ReadOnly OldAlt() As Object = {AppSupport.AppAltSys, AppSupport.AppAltSph, AppSupport.AppAltPln, AppSupport.AppAltDec, AppSupport.AppLstGps}
    Private ReadOnly OldReg As New Dictionary(Of String, Object)
    Private Shared ReadOnly RegKeys() As String = {"PrjAltCrd|AltSys", "PrjAltCrd|SphTpl", "PrjAltCrd|PlnTpl", "PrjAltCrd|AltDec", "PrjWebSrv|GeoCod", "PrjWebSrv|GnsQue", "PrjWebSrv|OsmMap", "PrjWebSrv|SlpTil", "PrjGpsTrk|PrtNam"}

    Public Sub New()
        For Each RegKey In RegKeys
            OldReg(RegKey) = GenRegistry.RegGetValue(AppSupport.AppKey, RegKey.Split("|"c)(0), RegKey.Split("|"c)(1), Nothing)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        AppSupport.AppAltSys = OldAlt(0) : AppSupport.AppAltSph = OldAlt(1) : AppSupport.AppAltPln = OldAlt(2) : AppSupport.AppAltDec = OldAlt(3) : AppSupport.AppLstGps = OldAlt(4)
        For Each RegKey In RegKeys
            Using SubKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\" & AppSupport.AppKey & "\" & RegKey.Split("|"c)(0), True)
                If OldReg(RegKey) Is Nothing Then
                    If SubKey IsNot Nothing Then SubKey.DeleteValue(RegKey.Split("|"c)(1), False)
                Else
                    GenRegistry.RegPutValue(AppSupport.AppKey, RegKey.Split("|"c)(0), RegKey.Split("|"c)(1), OldReg(RegKey))
                End If
            End Using
        Next
        Autodesk.StandIn.FormDriver.Clear()
    End Sub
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

    ' PrjOsmImp, PrjGeoCod, PrjSlpTil against the geo web service program started as the README says (its address kept under PrjWebSrv).
    <Fact>
    Public Sub WebServicesFromLocalData()
        Dim DatFol As String = NewFolder()
        IO.File.WriteAllLines(IO.Path.Combine(DatFol, "places.csv"), {"name,class,state,lat,lon,address", "Depot,building,CA,34.0,-117.0,1 Main Street"})
        IO.File.WriteAllText(IO.Path.Combine(DatFol, "map.osm"),
            "<osm version=""0.6""><node id=""1"" lat=""34.0"" lon=""-117.0""/><node id=""2"" lat=""34.001"" lon=""-117.0""/><node id=""3"" lat=""35.0"" lon=""-118.0""/><node id=""4"" lat=""35.001"" lon=""-118.0""/>" &
            "<way id=""10""><nd ref=""1""/><nd ref=""2""/><tag k=""highway"" v=""residential""/></way><way id=""11""><nd ref=""3""/><nd ref=""4""/></way></osm>")
        Using Srv As New Responder("GeoWebService", DatFol)
            For Each SrvKey In {"GeoCod", "OsmMap", "SlpTil"}
                GenRegistry.RegPutValue(AppSupport.AppKey, "PrjWebSrv", SrvKey, Srv.Address)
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

    '
    ' Dialogs and palettes, driven through their controls
    '
    Private Shared Function Ctl(Of T As WinForms.Control)(Frm As WinForms.Control, CtlNam As String) As T
        Return CType(Frm.Controls.Find(CtlNam, True).Single, T)
    End Function
    Private Shared Sub Click(Frm As WinForms.Control, CtlNam As String)
        Ctl(Of WinForms.Button)(Frm, CtlNam).PerformClick()
    End Sub
    Private Shared Function Inv(Val As Double) As String
        Return Val.ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

    ' PrjCnvLlc: latitude/longitude to drawing coordinates and back.
    <Fact>
    Public Sub ConvertLatLonDialog()
        UtmDrawing()
        Dim CrdX As String = "", LatStr As String = ""
        Autodesk.StandIn.FormDriver.Drive(New PrjCnvLatLon, Sub(F)
                                                                Ctl(Of WinForms.TextBox)(F, "LatVal").Text = "34" : Ctl(Of WinForms.TextBox)(F, "LonVal").Text = "-117"
                                                                Click(F, "ToDwg")
                                                                CrdX = Ctl(Of WinForms.TextBox)(F, "CrdX").Text
                                                                Ctl(Of WinForms.TextBox)(F, "CrdY").Text = Inv(NorthAt34 + 1109.0)
                                                                Click(F, "ToGeo")
                                                                LatStr = Ctl(Of WinForms.TextBox)(F, "LatVal").Text
                                                            End Sub)
        Assert.Equal(500000.0, Double.Parse(CrdX), 3)
        Assert.Equal(34.01, Double.Parse(LatStr), 3)
    End Sub

    ' PrjCrdEnt: a coordinate typed in LL84 becomes a point in the drawing's system.
    <Fact>
    Public Sub CoordEntryDialogAddsPoint()
        Dim Doc = UtmDrawing()
        Autodesk.StandIn.FormDriver.Drive(New PrjCoordEntry, Sub(F)
                                                                 Assert.Equal("LL84", Ctl(Of WinForms.TextBox)(F, "SysNam").Text)
                                                                 Ctl(Of WinForms.TextBox)(F, "CrdX").Text = "-117" : Ctl(Of WinForms.TextBox)(F, "CrdY").Text = "34" : Ctl(Of WinForms.TextBox)(F, "CrdZ").Text = "5"
                                                                 Click(F, "Accept")
                                                             End Sub)
        Dim Pnt As DBPoint = Model(Of DBPoint)(Doc).Single
        Assert.Equal(500000.0, Pnt.Position.X, 3)
        Assert.Equal(NorthAt34, Pnt.Position.Y, 2)
        Assert.Equal(5.0, Pnt.Position.Z)
    End Sub

    ' PrjAltLst: picked points listed with their LL84 coordinates, written to a CSV file.
    <Fact>
    Public Sub AltListDialogExports()
        UtmDrawing("500000," & Inv(NorthAt34), "")
        Dim CsvFil As String = IO.Path.Combine(NewFolder, "alt.csv")
        Autodesk.StandIn.FormDriver.Drive(New PrjAltList, Sub(F)
                                                              Click(F, "PntSel")
                                                              Ctl(Of WinForms.TextBox)(F, "ExpFil").Text = CsvFil
                                                              Click(F, "LstExp")
                                                          End Sub)
        Dim CsvLns() As String = IO.File.ReadAllLines(CsvFil)
        Assert.Equal("Number,X,Y,Z,LL84 X,LL84 Y", CsvLns(0))
        Assert.Equal("1,500000.000," & NorthAt34.ToString("F3", Globalization.CultureInfo.InvariantCulture) & ",0.000,-117.00000000,34.00000000", CsvLns(1))
    End Sub

    ' PrjAltGrd: the LL84 grid over a window: the meridian 117 W is the vertical line at easting 500000, labelled at its foot.
    <Fact>
    Public Sub AltGridDialogDrawsGrid()
        Dim Doc = UtmDrawing("499000," & Inv(NorthAt34 - 1000), "501000," & Inv(NorthAt34 + 1000))
        Autodesk.StandIn.FormDriver.Drive(New PrjAltGrid, Sub(F)
                                                              Assert.Equal("0.01", Ctl(Of WinForms.TextBox)(F, "GrdInt").Text)
                                                              Click(F, "Accept")
                                                          End Sub)
        Dim Lines As List(Of Polyline) = Model(Of Polyline)(Doc)
        Assert.True(Lines.Count >= 3, Lines.Count.ToString)
        Assert.True(Lines.All(Function(L) L.Layer = "ALT-GRID"))
        Assert.Contains(Lines, Function(L) Enumerable.Range(0, L.NumberOfVertices).All(Function(I) Math.Abs(L.GetPoint2dAt(I).X - 500000) < 0.01))
        Assert.Contains(Model(Of DBText)(Doc), Function(T) T.TextString = "-117.000000")
        Assert.Contains("Grid Lines: " & Lines.Count, TestHost.Output.ToString)
    End Sub

    ' PrjFndSys: the systems in metres whose extents hold a coordinate; the chosen one is assigned to the drawing.
    <Fact>
    Public Sub FindSystemDialogAssigns()
        TestHost.NewDrawing()
        Dim OldUni As Object = Application.GetSystemVariable("INSUNITS")
        Application.SetSystemVariable("INSUNITS", CShort(6))
        Autodesk.StandIn.FormDriver.Drive(New PrjFindSystem, Sub(F)
                                                                 Ctl(Of WinForms.TextBox)(F, "CrdX").Text = "500000" : Ctl(Of WinForms.TextBox)(F, "CrdY").Text = Inv(NorthAt34)
                                                                 Click(F, "FndSys")
                                                                 Dim SysLst As WinForms.ListBox = Ctl(Of WinForms.ListBox)(F, "SysLst")
                                                                 Assert.Contains("UTM84-11N", SysLst.Items.Cast(Of String))
                                                                 Assert.DoesNotContain("LL84", SysLst.Items.Cast(Of String))
                                                                 SysLst.SelectedItem = "UTM84-11N"
                                                                 Assert.Contains("UTM", Ctl(Of WinForms.Label)(F, "SysDes").Text)
                                                                 Click(F, "Accept")
                                                             End Sub)
        Application.SetSystemVariable("INSUNITS", OldUni)
        Assert.Equal("UTM84-11N", Project.DwgCodeGet)
    End Sub

    ' PrjDwgSys: a system typed by its EPSG code is assigned; an unknown name is refused with a message.
    <Fact>
    Public Sub DwgSysDialogAssigns()
        TestHost.NewDrawing()
        Autodesk.StandIn.FormDriver.Drive(New PrjDwgSysSet, Sub(F)
                                                                Ctl(Of WinForms.TextBox)(F, "SysNam").Text = "NoSuchSystem"
                                                                Click(F, "Accept")
                                                            End Sub)
        Assert.False(Project.SystemAssigned)
        Assert.Contains("Coordinate system not found: NoSuchSystem", TestHost.Output.ToString)
        Dim UniStr As String = ""
        Autodesk.StandIn.FormDriver.Drive(New PrjDwgSysSet, Sub(F)
                                                                Ctl(Of WinForms.TextBox)(F, "SysNam").Text = "32611"
                                                                Ctl(Of WinForms.TextBox)(F, "SysNam").Focus()
                                                                Ctl(Of WinForms.TextBox)(F, "SysNam").Text = "UTM84-11N"
                                                                Click(F, "Accept")
                                                            End Sub)
        Assert.Equal("UTM84-11N", Project.DwgCodeGet)
    End Sub

    ' PrjObjTrn: selected objects moved from LL84 into the drawing's system.
    <Fact>
    Public Sub ObjectTransformDialogMovesObjects()
        Dim Doc = UtmDrawing()
        Dim LinOid As ObjectId = AddEnt(Doc, New Line(New Point3d(-117.0, 34.0, 0), New Point3d(-117.0, 34.01, 0)))
        HostIOFeed(LinOid.Handle.ToString)
        Autodesk.StandIn.FormDriver.Drive(New PrjObjectTran, Sub(F)
                                                                 Assert.Equal("LL84", Ctl(Of WinForms.TextBox)(F, "SrcNam").Text)
                                                                 Assert.Equal(DwgSys, Ctl(Of WinForms.TextBox)(F, "TarNam").Text)
                                                                 Click(F, "Accept")
                                                             End Sub)
        Dim Lin As Line = Model(Of Line)(Doc).Single
        Assert.Equal(500000.0, Lin.StartPoint.X, 3)
        Assert.Equal(NorthAt34, Lin.StartPoint.Y, 2)
        Assert.Equal(1109.0, Lin.Length, 0)
        Assert.Contains("Objects Transformed: 1", TestHost.Output.ToString)
    End Sub

    ' PrjXmlFil: a LandXML file's CgPoints (northing easting elevation) written in another system, the file naming it.
    <Fact>
    Public Sub LandXmlFileDialogTransforms()
        UtmDrawing()
        Dim Fol As String = NewFolder()
        Dim InpFil As String = IO.Path.Combine(Fol, "in.xml"), OutFil As String = IO.Path.Combine(Fol, "out.xml")
        IO.File.WriteAllText(InpFil, "<LandXML><CoordinateSystem name=""LL84""/><CgPoints><CgPoint name=""1"">34.0 -117.0 12.5</CgPoint></CgPoints></LandXML>")
        Autodesk.StandIn.FormDriver.Drive(New PrjLandXmlFile, Sub(F)
                                                                  Ctl(Of WinForms.TextBox)(F, "InpFil").Text = InpFil : Ctl(Of WinForms.TextBox)(F, "OutFil").Text = OutFil
                                                                  Click(F, "Accept")
                                                              End Sub)
        Dim OutDoc = XDocument.Load(OutFil)
        Dim Vals() As Double = OutDoc.Descendants("CgPoint").Single.Value.Split(" "c).Select(Function(V) Double.Parse(V, Globalization.CultureInfo.InvariantCulture)).ToArray
        Assert.Equal(NorthAt34, Vals(0), 2)
        Assert.Equal(500000.0, Vals(1), 3)
        Assert.Equal(12.5, Vals(2))
        Assert.Equal(DwgSys, OutDoc.Descendants("CoordinateSystem").Single.@name)
        Assert.Equal("32611", OutDoc.Descendants("CoordinateSystem").Single.@epsgCode)
        Assert.Contains("Points Transformed: 1", TestHost.Output.ToString)
    End Sub

    ' PrjDwgHar: the points of another drawing (in LL84) copied into this one, moved into its system.
    <Fact>
    Public Sub DwgHarvestDialogCopiesPoints()
        Dim DwgFil As String = IO.Path.Combine(NewFolder, "Src.dwg")
        Dim SrcDoc = TestHost.NewDrawing()
        Project.DwgCodeSet("LL84")
        AddEnt(SrcDoc, New DBPoint(New Point3d(-117.0, 34.0, 3.0)))
        SrcDoc.Database.SaveAs(DwgFil, DwgVersion.Current)
        Dim Doc = UtmDrawing()
        'PrjDwgHar needs no licence: run as the host runs the command
        Autodesk.StandIn.FormDriver.OnNextDialog(Sub(F)
                                                                 Ctl(Of WinForms.TextBox)(F, "FilNam").Text = DwgFil : Click(F, "FilAdd")
                                                                 Ctl(Of WinForms.TextBox)(F, "FilNam").Text = IO.Path.Combine(NewFolder, "Missing.dwg") : Click(F, "FilAdd")
                                                                 Assert.Equal(1, Ctl(Of WinForms.ListBox)(F, "FilLst").Items.Count)
                                                                 Click(F, "Accept")
                                                             End Sub)
        Autodesk.StandIn.CommandRunner.Execute("PrjDwgHar")
        Dim Pnt As DBPoint = Model(Of DBPoint)(Doc).Single
        Assert.Equal(500000.0, Pnt.Position.X, 3)
        Assert.Equal(NorthAt34, Pnt.Position.Y, 2)
        Assert.Contains("Points Harvested: 1", TestHost.Output.ToString)
    End Sub

    ' PrjExlPrc: sheet rows (CSV) with longitude, latitude and a name become named points in the drawing's system.
    <Fact>
    Public Sub ExcelParseDialogAddsPoints()
        Dim Doc = UtmDrawing()
        Dim CsvFil As String = IO.Path.Combine(NewFolder, "sheet.csv")
        IO.File.WriteAllLines(CsvFil, {"Lon,Lat,Name", "-117.0,34.0,Well"})
        Autodesk.StandIn.FormDriver.Drive(New PrjExcelParse, Sub(F)
                                                                 Assert.Equal("LL84", Ctl(Of WinForms.TextBox)(F, "SysNam").Text)
                                                                 Ctl(Of WinForms.TextBox)(F, "FilNam").Text = CsvFil : Click(F, "FilRed")
                                                                 Ctl(Of WinForms.ComboBox)(F, "NamCol").SelectedItem = "Name"
                                                                 Click(F, "Accept")
                                                             End Sub)
        Dim Pnt As DBPoint = Model(Of DBPoint)(Doc).Single
        Assert.Equal(500000.0, Pnt.Position.X, 3)
        Assert.Equal(NorthAt34, Pnt.Position.Y, 2)
        Assert.Equal("Well", Model(Of DBText)(Doc).Single.TextString)
    End Sub

    ' PrjGnsQue: a place name looked up by the geo web service program (started as the README says), the chosen place marked.
    <Fact>
    Public Sub GnisQueryDialogMarksPlace()
        Dim DatFol As String = NewFolder()
        IO.File.WriteAllLines(IO.Path.Combine(DatFol, "places.csv"), {"name,class,state,lat,lon", "Cedar Spring,Spring,CA,34.0,-117.0", "Cedar Peak,Summit,CA,35.0,-118.0"})
        Using Srv As New Responder("GeoWebService", DatFol)
            GenRegistry.RegPutValue(AppSupport.AppKey, "PrjWebSrv", "GnsQue", Srv.Address)
            Dim Doc = UtmDrawing()
            Autodesk.StandIn.FormDriver.Drive(New PrjGnisQuery, Sub(F)
                                                                    Ctl(Of WinForms.TextBox)(F, "QryNam").Text = "Cedar"
                                                                    Click(F, "QryRun")
                                                                    Dim ResLst As WinForms.ListBox = Ctl(Of WinForms.ListBox)(F, "ResLst")
                                                                    Assert.Equal(2, ResLst.Items.Count)
                                                                    ResLst.SelectedIndex = 0
                                                                    Click(F, "Accept")
                                                                End Sub)
            Dim Mrk As GeoPositionMarker = Model(Of GeoPositionMarker)(Doc).Single
            Assert.Equal("Cedar Spring", Mrk.Text)
            Assert.Equal("Spring", Mrk.Notes)
            Assert.Equal(500000.0, Mrk.Position.X, 3)
        End Using
    End Sub

    ' PrjGpsTrk (and LGP): the receiver's GGA fix becomes the last GPS position in drawing coordinates.
    <Fact>
    Public Sub GpsTrackPaletteReadsFix()
        UtmDrawing()
        Dim NmeFil As String = IO.Path.Combine(NewFolder, "gps.nmea")
        IO.File.WriteAllLines(NmeFil, {"$GPRMC,120000,A,3400.000,N,11700.000,W,0.0,0.0,010120,,", "$GPGGA,120000,3400.000,N,11700.000,W,1,08,0.9,123.4,M,,M,,*47"})
        Using Frm As New WinForms.Form, GpsTrk As New PrjGpsTrack
            Frm.Controls.Add(GpsTrk) : Frm.Show()
            Ctl(Of WinForms.TextBox)(GpsTrk, "PrtNam").Text = NmeFil
            Click(GpsTrk, "GpsStr")
            Assert.True(GpsTrk.ReadNext)
            Assert.Equal(500000.0, AppSupport.AppLstGps.X, 3)
            Assert.Equal(NorthAt34, AppSupport.AppLstGps.Y, 2)
            Assert.Equal(123.4, AppSupport.AppLstGps.Z, 6)
            Assert.False(GpsTrk.ReadNext)
        End Using
        'a port that is not there
        Using Frm As New WinForms.Form, GpsTrk As New PrjGpsTrack
            Frm.Controls.Add(GpsTrk) : Frm.Show()
            Ctl(Of WinForms.TextBox)(GpsTrk, "PrtNam").Text = IO.Path.Combine(NewFolder, "none")
            Click(GpsTrk, "GpsStr")
            Assert.False(GpsTrk.ReadNext)
            Assert.Contains("does not exist", Ctl(Of WinForms.Label)(GpsTrk, "GpsPos").Text)
        End Using
    End Sub

    ' PrjCurTrk: as the cursor moves, its place shown in drawing units, latitude/longitude and the alternate system.
    <Fact>
    Public Sub CursorTrackPaletteShowsPlace()
        Dim Doc = UtmDrawing()
        AppSupport.AppAltSph = "<YD>\P<XD>"
        Using Frm As New WinForms.Form, CurTrk As New PrjCursorTrack
            Frm.Controls.Add(CurTrk) : Frm.Show()
            Doc.Editor.MoveCursor(New Point3d(500000, NorthAt34, 0))
            Assert.Equal("500000.000, " & NorthAt34.ToString("F3"), Ctl(Of WinForms.Label)(CurTrk, "DwgCrd").Text)
            Assert.Equal("34.000000  -117.000000", Ctl(Of WinForms.Label)(CurTrk, "AltCrd").Text)
            Assert.NotEqual("", Ctl(Of WinForms.Label)(CurTrk, "GeoCrd").Text)
        End Using
    End Sub

    ' PrjAltSys: the alternate system typed by its EPSG code is resolved to its name; Accept keeps it, its templates and decimals.
    <Fact>
    Public Sub AltSysDialogSetsAlternate()
        UtmDrawing()
        GenRegistry.RegPutValue("C3DTools", "PrjAltCrd", "AltSys", "2230")
        Dim AliStr As String = "", UniStr As String = ""
        Autodesk.StandIn.FormDriver.Drive(New PrjAltSysSet, Sub(F)
                                                                Assert.Equal("CA83-VIF", Ctl(Of WinForms.TextBox)(F, "SysNam").Text)
                                                                AliStr = Ctl(Of WinForms.Label)(F, "SysAli").Text
                                                                Ctl(Of WinForms.TextBox)(F, "PlnTpl").Text = "E=<X> N=<Y>"
                                                                Ctl(Of WinForms.NumericUpDown)(F, "DecFld").Value = 3
                                                                Click(F, "Accept")
                                                            End Sub)
        Assert.Equal("2230", AliStr)
        Assert.Equal("CA83-VIF", AppSupport.AppAltSys)
        Assert.Equal("E=<X> N=<Y>", AppSupport.AppAltPln)
        Assert.Equal(3, AppSupport.AppAltDec)
        Assert.Equal("CA83-VIF", GenRegistry.RegGetValue("C3DTools", "PrjAltCrd", "AltSys", ""))
        GenRegistry.RegPutValue("C3DTools", "PrjAltCrd", "AltSys", "LL84")
        'the planar template labels a point in the new alternate system (US feet)
        Dim AltPnt As Point3d = Project.TransformPoint("LL84", "CA83-VIF", New Point3d(-116.25, 32.1666666666667, 0))
        Assert.Equal("E=6561666.7 N=1640416.7", Project.TemplateUpdate(AppSupport.AppAltPln, "CA83-VIF", AltPnt, 1))
    End Sub

    ' The system picker (Project.SelectSystem, ComSysSelect): opens on the system passed in; Accept returns the chosen row, Cancel nothing.
    <Fact>
    Public Sub SystemPickerReturnsChoice()
        UtmDrawing()
        Autodesk.StandIn.FormDriver.OnNextDialog(Sub(F)
                                                     Dim WrkGrd As WinForms.DataGridView = Ctl(Of WinForms.DataGridView)(F, "WrkGrd")
                                                     Assert.Equal("UTM84-11N", CStr(WrkGrd.Rows(WrkGrd.CurrentCell.RowIndex).Cells(0).Value))
                                                     Click(F, "Accept")
                                                 End Sub)
        Assert.Equal("UTM84-11N", Project.SelectSystem("UTM84-11N"))
        Autodesk.StandIn.FormDriver.OnNextDialog(Sub(F) Click(F, "Cancel"))
        Assert.Equal("", Project.SelectSystem("UTM84-11N"))
    End Sub

    ' PrjBlkPlc: with no data file read, nothing is placed and the user is told.
    <Fact>
    Public Sub BlockPlaceWithoutData()
        Dim Doc = UtmDrawing()
        Autodesk.StandIn.FormDriver.Drive(New PrjBlkPlace, Sub(F) Click(F, "Accept"))
        Assert.Contains("No Data Records Loaded From File", TestHost.Output.ToString)
        Assert.Empty(Model(Of BlockReference)(Doc))
    End Sub

    ' PrjBlkPlc: CSV rows (longitude, latitude, elevation, layer) placed as inserts of a block built from the columns, at their drawing places,
    ' each on the layer its Layer column names (the column picked when the file is read). The block holds one attribute a column,
    ' 1.6 apart: at Y 0, -1.6, -3.2, -4.8.
    <Fact>
    Public Sub BlockPlaceFromCsv()
        Dim Doc = UtmDrawing()
        Dim CsvFil As String = IO.Path.Combine(NewFolder, "blocks.csv")
        IO.File.WriteAllLines(CsvFil, {"Longitude,Latitude,Elevation,Layer", "-117.0,34.0,12.0,TREES-A", "-117.0,34.001,13.0,TREES-B"})
        Autodesk.StandIn.FormDriver.Drive(New PrjBlkPlace, Sub(F)
                                                               Autodesk.StandIn.FormDriver.AnswerNextFileDialog(CsvFil)
                                                               Click(F, "FilSel")
                                                               Assert.Equal("[Longitude]", Ctl(Of WinForms.ComboBox)(F, "BlkHor").Text)
                                                               Assert.Equal("[Latitude]", Ctl(Of WinForms.ComboBox)(F, "BlkVer").Text)
                                                               Click(F, "BlkBld")
                                                               Ctl(Of WinForms.ComboBox)(F, "BlkScl").Text = "1.0"
                                                               Click(F, "Accept")
                                                           End Sub)
        Dim Ins As List(Of BlockReference) = Model(Of BlockReference)(Doc)
        Assert.Equal(2, Ins.Count)
        Assert.Equal(500000.0, Ins(0).Position.X, 3)
        Assert.Equal(NorthAt34, Ins(0).Position.Y, 2)
        Assert.Equal(12.0, Ins(0).Position.Z, 6)
        Assert.Equal({"TREES-A", "TREES-B"}, Ins.Select(Function(I) I.Layer).ToArray())
        Using Trn As Transaction = Doc.Database.TransactionManager.StartTransaction
            Dim BlkDef As BlockTableRecord = Trn.GetObject(Ins(0).BlockTableRecord, OpenMode.ForRead)
            Dim AttY As Double() = BlkDef.Cast(Of ObjectId).Select(Function(I) Trn.GetObject(I, OpenMode.ForRead)).OfType(Of AttributeDefinition).Select(Function(A) Math.Round(A.Position.Y, 6)).ToArray()
            Assert.Equal({0.0, -1.6, -3.2, -4.8}, AttY)
        End Using
    End Sub

    ' PrjGooMap Link: a picked point as a map link holding its latitude and longitude.
    <Fact>
    Public Sub GooMapLinkFromPoint()
        GenRegistry.RegPutValue(AppSupport.AppKey, "PrjWebSrv", "OsmMap", "http://localhost/map")
        UtmDrawing("Link", "500000," & Inv(NorthAt34))
        PrjCmdUtils.GooMapCmds()
        Assert.Contains("DS> http://localhost/map?q=34.0000000,-117.0000000", TestHost.Output.ToString)
    End Sub

    ' PrjExtOpt: a drawing file that is not there is reported and nothing is assigned.
    <Fact>
    Public Sub ExternalDrawingMissing()
        UtmDrawing("", IO.Path.Combine(NewFolder, "None.dwg"), "")
        PrjCmdUtils.SetExternalDwgs()
        Assert.Contains("Not found: ", TestHost.Output.ToString)
        Assert.Contains("Drawings Assigned: 0", TestHost.Output.ToString)
    End Sub

    '
    ' Rules the jobs rest on
    '
    ' Transforms: same system gives the point back; a system that does not exist gives the origin (TransformPoint) or nothing changed (TemplateUpdate of LL84).
    <Fact>
    Public Sub TransformRules()
        UtmDrawing()
        Dim Pnt As New Point3d(1, 2, 3)
        Assert.Equal(Pnt, Project.TransformPoint("LL84", "LL84", Pnt))
        Assert.Equal(New Point3d, Project.TransformPoint("LL84", "NoSuchSystem", Pnt))
        Dim Ext As Extents3d = Project.TransformExtents("LL84", DwgSys, New Extents3d(New Point3d(-117.01, 33.99, 0), New Point3d(-116.99, 34.01, 0)))
        Assert.True(Ext.MinPoint.X < 500000 And Ext.MaxPoint.X > 500000)
        Assert.Equal(2, Project.ToLatLon(New List(Of Point3d) From {New Point3d(500000, NorthAt34, 0), New Point3d(500000, NorthAt34, 0)}).Count)
        Assert.Equal(-117.0, Project.ToLatLon(New Point3d(500000, NorthAt34, 0)).X, 9)
        Assert.Equal(New Point3d(500000, Math.Round(NorthAt34, 1), 0), Project.FromLatLon(New Point3d(-117, 34, 0), 1))
        Assert.Equal("DEG", Project.TemplateUpdate("DEG", "LL84", Pnt))
        Assert.Equal("N:2.00 E:1.00", Project.TemplateUpdate("N:<Y> E:<X>", DwgSys, Pnt))
        Assert.Equal(32611, Project.FindEpsgFromAlias(DwgSys))
        Assert.Equal("UTM84-11N", Project.FindAliasFromEpsg(32611))
        Assert.Equal("", Project.FindAliasFromEpsg(1))
        Assert.Equal("UTM, WGS84 Datum", Project.FindCategory(DwgSys))
        Assert.Contains(Project.Systems("USA, California"), Function(R) R.AutCod = "CA83-VIF" And R.EpsCod = 2230)
    End Sub

    ' FindProjection: a PRJ sidecar whose EPSG has no closing bracket after it is read by its name; an XML sidecar with the
    ' EPSG URN in an attribute is read by its code.
    <Fact>
    Public Sub FindProjectionReadsSidecars()
        Dim Fol As String = NewFolder()
        IO.File.WriteAllText(IO.Path.Combine(Fol, "site.prj"), "NAD83_UTM_Zone_11N +init=epsg:26911")
        Assert.Equal("UTM83-11", Project.FindProjection(IO.Path.Combine(Fol, "site.img")))
        IO.File.WriteAllText(IO.Path.Combine(Fol, "grid.xml"), "<metadata><crs href=""urn:ogc:def:crs:EPSG::32611""/><name>grid</name></metadata>")
        Assert.Equal("UTM84-11N", Project.FindProjection(IO.Path.Combine(Fol, "grid.img")))
        IO.Directory.Delete(Fol, True)
    End Sub

    ' ProjectX (as ComSupport and MapImport call it): points, lists and extents moved between two systems.
    <Fact>
    Public Sub ProjectXTransforms()
        Using PrjObj As New ProjectX("LL84", DwgSys)
            Dim Pnt As New Point3d(-117.0, 34.0, 7.0)
            PrjObj.TransformPoint(Pnt)
            Assert.Equal(500000.0, Pnt.X, 3)
            Assert.Equal(7.0, Pnt.Z)
            Dim HorVal As Double = -117.0, VerVal As Double = 34.0, ElvVal As Double = 1.0
            PrjObj.TransformXYZ(HorVal, VerVal, ElvVal)
            Assert.Equal(NorthAt34, VerVal, 2)
            Dim Ext As New Extents3d(New Point3d(-117.0, 34.0, 0), New Point3d(-116.99, 34.01, 0))
            PrjObj.TransformExtents(Ext)
            Assert.Equal(500000.0, Ext.MinPoint.X, 3)
        End Using
    End Sub

    ' GGA sentences: only a fix gives a place (south and west negative); other sentences and no-fix ones are refused.
    <Fact>
    Public Sub GgaParseRules()
        Dim GeoPnt As Point3d
        Assert.True(PrjGpsTrack.ParseGga("$GPGGA,120000,3330.000,S,07015.000,W,1,08,0.9,10.0,M,,M,,*47", GeoPnt))
        Assert.Equal(New Point3d(-70.25, -33.5, 10.0), GeoPnt)
        Assert.False(PrjGpsTrack.ParseGga("$GPGGA,120000,3330.000,S,07015.000,W,0,08,0.9,10.0,M,,M,,*47", GeoPnt))
        Assert.False(PrjGpsTrack.ParseGga("$GPRMC,120000,A,3400.000,N,11700.000,W,0.0,0.0,010120,,", GeoPnt))
        Assert.False(PrjGpsTrack.ParseGga("", GeoPnt))
    End Sub

    ' The geocoding answer: a flat JSON array of objects, string and number values, escapes kept.
    <Fact>
    Public Sub JsonRecordRules()
        Dim RecLst = PrjCmdUtils.JsonRecords("[{""name"":""A \""B\"""",""lat"":34.5,""lon"":-117},{""name"":""C""}]")
        Assert.Equal(2, RecLst.Count)
        Assert.Equal("34.5", RecLst(0)("lat"))
        Assert.Equal("-117", RecLst(0)("lon"))
        Assert.Equal("C", RecLst(1)("name"))
        Assert.Empty(PrjCmdUtils.JsonRecords(""))
    End Sub

End Class
