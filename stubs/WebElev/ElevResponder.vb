' Stand-in for the web elevation services the program queries (Bing, Google and USGS elevation, terrain tiles): a small
' HTTP responder program on 127.0.0.1; the host routes the services' addresses to it (setting TORNETIX_WEBELEV).
' Data folder: terrain.asc, an ESRI ASCII grid in degrees (ncols, nrows, xllcorner|xllcenter = longitude,
' yllcorner|yllcenter = latitude, cellsize, optional NODATA_value, then the rows from the north). A point between the
' nodes (cell centres) gets the bilinear value of the four around it; a point off the grid, or beside a NODATA node, gets
' NODATA_value (-9999 where the file names none).
Imports System.Globalization
Imports System.Net
Imports System.Text

Namespace WebElev

    Public Class ElevResponder
        Implements IDisposable

        Private ReadOnly _Listener As New HttpListener
        Private _Running As Boolean
        Private ReadOnly _Cols, _Rows As Integer
        Private ReadOnly _Lon0, _Lat0, _Size As Double
        Private ReadOnly _NoData As Double = -9999
        Private ReadOnly _Nodes(,) As Double

        Public ReadOnly Property BaseAddress As String

        ''' <summary>Reads DataFolder/terrain.asc and listens on 127.0.0.1 at the port.</summary>
        Public Sub New(DataFolder As String, Port As Integer)
            Dim Hdr As New Dictionary(Of String, Double)(StringComparer.OrdinalIgnoreCase)
            Dim Vals As New List(Of Double)
            For Each Lin As String In IO.File.ReadAllLines(IO.Path.Combine(DataFolder, "terrain.asc"))
                Dim Tok() As String = Lin.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                If Tok.Length = 2 AndAlso Char.IsLetter(Tok(0)(0)) Then
                    Hdr(Tok(0)) = Num(Tok(1))
                Else
                    For Each T As String In Tok
                        Vals.Add(Num(T))
                    Next
                End If
            Next
            _Cols = CInt(Hdr("ncols")) : _Rows = CInt(Hdr("nrows")) : _Size = Hdr("cellsize")
            _Lon0 = If(Hdr.ContainsKey("xllcenter"), Hdr("xllcenter"), Hdr("xllcorner") + _Size / 2)
            _Lat0 = If(Hdr.ContainsKey("yllcenter"), Hdr("yllcenter"), Hdr("yllcorner") + _Size / 2)
            If Hdr.ContainsKey("NODATA_value") Then _NoData = Hdr("NODATA_value")
            ReDim _Nodes(_Cols - 1, _Rows - 1)
            For Idx As Integer = 0 To _Cols * _Rows - 1
                _Nodes(Idx Mod _Cols, _Rows - 1 - Idx \ _Cols) = Vals(Idx)
            Next
            BaseAddress = "http://127.0.0.1:" & Port & "/"
            _Listener.Prefixes.Add(BaseAddress)
            _Listener.Start()
            _Running = True
            _Listener.BeginGetContext(AddressOf OnContext, Nothing)
        End Sub

        ''' <summary>WebElev.exe [data folder] [port]: answers until Enter (or the end of its input), printing each request.</summary>
        Public Shared Sub Main(Args() As String)
            Dim Folder As String = IO.Path.GetFullPath(If(Args.Length > 0, Args(0), "."))
            Using Rsp As New ElevResponder(Folder, If(Args.Length > 1, CInt(Args(1)), 8767))
                Console.WriteLine("Serving " & Folder & " at " & Rsp.BaseAddress & " (Enter stops; each request is printed)")
                Console.ReadLine()
            End Using
        End Sub

        ' The elevation at a longitude and latitude: bilinear between the four nodes around it.
        Private Function Terrain(Lon As Double, Lat As Double) As Double
            Dim Fx As Double = (Lon - _Lon0) / _Size, Fy As Double = (Lat - _Lat0) / _Size
            If Fx < 0 OrElse Fy < 0 OrElse Fx > _Cols - 1 OrElse Fy > _Rows - 1 Then Return _NoData
            Dim Col As Integer = Math.Max(Math.Min(CInt(Math.Floor(Fx)), _Cols - 2), 0), Row As Integer = Math.Max(Math.Min(CInt(Math.Floor(Fy)), _Rows - 2), 0)
            Dim Tx As Double = Fx - Col, Ty As Double = Fy - Row, Sum As Double = 0
            For Each Cor As Double() In {New Double() {0, 0, (1 - Tx) * (1 - Ty)}, New Double() {1, 0, Tx * (1 - Ty)}, New Double() {0, 1, (1 - Tx) * Ty}, New Double() {1, 1, Tx * Ty}}
                If Cor(2) = 0 Then Continue For
                Dim Val As Double = _Nodes(Col + CInt(Cor(0)), Row + CInt(Cor(1)))
                If Val = _NoData Then Return _NoData
                Sum += Val * Cor(2)
            Next
            Return Sum
        End Function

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
            Console.WriteLine(Req.HttpMethod & " " & Req.Url.PathAndQuery)
            Dim Body As New StringBuilder
            Dim Typ As String = "text/xml"
            Select Case True
                ' Neither the key nor any query parameter other than points is read here, so every
                ' request gets elevations; the Bing Maps REST service refuses a request that lacks
                ' a valid key.
                Case Pth.EndsWith("/rest/v1/elevation/list")
                    ' Bing: points=lat,lon,lat,lon,...; whole metres in <Elevations><int>..</int></Elevations>.
                    Dim Vals() As String = Req.QueryString("points").Split(","c)
                    Body.Append("<?xml version=""1.0"" encoding=""utf-8""?><Response><StatusCode>200</StatusCode><ResourceSets><ResourceSet><Resources><Resource><Elevations>")
                    For Idx As Integer = 0 To Vals.Length - 2 Step 2
                        Body.Append("<int>" & CInt(Math.Round(Terrain(Num(Vals(Idx + 1)), Num(Vals(Idx))))).ToString(CultureInfo.InvariantCulture) & "</int>")
                    Next
                    Body.Append("</Elevations><ZoomLevel>14</ZoomLevel></Resource></Resources></ResourceSet></ResourceSets></Response>")
                ' No key is checked here, whereas the Google Elevation API answers REQUEST_DENIED
                ' to a request without a valid key.
                Case Pth.EndsWith("/maps/api/elevation/xml")
                    ' Google: locations=lat,lon|lat,lon; one <result> per location.
                    Body.Append("<?xml version=""1.0"" encoding=""UTF-8""?><ElevationResponse><status>OK</status>")
                    For Each Loc As String In Req.QueryString("locations").Split("|"c)
                        Dim Pair() As String = Loc.Split(","c)
                        Dim Lat As Double = Num(Pair(0)), Lon As Double = Num(Pair(1))
                        ' The resolution here is always 1.0, while Google reports the greatest
                        ' distance in metres between the data points the elevation was
                        ' interpolated from, and that distance varies from place to place.
                        Body.Append("<result><location><lat>" & Txt(Lat) & "</lat><lng>" & Txt(Lon) & "</lng></location><elevation>" &
                                    Txt(Terrain(Lon, Lat)) & "</elevation><resolution>1.0</resolution></result>")
                    Next
                    Body.Append("</ElevationResponse>")
                Case Pth.EndsWith("/epqs/pqs.php")
                    ' USGS: x=lon&y=lat; one <Elevation>.
                    Dim Lon As Double = Num(Req.QueryString("x")), Lat As Double = Num(Req.QueryString("y"))
                    Body.Append("<?xml version=""1.0"" encoding=""utf-8""?><USGS_Elevation_Point_Query_Service><Elevation_Query x=""" & Txt(Lon) & """ y=""" & Txt(Lat) & """><Data_Source>local</Data_Source><Elevation>" &
                                Txt(Terrain(Lon, Lat)) & "</Elevation><Units>Meters</Units></Elevation_Query></USGS_Elevation_Point_Query_Service>")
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
                                Dim Val As Double = Terrain(Lon(Col) + (Lon(Col + 1) - Lon(Col)) * W / 256, Lat(Row) - (Lat(Row) - Lat(Row + 1)) * H / 256) + 32768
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
        End Sub
    End Class

End Namespace
