Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Extents2d helpers.
''' </summary>
Public NotInheritable Class SupExtExtents2d

    ''' <summary>
    ''' Grows ExtBox to hold AddPnt.
    ''' </summary>
    Public Shared Sub AddPoint(ByRef ExtBox As Extents2d, ByVal AddPnt As Point2d)
        ' ExtBox is a structure, so it comes ByRef: the growth lands in the caller's box, where a
        ' ByVal copy would grow and be dropped.
        ExtBox.AddPoint(AddPnt)
    End Sub

    ''' <summary>
    ''' Max minus min, so it goes negative when the minimum lies above the maximum.
    ''' </summary>
    Public Shared Function Height(ByVal ExtBox As Extents2d) As Double
        Return ExtBox.MaxPoint.Y - ExtBox.MinPoint.Y
    End Function

    Public Shared Function Width(ByVal ExtBox As Extents2d) As Double
        Return ExtBox.MaxPoint.X - ExtBox.MinPoint.X
    End Function

End Class
