Imports System.Collections.Generic
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

''' <summary>
''' Provides support for fetching point data from xml.
''' </summary>
Public Module SupExtXmlFile

    ''' <summary>
    ''' Returns the collection of points from the nodes inner text.
    ''' </summary>
    ''' <param name="ChkNod">Node containing the coordinates</param>
    ''' <returns></returns>
    Public Function Coordinates(ChkNod As Xml.XmlNode) As List(Of Point3d)
        Coordinates = New List(Of Point3d)

        ' Spaces become commas, so space- and comma-separated text both split into one token
        ' per ordinate, read in X, Y and optional Z order.
        Dim VtxTxt As New List(Of String)(ChkNod.InnerText.Replace(" ", ",").Split(New Char() {","c}, System.StringSplitOptions.RemoveEmptyEntries))
        ' The srsDimension attribute is matched without regard to case and defaults to 2 when
        ' missing. Any value other than 2 or 3 returns an empty list.
        Dim DimLen As Integer = DotNetSupp.GenStrings.ToInteger(TryFetch(ChkNod.Attributes, "srsDimension", "2"))
        If DimLen = 2 Then
            ' A trailing token that does not complete a pair is skipped; for example, five
            ' tokens give two points.
            For Indx As Integer = 0 To VtxTxt.Count - 2 Step 2
                Dim PntX As Double = DotNetSupp.GenStrings.ToDouble(VtxTxt(Indx + 0))
                Dim PntY As Double = DotNetSupp.GenStrings.ToDouble(VtxTxt(Indx + 1))
                Coordinates.Add(New Point3d(PntX, PntY, 0))
            Next Indx
        ElseIf DimLen = 3 Then
            For Indx As Integer = 0 To VtxTxt.Count - 3 Step 3
                Dim PntX As Double = DotNetSupp.GenStrings.ToDouble(VtxTxt(Indx + 0))
                Dim PntY As Double = DotNetSupp.GenStrings.ToDouble(VtxTxt(Indx + 1))
                Dim PntZ As Double = DotNetSupp.GenStrings.ToDouble(VtxTxt(Indx + 2))
                Coordinates.Add(New Point3d(PntX, PntY, PntZ))
            Next Indx
        End If
    End Function

    ''' <summary>
    ''' Checks if the nodes list of attributes contains the given attribute
    ''' </summary>
    ''' <param name="AttCol"></param>
    ''' <param name="FndNam">The name of the attribute to look for.</param>
    ''' <returns>True is found</returns>
    Public Function Contains(AttCol As System.Xml.XmlAttributeCollection, FndNam As String) As Boolean
        Contains = False
        For Each CurAtt As Xml.XmlAttribute In AttCol
            ' Names are compared upper-cased, so matching ignores case.
            If CurAtt.Name.ToUpper = FndNam.ToUpper Then Contains = True : Exit For
        Next
    End Function

    ''' <summary>
    ''' Return the named nodes attribute value.
    ''' </summary>
    ''' <param name="AttCol"></param>
    ''' <param name="FndNam">The node to look for</param>
    ''' <param name="DefStr">The default value if the node isn't found</param>
    ''' <returns>The nodes value</returns>
    Public Function TryFetch(AttCol As System.Xml.XmlAttributeCollection, FndNam As String, Optional DefStr As String = "") As String
        ' Returned unchanged when no attribute name matches; the first match wins.
        Dim RetVal As String = DefStr
        For Each CurAtt As Xml.XmlAttribute In AttCol
            If CurAtt.Name.ToUpper = FndNam.ToUpper Then RetVal = CurAtt.Value : Exit For
        Next
        Return RetVal
    End Function

End Module
