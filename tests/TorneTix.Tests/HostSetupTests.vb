Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.StandIn
Imports TorneTix
Imports CivDb = Autodesk.Civil.DatabaseServices

''' <summary>
''' A responder program started as the README says: mono Program.exe (data folder) (port). The port is that of the address
''' in its setting, set before the host starts (as a user sets it before ./start.sh), or a free one for a responder the
''' program reaches through its own settings (Address). The requests it prints are kept.
''' </summary>
Public NotInheritable Class Responder
    Implements IDisposable
    Private ReadOnly Proc As Process
    Private ReadOnly Reader As Threading.Thread
    Public ReadOnly Requests As New List(Of String)
    ''' <summary>The address the program says it serves at.</summary>
    Public ReadOnly Address As String

    Private Shared Function FreePort() As Integer
        Dim Tcp As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        Tcp.Start()
        FreePort = CType(Tcp.LocalEndpoint, Net.IPEndPoint).Port
        Tcp.Stop()
    End Function

    ''' <summary>Where a run has not set them, points the settings at free ports of this machine (before the host starts).</summary>
    Public Shared Sub Settings()
        For Each Setting As String In {"TORNETIX_WEBELEV", "TORNETIX_SYMLIB"}
            If String.IsNullOrEmpty(Environment.GetEnvironmentVariable(Setting)) Then Environment.SetEnvironmentVariable(Setting, "http://127.0.0.1:" & FreePort() & "/")
        Next
    End Sub

    Public Sub New(ByVal Program As String, ByVal DataFolder As String)
        Me.New(Program, Nothing, DataFolder)
    End Sub

    Public Sub New(ByVal Program As String, ByVal Setting As String, ByVal DataFolder As String)
        Dim Exe As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Responder).Assembly.Location), Program & ".exe")
        Dim Port As Integer = If(Setting Is Nothing, FreePort(), New Uri(Environment.GetEnvironmentVariable(Setting)).Port)
        Proc = Process.Start(New ProcessStartInfo("mono", """" & Exe & """ """ & DataFolder & """ " & Port) With {.UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True})
        Dim First As String = Proc.StandardOutput.ReadLine()
        If First Is Nothing OrElse Not First.StartsWith("Serving") Then Throw New InvalidOperationException(Program & " did not start: " & First)
        Address = Text.RegularExpressions.Regex.Match(First, " at (\S+) \(").Groups(1).Value
        Reader = New Threading.Thread(Sub()
                                          Dim Lin As String = Proc.StandardOutput.ReadLine()
                                          While Lin IsNot Nothing
                                              SyncLock Requests : Requests.Add(Lin) : End SyncLock
                                              Lin = Proc.StandardOutput.ReadLine()
                                          End While
                                      End Sub) With {.IsBackground = True}
        Reader.Start()
    End Sub

    ''' <summary>A data folder holding terrain.asc: Cols x Rows nodes Size degrees apart from (Lon0, Lat0), each at Elev(lon, lat).</summary>
    Public Shared Function Terrain(ByVal Lon0 As Double, ByVal Lat0 As Double, ByVal Size As Double, ByVal Cols As Integer, ByVal Rows As Integer, ByVal Elev As Func(Of Double, Double, Double)) As String
        Dim Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "tt-elev-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(Dir)
        Dim Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        Dim Txt As New Text.StringBuilder(String.Format(Inv, "ncols {0}{5}nrows {1}{5}xllcenter {2:R}{5}yllcenter {3:R}{5}cellsize {4:R}{5}", Cols, Rows, Lon0, Lat0, Size, vbLf))
        For Row As Integer = Rows - 1 To 0 Step -1
            Txt.AppendLine(String.Join(" ", Enumerable.Range(0, Cols).Select(Function(C) Elev(Lon0 + C * Size, Lat0 + Row * Size).ToString("R", Inv))))
        Next
        IO.File.WriteAllText(IO.Path.Combine(Dir, "terrain.asc"), Txt.ToString())
        Return Dir
    End Function

    ''' <summary>Ends the program as a user does (Enter) and waits for the last requests it printed.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' The program's output ends when it does: waiting for that reads no process state (Mono's can stall a while on it).
        Proc.StandardInput.Close()
        If Not Reader.Join(10000) Then Proc.Kill() : Reader.Join(5000)
    End Sub
End Class

''' <summary>Jobs that rest on what the host stand-in sets up at start as an installed host has it (the Civil add-on's release and ActiveX import).</summary>
Public Class HostSetupTests

    ' SurCnvTyp Grid -> TIN: a 3 x 3 grid surface G, spacing 10 from the origin, elevation 100 + column + 2 * row (the
    ' plane 100 + 0.1 x + 0.2 y), picked and named GTIN: a TIN surface GTIN on the 9 nodes, 102.5 at (15, 5) and 104 at
    ' (20, 10), described "Converted to TIN" (the grid's own description, none, and the conversion's words); G stays.
    <Fact>
    Public Sub SurCnvTyp_ConvertsGridToTin()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Id As ObjectId
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Id = CivDb.GridSurface.Create(Doc.Database, "G", 10, 10, 0)
            Dim Grd As CivDb.GridSurface = CType(Tr.GetObject(Id, OpenMode.ForWrite), CivDb.GridSurface)
            For Col As Integer = 0 To 2
                For Row As Integer = 0 To 2
                    Grd.AddPoint(New CivDb.GridLocation(Col, Row), 100 + Col + 2 * Row)
                Next
            Next
            Tr.Commit()
        End Using
        HostIO.Feed({Id.Handle.ToString(), "GTIN"})
        SurCmdUtils.Convert()
        Dim Surs As List(Of CivDb.Surface) = SurfaceTests.Surfaces(Doc.Database)
        Assert.Equal({"G", "GTIN"}, Surs.Select(Function(S) S.Name).OrderBy(Function(N) N).ToArray())
        Dim Tin As CivDb.TinSurface = CType(Surs.Single(Function(S) S.Name = "GTIN"), CivDb.TinSurface)
        Assert.Equal(9, Tin.Vertices.Count)
        Assert.Equal(102.5, Tin.FindElevationAtXY(15, 5), 6)
        Assert.Equal(104.0, Tin.FindElevationAtXY(20, 10), 6)
        Assert.Equal("Converted to TIN", Tin.Description)
    End Sub

    ''' <summary>SurFilImp of the file: one TIN surface site, 4 points, 12 at (10, 5) and 14.5 at (15, 15), no description (the file has none).</summary>
    Private Shared Sub ImportsSite(ByVal Doc As Document, ByVal FilNam As String)
        FormDriver.AnswerNextFileDialog(FilNam)
        SurCmdUtils.Import()
        Dim Tin As CivDb.TinSurface = CType(Assert.Single(SurfaceTests.Surfaces(Doc.Database)), CivDb.TinSurface)
        Assert.Equal("site", Tin.Name)
        Assert.Equal(4, Tin.Vertices.Count)
        Assert.Equal(12.0, Tin.FindElevationAtXY(10, 5), 6)
        Assert.Equal(14.5, Tin.FindElevationAtXY(15, 15), 6)
        Assert.Equal("", Tin.Description)
    End Sub

    ' SurFilImp: a LandXML file site.xml with one surface (points E,N,Z (0,0,10) (20,0,12) (20,20,16) (0,20,14), the
    ' plane 10 + 0.1 x + 0.2 y, two faces): a TIN surface named after the file, 4 points, 12 at (10, 5) and 14.5 at (15, 15).
    <Fact>
    Public Sub SurFilImp_ImportsLandXmlAsTin()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "tt-xml-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(Dir)
        Dim FilNam As String = IO.Path.Combine(Dir, "site.xml")
        IO.File.WriteAllText(FilNam, "<?xml version=""1.0""?><LandXML xmlns=""http://www.landxml.org/schema/LandXML-1.2"" version=""1.2""><Surfaces>" &
                             "<Surface name=""Ground""><Definition surfType=""TIN""><Pnts><P id=""1"">0 0 10</P><P id=""2"">0 20 12</P>" &
                             "<P id=""3"">20 20 16</P><P id=""4"">20 0 14</P></Pnts><Faces><F>1 2 3</F><F>1 3 4</F></Faces></Definition></Surface>" &
                             "</Surfaces></LandXML>")
        ImportsSite(Doc, FilNam)
    End Sub

    ' SurFilImp: a VTP TIN file site.itf (TIN01: the same four points and two faces as site.xml above) is read by the
    ' program: a TIN surface site, 4 points, 12 at (10, 5) and 14.5 at (15, 15).
    <Fact>
    Public Sub SurFilImp_ImportsItfAsTin()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim FilNam As String = IO.Path.Combine(IO.Path.GetTempPath(), "tt-itf-" & Guid.NewGuid().ToString("N"), "site.itf")
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(FilNam))
        Using Wrt As New IO.BinaryWriter(IO.File.Create(FilNam), Text.Encoding.ASCII)
            Wrt.Write("TIN01".ToCharArray()) : Wrt.Write(4) : Wrt.Write(2) : Wrt.Write(21) : Wrt.Write(0)
            For Each P As Double() In {({0.0, 0, 10}), ({20.0, 0, 12}), ({20.0, 20, 16}), ({0.0, 20, 14})}
                Wrt.Write(P(0)) : Wrt.Write(P(1)) : Wrt.Write(CSng(P(2)))
            Next
            For Each Id As UInteger In {0UI, 1UI, 2UI, 0UI, 2UI, 3UI}
                Wrt.Write(Id)
            Next
        End Using
        ImportsSite(Doc, FilNam)
    End Sub

    ' SurFilImp: a LandXML file ell.xml, an L of six points P1 (0,200,1) P2 (20,200,2) P3 (20,210,3) P4 (10,210,4)
    ' P5 (10,220,5) P6 (0,220,6) and the faces P1P2P3, P1P3P4, P1P4P6, P4P5P6: the surface is those 4 faces, nothing in
    ' the notch P3-P5-P4 (14,213), and at (15,202) in P1P2P3 (z = 1 + 0.05x + 0.1(y - 200)) 1.95.
    <Fact>
    Public Sub SurFilImp_ImportsLandXmlOnItsFacesOnly()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim FilNam As String = IO.Path.Combine(IO.Path.GetTempPath(), "tt-xml-" & Guid.NewGuid().ToString("N"), "ell.xml")
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(FilNam))
        IO.File.WriteAllText(FilNam, "<LandXML><Surfaces><Surface name=""Ell""><Definition surfType=""TIN""><Pnts><P id=""1"">200 0 1</P><P id=""2"">200 20 2</P>" &
                             "<P id=""3"">210 20 3</P><P id=""4"">210 10 4</P><P id=""5"">220 10 5</P><P id=""6"">220 0 6</P></Pnts>" &
                             "<Faces><F>1 2 3</F><F>1 3 4</F><F>1 4 6</F><F>4 5 6</F></Faces></Definition></Surface></Surfaces></LandXML>")
        FormDriver.AnswerNextFileDialog(FilNam)
        SurCmdUtils.Import()
        Dim Tin As CivDb.TinSurface = CType(Assert.Single(SurfaceTests.Surfaces(Doc.Database)), CivDb.TinSurface)
        Assert.Equal(4, Tin.Triangles.Count)
        Assert.Throws(Of Autodesk.Civil.PointNotOnEntityException)(Function() Tin.FindElevationAtXY(14, 213))
        Assert.Equal(1.95, Tin.FindElevationAtXY(15, 202), 6)
    End Sub

    ' SurFilImp: a ridge as an ESRI UnGenTin file ridge.net, nodes (0,10,10) (20,5,0) (40,10,10) (20,15,0) and two faces
    ' that share the long diagonal (0,10)-(40,10) (a fresh triangulation takes the short one, giving 5 and 0 below): a
    ' TIN surface on the file's faces, 10 at (10, 10) and at (20, 10), described as the file is ("Imported .NET file ...").
    <Fact>
    Public Sub SurFilImp_ImportsNetOnItsFaces()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim FilNam As String = IO.Path.Combine(IO.Path.GetTempPath(), "tt-net-" & Guid.NewGuid().ToString("N"), "ridge.net")
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(FilNam))
        IO.File.WriteAllLines(FilNam, {"NODES", "1 0 10 10", "2 20 5 0", "3 40 10 10", "4 20 15 0", "EDGES", "1 1 2 1", "2 2 3 1", "3 3 1 2", "4 3 4 1", "5 4 1 1", "TRIANGLES", "1 1 2 3", "2 3 4 5"})
        FormDriver.AnswerNextFileDialog(FilNam)
        SurCmdUtils.Import()
        Dim Tin As CivDb.TinSurface = CType(Assert.Single(SurfaceTests.Surfaces(Doc.Database)), CivDb.TinSurface)
        Assert.Equal(10.0, Tin.FindElevationAtXY(10, 10), 6)
        Assert.Equal(10.0, Tin.FindElevationAtXY(20, 10), 6)
        Assert.Equal("Imported .NET file " & FilNam, Tin.Description)
    End Sub

End Class
