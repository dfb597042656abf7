' Stand-in for the host's .NET API (Autodesk.AutoCAD.DatabaseServices): the geographic position marker (POSITIONMARKER).
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.DatabaseServices

    <Runtime.DxfName("POSITIONMARKER")>
    Public Class GeoPositionMarker
        Inherits Entity
        Public Property Position As Point3d
        Public Property Radius As Double = 1.0
        Public Property LandingGap As Double
        Public Property Notes As String = ""
        Public Property Text As String = ""
        Private MTxt As MText

        Public Sub New()
        End Sub

        ''' <summary>The label: setting it takes its text; reading it gives the label with the marker's current text.</summary>
        <NoFile>
        Public Property MText As MText
            Get
                If MTxt Is Nothing Then MTxt = New MText()
                MTxt.Contents = Text
                Return MTxt
            End Get
            Set(ByVal Value As MText)
                MTxt = Value
                Text = If(Value Is Nothing, "", Value.Contents)
            End Set
        End Property

        ''' <summary>Longitude, latitude and elevation of the position in the drawing's coordinate system (CGEOCS); the position itself where the drawing has none.</summary>
        Public ReadOnly Property GeoPosition As Point3d
            Get
                Dim DwgSys As String = Convert.ToString(ApplicationServices.Application.GetSystemVariable("CGEOCS"))
                If String.IsNullOrEmpty(DwgSys) Then Return Position
                Return GeoCoordinateTransformer.TransformPoint(DwgSys, "LL84", Position)
            End Get
        End Property

        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            Position = Position.TransformBy(Transform)
        End Sub

        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return {Position + New Vector3d(-Radius, -Radius, 0), Position + New Vector3d(Radius, Radius, 0)}
        End Function
    End Class

End Namespace
