' Stand-in for the host's .NET API (Autodesk.AutoCAD.DatabaseServices): coordinate systems, their catalogue and transforms (ProjNET does the maths), CGEOCS from the drawing's geo location data.
Imports Autodesk.AutoCAD.Geometry
Imports ProjNet.CoordinateSystems
Imports ProjNet.CoordinateSystems.Transformations

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum GeoCSType
        Unknown = 0
        Arbitrary = 1
        Geographic = 2
        Projected = 3
    End Enum

    Public Structure GeoDatum
        Public ReadOnly Property Id As String
        Public ReadOnly Property Description As String
        Public Sub New(ByVal Id As String, ByVal Description As String)
            Me.Id = Id : Me.Description = Description
        End Sub
    End Structure

    ''' <summary>One coordinate system of the catalogue (or one made from WKT).</summary>
    Public Class GeoCoordinateSystem
        Implements IDisposable
        Public ReadOnly Property ID As String
        Public ReadOnly Property EPSGcode As Integer
        Public ReadOnly Property Description As String
        Public ReadOnly Property Unit As UnitsValue
        Public ReadOnly Property Type As GeoCSType
        Public ReadOnly Property Datum As GeoDatum
        Public ReadOnly Property WktRepresentation As String
        Public ReadOnly Property GeodeticExtents As Extents2d
        Friend ReadOnly Category As String
        Private CrtExt As Extents2d, CrtSet As Boolean

        Friend Sub New(ByVal Id As String, ByVal Epsg As Integer, ByVal Category As String, ByVal Description As String, ByVal Unit As UnitsValue,
                       ByVal DatumId As String, ByVal DatumDesc As String, ByVal Wkt As String, ByVal GeoExt As Extents2d)
            Me.ID = Id : EPSGcode = Epsg : Me.Category = Category : Me.Description = Description : Me.Unit = Unit
            Datum = New GeoDatum(DatumId, DatumDesc) : WktRepresentation = Wkt : GeodeticExtents = GeoExt
            ' In this stub, Type is always Projected or Geographic, chosen only from whether the
            ' WKT starts with PROJCS. Arbitrary and Unknown never occur here, though the host can
            ' report arbitrary systems.
            Type = If(Wkt.TrimStart().StartsWith("PROJCS", StringComparison.OrdinalIgnoreCase), GeoCSType.Projected, GeoCSType.Geographic)
        End Sub

        ''' <summary>Holds no native resource in the stand-in (the catalogue keeps the system): nothing to release.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        ''' <summary>Stand-in's own: the ProjNET system behind this one.</summary>
        Friend ReadOnly Property Engine As CoordinateSystem
            Get
                Return New CoordinateSystemFactory().CreateFromWkt(WktRepresentation)
            End Get
        End Property

        ''' <summary>The geodetic extents carried into this system (corners and edge points transformed).</summary>
        Public ReadOnly Property CartesianExtents As Extents2d
            Get
                If Not CrtSet Then
                    If Type = GeoCSType.Geographic Then
                        CrtExt = GeodeticExtents
                    Else
                        Dim Xfm As ICoordinateTransformation = New CoordinateTransformationFactory().CreateFromCoordinateSystems(GeoCatalogue.Find("LL84").Engine, Engine)
                        Dim Pts As New List(Of Point2d)
                        For Idx As Integer = 0 To 8
                            Dim Fx As Double = Idx / 8.0
                            Pts.Add(New Point2d(GeodeticExtents.MinPoint.X + Fx * (GeodeticExtents.MaxPoint.X - GeodeticExtents.MinPoint.X), GeodeticExtents.MinPoint.Y))
                            Pts.Add(New Point2d(GeodeticExtents.MinPoint.X + Fx * (GeodeticExtents.MaxPoint.X - GeodeticExtents.MinPoint.X), GeodeticExtents.MaxPoint.Y))
                            Pts.Add(New Point2d(GeodeticExtents.MinPoint.X, GeodeticExtents.MinPoint.Y + Fx * (GeodeticExtents.MaxPoint.Y - GeodeticExtents.MinPoint.Y)))
                            Pts.Add(New Point2d(GeodeticExtents.MaxPoint.X, GeodeticExtents.MinPoint.Y + Fx * (GeodeticExtents.MaxPoint.Y - GeodeticExtents.MinPoint.Y)))
                        Next
                        Dim MinX As Double = Double.MaxValue, MinY As Double = Double.MaxValue, MaxX As Double = Double.MinValue, MaxY As Double = Double.MinValue
                        For Each P As Point2d In Pts
                            Dim R() As Double = Xfm.MathTransform.Transform(New Double() {P.X, P.Y})
                            If Double.IsNaN(R(0)) OrElse Double.IsNaN(R(1)) OrElse Double.IsInfinity(R(0)) OrElse Double.IsInfinity(R(1)) Then Continue For
                            MinX = Math.Min(MinX, R(0)) : MinY = Math.Min(MinY, R(1)) : MaxX = Math.Max(MaxX, R(0)) : MaxY = Math.Max(MaxY, R(1))
                        Next
                        CrtExt = New Extents2d(MinX, MinY, MaxX, MaxY)
                    End If
                    CrtSet = True
                End If
                Return CrtExt
            End Get
        End Property

        Public ReadOnly Property XmlRepresentation As String
            Get
                ' This stub writes only a short XML with the name, description, authority, datum
                ' ID, unit and WKT, far less than the host's full dictionary definition.
                Dim Tag As String = If(Type = GeoCSType.Projected, "ProjectedCoordinateSystem", "GeographicCoordinateSystem")
                Dim Doc As New Xml.Linq.XDocument(New Xml.Linq.XDeclaration("1.0", "UTF-16", Nothing),
                    New Xml.Linq.XElement("Dictionary",
                        New Xml.Linq.XElement(Tag, New Xml.Linq.XAttribute("id", ID),
                            New Xml.Linq.XElement("Name", ID),
                            New Xml.Linq.XElement("Description", Description),
                            New Xml.Linq.XElement("Authority", If(EPSGcode > 0, "EPSG:" & EPSGcode, "")),
                            New Xml.Linq.XElement("DatumId", Datum.Id),
                            New Xml.Linq.XElement("Unit", Unit.ToString()),
                            New Xml.Linq.XElement("WKT", WktRepresentation))))
                Using Wrt As New IO.StringWriter()
                    Doc.Save(Wrt)
                    Return Wrt.ToString()
                End Using
            End Get
        End Property

        ''' <summary>By catalogue ID, or from WKT text (matched to the catalogue by its EPSG code where it has one).</summary>
        Public Shared Function Create(ByVal IdOrWkt As String) As GeoCoordinateSystem
            ' This stub accepts only a catalogue ID or WKT text starting with PROJCS or GEOGCS.
            ' Any other text, XML included, falls through to the final throw, while the host also
            ' accepts an XML definition.
            Dim Sys As GeoCoordinateSystem = GeoCatalogue.Find(IdOrWkt)
            If Sys IsNot Nothing Then Return Sys
            Dim Txt As String = If(IdOrWkt, "").Trim()
            If Txt.StartsWith("PROJCS", StringComparison.OrdinalIgnoreCase) OrElse Txt.StartsWith("GEOGCS", StringComparison.OrdinalIgnoreCase) Then
                Dim Eng As CoordinateSystem
                Try
                    Eng = New CoordinateSystemFactory().CreateFromWkt(Txt)
                Catch ex As System.Exception
                    Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "Invalid coordinate system definition")
                End Try
                If Eng.AuthorityCode > 0 Then
                    Dim Known As GeoCoordinateSystem = GeoCatalogue.All.FirstOrDefault(Function(S) S.EPSGcode = Eng.AuthorityCode)
                    If Known IsNot Nothing Then Return Known
                End If
                Return New GeoCoordinateSystem(Eng.Name, CInt(Eng.AuthorityCode), "", Eng.Name, GeoCatalogue.UnitOf(Eng), "", "", Txt, New Extents2d(-180, -90, 180, 90))
            End If
            Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "Unknown coordinate system " & IdOrWkt)
        End Function
    End Class

    ''' <summary>A named group of catalogue systems.</summary>
    Public Class GeoCoordinateCategory
        Implements IEnumerable(Of GeoCoordinateSystem)
        Public ReadOnly Property ID As String
        Private ReadOnly Items As List(Of GeoCoordinateSystem)
        Friend Sub New(ByVal Id As String, ByVal Items As List(Of GeoCoordinateSystem))
            Me.ID = Id : Me.Items = Items
        End Sub
        ''' <summary>
        ''' Groups only the 147 systems that GeoCatalogue.Build makes (LL84, LL83, 120 WGS84 UTM
        ''' zones, 23 NAD83 UTM zones and two California zones), where the host's catalogue holds
        ''' thousands.
        ''' </summary>
        Public Shared Function CreateAll() As GeoCoordinateCategory()
            Return GeoCatalogue.All.GroupBy(Function(S) S.Category).Select(Function(G) New GeoCoordinateCategory(G.Key, G.ToList())).ToArray()
        End Function
        Public ReadOnly Property NumOfCoordinate As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Public Function GetCoordinateAt(ByVal Index As Integer) As GeoCoordinateSystem
            Return Items(Index)
        End Function
        Public Function GetEnumerator() As IEnumerator(Of GeoCoordinateSystem) Implements IEnumerable(Of GeoCoordinateSystem).GetEnumerator
            Return Items.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    ''' <summary>Transforms points between two systems; X is easting or longitude, Y northing or latitude, Z is carried over.</summary>
    Public Class GeoCoordinateTransformer
        Implements IDisposable
        Public ReadOnly Property SourceCSid As String
        Public ReadOnly Property TargetCSid As String
        Private Xfm As ICoordinateTransformation

        Private Sub New(ByVal Src As GeoCoordinateSystem, ByVal Tgt As GeoCoordinateSystem)
            SourceCSid = Src.ID : TargetCSid = Tgt.ID
            Xfm = New CoordinateTransformationFactory().CreateFromCoordinateSystems(Src.Engine, Tgt.Engine)
        End Sub

        Public Shared Function Create(ByVal SourceCs As String, ByVal TargetCs As String) As GeoCoordinateTransformer
            Return New GeoCoordinateTransformer(GeoCoordinateSystem.Create(SourceCs), GeoCoordinateSystem.Create(TargetCs))
        End Function

        Public Function TransformPoint(ByVal Pnt As Point3d) As Point3d
            If Xfm Is Nothing Then Throw New ObjectDisposedException("GeoCoordinateTransformer")
            Dim R() As Double = Xfm.MathTransform.Transform(New Double() {Pnt.X, Pnt.Y})
            Return New Point3d(R(0), R(1), Pnt.Z)
        End Function

        Public Function TransformPoints(ByVal Pnts As Point3dCollection) As Point3dCollection
            Dim Res As New Point3dCollection()
            For Each P As Point3d In Pnts
                Res.Add(TransformPoint(P))
            Next
            Return Res
        End Function

        Public Shared Function TransformPoint(ByVal SourceCs As String, ByVal TargetCs As String, ByVal Pnt As Point3d) As Point3d
            Using Xf As GeoCoordinateTransformer = Create(SourceCs, TargetCs)
                Return Xf.TransformPoint(Pnt)
            End Using
        End Function

        Public Shared Function TransformPoints(ByVal SourceCs As String, ByVal TargetCs As String, ByVal Pnts As Point3dCollection) As Point3dCollection
            Using Xf As GeoCoordinateTransformer = Create(SourceCs, TargetCs)
                Return Xf.TransformPoints(Pnts)
            End Using
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Xfm = Nothing
        End Sub
    End Class

    ''' <summary>The drawing's geographic location: a coordinate system's code, kept in the named-objects dictionary (CGEOCS reads it).</summary>
    Public Class GeoLocationData
        Inherits DBObject
        Friend Const DictionaryKey As String = "ACAD_GEOGRAPHICDATA"
        ''' <summary>
        ''' This stub keeps only these six properties, while the host's GeoLocationData also carries
        ''' others, such as a scale factor and the type of coordinates.
        ''' </summary>
        Public Property BlockTableRecordId As ObjectId
        Public Property CoordinateSystem As String = ""
        Public Property DesignPoint As Point3d
        Public Property ReferencePoint As Point3d
        Public Property HorizontalUnits As UnitsValue = UnitsValue.Meters
        Public Property NorthDirection As Double
        Public Sub New()
        End Sub
        Public Function PostToDb() As ObjectId
            Dim Db As Database = If(BlockTableRecordId.Database, HostApplicationServices.WorkingDatabase)
            Dim Nod As DBDictionary = CType(Db.NamedObjectsDictionaryId.Target, DBDictionary)
            If Nod.Contains(DictionaryKey) Then Throw New Runtime.Exception(Runtime.ErrorStatus.DuplicateKey, DictionaryKey)
            Dim Id As ObjectId = Nod.SetAt(DictionaryKey, Me)
            Db.TransactionManager.AddNewlyCreatedDBObject(Me, True)
            Return Id
        End Function
        Public Sub EraseFromDb()
            Dim Nod As DBDictionary = TryCast(Owner, DBDictionary)
            If Nod IsNot Nothing Then Nod.Remove(DictionaryKey)
            [Erase]()
        End Sub
    End Class

    Partial Public Class Database
        ''' <summary>Stand-in's own: CGEOCS is there for every drawing and reads the active drawing's geo location data.</summary>
        Private ReadOnly GeoVarInit As Boolean = GeoCatalogue.HookCgeocs()

        ''' <summary>The drawing's geographic location object (throws where the drawing has none, as the host does).</summary>
        Public ReadOnly Property GeoDataObject As ObjectId
            Get
                Dim Nod As DBDictionary = CType(NamedObjectsDictionaryId.Target, DBDictionary)
                If Not Nod.Contains(GeoLocationData.DictionaryKey) Then Throw New Runtime.Exception(Runtime.ErrorStatus.NotInDatabase, "no geographic location")
                Return Nod.GetAt(GeoLocationData.DictionaryKey)
            End Get
        End Property
    End Class

    ''' <summary>Stand-in's own: the value of CGEOCS, read when asked from the active drawing's GeoLocationData (empty when it has none).</summary>
    Friend NotInheritable Class DrawingGeoCs
        Implements IConvertible
        Public Overrides Function ToString() As String
            Dim Doc As ApplicationServices.Document = ApplicationServices.Application.DocumentManager.MdiActiveDocument
            If Doc Is Nothing Then Return ""
            Try
                Dim Geo As GeoLocationData = TryCast(Doc.Database.GeoDataObject.Target, GeoLocationData)
                If Geo IsNot Nothing AndAlso Not Geo.IsErased Then Return If(Geo.CoordinateSystem, "")
            Catch ex As Runtime.Exception
            End Try
            Return ""
        End Function
        Public Function GetTypeCode() As TypeCode Implements IConvertible.GetTypeCode
            Return TypeCode.String
        End Function
        Public Overloads Function ToString(ByVal Provider As IFormatProvider) As String Implements IConvertible.ToString
            Return ToString()
        End Function
        Public Function ToType(ByVal ConversionType As Type, ByVal Provider As IFormatProvider) As Object Implements IConvertible.ToType
            Return Convert.ChangeType(ToString(), ConversionType, Provider)
        End Function
        Private Function NoCast() As System.Exception
            Return New InvalidCastException("CGEOCS is a string")
        End Function
        Public Function ToBoolean(ByVal Provider As IFormatProvider) As Boolean Implements IConvertible.ToBoolean
            Throw NoCast()
        End Function
        Public Function ToChar(ByVal Provider As IFormatProvider) As Char Implements IConvertible.ToChar
            Throw NoCast()
        End Function
        Public Function ToSByte(ByVal Provider As IFormatProvider) As SByte Implements IConvertible.ToSByte
            Throw NoCast()
        End Function
        Public Function ToByte(ByVal Provider As IFormatProvider) As Byte Implements IConvertible.ToByte
            Throw NoCast()
        End Function
        Public Function ToInt16(ByVal Provider As IFormatProvider) As Short Implements IConvertible.ToInt16
            Throw NoCast()
        End Function
        Public Function ToUInt16(ByVal Provider As IFormatProvider) As UShort Implements IConvertible.ToUInt16
            Throw NoCast()
        End Function
        Public Function ToInt32(ByVal Provider As IFormatProvider) As Integer Implements IConvertible.ToInt32
            Throw NoCast()
        End Function
        Public Function ToUInt32(ByVal Provider As IFormatProvider) As UInteger Implements IConvertible.ToUInt32
            Throw NoCast()
        End Function
        Public Function ToInt64(ByVal Provider As IFormatProvider) As Long Implements IConvertible.ToInt64
            Throw NoCast()
        End Function
        Public Function ToUInt64(ByVal Provider As IFormatProvider) As ULong Implements IConvertible.ToUInt64
            Throw NoCast()
        End Function
        Public Function ToSingle(ByVal Provider As IFormatProvider) As Single Implements IConvertible.ToSingle
            Throw NoCast()
        End Function
        Public Function ToDouble(ByVal Provider As IFormatProvider) As Double Implements IConvertible.ToDouble
            Throw NoCast()
        End Function
        Public Function ToDecimal(ByVal Provider As IFormatProvider) As Decimal Implements IConvertible.ToDecimal
            Throw NoCast()
        End Function
        Public Function ToDateTime(ByVal Provider As IFormatProvider) As Date Implements IConvertible.ToDateTime
            Throw NoCast()
        End Function
    End Class

    ''' <summary>Stand-in's own: the catalogue of systems the program and its tests use (IDs, EPSG codes, categories, units, WKT).</summary>
    Friend Module GeoCatalogue
        Private Systems As List(Of GeoCoordinateSystem)
        Private Hooked As Boolean

        Private Const WgsGeo As String = "GEOGCS[""WGS 84"",DATUM[""WGS_1984"",SPHEROID[""WGS 84"",6378137,298.257223563,AUTHORITY[""EPSG"",""7030""]],AUTHORITY[""EPSG"",""6326""]],PRIMEM[""Greenwich"",0,AUTHORITY[""EPSG"",""8901""]],UNIT[""degree"",0.0174532925199433,AUTHORITY[""EPSG"",""9122""]],AUTHORITY[""EPSG"",""4326""]]"
        Private Const NadGeo As String = "GEOGCS[""NAD83"",DATUM[""North_American_Datum_1983"",SPHEROID[""GRS 1980"",6378137,298.257222101,AUTHORITY[""EPSG"",""7019""]],TOWGS84[0,0,0,0,0,0,0],AUTHORITY[""EPSG"",""6269""]],PRIMEM[""Greenwich"",0,AUTHORITY[""EPSG"",""8901""]],UNIT[""degree"",0.0174532925199433,AUTHORITY[""EPSG"",""9122""]],AUTHORITY[""EPSG"",""4269""]]"

        Friend ReadOnly Property All As List(Of GeoCoordinateSystem)
            Get
                If Systems Is Nothing Then Systems = Build()
                Return Systems
            End Get
        End Property

        Friend Function Find(ByVal Id As String) As GeoCoordinateSystem
            If String.IsNullOrEmpty(Id) Then Return Nothing
            Return All.FirstOrDefault(Function(S) String.Equals(S.ID, Id, StringComparison.OrdinalIgnoreCase))
        End Function

        Private Function Tm(ByVal Name As String, ByVal Geo As String, ByVal Lat0 As Double, ByVal Lon0 As Double, ByVal K0 As Double, ByVal Fe As Double, ByVal Fn As Double, ByVal UnitWkt As String, ByVal Epsg As Integer) As String
            Return String.Format(Globalization.CultureInfo.InvariantCulture,
                "PROJCS[""{0}"",{1},PROJECTION[""Transverse_Mercator""],PARAMETER[""latitude_of_origin"",{2}],PARAMETER[""central_meridian"",{3}],PARAMETER[""scale_factor"",{4}],PARAMETER[""false_easting"",{5}],PARAMETER[""false_northing"",{6}],{7},AXIS[""Easting"",EAST],AXIS[""Northing"",NORTH],AUTHORITY[""EPSG"",""{8}""]]",
                Name, Geo, Lat0, Lon0, K0, Fe, Fn, UnitWkt, Epsg)
        End Function

        Private Function Lcc(ByVal Name As String, ByVal Geo As String, ByVal Sp1 As Double, ByVal Sp2 As Double, ByVal Lat0 As Double, ByVal Lon0 As Double, ByVal Fe As Double, ByVal Fn As Double, ByVal UnitWkt As String, ByVal Epsg As Integer) As String
            Return String.Format(Globalization.CultureInfo.InvariantCulture,
                "PROJCS[""{0}"",{1},PROJECTION[""Lambert_Conformal_Conic_2SP""],PARAMETER[""standard_parallel_1"",{2}],PARAMETER[""standard_parallel_2"",{3}],PARAMETER[""latitude_of_origin"",{4}],PARAMETER[""central_meridian"",{5}],PARAMETER[""false_easting"",{6}],PARAMETER[""false_northing"",{7}],{8},AXIS[""Easting"",EAST],AXIS[""Northing"",NORTH],AUTHORITY[""EPSG"",""{9}""]]",
                Name, Geo, Sp1, Sp2, Lat0, Lon0, Fe, Fn, UnitWkt, Epsg)
        End Function

        Private Function Build() As List(Of GeoCoordinateSystem)
            Const Mtr As String = "UNIT[""metre"",1,AUTHORITY[""EPSG"",""9001""]]"
            Const Ftu As String = "UNIT[""US survey foot"",0.304800609601219,AUTHORITY[""EPSG"",""9003""]]"
            Dim Lst As New List(Of GeoCoordinateSystem)
            Dim World As New Extents2d(-180, -90, 180, 90)
            Lst.Add(New GeoCoordinateSystem("LL84", 4326, "World, Lat Longs", "WGS84 datum, Latitude-Longitude; Degrees -180 ==> +180", UnitsValue.Undefined, "WGS84", "World Geodetic System of 1984", WgsGeo, World))
            Lst.Add(New GeoCoordinateSystem("LL83", 4269, "World, Lat Longs", "NAD83 datum, Latitude-Longitude; Degrees -180 ==> +180", UnitsValue.Undefined, "NAD83", "NAD 1983, Alaska, Canada, Conus, Central America, Mexico", NadGeo, New Extents2d(-180, 10, -50, 85)))
            For Zon As Integer = 1 To 60
                Dim Cm As Integer = Zon * 6 - 183
                Dim Ext As New Extents2d(Cm - 3, 0, Cm + 3, 84)
                Lst.Add(New GeoCoordinateSystem("UTM84-" & Zon & "N", 32600 + Zon, "UTM, WGS84 Datum", "UTM with WGS84, zone " & Zon & " North, Meter; Central Meridian " & Cm & "d W", UnitsValue.Meters, "WGS84", "World Geodetic System of 1984",
                    Tm("WGS 84 / UTM zone " & Zon & "N", WgsGeo, 0, Cm, 0.9996, 500000, 0, Mtr, 32600 + Zon), Ext))
                Lst.Add(New GeoCoordinateSystem("UTM84-" & Zon & "S", 32700 + Zon, "UTM, WGS84 Datum", "UTM with WGS84, zone " & Zon & " South, Meter; Central Meridian " & Cm & "d", UnitsValue.Meters, "WGS84", "World Geodetic System of 1984",
                    Tm("WGS 84 / UTM zone " & Zon & "S", WgsGeo, 0, Cm, 0.9996, 500000, 10000000, Mtr, 32700 + Zon), New Extents2d(Cm - 3, -80, Cm + 3, 0)))
            Next
            For Zon As Integer = 1 To 23
                Dim Cm As Integer = Zon * 6 - 183
                Lst.Add(New GeoCoordinateSystem("UTM83-" & Zon, 26900 + Zon, "UTM, NAD83 Datum", "UTM with NAD83 datum, Zone " & Zon & ", Meter; Central Meridian " & Cm & "d", UnitsValue.Meters, "NAD83", "NAD 1983, Alaska, Canada, Conus, Central America, Mexico",
                    Tm("NAD83 / UTM zone " & Zon & "N", NadGeo, 0, Cm, 0.9996, 500000, 0, Mtr, 26900 + Zon), New Extents2d(Cm - 3, 10, Cm + 3, 84)))
            Next
            Dim CaSix As New Extents2d(-118.15, 32.5, -114.4, 34.1)
            Lst.Add(New GeoCoordinateSystem("CA83-VI", 26946, "USA, California", "NAD83 California State Planes, Zone VI, Meter", UnitsValue.Meters, "NAD83", "NAD 1983, Alaska, Canada, Conus, Central America, Mexico",
                Lcc("NAD83 / California zone 6", NadGeo, 33.8833333333333, 32.7833333333333, 32.1666666666667, -116.25, 2000000, 500000, Mtr, 26946), CaSix))
            Lst.Add(New GeoCoordinateSystem("CA83-VIF", 2230, "USA, California", "NAD83 California State Planes, Zone VI, US Foot", UnitsValue.USSurveyFeet, "NAD83", "NAD 1983, Alaska, Canada, Conus, Central America, Mexico",
                Lcc("NAD83 / California zone 6 (ftUS)", NadGeo, 33.8833333333333, 32.7833333333333, 32.1666666666667, -116.25, 6561666.667, 1640416.667, Ftu, 2230), CaSix))
            Return Lst
        End Function

        Friend Function UnitOf(ByVal Eng As CoordinateSystem) As UnitsValue
            Dim Prj As ProjectedCoordinateSystem = TryCast(Eng, ProjectedCoordinateSystem)
            If Prj Is Nothing Then Return UnitsValue.Undefined
            Dim Mpu As Double = Prj.LinearUnit.MetersPerUnit
            If Math.Abs(Mpu - 1.0) < 0.000000001 Then Return UnitsValue.Meters
            If Math.Abs(Mpu - 0.3048) < 0.000000001 Then Return UnitsValue.Feet
            If Math.Abs(Mpu - 1200.0 / 3937.0) < 0.000000001 Then Return UnitsValue.USSurveyFeet
            Return UnitsValue.Undefined
        End Function

        ''' <summary>Puts the live CGEOCS value in the system variables.</summary>
        Friend Function HookCgeocs() As Boolean
            If Not Hooked Then
                Hooked = True
                ApplicationServices.Application.SysVars("CGEOCS") = New DrawingGeoCs()
            End If
            Return True
        End Function
    End Module

End Namespace
