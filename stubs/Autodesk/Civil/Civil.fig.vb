' Stand-in for the host's .NET API (Autodesk.Civil.DatabaseServices): members the figure and Civil-object tools call that the stand-in lacked.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.Civil.DatabaseServices

    Partial Public Class FeatureLine
        ''' <summary>Sets the elevation of the point at the index (PI and elevation points in order).</summary>
        Public Sub SetPointElevation(ByVal Index As Integer, ByVal Elevation As Double)
            Pts(Index) = New Point3d(Pts(Index).X, Pts(Index).Y, Elevation)
        End Sub
    End Class

    Partial Public Class GridSurface
        Public Shared Function Create(ByVal Db As Database, ByVal Name As String, ByVal SpacingX As Double, ByVal SpacingY As Double, ByVal Orientation As Double) As ObjectId
            Return AddToModel(Db, New GridSurface() With {.Name = Name, .Sx = SpacingX, .Sy = SpacingY, .Ori = Orientation})
        End Function
    End Class

End Namespace

Namespace Autodesk.Civil.DatabaseServices.Styles

    Partial Public Class LabelStyle
        Public ReadOnly Property Properties As New LabelStyleProperties()
    End Class

    Public Class LabelStyleProperties
        Public ReadOnly Property Label As New LabelStyleLabelProperties()
    End Class

    Public Class LabelStyleLabelProperties
        Public ReadOnly Property DisplayMode As New PropertyEnum(Of LabelContentDisplayModeType)()
    End Class

    Public Class PropertyEnum(Of T)
        Public Property Value As T
    End Class

    Public Enum LabelContentDisplayModeType
        AsComposed = 0
        StackedText = 1
    End Enum

End Namespace
