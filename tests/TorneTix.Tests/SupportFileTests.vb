Imports System.Data
Imports System.Xml
Imports Autodesk.AutoCAD.Geometry
Imports TorneTix
Imports DotNetSupp

Public Class SupportFileTests

    ' ComSqlLite is a Friend module of the plug-in.
    Private Shared ReadOnly SqlModule As Type = GetType(AppLicense).Assembly.GetType("TorneTix.ComSqlLite", True)

    ' ComSqlLite: a data set written to a .sqlite file reads back with the same tables, column types and values.
    <Fact>
    Public Sub SqliteDataSetRoundTrip()
        Dim Fil As String = IO.Path.Combine(IO.Path.GetTempPath, "tt-sup-" & Guid.NewGuid.ToString("N") & ".sqlite")
        Dim Src As New DataSet
        Dim Tab As DataTable = Src.Tables.Add("Pts")
        Tab.Columns.Add("Name", GetType(String))
        Tab.Columns.Add("Num", GetType(Integer))
        Tab.Columns.Add("Elev", GetType(Double))
        Tab.Rows.Add("O'Neil", 7, 12.5)
        Tab.Rows.Add("B200", 8, -3.25)
        Try
            SqlModule.GetMethod("PutSqlDataSet").Invoke(Nothing, {Fil, Src})
            Assert.True(IO.File.Exists(Fil))
            Dim Got As DataSet = DirectCast(SqlModule.GetMethod("GetSqlDataSet").Invoke(Nothing, {Fil}), DataSet)
            Assert.Equal(IO.Path.GetFileNameWithoutExtension(Fil), Got.DataSetName)
            Dim Pts As DataTable = Got.Tables("Pts")
            Assert.NotNull(Pts)
            Assert.Equal(GetType(String), Pts.Columns("Name").DataType)
            Assert.Equal(GetType(Integer), Pts.Columns("Num").DataType)
            Assert.Equal(GetType(Double), Pts.Columns("Elev").DataType)
            Assert.Equal(2, Pts.Rows.Count)
            Assert.Equal("O'Neil", Pts.Rows(0)("Name"))
            Assert.Equal(8, Pts.Rows(1)("Num"))
            Assert.Equal(-3.25, CDbl(Pts.Rows(1)("Elev")), 9)
        Finally
            IO.File.Delete(Fil)
        End Try
    End Sub

    ' ComSqlLite: a Boolean column and a null number are saved and read back as they were (True, False; null, 1.5).
    <Fact>
    Public Sub SqliteDataSetKeepsBooleansAndNulls()
        Dim Fil As String = IO.Path.Combine(IO.Path.GetTempPath, "tt-sup-" & Guid.NewGuid.ToString("N") & ".sqlite")
        Dim Src As New DataSet
        Dim Tab As DataTable = Src.Tables.Add("Flags")
        Tab.Columns.Add("Done", GetType(Boolean))
        Tab.Columns.Add("Elev", GetType(Double))
        Tab.Rows.Add(True, DBNull.Value)
        Tab.Rows.Add(False, 1.5)
        Try
            SqlModule.GetMethod("PutSqlDataSet").Invoke(Nothing, {Fil, Src})
            Dim Got As DataTable = DirectCast(SqlModule.GetMethod("GetSqlDataSet").Invoke(Nothing, {Fil}), DataSet).Tables("Flags")
            Assert.Equal(GetType(Boolean), Got.Columns("Done").DataType)
            Assert.Equal({True, False}, Got.Rows.Cast(Of DataRow).Select(Function(R) CBool(R("Done"))).ToArray())
            Assert.True(Got.Rows(0).IsNull("Elev"))
            Assert.Equal(1.5, CDbl(Got.Rows(1)("Elev")), 9)
        Finally
            IO.File.Delete(Fil)
        End Try
    End Sub

    ' SupExtXmlFile: coordinates come in pairs or triples by srsDimension (any case, default 2), blanks around and between the
    ' numbers ignored and a partial last pair or triple skipped; attributes match without case.
    <Fact>
    Public Sub XmlCoordinatesAndAttributes()
        Dim Doc As New XmlDocument
        Doc.LoadXml("<r><a>1 2 3 4 5</a><b SRSDIMENSION=""3"">1,2,3 4,5,6</b><c srsDimension=""4"">1 2 3 4</c></r>")
        Dim Two As List(Of Point3d) = SupExtXmlFile.Coordinates(Doc.DocumentElement("a"))
        Assert.Equal(2, Two.Count)
        Assert.Equal(New Point3d(3, 4, 0), Two(1))
        Dim Three As List(Of Point3d) = SupExtXmlFile.Coordinates(Doc.DocumentElement("b"))
        Assert.Equal(New Point3d(4, 5, 6), Three(1))
        Assert.Empty(SupExtXmlFile.Coordinates(Doc.DocumentElement("c")))
        Dim Att As XmlAttributeCollection = Doc.DocumentElement("b").Attributes
        Assert.True(SupExtXmlFile.Contains(Att, "srsdimension"))
        Assert.Equal("3", SupExtXmlFile.TryFetch(Att, "SrsDimension", "2"))
        Assert.Equal("x", SupExtXmlFile.TryFetch(Att, "none", "x"))
        Doc.LoadXml("<r><d> 1  2, 3 4 </d><e srsDimension=""3"">1 2 3 4 5 6 7 8</e></r>")
        Assert.Equal({New Point3d(1, 2, 0), New Point3d(3, 4, 0)}, SupExtXmlFile.Coordinates(Doc.DocumentElement("d")).ToArray())
        Assert.Equal({New Point3d(1, 2, 3), New Point3d(4, 5, 6)}, SupExtXmlFile.Coordinates(Doc.DocumentElement("e")).ToArray())
    End Sub

    ' MapSupport: the map file dialogs offer the formats MapFile handles; the export list names the shapefile the
    ' export dialog takes out.
    <Fact>
    Public Sub MapFiltersListHandledFormats()
        Dim Imp As List(Of String) = MapSupport.MapImportFilters()
        Assert.Contains("Keyhole Markup Language Zipped (*.kmz)", Imp)
        Assert.Contains("GeoJSON File (*.geojson)", Imp)
        Assert.DoesNotContain(Imp, Function(f) f.EndsWith("(*.lin)"))
        Dim Exp As List(Of String) = MapSupport.MapExportFilters()
        Assert.True(Exp.Remove("ESRI Shape File (*.shp)"))
        Assert.DoesNotContain(Exp, Function(f) f.EndsWith("(*.kml)"))
        Assert.Contains("GPS Exchange Format (*.gpx)", Exp)
    End Sub

    ' MeshFile: a mesh with no triangles exports to binary STL (an 84-byte header and count 0) and reads back empty; under
    ' a comma-decimal culture (de-DE) the point 1.5,2.25,3 exports to CSV as "1.5,2.25,3".
    <Fact>
    Public Sub MeshFileEmptyStlAndCsvCulture()
        TestHost.NewDrawing()
        Dim Dir As String = IO.Path.Combine(IO.Path.GetTempPath, "tt-mesh-" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(Dir)
        Dim Cul As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Try
            Dim Stl As String = IO.Path.Combine(Dir, "empty.stl")
            Assert.True(New MeshFile().Export(Stl, 2))
            Assert.Equal(84L, New IO.FileInfo(Stl).Length)
            Dim Back As New MeshFile()
            Back.Import(Stl)
            Assert.Empty(Back.Triangles)
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            Dim Csv As String = IO.Path.Combine(Dir, "pts.csv")
            Dim Msh As New MeshFile()
            Msh.Points.Add(New Point3d(1.5, 2.25, 3))
            Assert.True(Msh.Export(Csv))
            Assert.Equal({"1.5,2.25,3"}, IO.File.ReadAllLines(Csv))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Cul
            IO.Directory.Delete(Dir, True)
        End Try
    End Sub


    ' CloudFile.Export to .csv writes X,Y,Z with a decimal point, also where the culture writes a decimal comma.
    <Fact>
    Public Sub CloudCsvUsesDecimalPoint()
        Dim FilNam As String = IO.Path.Combine(IO.Path.GetTempPath(), "cld-" & Guid.NewGuid().ToString("N") & ".csv")
        Dim OldCul As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Using Cld As New CloudFile
                Cld.AddPoint(1.5, 2.25, -3)
                Assert.True(Cld.Export(FilNam))
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = OldCul
        End Try
        Assert.Equal({"X,Y,Z", "1.5,2.25,-3"}, IO.File.ReadAllLines(FilNam))
    End Sub

End Class
