Public Module ShapeSupport

    ''' <summary>
    ''' Values are the shapefile shape type codes, so a member converts to and from its stored
    ''' integer unchanged.
    ''' </summary>
    Public Enum ShapeType
        [Null] = 0
        Point = 1
        Polyline = 3
        Polygon = 5
        PointZ = 11
        PolylineZ = 13
        PolygonZ = 15
        PointM = 21
        PolylineM = 23
        PolygonM = 25
    End Enum

    '   Retrieve shape type as Integer based on the specified class name.

    Public Function TypeByClass(ByVal ClsNam As String) As Integer
        ' Any class name not listed returns 0 (Null); both listed classes return 11, which is
        ' PointZ.
        TypeByClass = 0
        Select Case ClsNam
            Case "AeccDbCogoPoint" : TypeByClass = 11
            Case "AcDbBlockReference" : TypeByClass = 11
        End Select
    End Function

    '   Retrieve shape type as ShapeSupport.ShapeType based on the specified type in Integer format.

    Public Function ShapeIntType(ByVal ShpTyp As Integer) As ShapeSupport.ShapeType
        Select Case ShpTyp
            Case 1 : Return ShapeType.Point
            Case 3 : Return ShapeType.Polyline
            Case 5 : Return ShapeType.Polygon
            Case 11 : Return ShapeType.PointZ
            Case 13 : Return ShapeType.PolylineZ
            Case 15 : Return ShapeType.PolygonZ
            Case 21 : Return ShapeType.PointM
            Case 23 : Return ShapeType.PolylineM
            Case 25 : Return ShapeType.PolygonM
        End Select
        ' Any code outside the listed set, including 0, returns Null instead of raising.
        Return ShapeType.Null
    End Function

End Module
