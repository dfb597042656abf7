' Helpers that turn KML/XML map data into AutoCAD entities and lookup data. Hex color strings
' become AutoCAD or packed RGB colors. Coordinate text becomes lightweight polylines or DBPoints
' placed on a given layer. LineStyle nodes set a polyline's width and color. HTML table text is
' split into pipe-joined rows. BuildXmlList walks an XML tree and fills the shared _XmlDic with
' prefix-stripped names, skipping names listed in _XmlExc.
Imports System.IO
Imports System.IO.Directory
Imports System.IO.Path
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports System.Xml
Imports Autodesk.Aec.ApplicationServices
Imports Autodesk.Aec.DatabaseServices

Partial Public Class MapFile

    Structure WorldFile
        Public HorSiz As Double
        Public VerRot As Double
        Public HorRot As Double
        Public VerSiz As Double
        Public UlcHor As Double
        Public UlcVer As Double
        Public ValRes As Boolean
        Public LlcPnt As Point3d
        Public UlcPnt As Point3d
        Public UrcPnt As Point3d
        Public LrcPnt As Point3d
    End Structure

    ''' <summary>
    ''' Reads an eight-digit hex string whose byte pairs run alpha, blue, green, red, and returns a
    ''' packed RGB value; any other length returns 0, and non-hex digits make CInt throw.
    ''' </summary>
    Private Function GeiColor(ByVal GeiStr As String) As Long
        ' color-ranges standard definition file colors
        Dim SegCol As Long = 0
        If GeiStr.Length = 8 Then
            Dim CrrVal As String = ""
            Dim AlfVal As Integer = 0
            Dim RedVal As Integer = 0
            Dim GreVal As Integer = 0
            Dim BlaVal As Integer = 0
            CrrVal = GeiStr.ToUpper

            ' Alpha is parsed but never used; for example, "FF0000FF" gives blue 0, green 0 and
            ' red 255.
            AlfVal = CInt("&H" & CrrVal.Substring(0, 2))
            BlaVal = CInt("&H" & CrrVal.Substring(2, 2))
            GreVal = CInt("&H" & CrrVal.Substring(4, 2))
            RedVal = CInt("&H" & CrrVal.Substring(6, 2))
            ' RGB packs red + green*256 + blue*65536, so the example above yields 255.
            SegCol = RGB(RedVal, GreVal, BlaVal)
        End If
        Return SegCol
    End Function

    Private Function Gei2Color(ByVal GeiStr As String) As Autodesk.AutoCAD.Colors.Color
        ' color-ranges standard definition file colors
        Dim SegCol As Autodesk.AutoCAD.Colors.Color = Autodesk.AutoCAD.Colors.Color.FromRgb(0, 0, 0)
        ' Same byte order as GeiColor, but the result is an AutoCAD Color, and black is returned
        ' for any length other than eight.
        If GeiStr.Length = 8 Then
            Dim CrrVal As String = ""
            Dim AlfVal As Integer = 0
            Dim RedVal As Integer = 0
            Dim GreVal As Integer = 0
            Dim BlaVal As Integer = 0
            CrrVal = GeiStr.ToUpper

            AlfVal = CInt("&H" & CrrVal.Substring(0, 2))
            BlaVal = CInt("&H" & CrrVal.Substring(2, 2))
            GreVal = CInt("&H" & CrrVal.Substring(4, 2))
            RedVal = CInt("&H" & CrrVal.Substring(6, 2))
            SegCol = Autodesk.AutoCAD.Colors.Color.FromRgb(CByte(RedVal), CByte(GreVal), CByte(BlaVal))
        End If
        Return SegCol
    End Function

    ' Line String
    Private Function KmlPolyline(ByVal SubNod As XmlNode, ByVal LayOid As ObjectId, ByVal OvrElv As Double, Optional ByVal StyNam As String = "") As Polyline
        Dim PlnObj As Polyline = Nothing
        ' Each child that yields two or more points builds a new polyline that replaces the
        ' previous one, so only the last such child's geometry is returned, or Nothing if none
        ' qualifies.
        For Each ChiNod As XmlNode In SubNod.ChildNodes
            Dim PlnCrd As New List(Of Point3d)
            Select Case ChiNod.LocalName
                Case "coordinates"
                    PlnCrd = PntParseStr(ChiNod.InnerText.Trim, "X,Y,Z")
                ' Assumes a LinearRing child that holds a coordinates element; if either is
                ' missing, the Item lookup returns Nothing and the next line throws.
                Case "outerBoundaryIs", "innerBoundaryIs"
                    Dim LinRng As XmlNode = ChiNod.Item("LinearRing")
                    Dim CooNod As XmlNode = LinRng.Item("coordinates")
                    PlnCrd = PntParseStr(CooNod.InnerText.Trim, "X,Y,Z")
            End Select
            If PlnCrd.Count > 1 Then
                PlnObj = New Polyline(PlnCrd.Count)
                PlnObj.SetDatabaseDefaults()
                For i = 0 To PlnCrd.Count - 1
                    Dim PntFrO As Point3d = PlnCrd.Item(i)
                    ' Z values are dropped per vertex; the whole polyline gets a single elevation
                    ' below.
                    PlnObj.AddVertexAt(i, New Point2d(PntFrO.X, PntFrO.Y), 0.0, 0.0, 0.0)
                Next
                ' Passing Double.MinValue keeps the first point's Z; any larger value overrides
                ' it, e.g. OvrElv 5 puts every vertex at 5.
                PlnObj.Elevation = IIf(OvrElv > Double.MinValue, OvrElv, PlnCrd(0).Z)
                PlnObj.Plinegen = True
                PlnObj.LayerId = LayOid
                ' Color index 256 is ByLayer, so the entity shows the color of LayOid's layer.
                PlnObj.ColorIndex = 256
            End If
        Next
        Return PlnObj
    End Function

    Private Sub KmlPolyStyle(ByRef PlnObj As Polyline, ByVal StyNod As XmlNode, ByVal InsUni As Integer)
        For Each SubNod As XmlNode In StyNod.ChildNodes
            Select Case SubNod.LocalName.ToUpper
                Case "LINESTYLE"
                    For Each NamNod As XmlNode In SubNod.ChildNodes
                        Select Case NamNod.LocalName.ToUpper
                            Case "WIDTH"
                                ' Scales the width by the drawing's insertion units: feet x1,
                                ' meters x0.3 (width 2 gives 0.6), yards /3; any other unit leaves
                                ' the width unchanged.
                                Select Case InsUni
                                    Case Autodesk.AutoCAD.DatabaseServices.UnitsValue.Feet
                                        PlnObj.ConstantWidth = (Val(NamNod.InnerText) * 1.0)
                                    Case Autodesk.AutoCAD.DatabaseServices.UnitsValue.Meters
                                        PlnObj.ConstantWidth = (Val(NamNod.InnerText) * 0.3)
                                    Case Autodesk.AutoCAD.DatabaseServices.UnitsValue.Yards
                                        PlnObj.ConstantWidth = (Val(NamNod.InnerText) / 3.0)
                                End Select
                            Case "COLOR"
                                PlnObj.Color = Gei2Color(NamNod.InnerText)
                        End Select
                    Next
            End Select
        Next
    End Sub
    Private Function KmlPoint(ByVal SubNod As XmlNode, ByVal LayOid As ObjectId) As DBPoint
        Dim PosNod As XmlElement = SubNod.Item("coordinates")
        Dim CooPar As String = PosNod.InnerText.Trim
        ' Values are split on commas as X,Y[,Z]; with only two values, Z stays 0.
        Dim CooLst As New List(Of String)(CooPar.Split(","c))
        Dim XCoo As Double = CDbl(CooLst(0))
        Dim YCoo As Double = CDbl(CooLst(1))
        Dim ZCoo As Double
        If CooLst.Count > 2 Then
            ZCoo = CDbl(CooLst(2))
        End If
        Dim TxTPnt As Point3d = New Point3d(XCoo, YCoo, ZCoo)
        Dim PntObj As New DBPoint(TxTPnt)
        PntObj.SetDatabaseDefaults()
        PntObj.LayerId = LayOid
        PntObj.ColorIndex = 256
        Return PntObj
    End Function

    Private Function KmlTable(ByVal PrcStr As String) As List(Of String)
        Dim TblLst As New List(Of String)
        Dim RowStr As String = ""
        Dim TagStr As String = ""
        Dim TagPos As Integer = 0
        Dim EndPos As Integer = 0

        ' Scans from tag to tag; TagStr keeps the last tag seen, so the text before each "<" is
        ' judged by the tag that came before it.
        Do While TagPos > -1
            TagPos = PrcStr.IndexOf("<", TagPos)
            If TagPos > -1 Then
                ' Only non-empty text is taken, and only when the preceding tag is exactly "<td>",
                ' so a cell tag with attributes is skipped.
                If TagPos > EndPos + 1 Then
                    If TagStr = "<td>" Then
                        RowStr &= IIf(DotNetSupp.GenStrings.IsValid(RowStr), "|", "") & PrcStr.Substring(EndPos + 1, TagPos - EndPos - 1)
                    End If
                End If
                ' A row is stored when the next tag after "</tr>" is reached, so
                ' "<tr><td>a</td><td>b</td></tr></table>" gives "a|b", but a row with no tag after
                ' its "</tr>" is not stored.
                If TagStr = "</tr>" Then
                    TblLst.Add(RowStr)
                    RowStr = ""
                End If
                EndPos = PrcStr.IndexOf(">", TagPos)
                TagStr = PrcStr.Substring(TagPos, EndPos - TagPos + 1)
                TagPos = EndPos
            End If
        Loop
        Return TblLst
    End Function

    Public Sub BuildXmlList(ByVal CurNod As XmlNode)
        If TypeOf CurNod Is XmlElement Then
            If CurNod.Value IsNot Nothing Then
                ' The exclusion test uses the raw, still-prefixed name, while the stored key is
                ' stripped.
                If _XmlExc.Contains(CurNod.Name) = False Then
                    _XmlDic.Add(StripPrefix(CurNod.Name), StripPrefix(CurNod.Value.ToString))
                End If
            End If
            If CurNod.Attributes IsNot Nothing Then
                For Each AttNod As XmlNode In CurNod.Attributes
                    If _XmlExc.Contains(AttNod.Name) = False Then
                        ' Attribute keys take the form element_attribute, e.g. Placemark_id, and
                        ' the first value for a key is kept.
                        Dim AttStr As String = StripPrefix(CurNod.Name) & "_" & StripPrefix(AttNod.Name)
                        If _XmlDic.ContainsKey(AttStr) = False Then
                            _XmlDic.Add(AttStr, StripPrefix(AttNod.Value.ToString))
                        End If
                    End If
                Next
            End If
            ' Recurses into the first child and then, below, the next sibling, so stack depth grows
            ' with nesting and with the number of siblings.
            If CurNod.HasChildNodes Then
                BuildXmlList(CurNod.FirstChild)
            End If
        ElseIf TypeOf CurNod Is XmlText Then
            ' Text is keyed by its grandparent and parent names, so
            ' <Point><coordinates>1,2</coordinates></Point> stores Point_coordinates = 1,2,
            ' keeping the first value.
            Dim ParNam As String = StripPrefix(CurNod.ParentNode.ParentNode.Name)
            Dim CneNam As String = StripPrefix(CurNod.ParentNode.Name)
            Dim XmlNam As String = ParNam & "_" & CneNam
            ' Any key that contains LinearRing is skipped, so polygon ring coordinates never enter
            ' the dictionary.
            If XmlNam.Contains("LinearRing") Then
            Else
                If _XmlDic.ContainsKey(XmlNam) = False Then
                    _XmlDic.Add(XmlNam, CurNod.InnerText)
                End If
            End If
        ElseIf TypeOf CurNod Is XmlComment Then
            Dim XmlDum As Integer = 0
        End If
        ' Nodes of types not handled above are skipped, but their siblings are still visited.
        If CurNod.NextSibling IsNot Nothing Then
            BuildXmlList(CurNod.NextSibling)
        End If

    End Sub

    ''' <summary>
    ''' Cuts up to the colon only when exactly one colon occurs. Attribute values pass through too, so
    ''' "12:30" becomes "30"; element text does not.
    ''' </summary>
    Private Function StripPrefix(ByVal ChkStr As String) As String
        ' Reduce <gml:pos> to pos
        Dim NamStr As String = ChkStr
        ' "gml:pos" becomes "pos", while "a:b:c" has two colons and is returned whole.
        If DotNetSupp.GenStrings.CharOccurs(NamStr, ":") = 1 Then
            Dim SepPos As Integer = NamStr.IndexOf(":")
            If SepPos > -1 Then
                NamStr = NamStr.Substring(SepPos + 1)
            End If
        End If
        Return NamStr
    End Function

End Class
