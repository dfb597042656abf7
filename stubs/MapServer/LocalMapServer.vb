' Stand-in's own: a local replacement of the tile (TMS/XYZ) and WMS map servers, rendering from one geo-referenced image.
' Data folder: source.png with source.pgw (a world file in degrees: pixel size X, rotation, rotation, pixel size Y (negative), longitude and latitude of the upper-left pixel centre).
' Requests: <z>/<x>/<y>.png  (XYZ tile, rows from the north, Web Mercator)   <z>/<x>/<y>.png?tms=1  (TMS row order, rows from the south)
'           ?SERVICE=WMS&REQUEST=GetMap&BBOX=minlon,minlat,maxlon,maxlat&WIDTH=w&HEIGHT=h&FORMAT=image/png  (WMS 1.1.1, EPSG:4326)
'           ?SERVICE=WMS&REQUEST=GetCapabilities  (the one layer and its bounds)
' Pixels outside the source image are transparent.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.Net

Namespace MapServer

    Public Class LocalMapServer
        Implements IDisposable
        Private ReadOnly Lsn As New HttpListener()
        Private ReadOnly DataFolder As String
        Private ReadOnly SrcBmp As Bitmap
        Private ReadOnly Wld() As Double
        Private ReadOnly BmpLck As New Object
        Public ReadOnly Property BaseUrl As String

        ''' <summary>Loads source.png/.pgw from the data folder and starts listening on this machine (a free port when Port is 0).</summary>
        Public Sub New(ByVal DataFolder As String, Optional ByVal Port As Integer = 0)
            Me.DataFolder = DataFolder
            SrcBmp = New Bitmap(IO.Path.Combine(DataFolder, "source.png"))
            Wld = IO.File.ReadAllLines(IO.Path.Combine(DataFolder, "source.pgw")).Where(Function(l) l.Trim.Length > 0).Take(6).Select(Function(l) Double.Parse(l.Trim, CultureInfo.InvariantCulture)).ToArray
            If Port = 0 Then
                Dim Tcp As New Sockets.TcpListener(IPAddress.Loopback, 0)
                Tcp.Start() : Port = CType(Tcp.LocalEndpoint, IPEndPoint).Port : Tcp.Stop()
            End If
            BaseUrl = "http://localhost:" & Port & "/"
            Lsn.Prefixes.Add(BaseUrl)
            Lsn.Start()
            Threading.ThreadPool.QueueUserWorkItem(Sub() Serve())
        End Sub

        Public Shared Sub Main(ByVal Args() As String)
            Using Srv As New LocalMapServer(If(Args.Length > 0, Args(0), "."), If(Args.Length > 1, CInt(Args(1)), 8766))
                Console.WriteLine("Serving " & Srv.DataFolder & " at " & Srv.BaseUrl & " (Enter stops; each request is printed)")
                Console.ReadLine()
            End Using
        End Sub

        Private Sub Serve()
            While Lsn.IsListening
                Dim Ctx As HttpListenerContext
                Try
                    Ctx = Lsn.GetContext()
                Catch ex As Exception
                    Exit While
                End Try
                Try
                    Answer(Ctx)
                Catch ex As Exception
                    Ctx.Response.StatusCode = 500
                End Try
                Ctx.Response.Close()
            End While
        End Sub

        Private Sub Answer(ByVal Ctx As HttpListenerContext)
            Dim Req As String = Ctx.Request.Url.AbsolutePath.Trim("/"c)
            Dim Qry As Specialized.NameValueCollection = Web.HttpUtility.ParseQueryString(Ctx.Request.Url.Query)
            Console.WriteLine(Ctx.Request.HttpMethod & " " & Ctx.Request.Url.PathAndQuery)
            Dim Body() As Byte = Nothing
            Dim Mime As String = "image/png"
            If String.Equals(Qry("SERVICE"), "WMS", StringComparison.OrdinalIgnoreCase) Then
                Select Case If(Qry("REQUEST"), "").ToUpperInvariant
                    Case "GETMAP"
                        Dim Box() As Double = Qry("BBOX").Split(","c).Select(Function(s) Double.Parse(s, CultureInfo.InvariantCulture)).ToArray
                        Dim Wid As Integer = CInt(Qry("WIDTH")), Hgt As Integer = CInt(Qry("HEIGHT"))
                        ' Pixel (i, j) centre: lon = minlon + (i + 0.5) * dx, lat = maxlat - (j + 0.5) * dy.
                        Body = Render(Wid, Hgt, Function(i, j) New PointF(CSng(Box(0) + (i + 0.5) * (Box(2) - Box(0)) / Wid), CSng(Box(3) - (j + 0.5) * (Box(3) - Box(1)) / Hgt)))
                    Case "GETCAPABILITIES"
                        Mime = "text/xml"
                        Dim Inv As CultureInfo = CultureInfo.InvariantCulture
                        Dim MinLon As Double = Wld(4) - Wld(0) / 2, MaxLat As Double = Wld(5) - Wld(3) / 2
                        Dim MaxLon As Double = MinLon + Wld(0) * SrcBmp.Width, MinLat As Double = MaxLat + Wld(3) * SrcBmp.Height
                        Body = System.Text.Encoding.UTF8.GetBytes("<WMT_MS_Capabilities version=""1.1.1""><Capability><Layer><Name>source</Name><SRS>EPSG:4326</SRS>" &
                            "<LatLonBoundingBox minx=""" & MinLon.ToString(Inv) & """ miny=""" & MinLat.ToString(Inv) & """ maxx=""" & MaxLon.ToString(Inv) & """ maxy=""" & MaxLat.ToString(Inv) & """/></Layer></Capability></WMT_MS_Capabilities>")
                End Select
            ElseIf Req.EndsWith(".png") Then
                Dim Prt() As String = Req.Substring(0, Req.Length - 4).Split("/"c)
                If Prt.Length >= 3 Then
                    Dim Z As Integer = CInt(Prt(Prt.Length - 3)), X As Integer = CInt(Prt(Prt.Length - 2)), Y As Integer = CInt(Prt(Prt.Length - 1))
                    ' TMS counts rows from the south.
                    If Qry("tms") = "1" Then Y = (1 << Z) - 1 - Y
                    Dim N As Double = 2.0 ^ Z
                    Body = Render(256, 256, Function(i, j)
                                                Dim Lon As Double = (X + (i + 0.5) / 256.0) / N * 360.0 - 180.0
                                                Dim Lat As Double = Math.Atan(Math.Sinh(Math.PI * (1.0 - 2.0 * (Y + (j + 0.5) / 256.0) / N))) * 180.0 / Math.PI
                                                Return New PointF(CSng(Lon), CSng(Lat))
                                            End Function)
                End If
            End If
            If Body Is Nothing Then
                Ctx.Response.StatusCode = 404
            Else
                Ctx.Response.ContentType = Mime
                Ctx.Response.OutputStream.Write(Body, 0, Body.Length)
            End If
        End Sub

        ''' <summary>A PNG of Wid x Hgt pixels, each the source pixel nearest the lon/lat its centre maps to (transparent outside).</summary>
        Private Function Render(ByVal Wid As Integer, ByVal Hgt As Integer, ByVal LonLat As Func(Of Integer, Integer, PointF)) As Byte()
            Using OutBmp As New Bitmap(Wid, Hgt, PixelFormat.Format32bppArgb)
                SyncLock BmpLck
                    ' Inverse of the world file: lon = A*col + B*row + C, lat = D*col + E*row + F (no rotation is assumed: B = D = 0).
                    For j As Integer = 0 To Hgt - 1
                        For i As Integer = 0 To Wid - 1
                            Dim Geo As PointF = LonLat(i, j)
                            Dim Col As Integer = CInt(Math.Round((Geo.X - Wld(4)) / Wld(0)))
                            Dim Row As Integer = CInt(Math.Round((Geo.Y - Wld(5)) / Wld(3)))
                            If Col >= 0 AndAlso Row >= 0 AndAlso Col < SrcBmp.Width AndAlso Row < SrcBmp.Height Then
                                OutBmp.SetPixel(i, j, SrcBmp.GetPixel(Col, Row))
                            Else
                                OutBmp.SetPixel(i, j, Color.Transparent)
                            End If
                        Next
                    Next
                End SyncLock
                Using Mst As New IO.MemoryStream
                    OutBmp.Save(Mst, ImageFormat.Png)
                    Return Mst.ToArray
                End Using
            End Using
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Try
                Lsn.Stop()
                Lsn.Close()
            Catch ex As Exception
            End Try
            SrcBmp.Dispose()
        End Sub
    End Class

End Namespace
