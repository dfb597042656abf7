' Builds map-overlay text for a list of AutoCAD polylines in one of three formats: KML, Leaflet
' JavaScript or Google Maps JavaScript. The format is chosen by whichever output option on the
' form is checked. For each polyline, the vertices are read through SupExtCurve.Points and
' converted to geographic points by the ProjectX object. They are then written out with the given
' color and the width from the LinWid control. KML wraps all polylines in one Placemark, while the
' two script formats emit one separate polyline object per input polyline.
#Region "Imports"

Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput

#End Region
#Region "Namespace TorneTix.MapPublish"

Partial Public Class MapPublish
    Inherits System.Windows.Forms.Form

#Region "Controls"

#End Region
#Region "Multi Polygon"

    ''' <summary>
    ''' Returns the text fragment for one named entity. If none of the three output options is
    ''' checked, no case matches and an empty string is returned. An empty PlnLst still yields a
    ''' complete KML Placemark with an empty MultiGeometry, but yields nothing for the script
    ''' formats.
    ''' </summary>
    Private Function MultiPoly(ByRef PrjObj As ProjectX,
                               ByVal EntNam As String,
                               ByVal UseCol As Color,
                               ByVal PlnLst As List(Of Autodesk.AutoCAD.DatabaseServices.Polyline)) As String

        '-----Initialize string
        Dim SrcSB As New Text.StringBuilder
        ' Select Case True runs only the first checked option, tested in the order KML, Leaflet,
        ' Google Maps.
        Select Case True
            ' The width is formatted with the invariant culture so the decimal separator is always
            ' a period, whatever the machine's locale.
            Case OutKml.Checked
                '-----Placemark and entity name
                SrcSB.AppendLine(StrDup(3, vbTab) & "<Placemark>")
                ' The name is escaped so characters such as & or < in the entity name cannot break
                ' the XML.
                SrcSB.AppendLine(StrDup(4, vbTab) & "<name>" & System.Security.SecurityElement.Escape(EntNam) & "</name>")
                '-----Multi geometry
                SrcSB.AppendLine(StrDup(4, vbTab) & "<MultiGeometry>")
                '-----Polyline list
                For Each ThsPln As Autodesk.AutoCAD.DatabaseServices.Polyline In PlnLst
                    '-----Points
                    Dim CurLst As List(Of Point3d) = SupExtCurve.Points(ThsPln)
                    ' This branch writes each point with ToStringXY, whereas the Leaflet and
                    ' Google Maps branches write the converted points in YX order.
                    Dim GeoLst As List(Of Point3d) = PrjObj.ToLatLon(CurLst)
                    '-----Output KML
                    SrcSB.AppendLine(StrDup(5, vbTab) & "<LineString>")
                    '-----Coordinates
                    SrcSB.AppendLine(StrDup(6, vbTab) & "<coordinates>")
                    '-----Loop points
                    For K As Integer = 0 To GeoLst.Count - 1
                        ' KML coordinate tuples are separated by whitespace, so each point goes on
                        ' its own line with no comma between points.
                        SrcSB.AppendLine(StrDup(7, vbTab) & SupExtPoint3d.ToStringXY(GeoLst.Item(K), ""))
                    Next K
                    '-----Coordinates end
                    SrcSB.AppendLine(StrDup(6, vbTab) & "</coordinates>")
                    '-----Linestring End
                    SrcSB.AppendLine(StrDup(5, vbTab) & "</LineString>")
                Next
                '-----Multi Geometry end
                SrcSB.AppendLine(StrDup(4, vbTab) & "</MultiGeometry>")
                '-----Style start
                SrcSB.AppendLine(StrDup(4, vbTab) & "<Style>")
                '-----Line style start
                SrcSB.AppendLine(StrDup(5, vbTab) & "<LineStyle>")
                '-----Opacity and color
                SrcSB.AppendLine(StrDup(6, vbTab) & "<color>" & DotNetSupp.GenColor.ToEarthABGR(UseCol) & "</color>")
                '-----Width
                SrcSB.AppendLine(StrDup(6, vbTab) & "<width>" & LinWid.Value.ToString(Globalization.CultureInfo.InvariantCulture) & "</width>")
                '-----Line style end
                SrcSB.AppendLine(StrDup(5, vbTab) & "</LineStyle>")
                '-----Style end
                SrcSB.AppendLine(StrDup(4, vbTab) & "</Style>")
                '-----Placemark end
                SrcSB.AppendLine(StrDup(3, vbTab) & "</Placemark>")

            ' Each polyline becomes its own L.polyline call, added to a script variable named map
            ' that the surrounding page must define.
            Case OutLea.Checked
                '-----Polyline list
                For Each ThsPln As Autodesk.AutoCAD.DatabaseServices.Polyline In PlnLst
                    '-----Points
                    Dim CurLst As List(Of Point3d) = SupExtCurve.Points(ThsPln)
                    Dim GeoLst As List(Of Point3d) = PrjObj.ToLatLon(CurLst)
                    '-----Multi-Poly start
                    SrcSB.AppendLine(StrDup(3, vbTab) & "L.polyline([")
                    '-----Loop points
                    For K As Integer = 0 To GeoLst.Count - 1
                        ' A comma follows every point but the last, so the array literal has no
                        ' trailing comma; with three points, commas follow K=0 and K=1 only.
                        SrcSB.AppendLine(StrDup(4, vbTab) & "[" & SupExtPoint3d.ToStringYX(GeoLst.Item(K)) & "]" & IIf(K < GeoLst.Count - 1, ",", ""))
                    Next K
                    '-----Options start
                    SrcSB.AppendLine(StrDup(4, vbTab) & "],{")
                    '-----Color
                    SrcSB.AppendLine(StrDup(5, vbTab) & "color: '" & DotNetSupp.GenColor.ToJavaRGB(UseCol) & "',")
                    '-----Width
                    SrcSB.AppendLine(StrDup(5, vbTab) & "weight: " & LinWid.Value.ToString(Globalization.CultureInfo.InvariantCulture) & ",")
                    '-----Opacity
                    SrcSB.AppendLine(StrDup(5, vbTab) & "opacity: 1.0")
                    '-----Multi-Poly end
                    SrcSB.AppendLine(StrDup(3, vbTab) & "}).addTo(map);")
                Next

            ' Each polyline becomes a separate google.maps.Polyline that is attached to the script
            ' variable map.
            Case OutGmp.Checked
                '-----Polyline list
                For Each ThsPln As Autodesk.AutoCAD.DatabaseServices.Polyline In PlnLst
                    '-----Points
                    Dim CurLst As List(Of Point3d) = SupExtCurve.Points(ThsPln)
                    Dim GeoLst As List(Of Point3d) = PrjObj.ToLatLon(CurLst)
                    '-----Path start
                    SrcSB.AppendLine(StrDup(4, vbTab) & "var PthObj = new google.maps.Polyline({")
                    SrcSB.AppendLine(StrDup(5, vbTab) & "path: [")
                    '-----Loop points
                    For K As Integer = 0 To GeoLst.Count - 1
                        ' The same last-point test as in the Leaflet branch keeps the path array
                        ' free of a trailing comma.
                        SrcSB.AppendLine(StrDup(6, vbTab) & "new google.maps.LatLng(" & SupExtPoint3d.ToStringYX(GeoLst.Item(K)) & ")" & IIf(K < GeoLst.Count - 1, ",", ""))
                    Next K
                    '-----Path end
                    SrcSB.AppendLine(StrDup(5, vbTab) & "],")
                    '-----Color
                    SrcSB.AppendLine(StrDup(5, vbTab) & "strokeColor: '" & DotNetSupp.GenColor.ToHtmlRGB(UseCol) & "',")
                    '-----Opacity
                    SrcSB.AppendLine(StrDup(5, vbTab) & "strokeOpacity: 1.0,")
                    '-----Width
                    SrcSB.AppendLine(StrDup(5, vbTab) & "strokeWeight: " & LinWid.Value.ToString(Globalization.CultureInfo.InvariantCulture))
                    '-----Path end
                    SrcSB.AppendLine(StrDup(4, vbTab) & "});")
                    ' PthObj is declared again with var for every polyline. Attaching it to the
                    ' map straight away means each line is already shown before the name is
                    ' reused.
                    SrcSB.AppendLine(StrDup(4, vbTab) & "PthObj.setMap(map);")
                Next

        End Select
        '-----Complete
        Return SrcSB.ToString

    End Function

#End Region
#Region "Declarations"

    ''' <summary>
    ''' Pairs a block of overlay text with a minimum and maximum zoom level.
    ''' </summary>
    Private Structure OverlayData

        '-----Overlay Data
        Public OvlStr As String
        Public MinZom As Integer
        Public MaxZom As Integer

    End Structure

#End Region

End Class

#End Region
