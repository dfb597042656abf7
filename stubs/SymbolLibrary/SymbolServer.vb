' Stand-in for the symbol library server the symbol manager (GenSymMan) downloads its sample library from:
' a small HTTP responder program on 127.0.0.1 that serves a zip of a symbol folder; the host routes the library's
' address to it (setting TORNETIX_SYMLIB).
Imports System.IO
Imports System.IO.Compression
Imports System.Net

Namespace SymbolLibrary

    ' Serves the sample library (/patches/symbols.zip): the symbol folder handed in by whoever starts it, zipped with its sub-folders.
    Public Class SymbolServer
        Implements IDisposable

        Private ReadOnly _Listener As New HttpListener
        Private ReadOnly _Library As String
        Private _Running As Boolean

        Public ReadOnly Property BaseAddress As String

        ''' <summary>Listens on 127.0.0.1 at the port.</summary>
        Public Sub New(LibraryFolder As String, Port As Integer)
            _Library = LibraryFolder
            BaseAddress = "http://127.0.0.1:" & Port & "/"
            _Listener.Prefixes.Add(BaseAddress)
            _Listener.Start()
            _Running = True
            _Listener.BeginGetContext(AddressOf OnContext, Nothing)
        End Sub

        ''' <summary>SymbolLibrary.exe [symbol folder] [port]: serves until Enter (or the end of its input), printing each request.</summary>
        Public Shared Sub Main(Args() As String)
            Dim Folder As String = Path.GetFullPath(If(Args.Length > 0, Args(0), "."))
            Using Srv As New SymbolServer(Folder, If(Args.Length > 1, CInt(Args(1)), 8768))
                Console.WriteLine("Serving " & Folder & " at " & Srv.BaseAddress & " (Enter stops; each request is printed)")
                Console.ReadLine()
            End Using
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
            Console.WriteLine(Ctx.Request.HttpMethod & " " & Ctx.Request.Url.PathAndQuery)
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
        End Sub
    End Class

End Namespace
