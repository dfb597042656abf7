Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.StandIn

''' <summary>
''' Starts the host stand-in once for the test run: one new drawing and the plug-in loaded as the host loads it.
''' Each test then makes a fresh drawing and hands the input reader the lines a user would type.
''' </summary>
Public NotInheritable Class TestHost
    Private Shared Started As Boolean
    Public Shared ReadOnly Output As New IO.StringWriter()

    Public Shared Function NewDrawing(ParamArray Lines As String()) As Document
        SyncLock Output
            If Not Started Then
                HostIO.Output = Output
                Responder.Settings()
                Host.Host.Program.StartHost(Nothing)
                Host.Host.Program.LoadPlugin(GetType(TorneTix.AppLicense).Assembly.Location)
                Started = True
            End If
        End SyncLock
        Output.GetStringBuilder().Clear()
        ' Each test starts with the host's state as at start (system variables, no scripted dialog left over).
        HostSession.Reset()
        HostIO.Feed(Lines)
        Return Application.DocumentManager.AddDocument(New Database(True, False), "Test.dwg")
    End Function
End Class
