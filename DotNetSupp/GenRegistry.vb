Imports Microsoft.Win32

Namespace DotNetSupp

    ''' <summary>
    ''' Program settings kept in the current user's registry (under Mono, its file-based registry):
    ''' HKCU\Software\App\Section, one value per key.
    ''' </summary>
    Public Module GenRegistry

        ''' <summary>
        ''' The stored value, or DefVal when the key or the value is absent.
        ''' </summary>
        Public Function RegGetValue(ByVal AppNam As String, ByVal SecNam As String, ByVal KeyNam As String, Optional ByVal DefVal As Object = Nothing) As Object
            Try
                Using Key As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\" & AppNam & "\" & SecNam)
                    If Key Is Nothing Then Return DefVal
                    Dim Val As Object = Key.GetValue(KeyNam, Nothing)
                    If Val Is Nothing Then Return DefVal
                    Return Val
                End Using
            Catch
                Return DefVal
            End Try
        End Function

        Public Sub RegPutValue(ByVal AppNam As String, ByVal SecNam As String, ByVal KeyNam As String, ByVal KeyVal As Object)
            Using Key As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\" & AppNam & "\" & SecNam)
                Key.SetValue(KeyNam, If(KeyVal Is Nothing, "", CStr(KeyVal)))
            End Using
        End Sub

    End Module

End Namespace
