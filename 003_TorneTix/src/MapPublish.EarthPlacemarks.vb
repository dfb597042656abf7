' Builds KML text for Google Earth: survey points become pushpin placemarks with an HTML popup of
' grid and geographic values, and outlines become polygon or line placemarks with colours and
' widths taken from the form. Each Earth method appends exactly one complete Placemark to the
' caller's StringBuilder at a fixed tab depth, so the caller has to write the enclosing KML
' elements before and after. Output depends on the form's state at call time: KmlPrp, ColAdj,
' LinWid and the GeoFno, GeoFal and GeoFda options are all read here. Coordinates must already be
' geographic when passed in.
Imports System.Drawing
Imports System.Math
Imports System.IO.Compression
Imports System.Text
Imports System.Xml.Serialization
Imports System.Globalization.CultureInfo
Imports DotNetSupp
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Class MapPublish
    Inherits System.Windows.Forms.Form

#Region "Google Earth KML"

    ''' <summary>
    ''' Picks a fill colour from the option buttons, checked in order GeoFno, GeoFal, GeoFda. GeoFal
    ''' yields black with alpha PerFil*255, so PerFil 0.5 gives CInt(127.5) = 128, i.e.
    ''' ARGB(128,0,0,0). GeoFda reads the entry under PrpKey as "A,R,G,B", so "128,255,0,0" gives
    ''' half-transparent red. Any other part count, or a missing key, returns Color.Empty.
    ''' </summary>
    Private Function DictionaryColor(PrpDic As Dictionary(Of String, String), PrpKey As String, Optional PerFil As Single = 1) As Drawing.Color
        Dim DwgClr As Drawing.Color = Color.Empty, DicStr As String, DicLst As List(Of String)
        If Me.GeoFno.Checked Then Return DwgClr ' ---Do not include fill color---
        ' The RGB parts come from Color.Empty, so they are zero. A PerFil outside 0 to 1 gives an
        ' alpha outside 0 to 255, which makes FromArgb throw.
        If Me.GeoFal.Checked Then Return Color.FromArgb(CInt(PerFil * 255), DwgClr.R, DwgClr.G, DwgClr.B) ' ---Automatic fill color---
        If Not Me.GeoFda.Checked Then Return DwgClr ' ---Neither option selected---
        If Not PrpDic.ContainsKey(PrpKey) Then Return DwgClr

        DicStr = PrpDic.Item(PrpKey)
        DicLst = New List(Of String)(DicStr.Split(CChar(",")))
        ' CInt throws on a non-numeric part, and FromArgb throws on any value outside 0 to 255.
        If DicLst.Count = 4 Then Return Color.FromArgb(CInt(DicLst.Item(0)), CInt(DicLst.Item(1)), CInt(DicLst.Item(2)), CInt(DicLst.Item(3)))

        Return DwgClr
    End Function

    ''' <summary>
    ''' The name is XML-escaped because it sits in plain KML. The table sits inside CDATA, so its
    ''' HTML tags are passed through literally for the balloon.
    ''' </summary>
    Private Sub EarthAddPoint(ByRef StrBld As StringBuilder, SvyPnt As SurveyPoint, GeoPnt As Point3d, PrpDic As Dictionary(Of String, String))
        StrBld.AppendLine(StrDup(3, vbTab) & "<Placemark>")
        StrBld.AppendLine(StrDup(4, vbTab) & "<name>" & System.Security.SecurityElement.Escape(SvyPnt.Point) & "</name>")
        StrBld.Append(StrDup(4, vbTab) & "<description><![CDATA[<table>")
        StrBld.Append("<tr><td align='right'>Point:</td><td><b>" & SvyPnt.Point & "</b></td></tr>")
        StrBld.Append("<tr><td align='right'>Northing:</td><td><b>" & SvyPnt.Location.Y.ToString & "</b></td></tr>")
        StrBld.Append("<tr><td align='right'>Easting:</td><td><b>" & SvyPnt.Location.X.ToString & "</b></td></tr>")
        StrBld.Append("<tr><td align='right'>Elevation:</td><td><b>" & SvyPnt.Location.Z.ToString & "</b></td></tr>")
        StrBld.Append("<tr><td align='right'>Description:</td><td><b>" & SvyPnt.RawDescription & "</b></td></tr>")
        ' ---Convert point coordinates to a Google Earth friendly string---
        StrBld.Append("<tr><td><hr></td><td><hr></td></tr>")
        ' Labels the geographic rows with the drawing's coordinate system code held in DwgCod.
        StrBld.Append("<tr><td align='right'>System:</td><td><b>" & DwgCod & "</b></td></tr>")
        ' The hemisphere letter comes from the sign, so a value of exactly zero is labelled S (or
        ' W below). The degree sign is written as an HTML entity for the balloon.
        StrBld.Append("<tr><td align='right'>Latitude:</td><td><b>" & DotNetSupp.GenFormat.FmtDmsAng(GeoPnt.Y, 2).Replace("°", "&#176;") & IIf(GeoPnt.Y > 0, " N", " S") & "</b></td></tr>")
        StrBld.Append("<tr><td align='right'>Longitude:</td><td><b>" & DotNetSupp.GenFormat.FmtDmsAng(GeoPnt.X, 2).Replace("°", "&#176;") & IIf(GeoPnt.X > 0, " E", " W") & "</b></td></tr>")

        StrBld.Append("<tr><td><hr></td><td><hr></td></tr>")
        For Each DicKvp As KeyValuePair(Of String, String) In SvyPnt.Extended
            ' In keys, & becomes "-"; in values, it is entity-encoded so the HTML still shows an
            ' ampersand.
            StrBld.Append("<tr><td align='right'>" & DicKvp.Key.Replace("&", "-") & ":</td><td><b>" & DicKvp.Value.Replace("&", "&amp;") & "</b></td></tr>")
        Next
        StrBld.Append("</table>]]></description>" & vbCrLf)
        StrBld.AppendLine(StrDup(4, vbTab) & "<styleUrl>")
        ' Refers to a shared style by id, which the enclosing KML document has to define.
        StrBld.AppendLine(StrDup(5, vbTab) & "#m_ylw-pushpin")
        StrBld.AppendLine(StrDup(4, vbTab) & "</styleUrl>")
        StrBld.AppendLine(StrDup(4, vbTab) & "<Point>")
        StrBld.AppendLine(StrDup(5, vbTab) & "<coordinates>")
        StrBld.AppendLine(StrDup(6, vbTab) & SupExtPoint3d.ToStringXY(GeoPnt, ""))
        StrBld.AppendLine(StrDup(5, vbTab) & "</coordinates>")
        StrBld.AppendLine(StrDup(4, vbTab) & "</Point>")
        StrBld.AppendLine(StrDup(3, vbTab) & "</Placemark>")
    End Sub

    ''' <summary>
    ''' ColDat.Item1 styles the outline and Item2 the fill. With KmlPrp checked, PrpDic must contain
    ''' "Name", or the Item lookup throws.
    ''' </summary>
    Private Sub EarthAddPolygon(ByRef StrBld As StringBuilder, GeoPts As List(Of Point3d), ColDat As DotNetSupp.GenColor.ColorPair, PrpDic As Dictionary(Of String, String))
        Dim RecIdx As Integer
        StrBld.AppendLine(StrDup(3, vbTab) & "<Placemark>")

        If Me.KmlPrp.Checked Then
            StrBld.AppendLine(StrDup(4, vbTab) & "<name>" & System.Security.SecurityElement.Escape(PrpDic.Item("Name")) & "</name>")
            StrBld.Append(StrDup(4, vbTab) & "<description><![CDATA[<table>")
            For Each DicKvp As KeyValuePair(Of String, String) In PrpDic
                ' & in values is replaced with "+", while keys are written unchanged.
                StrBld.Append("<tr><td align='right' valign='top'>" & DicKvp.Key & ":</td><td><b>" & DicKvp.Value.Replace("&", "+") & "</b></td></tr>")
            Next
            StrBld.AppendLine("</table>]]></description>")
        End If

        StrBld.AppendLine(StrDup(4, vbTab) & "<Polygon>")
        StrBld.AppendLine(StrDup(5, vbTab) & "<outerBoundaryIs>")
        StrBld.AppendLine(StrDup(6, vbTab) & "<LinearRing>")
        StrBld.AppendLine(StrDup(7, vbTab) & "<coordinates>")
        ' Points are written in list order without closing the ring, so a closed boundary depends
        ' on the caller repeating the first point at the end.
        For RecIdx = 0 To GeoPts.Count - 1
            StrBld.AppendLine(StrDup(8, vbTab) & SupExtPoint3d.ToStringXY(GeoPts.Item(RecIdx), ""))
        Next
        StrBld.AppendLine(StrDup(7, vbTab) & "</coordinates>")
        StrBld.AppendLine(StrDup(6, vbTab) & "</LinearRing>")
        StrBld.AppendLine(StrDup(5, vbTab) & "</outerBoundaryIs>")
        StrBld.AppendLine(StrDup(4, vbTab) & "</Polygon>")

        StrBld.AppendLine(StrDup(4, vbTab) & "<Style>")
        StrBld.AppendLine(StrDup(5, vbTab) & "<LineStyle>")
        ' The colour is first shifted by the ColAdj amount, then written in KML's aabbggrr hex
        ' order.
        StrBld.AppendLine(StrDup(6, vbTab) & "<color>" & GenColor.ToEarthABGR(GenColor.Adjust(ColDat.Item1, CSng(ColAdj.Value))) & "</color>")
        ' InvariantCulture keeps a period as the decimal separator under every locale, so 1.5
        ' never becomes 1,5.
        StrBld.AppendLine(StrDup(6, vbTab) & "<width>" & LinWid.Value.ToString(InvariantCulture) & "</width>")
        StrBld.AppendLine(StrDup(5, vbTab) & "</LineStyle>")
        StrBld.AppendLine(StrDup(5, vbTab) & "<PolyStyle>")
        StrBld.AppendLine(StrDup(6, vbTab) & "<color>" & GenColor.ToEarthABGR(GenColor.Adjust(ColDat.Item2, CSng(ColAdj.Value))) & "</color>")
        ' An empty fill colour turns filling off, so only the outline shows; the color element
        ' above is still written.
        If ColDat.Item2.IsEmpty Then StrBld.AppendLine(StrDup(6, vbTab) & "<fill>0</fill>")
        StrBld.AppendLine(StrDup(5, vbTab) & "</PolyStyle>")
        StrBld.AppendLine(StrDup(4, vbTab) & "</Style>")
        StrBld.AppendLine(StrDup(3, vbTab) & "</Placemark>")
    End Sub

    ''' <summary>
    ''' Same layout as the polygon, but uses a LineString with only a line style. Here keys are
    ''' entity-encoded and &amp; in values becomes "+".
    ''' </summary>
    Private Sub EarthAddPolyline(ByRef StrBld As StringBuilder, GeoPts As List(Of Point3d), DrwCol As Drawing.Color, PrpDic As Dictionary(Of String, String))
        Dim RecIdx As Integer
        StrBld.AppendLine(StrDup(3, vbTab) & "<Placemark>")

        If Me.KmlPrp.Checked Then
            StrBld.AppendLine(StrDup(4, vbTab) & "<name>" & System.Security.SecurityElement.Escape(PrpDic.Item("Name")) & "</name>")
            StrBld.AppendLine(StrDup(4, vbTab) & "<description><![CDATA[<table>")
            For Each DicKvp As KeyValuePair(Of String, String) In PrpDic
                StrBld.Append("<tr><td align='right' valign='top'>" & DicKvp.Key.Replace("&", "&amp;") & ":</td><td><b>" & DicKvp.Value.Replace("&", "+") & "</b></td></tr>")
            Next
            StrBld.AppendLine("</table>]]></description>")
        End If

        StrBld.AppendLine(StrDup(4, vbTab) & "<LineString>")
        StrBld.AppendLine(StrDup(5, vbTab) & "<coordinates>")
        For RecIdx = 0 To GeoPts.Count - 1
            StrBld.AppendLine(StrDup(6, vbTab) & SupExtPoint3d.ToStringXY(GeoPts.Item(RecIdx), ""))
        Next
        StrBld.AppendLine(StrDup(5, vbTab) & "</coordinates>")
        StrBld.AppendLine(StrDup(4, vbTab) & "</LineString>")
        StrBld.AppendLine(StrDup(4, vbTab) & "<Style>")
        StrBld.AppendLine(StrDup(5, vbTab) & "<LineStyle>")
        ' Uses the single drawing colour, shifted by ColAdj, since a line has no fill.
        StrBld.AppendLine(StrDup(6, vbTab) & "<color>" & GenColor.ToEarthABGR(GenColor.Adjust(DrwCol, CSng(ColAdj.Value))) & "</color>")
        StrBld.AppendLine(StrDup(6, vbTab) & "<width>" & LinWid.Value.ToString(InvariantCulture) & "</width>")
        StrBld.AppendLine(StrDup(5, vbTab) & "</LineStyle>")
        StrBld.AppendLine(StrDup(4, vbTab) & "</Style>")
        StrBld.AppendLine(StrDup(3, vbTab) & "</Placemark>")
    End Sub

#End Region

End Class
