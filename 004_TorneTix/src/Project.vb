' Gathers the coordinate system helpers for the AutoCAD host. They list and describe library
' systems, read and write the drawing's assigned system, guess a system for data files, convert
' points between the drawing system and LL84, and do Web Mercator tile math. Most lookups walk
' every GeoCoordinateCategory and its systems afresh on each call. Only KeyDic and EpgDic are
' cached at module level, and both are filled on first use. The drawing's system comes from
' CGEOCS, or from an xrecord when that is empty, and DwgCodeGet then writes it back through
' DwgCodeSet. FindProjection hands file detection on to EvaluatePrjString, EvaluateXmlFile,
' StateFips or EpgDic, depending on the file type.
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports GeoCoordinateCategory = Autodesk.AutoCAD.DatabaseServices.GeoCoordinateCategory
Imports GeoCoordinateSystem = Autodesk.AutoCAD.DatabaseServices.GeoCoordinateSystem
Imports GeoCoordinateTransformer = Autodesk.AutoCAD.DatabaseServices.GeoCoordinateTransformer
Imports ResultBuffer = Autodesk.AutoCAD.DatabaseServices.ResultBuffer

Imports System.IO
Imports System.Xml
Imports System.Text
Imports DotNetSupp
Imports SupExtDatabase
Imports SupExtEditor
Imports SupExtExtents3d
Imports SupExtPnt3d
Imports SupExtPoint2d
Imports SupExtPoint3d
Imports SupExtUnits
Imports SupExtDictionary
Imports SupExtDouble
Imports GenConvert

