Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices.Core

Imports DotNetSupp, SupExtUnits
Imports System.Xml
Imports LASzip
Imports System.IO

Public Module Project
    '
    Public Const GeoSys As String = "LL84" 'our native system

    '
    Public Structure PrjDatRec 'projection data package
        ''' <summary>
        ''' Filled by SystemDetails. ValRes stays False when the name is empty or building the
        ''' system throws; in that case UniVal still holds INSUNITS.
        ''' </summary>
        Dim PriGrp As String 'primary grouping
        Dim SecGrp As String 'secondary grouping
        Dim EpsCod As Integer 'EPSG Code (if any)
        Dim AutCod As String 'Alias Code if any)
        Dim DesStr As String 'description string
        Dim GeoMin As Point3d 'geodetic minimum
        Dim GeoMax As Point3d 'geodetic maximum
        Dim CrdMin As Point3d 'coordinate minimum
        Dim CrdMax As Point3d 'coordinate maximum
        Dim SysRef As String 'reference system if any
        Dim SysAdj As String 'adjustment system (if any)
        Dim SysTyp As String 'system type (G or P)
        Dim UniVal As Integer 'unit constant value
        Dim ValRes As Boolean 'true if resolved
    End Structure

    '
    Public Function Categories() As List(Of String)
        ' Category IDs are returned sorted alphabetically rather than in library order.
        Categories = New List(Of String)
        Dim CatLst() = GeoCoordinateCategory.CreateAll
        For Each ChkCat In CatLst
            Categories.Add(ChkCat.ID)
        Next
        'sort alpha
        Categories.Sort()
    End Function
    Public Function DisplayDescription(SysDet As PrjDatRec) As String
        DisplayDescription = ""
        Dim EpsCod As String = If(SysDet.EpsCod > 0, SysDet.EpsCod.ToString, "")
        Dim AutCod As String = SysDet.AutCod
        If GenStrings.IsValid(AutCod) And GenStrings.IsValid(EpsCod) Then
            ' Example: [ABC/1234] Description Meter / DatumId.
            DisplayDescription += "[" + AutCod + "/" + EpsCod + "] "
        ElseIf GenStrings.IsValid(AutCod) Then
            DisplayDescription += "[" + AutCod + "] "
        End If
        DisplayDescription += SysDet.DesStr
        'add the unit name and the reference system (if any)
        DisplayDescription += " " + SupExtUnits.UnitName(SysDet.UniVal)
        If GenStrings.IsValid(SysDet.SysRef) Then
            DisplayDescription += " " + "/" + " " + SysDet.SysRef
        End If
        ' The unit name can repeat the last word of the description, as in ... Meter Meter; these
        ' lines collapse the doubled word.
        DisplayDescription = DisplayDescription.Replace("Foot Foot", "Foot")
        DisplayDescription = DisplayDescription.Replace("Meter Meter", "Meter")
    End Function

    '
    Public Function DwgCodeGet() As String
        ' When CGEOCS is empty but an XRecord gives a system, the drawing is written to through
        ' DwgCodeSet. Later calls then read CGEOCS directly, and SystemAssigned and SystemDetails
        ' can change the drawing too.
        DwgCodeGet = ""
        'use the system variable; if available this contains the unique ID
        DwgCodeGet = Application.GetSystemVariable("CGEOCS").ToString
        'if not then try an XRecord search
        If IsInvalid(DwgCodeGet) Then
            DwgCodeGet = EvaluateDwgXrecord()
            If GenStrings.IsValid(DwgCodeGet) Then
                'use this value to update this drawing
                DwgCodeSet(DwgCodeGet)
            End If
        End If
    End Function
    ''' <summary>
    ''' Works on the active document. Errors in either step are swallowed, and True is returned only
    ''' when the new geo data was posted and took the system.
    ''' </summary>
    Public Function DwgCodeSet(SysNam As String) As Boolean
        DwgCodeSet = False
        Dim DbsObj As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using TrnBas As Transaction = DbsObj.TransactionManager.StartTransaction
            Try
                'get the geodatabject
                Dim GeoObj As ObjectId = DbsObj.GeoDataObject
                'delete it if it exists (and always should if we are here)
                Dim GeoDta As GeoLocationData = GeoObj.GetObject(OpenMode.ForWrite)
                ' Any existing geo data is erased first. When there is none, the exception is
                ' ignored so a new object can still be posted.
                GeoDta.EraseFromDb()
            Catch exi As Exception
            End Try
            Try
                'use the API to post the location 
                Using GeoDta As New GeoLocationData
                    GeoDta.BlockTableRecordId = SymbolUtilityServices.GetBlockModelSpaceId(DbsObj)
                    GeoDta.PostToDb()
                    ' The coordinate system is assigned only after the object has been posted to
                    ' the database. Both steps share one Try, so a failed post leaves no system
                    ' assigned.
                    GeoDta.CoordinateSystem = SysNam
                End Using
                DwgCodeSet = True
            Catch exi As Exception
            End Try
            'and ... we are done
            TrnBas.Commit()
        End Using
    End Function

    '
    Public Function FindAliasFromEpsg(SysNum As Integer) As String
        ' Returns the first match in category order, or an empty string when none matches.
        FindAliasFromEpsg = ""
        'scan values in each groups to see if this one is there
        Dim CatLst() As GeoCoordinateCategory = GeoCoordinateCategory.CreateAll
        For Each ChkCat As GeoCoordinateCategory In CatLst
            Dim GrpNum As Integer = ChkCat.NumOfCoordinate
            For ChkItm = 0 To GrpNum - 1
                Dim CurSys As GeoCoordinateSystem = ChkCat.GetCoordinateAt(ChkItm)
                If CurSys.EPSGcode = SysNum Then
                    FindAliasFromEpsg = CurSys.ID
                    ' Exit For leaves only the inner loop, and the outer loop stops on the check
                    ' that follows it.
                    Exit For
                End If
            Next
            If GenStrings.IsValid(FindAliasFromEpsg) Then Exit For
        Next
    End Function
    Public Function FindCategory(SysNam As String) As String
        'given a system return the first category it is found in
        FindCategory = ""
        'scan values in each groups to see if this one is there
        Dim CatLst() As GeoCoordinateCategory = GeoCoordinateCategory.CreateAll
        For Each ChkCat As GeoCoordinateCategory In CatLst
            Dim GrpNum As Integer = ChkCat.NumOfCoordinate
            For ChkItm = 0 To GrpNum - 1
                Dim CurSys As GeoCoordinateSystem = ChkCat.GetCoordinateAt(ChkItm)
                ' The ID must match exactly, including case.
                If CurSys.ID = SysNam Then
                    FindCategory = ChkCat.ID
                    Exit For
                End If
            Next
            If GenStrings.IsValid(FindCategory) Then Exit For
        Next
        'if we got here and not found then return an empty string
    End Function
    ''' <summary>
    ''' An empty name gives 0.
    ''' </summary>
    Public Function FindEpsgFromAlias(SysNam As String) As Integer
        FindEpsgFromAlias = 0
        If GenStrings.IsValid(SysNam) Then
            'get the coordinate system
            Dim GeoSys As GeoCoordinateSystem = GeoCoordinateSystem.Create(SysNam)
            'return the value
            FindEpsgFromAlias = GeoSys.EPSGcode
        End If
    End Function
    Public Function FindProjection(FilNam As String) As String
        FindProjection = ""
        Select Case IO.Path.GetExtension(FilNam.ToUpper)
            Case ".DT0", ".DT1"
                FindProjection = "LL83"
            Case ".KML", ".KMZ", ".GPX", ".OSM"
                FindProjection = GeoSys
            Case ".LAS", ".LAZ"
                'we need to check for a PROJECTION_WKT
                Dim LasSup As New LASzip.Net.laszip
                LasSup.open_reader(FilNam, True)
                'copy the list for sorting
                Dim VlrDic As New Dictionary(Of Integer, Byte())
                For ChkIdx = 0 To LasSup.header.vlrs.Count - 1
                    Dim ChkVlr As LASzip.Net.laszip_vlr = LasSup.header.vlrs.Item(ChkIdx)
                    If ChkVlr.data IsNot Nothing Then
                        If Not VlrDic.ContainsKey(ChkVlr.record_id) Then VlrDic.Add(ChkVlr.record_id, ChkVlr.data)
                    End If
                Next
                'if there are any evlrs bring those in too
                If LasSup.header.number_of_extended_variable_length_records > 0 Then
                    ' EVLRs are read only when the header reports some.
                    LasSup.read_evlrs()
                    If LasSup.evlrs IsNot Nothing Then
                        If LasSup.evlrs.Count > 0 Then
                            For Each ChkVlr In LasSup.evlrs
                                If Not VlrDic.ContainsKey(ChkVlr.record_id) Then VlrDic.Add(ChkVlr.record_id, ChkVlr.data)
                            Next
                        End If
                    End If
                End If
                ' The reader is closed before any parsing, so the file is not held open while
                ' systems are searched.
                LasSup.close_reader()
                LasSup = Nothing
                '
                'if we have any VRLs then check for the FormatTag
                '
                If VlrDic.Count > 0 Then
                    Dim WktVal As String = ""
                    ' The first record present decides, in this order: 34737, then 2112, then
                    ' 34735. A later record is not tried even when the earlier one gives no
                    ' system.
                    If VlrDic.ContainsKey(34737) Then
                        WktVal = System.Text.Encoding.ASCII.GetString(VlrDic.Item(34737))
                        FindProjection = EvaluatePrjString(WktVal)
                    ElseIf VlrDic.ContainsKey(2112) Then
                        WktVal = System.Text.Encoding.ASCII.GetString(VlrDic.Item(2112))
                        FindProjection = EvaluatePrjString(WktVal)
                    ElseIf VlrDic.ContainsKey(34735) Then
                        'try the GeoTiff
                        InitEpsgDict()
                        ' The binary record is read as a list of integers. The entry three places
                        ' after the first 3072 is looked up as an EPSG code in EpgDic.
                        Dim GeoBin() As Byte = VlrDic.Item(34735)
                        Dim GeoLst As List(Of Integer) = GeoBin.ToIntList
                        Dim EpsLoc As Integer = GeoLst.IndexOf(3072)
                        If EpsLoc > -1 AndAlso EpsLoc < GeoLst.Count Then
                            Dim EpsCod As Integer = GeoLst.Item(EpsLoc + 3)
                            If EpgDic.ContainsKey(EpsCod) Then
                                FindProjection = EpgDic.Item(EpsCod)
                            End If
                        End If
                    End If
                End If
            Case ".TIF"
                Dim GrdPrj As New GridFile
                ' TIF projection comes from importing the grid, and GridFile's ProjectCode is
                ' returned as given.
                GrdPrj.Import(FilNam, True)
                FindProjection = GrdPrj.ProjectCode
                GrdPrj = Nothing
            Case Else
                Dim ChkLst As New List(Of String)
                ' For a w001001.adf grid the projection is read from prj.adf in the same folder.
                If FilNam.ToUpper.EndsWith("W001001.ADF") Then
                    ChkLst.Add(Path.GetDirectoryName(FilNam) + "\prj.adf")
                Else
                    ' Sidecars are tried in this order, and the first one that yields a system
                    ' ends the search. Example for site.img: site.prj, site.xml, site_meta.xml,
                    ' site_meta.prj, then site.img.xml.
                    ChkLst.Add(Path.ChangeExtension(FilNam, ".prj"))
                    ChkLst.Add(Path.ChangeExtension(FilNam, ".xml"))
                    ChkLst.Add(Path.GetDirectoryName(FilNam) + "\" + Path.GetFileNameWithoutExtension(FilNam) + "_meta.xml")
                    ChkLst.Add(Path.GetDirectoryName(FilNam) + "\" + Path.GetFileNameWithoutExtension(FilNam) + "_meta.prj")
                    ChkLst.Add(FilNam + ".xml")
                End If
                For Each ChkPrj In ChkLst
                    If File.Exists(ChkPrj) Then
                        Select Case IO.Path.GetExtension(ChkPrj).ToUpper
                            Case ".ADF"
                                'named/value pairs
                                '
                                'this can also contain the extents of the grid so we
                                'need to parse it and only retrieve what the task requires
                                Dim PrjFil As New Dictionary(Of String, String)
                                ' Each line is upper-cased, special characters are blanked and
                                ' doubled spaces removed. Only lines that leave exactly two tokens
                                ' are kept as name/value pairs.
                                Using SrcStr As StreamReader = New StreamReader(ChkPrj, System.Text.Encoding.[Default])
                                    Do While SrcStr.Peek() >= 0
                                        Dim SrcRec As String = StripDouble(BlankSpecial(SrcStr.ReadLine.Trim.ToUpper))
                                        Dim SrcLst As New List(Of String)(SrcRec.Trim.Split(" "))
                                        If SrcLst.Count = 2 Then PrjFil.Add(SrcLst(0), SrcLst(1))
                                    Loop
                                    SrcStr.Close()
                                End Using
                                If PrjFil.Count > 0 Then
                                    If PrjFil.ContainsKey("PROJECTION") And PrjFil.ContainsKey("DATUM") Then
                                        If PrjFil.Item("PROJECTION") = "GEOGRAPHIC" Then
                                            ' Geographic grids map to LL83 for a NAD83 datum and
                                            ' to LL for any other datum.
                                            FindProjection = IIf(PrjFil.Item("DATUM") = "NAD83", "LL83", "LL")
                                        ElseIf PrjFil.Item("PROJECTION") = "STATEPLANE" Then
                                            If PrjFil.ContainsKey("FIPSZONE") And PrjFil.ContainsKey("UNITS") Then
                                                ' The datum NAD83 becomes 83 and the units keep
                                                ' their first letter, so FEET becomes F. Only zone
                                                ' 1601 uses these two values.
                                                FindProjection = StateFips(PrjFil.Item("FIPSZONE"), PrjFil.Item("DATUM").Replace("NAD", ""), PrjFil.Item("UNITS").Substring(0, 1))
                                            End If
                                        End If
                                    End If
                                End If
                            Case ".PRJ"
                                Dim PrjStr As String = File.ReadAllText(ChkPrj).ToUpper
                                If GenStrings.IsValid(PrjStr) Then FindProjection = EvaluatePrjString(PrjStr)
                            Case ".XML"
                                ' When the input is itself an .xml file, its .xml sidecar is the
                                ' same file, so XML metadata is skipped to avoid reading the input
                                ' as its own metadata.
                                If IO.Path.GetExtension(FilNam.ToUpper) <> ".XML" Then FindProjection = EvaluateXmlFile(ChkPrj)
                        End Select
                    End If
                    If GenStrings.IsValid(FindProjection) Then Exit For
                Next
        End Select
    End Function
    ''' <summary>
    ''' Returns sorted, unique IDs of systems in the drawing units whose Cartesian extents contain
    ''' the point. Progress moves once per category.
    ''' </summary>
    Public Function FindSystems(ChkPnt As Point3d, DwgUni As UnitsValue) As List(Of String)
        FindSystems = New List(Of String)
        Dim CatLst() As GeoCoordinateCategory = GeoCoordinateCategory.CreateAll
        ProgressInit(ActEdt, "Evaluating:", CatLst.Length)
        For Each ChkCat In CatLst
            Dim NumSys As Integer = ChkCat.NumOfCoordinate
            For ChkItm = 0 To NumSys - 1
                Dim ChkSys As GeoCoordinateSystem = ChkCat.GetCoordinateAt(ChkItm)
                'only proceed if same units
                If ChkSys.Unit = DwgUni Then
                    'we need an extents check first since it is crude and fast ... the Encloses function is slow
                    If ChkSys.CartesianExtents.MinPoint.X < 1.0E+20 Then
                        'our search point
                        Dim BoxExt As New Extents3d(ChkSys.CartesianExtents.MinPoint.To3D, ChkSys.CartesianExtents.MaxPoint.To3D)
                        If BoxExt.Encloses(ChkPnt, True) Then
                            'check checked or add
                            If Not FindSystems.Contains(ChkSys.ID) Then GenStrings.CheckAdd(FindSystems, ChkSys.ID)
                        End If
                    End If
                End If
            Next
            ProgressBump(ActEdt)
        Next
        ProgressStop(ActEdt)
        'sort alphabetically
        FindSystems.Sort()
    End Function

    '
    Public Function FromLatLon(GeoPnt As Point3d, Optional NumDec As Integer = -1) As Point3d
        'we need to move from our system to this system
        FromLatLon = GeoPnt
        'get the current CGEOCS value
        Dim PrjSys As String = CStr(Application.GetSystemVariable("CGEOCS"))
        'if the system is valid and not equal to our native then we need to transform data
        If GenStrings.IsValid(PrjSys) Then
            ' The point is transformed only when CGEOCS is set and differs from GeoSys; otherwise
            ' the input comes back unchanged.
            If PrjSys <> GeoSys Then FromLatLon = GeoCoordinateTransformer.TransformPoint(GeoSys, PrjSys, GeoPnt)
        End If
        'if decimal places needed return a new rounded point
        If NumDec > -1 Then
            ' Z is never rounded. Math.Round rounds halves to even: 0.125 to 2 places gives 0.12,
            ' and (12.3456, 7.891, 5) gives (12.35, 7.89, 5).
            FromLatLon = New Point3d(Math.Round(FromLatLon.X, NumDec), Math.Round(FromLatLon.Y, NumDec), FromLatLon.Z)
        End If
    End Function
    ''' <summary>
    ''' Unlike the single-point version, this one does not check CGEOCS first and always calls the
    ''' transformer.
    ''' </summary>
    Public Function FromLatLon(GeoPts As List(Of Point3d), Optional NumDec As Integer = -1) As List(Of Point3d)
        'we need to move from our system to this system
        FromLatLon = New List(Of Point3d)
        'get the current CGEOCS value
        Dim PrjSys As String = CStr(Application.GetSystemVariable("CGEOCS"))
        'use the API to transform
        FromLatLon = GeoCoordinateTransformer.TransformPoints(GeoSys, PrjSys, GeoPts.ToCollection).ToList3D
        'if decimal places needed return a new rounded point
        If NumDec > -1 Then
            Dim ValLst As New List(Of Point3d)
            For Each ChkPnt In FromLatLon
                Dim OutPnt As New Point3d(Math.Round(ChkPnt.X, NumDec), Math.Round(ChkPnt.Y, NumDec), ChkPnt.Z)
                ValLst.Add(OutPnt)
            Next
            FromLatLon = New List(Of Point3d)(ValLst.ToArray)
        End If
    End Function

    '
    Public Function IsProjected(SysNam As String) As Boolean
        'default (none) state
        IsProjected = False
        ' False for an empty name, a geographic system, or any other type.
        If GenStrings.IsValid(SysNam) Then
            'get the coordinate system
            Dim GeoSys As GeoCoordinateSystem = GeoCoordinateSystem.Create(SysNam)
            'set return value
            If GeoSys.Type = GeoCSType.Geographic Then
                IsProjected = False
            ElseIf GeoSys.Type = GeoCSType.Projected Then
                IsProjected = True
            End If
        End If
    End Function

    '
    Public Function SelectSystem(Optional OldVal As String = "") As String
        SelectSystem = ""
        ' The result is read from PasVal however the dialog was closed.
        Using DlgBox As New ComSysSelect
            DlgBox.PasVal.Text = OldVal
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(DlgBox)
            SelectSystem = DlgBox.PasVal.Text
        End Using
    End Function
    ''' <summary>
    ''' The category is matched without regard to case. Each system is built in full through
    ''' SystemDetails, and only the first matching category is read.
    ''' </summary>
    Public Function Systems(CatNam As String) As List(Of PrjDatRec)
        Systems = New List(Of PrjDatRec)
        Dim GrpLst() = GeoCoordinateCategory.CreateAll
        For Each ChkCat In GrpLst
            'look for the match
            If ChkCat.ID.ToString.ToUpper = CatNam.ToUpper Then
                Dim SysCnt As Integer = ChkCat.NumOfCoordinate
                For ChkIdx = 0 To SysCnt - 1
                    Dim ChkSys = ChkCat.GetCoordinateAt(ChkIdx)
                    Systems.Add(SystemDetails(ChkSys.ID))
                Next
                'whatever happens, done (no dups)
                Exit For
            End If
        Next
    End Function
    Public Function SystemAssigned() As Boolean
        'test for a current assignment (doesn't matter if it is resolved or not)
        SystemAssigned = GenStrings.IsValid(DwgCodeGet)
    End Function
    ''' <summary>
    ''' An empty name means the drawing's current system. UniVal starts as INSUNITS and is replaced
    ''' by the system unit only when the system resolves. SysTyp stays empty for types other than
    ''' geographic or projected.
    ''' </summary>
    Public Function SystemDetails(Optional SysNam As String = "") As PrjDatRec
        SystemDetails = Nothing
        'preserve
        TransPush(ActEdt)
        'insertion units (may be needed)
        SystemDetails.UniVal = CInt(Application.GetSystemVariable("INSUNITS"))
        'use the current value when no value passed
        If SysNam = "" Then SysNam = DwgCodeGet()
        If GenStrings.IsValid(SysNam) Then
            Try
                'get the rest of the data
                Dim CsrSys As GeoCoordinateSystem = GeoCoordinateSystem.Create(SysNam)
                SystemDetails.AutCod = CsrSys.ID
                SystemDetails.EpsCod = CsrSys.EPSGcode
                SystemDetails.DesStr = CsrSys.Description
                If CsrSys.Type = GeoCSType.Geographic Then
                    SystemDetails.SysTyp = "G"
                ElseIf CsrSys.Type = GeoCSType.Projected Then
                    SystemDetails.SysTyp = "P"
                End If
                SystemDetails.CrdMin = CsrSys.CartesianExtents.MinPoint.To3D
                SystemDetails.CrdMax = CsrSys.CartesianExtents.MaxPoint.To3D
                SystemDetails.GeoMin = CsrSys.GeodeticExtents.MinPoint.To3D
                SystemDetails.GeoMax = CsrSys.GeodeticExtents.MaxPoint.To3D
                SystemDetails.SysRef = CsrSys.Datum.Id
                SystemDetails.UniVal = CInt(CsrSys.Unit)
                'mark this record as valid
                SystemDetails.ValRes = True
            Catch ex As Exception
            End Try
        End If
        'restore
        TransPop(ActEdt)
    End Function
    ''' <summary>
    ''' Projected systems fill &lt;X&gt;/&lt;Y&gt; with fixed decimals. Geographic ones fill
    ''' &lt;XD&gt;/&lt;YD&gt; with decimals and &lt;X&gt;/&lt;Y&gt; with formatted longitude and
    ''' latitude. Example: DecPre 2 and X = -87.6543 give -87.65.
    ''' </summary>
    Public Function TemplateUpdate(SrcTpl As String, SysNam As String, PntLoc As Point3d, Optional DecPre As Integer = 2) As String
        TemplateUpdate = SrcTpl
        If IsProjected(SysNam) Then
            TemplateUpdate = TemplateUpdate.Replace("<X>", PntLoc.X.ToString("F" + DecPre.ToString))
            TemplateUpdate = TemplateUpdate.Replace("<Y>", PntLoc.Y.ToString("F" + DecPre.ToString))
        Else
            TemplateUpdate = TemplateUpdate.Replace("<XD>", PntLoc.X.ToString("F" + DecPre.ToString))
            TemplateUpdate = TemplateUpdate.Replace("<YD>", PntLoc.Y.ToString("F" + DecPre.ToString))
            TemplateUpdate = TemplateUpdate.Replace("<Y>", FmtLatitude(PntLoc.Y, DecPre))
            TemplateUpdate = TemplateUpdate.Replace("<X>", FmtLongitude(PntLoc.X, DecPre))
        End If
    End Function

    '
    Public Function ToLatLon(WldPnt As Point3d, Optional PrcElv As Boolean = False) As Point3d
        ' Always transforms from CGEOCS to GeoSys, even when the two are equal.
        ToLatLon = New Point3d
        'get the current CGEOCS value
        Dim PrjSys As String = CStr(Application.GetSystemVariable("CGEOCS"))
        'we need to move from our system to this system
        ToLatLon = GeoCoordinateTransformer.TransformPoint(PrjSys, GeoSys, WldPnt)
    End Function
    Public Function ToLatLon(WldPts As List(Of Point3d), Optional PrcElv As Boolean = False) As List(Of Point3d)
        ToLatLon = New List(Of Point3d)
        'get the current CGEOCS value
        Dim PrjSys As String = CStr(Application.GetSystemVariable("CGEOCS"))
        'use the API to transform
        ToLatLon = GeoCoordinateTransformer.TransformPoints(PrjSys, GeoSys, WldPts.ToCollection).ToList3D
    End Function

    '
    Public Function TransformExtents(SrcNam As String, TarNam As String, PrjExt As Extents3d) As Extents3d
        ' Only MinPoint and MaxPoint are transformed, and the result is the box around those two
        ' images.
        TransformExtents = New Extents3d
        TransformExtents.AddPoint(TransformPoint(SrcNam, TarNam, PrjExt.MinPoint))
        TransformExtents.AddPoint(TransformPoint(SrcNam, TarNam, PrjExt.MaxPoint))
    End Function
    ''' <summary>
    ''' The file holds packed X, Y, Z doubles, 24 bytes per point, with no header. Results go to a
    ''' temp file, and the original is overwritten only after every point has been transformed, so
    ''' an exception while reading leaves it unchanged.
    ''' </summary>
    Public Sub TransformFile(SrcNam As String, TarNam As String, FilNam As String)
        '
        ' the file must exist
        '
        If Not File.Exists(FilNam) Then Exit Sub
        '
        ' and both the current and new need to be valid
        '
        If Not GenStrings.IsValid(SrcNam) Then Exit Sub
        ' An invalid file or system name makes this return silently with nothing changed.
        If Not GenStrings.IsValid(TarNam) Then Exit Sub
        '
        ' we will build a new temporary file then copy it over. We use the transformer
        ' for obvious reasons
        '
        Dim TmpFil As String = Path.GetTempFileName()
        '
        ' define the transformer
        '
        Dim XfmObj As GeoCoordinateTransformer = GeoCoordinateTransformer.Create(SrcNam, TarNam)
        '
        ' transform the coordinates in the binary file (2d+1z)
        '
        Try
            Using BinRdr As New BinaryReader(File.Open(FilNam, FileMode.Open, FileAccess.Read))
                Using BinWrt As New BinaryWriter(File.Open(TmpFil, FileMode.Create))
                    Do While BinRdr.BaseStream.Position < BinRdr.BaseStream.Length
                        '
                        ' repeat until end of points ... each line is a point
                        '
                        Dim Xval As Double = BinRdr.ReadDouble 'X
                        Dim Yval As Double = BinRdr.ReadDouble 'Y
                        Dim Zval As Double = BinRdr.ReadDouble 'Z
                        Dim OldPnt As New Point3d(Xval, Yval, Zval)
                        Dim NewPnt As Point3d = XfmObj.TransformPoint(OldPnt)
                        BinWrt.Write(NewPnt.X)
                        BinWrt.Write(NewPnt.Y)
                        BinWrt.Write(NewPnt.Z)
                    Loop
                    '
                    ' close the writer here
                    '
                    BinWrt.Close()
                End Using
                '
                ' close the reader here
                '
                BinRdr.Close()
            End Using
            '
            ' copy the temp file over the original
            '
            File.Copy(TmpFil, FilNam, True)
        Finally
            File.Delete(TmpFil)
            '
            ' dispose of the transformer
            '
            XfmObj.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Identical names return the input unchanged; the comparison is ordinal and case-sensitive. A
    ''' failed transform returns (0,0,0), which cannot be told apart from a real origin.
    ''' </summary>
    Public Function TransformPoint(SrcNam As String, TarNam As String, PrjPnt As Point3d) As Point3d
        TransformPoint = New Point3d 'blank return
        If Not SrcNam.Equals(TarNam) Then
            Try
                TransformPoint = GeoCoordinateTransformer.TransformPoint(SrcNam, TarNam, PrjPnt)
            Catch ex As Exception
                TransformPoint = New Point3d
            End Try
        Else
            TransformPoint = PrjPnt
        End If
    End Function
    ''' <summary>
    ''' No exceptions are caught here. Identical names return the same list instance that was passed
    ''' in, not a copy.
    ''' </summary>
    Public Function TransformPoints(SrcNam As String, TarNam As String, PrjPts As List(Of Point3d)) As List(Of Point3d)
        TransformPoints = New List(Of Point3d) 'blank return
        If Not SrcNam.Equals(TarNam) Then
            TransformPoints = GeoCoordinateTransformer.TransformPoints(SrcNam, TarNam, PrjPts.ToCollection).ToList3D
        Else
            TransformPoints = PrjPts
        End If
    End Function

    '
    Public Function WktInfo(SysNam As String) As String
        WktInfo = ""
        If GenStrings.IsValid(SysNam) Then
            'get the coordinate system
            Dim GeoSys As GeoCoordinateSystem = GeoCoordinateSystem.Create(SysNam)
            WktInfo = GeoSys.WktRepresentation
        End If
    End Function
    Public Function XmlInfo(SysNam As String) As String
        XmlInfo = "" 'default return
        If GenStrings.IsValid(SysNam) Then
            'get the coordinate system
            Dim GeoSys As GeoCoordinateSystem = GeoCoordinateSystem.Create(SysNam)
            XmlInfo = GeoSys.XmlRepresentation
            'different products behave a little differently
            XmlInfo = XmlInfo.Replace("UTF-16", "UTF-8")
        End If
    End Function

    '
    ' Private support methods
    '
    Private KeyDic As New Dictionary(Of String, String)
    ''' <summary>
    ''' This cache maps an EPSG code to the first system ID found with that code, in category order.
    ''' Later systems sharing a code are ignored.
    ''' </summary>
    Private EpgDic As New Dictionary(Of Integer, String)
    Private Sub InitEpsgDict()
        If EpgDic.Count = 0 Then
            'active database
            Using ActTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                'iterate all categories to find the system (first found)
                Dim CatLst() As GeoCoordinateCategory = GeoCoordinateCategory.CreateAll
                For Each ChkCat As GeoCoordinateCategory In CatLst
                    Dim GrpNum As Integer = ChkCat.NumOfCoordinate
                    For ChkItm = 0 To GrpNum - 1
                        Dim CurSys As GeoCoordinateSystem = ChkCat.GetCoordinateAt(ChkItm)
                        If Not EpgDic.ContainsKey(CurSys.EPSGcode) Then EpgDic.Add(CurSys.EPSGcode, CurSys.ID)
                    Next
                Next
                '
                'close
                '
                ActTrn.Commit()
            End Using
        End If
    End Sub
    Public Function EvaluatePrjString(PrjStr As String) As String
        'output a file you can read directly with notepad (for debugging etc)
        If Debugger.IsAttached Then IO.File.WriteAllText("D:\TEMP\OUT.PRJ", PrjStr)
        '
        ' scan the string for an EPSG code
        '
        Dim PrjSys As String = "" : EvaluatePrjString = ""
        ' A geographic system on WGS_1984 maps straight to GeoSys; a projected one (PROJCS) goes on
        ' to its EPSG codes.
        If PrjStr.Contains("WGS_1984") And Not PrjStr.Contains("PROJCS") Then
            PrjSys = GeoSys
        Else
            '
            ' build a list of any EPSG codes (there may be more than one)
            '
            Dim EpsLst As New List(Of Integer)
            ' Each EPSG occurrence is read up to the next ']', quotes are dropped and the text
            ' split on commas. Only a result of exactly two parts starting with EPSG is kept.
            ' Example: EPSG","1234"] gives EPSG,1234, so 1234 is added once.
            Dim StrIdx As Integer = 1, MetDon As Boolean = False
            Do Until MetDon
                StrIdx = PrjStr.IndexOf("EPSG", StrIdx)
                If StrIdx > -1 Then
                    '
                    ' extract the string and split looking for ("EPSG", nnn)
                    '
                    Dim EndIdx As Integer = PrjStr.IndexOf("]", StrIdx) 'find the closing string or end of string
                    If EndIdx < 0 Then Exit Do
                    ' The length stops one character short of ']', which drops the closing quote.
                    ' The first part must then equal EPSG exactly for the code to be accepted.
                    Dim RetLen As Integer = EndIdx - StrIdx - 1
                    Dim FndStr As String = PrjStr.Substring(StrIdx, RetLen)
                    Dim FndLst As New List(Of String)(FndStr.Replace(Chr(34), "").Split(","))
                    'if we have ("EPSG", nnn) then add
                    If ((FndLst.Item(0)) = "EPSG") And (FndLst.Count = 2) Then GenInteger.CheckAdd(EpsLst, GenStrings.ToInteger(FndLst.Item(1)))
                    'move past what we just checked to see if there are more codes
                    StrIdx = EndIdx + 1
                Else
                    MetDon = True
                End If
            Loop
            '
            ' if a well-defined string then we might find a reasonable string to return
            '
            'cleanup the string
            '
            Dim PrjChr As String = PrjStr.ToUpper.Replace(vbNullChar, " ").Trim
            'some PRJ files have an EPSG code then this GCS or PCS. We want to ignore the GCS / PCS since most
            'are straightforward. We have handled the EPSG code first. We know that the current PRJ files have
            'a datum covered in the PCS. NAD83 AK is as ugly as it gets and yes there are two GCS / PCS in there
            'CSRS is a prime example of a datum in a GCS and not replicated in the PCS so careful with that!
            If PrjChr.Contains("|") Then
                PrjChr = PrjChr.Substring(0, PrjChr.IndexOf("|"))
            ElseIf PrjChr.StartsWith("PROJCS[") And PrjChr.Contains("GEOGCS[") Then
                PrjChr = PrjChr.Substring(0, PrjChr.IndexOf("GEOGCS["))
                PrjChr = PrjChr.Replace("PROJCS[", "")
            ElseIf PrjChr.Contains("PROJCS[") Then
                PrjChr = PrjChr.Substring(0, PrjChr.IndexOf("PROJCS["))
            End If
            'if we have an entry for the datum then keep it ... if we have 83 or 27 then keep them
            PrjChr = PrjChr.Replace("NAD_1983", "NAD83").Replace("NAD_1927", "NAD27")
            'now purge some characters and in most cases double spaces
            PrjChr = PrjChr.Replace(vbCrLf, " ").Replace(vbLf, " ").Replace("_", " ").Replace(":", " ") 'cleanup some tags
            PrjChr = PrjChr.Replace(Chr(34), "").Replace("/", "").Replace(",", " ").Replace("|", " ")
            PrjChr = PrjChr.Replace("[", " ").Replace("]", " ").Replace("+", " ").Replace("-", " ") 'cleanup some tags
            PrjChr = PrjChr.Replace("(", " ").Replace(")", " ").Replace("METERS", "METER")
            PrjChr = StripDouble(PrjChr.Replace(vbCrLf, "").Replace(vbTab, "")).Trim
            'combine any ZONE-n strings
            For ZonVal = 1 To 9
                PrjChr = PrjChr.Replace("ZONE " & ZonVal & " ", "ZONE-" & ZonVal & " ")
            Next
            Dim StrLst As New List(Of String)(PrjChr.Trim.Split(" "))
            '
            'first attempt to resolve the system by succesive filtering
            '
            '1 - if using the new format then there is a specific recognizeable pattern for US systems
            If PrjChr.StartsWith("NAD83 UTM ZONE ") Then
                'there is some format here - NAD83_UTM_Zone_16N or NAD83_UTM_Zone_16S
                PrjSys = "UTM83" + "-" + Numbers(StrLst(3))
            ElseIf PrjChr.StartsWith("UTM83 ") Then
                'I have seen the above but with a leading UTM83. If this is a problem then make shorter
                PrjSys = "UTM83" + "-" + Numbers(StrLst(1))
            Else
                'now we remove duplicates leaving the first ... not always right but likely
                StrLst = RemoveDups(StrLst)
                'build a list of acceptable default values to be filtered out early
                Dim DefLst As New List(Of String)({"CSRS"}) 'whatever the CRSD says is what it is
                'if no dictionary then read and assign
                If KeyDic.Count = 0 Then
                    ' Projections.dat is read once, from the folder of the add-in assembly. Keys
                    ' are system IDs and values are underscore-separated tokens. If nothing loads,
                    ' the dictionary stays empty, the next call tries again, and the result is
                    ' empty.
                    Dim KeyFil As String = My.Application.Info.DirectoryPath + "\Projections.dat"
                    ReadCsvFile(KeyDic, KeyFil, True)
                End If
                If KeyDic.Count > 0 Then
                    Dim SysCnt As Integer = 0
                    'quick clean on likely overlaps
                    If StrLst.Contains("COMPD") Then StrLst.Remove("COMPD")
                    If StrLst.Contains("CS") Then StrLst.Remove("CS")
                    ' Each candidate is scored against the tokens from the file. A matching EPSG-
                    ' token scores 3. A token found in the text scores 1, plus 1 more if it is a
                    ' state name and 1 more if it is a ZONE- token. Example: NAD83, UTM and ZONE-5
                    ' all present score 2+2+3 = 7.
                    For Each ChkKvp In KeyDic
                        Dim ChkCnt As Integer = 0
                        Dim KeyVal As String = ChkKvp.Value
                        Dim KeyLst As New List(Of String)(KeyVal.Split("_"))
                        'special consideration for NSRS (assume recent since the list is old)
                        If KeyLst.Contains("NSRS2007") Then KeyLst.Remove("NSRS2007") : KeyLst.Add("NSRS") : KeyLst.Add("2007")
                        If KeyLst.Contains("NSRS2011") Then KeyLst.Remove("NSRS2011") : KeyLst.Add("NSRS") : KeyLst.Add("2011")
                        For Each KeyItm In KeyLst
                            'if we have the string, then bump a count. It is possible for a name to have more than one
                            'internal token to match - i.e. UPS_SN_divided between North and South Hemispheres
                            If EpsLst.Count > 0 AndAlso KeyItm.StartsWith("EPSG-") Then
                                'if we have an EPSG code it is fairly likely what it is but no guarantee
                                Dim EpsVal As Integer = GenStrings.ToInteger(KeyItm.Substring(5))
                                If EpsLst.Contains(EpsVal) Then ChkCnt += 3
                            ElseIf StrLst.Contains(KeyItm) Then
                                'state codes may be 1 or 2 characters and similar selections could be made
                                If StateCode.ContainsKey(KeyItm) Then
                                    ChkCnt += 2
                                Else
                                    ChkCnt += 1
                                End If
                                'zone codes also appear 3 times in a row ZONE and 2 tokens where the first
                                'is an hyphen. We removed dups so we need to allow for that
                                If KeyItm.StartsWith("ZONE-") Then
                                    ChkCnt += 2
                                Else
                                    ChkCnt += 1
                                End If
                            End If
                            'if item is in DefLst but not in our actual string then remove a count (we may have too many)
                            If DefLst.Contains(KeyItm) And Not StrLst.Contains(KeyItm) Then ChkCnt -= 1
                        Next
                        'check if the count is greater than the existing count
                        If ChkCnt > SysCnt Then
                            PrjSys = ChkKvp.Key.Trim : SysCnt = ChkCnt
                        End If
                    Next
                End If
            End If
        End If
        'return the value if anything found
        EvaluatePrjString = PrjSys
    End Function
    ''' <summary>
    ''' The MapWorks ProjCode record starts with a version tag. For 2.0A the second entry is an EPSG
    ''' code to be mapped. For 7.0 it is the system ID itself. Any other tag gives an empty result.
    ''' </summary>
    Private Function EvaluateDwgXrecord() As String
        'we try several locations then go with the first one found that is valid
        EvaluateDwgXrecord = "" : TransPush(ActEdt)
        '
        'first let's look for MapWorks - check for the new one first
        '
        Using MapWrk As ResultBuffer = SupExtDatabase.XRecordGet(ActDbs, "MapWorks", "ProjCode")
            If MapWrk IsNot Nothing Then
                If MapWrk.AsArray(0).Value.ToString = "2.0A" Then
                    'key value if an integer
                    Dim EpsCod As Integer = CInt(MapWrk.AsArray(1).Value)
                    EvaluateDwgXrecord = FindAliasFromEpsg(EpsCod)
                ElseIf MapWrk.AsArray(0).Value.ToString = "7.0" Then
                    'key value is the ArxId
                    EvaluateDwgXrecord = CStr(MapWrk.AsArray(1).Value)
                End If
            End If
        End Using
        TransPop(ActEdt)
    End Function
    ''' <summary>
    ''' The resolver is cleared, so no DTD or external entity is fetched while loading.
    ''' </summary>
    Private Function EvaluateXmlFile(ChkFil As String) As String
        'default none
        EvaluateXmlFile = ""
        'open the metadata file and try various tokens to sse if there is a system
        Dim docXml As New XmlDocument
        docXml.XmlResolver = Nothing
        docXml.Load(ChkFil)
        docXml.Normalize()
        ' Three layouts are recognised. Esri metadata gives an EPSG code attribute. USGS/FGDC
        ' metadata with a DOCTYPE gives a UTM zone and datum, and without one a definition string.
        ' Anything else is searched for EPSG:: text.
        If docXml.DocumentElement.InnerXml.StartsWith("<Esri>") Then
            'look for the standard tag
            Dim nodSpr As XmlElement = CType(docXml.SelectSingleNode("metadata/refSysInfo/RefSystem/refSysID/identCode"), XmlElement)
            If nodSpr IsNot Nothing Then
                Dim CodNum As String = nodSpr.GetAttribute("code")
                EvaluateXmlFile = FindAliasFromEpsg(GenStrings.ToInteger(CodNum))
            End If
        ElseIf docXml.DocumentElement.InnerXml.ToUpper.Contains("USGS.GOV") Or docXml.InnerXml.ToUpper.Contains("FGDC.GOV") Then
            'look for the standard tag
            If docXml.DocumentType IsNot Nothing Then
                Dim nodZon As XmlElement = CType(docXml.SelectSingleNode("metadata/spref/horizsys/planar/gridsys/utm/utmzone"), XmlElement)
                Dim nodGeo As XmlElement = CType(docXml.SelectSingleNode("metadata/spref/horizsys/geodetic/horizdn"), XmlElement)
                If nodZon IsNot Nothing AndAlso nodGeo IsNot Nothing Then
                    Dim ZonStr As String = nodZon.InnerText
                    Dim GeoStr As New List(Of String)(nodGeo.InnerText.Split(" "))
                    If GeoStr.Trimmed.Contains("1983") Then
                        ' Example: utmzone 16 with a horizdn containing 1983 gives UTM83-16. Any
                        ' other datum gives nothing.
                        EvaluateXmlFile = "UTM83" + "-" + CStr(GenStrings.ToInteger(ZonStr.Trim))
                    End If
                End If
            Else
                'this is a key-value pair format of their own
                Dim nodOne As XmlElement = CType(docXml.SelectSingleNode("Metadata/MapProjectionDefinition"), XmlElement)
                If GenStrings.IsValid(nodOne.InnerText) Then EvaluateXmlFile = EvaluatePrjString(nodOne.InnerText)
            End If
        Else
            '
            ' this last shot picks up something like netCDF
            '
            Dim XmlStr As String = docXml.DocumentElement.InnerXml.ToString.ToUpper
            If XmlStr.Contains("EPSG::") Then
                '
                ' find the index of it ... e.g.
                '
                Dim xmlIdx As Integer = XmlStr.IndexOf("EPSG::")
                If xmlIdx > -1 Then
                    '
                    ' find the closing tag for the prefix and remove
                    '
                    Dim xmlEnd As Integer = xmlIdx + 6
                    Do While xmlEnd < XmlStr.Length AndAlso Char.IsDigit(XmlStr(xmlEnd)) : xmlEnd += 1 : Loop
                    ' Six is the length of EPSG::. The code is the run of digits after it, so
                    ' EPSG::1234</ or EPSG::1234" gives 1234.
                    Dim xmlLen As Integer = xmlEnd - xmlIdx - 6 'minus the prefix
                    'Now, get the EPSG code: 
                    Dim CodTag As String = XmlStr.Substring(xmlIdx + 6, xmlLen)
                    '
                    ' Get the system and return
                    '
                    If GenStrings.IsValid(CodTag) Then
                        EvaluateXmlFile = FindAliasFromEpsg(CInt(CodTag))
                    End If
                End If
            End If
        End If
    End Function

    '
    Public Function TileCoordinates(ColVal As Integer, RowVal As Integer, Z As Integer) As Point3d
        'tiles are based on Web Mercator Projection
        ' Evaluate the z-dependent variables:
        'these steps perform the Web Mercator Projection once our values are resolved
        '
        'tile numbers based on tile nws
        'evaluate the latVal and lonVal values from the 'bottom left' tile coordinates of the fetch extents
        Dim ysTile As Double = Math.PI - (2.0 * Math.PI * ToDouble(RowVal) / Math.Pow(2.0, ToDouble(Z)))
        ' This is the north-west corner of the tile, returned with X as longitude and Y as
        ' latitude. Example: Z=1, col 1, row 1 gives ysTile 0, so (0, 0). Row 0 gives about
        ' 85.0511 degrees north.
        Dim latVal As Double = Rad2Deg(Math.Atan(Math.Sinh(ysTile)))
        Dim lonVal As Double = (ToDouble(ColVal) / Math.Pow(2.0, ToDouble(Z)) * 360.0) - 180.0
        'return
        TileCoordinates = New Point3d(lonVal, latVal, 0)
    End Function
    Public Function TileExtents(TilItm As RowColWind, UseLev As Integer) As List(Of Point3d)
        'tiles are based on Web Mercator Projection
        TileExtents = New List(Of Point3d)
        ' Rows grow southward, so the bottom edge is the next row (+1) and the right edge the next
        ' column (+1).
        TileExtents.Add(TileCoordinates(TilItm.ColMin + 0, TilItm.RowMax + 1, UseLev)) 'bottom left
        TileExtents.Add(TileCoordinates(TilItm.ColMin + 0, TilItm.RowMin + 0, UseLev)) 'top left
        TileExtents.Add(TileCoordinates(TilItm.ColMax + 1, TilItm.RowMin + 0, UseLev)) 'top right
        TileExtents.Add(TileCoordinates(TilItm.ColMax + 1, TilItm.RowMax + 1, UseLev)) 'bottom right
    End Function
    Public Function TileExtents(RowVal As Integer, ColVal As Integer, UseLev As Integer) As List(Of Point3d)
        'tiles are based on Web Mercator Projection
        TileExtents = New List(Of Point3d)
        TileExtents.Add(TileCoordinates(ColVal + 0, RowVal + 1, UseLev)) 'bottom left
        TileExtents.Add(TileCoordinates(ColVal + 0, RowVal + 0, UseLev)) 'top left
        TileExtents.Add(TileCoordinates(ColVal + 1, RowVal + 0, UseLev)) 'top right
        TileExtents.Add(TileCoordinates(ColVal + 1, RowVal + 1, UseLev)) 'bottom right
    End Function
    Public Function TileExtents(TilItm As RowColItem, UseLev As Integer) As List(Of Point3d)
        'tiles are based on Web Mercator Projection
        Return TileExtents(TilItm.RowVal, TilItm.ColVal, UseLev)
    End Function
    Public Function TileNumbers(LatLon As Point3d, UseLev As Integer) As RowColItem
        'compute the tile col/row for the requested zoom level
        Dim ptsTile As New RowColItem
        'return the columbus tile number (followed the style of the OSM tile system)
        '
        'tile numbers based on tile numbers of the nw corner
        '
        ptsTile.ColVal = CInt(Math.Floor((LatLon.X + 180.0) / 360.0 * (2.0 ^ UseLev)))
        ' Example at zoom 1: longitude 0, latitude 0 gives col floor(1) = 1 and row floor(1) = 1.
        ' Latitudes beyond about ±85.0511 give rows outside 0 to 2^z−1, and longitude 180 gives
        ' col 2^z.
        ptsTile.RowVal = CInt(Math.Floor((1.0 - Math.Log(Math.Tan(LatLon.Y * Math.PI / 180.0) + 1.0 / Math.Cos(LatLon.Y * Math.PI / 180.0)) / Math.PI) / 2.0 * (2.0 ^ UseLev)))
        'return
        Return ptsTile
    End Function
    ''' <summary>
    ''' The arguments come in latitude, longitude order, the reverse of the X/Y order in the Point3d
    ''' overload.
    ''' </summary>
    Public Function TileNumbers(LatDec As Double, LonDec As Double, UseLev As Integer) As RowColItem
        'compute the tile col/row for the requested zoom level
        Dim ptsTile As New RowColItem
        'return the columbus tile number (followed the style of the OSM tile system)
        '
        'tile numbers based on tile numbers of the nw corner
        '
        ptsTile.ColVal = CInt(Math.Floor((LonDec + 180.0) / 360.0 * (2.0 ^ UseLev)))
        ptsTile.RowVal = CInt(Math.Floor((1.0 - Math.Log(Math.Tan(LatDec * Math.PI / 180.0) + 1.0 / Math.Cos(LatDec * Math.PI / 180.0)) / Math.PI) / 2.0 * (2.0 ^ UseLev)))
        'return
        Return ptsTile
    End Function
    Public Function TileWindow(GeoExt As Extents3d, UseLev As Integer) As RowColWind
        'this computes the minimum and maximum tile row and column values for a given zoom level based on a bounding box 
        'tile numbers based on tile numbers of the nw corner
        'declare the output variable
        Dim rcwRet As RowColWind 'passes back the value set
        'get the current values - recognizing the mersicator projection is not linear here we must
        'compute all four points
        Dim c1 As Integer = CInt(Math.Floor((GeoExt.MinPoint.X + 180.0) / 360.0 * (2.0 ^ UseLev)))
        Dim r1 As Integer = CInt(Math.Floor((1.0 - Math.Log(Math.Tan(GeoExt.MinPoint.Y * Math.PI / 180.0) + 1.0 / Math.Cos(GeoExt.MinPoint.Y * Math.PI / 180.0)) / Math.PI) / 2.0 * (2.0 ^ UseLev)))
        Dim c2 As Integer = CInt(Math.Floor((GeoExt.MaxPoint.X + 180.0) / 360.0 * (2.0 ^ UseLev)))
        Dim r2 As Integer = CInt(Math.Floor((1.0 - Math.Log(Math.Tan(GeoExt.MaxPoint.Y * Math.PI / 180.0) + 1.0 / Math.Cos(GeoExt.MaxPoint.Y * Math.PI / 180.0)) / Math.PI) / 2.0 * (2.0 ^ UseLev)))
        '
        'tile numbers based on tile numbers of the nw corner
        '
        'we could order these so minimum is upper left and maximum is lower right but no need since the
        'next operations perform the same function without the hassle of checking axes
        '
        rcwRet.ColMin = Math.Min(c1, c2) 'c1 ' this is upper left
        rcwRet.ColMax = Math.Max(c1, c2) 'c2 ' this is lower right
        rcwRet.RowMin = Math.Min(r1, r2) 'r1 ' upper left
        rcwRet.RowMax = Math.Max(r1, r2) 'r2 '
        'set these values - we only care about the minimum and maximum above or the count below
        'now adjust the tile values so that they are at least 1
        rcwRet.ColCnt = rcwRet.ColMax - rcwRet.ColMin + 1
        rcwRet.RowCnt = rcwRet.RowMax - rcwRet.RowMin + 1
        rcwRet.TotCnt = rcwRet.RowCnt * rcwRet.ColCnt
        'send back the value
        Return rcwRet
    End Function

    '
    Private Function StateCode() As Dictionary(Of String, String)
        'blank dictionary
        StateCode = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        'alabama,al
        StateCode.Add("Alabama", "AL")
        StateCode.Add("Alaska", "AK")
        StateCode.Add("Arizona", "AZ")
        StateCode.Add("Arkansas", "AR")
        StateCode.Add("California", "CA")
        StateCode.Add("Colorado", "CO")
        StateCode.Add("Connecticut", "CT")
        StateCode.Add("Delaware", "DE")
        StateCode.Add("Florida", "FL")
        StateCode.Add("Georgia", "GA")
        StateCode.Add("Hawaii", "HI")
        StateCode.Add("Idaho", "ID")
        StateCode.Add("Illinois", "IL")
        StateCode.Add("Indiana", "IN")
        StateCode.Add("Iowa", "IA")
        StateCode.Add("Kansas", "KA")
        StateCode.Add("Kentucky", "KY")
        StateCode.Add("Louisiana", "LA")
        StateCode.Add("Maine", "ME")
        StateCode.Add("Maryland", "MD")
        StateCode.Add("Massachusetts", "MA")
        StateCode.Add("Michigan", "MI")
        StateCode.Add("Minnesota", "MN")
        StateCode.Add("Mississippi", "MS")
        StateCode.Add("Missouri", "MO")
        StateCode.Add("Montana", "MT")
        StateCode.Add("Nebraska", "??") 'Nebraska,??
        StateCode.Add("Nevada", "NV")
        StateCode.Add("New Hampshire", "NH")
        StateCode.Add("New Jersey", "NJ")
        StateCode.Add("New Mexico", "NM")
        StateCode.Add("New York", "NY")
        StateCode.Add("North Carolina", "NC")
        StateCode.Add("North Dakota", "ND")
        StateCode.Add("Ohio", "OH")
        StateCode.Add("Oklahoma", "OK")
        StateCode.Add("Oregon", "OR")
        StateCode.Add("Pennsylvania", "PA")
        StateCode.Add("Rhode Island", "RI")
        StateCode.Add("South Carolina", "SC")
        StateCode.Add("South Dakota", "SD")
        StateCode.Add("Tennessee", "TN")
        StateCode.Add("Texas", "TX")
        StateCode.Add("Utah", "UT")
        StateCode.Add("Vermont", "VT")
        StateCode.Add("Virginia", "VA")
        StateCode.Add("Washington", "WA")
        StateCode.Add("West Virginia", "WV")
        StateCode.Add("Wisconsin", "WI")
        StateCode.Add("Wyoming", "WY")
    End Function
    ''' <summary>
    ''' Maps a four-digit zone string to an abbreviation, and returns ??? for any zone not listed.
    ''' Example for zone 1601: DatStr 83 and UniSuf F give KY83-F, and any other datum gives KY-F.
    ''' </summary>
    Private Function StateFips(FipVal As String, DatStr As String, UniSuf As String) As String
        'use our FIPS code to return the correct state
        StateFips = "???"
        Select Case FipVal
            Case "0101" : StateFips = "AL-E"
            Case "0102" : StateFips = "AL-W"
            Case "0201" : StateFips = "AZ-E"
            Case "0202" : StateFips = "AZ-C"
            Case "0203" : StateFips = "AZ-W"
            Case "0301" : StateFips = "AR-N"
            Case "0302" : StateFips = "AR-S"
            Case "0401" : StateFips = "CA-I"
            Case "0402" : StateFips = "CA-II"
            Case "0403" : StateFips = "CA-III"
            Case "0404" : StateFips = "CA-IV"
            Case "0405" : StateFips = "CA-V"
            Case "0406" : StateFips = "CA-VI"
            Case "0407" : StateFips = "CA-VII"
            Case "0501" : StateFips = "CO-N"
            Case "0502" : StateFips = "CO-C"
            Case "0503" : StateFips = "CO-S"
            Case "0600" : StateFips = "CT"
            Case "0700" : StateFips = "DE"
            Case "0901" : StateFips = "FL-E"
            Case "0902" : StateFips = "FL-W"
            Case "0903" : StateFips = "FL-N"
            Case "1001" : StateFips = "GA-E"
            Case "1002" : StateFips = "GA-W"
            Case "1101" : StateFips = "ID-E"
            Case "1102" : StateFips = "ID-C"
            Case "1103" : StateFips = "ID-W"
            Case "1201" : StateFips = "IL-E"
            Case "1202" : StateFips = "IL-W"
            Case "1301" : StateFips = "IN-E"
            Case "1302" : StateFips = "IN-W"
            Case "1401" : StateFips = "IA-N"
            Case "1402" : StateFips = "IA-S"
            Case "1501" : StateFips = "KS-N"
            Case "1502" : StateFips = "KS-S"
            Case "1600" : StateFips = "KY"
            Case "1601" : StateFips = "KY" & IIf(DatStr = "83", "83-" + UniSuf, "-" + UniSuf)
            Case "1602" : StateFips = "KY-S"
            Case "1701" : StateFips = "LA-N"
            Case "1702" : StateFips = "LA-S"
            Case "1703" : StateFips = "LA-O"
            Case "1801" : StateFips = "ME-E"
            Case "1802" : StateFips = "ME-W"
            Case "1900" : StateFips = "MD"
            Case "2001" : StateFips = "MA-M"
            Case "2002" : StateFips = "MA-I"
            Case "2101" : StateFips = "MI-E"
            Case "2102" : StateFips = "MI-C"
            Case "2103" : StateFips = "MI-W"
            Case "2111" : StateFips = "MI-N"
            Case "2112" : StateFips = "MI-C"
            Case "2113" : StateFips = "MI-S"
            Case "2201" : StateFips = "MN-N"
            Case "2202" : StateFips = "MN-C"
            Case "2203" : StateFips = "MN-S"
            Case "2301" : StateFips = "MS-E"
            Case "2302" : StateFips = "MS-W"
            Case "2401" : StateFips = "MO-E"
            Case "2402" : StateFips = "MO-C"
            Case "2403" : StateFips = "MO-W"
            Case "2500" : StateFips = "MT"
            Case "2501" : StateFips = "MT-N"
            Case "2502" : StateFips = "MT-C"
            Case "2503" : StateFips = "MT-S"
            Case "2600" : StateFips = "NE"
            Case "2601" : StateFips = "NE-N"
            Case "2602" : StateFips = "NE-S"
            Case "2701" : StateFips = "NV-E"
            Case "2702" : StateFips = "NV-C"
            Case "2703" : StateFips = "NV-W"
            Case "2800" : StateFips = "NH"
            Case "2900" : StateFips = "NJ"
            Case "3001" : StateFips = "NM-E"
            Case "3002" : StateFips = "NM-C"
            Case "3003" : StateFips = "NM-W"
            Case "3101" : StateFips = "NY-E"
            Case "3102" : StateFips = "NY-C"
            Case "3103" : StateFips = "NY-W"
            Case "3104" : StateFips = "NY-LI"
            Case "3200" : StateFips = "NC"
            Case "3301" : StateFips = "ND-N"
            Case "3302" : StateFips = "ND-S"
            Case "3400" : StateFips = "VT"
            Case "3401" : StateFips = "OH-N"
            Case "3402" : StateFips = "OH-S"
            Case "3501" : StateFips = "OK-N"
            Case "3502" : StateFips = "OK-S"
            Case "3601" : StateFips = "OR-N"
            Case "3602" : StateFips = "OR-S"
            Case "3701" : StateFips = "PA-N"
            Case "3702" : StateFips = "PA-S"
            Case "3800" : StateFips = "RI"
            Case "3900" : StateFips = "SC"
            Case "3901" : StateFips = "SC-N"
            Case "3902" : StateFips = "SC-S"
            Case "4001" : StateFips = "SD-N"
            Case "4002" : StateFips = "SD-S"
            Case "4100" : StateFips = "TN"
            Case "4201" : StateFips = "TX-N"
            Case "4202" : StateFips = "TX-N-C"
            Case "4203" : StateFips = "TX-C"
            Case "4204" : StateFips = "TX-S-C"
            Case "4205" : StateFips = "TX-S"
            Case "4301" : StateFips = "UT-N"
            Case "4302" : StateFips = "UT-C"
            Case "4303" : StateFips = "UT-S"
            Case "4400" : StateFips = "VT"
            Case "4501" : StateFips = "VA-N"
            Case "4502" : StateFips = "VA-S"
            Case "4601" : StateFips = "WA-N"
            Case "4602" : StateFips = "WA-S"
            Case "4701" : StateFips = "WV-N"
            Case "4702" : StateFips = "WV-S"
            Case "4801" : StateFips = "WI-N"
            Case "4802" : StateFips = "WI-C"
            Case "4803" : StateFips = "WI-S"
            Case "4901" : StateFips = "WY-E"
            Case "4902" : StateFips = "WY-E-C"
            Case "4903" : StateFips = "WY-W-C"
            Case "4904" : StateFips = "WY-W"
            Case "5001" : StateFips = "AK-01"
            Case "5002" : StateFips = "AK-02"
            Case "5003" : StateFips = "AK-03"
            Case "5004" : StateFips = "AK-04"
            Case "5005" : StateFips = "AK-05"
            Case "5006" : StateFips = "AK-06"
            Case "5007" : StateFips = "AK-07"
            Case "5008" : StateFips = "AK-08"
            Case "5009" : StateFips = "AK-09"
            Case "5010" : StateFips = "AK-10"
            Case "5101" : StateFips = "HI-1"
            Case "5102" : StateFips = "HI-2"
            Case "5103" : StateFips = "HI-3"
            Case "5104" : StateFips = "HI-4"
            Case "5105" : StateFips = "HI-5"
            Case Else : StateFips = "???"
        End Select
    End Function

#Region "Structures"
    ''' <summary>
    ''' Tile column and row at one zoom level, with the row counted from the north.
    ''' </summary>
    Public Structure RowColItem
        Dim RowVal As Integer
        Dim ColVal As Integer
    End Structure
    ''' <summary>
    ''' Inclusive tile bounds at one zoom level, with rows counted from the north, and the counts
    ''' derived from them.
    ''' </summary>
    Public Structure RowColWind
        Dim RowMin As Integer
        Dim ColMin As Integer
        Dim RowMax As Integer
        Dim ColMax As Integer
        Dim RowCnt As Integer
        Dim ColCnt As Integer
        Dim TotCnt As Integer
    End Structure
#End Region

End Module
