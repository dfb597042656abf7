' Exports the geometry on chosen layers of the active AutoCAD drawing as a single HTML page that
' draws it on a Google map. GenerateMaps first gathers entity ids per layer, then walks each
' entity by type, projecting its coordinates with ProjectX and appending script text to one
' StringBuilder. It then writes that page to the chosen file and can open it. Every option comes
' from controls on the form. The OidLst field is shared state: if it already holds ids, they are
' used instead of a fresh scan of model space.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports DotNetSupp
Imports System.IO
Imports System.Text

Partial Public Class MapPublish
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Does all its work inside one transaction on the active document's database, and disposes the
    ''' projection object when the page has been written or an exception escapes.
    ''' </summary>
    Private Sub GenerateMaps()
        ' The start time is used only for the timing line echoed at the end when a debugger is
        ' attached.
        Dim StaTim As DateTime = Now
        ' A blank output name only shows a warning; nothing is read or written.
        If FilNam.TextLength > 0 Then
            Dim MapFil As String = FilNam.Text
            ' The tabs stay disabled while the page is built, and DoEvents lets the form repaint
            ' first; the Finally block enables them again even if an exception escapes.
            TabCon.Enabled = False : GenSystem.DoEvents()
            Try
            Dim MapRat As Single = Convert.ToDouble(GeoFpv.Value) / 100
            Using prj As New ProjectX(DwgCod, "LL84")
                Dim db As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
                Using trx As Transaction = db.TransactionManager.StartTransaction
                    ' The centre of the active editor's view is projected once; its Y becomes the
                    ' map's initial latitude and its X the longitude in mapOptions.
                    Dim Cen As Point3d = prj.ToLatLon(SupExtEditor.Center(SupExtEditor.ActEdt))
                    ' The initial capacity of 100000 characters only sizes the buffer; the page
                    ' can grow beyond it.
                    Dim Str As New StringBuilder(100000)
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating Geometry ... ", False) : GenSystem.DoEvents()
                    Dim LayLst As New List(Of ObjectId)
                    ' A SortedDictionary keyed by layer name, so layers are emitted in name order
                    ' whatever order they were selected in.
                    Dim LayDic As New SortedDictionary(Of String, List(Of ObjectId))
                    Dim lt As LayerTable = db.LayerTableId.GetObject(OpenMode.ForRead)
                    For Each SelSym As String In GeoLay.SelectedItems
                        ' Stores the layer's ObjectId so that entities can later be matched by
                        ' LayerId rather than by name.
                        LayLst.Add(lt(SelSym).GetObject(OpenMode.ForRead).ObjectId)
                    Next
                    ' With no layer selected, LayDic stays empty and the page holds only the bare
                    ' map.
                    If LayLst.Count > 0 Then
                        ' OidLst is filled from model space only when it is empty; a list already
                        ' filled elsewhere is used as it is, and ids added here stay in the field
                        ' after the method ends.
                        If OidLst.Count = 0 Then
                            Dim mSpc As BlockTableRecord = SupExtDatabase.ModelSpace(db, OpenMode.ForRead)
                            For Each oid As ObjectId In mSpc
                                Dim ent As Entity = oid.GetObject(OpenMode.ForRead)
                                If LayLst.Contains(ent.LayerId) Then
                                    OidLst.Add(oid)
                                End If
                            Next
                        End If
                        For Each oid As ObjectId In OidLst
                            Dim ent As Entity = trx.GetObject(oid, OpenMode.ForRead)
                            ' The layer check repeats here because a pre-filled OidLst may hold
                            ' entities on layers that are not selected.
                            If LayLst.Contains(ent.LayerId) Then
                                Dim key As String = ent.Layer
                                ' Entities whose layer name fails GenStrings.IsValid are dropped
                                ' from the output.
                                If GenStrings.IsValid(key) Then
                                    ' The first entity on a layer starts that layer's list; later
                                    ' ones are appended to it.
                                    If Not LayDic.ContainsKey(key) Then
                                        LayDic.Add(key, SupExtObjectId.ToList(ent.ObjectId))
                                    Else
                                        Dim Lst As List(Of ObjectId) = LayDic(key)
                                        Lst.Add(ent.ObjectId)
                                        LayDic(key) = Lst
                                    End If
                                End If
                            End If
                        Next
                    End If
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Evaluating Geometry ... Done.", True) : GenSystem.DoEvents()
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Obtaining Survey Points ... ", False) : GenSystem.DoEvents()
                    ' The survey points are read once, so each block reference below can be
                    ' checked against them by position.
                    Dim Sps As List(Of SurveyPoint) = Points.GetAll
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Obtaining Survey Points ... Done", True) : GenSystem.DoEvents()
                    Str.AppendLine("<html>")
                    Str.AppendLine(StrDup(1, vbTab) & "<head>")
                    Str.AppendLine(StrDup(2, vbTab) & "<title>" & Path.GetFileNameWithoutExtension(SupExtEditor.DwgFull(SupExtEditor.ActEdt)) & "</title>")
                    Str.AppendLine(StrDup(2, vbTab) & "<style>html, body, #map-canvas {margin: 0; padding: 0; height: 100%;}</style>")
                    ' The Google Maps script URL carries the key typed in GmpKey.
                    Str.AppendLine(StrDup(3, vbTab) & "<script src='https://maps.googleapis.com/maps/api/js?key=" & GmpKey.Text & "&sensor=false'></script>")
                    Str.AppendLine(StrDup(2, vbTab) & "<script>")
                    Str.AppendLine(StrDup(3, vbTab) & "function initialize() {")
                    ' Coordinates use InvariantCulture so the script always gets a dot as the
                    ' decimal separator. The zoom text is inserted exactly as typed.
                    Str.AppendLine(StrDup(4, vbTab) & "var mapOptions = {zoom: " & ZomIni.Text & ", center: new google.maps.LatLng(" & Cen.Y.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & Cen.X.ToString(System.Globalization.CultureInfo.InvariantCulture) & "), mapTypeId: google.maps.MapTypeId." & GenStrings.SplitFirst(GmpOpt.Text, "") & "};")
                    Str.AppendLine(StrDup(4, vbTab) & "var map = new google.maps.Map(document.getElementById('map-canvas'), mapOptions);")
                    ' Output follows layer name order, then the order in which ids were added to
                    ' each layer's list.
                    For Each kvp As KeyValuePair(Of String, List(Of ObjectId)) In LayDic
                        For Each oid As ObjectId In kvp.Value
                            Dim ent As Entity = trx.GetObject(oid, OpenMode.ForRead)
                            ' The Case labels are unqualified class names, so each entity is
                            ' matched on the short name of its runtime type.
                            Select Case GenStrings.SplitLast(ent.GetType.ToString, "")
                                Case "BlockReference"
                                    ' The block is reopened as a BlockReference with openErased
                                    ' False and forceOpenOnLockedLayer True.
                                    Dim bRef As BlockReference = trx.GetObject(oid, OpenMode.ForRead, False, True)
                                    ' A block whose insertion point matches a survey point gets
                                    ' only the assignment below and writes nothing to the page.
                                    Dim pIdx As Integer = PointList.IndexOf(Sps, bRef.Position)
                                    Dim sP As SurveyPoint
                                    If pIdx > -1 Then
                                        sP = Sps(pIdx)
                                    Else
                                        Dim bFnd As Boolean = False
                                        Dim bNam As String = bRef.Name.ToUpper
                                        ' Rows of KmlGrd are matched by block name, ignoring case;
                                        ' the last grid row is not examined, and the first
                                        ' matching row wins because of the Exit For.
                                        For bRow As Integer = 0 To KmlGrd.RowCount - 2
                                            Dim bActNam As String = System.Convert.ToString(KmlGrd.Rows(bRow).Cells("BlkNam").Value).ToUpper
                                            If bActNam = bNam Then
                                                Dim Lle As Point3d = prj.ToLatLon(bRef.Position)
                                                Dim bImgFil As String = KmlGrd.Rows(bRow).Cells("ImgFil").Value
                                                ' The scale and colour-flag cells are converted
                                                ' implicitly to Single and Boolean.
                                                Dim bImgScl As Single = KmlGrd.Rows(bRow).Cells("ImgScl").Value
                                                Dim bImgCol As Boolean = KmlGrd.Rows(bRow).Cells("ImgCol").Value
                                                If OutKml.Checked Then
                                                Str.AppendLine(StrDup(3, vbTab) & "<Placemark>")
                                                Str.AppendLine(StrDup(4, vbTab) & "<name></name>")
                                                ' XData fields come first; hyperlinks are then added
                                                ' under their display string unless that key already
                                                ' exists, so XData wins on a clash.
                                                Dim dic As Dictionary(Of String, String) = SupExtEntity.GetExtended(bRef, "DSMW_XDATA")
                                                For Each hla As HyperLink In bRef.Hyperlinks
                                                    If Not dic.ContainsKey(hla.DisplayString) Then
                                                        dic.Add(hla.DisplayString, hla.Name)
                                                    End If
                                                Next
                                                ' The description table is written only when there
                                                ' is at least one XData or hyperlink entry.
                                                If dic.Count > 0 Then
                                                    Str.Append(StrDup(4, vbTab) & "<description><![CDATA[<table>")
                                                    For Each kvpa As KeyValuePair(Of String, String) In dic
                                                        Dim hrfNam As String = ""
                                                        Dim hrfDis As String = kvpa.Key
                                                        Dim hrfVal As String = kvpa.Value
                                                        Str.Append("<tr><td " & hrfNam & ">" & hrfDis & ":</td><td><b>" & hrfVal & "</b></td></tr>")
                                                    Next
                                                    Str.Append("</table>]]></description>" & vbCrLf)
                                                End If
                                                Str.AppendLine(StrDup(5, vbTab) & "<Style>")
                                                Str.AppendLine(StrDup(6, vbTab) & "<IconStyle>")
                                                ' When the row's colour flag is set, the entity's
                                                ' true colour is adjusted by ColAdj and written in
                                                ' ABGR order.
                                                If bImgCol Then
                                                    Str.AppendLine(StrDup(6, vbTab) & "<color>" & GenColor.ToEarthABGR(GenColor.Adjust(SupExtEntity.TrueColor(ent), ColAdj.Value)) & "</color>")
                                                    Str.AppendLine(StrDup(6, vbTab) & "<colorMode>normal</colorMode>")
                                                End If
                                                ' Converts the block rotation to a heading, e.g. a
                                                ' rotation of π/2 gives 90 degrees and a heading of
                                                ' 270; a rotation of 0 gives 360.
                                                Dim bImgHea As Double = 360 - GenConvert.Rad2Deg(bRef.Rotation)
                                                Str.AppendLine(StrDup(7, vbTab) & "<scale>" & bImgScl.ToString(System.Globalization.CultureInfo.InvariantCulture) & "</scale>")
                                                Str.AppendLine(StrDup(7, vbTab) & "<heading>" & bImgHea.ToString(System.Globalization.CultureInfo.InvariantCulture) & "</heading>")
                                                Str.AppendLine(StrDup(7, vbTab) & "<Icon>")
                                                Str.AppendLine(StrDup(8, vbTab) & "<href>" & bImgFil & "</href>")
                                                Str.AppendLine(StrDup(7, vbTab) & "</Icon>")
                                                Str.AppendLine(StrDup(6, vbTab) & "</IconStyle>")
                                                Str.AppendLine(StrDup(5, vbTab) & "</Style>")
                                                Str.AppendLine(StrDup(4, vbTab) & "<Point>")
                                                Str.AppendLine(StrDup(5, vbTab) & "<coordinates>")
                                                Str.AppendLine(StrDup(6, vbTab) & SupExtPoint3d.ToStringXY(Lle, ""))
                                                Str.AppendLine(StrDup(5, vbTab) & "</coordinates>")
                                                Str.AppendLine(StrDup(4, vbTab) & "</Point>")
                                                Str.AppendLine(StrDup(3, vbTab) & "</Placemark>")
                                                Else
                                                    ' A local path is written as a file URL: its backslashes would be escapes in the script string.
                                                    Dim ImgUri As Uri = Nothing
                                                    If Uri.TryCreate(bImgFil, UriKind.Absolute, ImgUri) Then bImgFil = ImgUri.AbsoluteUri
                                                    ' ToStringYX puts latitude before longitude, the
                                                    ' order google.maps.LatLng expects.
                                                    Str.AppendLine(StrDup(4, vbTab) & "new google.maps.Marker({position: new google.maps.LatLng(" & SupExtPoint3d.ToStringYX(Lle) & "), icon: '" & bImgFil & "', map: map});")
                                                End If
                                                bFnd = True
                                                Exit For
                                            End If
                                        Next
                                        ' A block with no matching grid row is drawn as its
                                        ' outline: it is exploded into polylines, drawn by
                                        ' MultiPoly under its handle, and the temporary polylines
                                        ' are disposed here once MultiPoly has returned.
                                        If Not bFnd Then
                                            Dim col As Color = GenColor.Adjust(SupExtEntity.TrueColor(ent), ColAdj.Value)
                                            Dim pls As List(Of Polyline) = SupExtBlockRef.ToPolylines(bRef, True)
                                            Str.Append(MultiPoly(prj, ent.Handle.ToString, col, pls))
                                            For Each pa As Polyline In pls
                                                pa.Dispose()
                                            Next
                                        End If
                                    End If
                                Case "DBText", "MText"
                                    Dim pls As List(Of Polyline)
                                    If TypeOf ent Is MText Then
                                        ' MText is turned into outline polylines directly, while
                                        ' DBText is first copied to a temporary MText that the
                                        ' Using block disposes once the polylines exist.
                                        pls = SupExtText.ToPolylines(ent)
                                    Else
                                        Dim dbt As DBText = ent
                                        Using mtx As MText = SupExtText.ToMtext(dbt)
                                            pls = SupExtText.ToPolylines(mtx)
                                        End Using
                                    End If
                                    ' Like the other drawn types, text gets its colour from the
                                    ' entity's true colour adjusted by ColAdj.
                                    Dim col As Color = GenColor.Adjust(SupExtEntity.TrueColor(ent), ColAdj.Value)
                                    Str.Append(MultiPoly(prj, ent.Handle.ToString, col, pls))
                                    For Each p As Polyline In pls
                                        p.Dispose()
                                    Next
                                ' Points, parcels and parcel segments produce no output.
                                Case "DBPoint"
                                Case "Hatch"
                                    Dim hat As Hatch = ent
                                    ' Solid hatches, with the pattern name compared in any case,
                                    ' become filled polygons; every other pattern is drawn as its
                                    ' separate line segments through MultiLines.
                                    If hat.PatternName.ToUpper = "SOLID" Then
                                        Dim hplss As List(Of KeyValuePair(Of String, Polyline)) = SupExtHatch.ToPolylines(hat)
                                        Dim col As Color = GenColor.Adjust(SupExtEntity.TrueColor(ent), ColAdj.Value)
                                        ' Only the polylines go to MultiPoly; the string keys that
                                        ' come with them are ignored.
                                        Str.Append(MultiPoly(prj, ent.Handle.ToString, col, hplss.ConvertAll(Function(hkv) hkv.Value)))
                                        For Each hkv As KeyValuePair(Of String, Polyline) In hplss
                                            hkv.Value.Dispose()
                                        Next
                                    Else
                                        Dim seglst As List(Of Segment) = SupExtHatch.ToSegments(hat)
                                        Dim col As Color = GenColor.Adjust(SupExtEntity.TrueColor(ent), ColAdj.Value)
                                        Str.Append(MultiLines(prj, ent.Handle.ToString, col, seglst))
                                    End If
                                Case "Parcel"
                                Case "ParcelSegment"
                                Case Else
                                    ' Every other entity type is reduced to a list of points; an
                                    ' entity that yields no points is skipped.
                                    Dim pts As List(Of Point3d) = SupExtEntity.Points(ent, -1)
                                    If pts.Count > 0 Then
                                        Dim ptsLL As List(Of Point3d) = prj.ToLatLon(pts)
                                        ' With the KML option set, these entities write nothing;
                                        ' with no option set, they are skipped as well.
                                        If OutKml.Checked = True Then
                                        ElseIf OutLea.Checked = True Then
                                            Str.AppendLine(StrDup(3, vbTab) & "L.polyline([")
                                            For pn As Integer = 0 To ptsLL.Count - 1
                                                ' A comma follows every point but the last, e.g.
                                                ' with three points the first two lines end in a
                                                ' comma.
                                                Str.AppendLine(StrDup(4, vbTab) & "[" & SupExtPoint3d.ToStringYX(ptsLL(pn)) & "]" & IIf(pn < ptsLL.Count - 1, ",", ""))
                                            Next
                                            Str.AppendLine(StrDup(4, vbTab) & "],{")
                                            Str.AppendLine(StrDup(5, vbTab) & "color: '" & GenColor.ToJavaRGB(GenColor.Adjust(SupExtEntity.TrueColor(ent), ColAdj.Value)) & "',")
                                            Str.AppendLine(StrDup(5, vbTab) & "weight: " & LinWid.Value.ToString & ",")
                                            Str.AppendLine(StrDup(5, vbTab) & "opacity: 1.0")
                                            Str.AppendLine(StrDup(3, vbTab) & "}).addTo(map);")
                                        ElseIf OutGmp.Checked = True Then 'Google Maps API v3 Polylines: https://developers.google.com/maps/documentation/javascript/examples/polyline-complex
                                            ' Each polyline reuses the same script variable, which
                                            ' is attached to the map right after it is built.
                                            Str.AppendLine(StrDup(4, vbTab) & "var PthObj = new google.maps.Polyline({")
                                            Str.AppendLine(StrDup(5, vbTab) & "path: [")
                                            For pn As Integer = 0 To ptsLL.Count - 1
                                                Str.AppendLine(StrDup(6, vbTab) & "new google.maps.LatLng(" & SupExtPoint3d.ToStringYX(ptsLL(pn)) & ")" & IIf(pn < ptsLL.Count - 1, ",", ""))
                                            Next
                                            Str.AppendLine(StrDup(5, vbTab) & "],")
                                            ' Google polylines take their colour from
                                            ' GenColor.ToHtmlRGB, while the Leaflet branch above
                                            ' uses ToJavaRGB.
                                            Str.AppendLine(StrDup(5, vbTab) & "strokeColor: '" & GenColor.ToHtmlRGB(GenColor.Adjust(SupExtEntity.TrueColor(ent), ColAdj.Value)) & "',")
                                            Str.AppendLine(StrDup(5, vbTab) & "strokeOpacity: 1.0,")
                                            Str.AppendLine(StrDup(5, vbTab) & "strokeWeight: " & LinWid.Value.ToString)
                                            Str.AppendLine(StrDup(4, vbTab) & "});")
                                            Str.AppendLine(StrDup(4, vbTab) & "PthObj.setMap(map);")
                                        End If
                                    End If
                            End Select
                        Next
                    Next
                    ' Closes initialize and registers it to run when the window's load event
                    ' fires.
                    Str.AppendLine(StrDup(3, vbTab) & "}")
                    Str.AppendLine(StrDup(3, vbTab) & "google.maps.event.addDomListener(window, 'load', initialize);")
                    Str.AppendLine(StrDup(2, vbTab) & "</script>")
                    Str.AppendLine(StrDup(1, vbTab) & "</head>")
                    Str.AppendLine(StrDup(1, vbTab) & "<body>")
                    Str.AppendLine(StrDup(2, vbTab) & "<div id='map-canvas'></div>")
                    Str.AppendLine(StrDup(1, vbTab) & "</body>")
                    Str.AppendLine("</html>")
                    ' Overwrites any existing file and writes it in the system's default ANSI
                    ' encoding.
                    Using Swt = New StreamWriter(MapFil, False, Encoding.Default)
                        Swt.Write(Str.ToString)
                        Swt.Close()
                    End Using
                    ' The finished file is handed to Process.Start only if it exists on disk.
                    If ShoNow.Checked = True AndAlso File.Exists(MapFil) Then
                        Dim pro As Process = Process.Start(MapFil)
                    End If
                End Using
            End Using
            Finally
                TabCon.Enabled = True : GenSystem.DoEvents()
            End Try
        Else
            MsgBox("Output file is blank!", MsgBoxStyle.Exclamation, Text)
        End If
        ' The elapsed time in seconds is echoed only while a debugger is attached.
        If Debugger.IsAttached Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "GEN:" & Now.Subtract(StaTim).TotalSeconds.ToString("0.000000"), True)
        End If
    End Sub
End Class
