Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Extents2d helpers.
''' </summary>
Public Module SupExtExtents2d

    ''' <summary>
    ''' Grows ExtBox to hold AddPnt.
    ''' </summary>
    Public Sub AddPoint(ByRef ExtBox As Extents2d, ByVal AddPnt As Point2d)
        ExtBox.AddPoint(AddPnt)
    End Sub

    Public Function Height(ByVal ExtBox As Extents2d) As Double
        Return ExtBox.MaxPoint.Y - ExtBox.MinPoint.Y
    End Function

    Public Function Width(ByVal ExtBox As Extents2d) As Double
        Return ExtBox.MaxPoint.X - ExtBox.MinPoint.X
    End Function

End Module
