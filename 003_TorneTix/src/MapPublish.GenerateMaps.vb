' Builds a web-map page from the active drawing and writes it to the file named in the form.
' Entities on the layers picked in GeoLay are collected, grouped by layer name in sorted order,
' then turned one by one into script text inside an initialize function. Each entity is handled by
' its type: blocks, text, points, hatches and other curves. Every coordinate goes through the same
' ProjectX converter, and the page header, with the start center, is written before any entity, so
' MapCen can be reused per entity later. The file is saved once at the end, and opening it is
' optional.
Imports System.IO
Imports System.Text
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Partial Public Class MapPublish
    Inherits System.Windows.Forms.Form

    Private Sub GenerateMaps()
        Dim TimBeg As DateTime = Now
        Dim OutFil As String
        Dim FacPtr As Single
        Dim ActDwg As Database
        Dim MapCen As Point3d
        Dim MapTxt As StringBuilder
        Dim LayNams As List(Of ObjectId)
        Dim LaySrt As SortedDictionary(Of String, List(Of ObjectId))
        Dim LayTab As LayerTable
        Dim DwgPts As List(Of SurveyPoint)
        Dim BlkRef As Autodesk.AutoCAD.DatabaseServices.BlockReference
        Dim BlkNam As String
        Dim BlkFnd As Boolean
        Dim InxPtr As Int32
        Dim BlkPth As String
        Dim BlkSiz As Single
        Dim BlkBgr As Boolean
        Dim ExtDat As Dictionary(Of String, String)
        Dim MapLin As List(Of Point3d)
        Dim MapRot As Double
        Dim MapLst As List(Of Point3d)
        Dim LinClr As Color
        Dim MulPlg As List(Of Polyline)
        Dim HatSid As Hatch
        Dim MulHrf As List(Of KeyValuePair(Of String, Polyline))
        Dim HatPth As List(Of Segment)
        Dim PthClr As Color

        ' An empty output file name skips all work and only shows a warning. The timing echo at
        ' the end still runs in that case.
        If Me.FilNam.TextLength > 0 Then
            OutFil = Me.FilNam.Text
            ' Settings stay locked while the page is built, so the options read below cannot
            ' change mid-run. They are unlocked again when the run ends, even if it fails.
            Me.TabCon.Enabled = False
            ' DoEvents lets the form repaint its disabled state before the long, blocking work
            ' starts.
            DotNetSupp.GenSystem.DoEvents()
            Try
            FacPtr = CSng(CDbl(Me.GeoFpv.Value) / 100)
            ' One converter is shared by every entity and disposed when the run ends. It maps
            ' drawing points from the system held in DwgCod to the "LL84" system that ToLatLon
            ' results are written in.
            Using MapCod As New ProjectX(Me.DwgCod, "LL84")
                ActDwg = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                ' Every entity in the run is opened for read through this one transaction, so the
                ' entity reads below all share its scope.
                Using ActTrn As Transaction = ActDwg.TransactionManager.StartTransaction
                    ' The start center comes from the active editor's center point, converted
                    ' once. It is written into mapOptions before MapCen is reused for single
                    ' entities.
                    MapCen = MapCod.ToLatLon(SupExtEditor.Center(SupExtEditor.ActEdt))

                    ' The builder starts with room for 100000 characters and grows past that as
                    ' needed. The whole page stays in memory until it is written.
                    MapTxt = New System.Text.StringBuilder(100000)

                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating Geometry ... ", False)
                    DotNetSupp.GenSystem.DoEvents()

                    LayNams = New List(Of ObjectId)
                    LaySrt = New SortedDictionary(Of String, List(Of ObjectId))
                    LayTab = CType(ActDwg.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
                    ' The chosen layers are kept as layer ids, so entities can be tested by their
                    ' LayerId without comparing names.
                    For Each LayNam As String In GeoLay.SelectedItems
                        LayNams.Add(LayTab(LayNam).GetObject(OpenMode.ForRead).ObjectId)
                    Next

                    If LayNams.Count > 0 Then
                        ' When OidLst is empty it is filled from model space with entities on the
                        ' chosen layers. When it already holds ids, only those entities are
                        ' considered.
                        If OidLst.Count = 0 Then
                            Dim mspc As BlockTableRecord = SupExtDatabase.ModelSpace(ActDwg, OpenMode.ForRead)
                            For Each ObjOid As ObjectId In mspc
                                Dim DwgEnt As Entity = CType(ObjOid.GetObject(OpenMode.ForRead), Entity)
                                If LayNams.Contains(DwgEnt.LayerId) Then OidLst.Add(ObjOid)
                            Next
                        End If

                        For Each ObjOid As ObjectId In OidLst

                            Dim DwgEnt As Entity = CType(ActTrn.GetObject(ObjOid, OpenMode.ForRead), Entity)
                            ' This layer test is repeated because ids already in OidLst may sit on
                            ' layers that were not chosen.
                            If LayNams.Contains(DwgEnt.LayerId) Then

                                Dim LayNam As String = DwgEnt.Layer
                                If GenStrings.IsValid(LayNam) Then
                                    ' The first entity of a layer starts that layer's list, and
                                    ' later ones are appended. The SortedDictionary then yields
                                    ' layers in key order, so the page draws them grouped and
                                    ' sorted by layer name.
                                    If Not LaySrt.ContainsKey(LayNam) Then
                                        LaySrt.Add(LayNam, SupExtObjectId.ToList(DwgEnt.ObjectId))
                                    Else
                                        Dim LayLst As List(Of ObjectId) = LaySrt(LayNam)
                                        LayLst.Add(DwgEnt.ObjectId)
                                        LaySrt(LayNam) = LayLst
                                    End If
                                End If
                            End If
                        Next
                    End If
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating Geometry ... Done.", True)
                    DotNetSupp.GenSystem.DoEvents()
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Obtaining Survey Points ... ", False)
                    DotNetSupp.GenSystem.DoEvents()
                    ' All survey points are read once here. Blocks are then matched against them
                    ' by insertion position.
                    DwgPts = Points.GetAll
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Obtaining Survey Points ... Done", True)
                    DotNetSupp.GenSystem.DoEvents()

                    MapTxt.AppendLine("<html>")
                    MapTxt.AppendLine(StrDup(1, vbTab) & "<head>")
                    ' The page title is the drawing file name without its folder or extension.
                    MapTxt.AppendLine(StrDup(2, vbTab) & "<title>" & System.IO.Path.GetFileNameWithoutExtension(SupExtEditor.DwgFull(SupExtEditor.ActEdt)) & "</title>")
                    MapTxt.AppendLine(StrDup(2, vbTab) & "<style>html, body, #map-canvas {margin: 0; padding: 0; height: 100%;}</style>")
                    ' The key typed in GmpKey is put into the script URL as it stands.
                    MapTxt.AppendLine(StrDup(3, vbTab) & "<script src='https://maps.googleapis.com/maps/api/js?key=" & Me.GmpKey.Text & "&sensor=false'></script>")
                    MapTxt.AppendLine(StrDup(2, vbTab) & "<script>")
                    MapTxt.AppendLine(StrDup(3, vbTab) & "function initialize() {")
                    ' LatLng takes latitude first, so Y comes before X. Invariant culture keeps a
                    ' decimal point, because a comma decimal separator would break the script
                    ' syntax.
                    MapTxt.AppendLine(StrDup(4, vbTab) & "var mapOptions = {zoom: " & Me.ZomIni.Text & ", center: new google.maps.LatLng(" & MapCen.Y.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & MapCen.X.ToString(System.Globalization.CultureInfo.InvariantCulture) & "), mapTypeId: google.maps.MapTypeId." & GenStrings.SplitFirst(Me.GmpOpt.Text, "") & "};")
                    MapTxt.AppendLine(StrDup(4, vbTab) & "var map = new google.maps.Map(document.getElementById('map-canvas'), mapOptions);")

                    ' Layers are visited in sorted order, and entities within a layer in the order
                    ' they were collected.
                    For Each LayPrp As KeyValuePair(Of String, List(Of ObjectId)) In LaySrt

                        For Each ObjOid As ObjectId In LayPrp.Value
                            Dim DwgEnt As Entity = CType(ActTrn.GetObject(ObjOid, OpenMode.ForRead), Entity)
                            ' The cases are unqualified class names, matched against the text
                            ' SplitLast takes from the entity's full type name.
                            Select Case GenStrings.SplitLast(DwgEnt.GetType.ToString, "")

                                Case "BlockReference"

                                    ' The trailing arguments skip erased objects but still open
                                    ' the block when its layer is locked.
                                    BlkRef = CType(ActTrn.GetObject(ObjOid, OpenMode.ForRead, False, True), BlockReference)
                                    InxPtr = PointList.IndexOf(DwgPts, BlkRef.Position)

                                    If InxPtr > -1 Then
                                        Dim SrvPnt As SurveyPoint
                                        SrvPnt = DwgPts(InxPtr)
                                    Else
                                        'No Survey Point found so test for block definition
                                        BlkFnd = False
                                        BlkNam = BlkRef.Name.ToUpper
                                        ' Rows run from 0 to RowCount - 2, so the final grid row
                                        ' is never read. With 4 rows, rows 0, 1 and 2 are checked.
                                        For InxPtr = 0 To Me.KmlGrd.RowCount - 2
                                            ' Both sides are upper-cased, so block names match
                                            ' without regard to case. An empty cell converts to an
                                            ' empty string and matches nothing.
                                            If System.Convert.ToString(Me.KmlGrd.Item("BlkNam", InxPtr).Value).ToUpper = BlkNam Then
                                                ' MapCen is reused for the block's own position.
                                                ' This is safe because the page center was already
                                                ' written into the header.
                                                MapCen = MapCod.ToLatLon(BlkRef.Position)
                                                BlkPth = CStr(Me.KmlGrd.Item("ImgFil", InxPtr).Value)
                                                BlkSiz = CSng(Me.KmlGrd.Item("ImgScl", InxPtr).Value)
                                                BlkBgr = CBool(Me.KmlGrd.Item("ImgCol", InxPtr).Value)

                                                If OutKml.Checked Then
                                                MapTxt.AppendLine(StrDup(3, vbTab) & "<Placemark>")
                                                MapTxt.AppendLine(StrDup(4, vbTab) & "<name></name>")

                                                ' Extended data under the "DSMW_XDATA" application
                                                ' is merged with the block's hyperlinks, keyed by
                                                ' display string. When keys clash, the extended data
                                                ' entry is kept and the hyperlink is skipped.
                                                ExtDat = SupExtEntity.GetExtended(BlkRef, "DSMW_XDATA")
                                                For Each HypLnk As HyperLink In BlkRef.Hyperlinks
                                                    If Not ExtDat.ContainsKey(HypLnk.DisplayString) Then ExtDat.Add(HypLnk.DisplayString, HypLnk.Name)
                                                Next
                                                ' A description table is written only when there is
                                                ' at least one name and value pair to show.
                                                If ExtDat.Count > 0 Then
                                                    MapTxt.Append(StrDup(4, vbTab) & "<description><![CDATA[<table>")
                                                    For Each MapDat As KeyValuePair(Of String, String) In ExtDat
                                                        Dim ItmSty As String = ""
                                                        Dim ItmNam As String = MapDat.Key
                                                        Dim ItmVal As String = MapDat.Value
                                                        MapTxt.Append("<tr><td " & ItmSty & ">" & ItmNam & ":</td><td><b>" & ItmVal & "</b></td></tr>")
                                                    Next
                                                    MapTxt.Append("</table>]]></description>" & vbNewLine)
                                                End If

                                                MapTxt.AppendLine(StrDup(5, vbTab) & "<Style>")
                                                MapTxt.AppendLine(StrDup(6, vbTab) & "<IconStyle>")
                                                ' The icon is tinted with the entity's color,
                                                ' adjusted by ColAdj, only when the row's ImgCol
                                                ' flag is set.
                                                If BlkBgr Then
                                                    MapTxt.AppendLine(StrDup(6, vbTab) & "<color>" & GenColor.ToEarthABGR(GenColor.Adjust(SupExtEntity.TrueColor(DwgEnt), CSng(ColAdj.Value))) & "</color>")
                                                    MapTxt.AppendLine(StrDup(6, vbTab) & "<colorMode>normal</colorMode>")
                                                End If
                                                ' The block rotation is in radians and turned to
                                                ' degrees, then subtracted from 360. This reverses
                                                ' the direction of turn. A rotation of π/2 gives 90°
                                                ' and a heading of 270, and a rotation of 0 gives
                                                ' 360.
                                                MapRot = 360 - DotNetSupp.GenConvert.Rad2Deg(BlkRef.Rotation)
                                                MapTxt.AppendLine(StrDup(7, vbTab) & "<scale>" & BlkSiz.ToString(System.Globalization.CultureInfo.InvariantCulture) & "</scale>")
                                                MapTxt.AppendLine(StrDup(7, vbTab) & "<heading>" & MapRot.ToString(System.Globalization.CultureInfo.InvariantCulture) & "</heading>")
                                                MapTxt.AppendLine(StrDup(7, vbTab) & "<Icon>")
                                                MapTxt.AppendLine(StrDup(8, vbTab) & "<href>" & BlkPth & "</href>")
                                                MapTxt.AppendLine(StrDup(7, vbTab) & "</Icon>")
                                                MapTxt.AppendLine(StrDup(6, vbTab) & "</IconStyle>")
                                                MapTxt.AppendLine(StrDup(5, vbTab) & "</Style>")
                                                MapTxt.AppendLine(StrDup(4, vbTab) & "<Point>")
                                                MapTxt.AppendLine(StrDup(5, vbTab) & "<coordinates>")
                                                ' ToStringXY writes X before Y, giving the
                                                ' longitude-then-latitude order used by KML
                                                ' coordinates.
                                                MapTxt.AppendLine(StrDup(6, vbTab) & SupExtPoint3d.ToStringXY(MapCen, ""))
                                                MapTxt.AppendLine(StrDup(5, vbTab) & "</coordinates>")
                                                MapTxt.AppendLine(StrDup(4, vbTab) & "</Point>")
                                                MapTxt.AppendLine(StrDup(3, vbTab) & "</Placemark>")
                                                Else
                                                    ' A local path is written as a file URL: its backslashes would be escapes in the script string.
                                                    Dim ImgUri As Uri = Nothing
                                                    If Uri.TryCreate(BlkPth, UriKind.Absolute, ImgUri) Then BlkPth = ImgUri.AbsoluteUri
                                                    MapTxt.AppendLine(StrDup(4, vbTab) & "new google.maps.Marker({position: new google.maps.LatLng(" & SupExtPoint3d.ToStringYX(MapCen) & "), icon: '" & BlkPth & "', map: map});")
                                                End If
                                                ' The loop stops at the first matching row, so when
                                                ' a block name appears twice in the grid, the upper
                                                ' row wins.
                                                BlkFnd = True
                                                Exit For
                                            End If
                                        Next

                                        ' A block with no survey point and no grid row is drawn as
                                        ' its outline geometry instead of an icon. The polylines
                                        ' are disposed once MultiPoly has turned them into text.
                                        If Not BlkFnd Then
                                            LinClr = GenColor.Adjust(SupExtEntity.TrueColor(DwgEnt), CSng(Me.ColAdj.Value))
                                            MulPlg = SupExtBlockRef.ToPolylines(BlkRef, True)
                                            MapTxt.Append(MultiPoly(MapCod, DwgEnt.Handle.ToString, LinClr, MulPlg))
                                            For Each PlgSeg As Polyline In MulPlg
                                                PlgSeg.Dispose()
                                            Next
                                        End If
                                    End If

                                Case "DBText", "MText"
                                    ' MText is outlined directly. DBText is first turned into a
                                    ' temporary MText, which the Using block disposes after its
                                    ' outlines are made.
                                    If TypeOf DwgEnt Is MText Then
                                        MulPlg = SupExtText.ToPolylines(DirectCast(DwgEnt, MText))
                                    Else
                                        Using MCDTxt As MText = SupExtText.ToMtext(CType(DwgEnt, DBText))
                                            MulPlg = SupExtText.ToPolylines(MCDTxt)
                                        End Using
                                    End If
                                    ' The color is the entity's true color adjusted by ColAdj, the
                                    ' same adjustment used for every other entity type.
                                    LinClr = GenColor.Adjust(SupExtEntity.TrueColor(DwgEnt), CSng(Me.ColAdj.Value))
                                    MapTxt.Append(MultiPoly(MapCod, DwgEnt.Handle.ToString, LinClr, MulPlg))
                                    For Each PlgSeg As Polyline In MulPlg
                                        PlgSeg.Dispose()
                                    Next

                                Case "DBPoint"
                                    ' As for a block, MapCen takes the point's own position.
                                    MapCen = MapCod.ToLatLon(DirectCast(DwgEnt, DBPoint).Position)
                                    ' Each point redeclares the script variable PntObj. JavaScript
                                    ' var allows this, and setMap runs before the next assignment,
                                    ' so every marker stays on the map.
                                    MapTxt.AppendLine(StrDup(4, vbTab) & "var PntObj = new google.maps.Marker({")
                                    MapTxt.AppendLine(StrDup(5, vbTab) & "position: new google.maps.LatLng(" & SupExtPoint3d.ToStringYX(MapCen) & "),")
                                    ' The marker's hover title is the entity handle, so a point on
                                    ' the map can be traced back to the drawing.
                                    MapTxt.AppendLine(StrDup(5, vbTab) & "title: '" & DwgEnt.Handle.ToString & "'")
                                    MapTxt.AppendLine(StrDup(4, vbTab) & "});")
                                    MapTxt.AppendLine(StrDup(4, vbTab) & "PntObj.setMap(map);")
                                Case "Hatch"
                                    HatSid = DirectCast(DwgEnt, Hatch)
                                    ' The pattern name is compared in upper case. Solid hatches
                                    ' become filled polygons through MultiPoly, and the keys from
                                    ' ToPolylines are dropped. Every other pattern becomes line
                                    ' segments through MultiLines.
                                    If HatSid.PatternName.ToUpper = "SOLID" Then
                                        MulHrf = SupExtHatch.ToPolylines(HatSid)
                                        MulPlg = New List(Of Polyline)
                                        For Each HatRef As KeyValuePair(Of String, Polyline) In MulHrf
                                            MulPlg.Add(HatRef.Value)
                                        Next
                                        PthClr = GenColor.Adjust(SupExtEntity.TrueColor(DwgEnt), CSng(Me.ColAdj.Value))
                                        MapTxt.Append(MultiPoly(MapCod, DwgEnt.Handle.ToString, PthClr, MulPlg))
                                        For Each PlgSeg As Polyline In MulPlg
                                            PlgSeg.Dispose()
                                        Next
                                    Else
                                        HatPth = SupExtHatch.ToSegments(HatSid)
                                        PthClr = GenColor.Adjust(SupExtEntity.TrueColor(DwgEnt), CSng(Me.ColAdj.Value))
                                        MapTxt.Append(MultiLines(MapCod, DwgEnt.Handle.ToString, PthClr, HatPth))
                                    End If

                                ' Parcels and parcel segments have an empty case, so they add
                                ' nothing and never reach the general curve handling below.
                                Case "Parcel", "ParcelSegment"
                                Case Else

                                    ' Entities that give back no points are skipped. The rest are
                                    ' converted point by point, and the output format depends on
                                    ' which option button is checked.
                                    MapLin = SupExtEntity.Points(DwgEnt, -1)
                                    If MapLin.Count > 0 Then
                                        MapLst = MapCod.ToLatLon(MapLin)
                                        If OutKml.Checked Then

                                        ElseIf OutLea.Checked Then
                                            'Leaflet format
                                            MapTxt.AppendLine(StrDup(3, vbTab) & "L.polyline([")
                                            For Cntr As Int32 = 0 To MapLst.Count - 1
                                                ' A comma follows every point but the last. With 3
                                                ' points, commas come after points 0 and 1 only,
                                                ' which keeps the array literal free of a trailing
                                                ' comma.
                                                MapTxt.AppendLine(StrDup(4, vbTab) & "[" & SupExtPoint3d.ToStringYX(MapLst(Cntr)) & "]" & IIf(Cntr < MapLst.Count - 1, ",", ""))
                                            Next
                                            MapTxt.AppendLine(StrDup(4, vbTab) & "],{")
                                            ' Leaflet output takes its color from ToJavaRGB. The
                                            ' Google output below uses ToHtmlRGB, and both use
                                            ' LinWid for the line weight.
                                            MapTxt.AppendLine(StrDup(5, vbTab) & "color: '" & GenColor.ToJavaRGB(GenColor.Adjust(SupExtEntity.TrueColor(DwgEnt), CSng(Me.ColAdj.Value))) & "',")
                                            MapTxt.AppendLine(StrDup(5, vbTab) & "weight: " & Me.LinWid.Value.ToString(System.Globalization.CultureInfo.InvariantCulture) & ",")
                                            MapTxt.AppendLine(StrDup(5, vbTab) & "opacity: 1.0")
                                            MapTxt.AppendLine(StrDup(3, vbTab) & "}).addTo(map);")

                                        ElseIf OutGmp.Checked Then
                                            ' PthObj is redeclared for each entity in the same way
                                            ' as PntObj. Each polyline is attached with setMap
                                            ' before the variable is reused.
                                            MapTxt.AppendLine(StrDup(4, vbTab) & "var PthObj = new google.maps.Polyline({")
                                            MapTxt.AppendLine(StrDup(5, vbTab) & "path: [")
                                            For Cntr As Int32 = 0 To MapLst.Count - 1
                                                MapTxt.AppendLine(StrDup(6, vbTab) & "new google.maps.LatLng(" & SupExtPoint3d.ToStringYX(MapLst(Cntr)) & ")" & IIf(Cntr < MapLst.Count - 1, ",", ""))
                                            Next
                                            MapTxt.AppendLine(StrDup(5, vbTab) & "],")
                                            MapTxt.AppendLine(StrDup(5, vbTab) & "strokeColor: '" & GenColor.ToHtmlRGB(GenColor.Adjust(SupExtEntity.TrueColor(DwgEnt), CSng(Me.ColAdj.Value))) & "',")
                                            MapTxt.AppendLine(StrDup(5, vbTab) & "strokeOpacity: 1.0,")
                                            MapTxt.AppendLine(StrDup(5, vbTab) & "strokeWeight: " & Me.LinWid.Value.ToString(System.Globalization.CultureInfo.InvariantCulture))
                                            MapTxt.AppendLine(StrDup(4, vbTab) & "});")
                                            MapTxt.AppendLine(StrDup(4, vbTab) & "PthObj.setMap(map);")
                                        End If

                                    End If
                            End Select

                        Next

                    Next

                    ' This closes initialize, which the load listener runs once the window has
                    ' loaded, after the map canvas div below exists.
                    MapTxt.AppendLine(StrDup(3, vbTab) & "}")
                    MapTxt.AppendLine(StrDup(3, vbTab) & "google.maps.event.addDomListener(window, 'load', initialize);")
                    MapTxt.AppendLine(StrDup(2, vbTab) & "</script>")
                    MapTxt.AppendLine(StrDup(1, vbTab) & "</head>")
                    MapTxt.AppendLine(StrDup(1, vbTab) & "<body>")
                    MapTxt.AppendLine(StrDup(2, vbTab) & "<div id='map-canvas'></div>")
                    MapTxt.AppendLine(StrDup(1, vbTab) & "</body>")
                    MapTxt.AppendLine("</html>")

                    ' Any existing file is overwritten, not appended to. The text is written in
                    ' the system's default encoding.
                    Using WriTer As New StreamWriter(OutFil, False, System.Text.Encoding.Default)
                        WriTer.Write(MapTxt.ToString)
                        WriTer.Close()
                    End Using

                    If Me.ShoNow.Checked Then
                        ' The saved page is opened with whatever program the system links to its
                        ' file type, and only if the file exists.
                        If File.Exists(OutFil) Then Process.Start(OutFil)
                    End If
                End Using
            End Using
            Finally
                ' The form is unlocked whether the run ends normally or with an error. DoEvents
                ' lets the re-enabled state show at once.
                Me.TabCon.Enabled = True
                DotNetSupp.GenSystem.DoEvents()
            End Try
        Else
            MsgBox("Output file is blank!", MsgBoxStyle.Exclamation, Me.Text)
        End If
        ' The elapsed seconds are echoed only while a debugger is attached, and they include the
        ' blank-name path.
        If Debugger.IsAttached Then SupExtEditor.EchoString(SupExtEditor.ActEdt, "GEN:" & Now.Subtract(TimBeg).TotalSeconds.ToString("0.000000"), True)
    End Sub

End Class
