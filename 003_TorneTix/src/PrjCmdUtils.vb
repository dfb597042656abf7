Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices
Imports DotNetSupp
Imports System.IO

''' <summary>
''' Projection and coordinate commands. Coordinates in LL84 carry longitude in X and latitude in
''' Y. The web services are reached through the addresses kept under PrjWebSrv in the registry
''' (GeoCod, GnsQue, OsmMap, OsmVue, SlpTil); nothing is fetched while an address is empty.
''' </summary>
Public Module PrjCmdUtils

    '
    ' Settings and shared support
    '
    Public Function WebService(SrvKey As String) As String
        ' The address is read from the registry under the application key, in PrjWebSrv, value
        ' SrvKey; a missing value gives "".
        WebService = GenRegistry.RegGetValue(AppSupport.AppKey, "PrjWebSrv", SrvKey, "")
    End Function
    Public Function WebGet(SrvKey As String, ReqStr As String) As String
        ' An empty service address gives an empty answer and a message.
        WebGet = ""
        Dim SrvUrl As String = WebService(SrvKey)
        If GenStrings.IsInvalid(SrvUrl) Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Web service " + SrvKey + " not set!", True)
            Exit Function
        End If
        Using WebCli As New Net.WebClient
            WebCli.Encoding = System.Text.Encoding.UTF8
            ' The address and the request are joined by exactly one slash whether or not the
            ' stored address ends in one, and the answer is decoded as UTF-8; network errors are
            ' not caught here and reach the caller.
            WebGet = WebCli.DownloadString(SrvUrl.TrimEnd("/"c) + "/" + ReqStr)
        End Using
    End Function
    Private Function ParsePair(SrcStr As String, ByRef FstVal As Double, ByRef SecVal As Double, ByRef TrdVal As Double) As Boolean
        ' "a,b" or "a,b,c" (invariant decimals); anything else is refused.
        ParsePair = False
        ' Two or three comma-separated parts are accepted: "12.5, 7" gives 12.5 and 7 after Trim,
        ' while "5" or "1,2,3,4" is refused. With invariant culture, only a point can serve as the
        ' decimal separator.
        Dim SrcLst As New List(Of String)(SrcStr.Split(","c))
        If SrcLst.Count < 2 Or SrcLst.Count > 3 Then Exit Function
        If Not Double.TryParse(SrcLst(0).Trim, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, FstVal) Then Exit Function
        If Not Double.TryParse(SrcLst(1).Trim, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, SecVal) Then Exit Function
        ' The third value is zero for two-part input; on a False result the ByRef values may
        ' already hold the parts parsed before the failure.
        TrdVal = 0.0
        If SrcLst.Count = 3 Then
            If Not Double.TryParse(SrcLst(2).Trim, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, TrdVal) Then Exit Function
        End If
        ParsePair = True
    End Function
    ''' <summary>
    ''' The template picked here is filled by Project.TemplateUpdate in AltLabels and stored with
    ''' the marker data in GeoMrkCmds.
    ''' </summary>
    Private Function AltTemplate(SysNam As String) As String
        'spherical or planar template of the alternate system
        AltTemplate = IIf(Project.IsProjected(SysNam), AppSupport.AppAltPln, AppSupport.AppAltSph)
    End Function
    ''' <summary>
    ''' Model space is opened for write inside the caller's transaction on each call; the text goes
    ''' at InsPnt and its ObjectId is returned.
    ''' </summary>
    Private Function AddText(AcTrans As Transaction, InsPnt As Point3d, TxtStr As String) As ObjectId
        Dim ModRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
        Using AcMTxt As New MText
            AcMTxt.SetDatabaseDefaults()
            AcMTxt.Location = InsPnt
            AcMTxt.Contents = TxtStr
            ModRec.AppendEntity(AcMTxt) : AcTrans.AddNewlyCreatedDBObject(AcMTxt, True)
            AddText = AcMTxt.ObjectId
        End Using
    End Function
    ''' <summary>
    ''' Model space is opened for write inside the caller's transaction on each call; the point goes
    ''' at InsPnt and its ObjectId is returned.
    ''' </summary>
    Private Function AddPoint(AcTrans As Transaction, InsPnt As Point3d) As ObjectId
        Dim ModRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
        Using AcPnt As New DBPoint(InsPnt)
            AcPnt.SetDatabaseDefaults()
            ModRec.AppendEntity(AcPnt) : AcTrans.AddNewlyCreatedDBObject(AcPnt, True)
            AddPoint = AcPnt.ObjectId
        End Using
    End Function
    Private Sub SetUpdate(AcEnt As Entity, UpdCod As String, ParamArray UpdVal() As String)
        'DSCT_UPDATE data read back by AppCommand.ObjectUpdate
        SupExtDatabase.RegAppAdd(SupExtDatabase.ActDbs, "DSCT_UPDATE")
        Using ResBuf As New ResultBuffer
            ResBuf.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSCT_UPDATE"))
            ' The first string after the application name is the update code and the rest are its
            ' values, in the order passed; assigning XData replaces any earlier DSCT_UPDATE data
            ' on the entity.
            ResBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, UpdCod))
            For Each UpdStr In UpdVal
                ResBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, UpdStr))
            Next
            AcEnt.XData = ResBuf
        End Using
    End Sub
    Private Function SelectIds(PrmStr As String, DxfNam As String) As List(Of ObjectId)
        SelectIds = New List(Of ObjectId)
        Dim SelOpt As New PromptSelectionOptions
        SelOpt.MessageForAdding = PrmStr
        ' The filter matches the DXF entity type name, so only entities of that one type can be
        ' selected; a cancelled or empty selection returns an empty list, never Nothing.
        Dim SelFlt As New SelectionFilter({New TypedValue(DxfCode.Start, DxfNam)})
        Dim SelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SelOpt, SelFlt)
        If SelRes.Status = PromptStatus.OK Then SelectIds.AddRange(SelRes.Value.GetObjectIds)
    End Function
    Private Function AskString(PrmStr As String) As String
        AskString = ""
        Dim StrOpt As New PromptStringOptions(PrmStr)
        ' Spaces are allowed so that addresses and file paths come through whole; a cancelled
        ' prompt returns "", the same as empty input, and callers take "" as "stop".
        StrOpt.AllowSpaces = True
        Dim StrRes As PromptResult = SupExtEditor.ActEdt.GetString(StrOpt)
        If StrRes.Status = PromptStatus.OK Then AskString = StrRes.StringResult
    End Function

    '
    ' AC: a point typed in the alternate system, sent to the pending prompt in drawing units
    '
    Public Sub AltCrdEntry()
        Dim AltSys As String = AppSupport.AppAltSys
        Dim CrdStr As String = AskString(vbLf + "Coordinate in " + AltSys + " (X,Y[,Z]): ")
        Dim HorVal, VerVal, ElvVal As Double
        If ParsePair(CrdStr, HorVal, VerVal, ElvVal) Then
            ' The typed values are read as alternate-system X, Y and optional Z and transformed
            ' into the drawing system.
            Dim DwgPnt As Point3d = Project.TransformPoint(AltSys, Project.DwgCodeGet, New Point3d(HorVal, VerVal, ElvVal))
            ' Invariant formatting keeps a point as the decimal separator whatever the locale, and
            ' the trailing carriage return submits the string, so a command waiting for a point
            ' takes it as typed input.
            Dim AppStr As String = DwgPnt.X.ToString(Globalization.CultureInfo.InvariantCulture) & "," & DwgPnt.Y.ToString(Globalization.CultureInfo.InvariantCulture) & "," & DwgPnt.Z.ToString(Globalization.CultureInfo.InvariantCulture) & vbCr
            SupExtEditor.SendCommand(SupExtEditor.ActEdt, AppStr, False, True, True)
        ElseIf CrdStr <> "" Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Invalid coordinate!", True)
        End If
    End Sub

    '
    ' PrjAltUdp: COGO points get UDPs of the alternate system and AC2 data that keeps them current
    '
    Public Sub AltPointUdp()
        Dim AltSys As String = AppSupport.AppAltSys
        Dim PntLst As List(Of ObjectId) = SelectIds("Select COGO points: ", "AECC_COGO_POINT")
        If PntLst.Count = 0 Then Exit Sub
        Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            'the classification and the three UDPs of this system
            Dim ClsNam As String = "C3DTools.AltCoord"
            Dim ClsCol As UDPClassificationCollection = UDPClassificationCollection.GetPointUDPClassifications(SupExtDatabase.ActDbs)
            ' The classification is found or created, and a UDP is created only when missing, so
            ' running the command again for the same system adds no duplicates.
            Dim ClsObj As UDPClassification = If(ClsCol.Contains(ClsNam), ClsCol.Item(ClsNam), Nothing)
            If ClsObj Is Nothing Then ClsObj = ClsCol.Add(ClsNam)
            Dim IsPrj As Boolean = Project.IsProjected(AltSys)
            For Each UdpNam In {"Northing", "Easting", "Elevation"}
                Dim FulNam As String = AltSys + "_" + UdpNam
                If Not ClsObj.UDPs.Contains(FulNam) Then
                    ' Every UDP starts as a plain Coordinate; for a system that is not projected,
                    ' Northing and Easting become Latitude and Longitude, and Elevation is always
                    ' Elevation.
                    Dim UdpTyp As AttributeTypeInfoDoubleDataType = AttributeTypeInfoDoubleDataType.Coordinate
                    If Not IsPrj And UdpNam = "Northing" Then UdpTyp = AttributeTypeInfoDoubleDataType.Latitude
                    If Not IsPrj And UdpNam = "Easting" Then UdpTyp = AttributeTypeInfoDoubleDataType.Longitude
                    If UdpNam = "Elevation" Then UdpTyp = AttributeTypeInfoDoubleDataType.Elevation
                    ClsObj.CreateUDP(New AttributeTypeInfoDouble(FulNam) With {.DataType = UdpTyp})
                End If
            Next
            For Each PntOid In PntLst
                ' Each point gets the AC2 code with the system name and is then refreshed by
                ' ObjectUpdate, while the transaction that holds it open for write is still open.
                Dim AcEnt As Entity = AcTrans.GetObject(PntOid, OpenMode.ForWrite)
                SetUpdate(AcEnt, "AC2", AltSys)
                AppCommand.ObjectUpdate(PntOid)
            Next
            AcTrans.Commit()
        End Using
        ' The reported count is the number of points selected.
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Points Updated: " + PntLst.Count.ToString, True)
    End Sub

    '
    ' PrjAltLbl: picked points labelled with their alternate coordinates
    '
    Public Sub AltLabels()
        Dim AltSys As String = AppSupport.AppAltSys
        Dim DwgSys As String = Project.DwgCodeGet
        Dim LblCnt As Integer = 0
        Do
            Dim PntRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(vbLf + "Label point: ")
            If PntRes.Status <> PromptStatus.OK Then Exit Do
            ' The picked point is transformed into the alternate system, and the template is
            ' filled with those coordinates at AppAltDec decimals.
            Dim AltPnt As Point3d = Project.TransformPoint(DwgSys, AltSys, PntRes.Value)
            Dim LblStr As String = Project.TemplateUpdate(AltTemplate(AltSys), AltSys, AltPnt, AppSupport.AppAltDec)
            ' Each label has its own transaction and is committed before the next pick, so labels
            ' already placed stay when the loop is ended with Esc.
            Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                AddText(AcTrans, PntRes.Value, LblStr)
                AcTrans.Commit()
            End Using
            LblCnt += 1
        Loop
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Labels Added: " + LblCnt.ToString, True)
    End Sub

    '
    ' PrjExtOpt: assign the drawing's system to other drawings (files)
    '
    Public Sub SetExternalDwgs()
        Dim SysNam As String = AskString(vbLf + "Coordinate system <" + Project.DwgCodeGet + ">: ")
        ' Enter accepts the current drawing's system; the check below then catches the case where
        ' that is also blank.
        If SysNam = "" Then SysNam = Project.DwgCodeGet
        If GenStrings.IsInvalid(SysNam) Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No coordinate system!", True)
            Exit Sub
        End If
        Dim DwgCnt As Integer = 0
        Do
            Dim DwgFil As String = AskString(vbLf + "Drawing file: ")
            If DwgFil = "" Then Exit Do
            ' A missing file is reported and skipped without ending the loop, and only drawings
            ' that are saved are counted.
            If Not File.Exists(DwgFil) Then
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Not found: " + DwgFil, True)
                Continue Do
            End If
            ' The file is read into a side database with no document and no default drawing, so
            ' the target drawing is never opened in the editor.
            Using ExtDbs As New Database(False, True)
                ExtDbs.ReadDwgFile(DwgFil, FileShare.ReadWrite, True, "")
                Using ExtTrn As Transaction = ExtDbs.TransactionManager.StartTransaction
                    ' Any existing geo-location object is erased; the empty Catch lets drawings
                    ' that have none go on to the next step.
                    Try
                        Dim OldGeo As GeoLocationData = ExtTrn.GetObject(ExtDbs.GeoDataObject, OpenMode.ForWrite)
                        OldGeo.EraseFromDb()
                    Catch ex As Exception
                    End Try
                    ' The new object is tied to model space before PostToDb adds it to the file's
                    ' database, and the system name is set on the object once it is posted.
                    Dim NewGeo As New GeoLocationData
                    NewGeo.BlockTableRecordId = SymbolUtilityServices.GetBlockModelSpaceId(ExtDbs)
                    NewGeo.PostToDb()
                    NewGeo.CoordinateSystem = SysNam
                    ExtTrn.Commit()
                End Using
                ' The drawing is written back over the same path in the current DWG format.
                ExtDbs.SaveAs(DwgFil, DwgVersion.Current)
            End Using
            DwgCnt += 1
        Loop
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Drawings Assigned: " + DwgCnt.ToString, True)
    End Sub

    '
    ' PrjGeoCod: an address looked up by the geocoding service, marked at its place
    '
    Public Sub GeoCoding()
        Dim AdrStr As String = AskString(vbLf + "Address: ")
        If AdrStr = "" Then Exit Sub
        ' The address is URL-escaped; the answer is expected to be a JSON array of objects with
        ' lon, lat and display_name, and only the first hit is used.
        Dim AnsStr As String = WebGet("GeoCod", "search?format=json&q=" + Uri.EscapeDataString(AdrStr))
        Dim FndLst As List(Of Dictionary(Of String, String)) = JsonRecords(AnsStr)
        If FndLst.Count = 0 Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Address not found!", True)
            Exit Sub
        End If
        Dim FndRec = FndLst(0)
        ' Longitude goes in X and latitude in Y, the order FromLatLon expects.
        Dim GeoPnt As New Point3d(GenStrings.ToDouble(FndRec("lon")), GenStrings.ToDouble(FndRec("lat")), 0.0)
        Dim DwgPnt As Point3d = Project.FromLatLon(GeoPnt)
        Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ' The marker text is the name the service found, and its note keeps the address as
            ' typed.
            Dim MrkDat As New GeoMarker.MarkerData With {.InsPnt = DwgPnt, .TxtStr = FndRec("display_name"), .NotStr = AdrStr}
            GeoMarker.Add(MrkDat)
            AcTrans.Commit()
        End Using
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Found: " + FndRec("display_name"), True)
    End Sub
    ''' <summary>
    ''' Reads a flat JSON array of objects with string or number values (the geocoding answer).
    ''' </summary>
    Public Function JsonRecords(JsnStr As String) As List(Of Dictionary(Of String, String))
        JsonRecords = New List(Of Dictionary(Of String, String))
        If GenStrings.IsInvalid(JsnStr) Then Exit Function
        ' Each brace pair with no brace inside counts as one record; for example,
        ' [{"lat":"1.5","lon":"2"},{"lat":"3"}] gives two dictionaries.
        For Each ObjMat As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(JsnStr, "\{[^{}]*\}")
            Dim ObjRec As New Dictionary(Of String, String)
            ' A key is paired either with a quoted string, stored without its quotes but with any
            ' escapes as written, or with a bare number stored as its text. For example, "id":123
            ' gives "123". Values such as true, null or arrays are not matched, and a repeated key
            ' keeps its last value.
            For Each ValMat As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(ObjMat.Value, """([^""]+)""\s*:\s*(""((?:[^""\\]|\\.)*)""|[-0-9.eE+]+)")
                ObjRec(ValMat.Groups(1).Value) = IIf(ValMat.Groups(3).Success, ValMat.Groups(3).Value, ValMat.Groups(2).Value)
            Next
            JsonRecords.Add(ObjRec)
        Next
    End Function

    '
    ' PrjGeoInv: geodetic inverse between two picked points (distance on the ellipsoid, azimuths)
    '
    Public Sub GeoInverse()
        Dim BegRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(vbLf + "First point: ")
        If BegRes.Status <> PromptStatus.OK Then Exit Sub
        Dim EndRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(vbLf + "Second point: ")
        If EndRes.Status <> PromptStatus.OK Then Exit Sub
        ' ToLatLon returns longitude in X and latitude in Y, so Inverse receives Y before X for
        ' each point.
        Dim BegGeo As Point3d = Project.ToLatLon(BegRes.Value)
        Dim EndGeo As Point3d = Project.ToLatLon(EndRes.Value)
        Dim FwdAzi, RevAzi As Double
        Dim GeoDis As Double = Inverse(BegGeo.Y, BegGeo.X, EndGeo.Y, EndGeo.X, FwdAzi, RevAzi)
        ' The grid distance is the straight 3D distance in drawing units, echoed beside the
        ' ellipsoid distance for comparison.
        Dim GrdDis As Double = BegRes.Value.DistanceTo(EndRes.Value)
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Ellipsoid Distance (m): " + GeoDis.ToString("F3") +
                                "  Forward Azimuth: " + FwdAzi.ToString("F6") + "  Reverse Azimuth: " + RevAzi.ToString("F6") +
                                "  Grid Distance: " + GrdDis.ToString("F3"), True)
    End Sub
    ''' <summary>
    ''' Vincenty's inverse on the WGS84 ellipsoid; degrees in, metres and degrees out.
    ''' </summary>
    Public Function Inverse(BegLat As Double, BegLon As Double, EndLat As Double, EndLon As Double, ByRef FwdAzi As Double, ByRef RevAzi As Double) As Double
        Const MajAxi As Double = 6378137.0, Flat As Double = 1 / 298.257223563
        ' The semi-minor axis is derived from the semi-major axis and the flattening.
        Dim MinAxi As Double = MajAxi * (1 - Flat)
        Dim DegRad As Double = Math.PI / 180.0
        Dim LonDif As Double = (EndLon - BegLon) * DegRad
        ' These are the reduced latitudes, from tan U = (1 − f) · tan φ, with their sines and
        ' cosines used throughout the iteration.
        Dim RedOne As Double = Math.Atan((1 - Flat) * Math.Tan(BegLat * DegRad))
        Dim RedTwo As Double = Math.Atan((1 - Flat) * Math.Tan(EndLat * DegRad))
        Dim SinOne = Math.Sin(RedOne), CosOne = Math.Cos(RedOne), SinTwo = Math.Sin(RedTwo), CosTwo = Math.Cos(RedTwo)
        ' Lam starts at the longitude difference and is refined until it stops changing.
        Dim Lam As Double = LonDif, LamOld As Double, IteCnt As Integer = 0
        Dim SinSig, CosSig, Sig, SinAlp, CosSqA, Cos2Sm As Double
        Do
            Dim SinLam = Math.Sin(Lam), CosLam = Math.Cos(Lam)
            SinSig = Math.Sqrt((CosTwo * SinLam) ^ 2 + (CosOne * SinTwo - SinOne * CosTwo * CosLam) ^ 2)
            ' When sin σ is zero, as for two picks at the same place, the function returns a
            ' distance of 0 with both azimuths 0.
            If SinSig = 0 Then FwdAzi = 0 : RevAzi = 0 : Return 0.0
            CosSig = SinOne * SinTwo + CosOne * CosTwo * CosLam
            Sig = Math.Atan2(SinSig, CosSig)
            SinAlp = CosOne * CosTwo * SinLam / SinSig
            CosSqA = 1 - SinAlp * SinAlp
            ' For a line along the equator cos²α is 0, so cos 2σm is set to 0 rather than divided
            ' by zero.
            Cos2Sm = IIf(CosSqA <> 0, CosSig - 2 * SinOne * SinTwo / CosSqA, 0.0)
            Dim CorC As Double = Flat / 16 * CosSqA * (4 + Flat * (4 - 3 * CosSqA))
            LamOld = Lam
            Lam = LonDif + (1 - CorC) * Flat * SinAlp * (Sig + CorC * SinSig * (Cos2Sm + CorC * CosSig * (-1 + 2 * Cos2Sm * Cos2Sm)))
            IteCnt += 1
        Loop While Math.Abs(Lam - LamOld) > 0.000000000001 And IteCnt < 200
        ' u² comes from cos²α and the two axes; the series A and B and the correction Δσ then give
        ' the distance s = b · A · (σ − Δσ) in metres.
        Dim USq As Double = CosSqA * (MajAxi * MajAxi - MinAxi * MinAxi) / (MinAxi * MinAxi)
        Dim CofA As Double = 1 + USq / 16384 * (4096 + USq * (-768 + USq * (320 - 175 * USq)))
        Dim CofB As Double = USq / 1024 * (256 + USq * (-128 + USq * (74 - 47 * USq)))
        Dim DelSig As Double = CofB * SinSig * (Cos2Sm + CofB / 4 * (CosSig * (-1 + 2 * Cos2Sm * Cos2Sm) - CofB / 6 * Cos2Sm * (-3 + 4 * SinSig * SinSig) * (-3 + 4 * Cos2Sm * Cos2Sm)))
        Inverse = MinAxi * CofA * (Sig - DelSig)
        ' Adding 360 and taking Mod 360 maps the atan2 result into [0, 360); for example, −90
        ' becomes 270.
        FwdAzi = (Math.Atan2(CosTwo * Math.Sin(Lam), CosOne * SinTwo - SinOne * CosTwo * Math.Cos(Lam)) / DegRad + 360.0) Mod 360.0
        ' RevAzi is the direction of travel at the second point, continuing the line; it is not
        ' the bearing back to the first point.
        RevAzi = (Math.Atan2(CosOne * Math.Sin(Lam), -SinOne * CosTwo + CosOne * SinTwo * Math.Cos(Lam)) / DegRad + 360.0) Mod 360.0
    End Function

    '
    ' PrjGooMap: a picked point as a map link (or a typed link back to a point)
    '
    Public Sub GooMapCmds()
        Dim KwdOpt As New PromptKeywordOptions(vbLf + "Map link [Link/Point]: ")
        KwdOpt.Keywords.Add("Link") : KwdOpt.Keywords.Add("Point")
        Dim KwdRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(KwdOpt)
        If KwdRes.Status <> PromptStatus.OK Then Exit Sub
        Select Case KwdRes.StringResult
            Case "Link"
                Dim PntRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(vbLf + "Point: ")
                If PntRes.Status <> PromptStatus.OK Then Exit Sub
                Dim GeoPnt As Point3d = Project.ToLatLon(PntRes.Value)
                ' The link is the OsmMap address followed by ?q=lat,lon at seven invariant
                ' decimals, with latitude first, and it is both copied to the clipboard and
                ' echoed.
                Dim LnkStr As String = WebService("OsmMap") + "?q=" + GeoPnt.Y.ToString("F7", Globalization.CultureInfo.InvariantCulture) + "," + GeoPnt.X.ToString("F7", Globalization.CultureInfo.InvariantCulture)
                Clipboard.SetText(LnkStr)
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> " + LnkStr, True)
            Case "Point"
                Dim LnkStr As String = AskString(vbLf + "Map link or Lat,Lon: ")
                ' The first "number, number" pair anywhere in the text is used, so a pasted link
                ' carrying coordinates works as well as a typed "lat,lon". Only an optional minus,
                ' digits and a decimal point are matched, and group 1 is the latitude.
                Dim LatLon As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(LnkStr, "(-?[0-9]+\.?[0-9]*)\s*,\s*(-?[0-9]+\.?[0-9]*)")
                If Not LatLon.Success Then Exit Sub
                ' The pair is swapped so that longitude goes in X and latitude in Y before
                ' FromLatLon turns it into a drawing point.
                Dim GeoPnt As New Point3d(GenStrings.ToDouble(LatLon.Groups(2).Value), GenStrings.ToDouble(LatLon.Groups(1).Value), 0.0)
                Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    AddPoint(AcTrans, Project.FromLatLon(GeoPnt))
                    AcTrans.Commit()
                End Using
        End Select
    End Sub

    '
    ' PrjMrkCmd: geo position markers labelled in the alternate system (AC1 data keeps the text current)
    '
    Public Sub GeoMrkCmds()
        Dim KwdOpt As New PromptKeywordOptions(vbLf + "Markers [Add/Update]: ")
        KwdOpt.Keywords.Add("Add") : KwdOpt.Keywords.Add("Update")
        Dim KwdRes As PromptResult = SupExtEditor.ActEdt.GetKeywords(KwdOpt)
        If KwdRes.Status <> PromptStatus.OK Then Exit Sub
        Dim AltSys As String = AppSupport.AppAltSys
        Select Case KwdRes.StringResult
            Case "Add"
                Do
                    Dim PntRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(vbLf + "Marker point: ")
                    If PntRes.Status <> PromptStatus.OK Then Exit Do
                    Dim TplStr As String = AltTemplate(AltSys)
                    Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                        ' The marker starts with empty text and the system name as its note.
                        ' SetUpdate then stores AC1 with the system and the template, and
                        ' ObjectUpdate fills in the text from that data.
                        Dim MrkDat As New GeoMarker.MarkerData With {.InsPnt = PntRes.Value, .TxtStr = "", .NotStr = AltSys}
                        Dim MrkOid As ObjectId = GeoMarker.Add(MrkDat)
                        ' The id returned by GeoMarker.Add is opened for write through the same
                        ' transaction, so the marker and its data are committed together.
                        SetUpdate(AcTrans.GetObject(MrkOid, OpenMode.ForWrite), "AC1", AltSys, TplStr)
                        AppCommand.ObjectUpdate(MrkOid)
                        AcTrans.Commit()
                    End Using
                Loop
            Case "Update"
                ' Only selected markers that carry DSCT_UPDATE data are refreshed; the others are
                ' passed over without a message.
                Dim MrkLst As List(Of ObjectId) = SelectIds("Select markers: ", "POSITIONMARKER")
                Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    For Each MrkOid In MrkLst
                        Dim AcEnt As Entity = AcTrans.GetObject(MrkOid, OpenMode.ForRead)
                        If AcEnt.GetXDataForApplication("DSCT_UPDATE") IsNot Nothing Then AppCommand.ObjectUpdate(MrkOid)
                    Next
                    AcTrans.Commit()
                End Using
        End Select
    End Sub

    '
    ' PrjGtfExp / PrjGtfImp: GTFS stops (stops.txt) to and from the drawing
    '
    Public Sub GtfsExport()
        Dim PntLst As List(Of ObjectId) = SelectIds("Select stop points: ", "POINT")
        If PntLst.Count = 0 Then Exit Sub
        Dim OutFol As String = AskString(vbLf + "GTFS folder: ")
        If OutFol = "" Then Exit Sub
        ' The folder is created if it is missing, and an existing stops.txt in it is overwritten.
        Directory.CreateDirectory(OutFol)
        Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Using OutWrt As New StreamWriter(Path.Combine(OutFol, "stops.txt"))
                OutWrt.WriteLine("stop_id,stop_name,stop_lat,stop_lon")
                Dim StpIdx As Integer = 0
                For Each PntOid In PntLst
                    Dim AcPnt As DBPoint = AcTrans.GetObject(PntOid, OpenMode.ForRead)
                    Dim GeoPnt As Point3d = Project.ToLatLon(AcPnt.Position)
                    StpIdx += 1
                    ' stop_id runs from 1 in selection order and stop_name is the entity handle,
                    ' with latitude then longitude at seven invariant decimals so the separator is
                    ' a point in any locale.
                    OutWrt.WriteLine(String.Format(Globalization.CultureInfo.InvariantCulture, "{0},{1},{2:F7},{3:F7}", StpIdx, PntOid.Handle.ToString, GeoPnt.Y, GeoPnt.X))
                Next
            End Using
            AcTrans.Commit()
        End Using
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Stops Written: " + PntLst.Count.ToString, True)
    End Sub
    Public Sub GtfsImport()
        Dim InpFol As String = AskString(vbLf + "GTFS folder: ")
        Dim StpFil As String = Path.Combine(InpFol, "stops.txt")
        If Not File.Exists(StpFil) Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No stops.txt found!", True)
            Exit Sub
        End If
        Dim StpCnt As Integer = 0
        Dim RecLst As New List(Of String)(File.ReadAllLines(StpFil))
        ' Columns are found by header name, so they may come in any order; stop_lat and stop_lon
        ' are required, while stop_name is optional.
        Dim HdrLst As New List(Of String)(RecLst(0).Trim.Split(","c))
        Dim NamIdx = HdrLst.IndexOf("stop_name"), LatIdx = HdrLst.IndexOf("stop_lat"), LonIdx = HdrLst.IndexOf("stop_lon")
        If LatIdx < 0 Or LonIdx < 0 Then Exit Sub
        Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            For Each SrcRec In RecLst.Skip(1)
                ' Lines are split on plain commas, and a line with fewer fields than the header, a
                ' blank one for example, is skipped.
                Dim ValLst As New List(Of String)(SrcRec.Split(","c))
                If ValLst.Count < HdrLst.Count Then Continue For
                ' Longitude goes in X and latitude in Y; each stop becomes a point, plus text with
                ' its name when a stop_name column exists, and all of them share one transaction.
                Dim GeoPnt As New Point3d(GenStrings.ToDouble(ValLst(LonIdx)), GenStrings.ToDouble(ValLst(LatIdx)), 0.0)
                Dim DwgPnt As Point3d = Project.FromLatLon(GeoPnt)
                AddPoint(AcTrans, DwgPnt)
                If NamIdx > -1 Then AddText(AcTrans, DwgPnt, ValLst(NamIdx))
                StpCnt += 1
            Next
            AcTrans.Commit()
        End Using
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Stops Read: " + StpCnt.ToString, True)
    End Sub

    '
    ' PrjOsmVue / PrjOsmImp / PrjSlpTil: OpenStreetMap view, data and tiles
    '
    Public Sub OsmSetView()
        Dim LnkStr As String = AskString(vbLf + "Map link (#map=zoom/lat/lon) or Lat,Lon: ")
        ' The input can be a link with "map=zoom/lat/lon" or a plain "lat,lon" or "lat/lon"; for
        ' example, "#map=15/45.07/7.68" gives zoom 15, latitude 45.07 and longitude 7.68.
        Dim MapMat As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(LnkStr, "(?:map=([0-9]+)/)?(-?[0-9]+\.?[0-9]*)\s*[,/]\s*(-?[0-9]+\.?[0-9]*)")
        If Not MapMat.Success Then Exit Sub
        ' With no zoom in the text, level 16 is used.
        Dim ZomLev As Integer = IIf(MapMat.Groups(1).Success, CInt(Val(MapMat.Groups(1).Value)), 16)
        Dim GeoPnt As New Point3d(GenStrings.ToDouble(MapMat.Groups(3).Value), GenStrings.ToDouble(MapMat.Groups(2).Value), 0.0)
        'the view covers the tile of this zoom level round the place
        Dim TilItm As Project.RowColItem = Project.TileNumbers(GeoPnt, ZomLev)
        ' The tile's corner coordinates are converted to drawing points and gathered into extents,
        ' and the view is zoomed to that window.
        Dim TilPts As List(Of Point3d) = Project.FromLatLon(Project.TileExtents(TilItm, ZomLev))
        Dim TilExt As New Extents3d
        For Each TilPnt In TilPts
            TilExt.AddPoint(TilPnt)
        Next
        SupExtEditor.ZoomWindow(SupExtEditor.ActEdt, TilExt.MinPoint, TilExt.MaxPoint)
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> View: " + Project.FromLatLon(GeoPnt).ToString, True)
    End Sub
    Public Sub OsmGetData()
        Dim CorOne As PromptPointResult = SupExtEditor.ActEdt.GetPoint(vbLf + "First corner: ")
        If CorOne.Status <> PromptStatus.OK Then Exit Sub
        Dim CorTwo As PromptPointResult = SupExtEditor.ActEdt.GetCorner(vbLf + "Other corner: ", CorOne.Value)
        If CorTwo.Status <> PromptStatus.OK Then Exit Sub
        Dim BoxExt As New Extents3d(CorOne.Value, CorTwo.Value)
        ' The window is moved into Project.GeoSys, so X is longitude and the bounding box reads
        ' minLon,minLat,maxLon,maxLat at seven invariant decimals.
        Dim GeoExt As Extents3d = Project.TransformExtents(Project.DwgCodeGet, Project.GeoSys, BoxExt)
        Dim BoxStr As String = String.Format(Globalization.CultureInfo.InvariantCulture, "{0:F7},{1:F7},{2:F7},{3:F7}", GeoExt.MinPoint.X, GeoExt.MinPoint.Y, GeoExt.MaxPoint.X, GeoExt.MaxPoint.Y)
        Dim OsmStr As String = WebGet("OsmMap", "api/0.6/map?bbox=" + BoxStr)
        ' An empty answer, as when no service address is set, ends the command; XML that fails to
        ' parse is not caught.
        If GenStrings.IsInvalid(OsmStr) Then Exit Sub
        Dim OsmDoc As New Xml.XmlDocument
        OsmDoc.LoadXml(OsmStr)
        'nodes by id, then each way as a polyline on a layer of its main tag
        Dim NodDic As New Dictionary(Of String, Point3d)
        ' Every node is stored by id as a drawing point before any way is read, because ways refer
        ' to nodes only by their ref.
        For Each NodElm As Xml.XmlElement In OsmDoc.SelectNodes("/osm/node")
            Dim GeoPnt As New Point3d(GenStrings.ToDouble(NodElm.GetAttribute("lon")), GenStrings.ToDouble(NodElm.GetAttribute("lat")), 0.0)
            NodDic(NodElm.GetAttribute("id")) = Project.FromLatLon(GeoPnt)
        Next
        Dim WayCnt As Integer = 0
        Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim ModRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
            For Each WayElm As Xml.XmlElement In OsmDoc.SelectNodes("/osm/way")
                Dim AcPoly As New Polyline
                For Each RefElm As Xml.XmlElement In WayElm.SelectNodes("nd")
                    Dim NodPnt As Point3d
                    ' A reference to a node missing from the answer is skipped; a way left with
                    ' fewer than two vertices is disposed and never added to the database.
                    If NodDic.TryGetValue(RefElm.GetAttribute("ref"), NodPnt) Then AcPoly.AddVertexAt(AcPoly.NumberOfVertices, New Point2d(NodPnt.X, NodPnt.Y), 0, 0, 0)
                Next
                If AcPoly.NumberOfVertices < 2 Then AcPoly.Dispose() : Continue For
                Dim TagElm As Xml.XmlElement = WayElm.SelectSingleNode("tag")
                Dim LayNam As String = "OSM"
                ' The layer comes from the key of the first tag only, upper-cased; for example,
                ' k="highway" gives OSM-HIGHWAY, and untagged ways go on OSM.
                If TagElm IsNot Nothing Then LayNam = "OSM-" + TagElm.GetAttribute("k").ToUpper
                SupExtDatabase.LayerAdd(SupExtDatabase.ActDbs, LayNam)
                AcPoly.SetDatabaseDefaults() : AcPoly.Layer = LayNam
                ModRec.AppendEntity(AcPoly) : AcTrans.AddNewlyCreatedDBObject(AcPoly, True)
                WayCnt += 1
            Next
            AcTrans.Commit()
        End Using
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Ways Imported: " + WayCnt.ToString, True)
    End Sub
    Public Sub SlippyTiles()
        ' The prompt itself limits the zoom level to 1–19.
        Dim LevRes As PromptIntegerResult = SupExtEditor.ActEdt.GetInteger(New PromptIntegerOptions(vbLf + "Zoom level (1-19): ") With {.LowerLimit = 1, .UpperLimit = 19})
        If LevRes.Status <> PromptStatus.OK Then Exit Sub
        Dim CorOne As PromptPointResult = SupExtEditor.ActEdt.GetPoint(vbLf + "First corner: ")
        If CorOne.Status <> PromptStatus.OK Then Exit Sub
        Dim CorTwo As PromptPointResult = SupExtEditor.ActEdt.GetCorner(vbLf + "Other corner: ", CorOne.Value)
        If CorTwo.Status <> PromptStatus.OK Then Exit Sub
        Dim GeoExt As Extents3d = Project.TransformExtents(Project.DwgCodeGet, Project.GeoSys, New Extents3d(CorOne.Value, CorTwo.Value))
        ' TileWindow gives the range of tile rows and columns that covers the window at that
        ' level.
        Dim TilWin As Project.RowColWind = Project.TileWindow(GeoExt, LevRes.Value)
        'each tile of the window fetched to the drawing folder and outlined with its name
        Dim TilFol As String = Path.Combine(Path.GetTempPath, "SlippyTiles")
        Directory.CreateDirectory(TilFol)
        Dim TilCnt As Integer = 0
        Using AcTrans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim ModRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
            For RowVal = TilWin.RowMin To TilWin.RowMax
                For ColVal = TilWin.ColMin To TilWin.ColMax
                    ' The tile name is level/column/row; for example, level 12, column 2100 and
                    ' row 1400 give "12/2100/1400", fetched as that name plus ".png" and saved as
                    ' "12_2100_1400.png".
                    Dim TilNam As String = LevRes.Value.ToString + "/" + ColVal.ToString + "/" + RowVal.ToString
                    ' The address is read again for each tile; when it is empty nothing is
                    ' downloaded, but the outline is still drawn.
                    Dim TilSrv As String = WebService("SlpTil")
                    If GenStrings.IsValid(TilSrv) Then
                        Try
                            Using WebCli As New Net.WebClient
                                WebCli.DownloadFile(TilSrv.TrimEnd("/"c) + "/" + TilNam + ".png", Path.Combine(TilFol, TilNam.Replace("/", "_") + ".png"))
                            End Using
                        Catch ex As Net.WebException
                            'a tile the server does not have is outlined all the same
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Tile not fetched: " + TilNam, True)
                        End Try
                    End If
                    ' Each outline is a closed polyline through the tile's corners in drawing
                    ' coordinates, and TilCnt counts outlines whether or not the image was
                    ' fetched.
                    Dim TilPts As List(Of Point3d) = Project.FromLatLon(Project.TileExtents(RowVal, ColVal, LevRes.Value))
                    Dim AcPoly As New Polyline
                    For Each TilPnt In TilPts
                        AcPoly.AddVertexAt(AcPoly.NumberOfVertices, New Point2d(TilPnt.X, TilPnt.Y), 0, 0, 0)
                    Next
                    AcPoly.Closed = True : AcPoly.SetDatabaseDefaults()
                    ModRec.AppendEntity(AcPoly) : AcTrans.AddNewlyCreatedDBObject(AcPoly, True)
                    TilCnt += 1
                Next
            Next
            AcTrans.Commit()
        End Using
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Tiles: " + TilCnt.ToString, True)
    End Sub

End Module
