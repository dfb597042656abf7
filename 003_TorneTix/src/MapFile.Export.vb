' Writes the entities in _EntLst to a map or survey exchange file, with the format picked from the
' target file's extension and one Select Case branch per format. Each branch gets an entity's
' vertices from SupExtEntity.Points and either streams them straight to the file or builds the
' whole text in a StringBuilder and writes it at the end. The GeoJSON, GPX and OSM branches
' project vertices to LL84 with a ProjectX object, so they need a valid drawing code from
' Project.DwgCodeGet. The shapefile branch splits the output into one file per geometry type and
' dimension. Each entity loop is wrapped in ProgressInit, a ProgressBump per entity, and
' ProgressStop, and the function ends by echoing the elapsed time or an error.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Core.Application

Imports Autodesk.AutoCAD.ApplicationServices
Imports DotNetSupp

Partial Public Class MapFile

#Region "Export"
    ''' <summary>
    ''' Returns False only when GeoJSON, GPX or OSM finds no valid drawing code. Exceptions from
    ''' file access or entity reads are not caught here and reach the caller. An extension that
    ''' matches no case writes nothing and still returns True.
    ''' </summary>
    Public Function Export(FilNam As String) As Boolean
        ' Starts True so that formats with no failure path report success; only three branches
        ' ever set it False.
        Dim FlgWrt As Boolean = True
        ' Start time, so the closing message can report the elapsed seconds.
        Dim TimIni As Date = Now

        ActEdt.EchoString("DS> Writing Shape File ... ", False)
        ' Lets the echoed text be shown before the export loop starts.
        GenSystem.DoEvents()

        ' The extension is upper-cased, so 'roads.shp' and 'ROADS.SHP' choose the same branch. A
        ' path with no extension gives an empty string and matches no case.
        Select Case IO.Path.GetExtension(FilNam).ToUpper
            Case ".BLN"
                ' Each entity becomes one block: a header holding the point count and 1, then one
                ' X,Y line per vertex, with Z dropped. A three-vertex polyline gives '3,1'
                ' followed by three coordinate lines.
                ActEdt.ProgressInit("Processing: ", _EntLst.Count)
                Using Sw As New IO.StreamWriter(FilNam, False, Text.Encoding.Default)
                    For Each Ent As Entity In _EntLst
                        Dim PntLst As List(Of Point3d) = SupExtEntity.Points(Ent, 0)
                        Sw.WriteLine(PntLst.Count.ToString & ",1") 'XY Points
                        For Each Pnt As Point3d In PntLst
                            Sw.WriteLine(String.Format("{0},{1}", Pnt.X, Pnt.Y))
                        Next
                        ActEdt.ProgressBump()
                    Next
                    ActEdt.ProgressStop()
                    Sw.Close()
                End Using

            Case ".FLT"
                Using Sw As New IO.StreamWriter(FilNam, False, Text.Encoding.Default)
                    ActEdt.ProgressInit("Processing: ", _EntLst.Count)
                    ' The header is written once; each entity that follows becomes one breakline.
                    Sw.WriteLine("# Autodesk User Defined Breakline File")
                    For Each Ent As Entity In _EntLst
                        Dim PntLst As List(Of Point3d) = SupExtEntity.Points(Ent, 0)
                        For I As Integer = 0 To PntLst.Count - 1
                            Dim Pnt As Point3d = PntLst(I)
                            ' The first vertex of an entity is prefixed with S to start a new
                            ' breakline, and later vertices get a space instead. A vertex at (100,
                            ' 200, 5) that opens an entity is written as 'S100 200 5'.
                            Dim PntTyp As String = IIf(I = 0, "S", " ")
                            Sw.WriteLine(PntTyp & String.Format("{0} {1} {2}", Pnt.X, Pnt.Y, Pnt.Z))
                        Next
                        ActEdt.ProgressBump()
                    Next
                    ActEdt.ProgressStop()
                    Sw.Close()
                End Using

            Case ".GEOJSON"
                ' GeoJSON coordinates are geographic, so the drawing code is needed to build the
                ' projection. Without a valid code nothing is written and the function fails.
                Dim DwgCod As String = Project.DwgCodeGet()

                If DwgCod.IsValid Then
                    Dim RecCnt As Integer = 0
                    ' The whole document is built in memory with single quotes, which become
                    ' double quotes only when the file is written, so no quote has to be escaped
                    ' while a feature is assembled.
                    Dim Str As New Text.StringBuilder(100000)
                    Str.AppendLine("{'type': 'FeatureCollection', 'features': [")
                    ' The projection object is disposed after the loop, before the file is opened.
                    Using SupObj As New ProjectX(DwgCod, "LL84")
                        ActEdt.ProgressInit("Processing: ", _EntLst.Count)
                        For Each Ent As Entity In _EntLst
                            Dim LstPnt3d As List(Of Point3d) = SupExtEntity.Points(Ent, -1)
                            ' Vertex lists reported as clockwise are reversed, so polygon rings
                            ' are written counter-clockwise. The test is applied to open lines as
                            ' well.
                            If SupExtPoint3d.Clockwise(LstPnt3d) Then LstPnt3d.Reverse()
                            Dim LstLatLon As List(Of Point3d) = SupObj.ToLatLon(LstPnt3d)
                            ' Properties come from the entity's DSMW_XDATA extended data. An
                            ' entity with text also gets a text property. An entity with neither
                            ' gets its handle in hex, so every feature has at least one property;
                            ' handle value 255 becomes 'FF'.
                            Dim HshPpt As Dictionary(Of String, String) = SupExtEntity.GetExtended(Ent, "DSMW_XDATA")
                            If HasText(Ent) Then
                                HshPpt.Add("text", GetText(Ent, False))
                            ElseIf HshPpt.Count = 0 Then
                                HshPpt.Add("handle", Ent.ObjectId.Handle.Value.ToString("X"))
                            End If

                            Str.AppendLine(StrDup(1, vbTab) & "{'type': 'Feature', 'geometry': {")
                            ' One vertex becomes a Point. Otherwise the closure test picks
                            ' LineString or Polygon, and a Polygon wraps its single ring in an
                            ' extra bracket pair. The same test sets both the opening and the
                            ' closing brackets, so they always match.
                            If LstLatLon.Count = 1 Then
                                Str.AppendLine(StrDup(2, vbTab) & "'type': 'Point', 'coordinates':")
                                Str.AppendLine(StrDup(3, vbTab) & "[" & LstLatLon(0).X.ToString & ", " & LstLatLon(0).Y.ToString & "]")
                            Else
                                If Not SupExtPoint3d.IsClosed(LstLatLon) Then
                                    Str.AppendLine(StrDup(2, vbTab) & "'type': 'LineString', 'coordinates': [")
                                Else
                                    Str.AppendLine(StrDup(2, vbTab) & "'type': 'Polygon', 'coordinates': [[")
                                End If
                                For I As Integer = 0 To LstLatLon.Count - 1
                                    ' Coordinates are written X first, then Y. The GPX and OSM
                                    ' branches put Y in latitude and X in longitude, so this is
                                    ' longitude, latitude order.
                                    Str.Append(StrDup(3, vbTab) & "[" & LstLatLon(I).X.ToString & ", " & LstLatLon(I).Y.ToString & "]")
                                    ' A comma follows each coordinate pair except the last; with
                                    ' four pairs, indexes 0 to 2 get one.
                                    Str.AppendLine(IIf(I < LstLatLon.Count - 1, ",", ""))
                                Next
                                If Not SupExtPoint3d.IsClosed(LstLatLon) Then
                                    Str.AppendLine(StrDup(2, vbTab) & "]")
                                Else
                                    Str.AppendLine(StrDup(2, vbTab) & "]]")
                                End If
                            End If
                            Str.AppendLine(StrDup(2, vbTab) & "},'properties': {")
                            Dim PptCnt As Integer = 0
                            For Each Kvp As KeyValuePair(Of String, String) In HshPpt
                                PptCnt += 1
                                ' PptCnt counts the properties written so far, so the comma is
                                ' left off after the last one.
                                Str.AppendLine(StrDup(3, vbTab) & "'" & Kvp.Key & "': '" & Kvp.Value.Replace("'", "\u0027") & "'" & If(PptCnt < HshPpt.Count, ",", ""))
                            Next
                            Str.AppendLine(StrDup(2, vbTab) & "}")
                            Str.AppendLine(StrDup(1, vbTab) & "}")
                            RecCnt += 1
                            ' A separating comma follows every feature except the last. With three
                            ' entities, RecCnt reaches 1 and 2 with a comma and 3 without one.
                            If RecCnt < _EntLst.Count Then Str.AppendLine(StrDup(1, vbTab) & ",")
                            ActEdt.ProgressBump()
                        Next
                        ActEdt.ProgressStop()
                    End Using
                    Str.AppendLine("]}")

                    Using Sw As New IO.StreamWriter(FilNam, False, Text.Encoding.Default)
                        ' Keys and values were built with single quotes. Every single quote in the
                        ' text becomes a double quote here. Apostrophes in property values were
                        ' already written as \u0027, so they are kept.
                        Sw.Write(Str.ToString.Replace("'", """"))
                        Sw.Close()
                        FlgWrt = True
                    End Using
                Else
                    ActEdt.EchoString("Drawing System Not Set, File Not Created !!!", True)
                    FlgWrt = False
                End If

            ' GML keeps the drawing's own coordinates with no projection. The drawing code only
            ' labels the EPSG reference system, and this branch does not check it for validity.
            Case ".GML"
                Dim GmlFil As String = FilNam
                ' The envelope is taken from the extents of the exported entities, not from the
                ' whole drawing as in the MIF branch.
                Dim GmlExt As Extents3d = SupExtEntity.Extents(_EntLst)    'Get extents from entities
                Dim DwgCod As String = Project.DwgCodeGet()

                Dim Str As New Text.StringBuilder(100000)
                Dim StrSchLoc As New Text.StringBuilder(1000)
                ' The schema location names an .xsd with the GML file's base name, so
                ' 'parcels.gml' refers to 'parcels.xsd'.
                Dim XsdFil As String = IO.Path.ChangeExtension(GmlFil, ".xsd")
                Dim XsdNam As String = IO.Path.GetFileNameWithoutExtension(XsdFil)
                Dim DocNam As String = IO.Path.GetFileNameWithoutExtension(GmlFil).Replace(" ", "_")
                Str.AppendLine(StrDup(0, vbTab) & "<?xml version='1.0' encoding='UTF-8'?>")
                Str.AppendLine(StrDup(0, vbTab) & "<gml:FeatureCollection xmlns:xsi='http://www.w3c.org/2001/XMLSchema-instance' xsi:schemaLocation='" & XsdNam & ".xsd' xmlns:ogr='http://ogr.maptools.org/' xmlns:gml='http://www.opengis.net/gml'>")
                Str.AppendLine(StrDup(1, vbTab) & "<gml:boundedBy>")
                Str.AppendLine(StrDup(2, vbTab) & "<gml:Envelope srsName='" & "EPSG:" & DwgCod & "' srsDimension='3'>")
                ' Corners are written in X Y Z order, as the positions are.
                Str.AppendLine(StrDup(3, vbTab) & String.Format("<gml:lowerCorner>{0} {1} {2}</gml:lowerCorner>", GmlExt.MinPoint.X, GmlExt.MinPoint.Y, GmlExt.MinPoint.Z))
                Str.AppendLine(StrDup(3, vbTab) & String.Format("<gml:upperCorner>{0} {1} {2}</gml:upperCorner>", GmlExt.MaxPoint.X, GmlExt.MaxPoint.Y, GmlExt.MaxPoint.Z))
                Str.AppendLine(StrDup(2, vbTab) & "</gml:Envelope>")
                Str.AppendLine(StrDup(1, vbTab) & "</gml:boundedBy>")

                ActEdt.ProgressInit("Exporting: ", _EntLst.Count)
                For Each Ent As Entity In _EntLst
                    Dim LstPntCol As List(Of Point3d) = SupExtEntity.Points(Ent, 0)
                    Str.AppendLine(StrDup(1, vbTab) & "<gml:featureMember>")
                    ' A single vertex becomes a Point whose gml:id is the handle in decimal. Any
                    ' other count, two vertices included, becomes a LineString that holds all
                    ' vertices as X Y Z triples.
                    If LstPntCol.Count = 1 Then
                        Str.AppendLine(StrDup(2, vbTab) & "<gml:Point gml:id='" & CStr(Ent.ObjectId.Handle.Value) & "' srsName='http://www.opengis.net/def/crs/EPSG/0/" & DwgCod & "'>")
                        Str.AppendLine(StrDup(3, vbTab) & String.Format("<gml:pos srsDimension='3'>{0} {1} {2}</gml:pos>", LstPntCol(0).X, LstPntCol(0).Y, LstPntCol(0).Z))
                        Str.AppendLine(StrDup(2, vbTab) & "</gml:Point>")
                    Else
                        Dim StrPosLst As String = ""
                        For J As Integer = 0 To LstPntCol.Count - 1
                            ' The separator goes before every triple except the first. Three
                            ' vertices give one space-separated run of nine numbers with no
                            ' leading space.
                            StrPosLst &= IIf(J > 0, " ", "")
                            StrPosLst &= String.Format("{0} {1} {2}", LstPntCol(J).X, LstPntCol(J).Y, LstPntCol(J).Z)
                        Next
                        Str.AppendLine(StrDup(2, vbTab) & "<gml:curveProperty>")
                        Str.AppendLine(StrDup(3, vbTab) & "<gml:LineString gml:id='" & CStr(Ent.ObjectId.Handle.Value) & "' srsName='" & "EPSG:" & DwgCod & "' srsDimension='3'>")
                        Str.AppendLine(StrDup(4, vbTab) & "<gml:posList>" & StrPosLst.Trim & "</gml:posList>")
                        Str.AppendLine(StrDup(3, vbTab) & "</gml:LineString>")
                        Str.AppendLine(StrDup(2, vbTab) & "</gml:curveProperty>")
                    End If
                    Str.AppendLine(StrDup(1, vbTab) & "</gml:featureMember>")
                    ActEdt.ProgressBump()
                Next

                Str.AppendLine(StrDup(0, vbTab) & "</gml:FeatureCollection>")
                ActEdt.ProgressStop()

                ' As with GeoJSON, single quotes become double quotes at write time.
                ' File.WriteAllText writes UTF-8 without a byte order mark, which matches the
                ' declared encoding.
                System.IO.File.WriteAllText(GmlFil, Str.ToString.Replace("'", """"))

            Case ".GPX"
                ' GPX needs latitude and longitude, so like GeoJSON it depends on a valid drawing
                ' code and the LL84 projection.
                Dim DwgCod As String = Project.DwgCodeGet()

                If DwgCod.IsValid Then
                    ' UTF8Encoding(False) writes UTF-8 without a byte order mark, which matches
                    ' the XML declaration.
                    Using Sw As New IO.StreamWriter(FilNam, False, New Text.UTF8Encoding(False))
                        Using SupObj As New ProjectX(DwgCod, "LL84")
                            Sw.WriteLine("<?xml version='1.0' encoding='utf-8'?>")
                            Sw.WriteLine("<gpx version='" & "1.1" & "' creator='" & "AlreMex C3DTools http://www.alremex.example " & My.Application.Info.Version.ToString & "'>")
                            ActEdt.ProgressInit("Processing: ", _EntLst.Count)
                            For Each Ent As Entity In _EntLst
                                Dim LstPnt3d As List(Of Point3d) = SupExtEntity.Points(Ent, 0)
                                Dim LstLatLon As List(Of Point3d) = SupObj.ToLatLon(LstPnt3d)
                                ' The timestamp is taken once per entity, so all track points of
                                ' one entity share it.
                                Dim TimStp As String = Now.ToString("yyyy-MM-ddTHH:mm:ssZ")
                                Dim HshExt As Dictionary(Of String, String) = SupExtEntity.GetExtended(Ent, "DSMW_XDATA")

                                ' A single vertex becomes a waypoint with no elevation or time.
                                ' Anything longer becomes a track with one segment that holds
                                ' every vertex, each with its elevation and the shared timestamp.
                                If LstLatLon.Count = 1 Then
                                    Sw.WriteLine("  <wpt lat='" & LstLatLon(0).Y.ToString & "' lon='" & LstLatLon(0).X.ToString & "'></wpt>")
                                Else
                                    Sw.WriteLine("  <trk>")
                                    Sw.WriteLine("    <name>" & Ent.ObjectId.Handle.ToString & "</name>")
                                    Sw.WriteLine("    <trkseg>")
                                    For Each PntLL As Point3d In LstLatLon
                                        Sw.Write("      <trkpt lat='" & PntLL.Y.ToString & "' lon='" & PntLL.X.ToString & "'>")
                                        Sw.Write("<ele>" & PntLL.Z.ToString & "</ele>")
                                        Sw.Write("<time>" & TimStp & "</time>")
                                        Sw.WriteLine("</trkpt>")
                                    Next
                                    ' Extended data entries become child elements named after
                                    ' their keys, inside an extensions element within the segment.
                                    ' Values are written as they are.
                                    If HshExt.Count > 0 Then
                                        Sw.WriteLine("      <extensions>")
                                        For Each Kvp As KeyValuePair(Of String, String) In HshExt
                                            Sw.Write("    <" & Kvp.Key & ">")
                                            Sw.Write(Kvp.Value)
                                            Sw.WriteLine("</" & Kvp.Key & ">")
                                        Next
                                        Sw.WriteLine("      </extensions>")
                                    End If
                                    Sw.WriteLine("    </trkseg>")
                                    Sw.WriteLine("  </trk>")
                                End If
                                ActEdt.ProgressBump()
                            Next
                            Sw.WriteLine("</gpx>")
                            ActEdt.ProgressStop()
                        End Using
                        Sw.Close()
                        FlgWrt = True
                    End Using
                Else
                    ActEdt.EchoString("Drawing System Not Set, File Not Created !!!", True)
                    FlgWrt = False
                End If

            ' Each entity is a block: its handle in decimal, then one line per vertex with X, Y
            ' and Z at two decimals, then END. A vertex at (1234.567, 10, 2.5) is written as '
            ' 1234.57  10.00  2.50'.
            Case ".LF"
                Using Sw As New IO.StreamWriter(FilNam, False, Text.Encoding.Default)
                    ActEdt.ProgressInit("Processing: ", _EntLst.Count)
                    For Each Ent As Entity In _EntLst
                        Dim PntLst As List(Of Point3d) = SupExtEntity.Points(Ent, 0)
                        Sw.WriteLine(Ent.ObjectId.Handle.Value.ToString)
                        For Each Pnt As Point3d In PntLst
                            Sw.WriteLine(String.Format("  {0}  {1}  {2}", Format(Pnt.X, "0.00"), Format(Pnt.Y, "0.00"), Format(Pnt.Z, "0.00")))
                        Next
                        Sw.WriteLine("END")
                        ActEdt.ProgressBump()
                    Next
                    ActEdt.ProgressStop()
                    Sw.Close()
                End Using

            Case ".MIF"
                Dim LstHdr As New List(Of String)
                Dim HshFlds As New Dictionary(Of String, Integer)
                Dim MidFil As String
                ' Bounds come from the editor's drawing extents, not from the exported entities,
                ' so they can be wider than the data.
                Dim Ext3d As Extents3d = ActEdt.Extents()

                Using Sw As New IO.StreamWriter(FilNam, False, Text.Encoding.Default)
                    Sw.WriteLine("VERSION 300")
                    Sw.WriteLine("Charset " & InQuotes("WindowsLatin1", ControlChars.Quote))
                    Sw.WriteLine("DELIMITER " & InQuotes(",", ControlChars.Quote))
                    Sw.WriteLine("CoordSys Nonearth")
                    Sw.WriteLine("Units " & InQuotes("Feet", ControlChars.Quote))
                    Sw.WriteLine(String.Format("Bounds ({0},{1}) ({2},{3})", Ext3d.MinPoint.X, Ext3d.MinPoint.Y, Ext3d.MaxPoint.X, Ext3d.MaxPoint.Y))
                    Sw.WriteLine("Columns " & HshFlds.Count)
                    For Each Kvp As KeyValuePair(Of String, Integer) In HshFlds
                        Sw.WriteLine(String.Format("  {0} char({1})", Kvp.Key, Kvp.Value))
                    Next
                    Sw.WriteLine("DATA")
                    ActEdt.ProgressInit("Processing: ", _EntLst.Count)
                    For Each Ent As Entity In _EntLst
                        Dim LstPnt3d As List(Of Point3d) = SupExtEntity.Points(Ent, 0)
                        ' The geometry is chosen by vertex count: one gives POINT, two give LINE,
                        ' and three or more give REGION when the first and last vertices match
                        ' within 1e-8, otherwise PLINE. A four-vertex ring whose last vertex
                        ' repeats the first is written as 'REGION 1', then '4', then four X Y
                        ' lines. Z is never written.
                        If LstPnt3d.Count = 1 Then
                            Sw.WriteLine(String.Format("POINT {0} {1}", LstPnt3d(0).X, LstPnt3d(0).Y))
                        ElseIf LstPnt3d.Count = 2 Then
                            Sw.WriteLine(String.Format("LINE {0} {1} {2} {3}", LstPnt3d(0).X, LstPnt3d(0).Y, LstPnt3d(1).X, LstPnt3d(1).Y))
                        Else
                            If SupExtMath.PntEqual(LstPnt3d(0), LstPnt3d(LstPnt3d.Count - 1), False, 0.00000001) Then
                                Sw.WriteLine("REGION 1")
                                Sw.WriteLine(LstPnt3d.Count)
                            Else
                                Sw.WriteLine("PLINE " & LstPnt3d.Count)
                            End If
                            For Each Pnt3d As Point3d In LstPnt3d
                                Sw.WriteLine(String.Format("{0} {1}", Pnt3d.X, Pnt3d.Y))
                            Next
                        End If
                        ActEdt.ProgressBump()
                    Next
                    ActEdt.ProgressStop()
                    Sw.Close()
                End Using

                ' The .mid file is always created beside the .mif under the same base name, so
                ' 'roads.mif' gives 'roads.mid'. Rows are written only when HshFlds has entries.
                MidFil = IO.Path.ChangeExtension(FilNam, ".mid")
                Using Sw As New IO.StreamWriter(MidFil, False, Text.Encoding.Default)
                    If HshFlds.Count > 0 Then
                        For Each Str As String In LstHdr
                            Sw.WriteLine(Str)
                        Next
                    End If
                    Sw.Close()
                End Using

            Case ".MOS"
                Dim RecCtr As Integer = 0

                Using Sw As New IO.StreamWriter(FilNam, False, Text.Encoding.Default)
                    ' The file has a fixed header, then one 080 record per entity that has
                    ' vertices, then the 999 and FINISH lines.
                    Sw.WriteLine("MOSS")
                    Sw.WriteLine("GENIO," & IO.Path.GetFileNameWithoutExtension(FilNam))
                    Sw.WriteLine("017,NORM")
                    Sw.WriteLine("001FORMAT(3D23.17)")
                    Sw.WriteLine("003,ORDR,4=1,1,2,3,")
                    ActEdt.ProgressInit("Exporting: ", _EntLst.Count)
                    For Each Ent As Entity In _EntLst
                        Dim LstPnt3d As List(Of Point3d) = SupExtEntity.Points(Ent, 0)
                        If LstPnt3d.Count > 0 Then
                            Dim StrY As String = ""
                            Dim StrX As String = ""
                            Dim StrZ As String = ""
                            ' Record labels are the entity's position in _EntLst, written in
                            ' hexadecimal. RecCtr also advances for entities with no vertices, so
                            ' with vertex counts 0, 3 and 2 the two records are labelled 1 and 2.
                            Dim StrRec As String = Hex(RecCtr)
                            Sw.WriteLine("080," & StrRec & ",7=3")
                            For Each Pnt3d As Point3d In LstPnt3d
                                ' E16 gives 16 decimal digits and a three-digit exponent, and
                                ' swapping E for D gives the D exponent letter named in
                                ' FORMAT(3D23.17). 1234.5 becomes '1.2345000000000000D+003', which
                                ' is 23 characters, so X, Y and Z are joined with no separator.
                                StrY = (Pnt3d.Y).ToString("E16").Replace("E", "D")
                                StrX = (Pnt3d.X).ToString("E16").Replace("E", "D")
                                StrZ = (Pnt3d.Z).ToString("E16").Replace("E", "D")
                                Sw.WriteLine(StrX & StrY & StrZ)
                            Next
                            ' After the vertices, a closing line is written with X and Y set to
                            ' zero and Z taken from the last vertex.
                            StrY = (0).ToString("E16").Replace("E", "D")
                            StrX = (0).ToString("E16").Replace("E", "D")
                            Sw.WriteLine(StrX & StrY & StrZ)
                        End If
                        ActEdt.ProgressBump()
                        RecCtr += 1
                    Next
                    ActEdt.ProgressStop()
                    Sw.WriteLine("999")
                    Sw.WriteLine("FINISH")
                    Sw.Close()
                End Using

            Case ".OSM"
                Dim DwgCod As String = Project.DwgCodeGet()

                If DwgCod.IsValid Then
                    Dim TimStp As String = ""
                    ' Ways and nodes each get their own id sequence, starting at -1 and counting
                    ' down.
                    Dim MapWay As Integer = -1
                    Dim MapNod As Integer = -1
                    Dim BndBx = New Extents3d()
                    Dim FlgBnd As Boolean = False
                    Dim Str As Text.StringBuilder = New Text.StringBuilder(100000)
                    Dim HshNod As New Dictionary(Of Integer, Point3d)

                    ' The user attribute comes from USERS1 and falls back to the login name when
                    ' USERS1 is not valid.
                    Dim Usr As String = CStr(Acad.GetSystemVariable("USERS1"))
                    If Usr.IsInvalid Then Usr = Acad.GetSystemVariable("LOGINNAME")

                    Using SupObj As New ProjectX(DwgCod, "LL84")
                        Str.AppendLine("<?xml version='1.0' encoding='UTF-8'?>")
                        Str.AppendLine("<osm version='0.6' generator='" & "AlreMex C3DTools http://www.alremex.example " & My.Application.Info.Version.ToString & "'>")
                        ' The bounds and the node list are written as placeholder words and
                        ' replaced after the loop, because both depend on every entity.
                        Str.AppendLine(" <bounds minlat='LATMIN' minlon='LONMIN' maxlat='LATMAX' maxlon='LONMAX'/>")
                        Str.AppendLine("NODELIST")
                        ActEdt.ProgressInit("Processing: ", _EntLst.Count)
                        For Each Ent As Entity In _EntLst
                            Dim LstPnt3d As List(Of Point3d) = SupExtEntity.Points(Ent, 0)
                            Dim LstLatLon As List(Of Point3d) = SupObj.ToLatLon(LstPnt3d)
                            Dim HshExt As Dictionary(Of String, String) = SupExtEntity.GetExtended(Ent, "DSMW_XDATA")
                            TimStp = Now.ToString("yyyy-MM-ddTHH:mm:ssZ")
                            ' The first entity's extents start the box and later ones are added to
                            ' it, so the box covers every entity's projected points, single points
                            ' included.
                            If FlgBnd Then
                                BndBx.AddExtents(SupExtPoint3d.Extents(LstLatLon))
                            Else
                                BndBx = SupExtPoint3d.Extents(LstLatLon)
                                FlgBnd = True
                            End If
                            ' Only entities with two or more vertices become ways. Each vertex
                            ' gets a new node id even where vertices coincide, so a closed ring's
                            ' first and last vertices become two separate nodes.
                            If LstLatLon.Count > 1 Then
                                Str.AppendLine(" <way id='" & MapWay.ToString & "' visible='true' version='1' changeset='-1' timestamp='" & TimStp & "' user='" & Usr & "' uid='-1'>")
                                For Each PntLL As Point3d In LstLatLon
                                    Str.AppendLine("  <nd ref='" & MapNod.ToString & "'/>")
                                    HshNod.Add(MapNod, PntLL)
                                    MapNod -= 1
                                Next
                                If HshExt.Count > 0 Then
                                    For Each Kvp As KeyValuePair(Of String, String) In HshExt
                                        Str.AppendLine("  <tag k='" & Kvp.Key & "' v='" & Kvp.Value & "'/>")
                                    Next
                                End If
                                Str.AppendLine(" </way>")
                            End If
                            ActEdt.ProgressBump()
                            ' MapWay is decremented for every entity, so way ids skip wherever a
                            ' single-point entity wrote no way. Vertex counts 3, 1 and 2 give way
                            ' -1 with nodes -1 to -3, then way -3 with nodes -4 and -5.
                            MapWay -= 1
                        Next
                        Str.AppendLine("</osm>")
                        ActEdt.ProgressStop()
                    End Using

                    Dim StrDwg As String = Str.ToString
                    ' Projected points hold longitude in X and latitude in Y, so X fills the lon
                    ' placeholders and Y fills the lat ones.
                    StrDwg = StrDwg.Replace("LONMIN", BndBx.MinPoint.X)
                    StrDwg = StrDwg.Replace("LATMIN", BndBx.MinPoint.Y)
                    StrDwg = StrDwg.Replace("LONMAX", BndBx.MaxPoint.X)
                    StrDwg = StrDwg.Replace("LATMAX", BndBx.MaxPoint.Y)
                    Dim StrNod As String = ""
                    ' All node lines share one timestamp, taken after the loop.
                    TimStp = Now.ToString("yyyy-MM-ddTHH:mm:ssZ")
                    For Each Kvp As KeyValuePair(Of Integer, Point3d) In HshNod
                        StrNod &= " <node id='" & Kvp.Key & "' visible='true' version='2' changeset='-1' timestamp='" & TimStp & "' user='" & Usr & "' uid='-1' lat='" & Kvp.Value.Y.ToString & "' lon='" & Kvp.Value.X.ToString & "'/>" & vbCrLf
                    Next
                    ' The last node's trailing CrLf is cut because the NODELIST line already ends
                    ' with a line break. With no ways, the placeholder becomes an empty line.
                    If StrNod.Length >= 2 Then StrNod = StrNod.Substring(0, StrNod.Length - 2)
                    StrDwg = StrDwg.Replace("NODELIST", StrNod)

                    Using Sw As New IO.StreamWriter(FilNam, False, New Text.UTF8Encoding(False))
                        Sw.Write(StrDwg)
                        Sw.Close()
                        FlgWrt = True
                    End Using
                    FlgWrt = True
                Else
                    ActEdt.EchoString("Drawing System Not Set, File Not Created !!!", True)
                    FlgWrt = False
                End If

            Case ".PLN"
                Using Sw As New IO.StreamWriter(FilNam, False, Text.Encoding.Default)
                    ActEdt.ProgressInit("Processing: ", _EntLst.Count)
                    For Each Ent As Entity In _EntLst
                        Dim PntCol As List(Of Point3d) = SupExtEntity.Points(Ent, 0)
                        ' Each entity becomes a POLYLINE line carrying its own color index,
                        ' followed by its X,Y,Z lines. A ByLayer entity writes 256.
                        Sw.WriteLine("POLYLINE," & Ent.ColorIndex)
                        For Each Pnt As Point3d In PntCol
                            Sw.WriteLine(String.Format("{0},{1},{2}", Pnt.X, Pnt.Y, Pnt.Z))
                        Next
                        ActEdt.ProgressBump()
                    Next
                    ActEdt.ProgressStop()
                    Sw.Close()
                End Using

            Case ".SHP"
                Dim StrTyp As String = ""
                ' When the WKT text for the drawing code is valid, it is written as a .prj file
                ' beside each shapefile.
                Dim LngWktStr As String = Project.WktInfo(Project.DwgCodeGet())
                Dim ShpGrp As New Dictionary(Of String, List(Of ObjectId))
                Dim HshEntPnt As New Dictionary(Of ObjectId, List(Of Point3d))

                ' Entities are sorted into groups: N for one vertex, L for open and P for closed.
                ' Entities with no vertices are left out. Points are stored per ObjectId so they
                ' are read once and reused for the dimension test and for writing.
                For Each Ent As Entity In _EntLst
                    Dim LstPntCol As List(Of Point3d) = SupExtEntity.Points(Ent, -1)
                    If LstPntCol.Count = 1 Then
                        StrTyp = "N"
                    ElseIf LstPntCol.Count > 1 Then
                        If SupExtEntity.IsClosed(Ent) Then StrTyp = "P" Else StrTyp = "L"
                    End If
                    If LstPntCol.Count > 0 Then
                        HshEntPnt.Add(Ent.ObjectId, LstPntCol)
                        If ShpGrp.ContainsKey(StrTyp) = False Then
                            ShpGrp.Add(StrTyp, New List(Of ObjectId))
                        End If
                        ShpGrp(StrTyp).Add(Ent.ObjectId)
                    End If
                Next

                For Each HshGrp As KeyValuePair(Of String, List(Of ObjectId)) In ShpGrp
                    Dim IntTyp As Integer = 0
                    Dim LstEnt3d As New List(Of Point3d)
                    For Each EntId As ObjectId In HshGrp.Value
                        LstEnt3d.AddRange(HshEntPnt(EntId))
                    Next
                    ' IsFlat tests the vertices of the whole group at once, so one result sets the
                    ' Z or non-Z shape type for every shape in the group.
                    Dim StrDim As String = IIf(SupExtPoint3d.IsFlat(LstEnt3d, -1), "2", "3")
                    Select Case HshGrp.Key & StrDim
                        Case "N2" : IntTyp = ShapeSupport.ShapeType.Point
                        Case "N3" : IntTyp = ShapeSupport.ShapeType.PointZ
                        Case "L2" : IntTyp = ShapeSupport.ShapeType.PolyLine
                        Case "L3" : IntTyp = ShapeSupport.ShapeType.PolyLineZ
                        Case "P2" : IntTyp = ShapeSupport.ShapeType.Polygon
                        Case "P3" : IntTyp = ShapeSupport.ShapeType.PolygonZ
                    End Select

                    Dim FilPth As String = IO.Path.GetDirectoryName(FilNam)
                    Dim FilNamBase As String = IO.Path.GetFileNameWithoutExtension(FilNam) & "_"
                    ' Each group gets its own file. Exporting to 'C:\out\map.shp' writes closed 3D
                    ' entities to 'C:\out\map_P3.shp' and open 2D ones to 'C:\out\map_L2.shp'.
                    Dim FilNamFul As String = FilPth & "\" & FilNamBase & HshGrp.Key & StrDim & ".shp"
                    ActEdt.SetStatus(FilNamBase)

                    ' Attribute rows are built first, so FieldAnalyze can see every value of a
                    ' field across the group before the field list is fixed.
                    Dim HshDat As New Dictionary(Of ObjectId, Dictionary(Of String, String))
                    Dim TblFld As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)
                    For Each EntId As ObjectId In HshGrp.Value
                        Dim Ent As Entity = EntId.GetObject(OpenMode.ForRead)
                        Dim PrpSet As GenStrings.StringPair = GenFigures.GetNameDesc(Ent)
                        Dim HshPpt As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                        Dim LstTbl As List(Of String) = EntityData.TableList(EntId)
                        ' Data comes only from the first attached table, and _NAME_, _DESC_ and
                        ' _ELEV_ are added to every row.
                        If LstTbl.Count > 0 Then HshPpt = EntityData.GetDataDict(EntId, LstTbl(0))
                        HshPpt.Add("_NAME_", PrpSet.Item1)
                        HshPpt.Add("_DESC_", PrpSet.Item2)
                        HshPpt.Add("_ELEV_", GetElevation(Ent))
                        HshDat.Add(EntId, HshPpt)
                        For Each Kvp As KeyValuePair(Of String, String) In HshPpt
                            ' Keys are upper-cased, so 'Area' and 'AREA' from different entities
                            ' feed the same field.
                            If Not TblFld.ContainsKey(Kvp.Key.ToUpper) Then
                                TblFld.Add(Kvp.Key.ToUpper, New List(Of String))
                            End If
                            Dim LstVal As List(Of String) = TblFld(Kvp.Key.ToUpper)
                            LstVal.Add(Kvp.Value)
                            TblFld(Kvp.Key.ToUpper) = LstVal
                        Next
                    Next

                    Dim LstFlds As List(Of GenDataTable.DataField) = GenDataTable.FieldAnalyze(TblFld)
                    Using SupObj As New ShapeFile
                        SupObj.Create(FilNamFul, CType(IntTyp, ShapeSupport.ShapeType))
                        For Each Fld As GenDataTable.DataField In LstFlds
                            ' Names are cut to 10 characters, the dBase field name limit, so
                            ' 'DESCRIPTION' becomes 'DESCRIPTIO'.
                            If Fld.FldNam.Length > 10 Then Fld.FldNam = Fld.FldNam.Substring(0, 10)
                            SupObj.AddField(Fld)
                        Next
                        ActEdt.ProgressInit("Processing:", HshGrp.Value.Count)
                        ' Shapes and data rows are written in the same order, each row right after
                        ' its shape, so row n of the table belongs to shape n.
                        For Each EntId As ObjectId In HshGrp.Value
                            Dim LstPnt3d As List(Of Point3d) = HshEntPnt(EntId)
                            If LstPnt3d.Count = 1 Then
                                SupObj.WritePoint(LstPnt3d(0))
                            Else
                                ' A multi-vertex shape is passed as a list that holds a single
                                ' part.
                                Dim LstPnt3dCol As New List(Of List(Of Point3d))(New List(Of Point3d)() {LstPnt3d})
                                SupObj.WritePoints(LstPnt3dCol)
                            End If
                            SupObj.WriteData(HshDat(EntId))
                            ActEdt.ProgressBump()
                        Next
                        ActEdt.ProgressStop()
                    End Using

                    If LngWktStr.IsValid Then
                        Dim PrjFil As String = IO.Path.ChangeExtension(FilNamFul, ".prj")
                        System.IO.File.WriteAllText(PrjFil, LngWktStr)
                    End If
                Next
                ' Clears the file name shown in the status bar during the group loop.
                ActEdt.SetStatus("")

            Case ".TXT"
                Using Sw As New IO.StreamWriter(FilNam, False, Text.Encoding.Default)
                    ActEdt.ProgressInit("Exporting: ", _EntLst.Count)
                    For Each Ent As Entity In _EntLst
                        ' Each entity becomes one line: POINT (x y z) for one vertex, otherwise
                        ' LINESTRING with comma-separated X Y Z triples. A two-vertex line gives
                        ' 'LINESTRING (0 0 0,10 0 0)'.
                        Dim LstPnt3d As List(Of Point3d) = SupExtEntity.Points(Ent, 0)
                        If LstPnt3d.Count = 1 Then
                            Sw.WriteLine("POINT ({0} {1} {2})", LstPnt3d(0).X, LstPnt3d(0).Y, LstPnt3d(0).Z)
                        Else
                            Dim StrOut As String = "LINESTRING ("
                            For I As Integer = 0 To LstPnt3d.Count - 1
                                StrOut &= String.Format("{0} {1} {2}", LstPnt3d(I).X, LstPnt3d(I).Y, LstPnt3d(I).Z)
                                StrOut &= IIf(I < LstPnt3d.Count - 1, ",", "")
                            Next
                            StrOut &= ")"
                            Sw.WriteLine(StrOut)
                        End If
                        ActEdt.ProgressBump()
                    Next
                    ActEdt.ProgressStop()
                    Sw.Close()
                End Using
        End Select

        ' The success message reports the time since TimIni in seconds with three decimals.
        If FlgWrt Then
            ActEdt.EchoString("DS> Writing Map File ... " & Now.Subtract(TimIni).TotalSeconds.ToString("0.000 Seconds"), True)
            GenSystem.DoEvents()
        Else
            ActEdt.EchoString("DS> Writing Map File ... Error Occurred!", True)
            GenSystem.DoEvents()
        End If
        Return FlgWrt

    End Function
#End Region

End Class
