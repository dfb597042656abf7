' Stand-in for the host's .NET API (Autodesk.Civil): enums and exceptions of the Civil 3D namespace.
Namespace Autodesk.Civil

    Public Enum FeatureLinePointType
        PIPoint = 1
        ElevationPoint = 2
        AllPoints = 3
    End Enum

    Public Enum SurfaceBoundaryType
        Outer = 0
        Hide = 1
        Show = 2
        DataClip = 3
    End Enum

    Public Enum SurfaceExtractionSettingsType
        Plan = 0
        Model = 1
    End Enum

    Public Class CivilException
        Inherits System.Exception
        Public Sub New()
            MyBase.New("Civil exception")
        End Sub
        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
    End Class

    ''' <summary>Thrown where a location lies off the object (outside a surface, beyond an alignment).</summary>
    Public Class PointNotOnEntityException
        Inherits System.ArgumentException
        Public Sub New()
            MyBase.New("Point not on entity")
        End Sub
        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
    End Class

End Namespace
