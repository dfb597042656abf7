' Builds one HTML page with a Leaflet map from the active drawing and writes it to the file named
' in FilNam. Entities on the layers picked in GeoLay are collected, either from the shared OidLst
' field or, when that list is empty, from model space. They are grouped by layer name and then
' turned into script text through ProjectX lat/lon conversion: markers, polygons via MultiPoly,
' line sets via MultiLines, or polylines. The page layout, colours, tile layers, zoom limits and
' header and footer text all come from the form's controls. The method must run with an active
' document, and it disables the form's tabs until it finishes.
Imports System.Drawing
Imports System.Text
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports DotNetSupp

Partial Public Class MapPublish
    Inherits System.Windows.Forms.Form

''' <summary>
''' Does nothing but show a message box when FilNam is empty; otherwise it needs an active document.
''' The file is overwritten on each run.
''' </summary>
Private Sub GenerateLeaf()
    ' The start time feeds only the elapsed-seconds echo at the end, which appears when a debugger
    ' is attached.
    Dim stt As Date = Now()

    If FilNam.TextLength > 0 Then
        Dim FulLoc As String = FilNam.Text
        ' The tabs stay disabled while DoEvents pumps messages, so settings cannot change mid-run.
        ' They are enabled again when the run ends, whether or not it succeeds.
        TabCon.Enabled = False
        Try
        ' Pumping messages here lets the form repaint its disabled tabs before the long work
        ' starts.
        GenSystem.DoEvents()

        ' The control's value is a percentage scaled to a fraction; for example, 25 becomes 0.25.
        Dim LinFlt As Single = CDbl(GeoFpv.Value) / 100

        ' Every ToLatLon call below converts from the drawing's coordinate code DwgCod to "LL84".
        ' The Using block disposes the converter only after the file is written.
        Using proj As ProjectX = New ProjectX(DwgCod, "LL84")
            Dim d As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = d.Database

            ' Nothing is written to the database, so the transaction ends without Commit. The
            ' ObjectId.GetObject calls below also rely on it being the open top transaction.
            Using tr As Transaction = db.TransactionManager.StartTransaction
                ' This lat/lon point is where the map view starts, through setView in the script.
                Dim Center As Point3d = proj.ToLatLon(SupExtEditor.Center(SupExtEditor.ActEdt))

                ' The large starting capacity saves the builder from repeated growth on big
                ' drawings.
                Dim strBld As StringBuilder = New StringBuilder(100000)

                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating Geometry ... ", False)
                GenSystem.DoEvents()

                Dim WrkLay As List(Of ObjectId) = New List(Of ObjectId)
                ' The SortedDictionary makes the script emit entities grouped by layer, in the
                ' default string order of the layer names.
                Dim LayObj As SortedDictionary(Of String, List(Of ObjectId)) = New SortedDictionary(Of String, List(Of ObjectId))

                Dim LayTbl As LayerTable = CType(db.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)

                For Each gl As String In GeoLay.SelectedItems
                    ' The layer table indexer throws for a name that is not in the table, so every
                    ' entry in GeoLay must be an existing layer name.
                    WrkLay.Add(LayTbl(gl).GetObject(OpenMode.ForRead).ObjectId)
                Next

                ' With no layer selected, LayObj stays empty and the page holds no drawing
                ' geometry, only tiles and the page frame.
                If WrkLay.Count > 0 Then
                    ' OidLst is a shared field and is filled from model space only when it is
                    ' empty. A list filled earlier is therefore reused, and because it is not
                    ' cleared here it also carries over to later runs.
                    If OidLst.Count = 0 Then
                        Dim BloTblRec As BlockTableRecord = SupExtDatabase.ModelSpace(db, OpenMode.ForRead)
                        For Each objId As ObjectId In BloTblRec
                            ' Every model-space record is cast to Entity before its layer is
                            ' checked.
                            Dim ent As Entity = CType(objId.GetObject(OpenMode.ForRead), Entity)
                            If WrkLay.Contains(ent.LayerId) Then
                                OidLst.Add(objId)
                            End If
                        Next
                    End If

                    For Each objId As ObjectId In OidLst
                        Dim ent As Entity = CType(tr.GetObject(objId, OpenMode.ForRead), Entity)
                        ' The layer is checked again because OidLst may have been filled
                        ' elsewhere, or under a different layer selection.
                        If WrkLay.Contains(ent.LayerId) Then
                            Dim lay As String = ent.Layer

                            ' Entities whose layer name fails GenStrings.IsValid are left out of
                            ' the page.
                            If GenStrings.IsValid(lay) Then
                                ' The first entity on a layer starts a one-item list; later ones
                                ' are appended to that same list.
                                If Not LayObj.ContainsKey(lay) Then
                                    LayObj.Add(lay, SupExtObjectId.ToList(ent.ObjectId))
                                Else
                                    Dim elm As List(Of ObjectId) = LayObj(lay)
                                    elm.Add(ent.ObjectId)
                                    LayObj(lay) = elm
                                End If
                            End If
                        End If
                    Next
                End If

                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating Geometry ... Done.", True)
                GenSystem.DoEvents()

                '-------------------------------------------------------------------------------

                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Obtaining Survey Points ... ", False)
                GenSystem.DoEvents()

                ' The survey points are used only to recognise block references that sit on a
                ' survey point's position.
                Dim srvPts As List(Of SurveyPoint) = Points.GetAll

                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Obtaining Survey Points ... Done", True)
                GenSystem.DoEvents()

                '-------------------------------------------------------------------------------

                Dim HdrVal As String = HdrTxt.Text
                ' The placeholders are replaced with the drawing's file name without folder or
                ' extension, and the current date and time in the current culture. For example,
                ' "Plan {FileName}" for C:\x\Site.dwg becomes "Plan Site".
                HdrVal = HdrVal.Replace("{FileName}", IO.Path.GetFileNameWithoutExtension(SupExtEditor.DwgFull(SupExtEditor.ActEdt)))
                HdrVal = HdrVal.Replace("{LongDate}", Format(Now(), "Long Date"))
                HdrVal = HdrVal.Replace("{LongTime}", Format(Now(), "Long Time"))

                ' Construct HTML file
                strBld.AppendLine(StrDup(0, vbTab) + "<html>")
                ' StrDup(n, vbTab) adds n tabs of indentation to the output, purely for
                ' readability.
                strBld.AppendLine(StrDup(1, vbTab) + "<head>")
                strBld.AppendLine(StrDup(2, vbTab) + "<title>" + IO.Path.GetFileNameWithoutExtension(SupExtEditor.DwgFull(SupExtEditor.ActEdt)) + "</title>")
                strBld.AppendLine(StrDup(2, vbTab) + "<link rel='stylesheet' href='http://cdn.leafletjs.com/leaflet-0.7.3/leaflet.css' />")
                strBld.AppendLine(StrDup(2, vbTab) + "<style rel='stylesheet' type='text/css'>")
                strBld.AppendLine(StrDup(3, vbTab) + "body {background-color:black; margin:0px; padding:0px; width:100%; height:100%}")
                strBld.AppendLine(StrDup(3, vbTab) + "a {color: inherit; text-decoration: inherit;}")
                strBld.AppendLine(StrDup(3, vbTab) + ".PagBox {position:absolute; top:0px; left:0px; right:0px; bottom:0px; min-width:200px}")
                ' The header height is HdrHgt in pixels. Its background and text colours are taken
                ' from the BackColor of the HdrBak and HdrFor buttons.
                strBld.AppendLine(StrDup(3, vbTab) + ".HdrBox {position:absolute; width:100%; height:" + Format(HdrHgt.Value, "0") + "px; background-color:" + GenColor.ToHtmlRGB(HdrBak.BackColor) _
                                  + "; color:" + GenColor.ToHtmlRGB(HdrFor.BackColor) + "; text-align:center;}")

                ' The content box fills the gap between header and footer with one pixel to spare
                ' on each side. For example, a 40 px header and a 30 px footer give top:41px and
                ' bottom:31px.
                strBld.AppendLine(StrDup(3, vbTab) + ".ConBox {position:absolute; width:100%; top:" + Format(HdrHgt.Value + 1, "0") + "px; bottom:" _
                                  + Format(FtrHgt.Value + 1, "0") + "px; background-color:white;}")

                ' The left menu pane is IndWid percent wide and scrolls vertically.
                strBld.AppendLine(StrDup(3, vbTab) + ".ConLft {position:absolute; width:" + Format(IndWid.Value, "") + "%; height:100%; background-color:" + GenColor.ToHtmlRGB(IndBak.BackColor) _
                                  + "; color:" + GenColor.ToHtmlRGB(IndFor.BackColor) + "; overflow:auto; overflow-x:hidden; text-align:center;}")

                ' The map pane takes the rest of the width and starts where the menu ends. For
                ' example, IndWid 20 gives width 80% and left 20%.
                strBld.AppendLine(StrDup(3, vbTab) + ".ConRgt {position:absolute; width:" + Format(100 - CDbl(IndWid.Value), "") + "%; left:" + Format(IndWid.Value, "") + "%; height:100%; background-color:white;}")

                strBld.AppendLine(StrDup(3, vbTab) + ".FtrBox {position:absolute; width:100%; height:" + Format(FtrHgt.Value, "0") + "px; background-color:" + GenColor.ToHtmlRGB(FtrBak.BackColor) _
                                  + "; color:" + GenColor.ToHtmlRGB(FtrFor.BackColor) + "; bottom:0px; text-align:center;}")
                ' The font name and size text is inserted verbatim, so FntSiz needs a CSS unit
                ' such as "12px".
                strBld.AppendLine(StrDup(3, vbTab) + "<!-- body, div, table, span {font-family:" + FntNam.Text + "; font-size:" + FntSiz.Text + ";}-->")
                strBld.AppendLine(StrDup(2, vbTab) + "</style>")
                strBld.AppendLine(StrDup(1, vbTab) + "</head>")
                strBld.AppendLine(StrDup(1, vbTab) + "<body>")

                strBld.AppendLine(StrDup(2, vbTab) + "<div class='PagBox'>")

                'Header
                strBld.AppendLine(StrDup(3, vbTab) + "<div class='HdrBox'>")
                ' The header text is inserted without escaping, so any markup in it is kept in the
                ' page.
                strBld.AppendLine(StrDup(4, vbTab) + HdrVal)
                strBld.AppendLine(StrDup(3, vbTab) + "</div>")

                'Content
                strBld.AppendLine(StrDup(3, vbTab) + "<div class='ConBox'>")

                'Left
                strBld.AppendLine(StrDup(4, vbTab) + "<div id='navigation' class='ConLft'>")
                ' The navigation div holds only this marker. The click handler written near the
                ' end of the script responds to elements inside this div that carry pid, latlon
                ' and zoom attributes.
                strBld.AppendLine(StrDup(4, vbTab) + "<!--MENU-->")
                strBld.AppendLine(StrDup(4, vbTab) + "</div>")

                'Right
                strBld.AppendLine(StrDup(4, vbTab) + "<div id='map' class='ConRgt'></div>")

                strBld.AppendLine(StrDup(3, vbTab) + "</div>") ' End "ConBox"

                'Footer
                strBld.AppendLine(StrDup(3, vbTab) + "<div class='FtrBox'>")
                ' The footer text, like the header, goes in as raw HTML.
                strBld.AppendLine(StrDup(4, vbTab) + FtrTxt.Text)
                strBld.AppendLine(StrDup(3, vbTab) + "</div>")

                strBld.AppendLine(StrDup(2, vbTab) + "</div>") ' End "PagBox"

                ' Chr(34) supplies the double quotes, so the link can sit inside the single-quoted
                ' JavaScript string that addAttribution receives below. The link text must
                ' therefore contain no single quote.
                Dim VwrNam As String = "<a target=" + Chr(34) + "blank" + Chr(34) + " href=" + Chr(34) + "http://www.vendor.example/{LnkWrd}.htm" + Chr(34) + ">{PrdNam}</a>"
                Dim VwrBol As Boolean = False
                VwrNam = VwrNam.Replace("{LnkWrd}", "geolocplus").Replace("{PrdNam}", "GeoLocationPlus")


                ' Start script
                strBld.AppendLine(StrDup(2, vbTab) + "<script src='http://cdn.leafletjs.com/leaflet-0.7.3/leaflet.js'></script>")
                strBld.AppendLine(StrDup(2, vbTab) + "<script>")
                ' Leaflet takes latitude first, so ToStringYX writes Y before X. The ZomIni text
                ' is inserted as the initial zoom with no checking.
                strBld.AppendLine(StrDup(3, vbTab) + "var map = L.map('map').setView([" + SupExtPoint3d.ToStringYX(Center) + "], " + ZomIni.Text + ");")
                strBld.AppendLine(StrDup(3, vbTab) + "map.attributionControl.addAttribution('" + VwrNam + "');")

                ' Background image
                If LeaBak.Text <> "<None>" Then
                    Dim ovrDat As OverlayData = GetTileLayer(LeaBak.Text)
                    strBld.AppendLine(ovrDat.OvlStr)
                End If

                ' Overlay images
                For i As Integer = 0 To LeaOvl.RowCount - 1
                    ' Grid column 0 is the tick box that switches an overlay on, and column 1 is
                    ' the name passed to GetTileLayer.
                    If LeaOvl.Item(0, i).Value = True Then
                        Dim ovrDat As OverlayData = GetTileLayer(CStr(LeaOvl.Item(1, i).Value))
                        strBld.AppendLine(ovrDat.OvlStr)
                    End If
                Next

                ' The zoom limits are written after the tile layers and apply to the map as a
                ' whole.
                strBld.AppendLine(StrDup(3, vbTab) + "map.options.minZoom = " + CStr(MinZom))
                strBld.AppendLine(StrDup(3, vbTab) + "map.options.maxZoom = " + CStr(MaxZom))

                ' Markers array
                strBld.AppendLine(StrDup(3, vbTab) + "var markers = [];")

                For Each kvp As KeyValuePair(Of String, List(Of ObjectId)) In LayObj
                    ' Loop all ObjectIds
                    For Each oid As ObjectId In kvp.Value
                        Dim ent As Entity = CType(tr.GetObject(oid, OpenMode.ForRead), Entity)
                        ' The cases match the text of the entity's runtime type name as returned
                        ' by SplitLast, so the dispatch follows the object's actual class, not its
                        ' declared type.
                        Select Case DotNetSupp.GenStrings.SplitLast(ent.GetType.ToString, "")
                            Case "BlockReference"
                                ' The block is opened again with forceOpenOnLockedLayer set, so
                                ' blocks on locked layers can still be read.
                                Dim blkR As BlockReference = CType(tr.GetObject(oid, OpenMode.ForRead, False, True), BlockReference)

                                ' A block that sits exactly on a survey point's position matches
                                ' that point and writes nothing to the page.
                                Dim idx As Integer = PointList.IndexOf(srvPts, blkR.Position)
                                If idx > -1 Then
                                    Dim srvPt As SurveyPoint = srvPts(idx)
                                Else
                                    Dim bol As Boolean = False
                                    Dim val As String = blkR.Name.ToUpper

                                    ' The loop stops at RowCount - 2, which leaves out the grid's
                                    ' last row, the blank new-row entry of an editable grid.
                                    For srw As Integer = 0 To KmlGrd.RowCount - 2
                                        ' Both sides are upper-cased, so matching by block name
                                        ' ignores case. An empty cell converts to "" and matches
                                        ' no block.
                                        If System.Convert.ToString(KmlGrd.Item("BlkNam", srw).Value).ToUpper = val Then
                                            Dim blkPos As Point3d = proj.ToLatLon(blkR.Position)
                                            Dim imgFil As String = CStr(KmlGrd.Item("ImgFil", srw).Value)
                                            Dim imgScl As Single = CType(KmlGrd.Item("ImgScl", srw).Value, Single)
                                            Dim imgCol As Boolean = CBool(KmlGrd.Item("ImgCol", srw).Value)

                                            ' When OutKml is checked, KML Placemark text is
                                            ' written; otherwise the block becomes a Leaflet image
                                            ' marker.
                                            If OutKml.Checked Then
                                            strBld.AppendLine(StrDup(3, vbTab) + "<Placemark>")
                                            strBld.AppendLine(StrDup(4, vbTab) + "<name></name>")

                                            ' Description
                                            Dim keyVal As Dictionary(Of String, String) = SupExtEntity.GetExtended(blkR, "DSMW_XDATA")
                                            For Each kvr As HyperLink In blkR.Hyperlinks
                                                If Not keyVal.ContainsKey(kvr.DisplayString) Then
                                                    keyVal.Add(kvr.DisplayString, kvr.Name)
                                                End If
                                            Next

                                            If keyVal.Count > 0 Then
                                                ' CDATA keeps the HTML table from being read as KML
                                                ' elements. Keys and values go in without escaping.
                                                strBld.Append(StrDup(4, vbTab) + "<description><![CDATA[<table>")

                                                For Each kvp2 As KeyValuePair(Of String, String) In keyVal
                                                    Dim attrib As String = ""
                                                    Dim key As String = kvp2.Key
                                                    Dim val2 As String = kvp2.Value
                                                    strBld.Append("<tr><td " + attrib + ">" + key + ":</td><td><b>" + val2 + "</b></td></tr>")
                                                Next
                                                strBld.Append("</table>]]></description>" + vbNewLine)
                                            End If

                                            strBld.AppendLine(StrDup(5, vbTab) + "<Style>")
                                            strBld.AppendLine(StrDup(6, vbTab) + "<IconStyle>")
                                            If imgCol Then
                                                ' KML colours are written in alpha-blue-green-red
                                                ' order, so the adjusted true colour is passed
                                                ' through ToEarthABGR.
                                                strBld.AppendLine(StrDup(6, vbTab) + "<color>" + GenColor.ToEarthABGR(GenColor.Adjust(SupExtEntity.TrueColor(ent), CType(ColAdj.Value, Single))) + "</color>")
                                                strBld.AppendLine(StrDup(6, vbTab) + "<colorMode>normal</colorMode>")
                                            End If

                                            ' Block rotation is counter-clockwise in radians,
                                            ' while KML heading is clockwise in degrees. For
                                            ' example, a rotation of π/2 gives 360 - 90 = 270, and
                                            ' a rotation of 0 gives 360.
                                            Dim Heading As Double = 360 - GenConvert.Rad2Deg(blkR.Rotation)

                                            ' The invariant culture keeps the decimal point a
                                            ' period even under locales that use a comma.
                                            strBld.AppendLine(StrDup(7, vbTab) + "<scale>" + imgScl.ToString(System.Globalization.CultureInfo.InvariantCulture) + "</scale>")
                                            strBld.AppendLine(StrDup(7, vbTab) + "<heading>" + Heading.ToString(System.Globalization.CultureInfo.InvariantCulture) + "</heading>")
                                            strBld.AppendLine(StrDup(7, vbTab) + "<Icon>")
                                            strBld.AppendLine(StrDup(8, vbTab) + "<href>" + imgFil + "</href>")
                                            strBld.AppendLine(StrDup(7, vbTab) + "</Icon>")
                                            strBld.AppendLine(StrDup(6, vbTab) + "</IconStyle>")
                                            strBld.AppendLine(StrDup(5, vbTab) + "</Style>")
                                            strBld.AppendLine(StrDup(4, vbTab) + "<Point>")
                                            strBld.AppendLine(StrDup(5, vbTab) + "<coordinates>")
                                            ' KML coordinates are longitude first, so X comes
                                            ' before Y here, unlike the Leaflet calls.
                                            strBld.AppendLine(StrDup(6, vbTab) + SupExtPoint3d.ToStringXY(blkPos, ""))
                                            strBld.AppendLine(StrDup(5, vbTab) + "</coordinates>")
                                            strBld.AppendLine(StrDup(4, vbTab) + "</Point>")
                                            strBld.AppendLine(StrDup(3, vbTab) + "</Placemark>")
                                            Else
                                                ' A local path is written as a file URL: its backslashes would be escapes in the script string.
                                                Dim imgUri As Uri = Nothing
                                                If Uri.TryCreate(imgFil, UriKind.Absolute, imgUri) Then imgFil = imgUri.AbsoluteUri
                                                ' This marker has no title, so the menu handler
                                                ' cannot find it.
                                                strBld.AppendLine(StrDup(3, vbTab) + "markers.push(L.marker([" + SupExtPoint3d.ToStringYX(blkPos) + "], {icon: L.icon({iconUrl: '" + imgFil + "'})}).addTo(map));")
                                            End If

                                            ' Only the first grid row with a matching name is
                                            ' used; duplicate block names further down the grid
                                            ' are ignored.
                                            bol = True

                                            Exit For
                                        End If
                                    Next

                                    ' No matching block ... write block as polyline
                                    If Not bol Then
                                        ' A block with no grid row is broken into polylines and
                                        ' drawn through MultiPoly, with its handle as the
                                        ' identifier. This method owns those polylines and
                                        ' disposes them after use.
                                        Dim pls As List(Of Polyline) = SupExtBlockRef.ToPolylines(blkR, True)
                                        strBld.Append(MultiPoly(proj, ent.Handle.ToString, DotNetSupp.GenColor.Adjust(SupExtEntity.TrueColor(ent), CType(ColAdj.Value, Single)), pls))
                                        For Each pl As Polyline In pls
                                            pl.Dispose()
                                        Next pl
                                    End If
                                End If

                            Case "DBText", "MText"
                                Dim pls As List(Of Polyline)

                                ' MText is converted directly. DBText is first copied to a
                                ' temporary MText, which the Using block disposes once its
                                ' polylines exist.
                                Dim mTxt As MText = TryCast(ent, MText)
                                If mTxt IsNot Nothing Then
                                    pls = SupExtText.ToPolylines(mTxt)
                                Else
                                    Dim dTxt As DBText = CType(ent, DBText)

                                    Using cpy As MText = SupExtText.ToMtext(dTxt)
                                        pls = SupExtText.ToPolylines(cpy)
                                    End Using
                                End If

                                ' The colour is the entity's true colour adjusted by the ColAdj
                                ' amount, the same as for the other shapes.
                                Dim colVal As Color = DotNetSupp.GenColor.Adjust(SupExtEntity.TrueColor(ent), CType(ColAdj.Value, Single))
                                strBld.Append(MultiPoly(proj, ent.Handle.ToString, colVal, pls))

                                For Each pl As Polyline In pls
                                    pl.Dispose()
                                Next

                            Case "DBPoint"
                                Dim dbp As DBPoint = CType(ent, DBPoint)
                                ' The point's handle, as text, becomes the marker title that the
                                ' menu's pid attribute must match.
                                Dim llPnt As Point3d = proj.ToLatLon(dbp.Position)

                                ' A marker titled with the point's handle, kept in the markers
                                ' array whose titles the menu's click handler looks up.
                                strBld.AppendLine(StrDup(3, vbTab) + "markers.push(L.marker([" + SupExtPoint3d.ToStringYX(llPnt) + "], {title: '" + ent.Handle.ToString + "'}).addTo(map));")

                            Case "Hatch"
                                Dim htc As Hatch = CType(ent, Hatch)

                                ' Solid hatches are drawn as filled shapes through MultiPoly; the
                                ' string keys of the boundary pairs are dropped. Other patterns
                                ' are drawn as line segments through MultiLines.
                                If htc.PatternName.ToUpper = "SOLID" Then
                                    Dim plyLst As List(Of KeyValuePair(Of String, Polyline)) = SupExtHatch.ToPolylines(htc)
                                    Dim pls As New List(Of Polyline)
                                    For Each plyRef As KeyValuePair(Of String, Polyline) In plyLst
                                        pls.Add(plyRef.Value)
                                    Next
                                    Dim colVal As Color = DotNetSupp.GenColor.Adjust(SupExtEntity.TrueColor(ent), CType(ColAdj.Value, Single))
                                    strBld.Append(MultiPoly(proj, ent.Handle.ToString, colVal, pls))
                                    For Each pl As Polyline In pls
                                        pl.Dispose()
                                    Next
                                Else
                                    Dim fkJnk As List(Of Segment) = SupExtHatch.ToSegments(htc)
                                    Dim colVal As Color = DotNetSupp.GenColor.Adjust(SupExtEntity.TrueColor(ent), CType(ColAdj.Value, Single))
                                    strBld.Append(MultiLines(proj, ent.Handle.ToString, colVal, fkJnk))
                                End If

                            ' Parcel and ParcelSegment entities write nothing.
                            Case "Parcel", "ParcelSegment"

                            Case Else ' Generic
                                ' Any other entity is reduced to its points. An entity that yields
                                ' no points writes nothing.
                                Dim enPts As List(Of Point3d) = SupExtEntity.Points(ent, -1)

                                If enPts.Count > 0 Then
                                    Dim llPts As List(Of Point3d) = proj.ToLatLon(enPts)

                                    ' With OutKml checked, nothing is written for these entities.
                                    ' OutLea writes a Leaflet polyline, and OutGmp writes a Google
                                    ' Maps polyline.
                                    If OutKml.Checked Then

                                    ElseIf OutLea.Checked Then
                                        strBld.AppendLine(StrDup(3, vbTab) + "L.polyline([")

                                        For cnt As Integer = 0 To llPts.Count - 1
                                            ' A comma follows every point except the last. For
                                            ' example, three points give "[a],", "[b]," and "[c]".
                                            strBld.AppendLine(StrDup(4, vbTab) + "[" + SupExtPoint3d.ToStringYX(llPts(cnt)) + "]" & IIf(cnt < llPts.Count - 1, ",", ""))
                                        Next

                                        strBld.AppendLine(StrDup(4, vbTab) + "],{")

                                        strBld.AppendLine(StrDup(5, vbTab) + "color: '" + GenColor.ToJavaRGB(GenColor.Adjust(SupExtEntity.TrueColor(ent), CType(ColAdj.Value, Single))) + "',")
                                        ' LinWid is written with the invariant culture so the
                                        ' weight keeps a decimal point.
                                        strBld.AppendLine(StrDup(5, vbTab) + "weight: " + LinWid.Value.ToString(System.Globalization.CultureInfo.InvariantCulture) + ",")
                                        strBld.AppendLine(StrDup(5, vbTab) + "opacity: 1.0")
                                        strBld.AppendLine(StrDup(3, vbTab) + "}).addTo(map);")

                                    ElseIf OutGmp.Checked Then
                                        strBld.AppendLine(StrDup(4, vbTab) + "var PthObj = new google.maps.Polyline({")
                                        strBld.AppendLine(StrDup(5, vbTab) + "path: [")

                                        For cnt As Integer = 0 To llPts.Count - 1
                                            ' The Google Maps LatLng path uses the same
                                            ' latitude-first order as Leaflet.
                                            strBld.AppendLine(StrDup(6, vbTab) + "new google.maps.LatLng(" + SupExtPoint3d.ToStringYX(llPts(cnt)) + ")" & IIf(cnt < llPts.Count - 1, ",", ""))
                                        Next

                                        strBld.AppendLine(StrDup(5, vbTab) + "],")
                                        strBld.AppendLine(StrDup(5, vbTab) + "strokeColor: '" + GenColor.ToHtmlRGB(GenColor.Adjust(SupExtEntity.TrueColor(ent), CType(ColAdj.Value, Single))) + "',")
                                        strBld.AppendLine(StrDup(5, vbTab) + "strokeOpacity: 1.0,")
                                        strBld.AppendLine(StrDup(5, vbTab) + "strokeWeight: " + LinWid.Value.ToString(System.Globalization.CultureInfo.InvariantCulture))
                                        strBld.AppendLine(StrDup(4, vbTab) + "});")
                                        strBld.AppendLine(StrDup(4, vbTab) + "PthObj.setMap(map);")
                                    End If
                                End If
                        End Select
                    Next
                Next

                ' Popups on map
                strBld.AppendLine(StrDup(3, vbTab) + "var popup = L.popup();")
                strBld.AppendLine(StrDup(3, vbTab) + "function onMapClick(e) {")
                strBld.AppendLine(StrDup(4, vbTab) + "popup")
                strBld.AppendLine(StrDup(5, vbTab) + ".setLatLng(e.latlng)")
                strBld.AppendLine(StrDup(5, vbTab) + ".setContent(e.latlng.toString())")
                strBld.AppendLine(StrDup(5, vbTab) + ".openOn(map);")
                strBld.AppendLine(StrDup(3, vbTab) + "}")
                strBld.AppendLine(StrDup(3, vbTab) + "map.on('click', onMapClick);")

                ' Menu to center
                strBld.AppendLine(StrDup(3, vbTab) + "document.getElementById('navigation').onclick = function(e) {")
                ' The handler reads pid, latlon (written as "lat,lon") and zoom from the clicked
                ' menu element. Elements that lack latlon or zoom are ignored.
                strBld.AppendLine(StrDup(4, vbTab) + "var pid = e.target.getAttribute('pid');")
                strBld.AppendLine(StrDup(4, vbTab) + "var pos = e.target.getAttribute('latlon');")
                strBld.AppendLine(StrDup(4, vbTab) + "var zoom = e.target.getAttribute('zoom');")
                strBld.AppendLine(StrDup(4, vbTab) + "if (pos && zoom) {")
                strBld.AppendLine(StrDup(5, vbTab) + "var loc = pos.split(',');")
                strBld.AppendLine(StrDup(5, vbTab) + "var z = parseInt(zoom);")
                ' The split array of two strings is passed to setView as the centre; parseInt
                ' turns the zoom text into a number.
                strBld.AppendLine(StrDup(5, vbTab) + "map.setView(loc, z, {animation: true});")
                strBld.AppendLine(StrDup(5, vbTab) + "for (var i in markers){")
                strBld.AppendLine(StrDup(6, vbTab) + "var markerID = markers[i].options.title;")
                ' A marker whose title equals pid has its popup opened. Only point markers carry a
                ' title.
                strBld.AppendLine(StrDup(6, vbTab) + "if (markerID == pid){markers[i].openPopup();};")
                strBld.AppendLine(StrDup(5, vbTab) + "}")
                ' Returning false stops the clicked link from following its href.
                strBld.AppendLine(StrDup(5, vbTab) + "return false;")
                strBld.AppendLine(StrDup(4, vbTab) + "}")
                strBld.AppendLine(StrDup(3, vbTab) + "}")

                ' End script
                strBld.AppendLine(StrDup(2, vbTab) + "</script>")
                strBld.AppendLine(StrDup(1, vbTab) + "</body>")
                strBld.AppendLine(StrDup(0, vbTab) + "</html>")

                ' Save file
                Using sw As New IO.StreamWriter(FulLoc, False, Encoding.Default)
                    sw.Write(strBld.ToString)
                    sw.Close()
                End Using

                ' ShoNow opens the written file with the shell's default handler for its
                ' extension, usually a web browser for .html.
                If ShoNow.Checked Then
                    If IO.File.Exists(FulLoc) Then
                        Process.Start(FulLoc)
                    End If
                End If
            End Using
        End Using

        Finally
        ' The Finally block re-enables the tabs even when an exception occurs. The exception
        ' itself still propagates to the caller.
        TabCon.Enabled = True
        GenSystem.DoEvents()
        End Try
    Else
        ' The form's caption is used as the message box title.
        MsgBox("Output file is blank!", MsgBoxStyle.Exclamation, Text)
    End If

    ' The elapsed run time, in seconds to six decimals, is echoed only under a debugger.
    If System.Diagnostics.Debugger.IsAttached Then
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "GEN:" + Now.Subtract(stt).TotalSeconds.ToString("0.000000"), True)
    End If
End Sub

End Class
