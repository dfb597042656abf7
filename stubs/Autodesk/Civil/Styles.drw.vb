' Stand-in for the host's .NET API (Autodesk.Civil.DatabaseServices.Styles): the contour style's minor interval under the name PlcVolumes reads.
Namespace Autodesk.Civil.DatabaseServices.Styles

    Partial Public Class ContourStyle
        ''' <summary>The minor contour interval (the same value as MinorInterval).</summary>
        Public Property MinorContourInterval As Double
            Get
                Return MinorInterval
            End Get
            Set(value As Double)
                MinorInterval = value
            End Set
        End Property
    End Class

End Namespace
