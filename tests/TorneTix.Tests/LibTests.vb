Imports Autodesk.AutoCAD.Geometry
Imports TorneTix

' The program's own classes over the outside libraries: ShapeFile (shapefiles), LidarWriter/LidarReader (LAS).
Public Class LibTests

    ''' <summary>
    ''' Each call makes a new folder under the temp path, named from a fresh GUID, and returns
    ''' "data" plus the extension inside it. Tests therefore never share files, and the .dbf and
    ''' .shx files written next to a .shp stay in that folder.
    ''' </summary>
    Private Shared Function TempName(ByVal Ext As String) As String
        Dim Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "tt-lib-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(Dir)
        Return IO.Path.Combine(Dir, "data" & Ext)
    End Function

    <Fact>
    Public Sub ShapeFileWrittenIsReadBackWithShapesAndAttributes()
        ' Writes two PolylineZ records with three fields, then reopens the file and checks shapes,
        ' field definitions, attributes and extents.
        Dim FilNam As String = TempName(".shp")
        Using Shp As New ShapeFile
            Shp.Create(FilNam, ShapeSupport.ShapeType.PolylineZ)
            Shp.AddField("NAME", "C", 20, 0)
            ' Fields can be added by name, type, length and decimals, or as a ready-made
            ' DataField. Both forms are expected to read back the same way.
            Shp.AddField(New DotNetSupp.GenDataTable.DataField("DESCRIPTION", "C", 30, 0))
            Shp.AddField("LENGTH", "N", 12, 3)
            Shp.WritePoints(New List(Of List(Of Point3d)) From {New List(Of Point3d) From {New Point3d(100, 200, 5), New Point3d(110, 200, 6), New Point3d(110, 215, 7)}})
            Shp.WriteData(New Dictionary(Of String, String) From {{"NAME", "Ditch"}, {"DESCRIPTION", "north side"}, {"LENGTH", "25.000"}})
            ' A record with two parts: a list of two point lists makes one shape with two separate
            ' polylines.
            Shp.WritePoints(New List(Of List(Of Point3d)) From {
                New List(Of Point3d) From {New Point3d(90, 190, 1), New Point3d(95, 195, 2)},
                New List(Of Point3d) From {New Point3d(120, 230, 3), New Point3d(125, 231, 4)}})
            ' The key "name" is lower case and DESCRIPTION is left out. The readback below expects
            ' "Curb" under NAME and an empty string for the missing field.
            Shp.WriteData(New Dictionary(Of String, String) From {{"name", "Curb"}, {"LENGTH", "12.5"}})
            Assert.Empty(Shp.ErrorList)
        End Using
        Assert.True(IO.File.Exists(FilNam))
        Assert.True(IO.File.Exists(IO.Path.ChangeExtension(FilNam, ".dbf")))
        Assert.True(IO.File.Exists(IO.Path.ChangeExtension(FilNam, ".shx")))

        Using Shp As New ShapeFile
            Shp.Open(FilNam)
            Assert.Empty(Shp.ErrorList)
            Assert.Equal(2, Shp.Count)
            Assert.Equal(ShapeSupport.ShapeType.PolylineZ, Shp.FileType)
            ' 13 is the shapefile format's shape-type code for PolylineZ, so FileCode and FileType
            ' must agree.
            Assert.Equal(13, Shp.FileCode)
            ' dBASE field names are at most ten characters, so DESCRIPTION comes back cut to
            ' DESCRIPTIO, and the data keys use that name too.
            Assert.Equal({"NAME", "DESCRIPTIO", "LENGTH"}, Shp.FieldList.Select(Function(F) F.FldNam).ToArray)
            Assert.Equal("C", Shp.FieldList(0).FldTyp)
            Assert.Equal(20, Shp.FieldList(0).FldLen)
            Assert.Equal(3, Shp.FieldList(2).FldDec)

            Dim Rec1 As List(Of List(Of Point3d)) = Shp.ReadPoints(0)
            Assert.Single(Rec1)
            Assert.Equal({New Point3d(100, 200, 5), New Point3d(110, 200, 6), New Point3d(110, 215, 7)}, Rec1(0).ToArray)
            Dim Rec2 As List(Of List(Of Point3d)) = Shp.ReadPoints(1)
            Assert.Equal(2, Rec2.Count)
            Assert.Equal(New Point3d(125, 231, 4), Rec2(1)(1))
            ' ReadPoint of a record is expected to give that record's first vertex: the first
            ' point of its first part.
            Assert.Equal(New Point3d(90, 190, 1), Shp.ReadPoint(1))

            Dim Dat1 As Dictionary(Of String, String) = Shp.ReadData(0)
            Assert.Equal("Ditch", Dat1("NAME"))
            Assert.Equal("north side", Dat1("DESCRIPTIO"))
            ' Numeric fields come back as text, possibly padded to the field's decimals, so the
            ' value is parsed with the invariant culture.
            Assert.Equal(25.0, Double.Parse(Dat1("LENGTH"), Globalization.CultureInfo.InvariantCulture))
            Dim Dat2 As Dictionary(Of String, String) = Shp.ReadData(1)
            Assert.Equal("Curb", Dat2("NAME"))
            Assert.Equal("", Dat2("DESCRIPTIO"))
            Assert.Equal(12.5, Double.Parse(Dat2("LENGTH"), Globalization.CultureInfo.InvariantCulture))

            ' Extents cover every vertex of both records, taking each axis on its own. The
            ' smallest values are x 90, y 190, z 1 and the largest are x 125, y 231, z 7. The
            ' maximum corner mixes points from different records.
            Assert.Equal(New Point3d(90, 190, 1), Shp.Extents.MinPoint)
            Assert.Equal(New Point3d(125, 231, 7), Shp.Extents.MaxPoint)
        End Using
    End Sub

    <Fact>
    Public Sub LidarPointsWrittenAreReadBackWithClassIntensityAndColour()
        Dim FilNam As String = TempName(".las")
        Using LidWrt As New LidarWriter
            LidWrt.HasIntensity = True
            LidWrt.HasColor = True
            LidWrt.SetPoint(1000123.456, 2000456.789, 101.25) : LidWrt.SetClass(2) : LidWrt.SetIntensity(300)
            LidWrt.SetColor(Drawing.Color.FromArgb(10, 20, 30)) : LidWrt.AddPoint()
            LidWrt.SetPoint(1000150.0, 2000400.5, 98.5) : LidWrt.SetClass(6) : LidWrt.SetIntensity(1200)
            LidWrt.SetColor(255, 128, 0) : LidWrt.AddPoint()
            ' values set stay for the next point until set again
            LidWrt.SetElevation(120.0) : LidWrt.AddPoint()
            Assert.True(LidWrt.SaveAs(FilNam))
        End Using

        Using LidRdr As New LidarReader
            Assert.True(LidRdr.Open(FilNam))
            ' Three points are expected because AddPoint was called three times, and the file's
            ' version is expected to be 1.2.
            Assert.Equal(3UI, LidRdr.PointCount)
            Assert.Equal(1, LidRdr.Version.Major)
            Assert.Equal(2, LidRdr.Version.Minor)
            Assert.Equal(1000123.456, LidRdr.Extents.MinPoint.X, 3)
            Assert.Equal(2000456.789, LidRdr.Extents.MaxPoint.Y, 3)
            ' The highest Z comes from the third point, whose elevation was raised to 120.
            Assert.Equal(120.0, LidRdr.Extents.MaxPoint.Z, 3)

            LidRdr.GetPoint()
            Assert.Equal(1000123.456, LidRdr.Easting, 3)
            Assert.Equal(2000456.789, LidRdr.Northing, 3)
            Assert.Equal(101.25, LidRdr.Elevation, 3)
            Assert.Equal(CByte(2), LidRdr.Classification)
            Assert.Equal(300US, LidRdr.Intensity)
            Assert.Equal(Drawing.Color.FromArgb(10, 20, 30).ToArgb, LidRdr.Color.ToArgb)

            LidRdr.GetPoint()
            Assert.Equal(CByte(6), LidRdr.Classification)
            Assert.Equal(1200US, LidRdr.Intensity)
            Assert.Equal(Drawing.Color.FromArgb(255, 128, 0).ToArgb, LidRdr.Color.ToArgb)

            ' After two GetPoint calls, GetRecord reads the third point. It keeps X and Y from the
            ' second point and has the new Z of 120. Its class C is a Short.
            Dim Rec3 As CloudSupport.CloudPoint = LidRdr.GetRecord()
            Assert.Equal(1000150.0, Rec3.X, 3)
            Assert.Equal(2000400.5, Rec3.Y, 3)
            Assert.Equal(120.0, Rec3.Z, 3)
            Assert.Equal(6S, Rec3.C)

            ' the whole file again from the first point
            Assert.Equal({2, 6, 6}, LidRdr.AllPointClass.ToArray)
            LidRdr.Close()
        End Using
    End Sub

    <Fact>
    Public Sub LazNamedTargetGetsPlainRecordsAndMissingFileIsRefused()
        Dim LasNam As String = TempName(".las")
        Using LidWrt As New LidarWriter
            LidWrt.SetPoint(1, 2, 3) : LidWrt.AddPoint()
            Assert.True(LidWrt.SaveAs(LasNam))
            Dim LazNam As String = IO.Path.ChangeExtension(LasNam, ".laz")
            ' The .las file is converted to a target with a .laz extension. The reader must open
            ' that target and find the single point.
            Assert.True(LidarConverter.ProcessFile(LasNam, LazNam))
            Using LidRdr As New LidarReader
                Assert.True(LidRdr.Open(LazNam))
                Assert.Equal(1UI, LidRdr.PointCount)
            End Using
        End Using
        Using LidRdr As New LidarReader
            ' Opening a path that does not exist returns False, and PointCount stays at zero
            ' instead of failing.
            Assert.False(LidRdr.Open(IO.Path.ChangeExtension(LasNam, ".missing")))
            Assert.Equal(0UI, LidRdr.PointCount)
        End Using
    End Sub

End Class