Module Project
    ''' <summary>
    ''' Flat summary of one coordinate system as filled by SystemDetails. AutCod holds the library
    ''' ID and EpsCod the EPSG code (0 when unset). Geo* and Crd* hold the geodetic and cartesian
    ''' extents lifted to 3D, and SysRef holds the datum ID. SysTyp is "G" or "P" and stays Nothing
    ''' for other types. ValRes is True only when every field came from a successfully created
    ''' system.
    ''' </summary>
    Public Structure PrjDatRec
        Public PriGrp As String
        Public SecGrp As String
        Public EpsCod As Integer
        Public AutCod As String
        Public DesStr As String
        Public GeoMin As Point3d
        Public GeoMax As Point3d
        Public CrdMin As Point3d
        Public CrdMax As Point3d
        Public SysRef As String
        Public SysAdj As String
        Public SysTyp As String
        Public UniVal As Integer
        Public ValRes As Boolean

    End Structure
    ''' <summary>
    ''' Name of the latitude/longitude system that ToLatLon and FromLatLon convert to and from. It
    ''' is also the code returned for KML, KMZ, GPX and OSM files and for any WGS_1984 string.
    ''' </summary>
    Public Const GeoSys As String = "LL84"
    ''' <summary>
    ''' Cache of Projections.dat, keyed by the system code to return; each value is an
    ''' underscore-joined list of tokens that EvaluatePrjString scores. It is loaded only while
    ''' empty.
    ''' </summary>
    Private KeyDic As New Dictionary(Of String, String)
    ''' <summary>
    ''' Maps an EPSG code to the first library system ID found with that code; filled once by
    ''' InitEpsgDict.
    ''' </summary>
    Private EpgDic As New Dictionary(Of Integer, String)

    ''' <summary>
    ''' Returns the ID of every library category, sorted with the default string comparison.
    ''' </summary>
    Public Function Categories() As List(Of String)
        ' ######
        Dim RetLst As New List(Of String)
        Dim CatTmp As GeoCoordinateCategory
        Dim ValAry() As GeoCoordinateCategory = GeoCoordinateCategory.CreateAll
        For Each CatTmp In ValAry
            RetLst.Add(CatTmp.ID)
        Next
        RetLst.Sort()
        Return RetLst
    End Function

    ''' <summary>
    ''' Builds a one-line label such as "[UTM83-15/26915] &lt;description&gt; Meter / NAD83" from a
    ''' PrjDatRec. The bracket holds AutCod plus the EPSG code when both are valid, or AutCod alone,
    ''' and it is omitted when AutCod is invalid.
    ''' </summary>
    Public Function DisplayDescription(ByVal SysDet As PrjDatRec) As String
        ' ######

        Dim DspRec As String = ""

        Dim AutCod As String = SysDet.AutCod
        ' A zero or negative EPSG code becomes an empty string, so the bracket then shows AutCod
        ' only.
        Dim EpsCod As String = If(SysDet.EpsCod > 0, CStr(SysDet.EpsCod), "")
        If IsValid(AutCod) AndAlso IsValid(EpsCod) Then
            DspRec &= "[" & AutCod & "/" & EpsCod & "] "
        ElseIf IsValid(AutCod) Then
            DspRec &= "[" & AutCod & "] "
        End If
        DspRec &= SysDet.DesStr
        DspRec &= " " & SupExtUnits.UnitName(SysDet.UniVal)
        If IsValid(SysDet.SysRef) Then DspRec &= " / " & SysDet.SysRef
        ' Drops the doubled unit word that appears when DesStr already ends in the name
        ' SupExtUnits.UnitName returns, e.g. "... Meter" followed by " Meter".
        DspRec = DspRec.Replace("Foot Foot", "Foot")
        DspRec = DspRec.Replace("Meter Meter", "Meter")
        Return DspRec

    End Function

    ''' <summary>
    ''' Returns the drawing's coordinate system code from CGEOCS. When that is empty it falls back
    ''' to the MapWorks xrecord.
    ''' </summary>
    Public Function DwgCodeGet() As String
        ' ######

        Dim Wrk As String = ""
        Wrk = Application.GetSystemVariable("CGEOCS").ToString
        If IsInvalid(Wrk) Then
            Wrk = EvaluateDwgXrecord()
            ' Writing the xrecord code back puts it in CGEOCS, so later calls skip the xrecord
            ' path. It also means SystemAssigned and SystemDetails can change the drawing.
            If IsValid(Wrk) Then DwgCodeSet(Wrk)
        End If
        Return Wrk

    End Function

    ''' <summary>
    ''' Replaces the drawing's geo location data with a new object in model space that carries
    ''' SysNam.
    ''' </summary>
    Public Function DwgCodeSet(ByVal SysNam As String) As Boolean
        ' ######

        Dim RetFlg As Boolean = False
        Dim CurDbs As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using CurTrn As Transaction = CurDbs.TransactionManager.StartTransaction
            Try
                ' Any existing geo data object is erased first. The exception raised for a drawing
                ' that has none is swallowed, so the new object is still created.
                Dim GeoDta As GeoLocationData = CurDbs.GeoDataObject.GetObject(OpenMode.ForWrite)
                GeoDta.EraseFromDb()
            Catch ex As System.Exception
            End Try
            Try
                Using GeoDta As New GeoLocationData
                    GeoDta.BlockTableRecordId = SymbolUtilityServices.GetBlockModelSpaceId(CurDbs)
                    ' The object is posted to the database and tied to model space before the
                    ' coordinate system is assigned.
                    GeoDta.PostToDb()
                    GeoDta.CoordinateSystem = SysNam
                End Using
                RetFlg = True
            Catch ex As System.Exception
            End Try
            ' The commit runs even when creating the new object failed, so in that case the
            ' earlier erase is kept.
            CurTrn.Commit()
        End Using
        ' True is returned only when the new geo data was posted and took the system.
        Return RetFlg
    End Function

    ''' <summary>
    ''' Scans every category in order and returns the ID of the first system whose EPSG code equals
    ''' SysNum, or an empty string when none does.
    ''' </summary>
    Public Function FindAliasFromEpsg(ByVal SysNum As Integer) As String
        ' ######

        Dim RtnSys As String = ""
        Dim ValAry = GeoCoordinateCategory.CreateAll
        For Each CatTmp As GeoCoordinateCategory In ValAry
            For CrdIdx As Integer = 0 To CatTmp.NumOfCoordinate - 1
                Dim CrdSys As GeoCoordinateSystem = CatTmp.GetCoordinateAt(CrdIdx)
                If CrdSys.EPSGcode = SysNum Then
                    RtnSys = CrdSys.ID
                    ' Exit For leaves only the inner loop; the IsValid test below ends the outer
                    ' one.
                    Exit For
                End If
            Next
            'OK, if it valid, we get out of the loop now
            'If NOT, then we keep going
            If IsValid(RtnSys) Then Exit For
            'Done
        Next
        Return RtnSys

    End Function

    ''' <summary>
    ''' Returns the ID of the first category listing a system whose ID equals SysNam, or an empty
    ''' string when none does. A system listed in several categories reports the first one.
    ''' </summary>
    Public Function FindCategory(ByVal SysNam As String) As String
        ' ######

        Dim RtnSys As String = ""
        Dim ValAry = GeoCoordinateCategory.CreateAll
        For Each CatTmp As GeoCoordinateCategory In ValAry
            For CrdIdx As Integer = 0 To CatTmp.NumOfCoordinate - 1
                Dim CrdSys As GeoCoordinateSystem = CatTmp.GetCoordinateAt(CrdIdx)
                If CrdSys.ID = SysNam Then
                    RtnSys = CatTmp.ID
                    Exit For
                End If
            Next
            'OK, if it valid, we get out of the loop now
            'If NOT, then we keep going
            If IsValid(RtnSys) Then Exit For
            'Done
        Next
        Return RtnSys

    End Function

    ''' <summary>
    ''' Reads the EPSG code straight from the named system. An invalid name returns 0 without
    ''' creating a system.
    ''' </summary>
    Public Function FindEpsgFromAlias(ByVal SysNam As String) As Integer
        ' ######

        Dim RetEps As Integer = 0
        If IsValid(SysNam) Then
            Dim TstSys As GeoCoordinateSystem = GeoCoordinateSystem.Create(SysNam)
            RetEps = TstSys.EPSGcode
        End If
        Return RetEps

    End Function

    ''' <summary>
    ''' Guesses a coordinate system code for a data file. It dispatches on the extension: fixed
    ''' codes for grid and web formats, embedded records for LAS/LAZ, GridFile for TIF, and sidecar
    ''' projection or metadata files for everything else. An empty string means nothing was
    ''' recognised.
    ''' </summary>
    Public Function FindProjection(ByVal FilNam As String) As String
        ' ######

        Dim RtnPrj As String = ""

        Dim Ext As String = Path.GetExtension(FilNam.ToUpper)

        ' .DT0/.DT1 always map to LL83 and the web formats to GeoSys, without opening the file.
        If Ext = ".DT0" OrElse Ext = ".DT1" Then
            RtnPrj = "LL83"
        ElseIf Ext = ".KML" Then
            RtnPrj = Project.GeoSys
        ElseIf Ext = ".KMZ" Then
            RtnPrj = Project.GeoSys
        ElseIf Ext = ".GPX" Then
            RtnPrj = Project.GeoSys
        ElseIf Ext = ".OSM" Then
            RtnPrj = Project.GeoSys
        ElseIf Ext = ".LAS" OrElse Ext = ".LAZ" Then
            ' LAS/LAZ headers are scanned for variable-length records and, when present, extended
            ' records, and their payloads are gathered by record id.
            Dim LasFil As New LASzip.Net.laszip
            LasFil.open_reader(FilNam, True)
            Dim VlrTbl As New Dictionary(Of Integer, Byte())
            For VlrIdx As Integer = 0 To LasFil.header.vlrs.Count - 1
                Dim FilVlr As LASzip.Net.laszip_vlr = LasFil.header.vlrs(VlrIdx)
                ' The first record with a given record_id wins, so a later duplicate is ignored;
                ' records without data are skipped.
                If Not FilVlr.data Is Nothing AndAlso Not VlrTbl.ContainsKey(FilVlr.record_id) Then
                    VlrTbl.Add(FilVlr.record_id, FilVlr.data)
                End If
            Next
            ' Extended records are read only when the header counts some, and they add only ids
            ' that ordinary records have not already taken.
            If LasFil.header.number_of_extended_variable_length_records > 0 Then
                LasFil.read_evlrs()
                If LasFil.evlrs IsNot Nothing AndAlso LasFil.evlrs.Count > 0 Then
                    For Each FilVlr As LASzip.Net.laszip_evlr In LasFil.evlrs
                        If Not VlrTbl.ContainsKey(FilVlr.record_id) Then
                            VlrTbl.Add(FilVlr.record_id, FilVlr.data)
                        End If
                    Next
                End If
            End If
            ' The reader is closed before the records are examined; after this point only the
            ' copied byte arrays are used.
            LasFil.close_reader()
            LasFil = Nothing
            If VlrTbl.Count > 0 Then
                Dim TmpStg As String = ""
                ' Record ids are tried in a fixed order. 34737 and then 2112 are decoded as ASCII
                ' text and run through EvaluatePrjString. Only when neither exists is 34735 read
                ' as a list of integers.
                If VlrTbl.ContainsKey(34737) Then
                    TmpStg = System.Text.Encoding.ASCII.GetString(VlrTbl(34737))
                    RtnPrj = EvaluatePrjString(TmpStg)
                ElseIf VlrTbl.ContainsKey(2112) Then
                    TmpStg = System.Text.Encoding.ASCII.GetString(VlrTbl(2112))
                    RtnPrj = EvaluatePrjString(TmpStg)
                ElseIf VlrTbl.ContainsKey(34735) Then
                    InitEpsgDict()
                    Dim Lst As List(Of Integer) = DotNetSupp.GenByteArray.ToIntList(VlrTbl(34735))
                    ' The value three positions after the first 3072 in that list is taken as an
                    ' EPSG code and mapped to a library ID through EpgDic. A code missing from
                    ' EpgDic leaves the result empty.
                    Dim IdxVal As Integer = Lst.IndexOf(3072)
                    If IdxVal > -1 AndAlso IdxVal < Lst.Count Then
                        Dim EpsVal As Integer = Lst(IdxVal + 3)
                        If EpgDic.ContainsKey(EpsVal) Then
                            RtnPrj = EpgDic(EpsVal)
                        End If
                    End If
                End If

            End If
        ElseIf Ext = ".TIF" Then
            ' TIF files rely on GridFile.Import and return whatever ProjectCode it reports.
            Dim BitObj As New GridFile
            BitObj.Import(FilNam, True)
            RtnPrj = BitObj.ProjectCode
            BitObj = Nothing
        Else
            Dim FilLst As New List(Of String)
            ' A W001001.ADF file is paired with prj.adf in the same folder. Any other file gets
            ' five candidates: .prj, .xml, _meta.xml, _meta.prj and the full name plus ".xml".
            If FilNam.ToUpper.EndsWith("W001001.ADF") Then
                FilLst.Add(Path.GetDirectoryName(FilNam) & "\prj.adf")
            Else
                FilLst.Add(Path.ChangeExtension(FilNam, ".prj"))
                FilLst.Add(Path.ChangeExtension(FilNam, ".xml"))
                FilLst.Add(Path.GetDirectoryName(FilNam) & "\" & Path.GetFileNameWithoutExtension(FilNam) & "_meta.xml")
                FilLst.Add(Path.GetDirectoryName(FilNam) & "\" & Path.GetFileNameWithoutExtension(FilNam) & "_meta.prj")
                FilLst.Add(FilNam & ".xml")
            End If
            ' Candidates are checked in list order, and the loop stops at the first that yields a
            ' valid code, so a .prj beside the data beats any XML metadata.
            For Each ChkFil As String In FilLst
                If File.Exists(ChkFil) Then
                    Select Case Path.GetExtension(ChkFil).ToUpper
                        Case ".ADF"
                            Dim CrdLst As New Dictionary(Of String, String)
                            Using StpRed As New StreamReader(ChkFil, System.Text.Encoding.Default)
                                While StpRed.Peek() >= 0
                                    Dim VldLin As String
                                    ' Each line is uppercased and cleaned with
                                    ' GenStrings.BlankSpecial and StripDouble. Only lines that
                                    ' then split into exactly two space-separated words, such as
                                    ' "PROJECTION STATEPLANE", become key/value pairs.
                                    Dim CrdLin As String = StpRed.ReadLine.Trim.ToUpper
                                    CrdLin = GenStrings.StripDouble(GenStrings.BlankSpecial(CrdLin))
                                    VldLin = CrdLin.Trim
                                    Dim VldAry As New List(Of String)(VldLin.Split(" "))
                                    If VldAry.Count = 2 Then
                                        CrdLst.Add(VldAry(0), VldAry(1))
                                    End If
                                End While
                                StpRed.Close()
                            End Using
                            If CrdLst.Count > 0 Then
                                If CrdLst.ContainsKey("PROJECTION") And CrdLst.ContainsKey("DATUM") Then
                                    If CrdLst("PROJECTION") = "GEOGRAPHIC" Then
                                        ' A GEOGRAPHIC projection gives LL83 for datum NAD83 and
                                        ' LL for any other datum.
                                        RtnPrj = IIf(CrdLst("DATUM") = "NAD83", "LL83", "LL")
                                    ElseIf CrdLst("PROJECTION") = "STATEPLANE" Then
                                        If CrdLst.ContainsKey("FIPSZONE") And CrdLst.ContainsKey("UNITS") Then
                                            ' For STATEPLANE the datum loses its NAD prefix and
                                            ' the units keep only their first letter. DATUM NAD83
                                            ' with UNITS FEET therefore calls StateFips(zone,
                                            ' "83", "F").
                                            RtnPrj = StateFips(CrdLst("FIPSZONE"), CrdLst("DATUM").Replace("NAD", ""), CrdLst("UNITS").Substring(0, 1))
                                        End If
                                    End If
                                End If
                            End If
                        Case ".PRJ"
                            ' The .prj text is uppercased before parsing, so EPSG and keyword
                            ' searches see uppercase only.
                            Dim TxtStg As String = System.IO.File.ReadAllText(ChkFil).ToUpper
                            If IsValid(TxtStg) Then RtnPrj = EvaluatePrjString(TxtStg)
                        Case ".XML"
                            ' XML sidecars are skipped when the input itself is an .xml file,
                            ' because ChangeExtension then names the input file.
                            If Not Path.GetExtension(FilNam).ToUpper = ".XML" Then
                                RtnPrj = EvaluateXmlFile(ChkFil)
                            End If
                    End Select
                    If IsValid(RtnPrj) Then Exit For
                End If
            Next
        End If
        Return RtnPrj
    End Function

    ''' <summary>
    ''' Lists, sorted, the ID of every library system in the drawing's unit whose cartesian extents
    ''' enclose ChkPnt.
    ''' </summary>
    Public Function FindSystems(ByVal ChkPnt As Point3d, ByVal DwgUni As UnitsValue) As List(Of String)
        ' ######

        Dim RtnLst As New List(Of String)
        Dim ValAry = GeoCoordinateCategory.CreateAll
        ProgressInit(ActEdt, "Evaluating:", ValAry.Length)
        For Each CatTmp As GeoCoordinateCategory In ValAry
            For CrdIdx As Integer = 0 To CatTmp.NumOfCoordinate - 1
                Dim CrdSys As GeoCoordinateSystem = CatTmp.GetCoordinateAt(CrdIdx)
                If CrdSys.Unit = DwgUni Then
                    ' Only systems whose cartesian minimum X is below 1.0E+20 have their extents
                    ' tested.
                    If CrdSys.CartesianExtents.MinPoint.X < 1.0E+20 Then
                        Dim WrdExt As Extents3d = New Extents3d(SupExtPoint2d.To3D(CrdSys.CartesianExtents.MinPoint), SupExtPoint2d.To3D(CrdSys.CartesianExtents.MaxPoint))
                        ' ChkPnt must lie inside the extents lifted to 3D, as judged by Encloses
                        ' with True; IDs already collected are skipped.
                        If Encloses(WrdExt, ChkPnt, True) AndAlso Not RtnLst.Contains(CrdSys.ID) Then
                            DotNetSupp.GenStrings.CheckAdd(RtnLst, CrdSys.ID)
                        End If
                    End If
                End If
            Next
            ' Progress advances once per category, matching the count given to ProgressInit, not
            ' once per system.
            ProgressBump(ActEdt)
        Next
        ProgressStop(ActEdt)
        RtnLst.Sort()
        Return RtnLst

    End Function
    ''' <summary>
    ''' Converts one LL84 point into the drawing's CGEOCS system, optionally rounding the result.
    ''' </summary>
    Public Function FromLatLon(ByVal GeoPnt As Point3d, Optional ByVal NumDec As Integer = -1) As Point3d
        ' ######
        ' Will return a point in the current system given a LL84 Latitude & Longitude

        Dim WrkPnt As Point3d = GeoPnt
        Dim DwgCod As String = CStr(Application.GetSystemVariable("CGEOCS"))
        ' When CGEOCS is empty or already LL84, the point comes back untransformed.
        If IsValid(DwgCod) Then
            If DwgCod <> GeoSys Then
                WrkPnt = GeoCoordinateTransformer.TransformPoint(GeoSys, DwgCod, GeoPnt)
            End If
        End If
        ' Only X and Y are rounded and Z keeps full precision. With NumDec 2, (500000.1234,
        ' 4649776.8765, 12.3456) becomes (500000.12, 4649776.88, 12.3456).
        If NumDec > -1 Then WrkPnt = New Point3d(Math.Round(WrkPnt.X, NumDec), Math.Round(WrkPnt.Y, NumDec), WrkPnt.Z)
        Return WrkPnt

    End Function
    ''' <summary>
    ''' Converts the whole list in one TransformPoints call from GeoSys to the CGEOCS system. Unlike
    ''' the single-point overload, it does not first test CGEOCS for empty or LL84.
    ''' </summary>
    Public Function FromLatLon(ByVal GeoPts As List(Of Point3d), Optional ByVal NumDec As Integer = -1) As List(Of Point3d)
        ' ######

        Dim RtnLst As New List(Of Point3d)
        Dim DwgCod As String = CStr(Application.GetSystemVariable("CGEOCS"))
        RtnLst = ToList3D(GeoCoordinateTransformer.TransformPoints(GeoSys, DwgCod, ToCollection(GeoPts)))
        If NumDec > -1 Then
            Dim NumLst As New List(Of Point3d)
            Dim Wrk As Point3d
            For Each Pnt As Point3d In RtnLst
                Wrk = New Point3d(Math.Round(Pnt.X, NumDec), Math.Round(Pnt.Y, NumDec), Pnt.Z)
                NumLst.Add(Wrk)
            Next
            RtnLst = New List(Of Point3d)(NumLst.ToArray)
        End If
        Return RtnLst

    End Function
    ''' <summary>
    ''' True only for a valid name whose system type is Projected; geographic systems, any other
    ''' type and invalid names give False.
    ''' </summary>
    Public Function IsProjected(ByVal SysNam As String) As Boolean
        ' ######

        Dim SysSet As Boolean = False
        If IsValid(SysNam) Then
            Dim TstSys As GeoCoordinateSystem = GeoCoordinateSystem.Create(SysNam)
            If TstSys.Type = GeoCSType.Geographic Then
                SysSet = False
            ElseIf TstSys.Type = GeoCSType.Projected Then
                SysSet = True
            End If
        End If
        Return SysSet

    End Function

    ''' <summary>
    ''' Shows the ComSysSelect dialog modally with OldVal preloaded in PasVal. It returns whatever
    ''' PasVal holds when the dialog closes, however it was closed.
    ''' </summary>
    Public Function SelectSystem(Optional ByVal OldVal As String = "") As String
        ' ######

        Dim RetVal As String = ""
        Using ProSel As New ComSysSelect
            ProSel.PasVal.Text = OldVal
            Application.ShowModalDialog(ProSel)
            RetVal = ProSel.PasVal.Text
        End Using
        Return RetVal
    End Function

    ''' <summary>
    ''' Matches CatNam against category IDs ignoring case and returns a PrjDatRec for each system in
    ''' the first matching category. An unknown name gives an empty list, and each record is rebuilt
    ''' by ID through SystemDetails.
    ''' </summary>
    Public Function Systems(ByVal CatNam As String) As List(Of PrjDatRec)
        ' ######

        Dim RetAry As New List(Of Project.PrjDatRec)
        Dim ValAry = GeoCoordinateCategory.CreateAll
        For Each CatTmp As GeoCoordinateCategory In ValAry
            If CatTmp.ID.ToString.ToUpper = CatNam.ToUpper Then
                For CrdIdx As Integer = 0 To CatTmp.NumOfCoordinate - 1
                    Dim CrdSys As GeoCoordinateSystem = CatTmp.GetCoordinateAt(CrdIdx)
                    RetAry.Add(SystemDetails(CrdSys.ID))
                Next
                Exit For
            End If
        Next
        'Done
        Return RetAry

    End Function

    ''' <summary>
    ''' True when DwgCodeGet yields a code; that call may first copy an xrecord code into the
    ''' drawing.
    ''' </summary>
    Public Function SystemAssigned() As Boolean
        ' ######

        Return IsValid(DwgCodeGet)

    End Function

    ''' <summary>
    ''' Builds a PrjDatRec for SysNam, or for the drawing's own system when no name is given.
    ''' </summary>
    Public Function SystemDetails(Optional ByVal SysNam As String = "") As PrjDatRec
        ' ######

        Dim NewVar As New PrjDatRec

        TransPush(ActEdt)
        ' UniVal starts from INSUNITS, so the record still carries the drawing's units when no
        ' name is available or the system cannot be created.
        NewVar.UniVal = CInt(Application.GetSystemVariable("INSUNITS"))
        If SysNam = "" Then SysNam = DwgCodeGet()
        If DotNetSupp.GenStrings.IsValid(SysNam) Then
            ' Any failure while reading the system is swallowed. ValRes then stays False and the
            ' fields set so far remain.
            Try
                Dim TstSys As GeoCoordinateSystem = GeoCoordinateSystem.Create(SysNam)
                NewVar.AutCod = TstSys.ID
                NewVar.EpsCod = TstSys.EPSGcode
                NewVar.DesStr = TstSys.Description
                If TstSys.Type = GeoCSType.Geographic Then
                    NewVar.SysTyp = "G"
                ElseIf TstSys.Type = GeoCSType.Projected Then
                    NewVar.SysTyp = "P"
                End If
                NewVar.CrdMin = SupExtPoint2d.To3D(TstSys.CartesianExtents.MinPoint)
                NewVar.CrdMax = SupExtPoint2d.To3D(TstSys.CartesianExtents.MaxPoint)
                NewVar.GeoMin = SupExtPoint2d.To3D(TstSys.GeodeticExtents.MinPoint)
                NewVar.GeoMax = SupExtPoint2d.To3D(TstSys.GeodeticExtents.MaxPoint)
                NewVar.SysRef = TstSys.Datum.Id
                ' Once a system is found, its unit replaces the INSUNITS value.
                NewVar.UniVal = CInt(TstSys.Unit)
                NewVar.ValRes = True
            Catch ex As System.Exception
            End Try
        End If

        TransPop(ActEdt)
        Return NewVar

    End Function
    ''' <summary>
    ''' Fills coordinate placeholders in a text template, choosing the placeholder set by whether
    ''' SysNam is projected.
    ''' </summary>
    Public Function TemplateUpdate(ByVal SrcTpl As String, ByVal SysNam As String, ByVal PntLoc As Point3d, Optional ByVal DecPre As Integer = 2) As String
        ' ######

        Dim RetTmp As String = SrcTpl
        If IsProjected(SysNam) Then
            ' Projected systems fill <X> and <Y> with fixed-point numbers; DecPre 2 and X
            ' 612345.678 give "612345.68".
            RetTmp = RetTmp.Replace("<X>", PntLoc.X.ToString("F" & DecPre.ToString))
            RetTmp = RetTmp.Replace("<Y>", PntLoc.Y.ToString("F" & DecPre.ToString))
        Else
            ' Geographic systems fill <XD>/<YD> with plain decimals and <X>/<Y> with GenFormat's
            ' latitude and longitude text, treating Y as latitude and X as longitude.
            RetTmp = RetTmp.Replace("<XD>", PntLoc.X.ToString("F" & DecPre.ToString))
            RetTmp = RetTmp.Replace("<YD>", PntLoc.Y.ToString("F" & DecPre.ToString))
            RetTmp = RetTmp.Replace("<Y>", GenFormat.FmtLatitude(PntLoc.Y, DecPre))
            RetTmp = RetTmp.Replace("<X>", GenFormat.FmtLongitude(PntLoc.X, DecPre))
        End If
        Return RetTmp

    End Function

    ''' <summary>
    ''' Transforms a drawing point from the CGEOCS system to GeoSys; PrcElv is not read.
    ''' </summary>
    Public Function ToLatLon(ByVal WldPnt As Point3d, Optional ByVal PrcElv As Boolean = False) As Point3d
        ' ######
        Dim RetPnt As New Point3d
        Dim DwgCod As String = CStr(Application.GetSystemVariable("CGEOCS"))
        RetPnt = GeoCoordinateTransformer.TransformPoint(DwgCod, GeoSys, WldPnt)
        Return RetPnt

    End Function
    ''' <summary>
    ''' List form of ToLatLon, done in one TransformPoints call from CGEOCS to GeoSys.
    ''' </summary>
    Public Function ToLatLon(ByVal WldPts As List(Of Point3d), Optional ByVal PrcElv As Boolean = False) As List(Of Point3d)
        ' ######

        Dim RtnLst As New List(Of Point3d)
        Dim DwgCod As String = CStr(Application.GetSystemVariable("CGEOCS"))
        RtnLst = ToList3D(GeoCoordinateTransformer.TransformPoints(DwgCod, GeoSys, ToCollection(WldPts)))
        Return RtnLst

    End Function
    ''' <summary>
    ''' Only MinPoint and MaxPoint are transformed, and the result is the box around their two
    ''' images, so the source box's other two corners are not considered. A failed corner
    ''' contributes the origin, because TransformPoint then returns Nothing.
    ''' </summary>
    Public Function TransformExtents(ByVal SrcNam As String, ByVal TarNam As String, ByVal PrjExt As Extents3d) As Extents3d
        ' ######

        Dim RetExt As New Extents3d
        RetExt.AddPoint(TransformPoint(SrcNam, TarNam, PrjExt.MinPoint))
        RetExt.AddPoint(TransformPoint(SrcNam, TarNam, PrjExt.MaxPoint))
        Return RetExt

    End Function
    ''' <summary>
    ''' Rewrites a binary point file in place, transforming every point from SrcNam to TarNam. A
    ''' missing file or an invalid name does nothing.
    ''' </summary>
    Public Sub TransformFile(ByVal SrcNam As String, ByVal TarNam As String, ByVal FilNam As String)
        ' ######

        If File.Exists(FilNam) Then
            If IsValid(SrcNam) AndAlso IsValid(TarNam) Then
                ' Output goes to a temporary file that replaces the original only after every
                ' record has been converted.
                Dim TmpNam As String = Path.GetTempFileName
                Dim TrnFrm As GeoCoordinateTransformer = GeoCoordinateTransformer.Create(SrcNam, TarNam)
                Try
                    Using InpStr As BinaryReader = New BinaryReader(File.Open(FilNam, FileMode.Open, FileAccess.Read))
                        Using OutStr As BinaryWriter = New BinaryWriter(File.Open(TmpNam, FileMode.Create))
                            ' The file is read as back-to-back triples of doubles (X, Y, Z; 24
                            ' bytes each). A length that is not a multiple of 24 makes ReadDouble
                            ' throw before the copy, so the original stays as it was.
                            While InpStr.BaseStream.Position < InpStr.BaseStream.Length
                                Dim ColVal As Double = InpStr.ReadDouble
                                Dim RowVal As Double = InpStr.ReadDouble
                                Dim ElvVal As Double = InpStr.ReadDouble
                                Dim FroPnt As Point3d = New Point3d(ColVal, RowVal, ElvVal)
                                Dim ToxPnt As Point3d = TrnFrm.TransformPoint(FroPnt)
                                OutStr.Write(ToxPnt.X)
                                OutStr.Write(ToxPnt.Y)
                                OutStr.Write(ToxPnt.Z)
                            End While
                            OutStr.Close()
                        End Using
                        InpStr.Close()
                    End Using
                    File.Copy(TmpNam, FilNam, True)
                Finally
                    File.Delete(TmpNam)
                    TrnFrm.Dispose()
                End Try
            End If
        End If

    End Sub
    ''' <summary>
    ''' Identical names, compared ordinally and case-sensitively, return the input point unchanged.
    ''' A failed transform returns Nothing, which for the Point3d structure is the origin.
    ''' </summary>
    Public Function TransformPoint(ByVal SrcNam As String, ByVal TarNam As String, ByVal PrjPnt As Point3d) As Point3d
        ' ######

        Dim RetPnt As New Point3d
        If SrcNam.Equals(TarNam) = False Then
            Try
                RetPnt = GeoCoordinateTransformer.TransformPoint(SrcNam, TarNam, PrjPnt)
            Catch ex As System.Exception
                RetPnt = Nothing
            End Try
        Else
            RetPnt = PrjPnt
        End If
        Return RetPnt

    End Function
    ''' <summary>
    ''' Identical names return the caller's own list instance rather than a copy; otherwise a new
    ''' list comes from one TransformPoints call.
    ''' </summary>
    Public Function TransformPoints(ByVal SrcNam As String, ByVal TarNam As String, ByVal PrjPts As List(Of Point3d)) As List(Of Point3d)
        ' ######

        Dim RetLst As New List(Of Point3d)
        If SrcNam.Equals(TarNam) = False Then
            RetLst = ToList3D(GeoCoordinateTransformer.TransformPoints(SrcNam, TarNam, ToCollection(PrjPts)))
        Else
            RetLst = PrjPts
        End If
        Return RetLst

    End Function
    ''' <summary>
    ''' Returns the WKT text of the named system, or an empty string for an invalid name.
    ''' </summary>
    Public Function WktInfo(ByVal SysNam As String) As String
        ' ######

        Dim RtnStg As String = ""
        If IsValid(SysNam) Then
            Dim TstSys As GeoCoordinateSystem = GeoCoordinateSystem.Create(SysNam)
            RtnStg = TstSys.WktRepresentation
        End If
        Return RtnStg

    End Function
    Public Function XmlInfo(ByVal SysNam As String) As String
        ' ######

        Dim RtnStg As String = ""
        If IsValid(SysNam) Then
            Dim TstSys As GeoCoordinateSystem = GeoCoordinateSystem.Create(SysNam)
            ' The encoding label inside the XML text is rewritten from UTF-16 to UTF-8.
            RtnStg = TstSys.XmlRepresentation.Replace("UTF-16", "UTF-8")
        End If
        Return RtnStg

    End Function
    ''' <summary>
    ''' Fills EpgDic only while it is empty by walking every category. When several systems share an
    ''' EPSG code, the first one met keeps the entry.
    ''' </summary>
    Private Sub InitEpsgDict()
        ' ######

        If EpgDic.Count = 0 Then
            Using CurTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim ValAry = GeoCoordinateCategory.CreateAll
                For Each CatTmp As GeoCoordinateCategory In ValAry
                    For CrdIdx As Integer = 0 To CatTmp.NumOfCoordinate - 1
                        Dim CrdSys As GeoCoordinateSystem = CatTmp.GetCoordinateAt(CrdIdx)
                        If Not EpgDic.ContainsKey(CrdSys.EPSGcode) Then
                            EpgDic.Add(CrdSys.EPSGcode, CrdSys.ID)
                        End If
                    Next
                Next
                CurTrn.Commit()
            End Using
        End If

    End Sub
    ''' <summary>
    ''' Turns projection text (WKT-like or plain) into a library code. It tries a WGS_1984 shortcut,
    ''' then UTM83 name patterns, then a token-scoring match against Projections.dat.
    ''' </summary>
    Public Function EvaluatePrjString(ByVal PrjStr As String) As String
        ' ######

        If Debugger.IsAttached Then
            ' With a debugger attached, the raw input is written to a fixed file for inspection.
            File.WriteAllText("D:\TEMP\OUT.PRJ", PrjStr)
        End If

        Dim RetVal As String = ""
        ' Any occurrence of WGS_1984 returns GeoSys at once, before EPSG or keyword matching.
        If PrjStr.Contains("WGS_1984") Then
            RetVal = Project.GeoSys
        Else
            Dim EpsLst As New List(Of Integer)
            Dim StrPos As Integer = 1
            Dim LasPos As Integer = 1
            Dim EndLop As Boolean = False
            While Not EndLop
                ' Collects every EPSG number. For AUTHORITY["EPSG","26915"] the substring stops
                ' one character before "]", giving EPSG","26915, which loses its quotes and splits
                ' into EPSG and 26915.
                StrPos = PrjStr.IndexOf("EPSG", StrPos)
                If StrPos > -1 Then
                    LasPos = PrjStr.IndexOf("]", StrPos)
                    If LasPos < 0 Then Exit While
                    Dim EpsStg As String = PrjStr.Substring(StrPos, LasPos - StrPos - 1)
                    Dim ValAry As New List(Of String)(EpsStg.Replace(Chr(34), "").Split(","))
                    If ValAry(0) = "EPSG" And ValAry.Count = 2 Then GenInteger.CheckAdd(EpsLst, GenStrings.ToInteger(ValAry(1)))
                    StrPos = LasPos + 1
                Else
                    EndLop = True
                End If
            End While
            ' The copy used for keyword matching is uppercased and has NUL characters blanked
            ' before the name part is cut out.
            Dim TmpStg As String = PrjStr.ToUpper.Replace(Chr(0), " ").Trim
            If TmpStg.Contains("|") Then
                TmpStg = TmpStg.Substring(0, TmpStg.IndexOf("|"))
            ElseIf TmpStg.StartsWith("PROJCS[") And TmpStg.Contains("GEOGCS[") Then
                TmpStg = TmpStg.Substring(0, TmpStg.IndexOf("GEOGCS["))
                TmpStg = TmpStg.Replace("PROJCS[", "")
            ElseIf TmpStg.Contains("PROJCS[") Then
                ' Text with PROJCS[ somewhere other than the start keeps only what precedes it.
                TmpStg = TmpStg.Substring(0, TmpStg.IndexOf("PROJCS["))
            End If
            ' Cleanup maps NAD_1983/NAD_1927 to NAD83/NAD27, turns punctuation into spaces or
            ' removes it, and collapses repeated spaces, so the example above ends as "NAD83 UTM
            ' ZONE 15N".
            TmpStg = TmpStg.Replace("NAD_1983", "NAD83").Replace("NAD_1927", "NAD27")
            TmpStg = TmpStg.Replace(vbCrLf, " ").Replace(Chr(10), " ")
            TmpStg = TmpStg.Replace("_", " ").Replace(":", " ")
            TmpStg = TmpStg.Replace("""", "").Replace("/", "").Replace(",", " ").Replace("|", " ")
            TmpStg = TmpStg.Replace("[", " ").Replace("]", " ").Replace("+", " ").Replace("-", " ")
            TmpStg = TmpStg.Replace("(", " ").Replace(")", " ").Replace("METERS", "METER")
            TmpStg = GenStrings.StripDouble(TmpStg.Replace(vbCrLf, "").Replace(Chr(9), "")).Trim
            ' Single-digit zones are hyphenated to match ZONE-n tokens, so "ZONE 5 " becomes
            ' "ZONE-5 ". The trailing space keeps "ZONE 15" untouched, and a zone at the very end
            ' of the string is not changed.
            For ZonIdx As Integer = 1 To 9
                TmpStg = TmpStg.Replace("ZONE " & ZonIdx & " ", "ZONE-" & ZonIdx & " ")
            Next
            Dim ChkLst As New List(Of String)(TmpStg.Trim.Split(" "))
            ' Names starting "NAD83 UTM ZONE " or "UTM83 " return at once, built from the fourth
            ' or second word through GenStrings.Numbers; "NAD83 UTM ZONE 15N" uses "15N".
            If TmpStg.StartsWith("NAD83 UTM ZONE ") Then
                Return "UTM83-" & GenStrings.Numbers(ChkLst(3))
            ElseIf TmpStg.StartsWith("UTM83 ") Then
                Return "UTM83-" & GenStrings.Numbers(ChkLst(1))
            End If
            ChkLst = GenStrings.RemoveDups(ChkLst)
            Dim NtrLst As New List(Of String)(New String() {"CSRS"})
            ' Projections.dat beside the application is read into KeyDic by ReadCsvFile; if it
            ' yields no entries, the result stays empty and the file is read again on the next
            ' call.
            If KeyDic.Count = 0 Then
                Dim DatPth As String = My.Application.Info.DirectoryPath & "\Projections.dat"
                ReadCsvFile(KeyDic, DatPth, True)
            End If
            If KeyDic.Count > 0 Then
                Dim HitCnt As Integer = 0
                ' COMPD_CS splits into these two words, which are dropped so they cannot score.
                If ChkLst.Contains("COMPD") Then ChkLst.Remove("COMPD")
                If ChkLst.Contains("CS") Then ChkLst.Remove("CS")
                For Each Pair As KeyValuePair(Of String, String) In KeyDic
                    Dim FndCnt As Integer
                    FndCnt = 0
                    Dim OptVal As String
                    OptVal = Pair.Value
                    ' Each KeyDic value splits on underscores into tokens, and NSRS2007/NSRS2011
                    ' split further into NSRS plus the year so each part matches as a separate
                    ' word.
                    Dim OptLst As New List(Of String)(OptVal.Split("_"))
                    If OptLst.Contains("NSRS2007") Then
                        OptLst.Remove("NSRS2007")
                        OptLst.Add("NSRS")
                        OptLst.Add("2007")
                    End If
                    If OptLst.Contains("NSRS2011") Then
                        OptLst.Remove("NSRS2011")
                        OptLst.Add("NSRS")
                        OptLst.Add("2011")
                    End If

                    ' An EPSG-n token scores 3 when n was found in the text. Otherwise a token
                    ' present in the text scores 3 for a state name (2+1) or a ZONE- token (1+2),
                    ' and 2 for any other word.
                    For Each ChkVal As String In OptLst
                        If EpsLst.Count > 0 AndAlso ChkVal.StartsWith("EPSG-") Then
                            Dim EpsVal As Integer = GenStrings.ToInteger(ChkVal.Substring(5))
                            If EpsLst.Contains(EpsVal) Then FndCnt += 3
                        ElseIf ChkLst.Contains(ChkVal) Then
                            If StateCode.ContainsKey(ChkVal) Then
                                FndCnt += 2
                            Else
                                FndCnt += 1
                            End If
                            If ChkVal.StartsWith("ZONE-") Then
                                FndCnt += 2
                            Else
                                FndCnt += 1
                            End If
                        End If
                        ' CSRS in an entry but absent from the text costs a point, so that entry
                        ' falls below an otherwise equal one.
                        If NtrLst.Contains(ChkVal) And Not ChkLst.Contains(ChkVal) Then FndCnt -= 1
                    Next
                    ' Only a strictly higher score replaces the best, so ties go to the entry met
                    ' first and a zero score leaves the result empty. NAD83, UTM and ZONE-5 all
                    ' present score 2+2+3 = 7.
                    If FndCnt > HitCnt Then
                        RetVal = Pair.Key.Trim
                        HitCnt = FndCnt
                    End If
                Next
            End If
        End If
        Return RetVal
    End Function

    ''' <summary>
    ''' Reads the MapWorks/ProjCode xrecord of the active drawing, bracketed by TransPush/TransPop
    ''' on ActEdt.
    ''' </summary>
    Private Function EvaluateDwgXrecord() As String
        ' ######

        Dim RetVal As String = ""

        TransPush(ActEdt)
        Using RetBuf As ResultBuffer = XRecordGet(ActDbs, "MapWorks", "ProjCode")
            If RetBuf IsNot Nothing Then
                ' The first value is a format tag. "2.0A" stores an EPSG number converted with
                ' FindAliasFromEpsg, "7.0" stores the system code itself, and any other tag
                ' returns an empty string.
                If RetBuf.AsArray(0).Value.ToString = "2.0A" Then
                    Dim EpsNum As Integer = RetBuf.AsArray(1).Value
                    RetVal = FindAliasFromEpsg(EpsNum)
                ElseIf RetBuf.AsArray(0).Value.ToString = "7.0" Then
                    RetVal = RetBuf.AsArray(1).Value
                End If
            End If
        End Using
        TransPop(ActEdt)
        Return RetVal

    End Function

    ''' <summary>
    ''' Finds a system code in an XML metadata file by recognising the Esri, USGS/FGDC, or generic
    ''' EPSG:: layouts.
    ''' </summary>
    Private Function EvaluateXmlFile(ByVal ChkFil As String) As String
        ' ######

        Dim RetVal As String = ""

        Dim ChkDoc As New XmlDocument
        ' No resolver is set, so external DTDs and entities are not fetched while loading.
        ChkDoc.XmlResolver = Nothing
        ChkDoc.Load(ChkFil)
        ChkDoc.Normalize()
        ' Metadata whose root content starts with <Esri> takes identCode's code attribute as an
        ' EPSG number.
        If ChkDoc.DocumentElement.InnerXml.StartsWith("<Esri>") Then
            Dim RefEle As XmlElement = ChkDoc.SelectSingleNode("metadata/refSysInfo/RefSystem/refSysID/identCode")
            If RefEle IsNot Nothing Then
                Dim Wrk As String = RefEle.GetAttribute("code")
                RetVal = FindAliasFromEpsg(GenStrings.ToInteger(Wrk))
            End If
        Else
            ' USGS.GOV is sought in the root's inner XML and FGDC.GOV in the whole document.
            If ChkDoc.DocumentElement.InnerXml.ToUpper.Contains("USGS.GOV") Or ChkDoc.InnerXml.ToUpper.Contains("FGDC.GOV") Then
                ' With a DOCTYPE, only a datum naming 1983 gives a result; zone " 15 " with datum
                ' "North American Datum of 1983" gives "UTM83-15".
                If ChkDoc.DocumentType IsNot Nothing Then
                    Dim EutUtm As XmlElement = ChkDoc.SelectSingleNode("metadata/spref/horizsys/planar/gridsys/utm/utmzone")
                    Dim ErthDat As XmlElement = ChkDoc.SelectSingleNode("metadata/spref/horizsys/geodetic/horizdn")
                    If EutUtm IsNot Nothing AndAlso ErthDat IsNot Nothing Then
                        Dim UtmTxt As String = EutUtm.InnerText
                        Dim ErtMap As List(Of String) = GenStrings.Trimmed(New List(Of String)(ErthDat.InnerText.Split(" ")))
                        If ErtMap.Contains("1983") Then
                            RetVal = "UTM83-" & GenStrings.ToInteger(UtmTxt.Trim)
                        End If
                    End If
                Else
                    ' Without a DOCTYPE, the MapProjectionDefinition text is parsed as a
                    ' projection string.
                    Dim UsgMap As XmlElement = ChkDoc.SelectSingleNode("Metadata/MapProjectionDefinition")
                    If UsgMap IsNot Nothing AndAlso IsValid(UsgMap.InnerText) Then
                        RetVal = Project.EvaluatePrjString(UsgMap.InnerText)
                    End If
                End If
            Else
                Dim ChkTxt As String = ChkDoc.DocumentElement.InnerXml.ToString.ToUpper
                If ChkTxt.Contains("EPSG::") Then
                    Dim EpsIdx As Integer = ChkTxt.IndexOf("EPSG::")
                    If EpsIdx > -1 Then
                        ' The code is the run of digits after "EPSG::", so EPSG::1234< or
                        ' EPSG::1234" gives "1234".
                        Dim EpsEnd As Integer = EpsIdx + 6
                        While EpsEnd < ChkTxt.Length AndAlso Char.IsDigit(ChkTxt(EpsEnd))
                            EpsEnd += 1
                        End While
                        Dim EpsStg As String = ChkTxt.Substring(EpsIdx + 6, EpsEnd - EpsIdx - 6)
                        If IsValid(EpsStg) Then
                            ' The digit string converts implicitly to FindAliasFromEpsg's Integer
                            ' parameter.
                            RetVal = FindAliasFromEpsg(EpsStg)
                        End If
                    End If
                End If
            End If
        End If
        Return RetVal
    End Function

    ''' <summary>
    ''' One tile index at a zoom level, with rows growing southward from the map's top edge, as
    ''' TileNumbers computes them.
    ''' </summary>
    Public Structure RowColItem
        Public RowVal As Integer
        Public ColVal As Integer
    End Structure
    ''' <summary>
    ''' Inclusive tile range from TileWindow; the counts include both ends, and TotCnt is RowCnt
    ''' times ColCnt.
    ''' </summary>
    Public Structure RowColWind
        Public RowMin As Integer
        Public ColMin As Integer
        Public RowMax As Integer
        Public ColMax As Integer
        Public RowCnt As Integer
        Public ColCnt As Integer
        Public TotCnt As Integer
    End Structure
    ''' <summary>
    ''' Returns the north-west corner of tile (ColVal, RowVal) at zoom Z as (longitude, latitude,
    ''' 0). At Z = 1, tile (1, 1) gives longitude 1/2·360 − 180 = 0 and Np1 = π − 2π·1/2 = 0, so
    ''' latitude 0.
    ''' </summary>
    Public Function TileCoordinates(ByVal ColVal As Integer, ByVal RowVal As Integer, ByVal Z As Integer) As Point3d
        ' ######
        ' https://www.maptiler.com/google-maps-coordinates-tile-bounds-projection/
        Dim Np1 As Double = Math.PI - 2.0 * Math.PI * GenInteger.ToDouble(RowVal) / Math.Pow(2.0, GenInteger.ToDouble(Z))
        Dim LatVal As Double = Rad2Deg(Math.Atan(Math.Sinh(Np1)))
        Dim LonVal As Double = GenInteger.ToDouble(ColVal) / Math.Pow(2.0, GenInteger.ToDouble(Z)) * 360.0 - 180.0
        Dim RetPnt As New Point3d(LonVal, LatVal, 0)
        Return RetPnt

    End Function
    ''' <summary>
    ''' Adding 1 to ColMax and RowMax reaches the window's east and south edges. The points come out
    ''' in the order south-west, north-west, north-east, south-east.
    ''' </summary>
    Public Function TileExtents(ByVal TilItm As RowColWind, ByVal UseLev As Integer) As List(Of Point3d)
        ' ######
        ' 4 ----------3
        ' |           |
        ' 1 ----------2
        Dim RetPts As New List(Of Point3d)
        RetPts.Add(TileCoordinates(TilItm.ColMin + 0, TilItm.RowMax + 1, UseLev))
        RetPts.Add(TileCoordinates(TilItm.ColMin + 0, TilItm.RowMin + 0, UseLev))
        RetPts.Add(TileCoordinates(TilItm.ColMax + 1, TilItm.RowMin + 0, UseLev))
        RetPts.Add(TileCoordinates(TilItm.ColMax + 1, TilItm.RowMax + 1, UseLev))
        Return RetPts

    End Function
    ''' <summary>
    ''' Same four corners for a single tile, in the same order; RowVal comes before ColVal here.
    ''' </summary>
    Public Function TileExtents(ByVal RowVal As Integer, ByVal ColVal As Integer, ByVal UseLev As Integer) As List(Of Point3d)
        ' ######
        ' 4 ----------3
        ' |           |
        ' 1 ----------2
        Dim RetPts As New List(Of Point3d)
        RetPts.Add(TileCoordinates(ColVal + 0, RowVal + 1, UseLev))
        RetPts.Add(TileCoordinates(ColVal + 0, RowVal + 0, UseLev))
        RetPts.Add(TileCoordinates(ColVal + 1, RowVal + 0, UseLev))
        RetPts.Add(TileCoordinates(ColVal + 1, RowVal + 1, UseLev))
        Return RetPts

    End Function
    ''' <summary>
    ''' Unpacks the item into the row/column overload.
    ''' </summary>
    Public Function TileExtents(ByVal TilItm As RowColItem, ByVal UseLev As Integer) As List(Of Point3d)
        ' ######
        ' 4 ----------3
        ' |           |
        ' 1 ----------2
        Return TileExtents(TilItm.RowVal, TilItm.ColVal, UseLev)

    End Function
    ''' <summary>
    ''' Inverse of TileCoordinates: X is longitude and Y latitude in degrees, floored to the
    ''' containing tile. At level 1, (0, 0) gives column floor(180/360·2) = 1 and row floor((1 −
    ''' ln(0 + 1)/π)/2·2) = 1.
    ''' </summary>
    Public Function TileNumbers(ByVal LatLon As Point3d, ByVal UseLev As Integer) As RowColItem
        ' ######
        Dim RowCol As RowColItem
        RowCol.ColVal = Math.Floor((LatLon.X + 180.0) / 360.0 * Math.Pow(2, UseLev))
        RowCol.RowVal = Math.Floor((1 - Math.Log(Math.Tan(LatLon.Y * Math.PI / 180.0) + 1.0 / Math.Cos(LatLon.Y * Math.PI / 180.0)) / Math.PI) / 2 * Math.Pow(2, UseLev))
        Return RowCol

    End Function
    ''' <summary>
    ''' Same calculation with latitude first, then longitude.
    ''' </summary>
    Public Function TileNumbers(ByVal LatDec As Double, ByVal LonDec As Double, ByVal UseLev As Integer) As RowColItem
        ' ######
        Dim RowCol As RowColItem
        RowCol.ColVal = Math.Floor((LonDec + 180.0) / 360.0 * Math.Pow(2, UseLev))
        RowCol.RowVal = Math.Floor((1 - Math.Log(Math.Tan(LatDec * Math.PI / 180.0) + 1.0 / Math.Cos(LatDec * Math.PI / 180.0)) / Math.PI) / 2 * Math.Pow(2, UseLev))
        Return RowCol

    End Function
    ''' <summary>
    ''' Finds the tiles at both extent corners; a larger latitude gives a smaller row, so Min/Max
    ''' sort each axis. Columns 3 and 5 with rows 8 and 7 give ColCnt 3, RowCnt 2 and TotCnt 6.
    ''' </summary>
    Public Function TileWindow(ByVal GeoExt As Extents3d, ByVal UseLev As Integer) As RowColWind
        ' ######
        Dim RetWnd As New RowColWind
        Dim ColVlA As Integer = Math.Floor((GeoExt.MinPoint.X + 180.0) / 360.0 * Math.Pow(2, UseLev))
        Dim RowVlA As Integer = Math.Floor((1 - Math.Log(Math.Tan(GeoExt.MinPoint.Y * Math.PI / 180.0) + 1.0 / Math.Cos(GeoExt.MinPoint.Y * Math.PI / 180.0)) / Math.PI) / 2 * Math.Pow(2, UseLev))
        Dim ColVlB As Integer = Math.Floor((GeoExt.MaxPoint.X + 180.0) / 360.0 * Math.Pow(2, UseLev))
        Dim RowVlB As Integer = Math.Floor((1 - Math.Log(Math.Tan(GeoExt.MaxPoint.Y * Math.PI / 180.0) + 1.0 / Math.Cos(GeoExt.MaxPoint.Y * Math.PI / 180.0)) / Math.PI) / 2 * Math.Pow(2, UseLev))
        RetWnd.ColMin = Math.Min(ColVlA, ColVlB)
        RetWnd.ColMax = Math.Max(ColVlA, ColVlB)
        RetWnd.RowMin = Math.Min(RowVlA, RowVlB)
        RetWnd.RowMax = Math.Max(RowVlA, RowVlB)
        RetWnd.ColCnt = RetWnd.ColMax - RetWnd.ColMin + 1
        RetWnd.RowCnt = RetWnd.RowMax - RetWnd.RowMin + 1
        RetWnd.TotCnt = RetWnd.RowCnt * RetWnd.ColCnt
        Return RetWnd

    End Function

    ''' <summary>
    ''' Builds a new case-insensitive dictionary of state names on every call. EvaluatePrjString
    ''' uses only its keys, to give a matching state-name token its extra point.
    ''' </summary>
    Private Function StateCode() As Dictionary(Of String, String)
        ' ######
        Dim DtbSta As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        DtbSta.Add("Alabama", "AL")
        DtbSta.Add("Alaska", "AK")
        DtbSta.Add("Arizona", "AZ")
        DtbSta.Add("Arkansas", "AR")
        DtbSta.Add("California", "CA")
        DtbSta.Add("Colorado", "CO")
        DtbSta.Add("Connecticut", "CT")
        DtbSta.Add("Delaware", "DE")
        DtbSta.Add("Florida", "FL")
        DtbSta.Add("Georgia", "GA")
        DtbSta.Add("Hawaii", "HI")
        DtbSta.Add("Idaho", "ID")
        DtbSta.Add("Illinois", "IL")
        DtbSta.Add("Indiana", "IN")
        DtbSta.Add("Iowa", "IA")
        DtbSta.Add("Kansas", "KA")
        DtbSta.Add("Kentucky", "KY")
        DtbSta.Add("Louisiana", "LA")
        DtbSta.Add("Maine", "ME")
        DtbSta.Add("Maryland", "MD")
        DtbSta.Add("Massachusetts", "MA")
        DtbSta.Add("Michigan", "MI")
        DtbSta.Add("Minnesota", "MN")
        DtbSta.Add("Mississippi", "MS")
        DtbSta.Add("Missouri", "MO")
        DtbSta.Add("Montana", "MT")
        DtbSta.Add("Nebraska", "??")
        DtbSta.Add("Nevada", "NV")
        DtbSta.Add("New Hampshire", "NH")
        DtbSta.Add("New Jersey", "NJ")
        DtbSta.Add("New Mexico", "NM")
        DtbSta.Add("New York", "NY")
        DtbSta.Add("North Carolina", "NC")
        DtbSta.Add("North Dakota", "ND")
        DtbSta.Add("Ohio", "OH")
        DtbSta.Add("Oklahoma", "OK")
        DtbSta.Add("Oregon", "OR")
        DtbSta.Add("Pennsylvania", "PA")
        DtbSta.Add("Rhode Island", "RI")
        DtbSta.Add("South Carolina", "SC")
        DtbSta.Add("South Dakota", "SD")
        DtbSta.Add("Tennessee", "TN")
        DtbSta.Add("Texas", "TX")
        DtbSta.Add("Utah", "UT")
        DtbSta.Add("Vermont", "VT")
        DtbSta.Add("Virginia", "VA")
        DtbSta.Add("Washington", "WA")
        DtbSta.Add("West Virginia", "WV")
        DtbSta.Add("Wisconsin", "WI")
        DtbSta.Add("Wyoming", "WY")

        Return DtbSta

    End Function

    ''' <summary>
    ''' Maps a four-character zone code to a short zone name by exact string match, and unmatched
    ''' codes return "???". DatStr and UniSuf matter only for "1601": "83" with "F" gives "KY83-F",
    ''' and any other datum gives "KY-F".
    ''' </summary>
    Private Function StateFips(ByVal FipVal As String, ByVal DatStr As String, ByVal UniSuf As String) As String
        ' ######
        ' http://www.alaskacenterforconservationscience.org/geostats/ancillary/UTM_Grid_Zones/SpatialLayers_UTM/US_10kmGrid_Zones_Albers83.prj
        ' http://udot.iweb.utah.gov/GIS/Docs/Catalog/ProjectionInfo/
        ' https://www.mass.gov/files/documents/2016/08/wp/maine.pdf
        Dim SysCod = "???"
        Select Case FipVal
            Case "0101" : SysCod = "AL-E"
            Case "0102" : SysCod = "AL-W"
            Case "0201" : SysCod = "AZ-E"
            Case "0202" : SysCod = "AZ-C"
            Case "0203" : SysCod = "AZ-W"
            Case "0301" : SysCod = "AR-N"
            Case "0302" : SysCod = "AR-S"
            Case "0401" : SysCod = "CA-I"
            Case "0402" : SysCod = "CA-II"
            Case "0403" : SysCod = "CA-III"
            Case "0404" : SysCod = "CA-IV"
            Case "0405" : SysCod = "CA-V"
            Case "0406" : SysCod = "CA-VI"
            Case "0407" : SysCod = "CA-VII"
            Case "0501" : SysCod = "CO-N"
            Case "0502" : SysCod = "CO-C"
            Case "0503" : SysCod = "CO-S"
            Case "0600" : SysCod = "CT"
            Case "0700" : SysCod = "DE"
            Case "0901" : SysCod = "FL-E"
            Case "0902" : SysCod = "FL-W"
            Case "0903" : SysCod = "FL-N"
            Case "1001" : SysCod = "GA-E"
            Case "1002" : SysCod = "GA-W"
            Case "1101" : SysCod = "ID-E"
            Case "1102" : SysCod = "ID-C"
            Case "1103" : SysCod = "ID-W"
            Case "1201" : SysCod = "IL-E"
            Case "1202" : SysCod = "IL-W"
            Case "1301" : SysCod = "IN-E"
            Case "1302" : SysCod = "IN-W"
            Case "1401" : SysCod = "IA-N"
            Case "1402" : SysCod = "IA-S"
            Case "1501" : SysCod = "KS-N"
            Case "1502" : SysCod = "KS-S"
            Case "1600" : SysCod = "KY"
            Case "1601" : SysCod = "KY" & IIf(DatStr = "83", "83-" & UniSuf, "-" & UniSuf)
            Case "1602" : SysCod = "KY-S"
            Case "1701" : SysCod = "LA-N"
            Case "1702" : SysCod = "LA-S"
            Case "1703" : SysCod = "LA-O"
            Case "1801" : SysCod = "ME-E"
            Case "1802" : SysCod = "ME-W"
            Case "1900" : SysCod = "MD"
            Case "2001" : SysCod = "MA-M"
            Case "2002" : SysCod = "MA-I"
            Case "2101" : SysCod = "MI-E"
            Case "2102" : SysCod = "MI-C"
            Case "2103" : SysCod = "MI-W"
            Case "2111" : SysCod = "MI-N"
            Case "2112" : SysCod = "MI-C"
            Case "2113" : SysCod = "MI-S"
            Case "2201" : SysCod = "MN-N"
            Case "2202" : SysCod = "MN-C"
            Case "2203" : SysCod = "MN-S"
            Case "2301" : SysCod = "MS-E"
            Case "2302" : SysCod = "MS-W"
            Case "2401" : SysCod = "MO-E"
            Case "2402" : SysCod = "MO-C"
            Case "2403" : SysCod = "MO-W"
            Case "2500" : SysCod = "MT"
            Case "2501" : SysCod = "MT-N"
            Case "2502" : SysCod = "MT-C"
            Case "2503" : SysCod = "MT-S"
            Case "2600" : SysCod = "NE"
            Case "2601" : SysCod = "NE-N"
            Case "2602" : SysCod = "NE-S"
            Case "2701" : SysCod = "NV-E"
            Case "2702" : SysCod = "NV-C"
            Case "2703" : SysCod = "NV-W"
            Case "2800" : SysCod = "NH"
            Case "2900" : SysCod = "NJ"
            Case "3001" : SysCod = "NM-E"
            Case "3002" : SysCod = "NM-C"
            Case "3003" : SysCod = "NM-W"
            Case "3101" : SysCod = "NY-E"
            Case "3102" : SysCod = "NY-C"
            Case "3103" : SysCod = "NY-W"
            Case "3104" : SysCod = "NY-LI"
            Case "3200" : SysCod = "NC"
            Case "3301" : SysCod = "ND-N"
            Case "3302" : SysCod = "ND-S"
            Case "3400" : SysCod = "VT"
            Case "3401" : SysCod = "OH-N"
            Case "3402" : SysCod = "OH-S"
            Case "3501" : SysCod = "OK-N"
            Case "3502" : SysCod = "OK-S"
            Case "3601" : SysCod = "OR-N"
            Case "3602" : SysCod = "OR-S"
            Case "3701" : SysCod = "PA-N"
            Case "3702" : SysCod = "PA-S"
            Case "3800" : SysCod = "RI"
            Case "3900" : SysCod = "SC"
            Case "3901" : SysCod = "SC-N"
            Case "3902" : SysCod = "SC-S"
            Case "4001" : SysCod = "SD-N"
            Case "4002" : SysCod = "SD-S"
            Case "4100" : SysCod = "TN"
            Case "4201" : SysCod = "TX-N"
            Case "4202" : SysCod = "TX-N-C"
            Case "4203" : SysCod = "TX-C"
            Case "4204" : SysCod = "TX-S-C"
            Case "4205" : SysCod = "TX-S"
            Case "4301" : SysCod = "UT-N"
            Case "4302" : SysCod = "UT-C"
            Case "4303" : SysCod = "UT-S"
            Case "4400" : SysCod = "VT"
            Case "4501" : SysCod = "VA-N"
            Case "4502" : SysCod = "VA-S"
            Case "4601" : SysCod = "WA-N"
            Case "4602" : SysCod = "WA-S"
            Case "4701" : SysCod = "WV-N"
            Case "4702" : SysCod = "WV-S"
            Case "4801" : SysCod = "WI-N"
            Case "4802" : SysCod = "WI-C"
            Case "4803" : SysCod = "WI-S"
            Case "4901" : SysCod = "WY-E"
            Case "4902" : SysCod = "WY-E-C"
            Case "4903" : SysCod = "WY-W-C"
            Case "4904" : SysCod = "WY-W"
            Case "5001" : SysCod = "AK-01"
            Case "5002" : SysCod = "AK-02"
            Case "5003" : SysCod = "AK-03"
            Case "5004" : SysCod = "AK-04"
            Case "5005" : SysCod = "AK-05"
            Case "5006" : SysCod = "AK-06"
            Case "5007" : SysCod = "AK-07"
            Case "5008" : SysCod = "AK-08"
            Case "5009" : SysCod = "AK-09"
            Case "5010" : SysCod = "AK-10"
            Case "5101" : SysCod = "HI-1"
            Case "5102" : SysCod = "HI-2"
            Case "5103" : SysCod = "HI-3"
            Case "5104" : SysCod = "HI-4"
            Case "5105" : SysCod = "HI-5"
        End Select
        Return SysCod

    End Function
End Module
