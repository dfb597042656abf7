' Stand-in for the host's .NET API (Autodesk.Civil.Settings): the drawing's Civil settings the program reads and sets.
Imports Autodesk.Civil.DatabaseServices

Namespace Autodesk.Civil.Settings

    ''' <summary>A setting's value.</summary>
    Public Class [Property](Of T)
        Public Property Value As T
        Friend Sub New(ByVal Value As T)
            Me.Value = Value
        End Sub
    End Class

    Public MustInherit Class SettingsBase
    End Class

    Public Class SettingsRoot
        Private ReadOnly Known As New Dictionary(Of Type, SettingsBase)
        Public ReadOnly Property TagSettings As New SettingsTag()
        Public ReadOnly Property DrawingSettings As New SettingsDrawing()
        Friend Sub New()
        End Sub
        ''' <summary>
        ''' Each settings type is built once on first request, with the starting values fixed in
        ''' this stub, and then reused; Civil 3D instead returns the values stored in the drawing.
        ''' </summary>
        Public Function GetSettings(Of T As {SettingsBase, New})() As T
            Dim S As SettingsBase = Nothing
            If Not Known.TryGetValue(GetType(T), S) Then S = New T() : Known(GetType(T)) = S
            Return CType(S, T)
        End Function
    End Class

    Public Class SettingsTag
        Inherits SettingsBase
        Public ReadOnly Property Renumbering As New SettingsRenumbering()
    End Class

    Public Class SettingsRenumbering
        Public Property LinesStartingNumber As Integer = 1
        Public Property CurvesStartingNumber As Integer = 1
        Public Property Increment As Integer = 1
    End Class

    Public Class SettingsDrawing
        Inherits SettingsBase
        Public ReadOnly Property AmbientSettings As New SettingsAmbient()
    End Class

    Public Class SettingsAmbient
        Inherits SettingsBase
        Public ReadOnly Property Station As New SettingsStation()
        Public Class SettingsStation
            Public ReadOnly Property Precision As New [Property](Of Integer)(2)
            Public ReadOnly Property StationDelimiterPosition As New [Property](Of StationDelimiterPositionType)(StationDelimiterPositionType.TwoDigitLeftOfThePlus)
        End Class
    End Class

    Public Class SettingsCmdAddSurfaceBreaklines
        Inherits SettingsBase
        Public ReadOnly Property DataOptions As New SettingsBreaklineDataOptions()
        Public Class SettingsBreaklineDataOptions
            Public ReadOnly Property MidOrdinateDistance As New [Property](Of Double)(1.0)
            Public ReadOnly Property SupplementingDistance As New [Property](Of Double)(100.0)
            Public ReadOnly Property WeedingDistance As New [Property](Of Double)(15.0)
            Public ReadOnly Property WeedingAngle As New [Property](Of Double)(4 * Math.PI / 180)
        End Class
    End Class

    Public Class SettingsCmdCreatePoints
        Inherits SettingsBase
        Public ReadOnly Property PointIdentity As New SettingsPointIdentity()
        Public Class SettingsPointIdentity
            Public ReadOnly Property NextPointNumber As New [Property](Of UInteger)(1UI)
        End Class
    End Class

End Namespace
