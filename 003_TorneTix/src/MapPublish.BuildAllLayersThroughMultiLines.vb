' Builds the form's map-publishing content: the lists of background and overlay tile layers, the
' Leaflet tile-layer script and zoom range for each layer key, the combined zoom range of the
' chosen layers, a saved block table loaded into KmlGrd, and KML, Leaflet or Google Maps text for
' sets of faces and line segments. Layer keys flow from LeaBak and LeaOvl into GetTileLayer, and
' UpdateCheck intersects the zoom limits it returns into the form fields MinZom and MaxZom.
' UpdateRange then shows those fields and clamps the zoom inputs, so UpdateCheck must run before
' it. The export functions choose their format from whichever of OutKml, OutLea or OutGmp is
' checked, and project drawing points to latitude and longitude through a ProjectX.
Imports Autodesk.AutoCAD.Geometry
Imports System.Text
Imports TorneTix.Pub
Imports System.Runtime.InteropServices
Imports DotNetSupp

Partial Public Class MapPublish
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the background list and the overlay grid with layer keys. Each key must match a Case
    ''' in GetTileLayer, because UpdateCheck passes the selected text and each checked grid cell
    ''' straight back to it. Each overlay row holds an unchecked flag in column 0, the key in column
    ''' 1 and a description in column 2.
    ''' </summary>
    Private Sub BuildAllLayers()
        ' "<None>" has no Case in GetTileLayer, so picking it gives an empty URL and the default 1
        ' to 19 zoom range.
        LeaBak.Items.Add("<None>")
        LeaBak.Items.Add("Esri.NatGeoWorldMap")
        LeaBak.Items.Add("Esri.WorldStreetMap")
        LeaBak.Items.Add("Esri.WorldTopoMap")
        LeaBak.Items.Add("Esri.WorldImagery")
        LeaBak.Items.Add("OpenStreetMap.Color")
        LeaBak.Items.Add("OpenStreetMap.Gray")
        LeaBak.Items.Add("OpenStreetMap.Topo")
        LeaBak.Items.Add("Stamen.Terrain")
        LeaBak.Items.Add("Stamen.Toner")
        LeaBak.Items.Add("Stamen.Watercolor")
        LeaBak.Items.Add("Thunderforest.Landscape")
        LeaBak.Items.Add("Thunderforest.Transport")

        ' -- https://leaflet-extras.github.io/leaflet-providers/preview/ --
        LeaOvl.Rows.Add(New Object() {False, "OpenMapSurfer.AdminBounds", "Municipal boundaries such as city limits, county lines, etc."})
        LeaOvl.Rows.Add(New Object() {False, "Stamen.TonerHybrid", "Road in black with road (and city) names with white outline"})
        LeaOvl.Rows.Add(New Object() {False, "Stamen.TonerLabels", "Road (and city) names in black text with white outline"})
        LeaOvl.Rows.Add(New Object() {False, "Stamen.TonerLines", "Roads in black with white outline"})
    End Sub

    ''' <summary>
    ''' Maps a layer key to a three-line Leaflet L.tileLayer(...).addTo(map) statement and its zoom
    ''' limits. {s}, {z}, {x} and {y} in the URL are Leaflet placeholders that are filled in for
    ''' each tile request.
    ''' </summary>
    Private Function GetTileLayer(ByVal KeyNam As String) As OverlayData
        Dim Layer As New OverlayData
        Dim UrlStr As String = ""
        Dim AtbStr As String = ""
        ' These defaults survive for any key whose Case does not set MinVal and MaxVal, and for a
        ' key that matches no Case at all. An unmatched key also leaves the URL and attribution
        ' empty.
        Dim MinVal As Integer = 1
        Dim MaxVal As Integer = 19
        Select Case KeyNam

            Case "Esri.NatGeoWorldMap"
                UrlStr = "http://server.arcgisonline.com/ArcGIS/rest/services/NatGeo_World_Map/MapServer/tile/{z}/{y}/{x}"
                ' Each attribution string holds its own surrounding single quotes because it is
                ' pasted into the script as a JavaScript literal.
                AtbStr = "'Tiles &copy; Esri &mdash; National Geographic, Esri, DeLorme, NAVTEQ, UNEP-WCMC, USGS, NASA, ESA, METI, NRCAN, GEBCO, NOAA, iPC'"
                MinVal = 1
                MaxVal = 16

            Case "Esri.WorldImagery"
                UrlStr = "http://server.arcgisonline.com/ArcGIS/rest/services/World_Imagery/MapServer/tile/{z}/{y}/{x}"
                AtbStr = "'Tiles &copy; Esri &mdash; Source: Esri, i-cubed, USDA, USGS, AEX, GeoEye, Getmapping, Aerogrid, IGN, IGP, UPR-EGP, and the GIS User Community'"

            Case "Esri.WorldStreetMap"
                UrlStr = "http://server.arcgisonline.com/ArcGIS/rest/services/World_Street_Map/MapServer/tile/{z}/{y}/{x}"
                AtbStr = "'Tiles &copy; Esri &mdash; Source: Esri, DeLorme, NAVTEQ, USGS, Intermap, iPC, NRCAN, Esri Japan, METI, Esri China (Hong Kong), Esri (Thailand), TomTom, 2012'"

            Case "Esri.WorldTopoMap"
                UrlStr = "http://server.arcgisonline.com/ArcGIS/rest/services/World_Topo_Map/MapServer/tile/{z}/{y}/{x}"
                AtbStr = "'Tiles &copy; Esri &mdash; Esri, DeLorme, NAVTEQ, TomTom, Intermap, iPC, USGS, FAO, NPS, NRCAN, GeoBase, Kadaster NL, Ordnance Survey, Esri Japan, METI, Esri China (Hong Kong), and the GIS User Community'"

            Case "OpenMapSurfer.AdminBounds"
                UrlStr = "http://openmapsurfer.uni-hd.de/tiles/adminb/x={x}&y={y}&z={z}"
                AtbStr = "'Imagery from <a href=""http://giscience.uni-hd.de/"">GIScience Research Group @ University of Heidelberg</a> &mdash; Map data &copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a>'"
                MinVal = 0
                MaxVal = 19

            Case "OpenStreetMap.Color"
                UrlStr = "http://{s}.tile.openstreetmap.org/{z}/{x}/{y}.png"
                AtbStr = "'&copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a> contributors'"

            Case "OpenStreetMap.Gray"
                UrlStr = "http://{s}.tiles.wmflabs.org/bw-mapnik/{z}/{x}/{y}.png"
                AtbStr = "'&copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a> contributors'"

            Case "OpenStreetMap.Topo"
                UrlStr = "http://{s}.tile.opentopomap.org/{z}/{x}/{y}.png"
                AtbStr = "'&copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a> contributors'"
                MinVal = 4
                MaxVal = 17

            Case "Stamen.Terrain"
                UrlStr = "http://{s}.tile.stamen.com/terrain/{z}/{x}/{y}.png"
                AtbStr = "'Map tiles by <a href=""http://stamen.com"">Stamen Design</a>, <a href=""http://creativecommons.org/licenses/by/3.0"">CC BY 3.0</a> &mdash; Map data &copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a>', subdomains: 'abcd'"
                MinVal = 4
                MaxVal = 18

            Case "Stamen.Toner"
                UrlStr = "http://{s}.tile.stamen.com/toner/{z}/{x}/{y}.png"
                AtbStr = "'Map tiles by <a href=""http://stamen.com"">Stamen Design</a>, <a href=""http://creativecommons.org/licenses/by/3.0"">CC BY 3.0</a> &mdash; Map data &copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a>', subdomains: 'abcd'"
                MinVal = 0
                MaxVal = 20

            Case "Stamen.TonerHybrid"
                UrlStr = "http://{s}.tile.stamen.com/toner-hybrid/{z}/{x}/{y}.png"
                AtbStr = "'Map tiles by <a href=""http://stamen.com"">Stamen Design</a>, <a href=""http://creativecommons.org/licenses/by/3.0"">CC BY 3.0</a> &mdash; Map data &copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a>', subdomains: 'abcd'"
                MinVal = 0
                MaxVal = 20

            Case "Stamen.TonerLines"
                UrlStr = "http://{s}.tile.stamen.com/toner-lines/{z}/{x}/{y}.png"
                AtbStr = "'Map tiles by <a href=""http://stamen.com"">Stamen Design</a>, <a href=""http://creativecommons.org/licenses/by/3.0"">CC BY 3.0</a> &mdash; Map data &copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a>', subdomains: 'abcd'"
                MinVal = 0
                MaxVal = 20

            Case "Stamen.TonerLabels"
                UrlStr = "http://{s}.tile.stamen.com/toner-labels/{z}/{x}/{y}.png"
                AtbStr = "'Map tiles by <a href=""http://stamen.com"">Stamen Design</a>, <a href=""http://creativecommons.org/licenses/by/3.0"">CC BY 3.0</a> &mdash; Map data &copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a>', subdomains: 'abcd'"
                MinVal = 0
                MaxVal = 20

            Case "Stamen.Watercolor"
                UrlStr = "http://{s}.tile.stamen.com/watercolor/{z}/{x}/{y}.png"
                AtbStr = "'Map tiles by <a href=""http://stamen.com"">Stamen Design</a>, <a href=""http://creativecommons.org/licenses/by/3.0"">CC BY 3.0</a> &mdash; Map data &copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a>', subdomains: 'abcd'"
                MinVal = 1
                MaxVal = 16

            Case "Thunderforest.Landscape"
                UrlStr = "http://{s}.tile.thunderforest.com/landscape/{z}/{x}/{y}.png"
                AtbStr = "'&copy; <a href=""http://www.opencyclemap.org"">OpenCycleMap</a>, &copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a>'"

            Case "Thunderforest.Transport"
                UrlStr = "http://{s}.tile.thunderforest.com/transport/{z}/{x}/{y}.png"
                AtbStr = "'&copy; <a href=""http://www.opencyclemap.org"">OpenCycleMap</a>, &copy; <a href=""http://www.openstreetmap.org/copyright"">OpenStreetMap</a>'"

        End Select

        ' The indentation of three and four tabs lines this statement up with the other script
        ' text that MultiLines writes at the same depth.
        Dim TmpStr As String = ""
        TmpStr += StrDup(3, vbTab) + "L.tileLayer('" + UrlStr + "', {" + vbCrLf
        TmpStr += StrDup(4, vbTab) + "attribution: " + AtbStr + ", minZoom: " + MinVal.ToString() + ", maxZoom: " + MaxVal.ToString() + vbCrLf
        TmpStr += StrDup(3, vbTab) + "}).addTo(map);"

        ' Returning the zoom limits beside the script lets UpdateCheck combine ranges without
        ' parsing the script text.
        Layer.OvlStr = TmpStr
        Layer.MinZom = MinVal
        Layer.MaxZom = MaxVal

        GetTileLayer = Layer

    End Function

    ''' <summary>
    ''' Intersects the zoom ranges of the background and every checked overlay. The minimum becomes
    ''' the largest minimum and the maximum becomes the smallest maximum. For example,
    ''' OpenStreetMap.Topo (4 to 17) with Stamen.TonerHybrid (0 to 20) gives Max(4,0)=4 and
    ''' Min(17,20)=17, so the range is 4 to 17.
    ''' </summary>
    Private Sub UpdateCheck()
        Dim BakObj As OverlayData = GetTileLayer(LeaBak.Text)
        MinZom = BakObj.MinZom
        MaxZom = BakObj.MaxZom
        For R As Integer = 0 To LeaOvl.RowCount - 1
            ' Column 0 is the overlay's check box, so unchecked rows leave the range as it is.
            If LeaOvl.Item(0, R).Value = True Then
                Dim UseObj As OverlayData = GetTileLayer(LeaOvl.Item(1, R).Value)
                MinZom = Math.Max(MinZom, UseObj.MinZom)
                MaxZom = Math.Min(MaxZom, UseObj.MaxZom)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shows the current range as "min-max", for example "4-17". Outside initialisation, it lowers
    ''' ZomIni and IndZom to MaxZom when they are above it. Values below MinZom are not changed, and
    ''' CInt throws if either box holds text that is not numeric.
    ''' </summary>
    Private Sub UpdateRange()
        RngLbl.Text = MinZom.ToString() + "-" + MaxZom.ToString()
        If Not IsInit Then
            If CInt(ZomIni.Text) > MaxZom Then ZomIni.Text = MaxZom.ToString()
            If CInt(IndZom.Text) > MaxZom Then IndZom.Text = MaxZom.ToString()
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the file exists, its first line starts with FilKey, and every row has
    ''' been read. An empty name, a missing file or a different header returns False and leaves
    ''' KmlGrd as it was.
    ''' </summary>
    Private Function LoadFile(ByVal FilNam As String) As Boolean
        LoadFile = False
        If FilNam.Length > 0 Then
            If IO.File.Exists(FilNam) Then
                ' Encoding.Default reads the file in the system's ANSI code page, so it must be
                ' written with the same code page.
                Using SR As New IO.StreamReader(FilNam, System.Text.Encoding.Default)
                    Dim TitStr As String = SR.ReadLine()
                    If TitStr.StartsWith(FilKey) Then
                        ' The second line gives the row count, and Rows.Add(NumInp) creates that
                        ' many empty rows, which the loop then fills by index. A line that is not
                        ' an integer makes CType throw.
                        Dim NumInp As Integer = CType(SR.ReadLine(), Integer)
                        KmlGrd.Rows.Clear()
                        KmlGrd.Rows.Add(NumInp)
                        For N As Integer = 0 To NumInp - 1
                            Dim DatStr As String = SR.ReadLine()
                            ' Each data line holds at least four fields split by the broken bar
                            ' character, in the order block name, image file, scale and colour.
                            ' Extra fields are ignored.
                            Dim StrLst As New Collections.Generic.List(Of String)(DatStr.Split("¦"c))
                            KmlGrd.Item("BlkNam", N).Value = StrLst(0)
                            KmlGrd.Item("ImgFil", N).Value = StrLst(1)
                            KmlGrd.Item("ImgScl", N).Value = StrLst(2)
                            KmlGrd.Item("ImgCol", N).Value = StrLst(3)
                        Next
                        LoadFile = True
                    End If
                    SR.Close()
                End Using
            End If
        End If
    End Function

#Region "Export Data"
    ''' <summary>
    ''' Writes one KML Placemark named EntNam that holds a Polygon for each face. Each polygon's
    ''' outer ring comes from the face's points projected to latitude and longitude, and one
    ''' PolyStyle applies UseCol to every polygon.
    ''' </summary>
    Private Function MultiFaces(ByRef PrjObj As ProjectX, ByVal EntNam As String, ByVal UseCol As Drawing.Color, ByVal FacLst As Generic.List(Of Autodesk.AutoCAD.DatabaseServices.Face)) As String
        Dim ResStr As New StringBuilder
        If OutKml.Checked Then
            ResStr.AppendLine(StrDup(3, vbTab) + "<Placemark>")
            ResStr.AppendLine(StrDup(4, vbTab) + "<name>" + EntNam + "</name>")
            ResStr.AppendLine(StrDup(4, vbTab) + "<MultiGeometry>")
            For Each FacObj As Autodesk.AutoCAD.DatabaseServices.Face In FacLst
                ' The points are projected per face, so each polygon's ring has exactly as many
                ' vertices as SupExtFace.Points returns for that face.
                Dim PntLst As List(Of Point3d) = SupExtFace.Points(FacObj)
                Dim LatLst As List(Of Point3d) = PrjObj.ToLatLon(PntLst)
                ResStr.AppendLine(StrDup(5, vbTab) + "<Polygon>")
                ' Absolute altitude mode makes the viewer use each point's Z as height above sea
                ' level, not above the ground.
                ResStr.AppendLine(StrDup(6, vbTab) + "<altitudeMode>absolute</altitudeMode>")
                ResStr.AppendLine(StrDup(6, vbTab) + "<outerBoundaryIs>")
                ResStr.AppendLine(StrDup(7, vbTab) + "<LinearRing>")
                ResStr.AppendLine(StrDup(8, vbTab) + "<coordinates>")
                For K As Integer = 0 To LatLst.Count - 1
                    ' Z is written to 16 significant digits, while X and Y use the default
                    ' ToString of the invariant culture.
                    ResStr.AppendLine(StrDup(9, vbTab) + LatLst(K).X.ToString(Globalization.CultureInfo.InvariantCulture) + "," + LatLst(K).Y.ToString(Globalization.CultureInfo.InvariantCulture) + "," + GenFormat.FormatSig(LatLst(K).Z, 16))
                Next
                ResStr.AppendLine(StrDup(8, vbTab) + "</coordinates>")
                ResStr.AppendLine(StrDup(7, vbTab) + "</LinearRing>")
                ResStr.AppendLine(StrDup(6, vbTab) + "</outerBoundaryIs>")
                ResStr.AppendLine(StrDup(5, vbTab) + "</Polygon>")
            Next
            ResStr.AppendLine(StrDup(4, vbTab) + "</MultiGeometry>")
            ResStr.AppendLine(StrDup(4, vbTab) + "<Style>")
            ResStr.AppendLine(StrDup(5, vbTab) + "<PolyStyle>")
            ' KML colours are in aabbggrr order, which is why a dedicated ABGR conversion is used
            ' here and not the HTML form.
            ResStr.AppendLine(StrDup(6, vbTab) + "<color>" + GenColor.ToEarthABGR(UseCol) + "</color>")
            ' KML expects 1 or 0, not True or False, so the check box state is written through
            ' ToByte.
            ResStr.AppendLine(StrDup(6, vbTab) + "<outline>" + CStr(GenBoolean.ToByte(GeoEdg.Checked)) + "</outline>")
            ResStr.AppendLine(StrDup(5, vbTab) + "</PolyStyle>")
            ResStr.AppendLine(StrDup(4, vbTab) + "</Style>")
            ResStr.AppendLine(StrDup(3, vbTab) + "</Placemark>")
        ElseIf OutLea.Checked Then
        ElseIf OutGmp.Checked Then
        End If
        Return ResStr.ToString
    End Function

    ''' <summary>
    ''' Turns each segment into its own two-point line: a LineString inside one KML Placemark, or a
    ''' separate L.polyline or google.maps.Polyline statement. Every line shares UseCol and the
    ''' width in LinWid.
    ''' </summary>
    Private Function MultiLines(ByRef PrjObj As ProjectX, ByVal EntNam As String, ByVal UseCol As Drawing.Color, ByVal SegLst As Generic.List(Of Segment)) As String

        Dim Result As New System.Text.StringBuilder

        If OutKml.Checked Then
            Result.AppendLine(StrDup(3, vbTab) + "<Placemark>")
            Result.AppendLine(StrDup(4, vbTab) + "<name>" + EntNam + "</name>")
            Result.AppendLine(StrDup(4, vbTab) + "<MultiGeometry>")
            For Each SegObj As Segment In SegLst
                ' Both endpoints go through ToLatLon together, so each segment is projected as a
                ' two-point list.
                Dim TmpLst As New List(Of Point3d)({SegObj.BegPnt, SegObj.EndPnt})
                Dim LatLst As List(Of Point3d) = PrjObj.ToLatLon(TmpLst)
                Result.AppendLine(StrDup(5, vbTab) + "<LineString>")
                Result.AppendLine(StrDup(6, vbTab) + "<coordinates>")
                For K As Integer = 0 To LatLst.Count - 1
                    ' The KML branch writes X then Y, which is longitude then latitude, to match
                    ' KML coordinate order.
                    Result.AppendLine(StrDup(7, vbTab) + LatLst(K).ToStringXY(""))
                Next
                Result.AppendLine(StrDup(6, vbTab) + "</coordinates>")
                Result.AppendLine(StrDup(5, vbTab) + "</LineString>")
            Next
            Result.AppendLine(StrDup(4, vbTab) + "</MultiGeometry>")
            Result.AppendLine(StrDup(4, vbTab) + "<Style>")
            Result.AppendLine(StrDup(5, vbTab) + "<LineStyle>")
            Result.AppendLine(StrDup(6, vbTab) + "<color>" + GenColor.ToEarthABGR(UseCol) + "</color>")
            ' The invariant culture keeps the decimal point a dot, so a width such as 1.5 is not
            ' written as 1,5 and does not break the KML or script syntax.
            Result.AppendLine(StrDup(6, vbTab) + "<width>" + LinWid.Value.ToString(Globalization.CultureInfo.InvariantCulture) + "</width>")
            Result.AppendLine(StrDup(5, vbTab) + "</LineStyle>")
            Result.AppendLine(StrDup(4, vbTab) + "</Style>")
            Result.AppendLine(StrDup(3, vbTab) + "</Placemark>")

        ElseIf OutLea.Checked Then
            For Each SegObj As Segment In SegLst
                Dim TmpLst As New List(Of Point3d)({SegObj.BegPnt, SegObj.EndPnt})
                Dim LatLst As List(Of Point3d) = PrjObj.ToLatLon(TmpLst)
                Result.AppendLine(StrDup(3, vbTab) + "L.polyline([")
                For N As Integer = 0 To LatLst.Count - 1
                    ' The comma is added after every point except the last, so the two-point array
                    ' is valid JavaScript. Y comes first because Leaflet takes latitude before
                    ' longitude.
                    Result.AppendLine(StrDup(4, vbTab) + "[" + LatLst(N).ToStringYX() + "]" & IIf(N < LatLst.Count - 1, ",", ""))
                Next
                Result.AppendLine(StrDup(4, vbTab) + "],{")
                Result.AppendLine(StrDup(5, vbTab) + "color: '" + GenColor.ToJavaRGB(UseCol) + "',")
                Result.AppendLine(StrDup(5, vbTab) + "weight: " + LinWid.Value.ToString(Globalization.CultureInfo.InvariantCulture) + ",")
                Result.AppendLine(StrDup(5, vbTab) + "opacity: 1.0")
                Result.AppendLine(StrDup(3, vbTab) + "}).addTo(map);")
            Next

        ElseIf OutGmp.Checked Then
            For Each SegObj As Segment In SegLst
                Dim TmpLst As New List(Of Point3d)({SegObj.BegPnt, SegObj.EndPnt})
                Dim LatLst As List(Of Point3d) = PrjObj.ToLatLon(TmpLst)
                ' Every segment declares PthObj again. JavaScript's var allows this, and each
                ' polyline is attached to the map before the name is reused.
                Result.AppendLine(StrDup(4, vbTab) + "var PthObj = new google.maps.Polyline({")
                Result.AppendLine(StrDup(5, vbTab) + "path: [")
                For N As Integer = 0 To LatLst.Count - 1
                    ' google.maps.LatLng takes latitude first, so the Y,X order is used here as in
                    ' the Leaflet branch.
                    Result.AppendLine(StrDup(6, vbTab) + "new google.maps.LatLng(" + LatLst(N).ToStringYX() + ")" & IIf(N < LatLst.Count - 1, ",", ""))
                Next
                Result.AppendLine(StrDup(5, vbTab) + "],")
                Result.AppendLine(StrDup(5, vbTab) + "strokeColor: '" + GenColor.ToHtmlRGB(UseCol) + "',")
                Result.AppendLine(StrDup(5, vbTab) + "strokeOpacity: 1.0,")
                Result.AppendLine(StrDup(5, vbTab) + "strokeWeight: " + LinWid.Value.ToString(Globalization.CultureInfo.InvariantCulture))
                Result.AppendLine(StrDup(4, vbTab) + "});")
                Result.AppendLine(StrDup(4, vbTab) + "PthObj.setMap(map);")
            Next
        End If

        MultiLines = Result.ToString()

    End Function
#End Region

End Class
