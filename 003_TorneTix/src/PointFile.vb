' Reads survey points from many file formats into one list of SurveyPoint objects, and writes that
' list back out to others, choosing the format by file extension in each case. Import appends
' every parsed point to _PntLst and passes its location to UpdateExtents, which widens the running
' min/max box that Extents reports. Neither the list nor the box is reset between calls, so
' successive imports accumulate. Most Import branches end by setting the flag that IsValid
' exposes. Export walks the same list and returns True only for extensions it handles. The private
' structures give the fixed byte layouts read and written by the FileGet/FilePut branches.
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Xml
Imports DotNetSupp

''' <summary>
''' Creator, Description, ProjectCode and DateTime are plain stored values that neither Import nor
''' Export reads or writes. Only the point list, the six extents fields and the validity flag change
''' during a load.
''' </summary>
Public Class PointFile

    '-> Constructors
    Public Sub New()

    End Sub

    '-> Props
    Public Property Creator As String
        Get
            Return _CreNam
        End Get
        Set(value As String)
            _CreNam = value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to the moment the object was constructed, because _DatTim is initialised with Now.
    ''' </summary>
    Public Property DateTime As System.DateTime
        Get
            Return _DatTim
        End Get
        Set(value As System.DateTime)
            _DatTim = value
        End Set
    End Property
    Public Property Description As String
        Get
            Return _DesStr
        End Get
        Set(value As String)
            _DesStr = value
        End Set
    End Property
    ''' <summary>
    ''' Built on each call from the six running min/max fields. If no point has been added, the
    ''' minimum corner still holds Double.MaxValue and the maximum corner Double.MinValue. The box
    ''' is not recomputed when SurveyPoints is replaced.
    ''' </summary>
    Public ReadOnly Property Extents As Autodesk.AutoCAD.DatabaseServices.Extents3d
        Get
            ' UpdateExtents stores X as easting and Y as northing, so both corners are ordered
            ' (easting, northing, elevation).
            Dim MinPnt As New Autodesk.AutoCAD.Geometry.Point3d(_MinEas, _MinNor, _MinElv)
            Dim MaxPnt As New Autodesk.AutoCAD.Geometry.Point3d(_MaxEas, _MaxNor, _MaxElv)
            Return New Autodesk.AutoCAD.DatabaseServices.Extents3d(MinPnt, MaxPnt)
        End Get
    End Property
    ''' <summary>
    ''' The setter swaps the list outright. Later Import calls append to whichever list is current,
    ''' and the extents fields keep whatever they held before.
    ''' </summary>
    Public Property SurveyPoints As List(Of SurveyPoint)
        Get
            Return _PntLst
        End Get
        Set(value As List(Of SurveyPoint))
            _PntLst = value
        End Set
    End Property
    ''' <summary>
    ''' Set to True at the end of most Import branches and never set back to False. The .CRDB and
    ''' .XLSX branches set it only when data was actually found.
    ''' </summary>
    Public ReadOnly Property IsValid As Boolean
        Get
            Return _ValFil
        End Get
    End Property

    Public Property ProjectCode As String
        Get
            Return _PrjCod
        End Get
        Set(value As String)
            _PrjCod = value
        End Set
    End Property

    '-> Methods
    Public Sub Import(ByVal FilNam As String)
        ' The extension is upper-cased, so ".csv" and ".CSV" both match. An unknown extension
        ' falls through every Case, adds nothing and leaves IsValid unchanged.
        Select Case Path.GetExtension(FilNam).ToUpper
            Case ".ASC", ".CSV", ".TXT"
                ' The column order comes from a stored setting and defaults to "P,N,E,Z,D". Each
                ' letter names one column: point, northing, easting, elevation and description.
                Dim TxtFmt As String = RegGetValue("C3DTools", "AppPntSet", "TxtFmt", "P,N,E,Z,D").ToString.ToUpper
                ' The position of each letter in this list becomes the column index used below.
                ' For example, a format of "P,E,N,Z" gives IndexOf("N") = 2, so northing is read
                ' from the third comma field.
                Dim TxtFly As New List(Of String)(TxtFmt.Split(SplitChar(TxtFmt)))
                Using sr As StreamReader = New StreamReader(FilNam, Encoding.Default)
                    Do While sr.Peek() >= 0
                        Dim csvful As String = sr.ReadLine.Trim
                        ' Data lines are always split on commas, whatever separator SplitChar
                        ' found in the format setting.
                        Dim csvdat As List(Of String) = csvful.Split(",").ToList
                        ' Lines whose northing or easting field fails GenStrings.IsValid are
                        ' skipped without error, which drops rows with blank coordinates.
                        If GenStrings.IsValid(csvdat(TxtFly.IndexOf("N")).Trim) Then
                            If GenStrings.IsValid(csvdat(TxtFly.IndexOf("E")).Trim) Then
                                Dim cpn As New SurveyPoint
                                cpn.Point = csvdat(TxtFly.IndexOf("P")).Trim
                                cpn.Northing = ToDouble(csvdat(TxtFly.IndexOf("N")).Trim)
                                cpn.Easting = ToDouble(csvdat(TxtFly.IndexOf("E")).Trim)
                                cpn.Elevation = ToDouble(csvdat(TxtFly.IndexOf("Z")).Trim)
                                ' A description column is read only when the format lists exactly
                                ' five entries. With four entries the description stays at the
                                ' SurveyPoint default.
                                If TxtFly.Count = 5 Then cpn.RawDescription = csvdat(TxtFly.IndexOf("D")).Trim
                                UpdateExtents(cpn.Location)
                                _PntLst.Add(cpn)
                            End If
                        End If
                    Loop
                    sr.Close()
                End Using
                _ValFil = True
            Case ".AUF"
                Using sr As StreamReader = New StreamReader(FilNam, Encoding.Default)
                    Do While sr.Peek() >= 0
                        ' Tabs become commas so that tab-separated and comma-separated lines go
                        ' through the same split.
                        Dim TxtFil As String = sr.ReadLine.Trim.Replace(vbTab, ",")
                        If GenStrings.IsValid(TxtFil) Then
                            ' The field order here is fixed as point, northing, easting, elevation
                            ' and an optional description, unlike the configurable text branch
                            ' above.
                            Dim TxtFly As List(Of String) = TxtFil.Split(",").ToList
                            Dim Spt As New SurveyPoint
                            Spt.Point = TxtFly(0).Trim
                            Spt.Northing = ToDouble(TxtFly(1).Trim)
                            Spt.Easting = ToDouble(TxtFly(2).Trim)
                            Spt.Elevation = ToDouble(TxtFly(3).Trim)
                            ' A description is taken only when the line has exactly five fields.
                            ' Any other count stores an empty description.
                            If TxtFly.Count = 5 Then
                                Spt.RawDescription = TxtFly(4).Trim
                            Else
                                Spt.RawDescription = ""
                            End If
                            UpdateExtents(Spt.Location)
                            _PntLst.Add(Spt)
                        End If
                    Loop
                    sr.Close()
                End Using
                _ValFil = True
            Case ".CAL"
                Dim csvfil As New List(Of String)
                Using sr As StreamReader = New StreamReader(FilNam, Encoding.Default)
                    Do While sr.Peek() >= 0
                        ' The whole file is buffered first so that a sentinel line can be appended
                        ' after the last real line.
                        csvfil.Add(sr.ReadLine.Trim)
                    Loop
                    sr.Close()
                End Using
                ' A point is committed only when a later line arrives, so without this line the
                ' last group's values would stay in the temporaries and never be added.
                csvfil.Add("DO:END") 'Must Force Final Read
                ' These hold the fields of the point being assembled. They are cleared only when a
                ' point is committed, so values from a group that is never committed carry into
                ' the next group.
                Dim csvfld As String = ""
                Dim csvn00 As String = ""
                Dim csve00 As String = ""
                Dim csvz00 As String = ""
                Dim csvpd1 As String = ""
                Dim csvac0 As String = ""
                Dim csvfe0 As String = ""
                Dim csvfg0 As String = ""
                Dim csvgm0 As String = ""
                ' Lists the codes seen since the last commit. A code that repeats signals that a
                ' new point has begun.
                Dim fldltm As New List(Of String)
                ' These header codes are ignored entirely, and they are compared after
                ' upper-casing.
                Dim MastFld As New List(Of String)(New String() {"DT", "ID", "PR", "VR"})
                For cnt As Integer = 0 To csvfil.Count - 1
                    Dim csvful As String = csvfil(cnt)
                    If csvful.Equals("AC:PR") OrElse csvful.Equals("AC:PD") Then Continue For
                    ' Each line is expected as CODE:VALUE, because csvdat(1) is read without
                    ' checking how many parts the split produced.
                    Dim csvdat As List(Of String) = csvful.Split(":").ToList
                    Dim csvcod As String = csvdat(0)
                    Dim csvend As String = csvdat(1)
                    If Not MastFld.Contains(csvcod.ToUpper) Then
                        ' For example, the lines PN:1, YY:100, XX:200, ZZ:5, PD:TREE, PN:2 commit
                        ' point 1 when the second PN arrives. They do so because PN is already in
                        ' fldltm. Point 2 is then started from that line.
                        If fldltm.Contains(csvcod) OrElse csvend = "END" Then

                            '-> Commit Point Definition...
                            If GenStrings.IsValid(csvn00) AndAlso GenStrings.IsValid(csve00) Then
                                Dim Spt As New SurveyPoint
                                Spt.Point = csvfld.Trim : csvfld = ""
                                Spt.Northing = ToDouble(csvn00) : csvn00 = ""
                                Spt.Easting = ToDouble(csve00) : csve00 = ""
                                Spt.Elevation = ToDouble(csvz00) : csvz00 = ""
                                Spt.RawDescription = csvpd1.Trim : csvpd1 = ""
                                ' Every committed point gets all four keys AC, FE, FG and GM, with
                                ' an empty string for any code its group did not contain.
                                Dim csvxtd As New Dictionary(Of String, String)
                                csvxtd.Add("AC", csvac0) : csvac0 = ""
                                csvxtd.Add("FE", csvfe0) : csvfe0 = ""
                                csvxtd.Add("FG", csvfg0) : csvfg0 = ""
                                csvxtd.Add("GM", csvgm0) : csvgm0 = ""
                                Spt.Extended = csvxtd
                                UpdateExtents(Spt.Location)
                                _PntLst.Add(Spt)
                            End If
                            ' Clearing happens whether or not a point was committed, so the line
                            ' that triggered the commit starts the new group's code list.
                            fldltm.Clear()
                        End If
                        ' Codes are matched case-sensitively. YC and YY both feed northing, and XC
                        ' and XX both feed easting. If both forms appear in one group, the later
                        ' line wins.
                        Select Case csvcod
                            Case "PN" : csvfld = csvdat(1).Trim
                            Case "YC" : csvn00 = csvdat(1).Trim
                            Case "YY" : csvn00 = csvdat(1).Trim
                            Case "XC" : csve00 = csvdat(1).Trim
                            Case "XX" : csve00 = csvdat(1).Trim
                            Case "ZC" : csvz00 = csvdat(1).Trim
                            Case "ZZ" : csvz00 = csvdat(1).Trim
                            Case "DE" : csvpd1 = csvdat(1).Trim
                            Case "PD" : csvpd1 = csvdat(1).Trim
                            Case "AC" : csvac0 = csvdat(1).Trim
                            Case "FE" : csvfe0 = csvdat(1).Trim
                            Case "FG" : csvfg0 = csvdat(1).Trim
                            Case "GM" : csvgm0 = csvdat(1).Trim
                        End Select
                        ' The code is recorded even if the Select above did not use it, so any
                        ' repeated code ends the current group.
                        fldltm.Add(csvcod)
                    End If
                Next
                _ValFil = True
            Case ".CGO"
                Dim Pntnum As Integer
                Dim PntNor As Double
                Dim PntEas As Double
                ' Elevation is a 4-byte Single here, while northing and easting are 8-byte
                ' Doubles. This matches the record layout read below.
                Dim PntElv As Single
                Dim fp As Integer = FreeFile()
                FileOpen(fp, FilNam, OpenMode.Binary)
                Try
                Dim txt As String
                Dim inp As String
                Dim des As String
                Dim cod As String
                Dim flg As String
                ' A file whose first twelve characters differ yields no points, but IsValid is
                ' still set after the Try block.
                txt = InputString(fp, 12)
                If txt = "CTCOGO 1.00D" Then
                    Seek(fp, 28)
                    inp = InputString(fp, 10)
                    Seek(fp, 83)
                    flg = InputString(fp, 5)
                    cod = InputString(fp, 10)
                    ' Seek positions are 1-based. Each record is 41 bytes: an Integer (4), two
                    ' Doubles (16), a Single (4), 16 description characters and 1 flag character.
                    Seek(fp, 411)
                    Do
                        FileGet(fp, Pntnum)
                        FileGet(fp, PntNor)
                        FileGet(fp, PntEas)
                        FileGet(fp, PntElv)
                        des = InputString(fp, 16)
                        flg = InputString(fp, 1)
                        ' Records whose northing or easting is at or below -9999999999999.0 are
                        ' skipped. They are still read, so the file position keeps advancing.
                        If PntNor > -9999999999999.0 And PntEas > -9999999999999.0 Then
                            Dim cpn As New SurveyPoint
                            ' The integer point number is turned into plain text with no padding.
                            ' For example, 42 becomes "42".
                            cpn.Point = Format(Pntnum, "0")
                            cpn.Northing = PntNor
                            cpn.Easting = PntEas
                            cpn.Elevation = PntElv
                            cpn.RawDescription = des.Trim
                            UpdateExtents(cpn.Location)
                            _PntLst.Add(cpn)
                        End If
                    Loop Until Seek(fp) >= LOF(fp)
                End If
                Finally
                FileClose(fp)
                End Try
                _ValFil = True
            Case ".CGX"
                ' The fixed temp name is shared with the .MDB and .ZAK branches. The copy
                ' overwrites one left behind by a read that failed.
                Dim TmpMdb As String = Path.GetTempPath & "tempfile.mdb"
                File.Copy(FilNam, TmpMdb, True)
                EchoString(ActEdt(), "DS> Reading Point Table ...", False)
                ' The COORDS table is read from the temporary copy, not the source file. Its Name,
                ' North, East and Elev values are converted to the SurveyPoint property types by
                ' late binding.
                Dim dt As DataTable = DbGetDataTable(TmpMdb, "COORDS")
                EchoString(ActEdt(), "DS> Reading Point Table ... Done.", True)
                If dt.Rows.Count > 0 Then
                    For cnt As Integer = 0 To dt.Rows.Count - 1
                        Dim cpn As New SurveyPoint
                        cpn.Point = dt.Rows(cnt).Item("Name")
                        cpn.Northing = dt.Rows(cnt).Item("North")
                        cpn.Easting = dt.Rows(cnt).Item("East")
                        cpn.Elevation = dt.Rows(cnt).Item("Elev")
                        ' A null description leaves RawDescription at the SurveyPoint default
                        ' instead of failing the conversion.
                        If Not IsDBNull(dt.Rows(cnt).Item("Desc")) Then cpn.RawDescription = dt.Rows(cnt).Item("Desc")
                        UpdateExtents(cpn.Location)
                        _PntLst.Add(cpn)
                    Next
                End If
                ' The temporary copy is deleted only when the read above completes without an
                ' exception.
                File.Delete(TmpMdb)
                _ValFil = True
            Case ".CR5"
                Dim ReadRec As Integer = 0
                Dim CrdHdr As TripodDataHeader = Nothing
                Dim CrdRcd As TripodDataRecord = Nothing
                Dim fp As Integer = FreeFile()
                FileOpen(fp, FilNam, OpenMode.Binary)
                Try
                ' The header is read from the start of the file. It is 38 bytes: 10 + 20 fixed
                ' characters and two 4-byte Integers.
                FileGet(fp, CrdHdr)
                ' Each record is 45 bytes (4 + 8 + 8 + 8 + 17). For example, a 173-byte file gives
                ' Int(135 / 45) = 3 records. A partial trailing record is dropped by Int.
                ReadRec = Int((LOF(fp) - 38) / 45)
                For cnt As Integer = 0 To ReadRec - 1
                    FileGet(fp, CrdRcd)
                    ' A point number of -1 marks an empty slot, and the slot is skipped.
                    If CrdRcd.Pnt <> -1 Then
                        Dim cpn As New SurveyPoint
                        cpn.Point = Format(CrdRcd.Pnt, "0")
                        cpn.Northing = CrdRcd.Nor
                        cpn.Easting = CrdRcd.Eas
                        cpn.Elevation = CrdRcd.Elv
                        cpn.RawDescription = StripTerminator(CrdRcd.Des).Trim
                        UpdateExtents(cpn.Location)
                        _PntLst.Add(cpn)
                    End If
                Next
                Finally
                FileClose(fp)
                End Try
                _ValFil = True
            Case ".CRD"
                ' This stays True for the first two layouts and is cleared only by the third. It
                ' decides whether the .vtt sidecar is read after the file is closed.
                Dim IsAlpha As Boolean = True
                Dim fp As Integer = FreeFile()
                Dim TstNbr As Integer
                Dim RcdNbr As Integer
                Dim NewCrd As Integer
                Dim CrdHdr As SurvCADDAlphaHeader = Nothing
                Dim CrdRcd As SurvCADDAlphaRecord = Nothing
                FileOpen(fp, FilNam, OpenMode.Binary)
                Try
                TstNbr = LOF(fp)
                ' Len of the header structure counts its fixed strings, giving 8 + 3 × 32 = 104
                ' bytes. A file no larger than that yields no points.
                If TstNbr > Len(CrdHdr) Then
                    Seek(fp, 1)
                    FileGet(fp, CrdHdr)
                    RcdNbr = TstNbr - Len(CrdHdr)
                    Dim FilFmt As String = StripTerminator(CrdHdr.FilFmt)
                    ' The first layout is chosen when the bytes after the header divide into whole
                    ' 66-byte records (3 × 8 + 32 + 10) and the format text matches. For example,
                    ' 104 + 660 bytes gives 10 records.
                    If RcdNbr Mod 66 = 0 And Left(FilFmt, 14) = "New CRD Format" Then
                        NewCrd = RcdNbr / 66
                        For cnt As Integer = 0 To NewCrd - 1
                            FileGet(fp, CrdRcd)
                            Dim cpn As New SurveyPoint
                            cpn.Point = StripTerminator(CrdRcd.Id)
                            cpn.Northing = CrdRcd.Nor
                            cpn.Easting = CrdRcd.Eas
                            cpn.Elevation = CrdRcd.Elv
                            cpn.RawDescription = StripTerminator(CrdRcd.Des).Trim
                            UpdateExtents(cpn.Location)
                            _PntLst.Add(cpn)
                        Next
                    Else
                        Dim FmtNbr As Integer
                        Seek(fp, 1)
                        ' The first four bytes are read again as an Integer. The value 97 selects
                        ' the third layout, and any other value selects the numbered 56-byte
                        ' layout.
                        FileGet(fp, FmtNbr)
                        If FmtNbr <> 97 Then '-> Pre Rel 7 Format
                            Dim CrdNum As SurvCADDNumRecord = Nothing
                            Seek(fp, 1)
                            FileGet(fp, CrdNum)
                            ' Records are 56 bytes (3 × 8 + 32), and the first record slot has
                            ' already been consumed as a header. For example, a 560-byte file
                            ' gives 560 / 56 - 1 = 9 records. A Double result is rounded when it
                            ' is assigned to the Integer.
                            NewCrd = ((TstNbr / Len(CrdNum)) - 1)
                            For cnt As Integer = 0 To NewCrd - 1
                                FileGet(fp, CrdNum)
                                ' Records that are all zero are skipped, but point numbers come
                                ' from the slot index. For example, if slot 3 is empty the points
                                ' run 1, 2, 4.
                                If CrdNum.Nor = 0 And CrdNum.Eas = 0 And CrdNum.Elv = 0 Then Continue For
                                Dim cpn As New SurveyPoint
                                cpn.Point = Format(cnt + 1, "0")
                                cpn.Northing = CrdNum.Nor
                                cpn.Easting = CrdNum.Eas
                                cpn.Elevation = CrdNum.Elv
                                cpn.RawDescription = StripTerminator(CrdNum.Des).Trim
                                UpdateExtents(cpn.Location)
                                _PntLst.Add(cpn)
                            Next
                        Else '-> Abnormal Format
                            Dim Dta0 As Integer
                            Dim Dta1 As Short
                            Dim Last As Short
                            Dim Dta2 As Integer
                            Dim Reclen, Recpos As Integer
                            Dim Recptr As Short
                            Dim ptnum As String
                            Dim Ptnor As Double
                            Dim Pteas As Double
                            Dim Ptelv As Double
                            Dim PtDes As String
                            IsAlpha = False
                            ' The header is read in order as an Integer, two Shorts, five
                            ' Integers, Reclen, Recpos and another Integer. Only Dta1 and Reclen
                            ' feed the position arithmetic below.
                            Seek(fp, 1)
                            FileGet(fp, Dta0) '96
                            FileGet(fp, Dta1) '14
                            FileGet(fp, Last) '6
                            FileGet(fp, Dta2) '0
                            FileGet(fp, Dta2) '0
                            FileGet(fp, Dta2) '0
                            FileGet(fp, Dta2) '0
                            FileGet(fp, Dta2) '0
                            FileGet(fp, Reclen) '58
                            FileGet(fp, Recpos) '30
                            FileGet(fp, Dta2) '0
                            ptnum = ""
                            ' Scans one byte at a time for the two-character marker. After each
                            ' two-character read it seeks back to one past the start, so
                            ' overlapping pairs are checked. Recptr ends one past the marker's
                            ' first byte.
                            Do While ptnum <> "XX"
                                Recptr = Seek(fp)
                                ptnum = InputString(fp, 2)
                                Recptr += 1 : Seek(fp, Recptr)
                            Loop
                            ' Worked example: with the marker at position 100, Dta1 = 60 and
                            ' Reclen = 1000, Recptr becomes 158. NewCrd is then 842 / 60, rounded
                            ' to 14, and Last is 1000 - 840 + 2 = 162.
                            Recptr = Recptr + (Dta1 - 2) - 1
                            NewCrd = (Reclen - Recptr) / Dta1
                            Last = Reclen - (NewCrd * Dta1) + 2
                            Seek(fp, Last)
                            Dim ctr As Integer = 0
                            Dim Dun As Boolean = False
                            Do While Not Dun
                                ' The 7-character point id is read first. If it equals the filler
                                ' sentinel, reading stops before any coordinates are taken.
                                ptnum = InputString(fp, 7).Trim
                                If ptnum = "ÿÿÿÿÿÿÿ" Then
                                    Dun = True
                                Else
                                    FileGet(fp, Ptnor)
                                    FileGet(fp, Pteas)
                                    ' Elevations below -9999 are stored as 0.
                                    FileGet(fp, Ptelv) : Ptelv = IIf(Ptelv < -9999, 0, Ptelv)
                                    ' The description width is Dta1 - 31, so each record spans 7 +
                                    ' 24 + (Dta1 - 31) = Dta1 bytes.
                                    PtDes = InputString(fp, Dta1 - 31).Trim
                                    ctr += 1
                                    Dim cpn As New SurveyPoint
                                    cpn.Point = ptnum
                                    cpn.Northing = Ptnor
                                    cpn.Easting = Pteas
                                    cpn.Elevation = Ptelv
                                    cpn.RawDescription = PtDes.Trim
                                    UpdateExtents(cpn.Location)
                                    _PntLst.Add(cpn)
                                    ' Reading also stops after NewCrd records, even if the
                                    ' sentinel never appears.
                                    If ctr = NewCrd Then Dun = True
                                End If
                            Loop
                        End If
                    End If
                End If
                Finally
                FileClose(fp)
                End Try
                If IsAlpha Then
                    ' The sidecar is looked up at the same path with a .vtt extension. A missing
                    ' sidecar is ignored.
                    Dim vtt As String = Path.ChangeExtension(FilNam, ".vtt")
                    If File.Exists(vtt) Then
                        Using sr As StreamReader = New StreamReader(vtt, Encoding.Default)
                            Dim ft1 As String = ""
                            Dim pnt As String = ""
                            Dim dic As New Dictionary(Of String, String)
                            Do While sr.Peek() >= 0
                                Dim vtting As String = sr.ReadLine
                                ' A PT_ID: line starts a new block. The attribute lines collected
                                ' since the previous PT_ID: line are attached to that earlier
                                ' point first.
                                If vtting.StartsWith("PT_ID:") Then
                                    vtting = StripDouble(vtting)
                                    If pnt.Length > 0 Then
                                        ' Blocks whose id starts with RANGEPTS are discarded
                                        ' rather than attached.
                                        If pnt.StartsWith("RANGEPTS") Then
                                            dic.Clear()
                                        Else
                                            ' The block is matched to a loaded point by id. An id
                                            ' with no match is dropped silently, and a copy is
                                            ' stored so that dic.Clear does not empty the point's
                                            ' data.
                                            Dim loc As Integer = PointList.IndexOf(_PntLst, pnt)
                                            If loc > -1 Then
                                                _PntLst(loc).Extended = New Dictionary(Of String, String)(dic)
                                            End If
                                            dic.Clear()
                                        End If
                                    End If
                                    pnt = SplitFirst(vtting, "")
                                    ' Removes the first six characters, which is the length of the
                                    ' PT_ID: prefix.
                                    pnt = pnt.Substring(6)
                                    ' The feature name is the last colon-separated segment of the
                                    ' line's last piece, upper-cased, with ".GIS" removed.
                                    ft1 = SplitLast(SplitLast(vtting, ""), ":")
                                    ft1 = ft1.ToUpper.Replace(".GIS", "")
                                Else
                                    ' The line is split at its first comma only, so the value
                                    ' keeps any later commas.
                                    Dim tok As Integer = vtting.IndexOf(",")
                                    Dim itm As String = vtting.Substring(0, tok)
                                    Dim vlu As String = vtting.Substring(tok + 1)
                                    ' A leading feature prefix is removed case-insensitively. For
                                    ' example, with feature ROAD the item "road_WIDTH" becomes
                                    ' "WIDTH".
                                    If itm.ToUpper.StartsWith(ft1.ToUpper & "_") Then itm = itm.Substring(ft1.Length + 1)
                                    Dim prf As String = "VTT-" & ft1
                                    ' Keys take the form VTT-feature|item, for example
                                    ' "VTT-ROAD|WIDTH".
                                    Dim fld As String = prf & "|" & itm
                                    ' Dictionary.Add throws if the same item appears twice within
                                    ' one block.
                                    dic.Add(fld, vlu)
                                End If
                            Loop
                            ' The final block is attached here because no later PT_ID: line
                            ' triggers it.
                            If pnt.Length > 0 Then
                                Dim loc As Integer = PointList.IndexOf(_PntLst, pnt)
                                If loc > -1 Then
                                    _PntLst(loc).Extended = New Dictionary(Of String, String)(dic)
                                End If
                                dic.Clear()
                            End If
                            sr.Close()
                        End Using
                    End If
                End If
                _ValFil = True
            Case ".CRDB"
                Dim tblnam As String = "Coordinates"
                Dim datset As DataSet = GetSqlDataSet(FilNam)
                ' IsValid is set only when the Coordinates table exists. A file without it leaves
                ' the flag unchanged.
                If datset.Tables.Contains(tblnam) Then
                    Dim datbl As DataTable = datset.Tables(tblnam)
                    For Each dr As DataRow In datbl.Rows
                        Dim cpn As New SurveyPoint
                        cpn.Point = dr("P")
                        cpn.Northing = dr("N")
                        cpn.Easting = dr("E")
                        ' Elevation is copied only when it is above -32767.0. Otherwise the
                        ' SurveyPoint default elevation is kept.
                        If dr("Z") > -32767.0 Then
                            cpn.Elevation = dr("Z")
                        End If
                        ' Unlike the database branches below, D has no DBNull check before
                        ' assignment.
                        cpn.RawDescription = dr("D")
                        UpdateExtents(cpn.Location)
                        _PntLst.Add(cpn)
                    Next
                    _ValFil = True
                End If
            Case ".DAT"
                Using sr As StreamReader = New StreamReader(FilNam, Encoding.Default)
                    Do While sr.Peek() >= 0
                        Dim csvful As String = sr.ReadLine.Trim
                        If GenStrings.IsValid(csvful) Then
                            ' The field order is point, easting, northing, elevation, description,
                            ' with easting before northing. Five fields are read on every
                            ' non-blank line.
                            Dim csvdat As List(Of String) = csvful.Split(",").ToList
                            Dim cpn As New SurveyPoint
                            cpn.Point = csvdat(0).Trim
                            cpn.Easting = ToDouble(csvdat(1).Trim)
                            cpn.Northing = ToDouble(csvdat(2).Trim)
                            cpn.Elevation = ToDouble(csvdat(3).Trim)
                            cpn.RawDescription = csvdat(4).Trim
                            UpdateExtents(cpn.Location)
                            _PntLst.Add(cpn)
                        End If
                    Loop
                    sr.Close()
                End Using
                _ValFil = True
            Case ".GSI"
                Dim tot As String = ""
                Dim tgt As New List(Of String)
                Dim gsifil As New List(Of String)(File.ReadAllLines(FilNam))
                ' Word width is 24 characters when the first line starts with "*", and 16
                ' otherwise.
                Dim sub1 As Integer = IIf(gsifil(0).StartsWith("*"), 24, 16)
                For Each gsiful As String In gsifil
                    ' Asterisks are removed and lines are concatenated into groups. A new group
                    ' starts at each line beginning with "11", so the lines "11...", "81...",
                    ' "11..." form two groups.
                    gsiful = gsiful.Replace("*", "")
                    If gsiful.StartsWith("11") Then
                        If GenStrings.IsValid(tot) Then tgt.Add(tot)
                        tot = ""
                    End If
                    tot &= gsiful
                Next
                ' The last group is added here because no following "11" line closes it.
                If GenStrings.IsValid(tot) Then tgt.Add(tot)
                For Each gsigrp As String In tgt
                    Dim Spt As New SurveyPoint
                    ' NaN marks coordinates not yet seen, so a group lacking either northing or
                    ' easting can be rejected below.
                    Spt.Northing = Double.NaN
                    Spt.Easting = Double.NaN
                    ' SplitLength cuts the group into words of the width chosen above.
                    Dim chks As List(Of String) = SplitLength(gsigrp, sub1, True)
                    For Each chkpts As String In chks
                        chkpts = chkpts.Trim
                        If GenStrings.IsValid(chkpts) Then
                            ' The first two characters are the word code. The data starts at the
                            ' ninth character, with leading zeros removed.
                            Dim cod As String = chkpts.Substring(0, 2)
                            Dim dat As String = chkpts.Substring(8).TrimStart("0"c)
                            Select Case cod
                                Case "11" : Spt.Point = dat
                                ' Codes that sort as strings between 41 and 49, or between 71 and
                                ' 79, are appended to the description, separated by spaces.
                                Case "41" To "49", "71" To "79" : Spt.RawDescription &= IIf(Spt.RawDescription.Length > 0, " ", "") & dat.Trim
                                Case "81", "84"
                                    ' The last three digits are decimals. For example, data
                                    ' "1234567" becomes "1234.567" and then the Double 1234.567.
                                    Dim n1 As String = dat.Substring(0, dat.Length - 3)
                                    Dim n2 As String = dat.Substring(dat.Length - 3)
                                    Spt.Easting = n1 & "." & n2
                                Case "82", "85"
                                    Dim n1 As String = dat.Substring(0, dat.Length - 3)
                                    Dim n2 As String = dat.Substring(dat.Length - 3)
                                    Spt.Northing = n1 & "." & n2
                                Case "83", "86"
                                    ' Elevation uses two implied decimals. For example, "10250"
                                    ' becomes 102.50.
                                    Dim n1 As String = dat.Substring(0, dat.Length - 2)
                                    Dim n2 As String = dat.Substring(dat.Length - 2)
                                    Spt.Elevation = n1 & "." & n2
                            End Select
                        End If
                    Next
                    ' A group is kept only with a valid point id and both northing and easting
                    ' set. Elevation may be missing.
                    If GenStrings.IsValid(Spt.Point) Then
                        Spt.RawDescription = Spt.RawDescription.Trim
                        ' This is the only Import branch that sets FullDescription.
                        Spt.FullDescription = Spt.RawDescription
                        If Not Double.IsNaN(Spt.Northing) AndAlso Not Double.IsNaN(Spt.Easting) Then
                            UpdateExtents(Spt.Location)
                            _PntLst.Add(Spt)
                        End If
                    End If
                Next
                _ValFil = True
            Case ".JXL"
                Dim xmlFil As XmlDocument = New XmlDocument
                ' With no resolver, Load does not fetch external DTDs or entities referenced by
                ' the file.
                xmlFil.XmlResolver = Nothing
                xmlFil.Load(FilNam)
                If xmlFil IsNot Nothing Then
                    ' Collects every PointRecord element at any depth in the document.
                    Dim xmlPnts As XmlNodeList = xmlFil.GetElementsByTagName("PointRecord")
                    For Each Pnts As XmlNode In xmlPnts
                        Dim spt As New SurveyPoint
                        For Each Pfld As XmlNode In Pnts
                            Select Case Pfld.LocalName
                                Case "Name" : spt.Point = Pfld.InnerText
                                ' Either child supplies all three coordinates, and a later one
                                ' overwrites an earlier one. Val returns 0 for text that does not
                                ' start with a number.
                                Case "Grid", "ComputedGrid"
                                    spt.Northing = Val(Pfld.SelectSingleNode("North").InnerText)
                                    spt.Easting = Val(Pfld.SelectSingleNode("East").InnerText)
                                    spt.Elevation = Val(Pfld.SelectSingleNode("Elevation").InnerText)
                                Case "Code" : spt.RawDescription = Pfld.InnerText
                            End Select
                        Next
                        ' Each PointRecord is added even if it had no Grid or ComputedGrid child.
                        UpdateExtents(spt.Location)
                        _PntLst.Add(spt)
                    Next
                End If
                _ValFil = True
            Case ".LUP"
                Dim TxtStr, VerNbr As String
                Dim Cl2Num, Cl2Lyr, NamLen, GrpPtr As Short
                Dim DscStr As String
                Dim StnInc As Short
                Dim StnPt0, StnPt1 As Short
                Dim FpnLen, CodLen, LinLen As Short
                Dim PntNam As String
                Dim PntNor, PntEas As Double
                Dim PntNo2 As Single
                Dim PrjNor, PrjEas, PrjElv As Single
                ' A BinaryReader built without an encoding decodes characters as UTF-8, so
                ' ReadChars counts match byte counts only for single-byte text.
                Using br As BinaryReader = New BinaryReader(File.Open(FilNam, FileMode.Open, FileAccess.Read))
                    TxtStr = New String(br.ReadChars(10))
                    VerNbr = New String(br.ReadChars(6))
                    ' Only version "3.0" is parsed. Any other version yields no points, yet
                    ' IsValid is still set.
                    If VerNbr.Trim = "3.0" Then
                        Cl2Num = br.ReadInt16
                        DscStr = New String(br.ReadChars(40))
                        ' These 46 header bytes are skipped.
                        br.ReadBytes(46)
                        Cl2Lyr = br.ReadInt16
                        ' Skips one 20-byte entry per layer.
                        For idx As Int16 = 0 To Cl2Lyr - 1
                            br.ReadBytes(20)
                        Next
                        NamLen = br.ReadInt16
                        GrpPtr = br.ReadInt16
                        ' Skips one 18-byte entry per group.
                        For idx As Integer = 0 To GrpPtr - 1
                            br.ReadBytes(18)
                        Next
                        ' Each record has 83 bytes of fixed fields followed by an Int16 length and
                        ' that many description characters. The fields must be read in exactly
                        ' this order to stay aligned.
                        For idx As Short = 1 To Cl2Num
                            TxtStr = New String(br.ReadChars(8)) '-> TYPCOD
                            StnInc = br.ReadInt16 '-> STNINC
                            PntNam = New String(br.ReadChars(8)) '-> STNPTID
                            PntNor = br.ReadDouble '-> STNNOR
                            PntEas = br.ReadDouble '-> STNEAS
                            PntNo2 = br.ReadSingle '-> STNELV
                            StnPt0 = br.ReadInt16 '-> STNPT0
                            StnPt1 = br.ReadInt16 '-> STNPT1
                            FpnLen = br.ReadInt16
                            LinLen = br.ReadInt16
                            CodLen = br.ReadInt16 '-> CODLEN
                            TxtStr = New String(br.ReadChars(8)) '-> STNCOD
                            TxtStr = New String(br.ReadChars(1)) '-> STNFT
                            TxtStr = New String(br.ReadChars(7)) '-> STNLI
                            TxtStr = New String(br.ReadChars(7)) '-> STNARC
                            PrjNor = br.ReadSingle '-> PNORTH
                            PrjEas = br.ReadSingle '-> PEAST
                            PrjElv = br.ReadSingle '-> PELEV
                            DscStr = New String(br.ReadChars(br.ReadInt16))
                            Dim cpn As New SurveyPoint
                            ' The 8-character name is stored as read, including any padding, while
                            ' the description is trimmed.
                            cpn.Point = PntNam
                            cpn.Northing = PntNor
                            cpn.Easting = PntEas
                            cpn.Elevation = PntNo2
                            cpn.RawDescription = DscStr.Trim
                            UpdateExtents(cpn.Location)
                            _PntLst.Add(cpn)
                        Next
                    End If
                    br.Close()
                End Using
                _ValFil = True
            Case ".MDB"
                Dim TmpMdb As String = Path.GetTempPath & "tempfile.mdb"
                File.Copy(FilNam, TmpMdb, True)
                EchoString(ActEdt(), "DS> Reading Point Table ...", False)
                ' Reads the POINTS table through the same copy-then-read steps as the .CGX branch,
                ' using columns PNO, NTH, EST, ELV and DSC.
                Dim dt As DataTable = DbGetDataTable(TmpMdb, "POINTS")
                EchoString(ActEdt(), "DS> Reading Point Table ... Done.", True)
                If dt.Rows.Count > 0 Then
                    For cnt As Integer = 0 To dt.Rows.Count - 1
                        Dim cpn As New SurveyPoint
                        cpn.Point = dt.Rows(cnt).Item("PNO")
                        cpn.Northing = dt.Rows(cnt).Item("NTH")
                        cpn.Easting = dt.Rows(cnt).Item("EST")
                        cpn.Elevation = dt.Rows(cnt).Item("ELV")
                        If Not IsDBNull(dt.Rows(cnt).Item("DSC")) Then cpn.RawDescription = dt.Rows(cnt).Item("DSC")
                        UpdateExtents(cpn.Location)
                        _PntLst.Add(cpn)
                    Next
                End If
                File.Delete(TmpMdb)
                _ValFil = True
            Case ".PRO"
                Dim prong As String
                Using sr As StreamReader = New StreamReader(FilNam, Encoding.Default)
                    Do While sr.Peek() >= 0
                        prong = sr.ReadLine.Trim
                        ' Only lines starting with STORE, in any case, become points. Every other
                        ' line is ignored.
                        If prong.ToUpper.StartsWith("STORE") Then
                            Dim prolist As List(Of String) = New List(Of String)(prong.Split(","))
                            Dim prorcd As SurveyPoint = New SurveyPoint()
                            ' Substring(5) drops the word STORE. For example, "STORE   12" gives
                            ' point "12".
                            prorcd.Point = prolist(0).Trim.Substring(5).Trim
                            prorcd.Northing = prolist(1).Trim
                            prorcd.Easting = prolist(2).Trim
                            ' The last field holds the elevation before "*" and the description
                            ' after it. For example, "55.2 *TREE" gives elevation 55.2 and
                            ' description "TREE".
                            prorcd.Elevation = SplitFirst(prolist(3).Trim, "*")
                            prorcd.RawDescription = SplitLast(prolist(3).Trim, "*")
                            UpdateExtents(prorcd.Location)
                            _PntLst.Add(prorcd)
                        End If
                    Loop
                    sr.Close()
                End Using
                _ValFil = True
            Case ".TDS"
                Dim fp As Integer = FreeFile()
                FileOpen(fp, FilNam, OpenMode.Binary)
                Try
                Dim txt As String
                txt = InputString(fp, 25)
                ' A file whose first 25 characters differ yields no points, but IsValid is still
                ' set.
                If txt = "TDS Construction Job File" Then
                    ' Records are 152 bytes: 35 id characters, 50 comment characters, three 8-byte
                    ' Doubles and 43 more characters. For example, a length of 3299 + 304 gives
                    ' (303 \ 152) + 1 = 2.
                    Dim Nrcds As Integer = ((LOF(fp) - 3300) \ 152) + 1
                    If Nrcds > 0 Then
                        Seek(fp, 3300)
                        For idx As Integer = 0 To Nrcds - 1
                            Dim pt1 As String = InputString(fp, 35)
                            Dim pt2 As String = InputString(fp, 50)
                            Dim csvn00 As Double
                            Dim csve00 As Double
                            Dim csvz00 As Double
                            FileGet(fp, csvn00)
                            FileGet(fp, csve00)
                            FileGet(fp, csvz00)
                            Dim por As String = InputString(fp, 43)
                            ' Null padding is removed before trimming.
                            Dim pnt As String = pt1.Replace(vbNullChar, "")
                            Dim cms As String = pt2.Replace(vbNullChar, "")
                            Dim Spt As New SurveyPoint()
                            Spt.Point = pnt.Trim
                            Spt.Northing = csvn00
                            Spt.Easting = csve00
                            Spt.Elevation = csvz00
                            Spt.RawDescription = cms.Trim
                            UpdateExtents(Spt.Location)
                            _PntLst.Add(Spt)
                        Next
                    End If
                End If
                Finally
                FileClose(fp)
                End Try
                _ValFil = True
            Case ".XLSX"
                Dim datset As DataSet = New DataSet()
                LoadXLSx(datset, FilNam)
                ' Only the first table of the workbook is examined.
                If datset.Tables.Count > 0 Then
                    Dim pc As String = ""
                    Dim nc As String = ""
                    Dim ec As String = ""
                    Dim zc As String = ""
                    Dim dtbl As DataTable = datset.Tables(0)
                    ' Columns are detected by name prefix, and the last match wins. Any column
                    ' starting with P is taken as the point column, so "PNT" followed by "PDESC"
                    ' would pick "PDESC".
                    For Each dc As DataColumn In dtbl.Columns
                        If dc.ColumnName.ToUpper.StartsWith("P") Then pc = dc.ColumnName
                        If dc.ColumnName.ToUpper.StartsWith("NOR") Then nc = dc.ColumnName
                        If dc.ColumnName.ToUpper.StartsWith("EAS") Then ec = dc.ColumnName
                        If dc.ColumnName.ToUpper.StartsWith("ELE") Then zc = dc.ColumnName
                        If dc.ColumnName.ToUpper.Equals("ELV") Then zc = dc.ColumnName
                    Next
                    ' Without both a northing column and an easting column, no rows are read and a
                    ' message is echoed instead.
                    If nc.Length > 0 AndAlso ec.Length > 0 Then
                        EchoString(ActEdt(), "DS> Reading Point Table ...", False)
                        PurgeEmptyRows(dtbl)
                        ' Supplies sequential ids to rows with an empty point cell. For example,
                        ' two such rows get "1" and "2".
                        Dim iptr As UInteger = 1
                        If dtbl.Rows.Count > 0 Then
                            For rcd As Integer = 0 To dtbl.Rows.Count - 1
                                Dim ptexto As String = ""
                                Dim spt As New SurveyPoint
                                For cnt As Integer = 0 To dtbl.Columns.Count - 1
                                    Dim fldtxt As String = ""
                                    ' Null cells become empty text. As a result a null coordinate
                                    ' cell fails IsNumeric and the point keeps its default value.
                                    If Not IsDBNull(dtbl.Rows(rcd).Item(cnt)) Then fldtxt = dtbl.Rows(rcd).Item(cnt)
                                    Dim fldcod As String = dtbl.Columns(cnt).ColumnName
                                    ' Non-numeric coordinate text is ignored. Every column not
                                    ' used for point or coordinates is joined into the description
                                    ' in column order, separated by spaces.
                                    Select Case fldcod
                                        Case pc : spt.Point = fldtxt
                                        Case nc : If IsNumeric(fldtxt) Then spt.Northing = fldtxt
                                        Case ec : If IsNumeric(fldtxt) Then spt.Easting = fldtxt
                                        Case zc : If IsNumeric(fldtxt) Then spt.Elevation = fldtxt
                                        Case Else
                                            ptexto &= IIf(ptexto.Length > 0, " ", "") & dtbl.Rows(rcd).Item(cnt)
                                    End Select
                                Next
                                If spt.Point = "" Then
                                    spt.Point = iptr.ToString()
                                    iptr += 1
                                End If
                                spt.RawDescription = ptexto
                                UpdateExtents(spt.Location)
                                _PntLst.Add(spt)
                            Next
                            ' IsValid is set only when at least one row remained after
                            ' PurgeEmptyRows.
                            _ValFil = True
                        End If
                        EchoString(ActEdt(), "DS> Reading Point Table ... Done.", True)
                    Else
                        EchoString(ActEdt(), "DS> Cannot Find North/East Columns !!!", True)
                    End If
                End If
                datset.Clear()
            Case ".ZAK"
                Dim TmpMdb As String = Path.GetTempPath & "tempfile.mdb"
                File.Copy(FilNam, TmpMdb, True)
                EchoString(ActEdt(), "DS> Reading Point Table ...", False)
                ' Reads the Coordinates table from the temporary copy, using columns P, N, E, Z
                ' and D.
                Dim dt As DataTable = DbGetDataTable(TmpMdb, "Coordinates")
                EchoString(ActEdt(), "DS> Reading Point Table ... Done.", True)
                If dt.Rows.Count > 0 Then
                    For cnt As Integer = 0 To dt.Rows.Count - 1
                        Dim cpn As New SurveyPoint
                        cpn.Point = dt.Rows(cnt).Item("P")
                        cpn.Northing = dt.Rows(cnt).Item("N")
                        cpn.Easting = dt.Rows(cnt).Item("E")
                        cpn.Elevation = dt.Rows(cnt).Item("Z")
                        If Not IsDBNull(dt.Rows(cnt).Item("D")) Then cpn.RawDescription = dt.Rows(cnt).Item("D")
                        UpdateExtents(cpn.Location)
                        _PntLst.Add(cpn)
                    Next
                End If
                File.Delete(TmpMdb)
                _ValFil = True
        End Select
    End Sub

    ''' <summary>
    ''' Returns True after writing a supported extension and False for any other extension, in which
    ''' case no file is touched. Each format writes the whole current point list.
    ''' </summary>
    Public Function Export(ByVal FilNam As String) As Boolean
        Dim stsOk As Boolean = False
        ' This one handle serves the .CR5, .CRD and .PRO branches, which use the older file
        ' functions.
        Dim fp As Integer = FreeFile()

        Select Case Path.GetExtension(FilNam).ToUpper
            Case ".AUF"
                Using sw As New StreamWriter(FilNam, False, Encoding.Default)
                    For Each Spt As SurveyPoint In _PntLst
                        Dim Pnumchrs As List(Of String) = CharList(Spt.Point, True)
                        Dim Pdeschrs As List(Of String) = CharList(Spt.RawDescription, True)
                        ' Commas are removed from descriptions so the line keeps exactly five
                        ' fields, which is the count the .AUF import needs to read a description.
                        sw.WriteLine(String.Format("{0},{1},{2},{3},{4}", Spt.Point, Spt.Northing, Spt.Easting, Spt.Elevation, Spt.RawDescription.Replace(",", "")))
                    Next
                End Using
                stsOk = True
            Case ".CAL"
                Using sw As StreamWriter = New StreamWriter(FilNam, False, Encoding.Default)
                    ' Import skips this heading line.
                    sw.WriteLine("AC:PD")
                    For Each Spt As SurveyPoint In _PntLst
                        ' Each point starts with PN, so on re-import the repeated PN commits the
                        ' previous point. XX and YY map back to easting and northing.
                        sw.WriteLine("PN:" & Spt.Point)
                        sw.WriteLine("XX:" & Spt.Easting)
                        sw.WriteLine("YY:" & Spt.Northing)
                        sw.WriteLine("ZZ:" & Spt.Elevation)
                        sw.WriteLine("PD:" & Spt.RawDescription)
                    Next
                    sw.Close()
                    stsOk = True
                End Using
            Case ".CR5"
                ' Only numeric point ids count toward the first and last numbers written to the
                ' header.
                Dim MinPnt As Integer = Integer.MaxValue
                Dim MaxPnt As Integer = Integer.MinValue
                Dim csvhdr As New TripodDataHeader
                Dim csvrcd As New TripodDataRecord
                For Each Spt As SurveyPoint In _PntLst
                    If IsNumeric(Spt.Point) Then
                        Dim Num As Integer = Spt.Point
                        MinPnt = Math.Min(MinPnt, Num)
                        MaxPnt = Math.Max(MaxPnt, Num)
                    End If
                Next
                ' If the ids do not run consecutively in list order, the first-number field is
                ' written as -1.
                If Not IsSequential(_PntLst) Then MinPnt = -1
                ' Fixed-length fields cut these values to 10 and 20 characters when the structure
                ' is written.
                csvhdr.Fil = Path.GetFileNameWithoutExtension(FilNam)
                csvhdr.Fut = "Created by AlreMex Civil/Survey"
                csvhdr.Fst = MinPnt
                csvhdr.Lst = MaxPnt
                ' Binary mode opens an existing file without truncating it. Deleting first keeps
                ' stale trailing bytes from altering the (LOF - 38) / 45 record count on import.
                If File.Exists(FilNam) Then File.Delete(FilNam)
                FileOpen(fp, FilNam, OpenMode.Binary)
                FilePut(fp, csvhdr)
                For Each Spt As SurveyPoint In _PntLst
                    csvrcd.Pnt = CInt(Spt.Point & StrDup(10, vbNullChar))
                    csvrcd.Nor = Spt.Northing
                    csvrcd.Eas = Spt.Easting
                    csvrcd.Elv = Spt.Elevation
                    ' The null padding fills the 17-character fixed field, and longer descriptions
                    ' are cut to 17. Import strips the terminator again.
                    csvrcd.Des = Spt.RawDescription & StrDup(32, vbNullChar)
                    FilePut(fp, csvrcd)
                Next
                FileClose(fp)
                stsOk = True
            Case ".CRD"
                Dim csvhdr As New SurvCADDAlphaHeader
                Dim csvrcd As New SurvCADDAlphaRecord
                ' Each header string is padded and then cut to its 32-character fixed width.
                csvhdr.DatTim = Format(Now, "MM/dd/yyyy") & StrDup(32, vbNullChar)
                csvhdr.FilDes = "Created by AlreMex Civil/Survey" & StrDup(32, vbNullChar)
                ' This text matches the check in Import, so a re-import takes the 66-byte alpha
                ' layout.
                csvhdr.FilFmt = "New CRD Format" & StrDup(32, vbNullChar)
                csvhdr.Id = 0
                If File.Exists(FilNam) Then File.Delete(FilNam)
                FileOpen(fp, FilNam, OpenMode.Binary)
                FilePut(fp, csvhdr)
                For Each Spt As SurveyPoint In _PntLst
                    ' Point ids longer than 10 characters are truncated by the fixed field.
                    csvrcd.Id = Spt.Point & StrDup(10, vbNullChar)
                    csvrcd.Nor = Spt.Northing
                    csvrcd.Eas = Spt.Easting
                    csvrcd.Elv = Spt.Elevation
                    csvrcd.Des = Spt.RawDescription & StrDup(32, vbNullChar)
                    FilePut(fp, csvrcd)
                Next
                FileClose(fp)
                stsOk = True
            Case ".CRDB"
                Dim SqlDbs As New DataSet
                SqlDbs.DataSetName = Path.GetFileNameWithoutExtension(FilNam)
                SqlDbs.EnforceConstraints = False
                Dim tblsrc As DataTable = SqlDbs.Tables.Add
                ' The table name and P/N/E/Z/D columns match what the .CRDB import looks for.
                tblsrc.TableName = "Coordinates"
                Dim prpfld As DataColumn
                prpfld = tblsrc.Columns.Add("P", GetType(System.String))
                ' Column defaults apply only to values a row does not set. Here every column is
                ' assigned explicitly.
                prpfld.DefaultValue = StrDup(32, " ")
                prpfld = tblsrc.Columns.Add("N", GetType(System.Double))
                prpfld.DefaultValue = 0.0
                prpfld = tblsrc.Columns.Add("E", GetType(System.Double))
                prpfld.DefaultValue = 0.0
                prpfld = tblsrc.Columns.Add("Z", GetType(System.Double))
                prpfld.DefaultValue = 0.0
                prpfld = tblsrc.Columns.Add("D", GetType(System.String))
                prpfld.DefaultValue = StrDup(64, " ")
                prpfld = tblsrc.Columns.Add("LockStatus", GetType(System.Int32))
                prpfld.DefaultValue = 0
                For Each spt As SurveyPoint In _PntLst
                    Dim datrow As DataRow = tblsrc.Rows.Add()
                    datrow("P") = spt.Point
                    datrow("N") = spt.Northing
                    datrow("E") = spt.Easting
                    datrow("Z") = spt.Elevation
                    datrow("D") = spt.RawDescription
                    datrow("LockStatus") = 0
                Next
                PutSqlDataSet(FilNam, SqlDbs)
                stsOk = True
            Case ".CSV", ".TXT"
                Using sw As StreamWriter = New StreamWriter(FilNam, False, Encoding.Default)
                    ' Without extended data, five plain columns are written. With extended data, a
                    ' header line comes first and extra columns follow.
                    If Not PointList.HasExtended(_PntLst) Then
                        For Each Spt As SurveyPoint In _PntLst
                            sw.WriteLine(String.Format("{0},{1},{2},{3},{4}", Spt.Point, Spt.Northing, Spt.Easting, Spt.Elevation, Spt.RawDescription.Replace(",", "")))
                        Next
                    Else
                        ' The order of this list fixes the order of the extra columns on every
                        ' line.
                        Dim ftyps As List(Of String) = PointList.FieldList(_PntLst, False)
                        sw.WriteLine(Joined(ftyps, ","))
                        For Each Spt As SurveyPoint In _PntLst
                            Dim fdatc As String = ""
                            fdatc &= Spt.Point & ","
                            fdatc &= Spt.Northing.ToString & ","
                            fdatc &= Spt.Easting.ToString & ","
                            fdatc &= Spt.Elevation.ToString & ","
                            fdatc &= Spt.RawDescription.Replace(",", "")
                            ' Points without extended data get no trailing columns, so their lines
                            ' are shorter than the others.
                            If Spt.Extended IsNot Nothing Then
                                If Spt.Extended.Count > 0 Then
                                    Dim dict As Dictionary(Of String, String) = Spt.Extended
                                    For Each ftyp As String In ftyps
                                        fdatc &= ","
                                        If dict.ContainsKey(ftyp) Then fdatc &= dict(ftyp).Replace(",", "")
                                    Next
                                End If
                            End If
                            sw.WriteLine(fdatc)
                        Next
                    End If
                    stsOk = True
                End Using
                stsOk = True
            Case ".DBF"
                Dim DbfTab As New DataTable
                DbfTab.Columns.Add("PNT", GetType(System.String))
                DbfTab.Columns.Add("NOR", GetType(System.Double))
                DbfTab.Columns.Add("EAS", GetType(System.Double))
                DbfTab.Columns.Add("ELV", GetType(System.Double))
                DbfTab.Columns.Add("DES", GetType(System.String))
                For Each Spt As SurveyPoint In _PntLst
                    Dim dtr As DataRow = DbfTab.Rows.Add()
                    dtr(0) = Spt.Point
                    dtr(1) = Spt.Northing
                    dtr(2) = Spt.Easting
                    dtr(3) = Spt.Elevation
                    dtr(4) = Spt.RawDescription
                Next
                ' Writes the five-column table through SaveDBF.
                SaveDBF(DbfTab, FilNam)
                DbfTab.Clear()
                stsOk = True
            Case ".DXF"
                Using sw As StreamWriter = New StreamWriter(FilNam, False, Encoding.Default)
                    ' DXF is written as alternating group-code and value lines. The header sets
                    ' point display mode 32 and size 2.0.
                    sw.WriteLine("  0")
                    sw.WriteLine("SECTION")
                    sw.WriteLine("  2")
                    sw.WriteLine("HEADER")
                    sw.WriteLine("  9")
                    sw.WriteLine("$PDMODE")
                    sw.WriteLine(" 70")
                    sw.WriteLine("32")
                    sw.WriteLine("  9")
                    sw.WriteLine("$PDSIZE")
                    sw.WriteLine(" 40")
                    sw.WriteLine("2.0")
                    sw.WriteLine("  0")
                    sw.WriteLine("ENDSEC")
                    sw.WriteLine("  0")
                    sw.WriteLine("SECTION")
                    sw.WriteLine("  2")
                    sw.WriteLine("ENTITIES")
                    ' Each point becomes a POINT entity on layer 0, with easting as X and northing
                    ' as Y. Elevation goes under code 38, while the text entities use code 30.
                    For Each Spt As SurveyPoint In _PntLst
                        sw.WriteLine("  0")
                        sw.WriteLine("POINT")
                        sw.WriteLine("  8")
                        sw.WriteLine("0")
                        sw.WriteLine(" 10")
                        sw.WriteLine(Spt.Easting)
                        sw.WriteLine(" 20")
                        sw.WriteLine(Spt.Northing)
                        sw.WriteLine(" 38")
                        sw.WriteLine(Spt.Elevation)
                        ' The point id is placed 3 units east of the point, and the description 3
                        ' east and 5 south. Both use height 4.0 and are written only when
                        ' non-blank.
                        If Spt.Point.Trim.Length > 0 Then
                            sw.WriteLine("  0")
                            sw.WriteLine("TEXT")
                            sw.WriteLine("  8")
                            sw.WriteLine("0")
                            sw.WriteLine(" 10")
                            sw.WriteLine(Spt.Easting + 3)
                            sw.WriteLine(" 20")
                            sw.WriteLine(Spt.Northing + 0)
                            sw.WriteLine(" 30")
                            sw.WriteLine(Spt.Elevation)
                            sw.WriteLine(" 40")
                            sw.WriteLine("4.0")
                            sw.WriteLine("  1")
                            sw.WriteLine(Spt.Point)
                        End If
                        If Spt.RawDescription.Trim.Length > 0 Then
                            sw.WriteLine("  0")
                            sw.WriteLine("TEXT")
                            sw.WriteLine("  8")
                            sw.WriteLine("0")
                            sw.WriteLine(" 10")
                            sw.WriteLine(Spt.Easting + 3)
                            sw.WriteLine(" 20")
                            sw.WriteLine(Spt.Northing - 5)
                            sw.WriteLine(" 30")
                            sw.WriteLine(Spt.Elevation)
                            sw.WriteLine(" 40")
                            sw.WriteLine("4.0")
                            sw.WriteLine("  1")
                            sw.WriteLine(Spt.RawDescription)
                        End If
                    Next
                    sw.WriteLine("  0")
                    sw.WriteLine("ENDSEC")
                    sw.WriteLine("  0")
                    sw.WriteLine("EOF")
                    sw.Close()
                End Using
                stsOk = True
            Case ".DAT"
                Using sw As StreamWriter = New StreamWriter(FilNam, False, Encoding.Default)
                    For Each Spt As SurveyPoint In _PntLst
                        ' Easting comes before northing, matching the order the .DAT import
                        ' expects.
                        sw.WriteLine(String.Format("{0},{1},{2},{3},{4}", Spt.Point, Spt.Easting, Spt.Northing, Spt.Elevation, Spt.RawDescription.Replace(",", "")))
                    Next
                End Using
                stsOk = True
            Case ".KML"
                ' The whole document is built in memory and written in one call at the end.
                Dim SBx As New Text.StringBuilder(100000)
                SBx.AppendLine("<?xml version='1.0' encoding='UTF-8'?>")
                SBx.AppendLine("<kml xmlns='http://earth.google.com/kml/2.2'>")
                SBx.AppendLine(StrDup(1, vbTab) & "<Document>")
                SBx.AppendLine(StrDup(2, vbTab) & "<name>" & Path.GetFileNameWithoutExtension(FilNam).Replace("&", "-") & "</name>")
                SBx.AppendLine(StrDup(2, vbTab) & "<Style id='s_ylw-pushpin'>")
                SBx.AppendLine(StrDup(3, vbTab) & "<IconStyle>")
                SBx.AppendLine(StrDup(4, vbTab) & "<scale>1.2</scale>")
                SBx.AppendLine(StrDup(4, vbTab) & "<Icon>")
                SBx.AppendLine(StrDup(5, vbTab) & "<href>http://maps.google.com/mapfiles/kml/shapes/placemark_circle.png</href>")
                SBx.AppendLine(StrDup(4, vbTab) & "</Icon>")
                SBx.AppendLine(StrDup(3, vbTab) & "</IconStyle>")
                SBx.AppendLine(StrDup(2, vbTab) & "</Style>")
                SBx.AppendLine(StrDup(2, vbTab) & "<StyleMap id='m_ylw-pushpin'>")
                SBx.AppendLine(StrDup(3, vbTab) & "<Pair>")
                SBx.AppendLine(StrDup(4, vbTab) & "<key>normal</key>")
                SBx.AppendLine(StrDup(4, vbTab) & "<styleUrl>#s_ylw-pushpin</styleUrl>")
                SBx.AppendLine(StrDup(3, vbTab) & "</Pair>")
                SBx.AppendLine(StrDup(3, vbTab) & "<Pair>")
                SBx.AppendLine(StrDup(4, vbTab) & "<key>highlight</key>")
                SBx.AppendLine(StrDup(4, vbTab) & "<styleUrl>#s_ylw-pushpin_hl</styleUrl>")
                SBx.AppendLine(StrDup(3, vbTab) & "</Pair>")
                SBx.AppendLine(StrDup(2, vbTab) & "</StyleMap>")
                SBx.AppendLine(StrDup(2, vbTab) & "<Style id='s_ylw-pushpin_hl'>")
                SBx.AppendLine(StrDup(3, vbTab) & "<IconStyle>")
                SBx.AppendLine(StrDup(4, vbTab) & "<scale>1.2</scale>")
                SBx.AppendLine(StrDup(4, vbTab) & "<Icon>")
                SBx.AppendLine(StrDup(5, vbTab) & "<href>http://maps.google.com/mapfiles/kml/shapes/placemark_circle_highlight.png</href>")
                SBx.AppendLine(StrDup(4, vbTab) & "</Icon>")
                SBx.AppendLine(StrDup(3, vbTab) & "</IconStyle>")
                SBx.AppendLine(StrDup(2, vbTab) & "</Style>")
                For Each Spt As SurveyPoint In _PntLst
                    SBx.AppendLine(StrDup(3, vbTab) & "<Placemark>")
                    ' The name is escaped for XML. The description sits in CDATA, where "&" is
                    ' replaced with "+".
                    SBx.AppendLine(StrDup(4, vbTab) & "<name>" & System.Security.SecurityElement.Escape(Spt.Point) & "</name>")
                    SBx.Append(StrDup(4, vbTab) & "<description><![CDATA[<table>")
                    SBx.Append("<tr><td align='right'>Point:</td><td><b>" & Spt.Point.Replace("&", "+") & "</b></td></tr>")
                    SBx.Append("<tr><td align='right'>Description:</td><td><b>" & Spt.RawDescription.Replace("&", "+") & "</b></td></tr>")
                    ' Location.Y is treated as latitude and Location.X as longitude. A value of 0
                    ' or below shows S or W.
                    SBx.Append("<tr><td align='right'>Latitude:</td><td><b>" & FmtDmsAng(Spt.Location.Y, 2) & IIf(Spt.Location.Y > 0, " N", " S") & "</b></td></tr>")
                    SBx.Append("<tr><td align='right'>Longitude:</td><td><b>" & FmtDmsAng(Spt.Location.X, 2) & IIf(Spt.Location.X > 0, " E", " W") & "</b></td></tr>")
                    SBx.Append("</table>]]></description>" & vbCrLf)
                    SBx.AppendLine(StrDup(4, vbTab) & "<styleUrl>")
                    SBx.AppendLine(StrDup(5, vbTab) & "#m_ylw-pushpin")
                    SBx.AppendLine(StrDup(4, vbTab) & "</styleUrl>")
                    SBx.AppendLine(StrDup(4, vbTab) & "<Point>")
                    SBx.AppendLine(StrDup(5, vbTab) & "<coordinates>")
                    ' Location is written without any coordinate transformation, so the list must
                    ' already hold longitude and latitude for the pin to land correctly.
                    SBx.AppendLine(StrDup(6, vbTab) & SupExtPoint3d.ToStringXY(Spt.Location, ""))
                    SBx.AppendLine(StrDup(5, vbTab) & "</coordinates>")
                    SBx.AppendLine(StrDup(4, vbTab) & "</Point>")
                    SBx.AppendLine(StrDup(3, vbTab) & "</Placemark>")
                Next
                SBx.AppendLine(StrDup(1, vbTab) & "</Document>")
                SBx.AppendLine("</kml>")
                ' UTF-8 without a byte-order mark, matching the encoding named in the XML
                ' declaration.
                Using ftx As StreamWriter = New StreamWriter(FilNam, False, New UTF8Encoding(False))
                    ftx.Write(SBx.ToString)
                    ftx.Close()
                End Using
                stsOk = True
            Case ".PRO"
                Dim Rfmt As String = "0.00000000"
                ' Print writes no line breaks of its own, so each record ends with an explicit
                ' vbCrLf.
                FileOpen(fp, FilNam, OpenMode.Output)
                For Each Spt As SurveyPoint In _PntLst
                    Print(fp, " STORE ")
                    ' Fields are right-aligned, and longer values are cut from the left. For
                    ' example, id "1234567" is written as "234567".
                    Print(fp, Right(Space(6) & Spt.Point.Trim, 6))
                    Print(fp, ",")
                    Print(fp, Right(Space(24) & Format(Spt.Northing, Rfmt), 24))
                    Print(fp, ",")
                    Print(fp, Right(Space(24) & Format(Spt.Easting, Rfmt), 24))
                    Print(fp, ",")
                    Print(fp, Right(Space(15) & Format(Spt.Elevation, Rfmt), 15))
                    Print(fp, " *")
                    Print(fp, Spt.RawDescription.Trim)
                    Print(fp, vbCrLf)
                Next
                FileClose(fp)
                stsOk = True
            Case ".SCR"
                Using sw As StreamWriter = New StreamWriter(FilNam, False, Encoding.Default)
                    ' Each line is fed to the command line, so the blank lines inside the strings
                    ' act as Enter presses that accept defaults.
                    sw.WriteLine("_POINT 0,0,0")
                    sw.WriteLine("_CIRCLE 0,0,0 0.5")
                    sw.WriteLine("-ATTDEF" & vbCrLf & vbCrLf &
                                 "DESC" & vbCrLf &
                                 "DESC" & vbCrLf &
                                 vbCrLf &
                                 "_J _C 0,-2 1 0")
                    sw.WriteLine("-ATTDEF" & vbCrLf & vbCrLf &
                                 "ELEV" & vbCrLf &
                                 "ELEV" & vbCrLf &
                                 vbCrLf &
                                 "1,-0.5 1 0")
                    sw.WriteLine("-ATTDEF" & vbCrLf & vbCrLf &
                                 "POINT" & vbCrLf &
                                 "POINT" & vbCrLf &
                                 vbCrLf &
                                 "_J _C 0,1 1 0")
                    sw.WriteLine("_ZOOM _EXTENTS")
                    ' Defines block SVYPNT with its base at 0,0. The crossing window picks up the
                    ' point, circle and attribute definitions drawn above.
                    sw.WriteLine("-BLOCK" & vbCrLf &
                                 "SVYPNT" & vbCrLf &
                                 "0,0 _C 2,-2 -2,2 ")
                    ' These settings make inserts take attribute values from the following script
                    ' lines instead of a dialog.
                    sw.WriteLine("_ATTREQ 1")
                    sw.WriteLine("_ATTDIA 0")
                    For Each Spt As SurveyPoint In _PntLst
                        ' Inserts at the point's location with scale 1 1 and rotation 0. The three
                        ' lines after it answer the attribute prompts.
                        sw.WriteLine("-INSERT" & vbCrLf &
                                     "SVYPNT" & vbCrLf &
                                     SupExtPoint3d.ToStringXYZ(Spt.Location, "") & vbCrLf &
                                     "1 1 0")
                        sw.WriteLine(Spt.Point)
                        sw.WriteLine(Spt.Elevation.ToString)
                        ' This branch writes FullDescription, while every other export writes
                        ' RawDescription.
                        sw.WriteLine(Spt.FullDescription)
                    Next
                    sw.WriteLine("_ZOOM _EXTENTS _ZOOM 0.95x")
                    sw.Close()
                End Using
                stsOk = True
            Case ".XML"
                Using sw As StreamWriter = New StreamWriter(FilNam, False, New UTF8Encoding(False))
                    sw.WriteLine("<?xml version='1.0'?>")
                    sw.WriteLine("<TableData>")
                    For Each Spt As SurveyPoint In _PntLst
                        sw.WriteLine(StrDup(1, vbTab) & "<PointData>")
                        sw.WriteLine(StrDup(2, vbTab) & "<Name>" & System.Security.SecurityElement.Escape(Spt.Point) & "</Name>")
                        ' Doubles are concatenated with the current culture's formatting, so the
                        ' decimal separator follows the machine's settings.
                        sw.WriteLine(StrDup(2, vbTab) & "<Northing>" & Spt.Northing & "</Northing>")
                        sw.WriteLine(StrDup(2, vbTab) & "<Easting>" & Spt.Easting & "</Easting>")
                        sw.WriteLine(StrDup(2, vbTab) & "<Elevation>" & Spt.Elevation & "</Elevation>")
                        sw.WriteLine(StrDup(2, vbTab) & "<Description>" & System.Security.SecurityElement.Escape(Spt.RawDescription) & "</Description>")
                        sw.WriteLine(StrDup(1, vbTab) & "</PointData>")
                    Next
                    sw.WriteLine("</TableData>")
                    sw.Close()
                    stsOk = True
                End Using
                stsOk = True
            Case ".XLSX"
                Dim WkBooks As New DataSet
                WkBooks.DataSetName = Path.GetFileNameWithoutExtension(FilNam)
                Dim DtCast As DataTable = WkBooks.Tables.Add("Points")
                DtCast.Columns.Add("PNT", GetType(System.String))
                DtCast.Columns.Add("NOR", GetType(System.Double))
                DtCast.Columns.Add("EAS", GetType(System.Double))
                DtCast.Columns.Add("ELV", GetType(System.Double))
                DtCast.Columns.Add("DES", GetType(System.String))
                For Each Spt As SurveyPoint In _PntLst
                    Dim dtr As DataRow = DtCast.Rows.Add()
                    dtr(0) = Spt.Point
                    dtr(1) = Spt.Northing
                    dtr(2) = Spt.Easting
                    dtr(3) = Spt.Elevation
                    dtr(4) = Spt.RawDescription
                Next
                ' Writes the single Points sheet through SaveXLSx.
                SaveXLSx(WkBooks, FilNam, True)
                WkBooks.Clear()
                stsOk = True
        End Select
        ' Stays False when no Case matched the extension.
        Return stsOk
    End Function

    ''' <summary>
    ''' Checks that ids count up by one from the first point's value. For example, "5", "6", "7"
    ''' gives True, while "5", "7" stops at the second point and gives False.
    ''' </summary>
    Private Function IsSequential(ByVal PntLst As List(Of SurveyPoint)) As Boolean
        Dim IsSeq As Boolean = True
        Dim NxtFlt As Integer = GenStrings.ToInteger(PntLst(0).Point)
        For Each Spt As SurveyPoint In PntLst
            Dim CurFlt As Integer = GenStrings.ToInteger(Spt.Point)
            If CurFlt = NxtFlt Then
                NxtFlt += 1
            Else
                IsSeq = False
                Exit For
            End If
        Next
        Return IsSeq
    End Function

    '-> Private Structures

    '-> AutoCAD Survey Point Format (Pre Release 14)
    Private Structure SurvCADDAlphaHeader
        ''' <summary>
        ''' 104 bytes on disk: an 8-byte Double followed by three 32-character fixed strings. The
        ''' .CRD import uses Len of this structure as the header size.
        ''' </summary>
        Dim Id As Double
        <VBFixedString(32)> Dim DatTim As String
        <VBFixedString(32)> Dim FilDes As String
        <VBFixedString(32)> Dim FilFmt As String
    End Structure

    ''' <summary>
    ''' 66 bytes per record (3 × 8 + 32 + 10), the divisor used to recognise the alpha layout.
    ''' </summary>
    Private Structure SurvCADDAlphaRecord
        Dim Nor As Double
        Dim Eas As Double
        Dim Elv As Double
        <VBFixedString(32)> Dim Des As String
        <VBFixedString(10)> Dim Id As String
    End Structure

    ''' <summary>
    ''' 56 bytes per record (3 × 8 + 32), with no id field; point numbers come from record position.
    ''' </summary>
    Private Structure SurvCADDNumRecord
        Dim Nor As Double
        Dim Eas As Double
        Dim Elv As Double
        <VBFixedString(32)> Dim Des As String
    End Structure

    ''' <summary>
    ''' 38 bytes in total. On disk Lst precedes Fst, so field order here must not change.
    ''' </summary>
    Private Structure TripodDataHeader
        <VBFixedString(10)> Dim Fil As String
        <VBFixedString(20)> Dim Fut As String
        Dim Lst As Integer
        Dim Fst As Integer
    End Structure

    ''' <summary>
    ''' 45 bytes per record (4 + 3 × 8 + 17), the divisor in the .CR5 record count.
    ''' </summary>
    Private Structure TripodDataRecord
        Dim Pnt As Integer
        Dim Nor As Double
        Dim Eas As Double
        Dim Elv As Double
        <VBFixedString(17)> Dim Des As String
    End Structure

    ''' <summary>
    ''' Widens the six running bounds with one point, taking X as easting, Y as northing and Z as
    ''' elevation. The sentinel initial values let the first point set both minimum and maximum.
    ''' </summary>
    Private Sub UpdateExtents(ByVal AddPnt As Autodesk.AutoCAD.Geometry.Point3d)
        _MinNor = Math.Min(_MinNor, AddPnt.Y)
        _MaxNor = Math.Max(_MaxNor, AddPnt.Y)
        _MinEas = Math.Min(_MinEas, AddPnt.X)
        _MaxEas = Math.Max(_MaxEas, AddPnt.X)
        _MinElv = Math.Min(_MinElv, AddPnt.Z)
        _MaxElv = Math.Max(_MaxElv, AddPnt.Z)
    End Sub

    '-> Private Fields
    Private _CreNam As String = ""
    Private _DesStr As String = ""
    Private _PrjCod As String = ""
    Private _DatTim As System.DateTime = Now
    Private _PntLst As List(Of SurveyPoint) = New List(Of SurveyPoint)
    Private _ValFil As Boolean = False
    Private _HorUni As Integer = 0
    ''' <summary>
    ''' Minimums start at Double.MaxValue and maximums at Double.MinValue, so any real coordinate
    ''' replaces them.
    ''' </summary>
    Private _MinEas As Double = Double.MaxValue
    Private _MinNor As Double = Double.MaxValue
    Private _MinElv As Double = Double.MaxValue
    Private _MaxEas As Double = Double.MinValue
    Private _MaxNor As Double = Double.MinValue
    Private _MaxElv As Double = Double.MinValue

End Class
