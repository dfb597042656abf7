' Stand-in for the symbol library server the symbol manager (GenSymMan) downloads its sample library from:
' a small HTTP responder on 127.0.0.1 that serves a zip of a local folder, and the redirect that sends the
' library's address to the address in the setting.
Imports System.IO
Imports System.IO.Compression
Imports System.Net

Namespace SymbolLibrary

    ' Serves the sample library (/patches/symbols.zip): the symbol folder handed in by whoever starts it, zipped with its sub-folders.
    Public Class SymbolServer
        Implements IDisposable

        ' The setting that points the program's library download at this machine (an environment value).
        Public Const SettingName As String = "TORNETIX_SYMLIB"

        Private ReadOnly _Listener As New HttpListener
        Private ReadOnly _Library As String
        Private _Running As Boolean

        Public ReadOnly Property BaseAddress As String

        ' The paths asked for, in order.
        Public ReadOnly Property Requests As New List(Of String)

        Public Sub New(LibraryFolder As String)
            _Library = LibraryFolder
            Dim Probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
            Probe.Start()
            Dim Port As Integer = DirectCast(Probe.LocalEndpoint, IPEndPoint).Port
            Probe.Stop()
            BaseAddress = "http://127.0.0.1:" & Port & "/"
            _Listener.Prefixes.Add(BaseAddress)
        End Sub

        ' Starts listening, writes the setting and routes the library's address through it.
        Public Sub Start()
            _Listener.Start()
            _Running = True
            Environment.SetEnvironmentVariable(SettingName, BaseAddress)
            SymbolRedirect.Register()
            _Listener.BeginGetContext(AddressOf OnContext, Nothing)
        End Sub

        Private Sub OnContext(Res As IAsyncResult)
            If Not _Running Then Return
            Dim Ctx As HttpListenerContext
            Try
                Ctx = _Listener.EndGetContext(Res)
            Catch
                Return
            End Try
            _Listener.BeginGetContext(AddressOf OnContext, Nothing)
            Try
                Answer(Ctx)
            Catch
                Ctx.Response.StatusCode = 500
            End Try
            Ctx.Response.Close()
        End Sub

        Private Sub Answer(Ctx As HttpListenerContext)
            Dim Pth As String = Ctx.Request.Url.AbsolutePath.ToLowerInvariant
            SyncLock Requests
                Requests.Add(Pth)
            End SyncLock
            If Not Pth.EndsWith("/patches/symbols.zip") OrElse Not Directory.Exists(_Library) Then
                Ctx.Response.StatusCode = 404
                Return
            End If
            Dim Byt() As Byte
            Using Mem As New MemoryStream
                Using Zip As New ZipArchive(Mem, ZipArchiveMode.Create, True)
                    For Each Fil As String In Directory.GetFiles(_Library, "*", SearchOption.AllDirectories)
                        Dim Nam As String = Fil.Substring(_Library.TrimEnd("/"c, "\"c).Length + 1).Replace("\"c, "/"c)
                        Zip.CreateEntryFromFile(Fil, Nam)
                    Next
                End Using
                Byt = Mem.ToArray
            End Using
            Ctx.Response.ContentType = "application/zip"
            Ctx.Response.ContentLength64 = Byt.Length
            Ctx.Response.OutputStream.Write(Byt, 0, Byt.Length)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _Running = False
            Try
                _Listener.Stop()
                _Listener.Close()
            Catch
            End Try
            If Environment.GetEnvironmentVariable(SettingName) = BaseAddress Then Environment.SetEnvironmentVariable(SettingName, Nothing)
        End Sub
    End Class

    ' Sends requests for the library's address to the address in the setting; without the setting they go where they were addressed.
    Public Class SymbolRedirect
        Implements IWebRequestCreate

        Private Shared ReadOnly Hosts() As String = {"https://www.symbol-library.example/", "http://www.symbol-library.example/"}
        Private Shared _Done As Boolean

        Public Shared Sub Register()
            If _Done Then Return
            _Done = True
            For Each Hst As String In Hosts
                WebRequest.RegisterPrefix(Hst, New SymbolRedirect)
            Next
        End Sub

        Public Function Create(uri As Uri) As WebRequest Implements IWebRequestCreate.Create
            Dim Bas As String = Environment.GetEnvironmentVariable(SymbolServer.SettingName)
            Dim Target As Uri = uri
            If Not String.IsNullOrEmpty(Bas) Then Target = New Uri(New Uri(Bas), uri.PathAndQuery)
            Return WebRequest.CreateDefault(Target)
        End Function
    End Class

End Namespace
