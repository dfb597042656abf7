' Stand-in for what an installed host has on its machine from the start: the Civil add-on's release in the host's
' machine registry key with its ActiveX application, and the routing that sends the web services' addresses to the
' responders named in the settings TORNETIX_WEBELEV and TORNETIX_SYMLIB (environment values read at start).
Imports System.Net
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Interop

Namespace Host

    Public Module Installed

        ''' <summary>Civil 3D 2024: the add-on release beside the stand-in's AutoCAD R24.3.</summary>
        Public Const CivilRelease As String = "13.6.0.0"

        ' The services' addresses, by the setting that names their responder.
        Private ReadOnly Routes As New Dictionary(Of String, String()) From {
            {"TORNETIX_WEBELEV", {"http://dev.virtualearth.net/", "https://maps.googleapis.com/", "http://nationalmap.gov/", "http://s3.amazonaws.com/"}},
            {"TORNETIX_SYMLIB", {"https://www.symbol-library.example/", "http://www.symbol-library.example/"}}}

        ''' <summary>Writes the Civil release, registers its ActiveX application and routes the services whose setting is set.</summary>
        Public Sub Setup()
            Using Key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(HostApplicationServices.Current.MachineRegistryProductRootKey)
                Key.SetValue("Release", CivilRelease)
            End Using
            Dim Ver() As String = CivilRelease.Split("."c)
            AcadApplication.InterfaceObjects("AeccXUiLand.AeccApplication." & Ver(0) & "." & Ver(1)) = Function() New Autodesk.AECC.Interop.UiLand.AeccApplication
            For Each Route As KeyValuePair(Of String, String()) In Routes
                Dim Adr As String = Environment.GetEnvironmentVariable(Route.Key)
                If String.IsNullOrEmpty(Adr) Then Continue For
                For Each Prefix As String In Route.Value
                    WebRequest.RegisterPrefix(Prefix, New ServiceRoute(New Uri(Adr)))
                Next
            Next
        End Sub

    End Module

    ''' <summary>Makes the request for a service's address to the responder's address instead, same path and query.</summary>
    Public Class ServiceRoute
        Implements IWebRequestCreate
        Private ReadOnly Target As Uri

        Public Sub New(ByVal Target As Uri)
            Me.Target = Target
        End Sub

        Public Function Create(ByVal Address As Uri) As WebRequest Implements IWebRequestCreate.Create
            Return WebRequest.CreateDefault(New Uri(Target, Address.PathAndQuery))
        End Function
    End Class

End Namespace
