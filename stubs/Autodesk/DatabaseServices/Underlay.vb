' Stand-in for the host's .NET API (Autodesk.AutoCAD.DatabaseServices): underlay references (a PDF placed in the drawing).
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.DatabaseServices

    ''' <summary>An underlay placed at Position, its size a scale of the source's own.</summary>
    Public MustInherit Class UnderlayReference
        Inherits Entity
        Public Property Position As Point3d
        ''' <summary>Stand-in's own: the scale the placements so far have given it.</summary>
        Friend Property Scale As Double = 1.0

        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            Dim Ux As Vector3d = Vector3d.XAxis.TransformBy(Transform)
            Position = Position.TransformBy(Transform)
            Scale *= Ux.Length
        End Sub

        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return {Position}
        End Function
    End Class

    <Runtime.DxfName("PDFUNDERLAY")>
    Public Class PdfReference
        Inherits UnderlayReference
        Public Sub New()
        End Sub
    End Class

End Namespace
