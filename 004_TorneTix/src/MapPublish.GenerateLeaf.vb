' Builds a standalone HTML page that shows the active drawing's selected layers on a web map,
' writes it to the path in FilNam and can open it afterwards. Inside one read-only transaction it
' gathers the model-space entities on the layers picked in GeoLay, reusing the shared OidLst when
' it is already filled, and groups them by layer name. Positions are converted to latitude and
' longitude by a ProjectX instance. Next come a fixed page layout sized and coloured from the form
' controls, then a script with the map, its tile layers and zoom limits, and one block of markup
' for each entity, chosen by the entity's type. The form's tab control is disabled for the whole
' run and enabled again in a Finally block.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Partial Public Class MapPublish
    Inherits System.Windows.Forms.Form

#Region "Generate Leaflet"

    ''' <summary>
    ''' Does nothing but show a message when FilNam is empty. Otherwise it builds the whole page in
    ''' memory in one StringBuilder and writes the file only at the end, so an exception part way
    ''' through leaves no new output file.
    ''' </summary>
    Private Sub GenerateLeaf()

        ' Start time for the elapsed-seconds echo at the end of the method, which only appears
        ' when a debugger is attached.
        Dim StaTim As Date = Now
        Dim DstDwg As Database
        Dim TmpStr As String
        Dim OutFil As String
        Dim GeoIdx As Integer
        Dim FpvVal As Single

        If FilNam.TextLength > 0 Then

            OutFil = FilNam.Text

            ' The tabs stay disabled while the page is generated so the user cannot change
            ' settings mid-run; the Finally block enables them again even if an exception is
            ' thrown.
            TabCon.Enabled = False
            Try
            ' DoEvents lets the form repaint its disabled state before the long work starts; the
            ' calls after each progress echo below serve the same purpose.
            GenSystem.DoEvents()

            FpvVal = CDbl(GeoFpv.Value) / 100

            ' Grp does every drawing-to-geographic conversion in this method: the map centre,
            ' block positions and vertex lists, and it is also passed to MultiPoly and MultiLines.
            Using Grp As New ProjectX(DwgCod, "LL84")

                DstDwg = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                ' Entities are only opened for read, and the transaction is disposed without a
                ' Commit, so the drawing is not changed.
                Using NewTrn As Transaction = DstDwg.TransactionManager.StartTransaction

                    ' The initial map centre is the centre of the current editor view, converted
                    ' to latitude and longitude.
                    Dim LatLon As Point3d = Grp.ToLatLon(SupExtEditor.Center(SupExtEditor.ActEdt()))
                    Dim GeoXml As New System.Text.StringBuilder(100000)

                    '================================================ Create Selected Layers List ===

                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Evaluating Geometry ... ", False)
                    GenSystem.DoEvents()

                    ' SelLay holds the ObjectIds of the chosen layers so that entities can be
                    ' matched by their LayerId. GrpLay maps layer names to their entities, and
                    ' because it is a SortedDictionary the layers are written out in sorted name
                    ' order.
                    Dim SelLay As New List(Of ObjectId)
                    Dim GrpLay As New SortedDictionary(Of String, List(Of ObjectId))

                    Dim LayTbl As LayerTable = DstDwg.LayerTableId.GetObject(OpenMode.ForRead)
                    Dim LaySel As String
                    For Each LaySel In GeoLay.SelectedItems
                        SelLay.Add(LayTbl(LaySel).GetObject(OpenMode.ForRead).ObjectId)
                    Next

                    '=============================== if not already set - Create Entity List ===
                    'in ForImp we allow for reading of multiple dwgs to be imported
                    'if the OidLst is populated that an outer loop has read some and known OIDs
                    'and so there is no need to add to that list, however, if it is zero and we add
                    '   stuff to it, then once we leave, the outer loop will foil this
                    '   So in this way is is still a cycle consumer but not a cycle builder

                    If SelLay.Count > 0 Then
                        ' Only entities whose layer is in SelLay are added, in model-space order.
                        ' When SelLay is empty, this block and the grouping loop are skipped, and
                        ' the page gets no entity geometry.
                        If OidLst.Count = 0 Then
                            For Each SrcId As ObjectId In SupExtDatabase.ModelSpace(DstDwg, OpenMode.ForRead)
                                Dim LayObj As Entity = SrcId.GetObject(OpenMode.ForRead)
                                If SelLay.Contains(LayObj.LayerId) Then
                                    OidLst.Add(SrcId)
                                End If
                            Next
                        End If

                        '========================================= populate sub threaded sub lists ===

                        For Each SrcId As ObjectId In OidLst
                            ' The layer test is repeated here because an OidLst filled earlier may
                            ' hold entities on layers that are not selected now.
                            Dim Obj As Entity = NewTrn.GetObject(SrcId, OpenMode.ForRead)
                            If SelLay.Contains(Obj.LayerId) Then
                                Dim LayStr As String
                                LayStr = Obj.Layer
                                ' Entities whose layer name fails GenStrings.IsValid are left out
                                ' of every group.
                                If GenStrings.IsValid(LayStr) Then
                                    If GrpLay.ContainsKey(LayStr) = False Then
                                        GrpLay.Add(LayStr, SupExtObjectId.ToList(Obj.ObjectId))
                                    Else
                                        ' The list stored in GrpLay is extended in place; the
                                        ' first entity of a layer creates the list and later ones
                                        ' are appended in OidLst order.
                                        Dim WrkLst As List(Of ObjectId) = GrpLay.Item(LayStr)
                                        WrkLst.Add(Obj.ObjectId)
                                        GrpLay(LayStr) = WrkLst
                                    End If
                                End If
                            End If
                        Next
                    End If
                    '========================= now that we have created entity sub lists ===

                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Evaluating Geometry ... Done.", True)
                    GenSystem.DoEvents()

                    '=========================================== Create Survey Points List ===

                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Obtaining Survey Points ... ", False)
                    GenSystem.DoEvents()

                    ' PntLst is searched later by block position, to tell whether a block
                    ' reference sits on a survey point.
                    Dim PntLst As List(Of SurveyPoint) = Points.GetAll()

                    SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Obtaining Survey Points ... Done", True)
                    GenSystem.DoEvents()

                    '=============================================== Create Header Text Line ===

                    TmpStr = HdrTxt.Text
                    ' Header placeholders are replaced by plain text substitution. For example,
                    ' "Plan {FileName}" for a drawing at C:\Jobs\Site.dwg becomes "Plan Site". A
                    ' text without placeholders passes through unchanged and is inserted raw as
                    ' HTML, so it may hold markup.
                    TmpStr = TmpStr.Replace("{FileName}", System.IO.Path.GetFileNameWithoutExtension(SupExtEditor.DwgFull(SupExtEditor.ActEdt())))
                    TmpStr = TmpStr.Replace("{LongDate}", Format(Now, "Long Date"))
                    TmpStr = TmpStr.Replace("{LongTime}", Format(Now, "Long Time"))

                    '============================================== Write HTML Page Header ===

                    GeoXml.AppendLine(StrDup(0, vbTab) & "<html>")
                    GeoXml.AppendLine(StrDup(1, vbTab) & "<head>")
                    GeoXml.AppendLine(StrDup(2, vbTab) & "<title>" & System.IO.Path.GetFileNameWithoutExtension(SupExtEditor.DwgFull(SupExtEditor.ActEdt())) & "</title>")
                    GeoXml.AppendLine(StrDup(2, vbTab) & "<link rel='stylesheet' href='http://cdn.leafletjs.com/leaflet-0.7.3/leaflet.css' />")
                    GeoXml.AppendLine(StrDup(2, vbTab) & "<style rel='stylesheet' type='text/css'>")
                    GeoXml.AppendLine(StrDup(3, vbTab) & "body {background-color:black; margin:0px; padding:0px; width:100%; height:100%}")
                    GeoXml.AppendLine(StrDup(3, vbTab) & "a {color: inherit; text-decoration: inherit;}")
                    GeoXml.AppendLine(StrDup(3, vbTab) & ".PagBox {position:absolute; top:0px; left:0px; right:0px; bottom:0px; min-width:200px}")
                    GeoXml.AppendLine(StrDup(3, vbTab) & ".HdrBox {position:absolute; width:100%; height:" & Format(HdrHgt.Value, "0") & "px; background-color:" & GenColor.ToHtmlRGB(HdrBak.BackColor) & "; color:" & GenColor.ToHtmlRGB(HdrFor.BackColor) & "; text-align:center;}")
                    ' The content box sits between the header and the footer with a one-pixel gap
                    ' on each side. For example, HdrHgt 40 and FtrHgt 30 give top:41px and
                    ' bottom:31px.
                    GeoXml.AppendLine(StrDup(3, vbTab) & ".ConBox {position:absolute; width:100%; top:" & Format(HdrHgt.Value + 1, "0") & "px; bottom:" & Format(FtrHgt.Value + 1, "0") & "px; background-color:white;}")
                    GeoXml.AppendLine(StrDup(3, vbTab) & ".ConLft {position:absolute; width:" & Format(IndWid.Value, "") & "%; height:100%; background-color:" & GenColor.ToHtmlRGB(IndBak.BackColor) & "; color:" & GenColor.ToHtmlRGB(IndFor.BackColor) & "; overflow:auto; overflow-x:hidden; text-align:center;}")
                    ' The map pane takes the rest of the width beside the navigation pane. For
                    ' example, IndWid 25 gives ConLft 25% wide and ConRgt 75% wide starting at
                    ' left:25%.
                    GeoXml.AppendLine(StrDup(3, vbTab) & ".ConRgt {position:absolute; width:" & Format(100 - CDbl(IndWid.Value), "") & "%; left:" & Format(IndWid.Value, "") & "%; height:100%; background-color:white;}")
                    GeoXml.AppendLine(StrDup(3, vbTab) & ".FtrBox {position:absolute; width:100%; height:" & Format(FtrHgt.Value, "0") & "px; background-color:" & GenColor.ToHtmlRGB(FtrBak.BackColor) & "; color:" & GenColor.ToHtmlRGB(FtrFor.BackColor) & "; bottom:0px; text-align:center;}")
                    GeoXml.AppendLine(StrDup(3, vbTab) & "<!-- body, div, table, span {font-family:" & FntNam.Text & "; font-size:" & FntSiz.Text & ";}-->")
                    GeoXml.AppendLine(StrDup(2, vbTab) & "</style>")
                    GeoXml.AppendLine(StrDup(1, vbTab) & "</head>")
                    GeoXml.AppendLine(StrDup(1, vbTab) & "<body>")
                    GeoXml.AppendLine(StrDup(2, vbTab) & "<div class='PagBox'>")
                    GeoXml.AppendLine(StrDup(3, vbTab) & "<div class='HdrBox'>")
                    GeoXml.AppendLine(StrDup(4, vbTab) & TmpStr)
                    GeoXml.AppendLine(StrDup(3, vbTab) & "</div>")
                    GeoXml.AppendLine(StrDup(3, vbTab) & "<div class='ConBox'>")
                    ' The navigation div has the id 'navigation' because the click handler at the
                    ' end of the script is attached to that id.
                    GeoXml.AppendLine(StrDup(4, vbTab) & "<div id='navigation' class='ConLft'>")
                    GeoXml.AppendLine(StrDup(4, vbTab) & "<!--MENU-->")
                    GeoXml.AppendLine(StrDup(4, vbTab) & "</div>")
                    ' Leaflet builds the map inside this div; L.map('map') in the script refers to
                    ' this id.
                    GeoXml.AppendLine(StrDup(4, vbTab) & "<div id='map' class='ConRgt'></div>")
                    GeoXml.AppendLine(StrDup(3, vbTab) & "</div>")
                    GeoXml.AppendLine(StrDup(3, vbTab) & "<div class='FtrBox'>")
                    GeoXml.AppendLine(StrDup(4, vbTab) & FtrTxt.Text)
                    GeoXml.AppendLine(StrDup(3, vbTab) & "</div>")
                    GeoXml.AppendLine(StrDup(2, vbTab) & "</div>")

                    '====================================================== Write Html Script ===

                    TmpStr = "<a target=""blank"" href=""http://www.vendor.example/{LnkWrd}.htm"">{PrdNam}</a>"
                    ' The attribution is an anchor whose attributes use double quotes, so it can
                    ' be placed inside the single-quoted JavaScript string passed to
                    ' addAttribution.
                    TmpStr = TmpStr.Replace("{LnkWrd}", "geolocplus").Replace("{PrdNam}", "GeoLocationPlus")
                    GeoXml.AppendLine(StrDup(2, vbTab) & "<script src='http://cdn.leafletjs.com/leaflet-0.7.3/leaflet.js'></script>")
                    GeoXml.AppendLine(StrDup(2, vbTab) & "<script>")
                    ' ToStringYX writes Y before X, giving the [latitude, longitude] order that
                    ' Leaflet's setView array expects; the zoom level is copied verbatim from
                    ' ZomIni.
                    GeoXml.AppendLine(StrDup(3, vbTab) & "var map = L.map('map').setView([" & SupExtPoint3d.ToStringYX(LatLon) & "], " & ZomIni.Text & ");")
                    GeoXml.AppendLine(StrDup(3, vbTab) & "map.attributionControl.addAttribution('" & TmpStr & "');")

                    '================================================= Output Background Layer ===

                    If LeaBak.Text <> "<None>" Then
                        Dim BakImg As OverlayData = GetTileLayer(LeaBak.Text)
                        GeoXml.AppendLine(BakImg.OvlStr)
                    End If

                    '================================================= Output Overlay Layers ===

                    For GeoIdx = 0 To LeaOvl.RowCount - 1
                        ' Column 0 of LeaOvl is the tick that switches an overlay on, and column 1
                        ' holds the overlay name passed to GetTileLayer; unticked rows add
                        ' nothing.
                        If LeaOvl(0, GeoIdx).Value = True Then
                            Dim OvlImg As OverlayData = GetTileLayer(LeaOvl(1, GeoIdx).Value)
                            GeoXml.AppendLine(OvlImg.OvlStr)
                        End If
                    Next

                    '================================================= Output Area of Interest ===

                    GeoXml.AppendLine(StrDup(3, vbTab) & "map.options.minZoom = " & MinZom)
                    GeoXml.AppendLine(StrDup(3, vbTab) & "map.options.maxZoom = " & MaxZom)
                    ' The markers array is filled by each markers.push below and searched by the
                    ' navigation click handler at the end of the script.
                    GeoXml.AppendLine(StrDup(3, vbTab) & "var markers = [];")

                    '======================================================== Generate Script ===

                    For Each LayKvp As KeyValuePair(Of String, List(Of ObjectId)) In GrpLay
                        For Each GeoOid As ObjectId In LayKvp.Value
                            Dim GeoObj As Entity = NewTrn.GetObject(GeoOid, OpenMode.ForRead)
                            Dim ObjNam As String = GenStrings.SplitLast(GeoObj.GetType.ToString, "")
                            Select Case ObjNam
                                Case Is = "BlockReference" 'caters for placemarks only
                                    '=============================================== Process Block References ===

                                    Dim GeoBrf As BlockReference = NewTrn.GetObject(GeoOid, OpenMode.ForRead, False, True)
                                    'map ACAD symbol to KML symbol
                                    Dim FndPnt As Integer = PointList.IndexOf(PntLst, GeoBrf.Position)

                                    Dim SrvPnt As SurveyPoint
                                    If FndPnt > -1 Then
                                        SrvPnt = PntLst(FndPnt) 'we got a point
                                    Else
                                        Dim FndKml As Boolean = False
                                        Dim BlkNam As String = GeoBrf.Name.ToUpper
                                        'just in case it's a block submitted instead of a column
                                        For KmlIdx As Integer = 0 To KmlGrd.RowCount - 2
                                            If System.Convert.ToString(KmlGrd("BlkNam", KmlIdx).Value).ToUpper = BlkNam Then
                                                ' The icon file, scale and colour flag for the
                                                ' marker come from the matching KmlGrd row.
                                                Dim PtdLL As Point3d = Grp.ToLatLon(GeoBrf.Position)
                                                Dim PtdImg As String = KmlGrd("ImgFil", KmlIdx).Value
                                                Dim PtdScl As Single = KmlGrd("ImgScl", KmlIdx).Value
                                                Dim PtdCol As Boolean = KmlGrd("ImgCol", KmlIdx).Value
                                                ' With OutKml checked, the block is written as a KML
                                                ' Placemark; otherwise it becomes a Leaflet icon
                                                ' marker at the same position.
                                                If OutKml.Checked Then
                                                GeoXml.AppendLine(StrDup(3, vbTab) & "<Placemark>")
                                                GeoXml.AppendLine(StrDup(4, vbTab) & "<name></name>")
                                                ' The description table combines the block's
                                                ' DSMW_XDATA extended data with its hyperlinks,
                                                ' keyed by display string. When a key already exists
                                                ' the extended-data value is kept, and of two
                                                ' hyperlinks with the same display string only the
                                                ' first is added.
                                                Dim PtdExt As Dictionary(Of String, String) = SupExtEntity.GetExtended(GeoBrf, "DSMW_XDATA")
                                                For Each GeoLnk As HyperLink In GeoBrf.Hyperlinks
                                                    If Not PtdExt.ContainsKey(GeoLnk.DisplayString) Then
                                                        PtdExt.Add(GeoLnk.DisplayString, GeoLnk.Name)
                                                    End If
                                                Next
                                                ' The description element is left out entirely when
                                                ' the block has no extended data and no hyperlinks.
                                                If PtdExt.Count > 0 Then
                                                    GeoXml.Append(StrDup(4, vbTab) & "<description><![CDATA[<table>")
                                                    Dim GeoKvp As KeyValuePair(Of String, String)
                                                    For Each GeoKvp In PtdExt
                                                        Dim Par1Nam As String = ""
                                                        Dim ParTexLab As String
                                                        Dim ParTexVal As String
                                                        ParTexLab = GeoKvp.Key
                                                        ParTexVal = GeoKvp.Value
                                                        GeoXml.Append("<tr><td " & Par1Nam & ">" & ParTexLab & ":</td><td><b>" & ParTexVal & "</b></td></tr>")
                                                    Next
                                                    GeoXml.Append("</table>]]></description>" & vbCrLf)
                                                End If
                                                GeoXml.AppendLine(StrDup(5, vbTab) & "<Style>")
                                                GeoXml.AppendLine(StrDup(6, vbTab) & "<IconStyle>")

                                                ' Only rows with ImgCol set tint the icon. The tint
                                                ' is the entity's true colour after the ColAdj
                                                ' adjustment, written in the alpha-blue-green-red
                                                ' order that KML colours use.
                                                If PtdCol Then
                                                    GeoXml.AppendLine(StrDup(6, vbTab) & "<color>" & GenColor.ToEarthABGR(GenColor.Adjust(SupExtEntity.TrueColor(GeoObj), CSng(ColAdj.Value))) & "</color>")
                                                    GeoXml.AppendLine(StrDup(6, vbTab) & "<colorMode>normal</colorMode>")
                                                End If

                                                ' The block's rotation is turned into degrees and
                                                ' then into a heading in the opposite direction. For
                                                ' example, a rotation of pi/2 is 90 degrees and
                                                ' gives a heading of 270, and a rotation of 0 gives
                                                ' 360.
                                                Dim RotAng As Double = 360 - GenConvert.Rad2Deg(GeoBrf.Rotation)

                                                ' Scale and heading are formatted with the invariant
                                                ' culture, so a decimal point is always a dot
                                                ' whatever the machine's regional settings.
                                                GeoXml.AppendLine(StrDup(7, vbTab) & "<scale>" & PtdScl.ToString(System.Globalization.CultureInfo.InvariantCulture) & "</scale>")
                                                GeoXml.AppendLine(StrDup(7, vbTab) & "<heading>" & RotAng.ToString(System.Globalization.CultureInfo.InvariantCulture) & "</heading>")
                                                GeoXml.AppendLine(StrDup(7, vbTab) & "<Icon>")
                                                GeoXml.AppendLine(StrDup(8, vbTab) & "<href>" & PtdImg & "</href>")
                                                GeoXml.AppendLine(StrDup(7, vbTab) & "</Icon>")
                                                GeoXml.AppendLine(StrDup(6, vbTab) & "</IconStyle>")
                                                GeoXml.AppendLine(StrDup(5, vbTab) & "</Style>")
                                                GeoXml.AppendLine(StrDup(4, vbTab) & "<Point>")
                                                GeoXml.AppendLine(StrDup(5, vbTab) & "<coordinates>")
                                                ' KML coordinates are written X before Y, that is
                                                ' longitude then latitude, which is the reverse of
                                                ' the Leaflet calls that use ToStringYX.
                                                GeoXml.AppendLine(StrDup(6, vbTab) & SupExtPoint3d.ToStringXY(PtdLL, ""))
                                                GeoXml.AppendLine(StrDup(5, vbTab) & "</coordinates>")
                                                GeoXml.AppendLine(StrDup(4, vbTab) & "</Point>")
                                                GeoXml.AppendLine(StrDup(3, vbTab) & "</Placemark>")
                                                Else
                                                    ' A local path is written as a file URL: its backslashes would be escapes in the script string.
                                                    Dim ImgUri As Uri = Nothing
                                                    If Uri.TryCreate(PtdImg, UriKind.Absolute, ImgUri) Then PtdImg = ImgUri.AbsoluteUri
                                                    GeoXml.AppendLine(StrDup(3, vbTab) & "markers.push(L.marker([" & SupExtPoint3d.ToStringYX(PtdLL) & "], {icon: L.icon({iconUrl: '" & PtdImg & "'})}).addTo(map));")
                                                End If
                                                ' The first matching row wins, and Exit For stops
                                                ' the search, so later rows with the same block name
                                                ' are ignored.
                                                FndKml = True
                                                Exit For
                                            End If
                                        Next
                                        ' A block that is neither on a survey point nor named in
                                        ' KmlGrd is broken into polylines and drawn as shapes
                                        ' through MultiPoly, using its handle and adjusted colour.
                                        If FndKml = False Then
                                            ' Polylines from an unmatched block are written as its
                                            ' lines, then disposed.
                                            Dim PlyLst As List(Of Polyline) = SupExtBlockRef.ToPolylines(GeoBrf, True)
                                            GeoXml.Append(MultiPoly(Grp, GeoObj.Handle.ToString, GenColor.Adjust(SupExtEntity.TrueColor(GeoObj), CSng(ColAdj.Value)), PlyLst))
                                            For Each ObjPly As Polyline In PlyLst
                                                ObjPly.Dispose()
                                            Next
                                        End If
                                    End If

                                Case Is = "DBText", "MText"
                                    '========================================== Process Text and MText ===
                                    'Texts we make plys
                                    Dim PlyLst As List(Of Polyline)
                                    ' MText is converted to polylines directly. DBText is first
                                    ' copied into a temporary MText, which the Using block
                                    ' disposes once its polylines have been taken.
                                    If TypeOf GeoObj Is MText Then
                                        PlyLst = SupExtText.ToPolylines(CType(GeoObj, MText))
                                    Else
                                        Dim TxtObj As DBText = GeoObj
                                        Using TmpMtx As MText = SupExtText.ToMtext(TxtObj)
                                            PlyLst = SupExtText.ToPolylines(TmpMtx)
                                        End Using
                                    End If
                                    ' Every polyline of a text entity is drawn in the same
                                    ' adjusted colour and grouped under the text's handle.
                                    Dim HitClr As Color = GenColor.Adjust(SupExtEntity.TrueColor(GeoObj), CSng(ColAdj.Value))
                                    GeoXml.Append(MultiPoly(Grp, GeoObj.Handle.ToString, HitClr, PlyLst))
                                    For Each ObjPly As Polyline In PlyLst
                                        ObjPly.Dispose()
                                    Next
                                Case Is = "DBPoint"
                                    '================================================ Process Points ===
                                    'will ignore points as these are only survey markers
                                Case Is = "Hatch"
                                    '================================================= Process Hatch ===
                                    'Hatches make multipolys
                                    Dim TmpHtc As Hatch = GeoObj
                                    Dim PlyLst As List(Of KeyValuePair(Of String, Polyline))
                                    ' Only hatches with the SOLID pattern become filled polygons.
                                    ' Any other pattern is drawn as its boundary segments through
                                    ' MultiLines, and Continue For moves on to the next entity.
                                    If TmpHtc.PatternName.ToUpper = "SOLID" Then
                                        PlyLst = SupExtHatch.ToPolylines(TmpHtc)
                                        Dim HitClr As Color = GenColor.Adjust(SupExtEntity.TrueColor(GeoObj), CSng(ColAdj.Value))
                                        ' ConvertAll keeps just the polylines for MultiPoly; the
                                        ' string keys of the pairs are not used here. All the
                                        ' polylines are disposed afterwards.
                                        GeoXml.Append(MultiPoly(Grp, GeoObj.Handle.ToString, HitClr, PlyLst.ConvertAll(Function(PlyKvp) PlyKvp.Value)))
                                        For Each PlyKvp As KeyValuePair(Of String, Polyline) In PlyLst
                                            PlyKvp.Value.Dispose()
                                        Next
                                    Else
                                        Dim SegLst As List(Of Segment) = SupExtHatch.ToSegments(TmpHtc)
                                        Dim HitClr As Color = GenColor.Adjust(SupExtEntity.TrueColor(GeoObj), CSng(ColAdj.Value))
                                        GeoXml.Append(MultiLines(Grp, GeoObj.Handle.ToString, HitClr, SegLst))
                                        Continue For
                                    End If
                                Case Is = "Parcel"
                                    '================================================ Process Parcels ===
                                    'parcels are joined by segments
                                    Continue For
                                Case Is = "ParcelSegment"
                                    Continue For
                                Case Else
                                    '===================================== Process Elements Normally ===
                                    Dim SrcVrt As List(Of Point3d) = SupExtEntity.Points(GeoObj, -1)
                                    ' Entities from which no vertices are obtained produce no
                                    ' output.
                                    If SrcVrt.Count > 0 Then
                                        Dim NewVrt As List(Of Point3d) = Grp.ToLatLon(SrcVrt)
                                        If OutKml.Checked Then
                                        ElseIf OutLea.Checked Then
                                            GeoXml.AppendLine(StrDup(3, vbTab) & "L.polyline([")
                                            For VrtIdx As Integer = 0 To NewVrt.Count - 1
                                                ' The comma after each vertex keeps the JavaScript
                                                ' array valid. With three vertices, indices 0 and 1
                                                ' get a comma and index 2 does not.
                                                GeoXml.AppendLine(StrDup(4, vbTab) & "[" & SupExtPoint3d.ToStringYX(NewVrt(VrtIdx)) & "]" & IIf(VrtIdx < NewVrt.Count - 1, ",", ""))
                                            Next
                                            GeoXml.AppendLine(StrDup(4, vbTab) & "],{")
                                            ' The Leaflet branch formats the colour with
                                            ' ToJavaRGB, while the Google Maps branch uses
                                            ' ToHtmlRGB; both start from the same ColAdj-adjusted
                                            ' true colour.
                                            GeoXml.AppendLine(StrDup(5, vbTab) & "color: '" & GenColor.ToJavaRGB(GenColor.Adjust(SupExtEntity.TrueColor(GeoObj), CSng(ColAdj.Value))) & "',")
                                            GeoXml.AppendLine(StrDup(5, vbTab) & "weight: " & LinWid.Value.ToString & ",")
                                            GeoXml.AppendLine(StrDup(5, vbTab) & "opacity: 1.0")
                                            GeoXml.AppendLine(StrDup(3, vbTab) & "}).addTo(map);")
                                        ElseIf OutGmp.Checked Then
                                            ' Each polyline has its own JavaScript block that
                                            ' declares PthObj again; the name only matters until
                                            ' setMap is called on it.
                                            GeoXml.AppendLine(StrDup(4, vbTab) & "var PthObj = new google.maps.Polyline({")
                                            GeoXml.AppendLine(StrDup(5, vbTab) & "path: [")
                                            For VrtIdx As Integer = 0 To NewVrt.Count - 1
                                                GeoXml.AppendLine(StrDup(6, vbTab) & "new google.maps.LatLng(" & SupExtPoint3d.ToStringYX(NewVrt(VrtIdx)) & ")" & IIf(VrtIdx < NewVrt.Count - 1, ",", ""))
                                            Next
                                            GeoXml.AppendLine(StrDup(5, vbTab) & "],")
                                            GeoXml.AppendLine(StrDup(5, vbTab) & "strokeColor: '" & GenColor.ToHtmlRGB(GenColor.Adjust(SupExtEntity.TrueColor(GeoObj), CSng(ColAdj.Value))) & "',")
                                            GeoXml.AppendLine(StrDup(5, vbTab) & "strokeOpacity: 1.0,")
                                            GeoXml.AppendLine(StrDup(5, vbTab) & "strokeWeight: " & LinWid.Value.ToString)
                                            GeoXml.AppendLine(StrDup(4, vbTab) & "});")
                                            GeoXml.AppendLine(StrDup(4, vbTab) & "PthObj.setMap(map);")
                                        End If
                                    End If
                            End Select
                        Next
                    Next

                    ' A single popup is reused for every map click and shows the clicked latitude
                    ' and longitude.
                    GeoXml.AppendLine(StrDup(3, vbTab) & "var popup = L.popup();")
                    GeoXml.AppendLine(StrDup(3, vbTab) & "function onMapClick(e) {")
                    GeoXml.AppendLine(StrDup(4, vbTab) & "popup")
                    GeoXml.AppendLine(StrDup(5, vbTab) & ".setLatLng(e.latlng)")
                    GeoXml.AppendLine(StrDup(5, vbTab) & ".setContent(e.latlng.toString())")
                    GeoXml.AppendLine(StrDup(5, vbTab) & ".openOn(map);")
                    GeoXml.AppendLine(StrDup(3, vbTab) & "}")
                    GeoXml.AppendLine(StrDup(3, vbTab) & "map.on('click', onMapClick);")
                    ' The navigation handler acts only on clicked elements that carry both latlon
                    ' and zoom attributes. It splits latlon at the comma, moves the map to that
                    ' position and zoom level, and opens the popup of any marker whose title
                    ' option equals the element's pid attribute. Returning false stops the click's
                    ' default action.
                    GeoXml.AppendLine(StrDup(3, vbTab) & "document.getElementById('navigation').onclick = function(e) {")
                    GeoXml.AppendLine(StrDup(4, vbTab) & "var pid = e.target.getAttribute('pid');")
                    GeoXml.AppendLine(StrDup(4, vbTab) & "var pos = e.target.getAttribute('latlon');")
                    GeoXml.AppendLine(StrDup(4, vbTab) & "var zoom = e.target.getAttribute('zoom');")
                    GeoXml.AppendLine(StrDup(4, vbTab) & "if (pos && zoom) {")
                    GeoXml.AppendLine(StrDup(5, vbTab) & "var loc = pos.split(',');")
                    GeoXml.AppendLine(StrDup(5, vbTab) & "var z = parseInt(zoom);")
                    GeoXml.AppendLine(StrDup(5, vbTab) & "map.setView(loc, z, {animation: true});")
                    GeoXml.AppendLine(StrDup(5, vbTab) & "for (var i in markers){")
                    GeoXml.AppendLine(StrDup(6, vbTab) & "var markerID = markers[i].options.title;")
                    GeoXml.AppendLine(StrDup(6, vbTab) & "if (markerID == pid){markers[i].openPopup();};")
                    GeoXml.AppendLine(StrDup(5, vbTab) & "}")
                    GeoXml.AppendLine(StrDup(5, vbTab) & "return false;")
                    GeoXml.AppendLine(StrDup(4, vbTab) & "}")
                    GeoXml.AppendLine(StrDup(3, vbTab) & "}")
                    GeoXml.AppendLine(StrDup(2, vbTab) & "</script>")
                    GeoXml.AppendLine(StrDup(1, vbTab) & "</body>")
                    GeoXml.AppendLine(StrDup(0, vbTab) & "</html>")

                    ' The file is overwritten rather than appended to, and it is written in the
                    ' system's default encoding.
                    Using PagOut As New IO.StreamWriter(OutFil, False, System.Text.Encoding.Default)
                        PagOut.Write(GeoXml.ToString)
                        PagOut.Close()
                    End Using

                    If ShoNow.Checked Then
                        ' The page is opened only when the option is checked and the file exists;
                        ' Process.Start hands it to the program the shell has associated with its
                        ' extension.
                        If IO.File.Exists(OutFil) Then
                            Process.Start(OutFil)
                        End If
                    End If
                End Using
            End Using
            Finally
            ' This runs on success and on failure alike, so the form never stays locked after an
            ' exception.
            TabCon.Enabled = True
            GenSystem.DoEvents()
            End Try

        Else
            ' Nothing is generated, and the tabs are never disabled, when the output file name is
            ' empty.
            MsgBox("Output file is blank!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
        End If

        ' The elapsed time is shown in seconds to six decimals. For example, a run of 2.5 seconds
        ' prints "GEN:2.500000".
        If Debugger.IsAttached Then SupExtEditor.EchoString(SupExtEditor.ActEdt(), "GEN:" & Now.Subtract(StaTim).TotalSeconds.ToString("0.000000"), True)

    End Sub

#End Region


End Class
