' Fetches terrain elevations from web services for geographic points, one point at a time or in
' batches, and turns cached elevation image tiles into 3D points. The provider given to the
' constructor decides which query each elevation method builds. Every request goes through
' WebProcess, which returns the response text or an empty string. ElevAtPoints batches Bing and
' Google queries fifty points at a time and reuses ElevAtPoint for USGS. TilePoints reads the
' Index flag, which must be set before the call, and when it is on stores a mesh index that
' MeshData then returns.
Imports System.Drawing
Imports System.Drawing.Color
Imports System.Math
Imports System.Net
Imports System.Xml

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports DotNetSupp

Public Class ComWebElev
 Enum WebProvider
  None
  Bing
  Google
  USGS
 End Enum
 ''' <summary>
 ''' A value of None matches no Case, so ElevAtPoint returns Double.MinValue and ElevAtPoints
 ''' returns an empty list.
 ''' </summary>
 Private _ProIdv As WebProvider
 Private _ApiKey As String = ""
 Private _BldInd As Boolean = False 'Mesh Index Generation
 Private _BldLst As New List(Of Integer)
 Sub New(ProIdv As WebProvider)
  _ProIdv = ProIdv
 End Sub
 Sub New(ProIdv As WebProvider, UseKey As String)
  _ProIdv = ProIdv
  _ApiKey = UseKey
 End Sub
 Property ApiKey As String
  Get
   Return _ApiKey
  End Get
  Set(value As String)
   _ApiKey = value
  End Set
 End Property
 ''' <summary>
 ''' Any failure in creating, sending or reading the request is caught and leaves the empty string
 ''' as the result. Callers check for that with GenStrings.IsValid.
 ''' </summary>
 Private Function WebProcess(QryStr As String) As String
  WebProcess = String.Empty
  Try
   Dim HttReq As HttpWebRequest = WebRequest.Create(QryStr)
   Using HttRes As WebResponse = HttReq.GetResponse
    Using SreRdr As New IO.StreamReader(HttRes.GetResponseStream)
     WebProcess = SreRdr.ReadToEnd()
     SreRdr.Close()
    End Using
   End Using
  Catch Excp As Exception
  End Try
 End Function
 Public Function ElevAtPoint(GeoPnt As Point3d) As Double
  ' Double.MinValue stays the result when a missing key, an empty response or an unmatched
  ' provider skips the assignment.
  ElevAtPoint = Double.MinValue
  Select Case _ProIdv
   Case WebProvider.Bing
    If GenStrings.IsValid(_ApiKey) Then
     Dim ComUrl As String = "http://dev.virtualearth.net/REST/v1/Elevation/List?points=[y],[x]&output=xml&key=" & _ApiKey
     ' Invariant culture keeps a dot as the decimal separator whatever the machine's locale. Y
     ' fills the first placeholder, so the query reads Y,X, for example points=40.5,-105.25.
     Dim EvlCmd As String = ComUrl.Replace("[x]", GeoPnt.X.ToString(Globalization.CultureInfo.InvariantCulture)).Replace("[y]", GeoPnt.Y.ToString(Globalization.CultureInfo.InvariantCulture))
     Dim ResStr As String = WebProcess(EvlCmd)
     If GenStrings.IsValid(ResStr) Then ElevAtPoint = GenStrings.ToDouble(GenStrings.Extract(ResStr, "<Elevations><int>", "</int></Elevations>"))
    End If
   Case WebProvider.Google
    Dim ComUrl As String = "https://maps.googleapis.com/maps/api/elevation/xml?locations=[y],[x]"
    ' Unlike Bing, Google is queried even when no key is set.
    If GenStrings.IsValid(_ApiKey) Then ComUrl &= "&key=" & _ApiKey
    Dim EvlCmd As String = ComUrl.Replace("[x]", GeoPnt.X.ToString(Globalization.CultureInfo.InvariantCulture)).Replace("[y]", GeoPnt.Y.ToString(Globalization.CultureInfo.InvariantCulture))
    Dim ResStr As String = WebProcess(EvlCmd)
    If GenStrings.IsValid(ResStr) Then ElevAtPoint = GenStrings.ToDouble(GenStrings.Extract(ResStr, "<elevation>", "</elevation>"))
   Case WebProvider.USGS
    Dim ComUrl As String = "http://nationalmap.gov/epqs/pqs.php?x=[x]&y=[y]&units=Meters&output=xml"
    Dim EvlCmd As String = ComUrl.Replace("[x]", GeoPnt.X.ToString(Globalization.CultureInfo.InvariantCulture)).Replace("[y]", GeoPnt.Y.ToString(Globalization.CultureInfo.InvariantCulture))
    Dim ResStr As String = WebProcess(EvlCmd)
    If GenStrings.IsValid(ResStr) Then ElevAtPoint = GenStrings.ToDouble(GenStrings.Extract(ResStr, "<Elevation>", "</Elevation>"))
  End Select
 End Function
 Public Function ElevAtPoints(GeoPts As List(Of Point3d)) As List(Of Double)
  'https://msdn.microsoft.com/en-us/library/dn306801.aspx
  ElevAtPoints = New List(Of Double)
  Select Case _ProIdv
   Case WebProvider.Bing
    If Not (GenStrings.IsValid(_ApiKey)) Then Exit Select
    ' Points are sent in blocks of fifty. With 120 points the blocks are 0-49, 50-99 and 100-119,
    ' because the last block's end is clamped to the final index.
    Dim BlcSiz As Integer = 50, BlcBeg As Integer = 0, BlcEnd As Integer = BlcSiz - 1
    ProgressInit(ActEdt, "Evaluating: ", CLng(GeoPts.Count / BlcSiz))
    While BlcBeg < GeoPts.Count
     If BlcEnd > GeoPts.Count - 1 Then BlcEnd = GeoPts.Count - 1
     Dim ComLst As String = ""
     For Ind = BlcBeg To BlcEnd
      ' A comma goes before every pair after the first, so pairs and the coordinates inside them
      ' share one separator.
      ComLst &= IIf(ComLst.Length <> 0, ",", "")
      ComLst &= GeoPts(Ind).Y.ToString(Globalization.CultureInfo.InvariantCulture) & "," & GeoPts(Ind).X.ToString(Globalization.CultureInfo.InvariantCulture)
     Next
     Dim ComUrl As String = "http://dev.virtualearth.net/REST/v1/Elevation/List?points=" & ComLst & "&output=xml&key=" & _ApiKey
     Dim ResStr As String = WebProcess(ComUrl)
     If GenStrings.IsValid(ResStr) Then
      Dim XmlStr As String = GenStrings.Extract(ResStr, "<Elevations>", "</Elevations>")
      ' An Elevations body such as <int>12</int><int>15</int> becomes 12¦15, which splits into one
      ' value per point in request order.
      XmlStr = XmlStr.Replace("</int><int>", "¦").Replace("<int>", "").Replace("</int>", "")
      Dim XmlLst As New List(Of String)(XmlStr.Split("¦"c))
      For Each Xml As String In XmlLst
       ElevAtPoints.Add(GenStrings.ToDouble(Xml))
      Next
     End If
     ProgressBump(ActEdt)
     BlcBeg += BlcSiz : BlcEnd += BlcSiz
    End While
    ProgressStop(ActEdt)
   Case WebProvider.Google
    Dim BlcSiz As Integer = 50, BlcBeg As Integer = 0, BlcEnd As Integer = BlcSiz - 1
    ProgressInit(ActEdt, "Evaluating: ", CLng(GeoPts.Count / BlcSiz))
    While BlcBeg < GeoPts.Count
     If BlcEnd > GeoPts.Count - 1 Then BlcEnd = GeoPts.Count - 1
     Dim ComLst As String = ""
     For Ind = BlcBeg To BlcEnd
      ' Google separates locations with a pipe, and each location is written Y,X.
      ComLst &= IIf(ComLst.Length <> 0, "|", "")
      ComLst &= GeoPts(Ind).Y.ToString(Globalization.CultureInfo.InvariantCulture) & "," & GeoPts(Ind).X.ToString(Globalization.CultureInfo.InvariantCulture)
     Next
     Dim ComUrl As String = "https://maps.googleapis.com/maps/api/elevation/xml?locations=" & ComLst & "&sensor=false"
     If GenStrings.IsValid(_ApiKey) Then ComUrl &= "&key=" & _ApiKey
     Dim ResStr As String = WebProcess(ComUrl)
     If GenStrings.IsValid(ResStr) Then
      Dim XmlLoc As New XmlDocument
      XmlLoc.LoadXml(ResStr)
      Dim NodCol As XmlNodeList = XmlLoc.DocumentElement.ChildNodes
      ' Only result children are read, each giving the text of its elevation element; other
      ' children such as status are skipped.
      For Each NodLoc As XmlNode In NodCol
       If NodLoc.Name.ToUpper = "RESULT" Then
        Dim Elv As Double = GenStrings.ToDouble(NodLoc("elevation").InnerText)
        ElevAtPoints.Add(Elv)
       End If
      Next
     End If
     ProgressBump(ActEdt)
     BlcBeg += BlcSiz : BlcEnd += BlcSiz
    End While
    ProgressStop(ActEdt)
   Case WebProvider.USGS
    ProgressInit(ActEdt, "Evaluating: ", GeoPts.Count)
    ' Each point costs one request. A failed request adds Double.MinValue, so the count still
    ' matches and the list is not cleared.
    For Each GeoPnt In GeoPts
     ElevAtPoints.Add(ElevAtPoint(GeoPnt))
     ProgressBump(ActEdt)
    Next
    ProgressStop(ActEdt)
  End Select
  ' A failed or short block leaves fewer values than points. The whole list is then emptied, so a
  ' short result is dropped rather than returned misaligned.
  If ElevAtPoints.Count < GeoPts.Count Then ElevAtPoints.Clear()
 End Function
 Property Index As Boolean 'Mesh indexing bulding
  Get
   Return _BldInd
  End Get
  Set(BldInd As Boolean)
   _BldInd = BldInd
  End Set
 End Property
 ''' <summary>
 ''' Returns the stored list itself. Each TilePoints call made with Index on replaces it; until then
 ''' it is empty.
 ''' </summary>
 ReadOnly Property MeshData As List(Of Integer)
  Get
   Return _BldLst
  End Get
 End Property
 Public Function TilePoints(GeoExt As Extents3d, Optional ZomLev As Integer = 14) As List(Of Point3d)
  TilePoints = New List(Of Point3d)
  Dim ExtPth As String = MapDefault.GenWebFol
  ' Downloaded tiles are kept in this folder and reused whenever a file for the same zoom, column
  ' and row already exists.
  IO.Directory.CreateDirectory(ExtPth)
  Dim TilWin As Project.RowColWind = Project.TileWindow(GeoExt, ZomLev)
  For RowInd = TilWin.RowMin To TilWin.RowMax
   For ColInd = TilWin.ColMin To TilWin.ColMax
    Dim ImgPth As String = IO.Path.Combine(ExtPth, "ZEN-" & ZomLev & "-" & ColInd & "-" & RowInd & ".png")
    If Not (IO.File.Exists(ImgPth)) Then
     Dim ComUrl As String = "http://s3.amazonaws.com/elevation-tiles-prod/terrarium/" & ZomLev & "/" & ColInd & "/" & RowInd & ".png"
     Dim HttReq As HttpWebRequest = WebRequest.Create(ComUrl)
     Using HttRes As HttpWebResponse = HttReq.GetResponse
      Using EleImg As Image = Image.FromStream(HttRes.GetResponseStream)
       EleImg.Save(ImgPth)
      End Using
      HttRes.Close()
     End Using
    End If
    If IO.File.Exists(ImgPth) Then
     Dim mWeb As Bitmap = Image.FromFile(ImgPth)
     ' The corners of this tile and of the next diagonal tile give the bounds. From the first
     ' corner, X steps up and Y steps down by one pixel's span per pixel.
     Dim bndNW As Point3d = Project.TileCoordinates(ColInd + 0, RowInd + 0, ZomLev)
     Dim bndSE As Point3d = Project.TileCoordinates(ColInd + 1, RowInd + 1, ZomLev)
     Dim xStp As Double = (bndSE.X - bndNW.X) / GenInteger.ToDouble(mWeb.Width)
     Dim yStp As Double = (bndNW.Y - bndSE.Y) / GenInteger.ToDouble(mWeb.Height)
     Dim oPt3d As New Point3d
     Dim dElev As Double = 0, dXcrd As Double = 0, dYcrd As Double = bndNW.Y
     For imgH = 0 To mWeb.Height - 1
      dXcrd = bndNW.X
      For imgW = 0 To mWeb.Width - 1
       Dim oColr As Color = mWeb.GetPixel(imgW, imgH)
       ' Each pixel encodes elevation across its three channels. For example, R=128, G=100, B=128
       ' gives 32768+100+0.5-32768 = 100.5.
       dElev = (oColr.R * 256 + oColr.G + oColr.B / 256) - 32768
       oPt3d = New Point3d(dXcrd, dYcrd, dElev)
       ' Only points inside the requested extents are kept, so tiles on the edge contribute only
       ' part of their pixels.
       If GeoExt.Encloses(oPt3d, True) Then TilePoints.Add(New Point3d(dXcrd, dYcrd, dElev))
       dXcrd += xStp
      Next
      dYcrd -= yStp
     Next
     mWeb.Dispose()
    End If
   Next
  Next
  If _BldInd Then
   ' A separate list is scaled by 100000 before MeshIndex runs, so the returned points keep their
   ' original units.
   Dim MshPts As New List(Of Point3d)(TilePoints.ToArray)
   MshPts = MshPts.Scaled(100000)
   _BldLst = MshPts.MeshIndex
  End If
 End Function
End Class
