' Stand-in's own: a local replacement of the geocoding, place-name, OpenStreetMap and tile services, answering from a data folder.
' Data folder: places.csv (name,class,state,lat,lon[,address]), map.osm (OpenStreetMap XML), tiles/<z>/<x>/<y>.png.
' Requests: search?q=  (geocoding, JSON)   gnis?name=  (place names, JSON)   api/0.6/map?bbox=minlon,minlat,maxlon,maxlat  (OSM XML)   <z>/<x>/<y>.png  (tile)
Imports System.Net
Imports System.Globalization

Namespace GeoWebService

    Public Class LocalGeoServer
        Implements IDisposable
        Private ReadOnly Lsn As New HttpListener()
        Private ReadOnly DataFolder As String
        Public ReadOnly Property BaseUrl As String

        ''' <summary>Starts listening on this machine (a free port when Port is 0).</summary>
        Public Sub New(ByVal DataFolder As String, Optional ByVal Port As Integer = 0)
            Me.DataFolder = DataFolder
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
            Using Srv As New LocalGeoServer(If(Args.Length > 0, Args(0), "."), If(Args.Length > 1, CInt(Args(1)), 8765))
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
            Dim Body() As Byte = Nothing, Mime As String = "application/json"
            Select Case True
                ' Returns every place whose name (plus address, when the record has one) contains
                ' q, ignoring any other parameter, whereas the public Nominatim search parses q as
                ' an address and caps its results.
                Case Req = "search"
                    Body = Text.Encoding.UTF8.GetBytes(Json(Places(Qry("q"), True), True))
                Case Req = "gnis"
                    Body = Text.Encoding.UTF8.GetBytes(Json(Places(Qry("name"), False), False))
                Case Req = "api/0.6/map"
                    Body = Text.Encoding.UTF8.GetBytes(MapData(Qry("bbox"))) : Mime = "text/xml"
                Case Req.EndsWith(".png")
                    Dim TilFil As String = IO.Path.Combine(DataFolder, "tiles", Req.Replace("/"c, IO.Path.DirectorySeparatorChar))
                    If IO.File.Exists(TilFil) Then Body = IO.File.ReadAllBytes(TilFil) : Mime = "image/png"
            End Select
            If Body Is Nothing Then
                Ctx.Response.StatusCode = 404
                Return
            End If
            Ctx.Response.ContentType = Mime
            Ctx.Response.OutputStream.Write(Body, 0, Body.Length)
        End Sub

        Private Function Places(ByVal Find As String, ByVal ByAddress As Boolean) As List(Of String())
            Dim Res As New List(Of String())
            Dim Fil As String = IO.Path.Combine(DataFolder, "places.csv")
            If String.IsNullOrWhiteSpace(Find) OrElse Not IO.File.Exists(Fil) Then Return Res
            For Each Rec In IO.File.ReadAllLines(Fil).Skip(1)
                Dim Fld() As String = Rec.Split(","c)
                If Fld.Length < 5 Then Continue For
                Dim Hay As String = Fld(0) & If(ByAddress AndAlso Fld.Length > 5, " " & Fld(5), "")
                If Hay.IndexOf(Find.Trim(), StringComparison.OrdinalIgnoreCase) >= 0 Then Res.Add(Fld)
            Next
            Return Res
        End Function

        Private Shared Function Json(ByVal Recs As List(Of String()), ByVal Geocode As Boolean) As String
            Dim Esc = Function(S As String) S.Replace("\", "\\").Replace("""", "\""")
            Dim Items As New List(Of String)
            For Each F In Recs
                If Geocode Then
                    Items.Add(String.Format("{{""display_name"":""{0}"",""class"":""{1}"",""lat"":""{2}"",""lon"":""{3}""}}", Esc(F(0) & If(F.Length > 5, ", " & F(5), "") & ", " & F(2)), Esc(F(1)), F(3), F(4)))
                Else
                    Items.Add(String.Format("{{""name"":""{0}"",""class"":""{1}"",""state"":""{2}"",""lat"":{3},""lon"":{4}}}", Esc(F(0)), Esc(F(1)), Esc(F(2)), F(3), F(4)))
                End If
            Next
            Return "[" & String.Join(",", Items) & "]"
        End Function

        Private Function MapData(ByVal Bbox As String) As String
            Dim Fil As String = IO.Path.Combine(DataFolder, "map.osm")
            Dim Doc As XDocument = If(IO.File.Exists(Fil), XDocument.Load(Fil), New XDocument(New XElement("osm")))
            ' A missing bbox falls back to the whole world, where the OpenStreetMap API answers
            ' with an error, and only nodes and ways come back, with none of the relations that
            ' API also returns.
            Dim B() As Double = (If(Bbox, "-180,-90,180,90")).Split(","c).Select(Function(S) Double.Parse(S, CultureInfo.InvariantCulture)).ToArray()
            Dim Inside As New HashSet(Of String)
            For Each N In Doc.Root.Elements("node")
                Dim Lat As Double = Double.Parse(N.@lat, CultureInfo.InvariantCulture), Lon As Double = Double.Parse(N.@lon, CultureInfo.InvariantCulture)
                If Lon >= B(0) AndAlso Lat >= B(1) AndAlso Lon <= B(2) AndAlso Lat <= B(3) Then Inside.Add(N.@id)
            Next
            ' ways with a node in the box, and every node they use
            Dim Ways = Doc.Root.Elements("way").Where(Function(W) W.Elements("nd").Any(Function(R) Inside.Contains(R.@ref))).ToList()
            Dim Used As New HashSet(Of String)(Inside)
            For Each W In Ways
                For Each R In W.Elements("nd")
                    Used.Add(R.@ref)
                Next
            Next
            Dim Out As New XElement("osm", New XAttribute("version", "0.6"),
                                    New XElement("bounds", New XAttribute("minlon", B(0)), New XAttribute("minlat", B(1)), New XAttribute("maxlon", B(2)), New XAttribute("maxlat", B(3))),
                                    Doc.Root.Elements("node").Where(Function(N) Used.Contains(N.@id)), Ways)
            Return New XDocument(New XDeclaration("1.0", "UTF-8", Nothing), Out).ToString()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Try
                Lsn.Stop() : Lsn.Close()
            Catch ex As Exception
            End Try
        End Sub
    End Class

End Namespace
