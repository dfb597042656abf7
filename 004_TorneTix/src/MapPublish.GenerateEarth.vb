' Builds a KML document from model-space entities on the layers picked in GeoLay and writes it to
' the file named in FilNam, either as plain KML or zipped together with any raster images it
' references. GenerateEarth first groups entity ids by layer. It then swaps surfaces, surface
' contour label groups and tables for the entities their explosion produces. Next it loads survey
' points into SvyPts and writes one KML Folder per layer, choosing the geometry for each entity by
' its database class name. Coordinates go through a ProjectX instance whose ToLatLon output is
' written as KML coordinates, and most Placemark elements go through helpers such as
' EarthAddPolygon, EarthAddPolyline, EarthAddPoint and MultiPoly. The OidLst and SvyPts fields are
' shared state: OidLst is reused when it already holds ids, and SvyPts is refilled on every run
' before any CogoPoint is written.
Imports System.Xml
Imports System.IO

Imports Autodesk.AutoCAD.DatabaseServices

Imports Autodesk.Civil
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Aec.DatabaseServices
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Entity = Autodesk.AutoCAD.DatabaseServices.Entity
Imports Surface = Autodesk.Civil.DatabaseServices.Surface
Imports Autodesk.AutoCAD.Geometry

Imports DotNetSupp

Imports Cogo = Autodesk.Civil
Imports Comm = Autodesk.Civil.DatabaseServices.Styles

Partial Public Class MapPublish
    Inherits System.Windows.Forms.Form

