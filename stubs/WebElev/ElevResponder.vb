' Stand-in for the web elevation services the program queries (Bing, Google and USGS elevation, terrain tiles):
' a small HTTP responder on 127.0.0.1, and the redirect that sends the services' requests to the address in the setting.
Imports System.Globalization
Imports System.Net
Imports System.Text

Namespace WebElev

    ' The elevation services, answered from a terrain the starter hands in (elevation of a longitude/latitude).
    Public Class ElevResponder
        Implements IDisposable

        ' The setting that points the program's web elevation requests at this machine (an environment value).
        Public Const SettingName As String = "TORNETIX_WEBELEV"

        Private ReadOnly _Listener As New HttpListener
        Private ReadOnly _Terrain As Func(Of Double, Double, Double)
        Private _Running As Boolean

        Public ReadOnly Property BaseAddress As String

        ' Counts the requests answered, by service path.
        Public ReadOnly Property Requests As New List(Of String)

        Public Sub New(Terrain As Func(Of Double, Double, Double))
            _Terrain = Terrain
            Dim Probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
            Probe.Start()
            Dim Port As Integer = DirectCast(Probe.LocalEndpoint, IPEndPoint).Port
            Probe.Stop()
            BaseAddress = "http://127.0.0.1:" & Port & "/"
            _Listener.Prefixes.Add(BaseAddress)
        End Sub

        ' Starts listening, writes the setting and routes the services' addresses through it.
        Public Sub Start()
            _Listener.Start()
            _Running = True
            Environment.SetEnvironmentVariable(SettingName, BaseAddress)
            ElevRedirect.Register()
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

        Private Shared Function Num(S As String) As Double
            Return Double.Parse(S, NumberStyles.Float, CultureInfo.InvariantCulture)
        End Function

        Private Shared Function Txt(D As Double) As String
            Return D.ToString("R", CultureInfo.InvariantCulture)
        End Function

        Private Sub Answer(Ctx As HttpListenerContext)
            Dim Req As HttpListenerRequest = Ctx.Request
            Dim Pth As String = Req.Url.AbsolutePath.ToLowerInvariant
            SyncLock Requests
                Requests.Add(Pth)
            End SyncLock
            Dim Body As New StringBuilder
            Dim Typ As String = "text/xml"
            Select Case True
                Case Pth.EndsWith("/rest/v1/elevation/list")
                    ' Bing: points=lat,lon,lat,lon,...; whole metres in <Elevations><int>..</int></Elevations>.
                    Dim Vals() As String = Req.QueryString("points").Split(","c)
                    Body.Append("<?xml version=""1.0"" encoding=""utf-8""?><Response><StatusCode>200</StatusCode><ResourceSets><ResourceSet><Resources><Resource><Elevations>")
                    For Idx As Integer = 0 To Vals.Length - 2 Step 2
                        Body.Append("<int>" & CInt(Math.Round(_Terrain(Num(Vals(Idx + 1)), Num(Vals(Idx))))).ToString(CultureInfo.InvariantCulture) & "</int>")
                    Next
                    Body.Append("</Elevations><ZoomLevel>14</ZoomLevel></Resource></Resources></ResourceSet></ResourceSets></Response>")
                Case Pth.EndsWith("/maps/api/elevation/xml")
                    ' Google: locations=lat,lon|lat,lon; one <result> per location.
                    Body.Append("<?xml version=""1.0"" encoding=""UTF-8""?><ElevationResponse><status>OK</status>")
                    For Each Loc As String In Req.QueryString("locations").Split("|"c)
                        Dim Pair() As String = Loc.Split(","c)
                        Dim Lat As Double = Num(Pair(0)), Lon As Double = Num(Pair(1))
                        Body.Append("<result><location><lat>" & Txt(Lat) & "</lat><lng>" & Txt(Lon) & "</lng></location><elevation>" &
                                    Txt(_Terrain(Lon, Lat)) & "</elevation><resolution>1.0</resolution></result>")
                    Next
                    Body.Append("</ElevationResponse>")
                Case Pth.EndsWith("/epqs/pqs.php")
                    ' USGS: x=lon&y=lat; one <Elevation>.
                    Dim Lon As Double = Num(Req.QueryString("x")), Lat As Double = Num(Req.QueryString("y"))
                    Body.Append("<?xml version=""1.0"" encoding=""utf-8""?><USGS_Elevation_Point_Query_Service><Elevation_Query x=""" & Txt(Lon) & """ y=""" & Txt(Lat) & """><Data_Source>local</Data_Source><Elevation>" &
                                Txt(_Terrain(Lon, Lat)) & "</Elevation><Units>Meters</Units></Elevation_Query></USGS_Elevation_Point_Query_Service>")
                Case Pth.Contains("/terrarium/") AndAlso Pth.EndsWith(".png")
                    ' Terrain tiles: /terrarium/zoom/x/y.png, 256 x 256 pixels spread evenly between the tile's corners, each
                    ' holding R*256 + G + B/256 - 32768 metres.
                    Dim Prt() As String = Pth.Substring(Pth.IndexOf("/terrarium/") + 11).Replace(".png", "").Split("/"c)
                    Dim Zom As Integer = CInt(Prt(0)), Col As Integer = CInt(Prt(1)), Row As Integer = CInt(Prt(2))
                    Dim Lon = Function(X As Double) X / 2 ^ Zom * 360.0 - 180.0
                    Dim Lat = Function(Y As Double) Math.Atan(Math.Sinh(Math.PI * (1 - 2 * Y / 2 ^ Zom))) * 180.0 / Math.PI
                    Using Bmp As New Drawing.Bitmap(256, 256), Mem As New IO.MemoryStream
                        For H As Integer = 0 To 255
                            For W As Integer = 0 To 255
                                Dim Val As Double = _Terrain(Lon(Col) + (Lon(Col + 1) - Lon(Col)) * W / 256, Lat(Row) - (Lat(Row) - Lat(Row + 1)) * H / 256) + 32768
                                Bmp.SetPixel(W, H, Drawing.Color.FromArgb(CInt(Math.Floor(Val / 256)), CInt(Math.Floor(Val)) Mod 256, CInt(Math.Floor((Val - Math.Floor(Val)) * 256))))
                            Next
                        Next
                        Bmp.Save(Mem, Drawing.Imaging.ImageFormat.Png)
                        Ctx.Response.ContentType = "image/png"
                        Ctx.Response.ContentLength64 = Mem.Length
                        Ctx.Response.OutputStream.Write(Mem.ToArray, 0, CInt(Mem.Length))
                    End Using
                    Return
                Case Else
                    Ctx.Response.StatusCode = 404
                    Return
            End Select
            Dim Byt() As Byte = Encoding.UTF8.GetBytes(Body.ToString)
            Ctx.Response.ContentType = Typ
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

    ' Sends requests for the services' addresses to the address in the setting; without the setting they go where they were addressed.
    Public Class ElevRedirect
        Implements IWebRequestCreate

        Private Shared ReadOnly Hosts() As String = {"http://dev.virtualearth.net/", "https://maps.googleapis.com/",
                                                      "http://nationalmap.gov/", "http://s3.amazonaws.com/"}
        Private Shared _Done As Boolean

        Public Shared Sub Register()
            If _Done Then Return
            _Done = True
            For Each Hst As String In Hosts
                WebRequest.RegisterPrefix(Hst, New ElevRedirect)
            Next
        End Sub

        Public Function Create(uri As Uri) As WebRequest Implements IWebRequestCreate.Create
            Dim Bas As String = Environment.GetEnvironmentVariable(ElevResponder.SettingName)
            Dim Target As Uri = uri
            If Not String.IsNullOrEmpty(Bas) Then Target = New Uri(New Uri(Bas), uri.PathAndQuery)
            ' CreateDefault builds the plain HTTP request for the target, as the framework would.
            Return WebRequest.CreateDefault(Target)
        End Function
    End Class

End Namespace
