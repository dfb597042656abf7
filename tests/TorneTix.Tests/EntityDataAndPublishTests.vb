Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Gis.Map
Imports Autodesk.StandIn
Imports System.Windows.Forms
Imports TorneTix
Imports TorneTix.Tests.FiguresTests

''' <summary>Object data to and from properties (EntDatPrp), texts inside closed objects to object data (EntDatCon) and points published as web-map markers (MapFilPub): one test a job, through the job's own dialog or command target.</summary>
Public Class EntityDataAndPublishTests

    Private Shared Sub Drive(Of T As Form)(ByVal Dlg As T, ByVal Handler As Action(Of T))
        FormDriver.Clear()
        FormDriver.OnNextDialog(Sub(F As Form) Handler(CType(F, T)))
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(Dlg)
    End Sub

    ''' <summary>Defines an object-data table whose fields are given as name/type pairs.</summary>
    Private Shared Sub AddOdTable(ByVal Name As String, ParamArray Fields As Object())
        Dim Prj = HostMapApplicationServices.Application.ActiveProject
        Dim Defs As ObjectData.FieldDefinitions = Prj.MapUtility.NewODFieldDefinitions()
        For I As Integer = 0 To Fields.Length - 1 Step 2
            Defs.AddColumn(ObjectData.FieldDefinition.Create(CStr(Fields(I)), "", CType(Fields(I + 1), Constants.DataType)), I \ 2)
        Next
        Prj.ODTables.Add(Name, Defs, "", True)
    End Sub

    Private Shared Function OdData(ByVal Doc As Document, ByVal Oid As ObjectId, ByVal Key As String) As Dictionary(Of String, String)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Return EntityData.GetDataDict(Oid, Key)
        End Using
    End Function

    ' EntDatPrp: table PIPES (R real, LAY text), rows R<->Radius and LAY<->Layer. Properties to data: circles of radius 2
    ' (layer WATER) and 3 (GAS) get R 2 / 3 and LAY WATER / GAS, the line LAY ROAD (it has no radius: R stays 0). Then the
    ' first circle's data edited to R 4.5, LAY GAS and data to properties: that circle has radius 4.5 on GAS, the second
    ' keeps 3 on GAS, the line stays on ROAD.
    <Fact>
    Public Sub PropertyExchangeBothWays()
        Dim Doc As Document = TestHost.NewDrawing()
        AddOdTable("PIPES", "R", Constants.DataType.Real, "LAY", Constants.DataType.Character)
        Dim C1 As ObjectId = CurvesTests.AddEnt(Doc, New Circle(New Point3d(0, 0, 0), Vector3d.ZAxis, 2) With {.Layer = "WATER"})
        Dim C2 As ObjectId = CurvesTests.AddEnt(Doc, New Circle(New Point3d(10, 0, 0), Vector3d.ZAxis, 3) With {.Layer = "GAS"})
        Dim L1 As ObjectId = CurvesTests.AddEnt(Doc, New Line(New Point3d(0, 5, 0), New Point3d(10, 5, 0)) With {.Layer = "ROAD"})
        Dim Run = Sub(ToData As Boolean)
                      HostIOFeed(H(C1) & " " & H(C2) & " " & H(L1))
                      Drive(New EntDataProp(), Sub(F)
                                                   F.TblNam.SelectedItem = "OD¦PIPES"
                                                   F.WrkGrd.Rows.Add("R", "Radius")
                                                   F.WrkGrd.Rows.Add("LAY", "Layer")
                                                   F.PrpDat.Checked = ToData
                                                   F.DatPrp.Checked = Not ToData
                                                   F.SelObj.PerformClick()
                                                   F.Accept.PerformClick()
                                               End Sub)
                  End Sub
        Run(True)
        Assert.Equal({"2", "WATER"}, {OdData(Doc, C1, "OD¦PIPES")("R"), OdData(Doc, C1, "OD¦PIPES")("LAY")})
        Assert.Equal({"3", "GAS"}, {OdData(Doc, C2, "OD¦PIPES")("R"), OdData(Doc, C2, "OD¦PIPES")("LAY")})
        Assert.Equal({"0", "ROAD"}, {OdData(Doc, L1, "OD¦PIPES")("R"), OdData(Doc, L1, "OD¦PIPES")("LAY")})
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            EntityData.SetDataDict(C1, "OD¦PIPES", New Dictionary(Of String, String) From {{"R", "4.5"}, {"LAY", "GAS"}})
            T.Commit()
        End Using
        Run(False)
        Dim Cir As List(Of Circle) = AllOf(Of Circle)(Doc)
        Assert.Equal({4.5, 3.0}, Cir.Select(Function(C) C.Radius).ToArray())
        Assert.Equal({"GAS", "GAS"}, Cir.Select(Function(C) C.Layer).ToArray())
        Assert.Equal("ROAD", AllOf(Of Line)(Doc).Single().Layer)
    End Sub

    ' EntDatCon, option Layer, object-data table PARCEL (OWNER, ZONE): two squares with texts on layers OWNER and ZONE
    ' inside each: the first square gets OWNER Smith, ZONE R1, the second OWNER Jones, ZONE C2.
    <Fact>
    Public Sub ContainedTextToObjectData()
        Dim Doc As Document = TestHost.NewDrawing()
        AddOdTable("PARCEL", "OWNER", Constants.DataType.Character, "ZONE", Constants.DataType.Character)
        Dim S1 As ObjectId = AddPoly(Doc, True, 0, 0, 100, 0, 100, 100, 0, 100)
        Dim S2 As ObjectId = AddPoly(Doc, True, 200, 0, 300, 0, 300, 100, 200, 100)
        CurvesTests.AddEnt(Doc, New DBText() With {.Position = New Point3d(20, 60, 0), .Height = 1, .TextString = "Smith", .Layer = "OWNER"})
        CurvesTests.AddEnt(Doc, New DBText() With {.Position = New Point3d(20, 40, 0), .Height = 1, .TextString = "R1", .Layer = "ZONE"})
        CurvesTests.AddEnt(Doc, New DBText() With {.Position = New Point3d(220, 60, 0), .Height = 1, .TextString = "Jones", .Layer = "OWNER"})
        CurvesTests.AddEnt(Doc, New DBText() With {.Position = New Point3d(220, 40, 0), .Height = 1, .TextString = "C2", .Layer = "ZONE"})
        HostIOFeed(H(S1) & " " & H(S2))
        Drive(New EntDataCont(), Sub(F)
                                     F.OptLay.Checked = True
                                     F.ObjSel.PerformClick()
                                     F.Accept.PerformClick()
                                 End Sub)
        Assert.Equal({"Smith", "R1"}, {OdData(Doc, S1, "OD¦PARCEL")("OWNER"), OdData(Doc, S1, "OD¦PARCEL")("ZONE")})
        Assert.Equal({"Jones", "C2"}, {OdData(Doc, S2, "OD¦PARCEL")("OWNER"), OdData(Doc, S2, "OD¦PARCEL")("ZONE")})
    End Sub

    ' MapFilPub web pages: a UTM 11N drawing with two points on layer 0, on the central meridian at 34 N and 1 km east of it.
    ' Leaflet: two markers, the first at [34, -117] (lat, lng), the second about 0.0108 degrees east (1000.4 m on the ground
    ' at scale 0.9996, 92.3 km a degree at 34 N). Google: two markers at the same places.
    <Fact>
    Public Sub PublishPointsAsMarkers()
        Dim Doc As Document = TestHost.NewDrawing()
        Project.DwgCodeSet("UTM84-11N")
        CurvesTests.AddEnt(Doc, New DBPoint(New Point3d(500000, 3762155.978, 0)))
        CurvesTests.AddEnt(Doc, New DBPoint(New Point3d(501000, 3762155.978, 0)))
        Dim Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "tt-pub-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(Dir)
        For Each Out As String In {"OutLea", "OutGmp"}
            Dim OutFil As String = IO.Path.Combine(Dir, Out & ".htm")
            FormDriver.OnNextDialog(Sub(F)
                                        CType(F, MapPublish).GmpKey.Text = "KEY"
                                        MapFilesTests.PublishWizard(F, Out, OutFil, "0")
                                    End Sub)
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(New MapPublish())
            Dim Pat As String = If(Out = "OutLea", "markers\.push\(L\.marker\(\[([-\d.]+),([-\d.]+)\]", "position: new google\.maps\.LatLng\(([-\d.]+),([-\d.]+)\)")
            Dim Pos As Double()() = Text.RegularExpressions.Regex.Matches(IO.File.ReadAllText(OutFil), Pat).Cast(Of Text.RegularExpressions.Match).
                Select(Function(M) {Double.Parse(M.Groups(1).Value, Globalization.CultureInfo.InvariantCulture), Double.Parse(M.Groups(2).Value, Globalization.CultureInfo.InvariantCulture)}).ToArray()
            Assert.Equal(2, Pos.Length)
            Assert.Equal({34.0, -117.0}, Pos(0).Select(Function(V) Math.Round(V, 6)).ToArray())
            Assert.Equal(34.0, Pos(1)(0), 3)
            Assert.InRange(Pos(1)(1) + 117.0, 0.0108, 0.0109)
        Next
    End Sub

End Class