#Region "Earth"

    ''' <summary>
    ''' Runs the whole export on the UI thread and calls DoEvents after each stage so the form and
    ''' the editor messages stay responsive; nothing is written when FilNam is empty.
    ''' </summary>
    Private Sub GenerateEarth()
        ' Start time, used only by the timing message printed at the end when a debugger is
        ' attached.
        Dim dtmSta As Date = Now

        If FilNam.TextLength > 0 Then
            Dim fileName As String = FilNam.Text
            Dim additional As Single

            ' The tabs are disabled for the whole run and enabled again in the Finally block, so
            ' the user cannot start a second export or change options while the KML is being
            ' built.
            TabCon.Enabled = False
            DoEvents()

            Try
            ' GeoFpv is read as a percentage, so a value of 5 gives 0.05 here.
            additional = Convert.ToDouble(GeoFpv.Value) / 100

            ' The ProjectX instance is built from DwgCod and the code string shown; every ToLatLon
            ' call below goes through it, and the Using block disposes it after the file is
            ' written.
            Using trans As New ProjectX(DwgCod, "LL84")
                Dim acCurDb As Database = Application.DocumentManager.MdiActiveDocument.Database
                Using ts As Transaction = acCurDb.TransactionManager.StartTransaction
                    ' Model space is opened for write because exploded pieces of surfaces, label
                    ' groups and tables are appended to it further down.
                    Dim btr As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                    ' The whole KML text is built in memory, so the file on disk is only created
                    ' once every entity has been processed.
                    Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder(100000)

                    EchoString(ActEdt, "DS> Evaluating Geometry ... ", False)
                    DoEvents()

                    ' Holds the layer ids of the layers selected in GeoLay; an empty selection
                    ' leaves lited empty, and the file then gets only the header and styles.
                    Dim laylst As New List(Of ObjectId)
                    ' Maps each layer name to the entity ids to export on it; being a
                    ' SortedDictionary, the KML folders come out ordered by layer name, not by
                    ' drawing order.
                    Dim lited As New SortedDictionary(Of String, List(Of ObjectId))
                    Dim lt As LayerTable = acCurDb.LayerTableId.GetObject(OpenMode.ForRead)

                    ' Each selected item is a layer name and is looked up in the layer table to
                    ' get its id.
                    For Each item As String In GeoLay.SelectedItems
                        laylst.Add(lt(item))
                    Next

                    If laylst.Count > 0 Then
                        ' OidLst is only filled from model space when it is empty, so any ids
                        ' already placed in it by other code are used as given and model space is
                        ' not scanned.
                        If OidLst.Count = 0 Then
                            For Each oid As ObjectId In btr
                                Dim ent As Entity = oid.GetObject(OpenMode.ForRead)
                                If laylst.Contains(ent.LayerId) Then
                                    OidLst.Add(oid)
                                End If
                            Next
                        End If

                        ' Entities in OidLst on layers that were not selected are skipped here, so
                        ' a prefilled OidLst is still limited to the chosen layers.
                        For Each oid As ObjectId In OidLst
                            Dim ent As Entity = ts.GetObject(oid, OpenMode.ForRead)
                            If laylst.Contains(ent.LayerId) Then
                                Dim lay As String = ent.Layer

                                ' Layers whose name fails IsValid get no entry in lited, and
                                ' because of the check a few lines below their entities are never
                                ' exported or exploded.
                                If IsValid(lay) Then
                                    ' The first entity on a layer creates its list with
                                    ' SupExtObjectId.ToList; later ones are appended to the list
                                    ' already stored.
                                    If Not lited.ContainsKey(lay) Then
                                        lited.Add(lay, SupExtObjectId.ToList(ent.ObjectId))
                                    Else
                                        Dim lst As List(Of ObjectId) = lited.Item(lay)
                                        lst.Add(ent.ObjectId)
                                        lited.Item(lay) = lst
                                    End If
                                End If
                            End If
                        Next
                    End If

                    ' Despite the names, add collects the original entities that were exploded,
                    ' which are removed from lited, and [rem] collects the ids of the new pieces,
                    ' which are added to lited.
                    Dim add As New Dictionary(Of String, List(Of ObjectId))
                    Dim [rem] As New Dictionary(Of String, List(Of ObjectId))
                    For Each oid As ObjectId In OidLst
                        Dim ent As Entity = oid.GetObject(OpenMode.ForRead)
                        ' Entities on layers that never entered lited (unselected or invalid) are
                        ' not exploded.
                        If Not lited.ContainsKey(ent.Layer) Then Continue For
                        Dim lst As New Autodesk.AutoCAD.DatabaseServices.DBObjectCollection
                        Dim ext As New Autodesk.AutoCAD.DatabaseServices.DBObjectCollection

                        ' A Surface explodes into a block reference, which is exploded again so
                        ' that ext holds its primitive pieces; only the first object of the first
                        ' explosion is used.
                        If TypeOf ent Is Surface Then
                            Dim srf As Surface = ent
                            ' Explode is called after UpgradeOpen, because the object was opened
                            ' for read.
                            srf.UpgradeOpen()
                            srf.Explode(lst)
                            If lst.Count > 0 Then
                                Dim brf As BlockReference = lst(0)
                                brf.Explode(ext)
                            End If

                        ElseIf TypeOf ent Is SurfaceContourLabelGroup Then
                            Dim slg As SurfaceContourLabelGroup = ent
                            slg.UpgradeOpen()
                            slg.Explode(lst)
                            If lst.Count > 0 Then
                                Dim brf As BlockReference = lst(0)
                                brf.Explode(ext)
                            End If
                        End If

                        ' The intermediate objects from the first explosion are never added to the
                        ' database, so they are disposed here once their pieces have been taken
                        ' into ext.
                        For Each lstObj As DBObject In lst
                            lstObj.Dispose()
                        Next

                        ' A table is exploded directly as a block reference; its pieces take the
                        ' same path as the surface pieces below.
                        If oid.ObjectClass.Name = "AcDbTable" Then
                            Dim brf As BlockReference = ent
                            brf.Explode(ext)
                        End If

                        ' Only an entity that actually produced pieces is recorded, so an empty
                        ' explosion leaves the original entity in its layer list.
                        If ext.Count > 0 Then
                            Dim lstMlp As New List(Of ObjectId)
                            For Each xDb As DBObject In ext
                                ' The pieces must be appended to model space and registered with
                                ' the transaction before they get ObjectIds that lited can hold
                                ' and the export loop can open.
                                btr.AppendEntity(xDb)
                                ts.AddNewlyCreatedDBObject(xDb, True)
                                lstMlp.Add(xDb.ObjectId)
                            Next

                            ' The original id is recorded under its layer so that it can be
                            ' removed from that layer's list, since its pieces will stand for it.
                            If Not add.ContainsKey(ent.Layer) Then
                                Dim lstMla As New List(Of ObjectId)({oid})
                                add.Add(ent.Layer, lstMla)
                            Else
                                add(ent.Layer).Add(oid)
                            End If

                            ' The new pieces are kept under the same layer name as the original,
                            ' so they land in the same KML folder even though they are resident
                            ' pieces of model space.
                            If Not [rem].ContainsKey(ent.Layer) Then
                                [rem].Add(ent.Layer, lstMlp)
                            Else
                                [rem](ent.Layer).AddRange(lstMlp)
                            End If
                        End If
                    Next

                    ' First pass takes the exploded originals out of their layer lists; for
                    ' example, a surface id in layer "GROUND" is removed and only its pieces
                    ' remain.
                    If add.Count > 0 Then
                        For Each pair As KeyValuePair(Of String, List(Of ObjectId)) In add
                            Dim rl As List(Of ObjectId) = lited.Item(pair.Key)

                            For Each oid As ObjectId In pair.Value
                                ' The Contains check makes a second entry of the same id harmless.
                                If rl.Contains(oid) Then
                                    rl.Remove(oid)
                                End If
                            Next

                            lited.Item(pair.Key) = rl
                        Next
                    End If

                    ' Second pass adds the exploded pieces, skipping any id the list already has,
                    ' so no entity is written twice.
                    If [rem].Count > 0 Then
                        For Each pair As KeyValuePair(Of String, List(Of ObjectId)) In [rem]
                            Dim al As List(Of ObjectId) = lited.Item(pair.Key)

                            For Each oid As ObjectId In pair.Value
                                If Not al.Contains(oid) Then
                                    al.Add(oid)
                                End If
                            Next

                            lited.Item(pair.Key) = al
                        Next
                    End If

                    EchoString(ActEdt, "DS> Evaluating Geometry ... Done.", True)
                    DoEvents()

                    EchoString(ActEdt, "DS> Obtaining Survey Points ... ", False)
                    DoEvents()

                    ' SvyPts must be filled before the export loop, because the CogoPoint case
                    ' finds each point's survey record by its location in this list.
                    SvyPts = Points.GetAll()

                    EchoString(ActEdt, "DS> Obtaining Survey Points ... Done", True)
                    DoEvents()

                    ' The KML header and shared styles are written once; points later refer to the
                    ' style map by its id.
                    sb.AppendLine("<?xml version='1.0' encoding='UTF-8'?>")
                    sb.AppendLine("<kml xmlns='http://earth.google.com/kml/2.2'>")
                    sb.AppendLine(StrDup(1, vbTab) & "<Document>")
                    ' Ampersands are replaced with a dash because names are written into the XML
                    ' as raw text.
                    sb.AppendLine(StrDup(2, vbTab) & "<name>" & IO.Path.GetFileNameWithoutExtension(fileName).Replace("&", "-") & "</name>")

                    ' Two icon styles, normal and highlight, are joined by the StyleMap below;
                    ' each point placemark uses the map, so the viewer shows the highlight icon on
                    ' hover.
                    sb.AppendLine(StrDup(2, vbTab) & "<Style id='s_ylw-pushpin'>")
                    sb.AppendLine(StrDup(3, vbTab) & "<IconStyle>")
                    sb.AppendLine(StrDup(4, vbTab) & "<scale>1.2</scale>")
                    sb.AppendLine(StrDup(4, vbTab) & "<Icon>")
                    sb.AppendLine(StrDup(5, vbTab) & "<href>http://maps.google.com/mapfiles/kml/shapes/placemark_circle.png</href>")
                    sb.AppendLine(StrDup(4, vbTab) & "</Icon>")
                    sb.AppendLine(StrDup(3, vbTab) & "</IconStyle>")
                    sb.AppendLine(StrDup(2, vbTab) & "</Style>")
                    sb.AppendLine(StrDup(2, vbTab) & "<StyleMap id='m_ylw-pushpin'>")
                    sb.AppendLine(StrDup(3, vbTab) & "<Pair>")
                    sb.AppendLine(StrDup(4, vbTab) & "<key>normal</key>")
                    sb.AppendLine(StrDup(4, vbTab) & "<styleUrl>#s_ylw-pushpin</styleUrl>")
                    sb.AppendLine(StrDup(3, vbTab) & "</Pair>")
                    sb.AppendLine(StrDup(3, vbTab) & "<Pair>")
                    sb.AppendLine(StrDup(4, vbTab) & "<key>highlight</key>")
                    sb.AppendLine(StrDup(4, vbTab) & "<styleUrl>#s_ylw-pushpin_hl</styleUrl>")
                    sb.AppendLine(StrDup(3, vbTab) & "</Pair>")
                    sb.AppendLine(StrDup(2, vbTab) & "</StyleMap>")
                    sb.AppendLine(StrDup(2, vbTab) & "<Style id='s_ylw-pushpin_hl'>")
                    sb.AppendLine(StrDup(3, vbTab) & "<IconStyle>")
                    sb.AppendLine(StrDup(4, vbTab) & "<scale>1.2</scale>")
                    sb.AppendLine(StrDup(4, vbTab) & "<Icon>")
                    sb.AppendLine(StrDup(5, vbTab) & "<href>http://maps.google.com/mapfiles/kml/shapes/placemark_circle_highlight.png</href>")
                    sb.AppendLine(StrDup(4, vbTab) & "</Icon>")
                    sb.AppendLine(StrDup(3, vbTab) & "</IconStyle>")
                    sb.AppendLine(StrDup(2, vbTab) & "</Style>")
                    ' Collects the full paths of raster image files referenced by ground overlays,
                    ' so they can be copied next to doc.kml when zip output is chosen.
                    Dim lstZip As New List(Of String)

                    ' The progress bar counts layers, not entities, and is bumped once after each
                    ' folder is closed.
                    ProgressInit(ActEdt, "Processing:", lited.Count)
                    DoEvents()

                    ' Each layer becomes one KML Folder named after the layer, holding the
                    ' placemarks of all its entities, including exploded pieces.
                    For Each grp As KeyValuePair(Of String, List(Of ObjectId)) In lited
                        sb.AppendLine(StrDup(2, vbTab) & "<Folder>")
                        sb.AppendLine(StrDup(3, vbTab) & "<name>" & grp.Key.Replace("&", "-") & "</name>")

                        For Each oid As ObjectId In grp.Value
                            Dim ent As Entity = ts.GetObject(oid, OpenMode.ForRead)
                            Dim objectName As String = oid.ObjectClass.Name
                            Dim objectDxfName As String = oid.ObjectClass.DxfName

                            ' The status line shows the id and class name of the entity being
                            ' written, which helps locate the entity when an export stops on it.
                            SetStatus(ActEdt, AsString(oid) & " > " & objectName)
                            DoEvents()

                            ' props carries the attributes handed to the placemark helpers; it
                            ' starts with the entity handle as Name and then takes any DSMW_XDATA
                            ' values.
                            Dim props As New Dictionary(Of String, String)

                            props.Add("Name", ent.ObjectId.Handle.ToString)

                            ' Extended data read under the DSMW_XDATA name is merged into props; a
                            ' key that is already present, such as Name, has its value
                            ' overwritten.
                            Dim xd As Dictionary(Of String, String) = GetExtended(ent, "DSMW_XDATA")
                            If xd.Count > 0 Then
                                For Each pair As KeyValuePair(Of String, String) In xd
                                    If Not props.ContainsKey(pair.Key) Then
                                        props.Add(pair.Key, pair.Value.Replace("&", "-"))
                                    Else
                                        props.Item(pair.Key) = pair.Value.Replace("&", "&amp;")
                                    End If
                                Next
                            End If

                            ' The KML form is chosen by the database class name of the entity, so
                            ' derived classes that report another class name fall through to Case
                            ' Else.
                            Select Case objectName
                                Case "AcDb3dSolid"
                                    ' Solids are only written when StlOutCapable reports that
                                    ' triangulation is available; otherwise the solid is skipped
                                    ' without output.
                                    If SupExtSolid3d.StlOutCapable() Then
                                        Dim sol3d As Solid3d = ent
                                        Dim trias As List(Of Triangle) = SupExtSolid3d.ToTriangles(sol3d)

                                        ' A solid is written only when triangulation gives at
                                        ' least three triangles; with fewer it adds nothing to the
                                        ' folder.
                                        If trias.Count >= 3 Then
                                            ' The fill colour is the entity colour adjusted by the
                                            ' ColAdj factor, and the edge colour is that fill
                                            ' colour adjusted again by 0.95.
                                            Dim trueColor As Drawing.Color = GenColor.Adjust(ent.TrueColor, Convert.ToSingle(ColAdj.Value))
                                            Dim lineColor As Drawing.Color = GenColor.Adjust(trueColor, 0.95F)
                                            sb.AppendLine(StrDup(3, vbTab) & "<Placemark>")
                                            sb.AppendLine(StrDup(4, vbTab) & "<name>" & sol3d.ObjectId.Handle.ToString & "</name>")
                                            sb.AppendLine(StrDup(4, vbTab) & "<MultiGeometry>")

                                            ' Every triangle becomes its own Polygon inside one
                                            ' MultiGeometry, so the whole solid is a single
                                            ' placemark with one style.
                                            For Each tri As Triangle In trias
                                                Dim ptsTri As List(Of Point3d) = trans.ToLatLon(tri.Points)
                                                ' The first point is appended again because a KML
                                                ' LinearRing must end where it starts; a triangle
                                                ' therefore writes four coordinates.
                                                ptsTri.Add(ptsTri(0))

                                                sb.AppendLine(StrDup(4, vbTab) & "<Polygon>")
                                                sb.AppendLine(StrDup(5, vbTab) & "<name>" & ent.Handle.ToString & "</name>")
                                                sb.AppendLine(StrDup(5, vbTab) & "<altitudeMode>absolute</altitudeMode>")
                                                sb.AppendLine(StrDup(5, vbTab) & "<outerBoundaryIs>")
                                                sb.AppendLine(StrDup(6, vbTab) & "<LinearRing>")
                                                sb.AppendLine(StrDup(7, vbTab) & "<coordinates>")

                                                For inc As Integer = 0 To ptsTri.Count - 1
                                                    ' X and Y are formatted with the invariant culture
                                                    ' so the decimal separator is always a point,
                                                    ' whatever the machine locale; Z goes through
                                                    ' FormatSig with 16.
                                                    sb.AppendLine(StrDup(8, vbTab) & ptsTri(inc).X.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & ptsTri(inc).Y.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & FormatSig(ptsTri(inc).Z, 16))
                                                Next

                                                sb.AppendLine(StrDup(7, vbTab) & "</coordinates>")
                                                sb.AppendLine(StrDup(6, vbTab) & "</LinearRing>")
                                                sb.AppendLine(StrDup(5, vbTab) & "</outerBoundaryIs>")
                                                sb.AppendLine(StrDup(4, vbTab) & "</Polygon>")
                                            Next

                                            sb.AppendLine(StrDup(4, vbTab) & "</MultiGeometry>")
                                            sb.AppendLine(StrDup(4, vbTab) & "<Style>")
                                            sb.AppendLine(StrDup(5, vbTab) & "<LineStyle>")
                                            sb.AppendLine(StrDup(6, vbTab) & "<color>" & GenColor.ToEarthABGR(lineColor) & "</color>")
                                            sb.AppendLine(StrDup(5, vbTab) & "</LineStyle>")
                                            sb.AppendLine(StrDup(5, vbTab) & "<PolyStyle>")
                                            sb.AppendLine(StrDup(6, vbTab) & "<color>" & GenColor.ToEarthABGR(trueColor) & "</color>")
                                            sb.AppendLine(StrDup(5, vbTab) & "</PolyStyle>")
                                            sb.AppendLine(StrDup(4, vbTab) & "</Style>")
                                            sb.AppendLine(StrDup(3, vbTab) & "</Placemark>")
                                        End If
                                    End If

                                Case "AcDbBlockReference"
                                    Dim pnt As New Point3d
                                    Dim ent2 As Entity = oid.GetObject(OpenMode.ForRead, False, True)
                                    If SplitLast(ent.GetType.ToString, "") = "BlockReference" Then
                                        Dim br As BlockReference = oid.GetObject(OpenMode.ForRead, False, True)
                                    End If

                                ' A 3D face becomes a single polygon with absolute altitude; its
                                ' points come from SupExtFace.Points and are converted as one
                                ' list.
                                Case "AcDbFace"
                                    Dim fc As Face = ent
                                    Dim pts As List(Of Point3d) = SupExtFace.Points(fc)
                                    Dim ptsTrans As List(Of Point3d) = trans.ToLatLon(pts)
                                    Dim trueColor As Drawing.Color = GenColor.Adjust(ent.TrueColor, Convert.ToSingle(ColAdj.Value))

                                    sb.AppendLine(StrDup(3, vbTab) & "<Placemark>")
                                    sb.AppendLine(StrDup(4, vbTab) & "<Polygon>")
                                    sb.AppendLine(StrDup(5, vbTab) & "<name>" & ent.Handle.ToString & "</name>")
                                    sb.AppendLine(StrDup(5, vbTab) & "<altitudeMode>absolute</altitudeMode>")
                                    sb.AppendLine(StrDup(5, vbTab) & "<outerBoundaryIs>")
                                    sb.AppendLine(StrDup(6, vbTab) & "<LinearRing>")
                                    sb.AppendLine(StrDup(7, vbTab) & "<coordinates>")

                                    For inc As Integer = 0 To ptsTrans.Count - 1
                                        sb.AppendLine(StrDup(8, vbTab) & ptsTrans(inc).X.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & ptsTrans(inc).Y.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & ptsTrans(inc).Z.ToString(System.Globalization.CultureInfo.InvariantCulture))
                                    Next

                                    sb.AppendLine(StrDup(7, vbTab) & "</coordinates>")
                                    sb.AppendLine(StrDup(6, vbTab) & "</LinearRing>")
                                    sb.AppendLine(StrDup(5, vbTab) & "</outerBoundaryIs>")
                                    sb.AppendLine(StrDup(4, vbTab) & "</Polygon>")
                                    sb.AppendLine(StrDup(4, vbTab) & "<Style>")
                                    sb.AppendLine(StrDup(5, vbTab) & "<PolyStyle>")
                                    sb.AppendLine(StrDup(6, vbTab) & "<color>" & GenColor.ToEarthABGR(trueColor) & "</color>")
                                    ' Whether polygon outlines are drawn follows the GeoEdg check
                                    ' state, converted with GenBoolean.ToByte.
                                    sb.AppendLine(StrDup(6, vbTab) & "<outline>" & GenBoolean.ToByte(GeoEdg.Checked) & "</outline>")
                                    sb.AppendLine(StrDup(5, vbTab) & "</PolyStyle>")
                                    sb.AppendLine(StrDup(4, vbTab) & "</Style>")
                                    sb.AppendLine(StrDup(3, vbTab) & "</Placemark>")

                                ' Solid hatches become a filled polygon clamped to the ground;
                                ' hatches with any other pattern are written as line segments
                                ' through MultiLines.
                                Case "AcDbHatch"
                                    Dim hat As Hatch = ent
                                    If hat.PatternName.ToUpper = "SOLID" Then
                                        ' Each boundary comes back as a polyline tagged with a
                                        ' key; the key "O" marks an outer boundary and any other
                                        ' key an inner one.
                                        Dim inor As List(Of KeyValuePair(Of String, Polyline)) = SupExtHatch.ToPolylines(hat)

                                        Dim trueColor As Drawing.Color = GenColor.Adjust(ent.TrueColor, Convert.ToSingle(ColAdj.Value))

                                        sb.AppendLine(StrDup(3, vbTab) & "<Placemark>")
                                        sb.AppendLine(StrDup(4, vbTab) & "<Polygon>")
                                        sb.AppendLine(StrDup(5, vbTab) & "<name>" & ent.Handle.ToString & "</name>")
                                        sb.AppendLine(StrDup(6, vbTab) & "<altitudeMode>clampToGround</altitudeMode>")
                                        sb.AppendLine(StrDup(6, vbTab) & "<tessellate>1</tessellate>")

                                        For Each pair As KeyValuePair(Of String, Polyline) In inor
                                            Dim pl As Polyline = pair.Value
                                            Dim pts As List(Of Point3d)

                                            ' Each boundary polyline is disposed in the Finally
                                            ' block, even when conversion or point extraction
                                            ' throws for that boundary.
                                            Try
                                                pts = trans.ToLatLon(SupExtEntity.Points(pl, -1))
                                                ' A key of "O" gives outerBoundaryIs, and for
                                                ' example "I" gives innerBoundaryIs, so holes in the
                                                ' hatch stay holes in the polygon.
                                                Dim base As String = IIf(pair.Key = "O", "outer", "inner")

                                                sb.AppendLine(StrDup(5, vbTab) & "<" & base & "BoundaryIs>")
                                                sb.AppendLine(StrDup(6, vbTab) & "<LinearRing>")
                                                sb.AppendLine(StrDup(7, vbTab) & "<coordinates>")

                                                For inc As Integer = 0 To pts.Count - 1
                                                    sb.AppendLine(StrDup(8, vbTab) & SupExtPoint3d.ToStringXY(pts(inc), ""))
                                                Next

                                                sb.AppendLine(StrDup(7, vbTab) & "</coordinates>")
                                                sb.AppendLine(StrDup(6, vbTab) & "</LinearRing>")
                                                sb.AppendLine(StrDup(5, vbTab) & "</" & base & "BoundaryIs>")
                                            Finally
                                                If pl IsNot Nothing Then
                                                    pl.Dispose()
                                                End If
                                            End Try
                                        Next

                                        sb.AppendLine(StrDup(4, vbTab) & "</Polygon>")
                                        ' The same colour is used for the polygon edge and its
                                        ' fill.
                                        sb.AppendLine(StrDup(5, vbTab) & "<Style>")
                                        sb.AppendLine(StrDup(6, vbTab) & "<LineStyle>")
                                        sb.AppendLine(StrDup(7, vbTab) & "<color>" & GenColor.ToEarthABGR(trueColor) & "</color>")
                                        sb.AppendLine(StrDup(6, vbTab) & "</LineStyle>")
                                        sb.AppendLine(StrDup(6, vbTab) & "<PolyStyle>")
                                        sb.AppendLine(StrDup(7, vbTab) & "<color>" & GenColor.ToEarthABGR(trueColor) & "</color>")
                                        sb.AppendLine(StrDup(6, vbTab) & "</PolyStyle>")
                                        sb.AppendLine(StrDup(5, vbTab) & "</Style>")
                                        sb.AppendLine(StrDup(3, vbTab) & "</Placemark>")
                                    Else
                                        ' Patterned hatches are traced as segments, so the pattern
                                        ' lines themselves appear in the output rather than a
                                        ' filled area.
                                        Dim lines As List(Of Segment) = SupExtHatch.ToSegments(hat)
                                        Dim trueColor As Drawing.Color = GenColor.Adjust(ent.TrueColor, Convert.ToSingle(ColAdj.Value))
                                        sb.Append(MultiLines(trans, ent.Handle.ToString, trueColor, lines))
                                    End If

                                ' Drawing points become pushpin placemarks styled through the
                                ' shared StyleMap written in the header.
                                Case "AcDbPoint"
                                    Dim dbp As DBPoint = ent
                                    Dim pnt As Point3d = trans.ToLatLon(dbp.Position)
                                    sb.AppendLine(StrDup(3, vbTab) & "<Placemark>")
                                    sb.AppendLine(StrDup(4, vbTab) & "<styleUrl>")
                                    sb.AppendLine(StrDup(5, vbTab) & "#m_ylw-pushpin")
                                    sb.AppendLine(StrDup(4, vbTab) & "</styleUrl>")
                                    sb.AppendLine(StrDup(4, vbTab) & "<Point>")
                                    sb.AppendLine(StrDup(5, vbTab) & "<coordinates>")
                                    sb.AppendLine(StrDup(6, vbTab) & SupExtPoint3d.ToStringXY(pnt, ""))
                                    sb.AppendLine(StrDup(5, vbTab) & "</coordinates>")
                                    sb.AppendLine(StrDup(4, vbTab) & "</Point>")
                                    sb.AppendLine(StrDup(3, vbTab) & "</Placemark>")

                                ' A polyline with points becomes a polygon when
                                ' SupExtPoint3d.IsClosed reports its points as closed, and a line
                                ' otherwise.
                                Case "AcDbPolyline"
                                    Dim pnts As List(Of Point3d) = SupExtEntity.Points(ent, -1)

                                    If pnts.Count > 0 Then
                                        Dim coos As List(Of Point3d) = trans.ToLatLon(pnts)
                                        If SupExtPoint3d.IsClosed(pnts) Then
                                            ' The fill colour is read from the FILCOL entry of
                                            ' props with a factor of 0.5F; the border keeps the
                                            ' entity colour.
                                            Dim fillColor As Drawing.Color = DictionaryColor(props, "FILCOL", 0.5F)
                                            Dim color As New GenColor.ColorPair(ent.TrueColor, fillColor)
                                            EarthAddPolygon(sb, coos, color, props)
                                        Else
                                            EarthAddPolyline(sb, coos, ent.TrueColor, props)
                                        End If
                                    End If

                                ' A raster image becomes a GroundOverlay whose box and rotation
                                ' come from its four corners after conversion to map coordinates.
                                Case "AcDbRasterImage"
                                    Dim rim As RasterImage = ent
                                    Dim rid As RasterImageDef = rim.ImageDefId.GetObject(OpenMode.ForRead)
                                    Dim cor As List(Of Point3d) = SupExtRasterRef.Corners(rim)
                                    Dim ltl As List(Of Point3d) = trans.ToLatLon(cor)
                                    ' KML turns the LatLonBox counter-clockwise about its centre by
                                    ' the rotation, so its edges are the image unturned: its bottom
                                    ' and side lengths laid level about the middle of the corners.
                                    Dim hlf As New Vector3d(SupExtPoint3d.DistanceTo(ltl.Item(0), ltl.Item(3), False) / 2, SupExtPoint3d.DistanceTo(ltl.Item(0), ltl.Item(1), False) / 2, 0)
                                    ' The box centre is the midpoint of the diagonal from corner 0
                                    ' to corner 2, and the box spans half the width and half the
                                    ' height on each side of it.
                                    Dim ext As Extents3d = New Extents3d(ltl.Item(0) + (ltl.Item(2) - ltl.Item(0)) / 2 - hlf, ltl.Item(0) + (ltl.Item(2) - ltl.Item(0)) / 2 + hlf)
                                    ' The rotation is the direction of the edge from corner 0 to
                                    ' corner 3.
                                    Dim angle As Double = AngleMath(ltl.Item(0), ltl.Item(3))
                                    Dim file As String

                                    file = rid.ActiveFileName
                                    ' When zipping, the image path is queued for copying and the
                                    ' href is reduced to the bare file name, because the image
                                    ' will sit next to doc.kml in the archive; otherwise the full
                                    ' path is written.
                                    If KmlZip.Checked Then
                                        lstZip.Add(rid.ActiveFileName)
                                        file = IO.Path.GetFileName(file)
                                    End If

                                    sb.AppendLine(StrDup(3, vbTab) & "<GroundOverlay>")
                                    sb.AppendLine(StrDup(4, vbTab) & "<name>" & rim.Name & "</name>")
                                    sb.AppendLine(StrDup(4, vbTab) & "<Icon>")
                                    sb.AppendLine(StrDup(5, vbTab) & "<href>" & file & "</href>")
                                    sb.AppendLine(StrDup(4, vbTab) & "</Icon>")
                                    sb.AppendLine(StrDup(4, vbTab) & "<LatLonBox>")
                                    sb.AppendLine(StrDup(5, vbTab) & "<north>" & ext.MaxPoint.Y.ToString(System.Globalization.CultureInfo.InvariantCulture) & "</north>")
                                    sb.AppendLine(StrDup(5, vbTab) & "<south>" & ext.MinPoint.Y.ToString(System.Globalization.CultureInfo.InvariantCulture) & "</south>")
                                    sb.AppendLine(StrDup(5, vbTab) & "<east>" & ext.MaxPoint.X.ToString(System.Globalization.CultureInfo.InvariantCulture) & "</east>")
                                    sb.AppendLine(StrDup(5, vbTab) & "<west>" & ext.MinPoint.X.ToString(System.Globalization.CultureInfo.InvariantCulture) & "</west>")
                                    ' Angles above pi are moved into the negative range before
                                    ' converting to degrees; for example 5.5 radians becomes 5.5
                                    ' minus 6.283, about -0.783, which is written as about -44.9.
                                    sb.AppendLine(StrDup(5, vbTab) & "<rotation>" & GenConvert.Rad2Deg(If(angle > Math.PI, angle - 2 * Math.PI, angle)).ToString(System.Globalization.CultureInfo.InvariantCulture) & "</rotation>")
                                    sb.AppendLine(StrDup(4, vbTab) & "</LatLonBox>")
                                    sb.AppendLine(StrDup(3, vbTab) & "</GroundOverlay>")

                                ' A 2D solid is always written as a polygon, with its entity
                                ' colour used for both border and fill.
                                Case "AcDbSolid"
                                    Dim pnts As List(Of Point3d) = SupExtEntity.Points(ent, 0)

                                    If pnts.Count > 0 Then
                                        Dim coos As List(Of Point3d) = trans.ToLatLon(pnts)
                                        Dim color As New GenColor.ColorPair(ent.TrueColor, ent.TrueColor)
                                        EarthAddPolygon(sb, coos, color, props)
                                    End If

                                ' The mesh is converted to faces, which are written as one
                                ' multi-face placemark and then disposed, since they are not part
                                ' of the database.
                                Case "AcDbSubDMesh"
                                    Dim dbm As SubDMesh = ent
                                    Dim faces As List(Of Face) = SupExtMesh.ToFaces(dbm)
                                    Dim trueColor As Drawing.Color = GenColor.Adjust(ent.TrueColor, Convert.ToSingle(ColAdj.Value))
                                    sb.Append(MultiFaces(trans, ent.Handle.ToString, trueColor, faces))

                                    For Each fc As Face In faces
                                        fc.Dispose()
                                    Next

                                ' Both text kinds are turned into outline polylines so the
                                ' lettering shows as geometry in the KML.
                                Case "AcDbText", "AcDbMText"
                                    Dim polys As List(Of Polyline)

                                    If TypeOf ent Is MText Then
                                        polys = SupExtText.ToPolylines(DirectCast(ent, MText))
                                    Else
                                        ' Single-line text is converted to a temporary MText first
                                        ' so one outline routine serves both kinds; that MText is
                                        ' disposed even if the outline conversion throws.
                                        Dim dbt As DBText = ent
                                        Dim mtx As MText = SupExtText.ToMtext(dbt)

                                        Try
                                            polys = SupExtText.ToPolylines(mtx)
                                        Finally
                                            If mtx IsNot Nothing Then mtx.Dispose()
                                        End Try
                                    End If

                                    Dim trueColor As Drawing.Color = GenColor.Adjust(ent.TrueColor, Convert.ToSingle(ColAdj.Value))
                                    sb.Append(MultiPoly(trans, ent.Handle.ToString, trueColor, polys))

                                    ' The outline polylines are disposed once MultiPoly has
                                    ' written them.
                                    For Each pl As Polyline In polys
                                        pl.Dispose()
                                    Next

                                ' For alignments props is replaced by GetProperties, so the handle
                                ' and extended data collected above are not passed to the
                                ' placemark.
                                Case "AeccDbAlignment"
                                    Dim aln As Alignment = ent
                                    props = GetProperties(oid)

                                    Dim pnts As List(Of Point3d) = SupExtEntity.Points(ent, -1)

                                    If pnts.Count > 0 Then
                                        Dim coos As List(Of Point3d) = trans.ToLatLon(pnts)
                                        EarthAddPolyline(sb, coos, ent.TrueColor, props)
                                    End If

                                ' Catchment areas are written as lines, with props replaced only
                                ' when the area has points.
                                Case "AeccDbCatchmentArea"
                                    Dim pnts As List(Of Point3d) = SupExtEntity.Points(ent, -1)

                                    If pnts.Count > 0 Then
                                        props = GetProperties(oid)

                                        Dim coos As List(Of Point3d) = trans.ToLatLon(pnts)
                                        EarthAddPolyline(sb, coos, ent.TrueColor, props)
                                    End If

                                ' A COGO point is written only if a survey point with the same
                                ' location is found in SvyPts; if IndexOf returns -1 nothing is
                                ' written.
                                Case "AeccDbCogoPoint"
                                    Dim pnt As CogoPoint = ent
                                    Dim lat As Integer = PointList.IndexOf(SvyPts, pnt.Location)

                                    If lat > -1 Then
                                        Dim xyz As SurveyPoint = SvyPts.Item(lat)
                                        Dim pntw As Point3d = trans.ToLatLon(pnt.Location)
                                        EarthAddPoint(sb, xyz, pntw, props)
                                    End If

                                Case "AeccDbFeatureLine"
                                    Dim fli As FeatureLine = ent
                                    Dim pnt As List(Of Point3d) = SupExtEntity.Points(ent, -1)

                                    If pnt.Count > 0 Then
                                        props = GetProperties(oid)
                                        Dim da As List(Of Point3d) = trans.ToLatLon(pnt)
                                        EarthAddPolyline(sb, da, ent.TrueColor, props)
                                    End If

                                ' The class names with empty cases write nothing; without these
                                ' cases they would reach Case Else and be traced as polylines.
                                Case "AeccDbAutoCorridorFeatureLine"

                                ' This case casts the entity to Parcel, draws its boundary as a
                                ' polygon and adds its name as outlined text at the label point.
                                Case "AeccDbFace"
                                    Dim pcl As Parcel = ent
                                    ' Parcel data is looked up by the key site name, a vertical
                                    ' bar and the parcel name, for example "Site1|Lot 12".
                                    Dim pla As Parcels.ParcelInfo = Parcels.GetData(SiteName(pcl) & "|" & pcl.Name, True)
                                    Dim pln As List(Of Point3d) = SupExtEntity.Points(pcl.BaseCurve, -1)

                                    If pln.Count > 0 Then
                                        Dim coos As List(Of Point3d) = trans.ToLatLon(pln)
                                        props = GetProperties(oid)

                                        ' Extended parcel data, when present, is applied to the
                                        ' properties on top of what GetProperties returned.
                                        If pla.ExtDat IsNot Nothing Then
                                            For Each pair As KeyValuePair(Of String, String) In pla.ExtDat
                                                props.TrySetValue(pair.Key, pair.Value)
                                            Next
                                        End If

                                        ' Border and fill colours come from the parcel data, not
                                        ' from the entity colour.
                                        Dim color As New GenColor.ColorPair(pla.ColBdr, pla.ColFil)
                                        EarthAddPolygon(sb, coos, color, props)

                                        ' A temporary MText centred on the label point at the
                                        ' TextSize height is converted to outlines; both the
                                        ' outlines and the MText are disposed afterwards, the
                                        ' MText even on failure.
                                        Dim mtx As New MText
                                        Try
                                            mtx.Contents = pla.ParNam
                                            mtx.Location = pla.LabPnt
                                            mtx.Attachment = AttachmentPoint.MiddleCenter
                                            mtx.TextHeight = TextSize(ActEdt)
                                            Dim iso As List(Of Polyline) = SupExtText.ToPolylines(mtx)

                                            Dim trueColor As Drawing.Color = GenColor.Adjust(mtx.TrueColor, Convert.ToSingle(ColAdj.Value))
                                            ' The label placemark is named with
                                            ' DateTimeKey(Nothing) rather than an entity handle,
                                            ' since the MText is not in the database.
                                            sb.Append(MultiPoly(trans, DateTimeKey(Nothing), trueColor, iso))

                                            For Each pl As Polyline In iso
                                                pl.Dispose()
                                            Next
                                        Finally
                                            If mtx IsNot Nothing Then
                                                mtx.Dispose()
                                            End If
                                        End Try
                                    End If

                                Case "AeccDbSurfaceSlopeLabel"

                                Case "AeccDbSvFigure"

                                Case "AeccDbAppurtenance"

                                ' Fittings and pressure pipes are written as a two-point line from
                                ' start point to end point.
                                Case "AeccDbFitting"
                                    Dim fit As PressureFitting = ent
                                    Dim fitPts(1) As Point3d

                                    fitPts(0) = fit.StartPoint
                                    fitPts(1) = fit.EndPoint

                                    Dim plyPts As New List(Of Point3d)(fitPts)
                                    Dim geoPts As List(Of Point3d) = trans.ToLatLon(plyPts)

                                    props = GetProperties(oid)
                                    EarthAddPolyline(sb, geoPts, ent.TrueColor, props)

                                ' Gravity pipes use the point list from SupExtEntity.Points and
                                ' are skipped when it is empty.
                                Case "AeccDbPipe"
                                    Dim ppe As Pipe = ent
                                    Dim pnt As List(Of Point3d) = SupExtEntity.Points(ent, -1)

                                    If pnt.Count > 0 Then
                                        props = GetProperties(oid)
                                        Dim da As List(Of Point3d) = trans.ToLatLon(pnt)
                                        EarthAddPolyline(sb, da, ent.TrueColor, props)
                                    End If

                                ' A structure is wrapped in a SurveyPoint built from its name,
                                ' location and description so EarthAddPoint can write it like a
                                ' survey point.
                                Case "AeccDbStructure"
                                    Dim stc As [Structure] = ent
                                    Dim spt As New SurveyPoint
                                    spt.Point = stc.Name
                                    spt.Location = stc.Location
                                    spt.RawDescription = stc.Description
                                    ' The properties from GetProperties go into the survey point's
                                    ' Extended field, while props keeps the handle and extended
                                    ' data collected above.
                                    spt.Extended = GetProperties(oid)
                                    Dim pntw As Point3d = trans.ToLatLon(spt.Location)

                                    EarthAddPoint(sb, spt, pntw, props)

                                Case "AeccDbPressurePipe"
                                    Dim ppi As PressurePipe = ent
                                    Dim plb(1) As Point3d
                                    plb(0) = ppi.StartPoint
                                    plb(1) = ppi.EndPoint
                                    Dim plw As List(Of Point3d) = trans.ToLatLon(New List(Of Point3d)(plb))

                                    props = GetProperties(oid)

                                    EarthAddPolyline(sb, plw, ent.TrueColor, props)

                                ' A sample line is written as a line through its vertices in their
                                ' stored order.
                                Case "AeccDbSampleLine"
                                    Dim sln As SampleLine = ent
                                    Dim pts As New List(Of Point3d)
                                    For Each slv As SampleLineVertex In sln.Vertices
                                        pts.Add(slv.Location)
                                    Next
                                    Dim llp As List(Of Point3d) = trans.ToLatLon(pts)
                                    props = GetProperties(oid)
                                    EarthAddPolyline(sb, llp, ent.TrueColor, props)

                                Case "AeccDbVAlignment"

                                ' Any other class with a non-empty point list is written as a
                                ' line, using the handle and extended data properties; classes
                                ' without points add nothing.
                                Case Else
                                    Dim entPts As List(Of Point3d) = SupExtEntity.Points(ent, -1)

                                    If entPts.Count > 0 Then
                                        Dim geoPoints As List(Of Point3d) = trans.ToLatLon(entPts)
                                        EarthAddPolyline(sb, geoPoints, ent.TrueColor, props)
                                    End If

                            End Select
                        Next

                        ' Each layer folder is closed and the progress bar moves one step.
                        sb.AppendLine(StrDup(2, vbTab) & "</Folder>")
                        ProgressBump(ActEdt)
                        DoEvents()
                    Next

                    ProgressStop(ActEdt)
                    DoEvents()

                    ' The document and root elements are closed only after all folders are
                    ' written, so the text is complete before anything is saved.
                    sb.AppendLine(StrDup(1, vbTab) & "</Document>")
                    sb.AppendLine("</kml>")

                    If KmlZip.Checked Then
                        Dim locTmp As String = System.IO.Path.GetTempPath
                        ' A directory named with a new GUID inside the temp path keeps the staging
                        ' files apart from any other export running at the same time.
                        Dim locGui As String = System.IO.Path.Combine(locTmp, Guid.NewGuid.ToString)
                        System.IO.Directory.CreateDirectory(locGui)

                        ' The main KML file inside the archive is named doc.kml.
                        Dim docPth As String = locGui + "\doc.kml"

                        Using writer As New StreamWriter(docPth, False, System.Text.Encoding.Default)
                            writer.Write(sb.ToString)
                            writer.Close()
                        End Using

                        For Each zipName As String In lstZip
                            Dim zipFile As String = IO.Path.GetFileName(zipName)
                            ' Each referenced image is copied beside doc.kml under its bare file
                            ' name, which matches the href written for its overlay; the copy
                            ' overwrites a file of the same name.
                            File.Copy(zipName, locGui + "\" + zipFile, True)
                        Next

                        ' The staging directory is packed into the chosen output file, and the
                        ' directory and everything in it are then deleted.
                        CompressZip(locGui, fileName)

                        System.IO.Directory.Delete(locGui, True)
                    Else
                        ' Without zipping, the KML text is written straight to the chosen file,
                        ' replacing any file already there.
                        Using writer As New StreamWriter(fileName, False, System.Text.Encoding.Default)
                            writer.Write(sb.ToString)
                            writer.Close()
                        End Using
                    End If

                    If ShoNow.Checked Then
                        ' The result is opened with the program registered for its type, and only
                        ' if the file exists.
                        If File.Exists(fileName) Then Process.Start(fileName)
                    End If
                End Using
            End Using

            Finally
            'Cleanup
            TabCon.Enabled = True
            ' This runs whether or not an exception was thrown; with no Catch, an exception still
            ' propagates after the tabs are re-enabled.
            DoEvents()
            End Try
        Else
            ' Reached when FilNam is empty; no export runs.
            MsgBox("Output file is blank!", MsgBoxStyle.Exclamation, Text)
        End If


        'Debug
        If Debugger.IsAttached Then
            ' Elapsed seconds, with six decimals, are echoed only when a debugger is attached.
            EchoString(ActEdt, "GEN:" & Now.Subtract(dtmSta).TotalSeconds.ToString("0.000000"), True)
        End If
    End Sub
#End Region

End Class
