' Exports the model-space entities on the chosen layers of the active drawing to a KML document,
' or to a KMZ archive that also carries the raster images it references. GenerateEarth first
' builds a list of object ids for each layer. Civil 3D surfaces, contour label groups and tables
' are exploded into plain pieces, and those pieces take the place of their sources in the lists.
' It then walks the lists and writes one KML Folder per layer, with one element per entity. Every
' position passes through a single ProjectX instance that converts drawing coordinates to
' longitude/latitude, and the shared Earth* and Multi* helpers write the common shapes into the
' same StringBuilder.
Imports System.IO
Imports System.Text
Imports System.IO.Path
Imports System.Globalization
Imports DotNetSupp
Imports Civil3DCmdExt
Imports AppExtenders
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.Civil.ApplicationServices
Imports CivDb = Autodesk.Civil.DatabaseServices


Partial Public Class MapPublish
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Needs an output path in FilNam; with it blank, only a message box is shown. Reads the
  ''' selection held in OidLst and the layers picked in GeoLay, fills SvyPts along the way, and
  ''' writes the result to the FilNam path, opening it afterwards when ShoNow is checked.
  ''' </summary>
  Private Sub GenerateEarth()
    Dim t0 As DateTime = Now
    If (FilNam.TextLength > 0) Then
      Dim dwgOut As String = FilNam.Text
      ' The tab control stays disabled for the whole export and is re-enabled in the Finally
      ' block, so a failure part way through still gives the form back.
      TabCon.Enabled = False
      Try
      ' DoEvents lets the form and editor repaint between the long steps; the same call follows
      ' each echo and progress update below.
      GenSystem.DoEvents()
      Dim elvOff As Single = System.Convert.ToDouble(GeoFpv.Value) / 100  'convert to meters
      ' The projector and the transaction are both disposed by their Using blocks when the export
      ' ends, whether it finishes or throws.
      Using prjX As New ProjectX(DwgCod, "LL84")
        Dim act As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim dbs As Database = act.Database
        ' No Commit is called on this transaction, so when the Using block disposes it the pieces
        ' appended to model space by the explode pass below are rolled back.
        Using atr As Transaction = dbs.TransactionManager.StartTransaction
          Dim btr As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
          Dim sb As StringBuilder = New StringBuilder(100000)

          ' EchoString with False leaves the line open, so the later call with True can finish it
          ' with "Done.".
          ActEdt.EchoString("DS> Evaluating Geometry ... ", False)
          GenSystem.DoEvents()

          ' oKeep collects the ids of the chosen layers. oDict groups entity ids by layer name;
          ' because it is a SortedDictionary, the KML folders come out in layer-name order.
          Dim oKeep As List(Of ObjectId) = New List(Of ObjectId) : Dim oDict As SortedDictionary(Of String, List(Of ObjectId)) = New SortedDictionary(Of String, List(Of ObjectId))
          Dim layTbl As LayerTable = CType(dbs.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
          ' Layer names come from the GeoLay list box and are looked up in the layer table by
          ' name.
          If (Me.GeoLay.SelectedItems.Count > 0) Then
            'use the selected layer(s)...
            For Each item As String In Me.GeoLay.SelectedItems
              oKeep.Add(layTbl.Item(item))
            Next
          End If
          ' With no layer chosen, oKeep is empty, oDict stays empty and the KML gets no folders,
          ' though the explode pass below still runs over OidLst.
          If (oKeep.Count > 0) Then
            ' An existing selection in OidLst is kept as it is. Only when OidLst is empty is it
            ' filled with every model-space entity whose layer is one of the chosen ones.
            If (OidLst.Count = 0) Then  'do filtering here
              For Each oid As ObjectId In btr
                Dim ent As Entity = CType(oid.GetObject(OpenMode.ForRead), Entity)
                If (oKeep.Contains(ent.LayerId)) Then OidLst.Add(oid)
              Next
            End If
            ' Entities already in OidLst that sit on a layer that was not chosen are skipped here,
            ' so they never reach a folder.
            For Each oid As ObjectId In OidLst
              Dim ent As Entity = CType(atr.GetObject(oid, OpenMode.ForRead), Entity)
              If (oKeep.Contains(ent.LayerId)) Then
                Dim sLay As String = ent.Layer
                ' Only layer names that pass IsValid get a folder. The first id on a layer starts
                ' its list, and later ids are appended to the same list.
                If (sLay.IsValid) Then
                  If (oDict.ContainsKey(sLay) = False) Then
                    oDict.Add(sLay, SupExtObjectId.ToList(ent.ObjectId))
                  Else
                    Dim oLst As List(Of ObjectId) = oDict(sLay)
                    oLst.Add(ent.ObjectId)
                    oDict(sLay) = oLst
                  End If
                End If
              End If
            Next
          End If

          ' oLabels records, per source layer, the ids of the entities that were exploded; oCopied
          ' records the ids of the pieces appended in their place. Both are applied to oDict
          ' below.
          Dim oLabels As Dictionary(Of String, List(Of ObjectId)) = New Dictionary(Of String, List(Of ObjectId))
          Dim oCopied As Dictionary(Of String, List(Of ObjectId)) = New Dictionary(Of String, List(Of ObjectId))
          ' This pass explodes entities in OidLst regardless of their layer; only oDict entries
          ' for chosen layers are changed by the results.
          For Each oid As ObjectId In OidLst
            Dim ent As Entity = CType(oid.GetObject(OpenMode.ForRead), Entity)
            Dim colSurExp As DBObjectCollection = New DBObjectCollection
            Dim colBlkExp As DBObjectCollection = New DBObjectCollection
            If (TypeOf (ent) Is CivDb.Surface) Then
              Dim sur As CivDb.Surface = CType(ent, CivDb.Surface)
              sur.UpgradeOpen()
              ' A surface or contour label group explodes to a block reference first, and that
              ' block is exploded again so its member entities land in colBlkExp. Only the first
              ' item of the first explode is used.
              sur.Explode(colSurExp)
              If (colSurExp.Count > 0) Then
                Dim blk As BlockReference = colSurExp.Item(0)
                blk.Explode(colBlkExp)
              End If
            ElseIf (TypeOf (ent) Is CivDb.SurfaceContourLabelGroup) Then
              Dim grp As CivDb.SurfaceContourLabelGroup = CType(ent, CivDb.SurfaceContourLabelGroup)
              grp.UpgradeOpen()
              grp.Explode(colSurExp)
              If (colSurExp.Count > 0) Then
                Dim blk As BlockReference = colSurExp.Item(0)
                blk.Explode(colBlkExp)
              End If
            End If
            ' The first-level explode results are never added to the database, so they are
            ' disposed here once their contents have been taken.
            For Each dbo As DBObject In colSurExp
              dbo.Dispose()
            Next
            ' Tables are matched by class name and exploded through the BlockReference type, which
            ' puts their lines and text into colBlkExp.
            If (oid.ObjectClass.Name = "AcDbTable") Then
              Dim blk As BlockReference = CType(ent, BlockReference)
              blk.Explode(colBlkExp)
            End If

            ' Each piece is appended to model space and registered with the transaction, so it
            ' gets an ObjectId and can be opened by id in the write loop like any other entity.
            If (colBlkExp.Count > 0) Then
              Dim oNew As List(Of ObjectId) = New List(Of ObjectId)
              For Each dbo As DBObject In colBlkExp
                btr.AppendEntity(CType(dbo, Entity)) : atr.AddNewlyCreatedDBObject(dbo, True)
                oNew.Add(dbo.ObjectId)
              Next
              ' Both maps are keyed by the source entity's layer, so the pieces are exported in
              ' the source's folder even if they carry other layers.
              If (oLabels.ContainsKey(ent.Layer) = False) Then
                Dim lst As List(Of ObjectId) = New List(Of ObjectId)({oid})
                oLabels.Add(ent.Layer, lst)
              Else
                oLabels(ent.Layer).Add(oid)
              End If
              If (oCopied.ContainsKey(ent.Layer) = False) Then
                oCopied.Add(ent.Layer, oNew)
              Else
                oCopied(ent.Layer).AddRange(oNew)
              End If
            End If
          Next

          ' Removes each exploded source from its layer list so that only its pieces are written.
          ' Example: a layer holding a surface and a line is reduced to just the line here, and
          ' the next block adds the surface's pieces.
          If (oLabels.Count > 0) Then
            For Each kv As KeyValuePair(Of String, List(Of ObjectId)) In oLabels
              If (oDict.ContainsKey(kv.Key) = False) Then Continue For
              Dim oSelected As List(Of ObjectId) = oDict(kv.Key)
              For Each ol As ObjectId In kv.Value
                If (oSelected.Contains(ol)) Then
                  oSelected.Remove(ol)
                End If
              Next
              oDict(kv.Key) = oSelected
            Next
          End If

          ' Adds the appended pieces to the layer lists, skipping ids already present. Layers
          ' absent from oDict are passed over in both blocks.
          If (oCopied.Count > 0) Then
            For Each kv As KeyValuePair(Of String, List(Of ObjectId)) In oCopied
              If (oDict.ContainsKey(kv.Key) = False) Then Continue For
              Dim oSelected As List(Of ObjectId) = oDict(kv.Key)
              For Each ol As ObjectId In kv.Value
                If (oSelected.Contains(ol) = False) Then
                  oSelected.Add(ol)
                End If
              Next
              oDict(kv.Key) = oSelected
            Next
          End If

          ActEdt.EchoString("DS> Evaluating Geometry ... Done.", True)
          GenSystem.DoEvents()

          ActEdt.EchoString("DS> Obtaining Survey Points ... ", False)
          GenSystem.DoEvents()
          ' SvyPts must be filled before the write loop, because the COGO point case looks each
          ' point up in it by location.
          SvyPts = Points.GetAll()
          ActEdt.EchoString("DS> Obtaining Survey Points ... Done", True)
          GenSystem.DoEvents()

          ' The KML text is built entirely in memory and is written out only after the last folder
          ' is closed.
          sb.AppendLine("<?xml version='1.0' encoding='UTF-8'?>")
          sb.AppendLine("<kml xmlns='http://earth.google.com/kml/2.2'>")
          sb.AppendLine(StrDup(1, vbTab) & "<Document>")
          ' Names are not XML-escaped here; "&" is turned into "-" instead, so the name stays
          ' well-formed.
          sb.AppendLine(StrDup(2, vbTab) & "<name>" & GetFileNameWithoutExtension(dwgOut).Replace("&", "-") & "</name>")

          ' These shared styles are used only by the AcDbPoint placemarks through
          ' "#m_ylw-pushpin", which switches between the normal and highlight icons.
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

          ' Holds the distinct raster file paths in the order they are first met. A path's index
          ' here becomes the prefix of its name inside the archive, both in the href and in the
          ' copied file.
          Dim kmzRefs As List(Of String) = New List(Of String)

          ' The progress bar counts layers, not entities, and is bumped once per finished folder.
          ActEdt.ProgressInit("Processing:", oDict.Count)
          GenSystem.DoEvents()

          ' Each layer in oDict becomes one Folder named after the layer, with "&" replaced by
          ' "-".
          For Each kv As KeyValuePair(Of String, List(Of ObjectId)) In oDict
            sb.AppendLine(StrDup(2, vbTab) & "<Folder>")
            sb.AppendLine(StrDup(3, vbTab) & "<name>" & kv.Key.Replace("&", "-") & "</name>")
            For Each oid As ObjectId In kv.Value
              Dim ent As Entity = CType(atr.GetObject(oid, OpenMode.ForRead), Entity)
              Dim sType As String = oid.ObjectClass.Name
              Dim sDXF As String = oid.ObjectClass.DxfName
              ActEdt.SetStatus(SupExtObjectId.AsString(oid) & " > " & sType)
              GenSystem.DoEvents()
              ' ext carries attributes to the Earth* helpers: the entity handle as "Name", plus
              ' the DSMW_XDATA extended data values.
              Dim ext As Dictionary(Of String, String) = New Dictionary(Of String, String)
              ext.Add("Name", ent.ObjectId.Handle.ToString)
              Dim dData As Dictionary(Of String, String) = SupExtEntity.GetExtended(ent, "DSMW_XDATA")
              If (dData.Count > 0) Then
                For Each k As KeyValuePair(Of String, String) In dData
                  ' A new key gets "&" replaced by "-", while a value that overwrites an existing
                  ' key, which can only be "Name", gets "&" escaped as "&amp;". Example: xdata
                  ' "Name"="A&B" yields "A&amp;B", and "Owner"="A&B" yields "A-B".
                  If (ext.ContainsKey(k.Key) = False) Then
                    ext.Add(k.Key, k.Value.Replace("&", "-"))
                  Else
                    ext(k.Key) = k.Value.Replace("&", "&amp;")
                  End If
                Next
              End If

              ' Dispatch is on the runtime class name, so Civil 3D entities are matched by their
              ' Aecc class names.
              Select Case sType
                Case "AcDb3dSolid"
                  ' Solids are written only when triangulation support is available and the result
                  ' has at least three triangles; otherwise nothing is written for them.
                  If (SupExtSolid3d.StlOutCapable()) Then
                    Dim sol As Solid3d = CType(ent, Solid3d)
                    Dim triD As List(Of Triangle) = SupExtSolid3d.ToTriangles(sol)
                    If (triD.Count >= 3) Then
                      ' Only some cases pass the entity colour through ColAdj; the polyline and
                      ' Civil 3D cases use the raw true colour.
                      Dim col0 As Color = GenColor.Adjust(SupExtEntity.TrueColor(ent), ColAdj.Value)
                      ' The outline colour is the fill colour adjusted again by 0.95, so the
                      ' triangle edges differ slightly from the faces.
                      Dim col1 As Color = GenColor.Adjust(col0, 0.95)

                      sb.AppendLine(StrDup(3, vbTab) & "<Placemark>")
                      sb.AppendLine(StrDup(4, vbTab) & "<name>" & sol.ObjectId.Handle.ToString & "</name>")
                      sb.AppendLine(StrDup(4, vbTab) & "<MultiGeometry>")
                      For Each tri As Triangle In triD
                        Dim triLL As List(Of Point3d) = prjX.ToLatLon(tri.Points)
                        ' Repeating the first projected point closes the ring, as a KML LinearRing
                        ' needs matching first and last coordinates, so a triangle gives four
                        ' coordinates.
                        triLL.Add(triLL(0))

                        sb.AppendLine(StrDup(4, vbTab) & "<Polygon>")
                        sb.AppendLine(StrDup(5, vbTab) & "<name>" & ent.Handle.ToString & "</name>")
                        sb.AppendLine(StrDup(5, vbTab) & "<altitudeMode>absolute</altitudeMode>") 'clampToGround or relativeToGround
                        sb.AppendLine(StrDup(5, vbTab) & "<outerBoundaryIs>")
                        sb.AppendLine(StrDup(6, vbTab) & "<LinearRing>")
                        sb.AppendLine(StrDup(7, vbTab) & "<coordinates>")
                        For j As Integer = 0 To triLL.Count - 1
                          sb.AppendLine(StrDup(8, vbTab) & triLL(j).X.ToString(CultureInfo.InvariantCulture) & "," & triLL(j).Y.ToString(CultureInfo.InvariantCulture) & "," & GenFormat.FormatSig(triLL(j).Z, 16))
                        Next
                        sb.AppendLine(StrDup(7, vbTab) & "</coordinates>")
                        sb.AppendLine(StrDup(6, vbTab) & "</LinearRing>")
                        sb.AppendLine(StrDup(5, vbTab) & "</outerBoundaryIs>")
                        sb.AppendLine(StrDup(4, vbTab) & "</Polygon>")
                      Next
                      sb.AppendLine(StrDup(4, vbTab) & "</MultiGeometry>")

                      sb.AppendLine(StrDup(4, vbTab) & "<Style>")
                      sb.AppendLine(StrDup(5, vbTab) & "<LineStyle>")
                      sb.AppendLine(StrDup(6, vbTab) & "<color>" & GenColor.ToEarthABGR(col1) & "</color>")
                      sb.AppendLine(StrDup(5, vbTab) & "</LineStyle>")
                      sb.AppendLine(StrDup(5, vbTab) & "<PolyStyle>")
                      sb.AppendLine(StrDup(6, vbTab) & "<color>" & GenColor.ToEarthABGR(col0) & "</color>")
                      sb.AppendLine(StrDup(5, vbTab) & "</PolyStyle>")
                      sb.AppendLine(StrDup(4, vbTab) & "</Style>")

                      sb.AppendLine(StrDup(3, vbTab) & "</Placemark>")

                    End If
                  End If

                Case "AcDbBlockReference" 'point symbol
                  Dim pt3d As Point3d = Nothing
                  Dim blkEnt As Entity = CType(oid.GetObject(OpenMode.ForRead, False, True), Entity)
                  Dim blk As BlockReference
                  If (GenStrings.SplitLast(ent.GetType.ToString, "") = "BlockReference") Then
                    blk = CType(oid.GetObject(OpenMode.ForRead, False, True), BlockReference)
                  End If

                Case "AcDbFace"
                  ' The face's corner points are projected and written as one absolute-altitude
                  ' polygon, with its edge outline switched by the GeoEdg check box.
                  Dim fce As Face = CType(ent, Face)
                  Dim v0 As List(Of Point3d) = SupExtFace.Points(fce)
                  Dim v1 As List(Of Point3d) = prjX.ToLatLon(v0)
                  Dim col0 As Color = GenColor.Adjust(SupExtEntity.TrueColor(ent), ColAdj.Value)

                  sb.AppendLine(StrDup(3, vbTab) & "<Placemark>")
                  sb.AppendLine(StrDup(4, vbTab) & "<Polygon>")
                  sb.AppendLine(StrDup(5, vbTab) & "<name>" & ent.Handle.ToString & "</name>")
                  sb.AppendLine(StrDup(5, vbTab) & "<altitudeMode>absolute</altitudeMode>")
                  sb.AppendLine(StrDup(5, vbTab) & "<outerBoundaryIs>")
                  sb.AppendLine(StrDup(6, vbTab) & "<LinearRing>")
                  sb.AppendLine(StrDup(7, vbTab) & "<coordinates>")
                  For j As Integer = 0 To v1.Count - 1
                    sb.AppendLine(StrDup(8, vbTab) & v1(j).X.ToString(CultureInfo.InvariantCulture) & "," & v1(j).Y.ToString(CultureInfo.InvariantCulture) & "," & v1(j).Z.ToString(CultureInfo.InvariantCulture))
                  Next
                  sb.AppendLine(StrDup(7, vbTab) & "</coordinates>")
                  sb.AppendLine(StrDup(6, vbTab) & "</LinearRing>")
                  sb.AppendLine(StrDup(5, vbTab) & "</outerBoundaryIs>")
                  sb.AppendLine(StrDup(4, vbTab) & "</Polygon>")

                  sb.AppendLine(StrDup(4, vbTab) & "<Style>")
                  sb.AppendLine(StrDup(5, vbTab) & "<PolyStyle>")
                  sb.AppendLine(StrDup(6, vbTab) & "<color>" & GenColor.ToEarthABGR(col0) & "</color>")
                  sb.AppendLine(StrDup(6, vbTab) & "<outline>" & GenBoolean.ToByte(GeoEdg.Checked) & "</outline>")
                  sb.AppendLine(StrDup(5, vbTab) & "</PolyStyle>")
                  sb.AppendLine(StrDup(4, vbTab) & "</Style>")

                  sb.AppendLine(StrDup(3, vbTab) & "</Placemark>")

                Case "AcDbHatch"
                  Dim hat As Hatch = CType(ent, Hatch)
                  ' A solid hatch becomes one polygon whose boundary loops are split into outer
                  ' and inner rings; any other pattern is written as line segments instead.
                  If (hat.PatternName.ToUpper = "SOLID") Then ' just extract the poly-lines
                    Dim pls As List(Of KeyValuePair(Of String, Autodesk.AutoCAD.DatabaseServices.Polyline)) = SupExtHatch.ToPolylines(hat)
                    Dim col0 As Color = GenColor.Adjust(SupExtEntity.TrueColor(ent), ColAdj.Value)

                    sb.AppendLine(StrDup(3, vbTab) & "<Placemark>")
                    sb.AppendLine(StrDup(4, vbTab) & "<Polygon>")
                    sb.AppendLine(StrDup(5, vbTab) & "<name>" & ent.Handle.ToString & "</name>")
                    ' The polygon is clamped to the ground with tessellation, so it drapes over
                    ' the terrain and only X and Y are written for its rings.
                    sb.AppendLine(StrDup(6, vbTab) & "<altitudeMode>clampToGround</altitudeMode>")
                    sb.AppendLine(StrDup(6, vbTab) & "<tessellate>1</tessellate>")
                    For Each hkv As KeyValuePair(Of String, Autodesk.AutoCAD.DatabaseServices.Polyline) In pls
                      ' The Using block disposes each boundary polyline after its ring is written,
                      ' since these polylines are not database objects.
                      Using pl As Autodesk.AutoCAD.DatabaseServices.Polyline = hkv.Value
                        Dim v0 As List(Of Point3d) = SupExtEntity.Points(pl, -1)
                        Dim v1 As List(Of Point3d) = prjX.ToLatLon(v0)
                        ' Only the key "O" gives an outer boundary; every other key is written as
                        ' an inner hole.
                        Dim xName As String = IIf(hkv.Key = "O", "outer", "inner")

                        sb.AppendLine(StrDup(5, vbTab) & "<" & xName & "BoundaryIs>")
                        sb.AppendLine(StrDup(6, vbTab) & "<LinearRing>")
                        sb.AppendLine(StrDup(7, vbTab) & "<coordinates>")
                        For j As Integer = 0 To v1.Count - 1
                          sb.AppendLine(StrDup(8, vbTab) & SupExtPoint3d.ToStringXY(v1(j), ""))
                        Next
                        sb.AppendLine(StrDup(7, vbTab) & "</coordinates>")
                        sb.AppendLine(StrDup(6, vbTab) & "</LinearRing>")
                        sb.AppendLine(StrDup(5, vbTab) & "</" & xName & "BoundaryIs>")

                      End Using
                    Next
                    sb.AppendLine(StrDup(4, vbTab) & "</Polygon>")

                    sb.AppendLine(StrDup(5, vbTab) & "<Style>")
                    sb.AppendLine(StrDup(6, vbTab) & "<LineStyle>")
                    sb.AppendLine(StrDup(7, vbTab) & "<color>" & GenColor.ToEarthABGR(col0) & "</color>")
                    sb.AppendLine(StrDup(6, vbTab) & "</LineStyle>")
                    sb.AppendLine(StrDup(6, vbTab) & "<PolyStyle>")
                    sb.AppendLine(StrDup(7, vbTab) & "<color>" & GenColor.ToEarthABGR(col0) & "</color>")
                    sb.AppendLine(StrDup(6, vbTab) & "</PolyStyle>")
                    sb.AppendLine(StrDup(5, vbTab) & "</Style>")

                    sb.AppendLine(StrDup(3, vbTab) & "</Placemark>")

                  Else ' extract segments
                    ' MultiLines turns the pattern's segments into one placemark named by the
                    ' hatch handle.
                    Dim segT As List(Of Segment) = SupExtHatch.ToSegments(hat)
                    Dim col0 As Color = GenColor.Adjust(SupExtEntity.TrueColor(ent), ColAdj.Value)
                    sb.Append(MultiLines(prjX, ent.Handle.ToString, col0, segT))
                  End If


                Case "AcDbPoint"
                  Dim dbp As DBPoint = CType(ent, DBPoint)
                  ' A drawing point becomes a pushpin placemark using the shared style map, with X
                  ' and Y only.
                  Dim ptd As Point3d = prjX.ToLatLon(dbp.Position)
                  sb.AppendLine(StrDup(3, vbTab) & "<Placemark>")
                  sb.AppendLine(StrDup(4, vbTab) & "<styleUrl>")
                  sb.AppendLine(StrDup(5, vbTab) & "#m_ylw-pushpin")
                  sb.AppendLine(StrDup(4, vbTab) & "</styleUrl>")
                  sb.AppendLine(StrDup(4, vbTab) & "<Point>")
                  sb.AppendLine(StrDup(5, vbTab) & "<coordinates>")
                  sb.AppendLine(StrDup(6, vbTab) & SupExtPoint3d.ToStringXY(ptd, ""))
                  sb.AppendLine(StrDup(5, vbTab) & "</coordinates>")
                  sb.AppendLine(StrDup(4, vbTab) & "</Point>")
                  sb.AppendLine(StrDup(3, vbTab) & "</Placemark>")

                Case "AcDbPolyline"
                  Dim vtx As List(Of Point3d) = SupExtEntity.Points(ent, -1)
                  If (vtx.Count > 0) Then
                    Dim vt0 As List(Of Point3d) = prjX.ToLatLon(vtx)
                    ' Closure is tested on the drawing coordinates before projection. A closed
                    ' polyline becomes a filled polygon, and an open one becomes a line string.
                    If (SupExtPoint3d.IsClosed(vtx)) Then 'fill color...
                      ' The fill colour comes from DictionaryColor, which receives ext, the
                      ' "FILCOL" key and 0.5.
                      Dim fil As Color = Me.DictionaryColor(ext, "FILCOL", 0.5)
                      Dim cp As GenColor.ColorPair = New GenColor.ColorPair(SupExtEntity.TrueColor(ent), fil)

                      Me.EarthAddPolygon(sb, vt0, cp, ext)
                    Else  ' polyline
                      Me.EarthAddPolyline(sb, vt0, SupExtEntity.TrueColor(ent), ext)
                    End If
                  End If

                Case "AcDbRasterImage"
                  Dim rsr As RasterImage = CType(ent, RasterImage)
                  Dim maf As RasterImageDef = CType(rsr.ImageDefId.GetObject(OpenMode.ForRead), RasterImageDef)
                  Dim vtx As List(Of Point3d) = SupExtRasterRef.Corners(rsr)
                  Dim vt0 As List(Of Point3d) = prjX.ToLatLon(vtx)
                  ' KML turns the north/south/east/west box counter-clockwise about its centre by the
                  ' rotation, so the box is the image unturned: its bottom and side lengths laid level
                  ' about the middle of the four projected corners.
                  Dim hlf As New Vector3d(SupExtPoint3d.DistanceTo(vt0(0), vt0(3), False) / 2, SupExtPoint3d.DistanceTo(vt0(0), vt0(1), False) / 2, 0)
                  ' The centre is the midpoint of the diagonal from corner 0 to corner 2, and the
                  ' box spans the half width and half height each way. Example: centre (10, 20)
                  ' with hlf (0.5, 0.25) gives west 9.5, east 10.5, south 19.75, north 20.25.
                  Dim box As Extents3d = New Extents3d(vt0(0) + (vt0(2) - vt0(0)) / 2 - hlf, vt0(0) + (vt0(2) - vt0(0)) / 2 + hlf)
                  ' The rotation is the direction from corner 0 to corner 3, the same edge whose
                  ' length sets the box width.
                  Dim rad As Double = SupExtMath.AngleMath(vt0(0), vt0(3))

                  Dim iPath As String = maf.ActiveFileName
                  ' Inside a KMZ the image sits at the archive root beside doc.kml, so href is the
                  ' file name prefixed with its index in kmzRefs. Without zipping it keeps the full local path.
                  If (Me.KmlZip.Checked) Then
                    ' Each file is listed once, so several images sharing a file point at a single
                    ' copy in the archive.
                    If (kmzRefs.Contains(maf.ActiveFileName) = False) Then kmzRefs.Add(maf.ActiveFileName)
                    ' Example: the first image "maps\site.png" gets href "0_site.png", and a
                    ' second "site.png" from another folder gets "1_site.png", so equal file names
                    ' do not collide.
                    iPath = kmzRefs.IndexOf(maf.ActiveFileName).ToString & "_" & Path.GetFileName(iPath)
                  End If

                  sb.AppendLine(StrDup(3, vbTab) & "<GroundOverlay>")
                  ' The image name and href are XML-escaped, unlike the layer and document names,
                  ' which only replace "&".
                  sb.AppendLine(StrDup(4, vbTab) & "<name>" & System.Security.SecurityElement.Escape(rsr.Name) & "</name>")
                  sb.AppendLine(StrDup(4, vbTab) & "<Icon>")
                  sb.AppendLine(StrDup(5, vbTab) & "<href>" & System.Security.SecurityElement.Escape(iPath) & "</href>")
                  sb.AppendLine(StrDup(4, vbTab) & "</Icon>")
                  sb.AppendLine(StrDup(4, vbTab) & "<LatLonBox>")
                  sb.AppendLine(StrDup(5, vbTab) & "<north>" & box.MaxPoint.Y.ToString(CultureInfo.InvariantCulture) & "</north>")
                  sb.AppendLine(StrDup(5, vbTab) & "<south>" & box.MinPoint.Y.ToString(CultureInfo.InvariantCulture) & "</south>")
                  sb.AppendLine(StrDup(5, vbTab) & "<east>" & box.MaxPoint.X.ToString(CultureInfo.InvariantCulture) & "</east>")
                  sb.AppendLine(StrDup(5, vbTab) & "<west>" & box.MinPoint.X.ToString(CultureInfo.InvariantCulture) & "</west>")
                  ' Angles above pi are shifted down by 2 pi, so the rotation lies between -180
                  ' and 180 degrees. Example: 3 pi/2 becomes -pi/2, written as -90.
                  sb.AppendLine(StrDup(5, vbTab) & "<rotation>" & GenConvert.Rad2Deg(If(rad > Math.PI, rad - 2 * Math.PI, rad)).ToString(CultureInfo.InvariantCulture) & "</rotation>")
                  sb.AppendLine(StrDup(4, vbTab) & "</LatLonBox>")
                  sb.AppendLine(StrDup(3, vbTab) & "</GroundOverlay>")

                Case "AcDbSolid"
                  Dim vtx As List(Of Point3d) = SupExtEntity.Points(ent, 0)
                  If (vtx.Count > 0) Then
                    Dim vt0 As List(Of Point3d) = prjX.ToLatLon(vtx)
                    ' A 2D solid uses the same colour for its border and its fill.
                    Dim cp As GenColor.ColorPair = New GenColor.ColorPair(SupExtEntity.TrueColor(ent), SupExtEntity.TrueColor(ent))
                    Me.EarthAddPolygon(sb, vt0, cp, ext)
                  End If

                Case "AcDbSubDMesh" 'create a bunch of triangle faces
                  Dim mesh As SubDMesh = CType(ent, SubDMesh)
                  ' The mesh is split into faces that are written as one multi-geometry; the faces
                  ' are disposed afterwards because they are not in the database.
                  Dim faces As List(Of Face) = SupExtMesh.ToFaces(mesh)
                  Dim col0 As Color = GenColor.Adjust(SupExtEntity.TrueColor(ent), ColAdj.Value)
                  sb.Append(MultiFaces(prjX, ent.Handle.ToString, col0, faces))
                  For Each fce As Face In faces
                    fce.Dispose()
                  Next

                Case "AcDbText", "AcDbMText"
                  Dim plt As List(Of Autodesk.AutoCAD.DatabaseServices.Polyline)
                  ' Text is turned into outline polylines. Single-line text goes through a
                  ' temporary MText, which is disposed once its polylines are taken.
                  If (TypeOf (ent) Is MText) Then
                    plt = SupExtText.ToPolylines(CType(ent, MText))
                  Else
                    Dim dbt As DBText = CType(ent, DBText)
                    Using mte As MText = SupExtText.ToMtext(dbt)
                      plt = SupExtText.ToPolylines(mte)
                    End Using
                  End If
                  Dim col0 As Color = GenColor.Adjust(SupExtEntity.TrueColor(ent), ColAdj.Value)
                  sb.Append(MultiPoly(prjX, ent.Handle.ToString, col0, plt))
                  ' The outline polylines are not in the database, so they are disposed here after
                  ' MultiPoly has written them.
                  For Each pl As Autodesk.AutoCAD.DatabaseServices.Polyline In plt
                    pl.Dispose()
                  Next

                Case "AeccDbAlignment"
                  Dim aln As CivDb.Alignment = CType(ent, CivDb.Alignment)
                  ' In the cases that reassign ext, it is replaced by the object's properties from
                  ' ExtProperties, so the handle and xdata gathered above are not passed on.
                  ext = ExtProperties.GetProperties(oid)
                  Dim vtx As List(Of Point3d) = SupExtEntity.Points(ent, -1)
                  If (vtx.Count > 0) Then
                    Dim vt0 As List(Of Point3d) = prjX.ToLatLon(vtx)
                    Me.EarthAddPolyline(sb, vt0, SupExtEntity.TrueColor(ent), ext)
                  End If

                Case "AeccDbCatchmentArea"
                  Dim vtx As List(Of Point3d) = SupExtEntity.Points(ent, -1)
                  If (vtx.Count > 0) Then
                    ext = ExtProperties.GetProperties(oid)
                    Dim vt0 As List(Of Point3d) = prjX.ToLatLon(vtx)
                    Me.EarthAddPolyline(sb, vt0, SupExtEntity.TrueColor(ent), ext)
                  End If

                Case "AeccDbCogoPoint"
                  Dim ptc As CivDb.CogoPoint = CType(ent, CivDb.CogoPoint)
                  ' A COGO point is written only if a survey point at the same location is found
                  ' in SvyPts; otherwise it produces no output.
                  Dim ptf As Integer = PointList.IndexOf(SvyPts, ptc.Location)
                  If (ptf > -1) Then
                    Dim svy As SurveyPoint = SvyPts.Item(ptf)
                    Dim ptd As Point3d = prjX.ToLatLon(ptc.Location)
                    ' The projected location is passed alongside the survey point, whose own data
                    ' comes from SvyPts.
                    Me.EarthAddPoint(sb, svy, ptd, ext)
                  End If

                Case "AeccDbFeatureLine"
                  Dim fln As CivDb.FeatureLine = CType(ent, CivDb.FeatureLine)
                  Dim vtx As List(Of Point3d) = SupExtEntity.Points(ent, -1)
                  If (vtx.Count > 0) Then
                    ext = ExtProperties.GetProperties(oid)
                    Dim vt0 As List(Of Point3d) = prjX.ToLatLon(vtx)
                    Me.EarthAddPolyline(sb, vt0, SupExtEntity.TrueColor(ent), ext)
                  End If

                ' These empty cases write nothing. Listing them keeps their classes out of Case
                ' Else, which would otherwise export their points as a polyline.
                Case "AeccDbAutoCorridorFeatureLine"

                Case "AeccDbFace"
                  ' The class name "AeccDbFace" is handled as a parcel. Its data is looked up by a
                  ' "site|parcel" key, and the extra values are merged into the properties with
                  ' TrySetValue.
                  Dim par As CivDb.Parcel = CType(ent, CivDb.Parcel)
                  Dim dat As Parcels.ParcelInfo = Parcels.GetData(CivCommon.SiteName(par) & "|" & par.Name, True)
                  Dim vtx As List(Of Point3d) = SupExtEntity.Points(par.BaseCurve, -1)
                  If (vtx.Count > 0) Then
                    Dim vt0 As List(Of Point3d) = prjX.ToLatLon(vtx)
                    ext = ExtProperties.GetProperties(oid)
                    If (dat.ExtDat IsNot Nothing) Then
                      For Each ekv As KeyValuePair(Of String, String) In dat.ExtDat
                        SupExtDictionary.TrySetValue(ext, ekv.Key, ekv.Value)
                      Next
                    End If

                    Dim cp As New GenColor.ColorPair(dat.ColBdr, dat.ColFil)
                    Me.EarthAddPolygon(sb, vt0, cp, ext)

                    ' A temporary MText holding the parcel name is placed at the label point and
                    ' sized from the editor's text size. It is turned into outline polylines, and
                    ' both the MText and the polylines are disposed here.
                    Using txt As New MText

                      txt.Contents = dat.ParNam
                      txt.Location = dat.LabPnt
                      txt.Attachment = AttachmentPoint.MiddleCenter
                      txt.TextHeight = SupExtEditor.TextSize(ActEdt)
                      Dim plt As List(Of Autodesk.AutoCAD.DatabaseServices.Polyline) = SupExtText.ToPolylines(txt)
                      Dim col0 As Color = GenColor.Adjust(SupExtEntity.TrueColor(txt), ColAdj.Value)
                      sb.Append(MultiPoly(prjX, GenDateTime.DateTimeKey(Nothing), col0, plt))
                      For Each pl As Autodesk.AutoCAD.DatabaseServices.Polyline In plt
                        pl.Dispose()
                      Next
                    End Using

                  End If

                Case "AeccDbSurfaceSlopeLabel"

                Case "AeccDbSvFigure"

                Case "AeccDbAppurtenance"

                Case "AeccDbFitting"
                  Dim fit As CivDb.PressureFitting = CType(ent, CivDb.PressureFitting)
                  ' Fittings, like pressure pipes below, are written as a two-point line from
                  ' start point to end point.
                  Dim vtx As List(Of Point3d) = New List(Of Point3d)({fit.StartPoint, fit.EndPoint})
                  Dim vt0 As List(Of Point3d) = prjX.ToLatLon(vtx)
                  ext = ExtProperties.GetProperties(oid)
                  Me.EarthAddPolyline(sb, vt0, SupExtEntity.TrueColor(ent), ext)

                Case "AeccDbPipe"
                  Dim pls As CivDb.Pipe = CType(ent, CivDb.Pipe)
                  Dim vtx As List(Of Point3d) = SupExtEntity.Points(ent, -1)
                  If (vtx.Count > 0) Then
                    ext = ExtProperties.GetProperties(oid)
                    Dim vt0 As List(Of Point3d) = prjX.ToLatLon(vtx)
                    Me.EarthAddPolyline(sb, vt0, SupExtEntity.TrueColor(ent), ext)
                  End If

                Case "AeccDbStructure"
                  Dim sti As CivDb.Structure = CType(ent, CivDb.Structure)
                  Dim spt As SurveyPoint = New SurveyPoint
                  ' A structure is wrapped in a SurveyPoint carrying its name, location,
                  ' description and properties, so it goes through the same EarthAddPoint path as
                  ' COGO points.
                  spt.Point = sti.Name
                  spt.Location = sti.Location
                  spt.RawDescription = sti.Description
                  spt.Extended = ExtProperties.GetProperties(oid)
                  Dim ptd As Point3d = prjX.ToLatLon(spt.Location)
                  ' EarthAddPoint gets the handle and xdata in ext, while the structure's
                  ' properties travel in spt.Extended.
                  Me.EarthAddPoint(sb, spt, ptd, ext)

                Case "AeccDbPressurePipe"
                  Dim pip As CivDb.PressurePipe = CType(ent, CivDb.PressurePipe)
                  Dim vtx As List(Of Point3d) = New List(Of Point3d)({pip.StartPoint, pip.EndPoint})
                  Dim vt0 As List(Of Point3d) = prjX.ToLatLon(vtx)
                  ext = ExtProperties.GetProperties(oid)
                  Me.EarthAddPolyline(sb, vt0, SupExtEntity.TrueColor(ent), ext)

                Case "AeccDbSampleLine"
                  Dim linAlls As CivDb.SampleLine = CType(ent, CivDb.SampleLine)
                  Dim vtx1 As List(Of Point3d) = New List(Of Point3d)
                  ' A sample line is drawn through its vertex locations in vertex order.
                  For Each sp As CivDb.SampleLineVertex In linAlls.Vertices
                    vtx1.Add(sp.Location)
                  Next
                  Dim vt1 As List(Of Point3d) = prjX.ToLatLon(vtx1)
                  ext = ExtProperties.GetProperties(oid)
                  Me.EarthAddPolyline(sb, vt1, SupExtEntity.TrueColor(ent), ext)

                Case "AeccDbVAlignment"

                ' Any other class is exported as a polyline through its points, when it has any.
                ' Under a debugger its id and type are printed first, to show which kinds reach
                ' this case.
                Case Else
                  If (Debugger.IsAttached) Then
                    System.Diagnostics.Debug.Print(SupExtObjectId.AsString(oid) & ":" & ent.ToString)
                  End If

                  Dim vtx As List(Of Point3d) = SupExtEntity.Points(ent, -1)
                  If (vtx.Count > 0) Then
                    Dim vt0 As List(Of Point3d) = prjX.ToLatLon(vtx)
                    Me.EarthAddPolyline(sb, vt0, SupExtEntity.TrueColor(ent), ext)
                  End If
              End Select


            Next
            ' Each layer's folder is closed after all of its ids, including ids that wrote
            ' nothing.
            sb.AppendLine(StrDup(2, vbTab) & "</Folder>")

            ActEdt.ProgressBump()
            GenSystem.DoEvents()

          Next
          ActEdt.ProgressStop()
          GenSystem.DoEvents()

          sb.AppendLine(StrDup(1, vbTab) & "</Document>")
          sb.AppendLine("</kml>")

          ' For KMZ, the KML is saved as doc.kml in a new temporary folder and the referenced
          ' images are copied next to it. The folder is then zipped to the output path and
          ' deleted.
          If (Me.KmlZip.Checked) Then
            ' A GUID folder name keeps this export from sharing files with any other.
            Dim tmpDir As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString)
            Directory.CreateDirectory(tmpDir)
            Dim kml As String = tmpDir & "\doc.kml"
            ' Written as UTF-8 without a byte order mark, matching the encoding declared in the
            ' XML header.
            Using sw As New StreamWriter(kml, False, New UTF8Encoding(False))
              sw.Write(sb.ToString) : sw.Close()
            End Using
            ' The copied names are built exactly as the hrefs were, index prefix plus file name,
            ' so each overlay finds its image inside the archive.
            For Each png As String In kmzRefs
              Dim fle As String = kmzRefs.IndexOf(png).ToString & "_" & Path.GetFileName(png)
              File.Copy(png, tmpDir & "\" & fle)
            Next
            GenCompression.CompressZip(tmpDir, dwgOut)
            Directory.Delete(tmpDir, True)
          Else
            Using sw As New StreamWriter(dwgOut, False, New UTF8Encoding(False))
              sw.Write(sb.ToString) : sw.Close()
            End Using
          End If

          ' Opens the written file with the program the shell associates with its extension, and
          ' only if the file exists.
          If (Me.ShoNow.Checked) Then
            If (File.Exists(dwgOut)) Then
              System.Diagnostics.Process.Start(dwgOut)
            End If
          End If

        End Using
      End Using

      Finally
      ' Runs even when the export throws, so the tab control is enabled again while the exception
      ' still propagates.
      TabCon.Enabled = True
      GenSystem.DoEvents()
      End Try
    Else
      MsgBox("Output file is blank!", vbExclamation, Me.Text)
    End If
    ' The elapsed seconds are echoed only when a debugger is attached.
    If (Debugger.IsAttached) Then ActEdt.EchoString("GEN:" & Now.Subtract(t0).TotalSeconds.ToString("0.000000"), True)
  End Sub

End Class
