' Stand-in's own: a new user session for tests — system variables back to their values at the first reset, no scripted dialog, file answer or queued command left over.
Imports Autodesk.AutoCAD.ApplicationServices

Namespace Autodesk.StandIn

    Public NotInheritable Class HostSession

        Private Shared Saved As Dictionary(Of String, Object)

        Public Shared Sub Reset()
            SyncLock Application.SysVars
                If Saved Is Nothing Then
                    Saved = New Dictionary(Of String, Object)(Application.SysVars, StringComparer.OrdinalIgnoreCase)
                Else
                    Application.SysVars.Clear()
                    For Each Kv In Saved
                        Application.SysVars(Kv.Key) = Kv.Value
                    Next
                End If
            End SyncLock
            FormDriver.Clear()
            FormDriver.ClearFileDialogs()
            CommandRunner.ClearPending()
        End Sub

    End Class

End Namespace
