' Stand-in for the host's .NET API (Autodesk.AutoCAD.DatabaseServices): the position marker entity.
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.DatabaseServices

    ''' <summary>A marked point with a circle, its label (an MText) and notes.</summary>
    <Runtime.DxfName("POSITIONMARKER")>
    Public Class GeoPositionMarker
        Inherits Entity
        Public Property Position As Point3d
        Public Property Radius As Double = 1.0
        Public Property LandingGap As Double
        Public Property Notes As String = ""
        Public Property MText As MText
        Private GeoPnt As Point3d?
        Private TxtStr As String = ""

        Public Sub New()
        End Sub

        ''' <summary>The label's text: the MText's contents where one is set.</summary>
        Public Property Text As String
            Get
                If MText IsNot Nothing Then Return MText.Contents
                Return TxtStr
            End Get
            Set(ByVal Value As String)
                TxtStr = Value
                If MText IsNot Nothing Then MText.Contents = Value
            End Set
        End Property

        ''' <summary>The geographic position; without geographic data in the drawing it is the drawing position.</summary>
        Public Property GeoPosition As Point3d
            Get
                Return If(GeoPnt, Position)
            End Get
            Set(ByVal Value As Point3d)
                GeoPnt = Value
            End Set
        End Property

        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            Position = Position.TransformBy(Transform)
            If GeoPnt.HasValue Then GeoPnt = GeoPnt.Value.TransformBy(Transform)
            If MText IsNot Nothing Then MText.TransformBy(Transform)
        End Sub

        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return {Position}
        End Function
    End Class

End Namespace
