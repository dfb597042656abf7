' Imports map, GIS and survey files of many formats by turning their geometry into drawing
' entities (points, lines, arcs, 2D and 3D polylines, faces, text and raster images). These
' entities are appended to the shared _EntLst and are not added to a database here. Import picks a
' reader from the upper-cased file extension. Each reader parses its format, puts entities on
' _CurLay or on layers it creates, and stores per-feature attributes as extended data under the
' DSMW_XDATA application name, for some formats only when _ExtDat is set. Readers that parse a
' format set _ValMap, which decides whether the closing message shows the elapsed time or an
' error. The .TAB reader converts its file to MIF with an external tool and calls Import again on
' the result, and the .MIF reader pairs rows of a companion .mid file with _EntLst entries by
' position.
Imports System.IO
Imports System.IO.Compression
Imports System.Text
Imports System.Xml
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports DotNetSupp

Partial Public Class MapFile

    ''' <summary>
    ''' Chooses one reader by comparing the extension upper-cased, so .shp and .SHP behave alike; an
    ''' extension with no branch falls to Case Else and adds nothing. Entities are only collected in
    ''' _EntLst, so the caller decides when and where they enter a database. Parsing errors such as
    ''' a failed CDbl or a missing XML attribute are not caught here and propagate to the caller,
    ''' skipping the closing message.
    ''' </summary>
    Public Sub Import(ByVal FilNam As String)

        ' BgnTim is taken before any reading so the final message reports the whole import,
        ' including decompression and conversion steps, in seconds with three decimals.
        Dim BgnTim = Now, TxtSiz = TextSize(ActEdt)

        EchoString(ActEdt, "DS> Reading Map File ... ", False)

        ' DoEvents lets the editor repaint the progress message before a possibly long, blocking
        ' read starts.
        DoEvents()

        ' SrfNam, the bare file name, names the layers created by the GML and LandXML readers and
        ' appears in progress messages and waypoint xdata.
        Dim SrfNam = Path.GetFileNameWithoutExtension(FilNam)

        Select Case Path.GetExtension(FilNam).ToUpper

            ' Each block is a header line whose first comma field is the vertex count, followed by
            ' exactly that many coordinate lines; blocks repeat until ReadLine returns Nothing at
            ' end of file.
            Case ".BLN" ' Surfer

                Using SR As New StreamReader(FilNam)

                    Do

                        Dim Lin As String = SR.ReadLine

                        If Lin IsNot Nothing Then

                            ' Quotes are dropped before splitting so a quoted count still
                            ' converts; for example a header "12,0" gives HedCnt 12, and the next
                            ' twelve lines are read as vertices.
                            Dim StrAry As String() = Lin.Replace(Chr(34), "").Replace(",,", "").Split(","c)
                            Dim HedCnt As Integer = CInt(StrAry(0))
                            Dim VerLst As New List(Of Point3d)

                            For Cnt = 1 To HedCnt

                                Lin = SR.ReadLine

                                ' Str2P3D reads each line with the field order X, Y, Z given by
                                ' the "XYZ" pattern.
                                VerLst.Add(Str2P3D(Lin, "XYZ"))

                            Next

                            ' A block with fewer than two vertices yields no entity, but its lines
                            ' were still consumed, so the reader stays aligned on the next header.
                            If VerLst.Count > 1 Then

                                Dim Pln As New Polyline(VerLst.Count)

                                Pln.SetDatabaseDefaults()

                                For Cnt = 0 To VerLst.Count - 1

                                    With VerLst(Cnt)

                                        Pln.AddVertexAt(Cnt, New Point2d(.X, .Y), 0, 0, 0)

                                    End With

                                Next

                                ' A lightweight polyline lies in one plane, so the Z of the first
                                ' vertex becomes the elevation of the whole block and the other Z
                                ' values are dropped.
                                Pln.Elevation = VerLst(0).Z

                                Pln.LayerId = _CurLay

                                ' Colour index 256 makes the entity take its colour from its layer
                                ' (ByLayer); the other readers use the same value unless noted.
                                Pln.ColorIndex = 256

                                _EntLst.Add(Pln)

                            End If

                        Else

                            Exit Do

                        End If

                    Loop

                    SR.Close()

                End Using

                _ValMap = True

                Exit Select

            Case ".CSV"

                Using SR As New StreamReader(FilNam)

                    Dim Lin As String = SR.ReadLine

                    ' Only a file whose first line is exactly this semicolon header is read; any
                    ' other CSV adds no entities, yet _ValMap is still set to True after the Using
                    ' block.
                    If Lin = "VIDEO;DATE;TIME;LAT;LON;ALT_MTRS;SPEED_KMTRS;DIRECTION" Then

                        Do While SR.Peek >= 0

                            Lin = SR.ReadLine
                            ' Fields by index: 0 video, 1 date, 2 time, 3 latitude, 4 longitude, 5
                            ' altitude, 6 speed, 7 direction, matching the header above.
                            Dim StrLst As New List(Of String)(Lin.Split(";"c))
                            Dim ExtDic As Dictionary(Of String, String)
                            Dim Lon As Double = 0, Lat As Double = 0, Ele As Double = 0

                            ' A space in both the latitude and longitude fields selects degrees
                            ' plus decimal minutes with a hemisphere letter; otherwise both fields
                            ' are read as plain decimal numbers.
                            If StrLst.Item(3).Contains(" ") AndAlso StrLst.Item(4).Contains(" ") Then

                                ' The minute mark becomes a space so degrees, minutes and
                                ' hemisphere split apart; for example "51 30.5'N" gives tokens 51,
                                ' 30.5 and N, so Lat = 51 + 30.5/60 = 51.50833.
                                Dim DMS1Lst As New List(Of String)(StrLst.Item(3).Replace("'", " ").Split(" "c))
                                Lat = CDbl(DMS1Lst(0)) : Lat += CDbl(DMS1Lst(1)) / 60

                                ' Only the letters S for latitude and W for longitude negate the
                                ' value; any other third token leaves it positive.
                                If DMS1Lst(2) = "S" Then Lat = -Lat

                                Dim DMS2Lst As New List(Of String)(StrLst.Item(4).Replace("'", " ").Split(" "c))
                                Lon = CDbl(DMS2Lst(0)) : Lon += CDbl(DMS2Lst(1)) / 60
                                If DMS2Lst(2) = "W" Then Lon = -Lon

                            Else

                                Lat = CDbl(StrLst.Item(3))
                                Lon = CDbl(StrLst.Item(4))

                            End If

                            ' The altitude column becomes Z; a non-numeric value here makes CDbl
                            ' throw and ends the import.
                            Ele = CDbl(StrLst.Item(5))

                            ' Longitude is X and latitude Y; no projection is applied, so the
                            ' points are placed in degree units.
                            Dim Pt3d As Point3d = New Point3d(Lon, Lat, Ele)

                            ' The remaining columns are stored as text xdata with fixed keys; the
                            ' latitude and longitude text itself is not stored.
                            ExtDic = New Dictionary(Of String, String)
                            ExtDic.Add("Video", StrLst.Item(0))
                            ExtDic.Add("Date", StrLst.Item(1))
                            ExtDic.Add("Time", StrLst.Item(2))
                            ExtDic.Add("Speed", StrLst.Item(6))
                            ExtDic.Add("Direction", StrLst.Item(7))

                            Dim Dbp As New DBPoint(Pt3d)

                            Dbp.SetDatabaseDefaults()
                            Dbp.LayerId = _CurLay
                            Dbp.ColorIndex = 256
                            ' SetExtended writes the dictionary as extended data on the point
                            ' under the DSMW_XDATA application name, the same name used by every
                            ' reader in this method.
                            SupExtEntity.SetExtended(Dbp, ExtDic, "DSMW_XDATA")

                            _EntLst.Add(Dbp)

                        Loop

                        SR.Close()

                    End If

                End Using

                _ValMap = True

                Exit Select

            Case ".DLG", ".OPT" ' USGS DLG Optional

                Using SR As New StreamReader(FilNam)

                    ' The whole file is read at once and then split into lines, so record
                    ' boundaries can be found by looking at neighbouring lines.
                    Dim Lin As String = SR.ReadToEnd

                    Dim StrTyp As String = ""

                    ' CRLF is tested first because a CRLF file also contains LF; the split below
                    ' uses only the first character of StrTyp, so CRLF files are split on CR and
                    ' each piece keeps a leading LF.
                    If Lin.Contains(vbCrLf) Then

                        StrTyp = vbCrLf

                    ElseIf Lin.Contains(vbLf) Then

                        StrTyp = vbLf

                    End If

                    Dim PntLst As New List(Of String)

                    ' Start columns of the up to three X,Y pairs packed on each coordinate line:
                    ' pair K (1 to 3) has X at PntAry(K) and Y at PntY01Ary(K), each field 11
                    ' characters wide. Index 0 is a placeholder so K can start at 1.
                    Dim PntAry() As Integer = New Integer() {0, 1, 25, 49}

                    Dim PntY01Ary() As Integer = New Integer() {0, 13, 37, 61}

                    Dim LinAry() As String = Lin.Split(CChar(StrTyp))

                    ' Lines before index 15 are header and are skipped. The loop runs one step
                    ' past the last line (Nr = LinAry.Length) as a sentinel, so the final record
                    ' is flushed like any other.
                    For Nr As Integer = 15 To LinAry.Length

                        ' The LF left by splitting on CR is removed here; at the sentinel step
                        ' there is no line, so Rad1 is empty.
                        Dim Rad1 As String = If(Nr = LinAry.Length, "", LinAry(Nr).Replace(vbLf, ""))

                        Dim NewArc As Boolean = False

                        ' A record ends at an empty line, at the sentinel, or at any later line
                        ' whose first character is not a space, since continuation lines begin
                        ' with a space.
                        If Nr = LinAry.Length OrElse Rad1.Length = 0 Then

                            NewArc = True

                        Else

                            ' The Nr > 15 test keeps the very first line from flushing a record
                            ' that has not been gathered yet.
                            If Rad1.Substring(0, 1) <> " " AndAlso Nr > 15 Then

                                NewArc = True

                            End If

                        End If

                        If NewArc Then

                            ' PntLst(0) is the record's own header line; its first letter picks
                            ' whether the record becomes a point or a polyline, and letters other
                            ' than A, L and N are ignored.
                            If PntLst.Count > 0 AndAlso PntLst(0).Length > 0 Then

                                Select Case PntLst(0).Substring(0, 1)

                                    Case "A"    ' Archaeological Features

                                        ' X and Y are the 11-character fields at offsets 7 and 19
                                        ' of the header line; the point is placed at Z 0.
                                        Dim X As Double = CDbl(PntLst(0).Substring(7, 11).Trim)
                                        Dim Y As Double = CDbl(PntLst(0).Substring(19, 11).Trim)
                                        Dim P3dIns As Point3d = New Point3d(X, Y, 0)
                                        Dim Dbp As New DBPoint(P3dIns)

                                        Dbp.SetDatabaseDefaults()
                                        Dbp.LayerId = _CurLay
                                        Dbp.ColorIndex = 256

                                        _EntLst.Add(Dbp)

                                    Case "L"    ' Cliff Lines, Ditches, Features, Field Boundaries, Road Edges, Rock Outcrops, Stone Walls, Hedges And Trees, Track

                                        ' The vertex count is the 6-character field at offset 43
                                        ' of the header; coordinate lines follow the header in
                                        ' PntLst(1) onward.
                                        Dim PntCnt As Integer = CInt(PntLst(0).Substring(43, 6))

                                        If PntCnt > 1 Then

                                            Dim Pln As New Polyline(PntCnt)

                                            Pln.SetDatabaseDefaults()

                                            Dim I As Integer = 0, J As Integer = 1, K As Integer = 1

                                            ' J is the coordinate line and K the pair on it. For
                                            ' PntCnt 5 the reads are (J,K) = (1,1), (1,2), (1,3),
                                            ' (2,1), (2,2): after the third pair, J moves to the
                                            ' next line and K restarts at 1.
                                            For Cnt = 1 To PntCnt

                                                Dim X As Double = CDbl(PntLst(J).Substring(PntAry(K), 11).Trim)
                                                Dim Y As Double = CDbl(PntLst(J).Substring(PntY01Ary(K), 11).Trim)

                                                Pln.AddVertexAt(Cnt - 1, New Point2d(X, Y), 0, 0, 0)

                                                J = CInt(IIf(K = 3, J + 1, J))
                                                K = CInt(IIf(K = 3, 1, K + 1))
                                                I = I + 1

                                            Next

                                            ' Elevation is fixed at 0 because only X and Y are
                                            ' read from these records.
                                            Pln.Elevation = 0

                                            Pln.LayerId = _CurLay

                                            Pln.ColorIndex = 256

                                            _EntLst.Add(Pln)

                                        End If

                                    Case "N"    ' Archaeological "Notes"

                                        Dim X As Double = CDbl(PntLst(0).Substring(7, 11).Trim)
                                        Dim Y As Double = CDbl(PntLst(0).Substring(19, 11).Trim)
                                        Dim P3dIns As Point3d = New Point3d(X, Y, 0)
                                        Dim Dbp As New DBPoint(P3dIns)

                                        Dbp.SetDatabaseDefaults()
                                        Dbp.LayerId = _CurLay
                                        Dbp.ColorIndex = 256

                                        _EntLst.Add(Dbp)

                                End Select

                            End If

                            ' Clearing here and then adding Rad1 below makes the line that ended
                            ' the previous record the first line, the header, of the new one.
                            PntLst.Clear()

                        End If

                        PntLst.Add(Rad1)

                    Next

                    SR.Close()

                End Using

                _ValMap = True

                Exit Select

            Case ".FLT"

                Dim DlgTxt As String = File.ReadAllText(FilNam, Encoding.ASCII)
                ' Lines are split on CR only; the LF left at the start of each following line is
                ' removed by the Trim applied to every line below.
                Dim DlgAry As New List(Of String)(DlgTxt.Split(Chr(13)))

                ' A first line starting with # is treated as a comment and dropped before parsing.
                If DlgAry(0).StartsWith("#") Then DlgAry.RemoveAt(0)

                ' Trailing entries rejected by GenStrings.IsValid are removed so the END added
                ' next directly follows the last data line.
                Do Until GenStrings.IsValid(DlgAry(DlgAry.Count - 1).Trim)

                    DlgAry.RemoveAt(DlgAry.Count - 1)

                Loop

                ' END is a sentinel: reaching it flushes the points of the last polyline, which
                ' otherwise would never meet a following marker line.
                DlgAry.Add("END")

                Dim Dsc As String = ""
                Dim PntLst As New List(Of Point3d)

                For Cnt As Integer = 0 To DlgAry.Count - 1

                    Dim Lin As String = DlgAry(Cnt).Trim
                    Dim NewPln As Boolean = Not IsNumeric(Lin.Substring(0, 1)) And Not Lin.StartsWith("-")

                    ' A line whose first character is neither a digit nor a minus sign starts a
                    ' new polyline. The points gathered so far are written first, and the marker
                    ' character is dropped at 346.
                    If Lin = "END" Or NewPln Then

                        If PntLst.Count > 0 Then

                            ' Points keep their own Z, so these lines become 3D polylines rather
                            ' than flat ones.
                            Dim Pln As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(PntLst), False)

                            Pln.SetDatabaseDefaults()

                            Pln.LayerId = _CurLay
                            Pln.ColorIndex = 256

                            ' Dsc is written before the new marker line's text is parsed, so each
                            ' polyline gets the description from the marker line that started it.
                            ' Dsc changes only when a marker line carries text after X Y Z, so a
                            ' marker without text leaves the previous description in place.
                            If GenStrings.IsValid(Dsc) Then

                                Dim ExtDic As New Dictionary(Of String, String)

                                ExtDic.Add("DESCRIPTION", Dsc)

                                SupExtEntity.SetExtended(Pln, ExtDic, "DSMW_XDATA")

                            End If

                            _EntLst.Add(Pln)

                            PntLst.Clear()

                        End If

                    End If

                    If Lin <> "END" Then

                        If NewPln Then Lin = Lin.Substring(1)

                        ' After the marker character is removed, the first three space-separated
                        ' fields are X, Y and Z; anything after them is description.
                        Dim StrLst As List(Of String) = New List(Of String)(Lin.Split(" "c))

                        Dim X As Double = ToDouble(StrLst.Item(0))
                        Dim Y As Double = ToDouble(StrLst.Item(1))
                        Dim Z As Double = ToDouble(StrLst.Item(2))

                        PntLst.Add(New Point3d(X, Y, Z))

                        If NewPln Then

                            If StrLst.Count > 3 Then

                                Dsc = ""

                                For I = 3 To StrLst.Count - 1

                                    ' Each word is wrapped in spaces and only the ends are
                                    ' trimmed, so inner words end up two spaces apart; for example
                                    ' "A1 2 3 Road edge" gives Dsc "Road  edge".
                                    Dsc = Dsc & " " & StrLst.Item(I) & " "

                                Next

                                Dsc = Dsc.Trim

                            End If

                        End If

                    End If

                Next

                _ValMap = True

                Exit Select

            Case ".UNG", ".LF"

                Dim VerLst As New List(Of Point3d)

                Using SR As New StreamReader(FilNam)

                    Do While SR.Peek >= 0

                        Dim StrLst As New List(Of String)
                        ' Each line is trimmed and passed through StripDouble before being split
                        ' on commas or spaces.
                        Dim Lin As String = StripDouble(SR.ReadLine.Trim)

                        ' When a line holds both commas and spaces, the space split wins because
                        ' it is assigned second; a line with neither stays as one token.
                        If Lin.Contains(",") Then StrLst = New List(Of String)(Lin.Split(","c))
                        If Lin.Contains(" ") Then StrLst = New List(Of String)(Lin.Split(" "c))
                        If StrLst.Count = 0 Then StrLst.Add(Lin)

                        ' A single token other than END is ignored.
                        If StrLst.Count = 1 Then

                            If StrLst(0).ToUpper = "END" Then

                                ' END with pending vertices writes them as one polyline; an END
                                ' with none pending stops reading, so two ENDs in a row end the
                                ' import of the file.
                                If VerLst.Count > 0 Then

                                    Dim Pln As New Polyline(VerLst.Count)

                                    Pln.SetDatabaseDefaults()

                                    For Cnt = 0 To VerLst.Count - 1

                                        Pln.AddVertexAt(Cnt, New Point2d(VerLst(Cnt).X, VerLst(Cnt).Y), 0, 0, 0)

                                    Next

                                    ' As with other lightweight polylines, only the first vertex's
                                    ' Z is kept, as the elevation.
                                    Pln.Elevation = VerLst(0).Z
                                    Pln.LayerId = _CurLay
                                    Pln.ColorIndex = 256

                                    _EntLst.Add(Pln)

                                    VerLst.Clear()

                                Else

                                    Exit Do

                                End If

                            End If

                        ElseIf StrLst.Count = 2 Then

                            ' Two values give a vertex at Z 0 and three give X, Y and Z; lines
                            ' with four or more values are skipped.
                            VerLst.Add(New Point3d(CDbl(StrLst(0)), CDbl(StrLst(1)), 0))

                        ElseIf StrLst.Count = 3 Then

                            VerLst.Add(New Point3d(CDbl(StrLst(0)), CDbl(StrLst(1)), CDbl(StrLst(2))))

                        End If

                    Loop

                    SR.Close()

                End Using

                _ValMap = True

                Exit Select

            Case ".GEN", ".MOS", ".INP"

                Dim CrdSys As String = ""
                Dim OrdStr As String = ""
                Dim LinNum As Integer = 0
                Dim FmtIdx As Integer = 0
                Dim HdrLst As New List(Of String)
                Dim FmtLst As New List(Of String)
                Dim VerLst As New List(Of Point3d)

                Using SR As New StreamReader(FilNam, Encoding.Default)

                    SR.BaseStream.Seek(0, SeekOrigin.Begin)

                    Do While SR.Peek >= 0

                        ' Each line is trimmed, and its leading code decides whether it is a
                        ' header record or data.
                        Dim Lin As String = SR.ReadLine.Trim

                        If Lin.Length > 0 Then

                            If Lin.ToUpper.StartsWith("CREA") Then

                                If Lin.Contains(",") Then

                                    CrdSys = Lin.Substring(Lin.LastIndexOf(",")).Trim

                                Else

                                    CrdSys = Lin.Substring(Lin.LastIndexOf(" ")).Trim

                                End If

                            ElseIf Lin.StartsWith("001") Then

                                Dim PosBgn As Integer = Lin.IndexOf("(")
                                Dim PosEnd As Integer = Lin.IndexOf(")")
                                ' The text between the first "(" and the first ")" is the format
                                ' list, with ",/," separating the formats of successive record
                                ' lines; for example "(3F12.3,/,3F12.3)" gives two entries
                                ' "3F12.3".
                                Dim FmtDef As String = Lin.Substring(PosBgn + 1, PosEnd - PosBgn - 1)

                                FmtLst = New List(Of String)(FmtDef.Replace(",/,", "|").Split("|"c))

                            ElseIf Lin.StartsWith("003") Then

                                OrdStr = ""
                                ' Inserting a space lets ORDR become its own token. After
                                ' StripDouble, spaces become commas, and tokens from index 3 on
                                ' that pass GenStrings.IsValid are joined as integers into OrdStr.
                                ' Only the exact result "1,2,3" enables the X,Y,Z reader below.
                                Lin = Lin.Replace("003ORDR", "003 ORDR")
                                Lin = StripDouble(Lin).Replace(" ", ",")

                                Dim StrAry() As String = Lin.Split(","c)
                                Dim OrdNam As String = StrAry(2)

                                For Cnt = 3 To UBound(StrAry)

                                    If GenStrings.IsValid(StrAry(Cnt)) Then

                                        OrdStr = CStr(OrdStr & IIf(OrdStr.Length > 0, ",", ""))
                                        OrdStr &= Trim(CStr(GenStrings.ToInteger(StrAry(Cnt))))

                                    End If

                                Next

                            ElseIf Lin.StartsWith("017") Then

                            ElseIf Lin.StartsWith("080") Then

                                ' The 080 record holds the header fields: HdrLst(1) names each
                                ' polyline written later, and the last field marks lines the
                                ' six-column reader skips.
                                HdrLst = New List(Of String)(StripSpaces(Lin).Split(","c))
                                FmtIdx = 1

                            ElseIf Lin.StartsWith("999") Then

                                ' A 999 record ends the data; nothing after it is read.
                                Exit Do

                            ElseIf FmtLst.Count > 0 Then

                                ' FmtIdx is only ever set to 1 in this method, so every data line
                                ' is read with the first format entry.
                                FmtIdx = CInt(IIf(FmtIdx = 0, 1, FmtIdx))

                                Dim FmtStr As String = FmtLst(FmtIdx - 1)
                                ' For "3F12.3", Mid from position 1 for one character gives 3
                                ' columns, and Mid from position 3 for two characters gives width
                                ' 12. This layout expects a one-digit count and a two-digit width.
                                Dim ColCnt As Integer = CInt(Mid(FmtStr, 1, 1))
                                Dim ColWid As Integer = CInt(Mid(FmtStr, 3, 2))

                                If OrdStr = "1,2,3" Then

                                    ' Lines longer than ColCnt*ColWid are skipped; with 3F12.3
                                    ' that limit is 36 characters.
                                    If Not Lin.Length > ColCnt * ColWid Then

                                        ' Val reads the leading number of each fixed-width field
                                        ' and returns 0 for a blank or non-numeric field, so empty
                                        ' columns read as zero.
                                        Dim X As Double = Val(Mid(Lin, ColWid * 0 + 1, ColWid))
                                        Dim Y As Double = Val(Mid(Lin, ColWid * 1 + 1, ColWid))
                                        Dim Z As Double = CDbl(IIf(ColCnt = 3, Val(Mid(Lin, ColWid * 2 + 1, ColWid)), 0.0))

                                        ' A pair with either coordinate positive is a vertex
                                        ' stored with absolute values, so signs in the file are
                                        ' lost. An exact 0,0 pair ends the current feature. Pairs
                                        ' with neither value positive that are not both zero are
                                        ' ignored.
                                        If X > 0 Or Y > 0 Then

                                            VerLst.Add(New Point3d(Math.Abs(X), Math.Abs(Y), Z))

                                        ElseIf X = 0 And Y = 0 Then

                                            ' A feature of one vertex becomes a point. Two or more
                                            ' become a 2D polyline at the first vertex's Z when
                                            ' SupExtPoint3d.IsFlat returns True for the list, and
                                            ' a 3D polyline that keeps every Z otherwise.
                                            If VerLst.Count = 1 Then

                                                Dim Dbp As New DBPoint(VerLst(0))

                                                Dbp.SetDatabaseDefaults()
                                                Dbp.LayerId = _CurLay
                                                Dbp.ColorIndex = 256

                                                _EntLst.Add(Dbp)

                                                VerLst.Clear()

                                            ElseIf VerLst.Count > 1 Then

                                                If SupExtPoint3d.IsFlat(VerLst, -1) Then

                                                    Dim Pln As New Polyline(VerLst.Count)

                                                    Pln.SetDatabaseDefaults()

                                                    For Cnt = 0 To VerLst.Count - 1

                                                        With VerLst(Cnt)

                                                            Pln.AddVertexAt(Cnt, New Point2d(.X, .Y), 0, 0, 0)

                                                        End With

                                                    Next

                                                    Pln.Elevation = VerLst(0).Z
                                                    Pln.LayerId = _CurLay
                                                    Pln.ColorIndex = 256

                                                    Dim ExtDic As New Dictionary(Of String, String)

                                                    ' Each polyline is named with the second field of
                                                    ' the most recent 080 record.
                                                    ExtDic.Add("NAME", HdrLst(1))

                                                    SupExtEntity.SetExtended(Pln, ExtDic, "DSMW_XDATA")

                                                    _EntLst.Add(Pln)

                                                Else

                                                    Dim Pln3d As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(VerLst), False)

                                                    Pln3d.SetDatabaseDefaults()
                                                    Pln3d.LayerId = _CurLay
                                                    Pln3d.ColorIndex = 256

                                                    Dim ExtDic As New Dictionary(Of String, String)

                                                    ExtDic.Add("NAME", HdrLst(1))

                                                    SupExtEntity.SetExtended(Pln3d, ExtDic, "DSMW_XDATA")

                                                    _EntLst.Add(Pln3d)

                                                End If

                                                VerLst.Clear()

                                            End If

                                        ElseIf X < 0 And Y > 0 Then

                                            VerLst.Add(New Point3d(Math.Abs(X), Math.Abs(Y), Z))

                                        End If

                                    End If

                                ElseIf ColCnt = 6 And ColWid = 15 Then

                                    If Lin.Length = ColCnt * ColWid Then

                                        ' Lines whose trimmed text begins with the last header
                                        ' field are skipped rather than read as coordinates.
                                        If Not Lin.Trim.StartsWith(HdrLst(HdrLst.Count - 1)) Then

                                            Dim X1 As Double = CDbl(Lin.Substring(ColWid * 0, ColWid).Trim)
                                            Dim Y1 As Double = CDbl(Lin.Substring(ColWid * 1, ColWid).Trim)
                                            Dim Z1 As Double = CDbl(Lin.Substring(ColWid * 2, ColWid).Trim)
                                            Dim X2 As Double = CDbl(Lin.Substring(ColWid * 3, ColWid).Trim)
                                            Dim Y2 As Double = CDbl(Lin.Substring(ColWid * 4, ColWid).Trim)
                                            Dim Z2 As Double = CDbl(Lin.Substring(ColWid * 5, ColWid).Trim)

                                            VerLst.Add(New Point3d(X1, Y1, Z1))
                                            VerLst.Add(New Point3d(X2, Y2, Z2))

                                            If VerLst.Count = 4 Then

                                                ' The four True arguments make all four face edges
                                                ' visible.
                                                Dim NewFac As New Face(VerLst(0), VerLst(1), VerLst(2), VerLst(3), True, True, True, True)

                                                NewFac.SetDatabaseDefaults()
                                                NewFac.LayerId = _CurLay
                                                NewFac.ColorIndex = 256

                                                _EntLst.Add(NewFac)

                                                VerLst.Clear()

                                            End If

                                        End If

                                    End If

                                End If

                            End If

                        End If

                        LinNum = LinNum + 1

                    Loop

                    SR.Close()

                End Using

                _ValMap = True

                Exit Select

            Case ".GEOJSON"

                ' The import proceeds only when Project.DwgCodeGet returns a value accepted by
                ' GenStrings.IsValid; otherwise nothing is read, a message is shown and _ValMap
                ' becomes False.
                Dim DwgCod As String = Project.DwgCodeGet

                If GenStrings.IsValid(DwgCod) Then

                    EchoString(ActEdt, "DS> Evaluating File Content ... ", False)

                    DoEvents()

                    ' The JSON is not parsed as a tree. It is upper-cased and rewritten into a
                    ' space-separated token stream, so type names are matched upper-case and
                    ' property keys and values are stored upper-cased.
                    Dim JsnStr As String = File.ReadAllText(FilNam).Trim.ToUpper

                    JsnStr = JsnStr.Replace(">", "?").Replace("<", "?")

                    ' Inside each properties block, from its first "{" to the first "}" after it,
                    ' every ":" becomes "¦". A pair then survives the later removal of ":" as the
                    ' single token KEY¦VALUE.
                    Dim PrpPos As Integer = JsnStr.IndexOf("PROPERTIES")

                    Do While PrpPos > -1

                        Dim BrcBgn As Integer = JsnStr.IndexOf("{", PrpPos)
                        Dim BrcEnd As Integer = JsnStr.IndexOf("}", PrpPos)

                        For Cnt = BrcBgn To BrcEnd

                            ' The replacement has the same length as the colon, so BrcBgn, BrcEnd
                            ' and all later positions in JsnStr stay valid while the loop edits
                            ' the string.
                            If JsnStr.Substring(Cnt, 1) = ":" Then JsnStr = JsnStr.Remove(Cnt, 1).Insert(Cnt, "¦")

                        Next

                        PrpPos = JsnStr.IndexOf("PROPERTIES", PrpPos + 10)

                    Loop

                    Dim CrdPos As Integer = JsnStr.IndexOf("COORDINATES")

                    Do While CrdPos > -1

                        Dim ChrCur As String = ""
                        Dim ChrPrv As String = ""
                        ' The coordinate region runs from the word COORDINATES to the next "}",
                        ' which ends the geometry object.
                        Dim CrdStr As String = JsnStr.Substring(CrdPos, JsnStr.IndexOf("}", CrdPos + 10) - CrdPos + 1)

                        For Cnt = 0 To CrdStr.Length - 1

                            ChrCur = CrdStr.Substring(Cnt, 1)

                            ' A space right after a comma becomes "~", again with no change in
                            ' length. Later "," is stripped and " ~" turned back into ",", so
                            ' "[12.5, 55.1]" ends as the single token "12.5,55.1" after
                            ' StripDouble and Trim.
                            If ChrPrv = "," And ChrCur = " " Then JsnStr = JsnStr.Remove(CrdPos + Cnt, 1).Insert(CrdPos + Cnt, "~")

                            ChrPrv = ChrCur

                        Next

                        CrdPos = JsnStr.IndexOf("COORDINATES", CrdPos + 10)

                    Loop

                    ' Line breaks and tabs become spaces so the final split sees one line of
                    ' tokens.
                    JsnStr = JsnStr.Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbTab, " ")

                    ' Longer words come before their prefixes (FEATURECOLLECTION and FEATURES
                    ' before FEATURE), so each is removed whole. Every token is replaced by two
                    ' spaces so neighbouring values never fuse.
                    Dim TokLst As New List(Of String)(New String() {"{", "}", "[", "]", ",", ":", """", "COORDINATES", "FEATURECOLLECTION", "FEATURES", "FEATURE", "GEOMETRY", "PROPERTIES", "TYPE"})

                    For Each Tok As String In TokLst

                        JsnStr = JsnStr.Replace(Tok, "  ")

                    Next

                    ' Quotes around keys and values leave spaces on both sides of "¦", which are
                    ' closed up here; for example "NAME":"PARK" becomes the token NAME¦PARK.
                    JsnStr = StripDouble(JsnStr).Trim.Replace(" ¦ ", "¦").Replace(" ~", ",")

                    Dim ItmLst As New List(Of String)(JsnStr.Split(" "c))

                    ' END guards the lookahead loops: it is neither numeric nor contains "¦", so
                    ' the coordinate and attribute loops stop on it instead of running past the
                    ' list.
                    ItmLst.Add("END")

                    EchoString(ActEdt, "DS> Evaluating File Content ... Done.", True)

                    DoEvents()

                    Dim Idx As Integer = 0

                    ' The walk keys on geometry type words left in the stream; every other token
                    ' is skipped one at a time. The bound stops before END, which is never treated
                    ' as a type.
                    Do While Idx < ItmLst.Count - 1

                        If ItmLst(Idx) = "POINT" Then

                            Idx += 1

                            ' The token after POINT is "X,Y" as written in the file; the first
                            ' value becomes X of the point passed to Project.FromLatLon.
                            Dim CrdLst As New List(Of String)(ItmLst(Idx).Split(","c))
                            Dim P3dLatLon As New Point3d(CDbl(CrdLst(0)), CDbl(CrdLst(1)), 0)
                            Dim P3dIns As Point3d = Project.FromLatLon(P3dLatLon, -1)

                            Idx += 1

                            Dim ExtDic As New Dictionary(Of String, String)

                            ' Every following KEY¦VALUE token belongs to this feature; a key
                            ' repeated within one feature makes Dictionary.Add throw.
                            Do While ItmLst(Idx).Contains("¦")

                                Dim KeyLst As New List(Of String)(ItmLst(Idx).Split("¦"c))

                                ExtDic.Add(KeyLst(0), KeyLst(1))

                                Idx += 1

                            Loop

                            Dim Dbp As New DBPoint(P3dIns)

                            Dbp.SetDatabaseDefaults()
                            Dbp.LayerId = _CurLay
                            Dbp.ColorIndex = 256

                            If ExtDic.Count > 0 Then SupExtEntity.SetExtended(Dbp, ExtDic, "DSMW_XDATA")

                            _EntLst.Add(Dbp)

                        ElseIf ItmLst(Idx) = "POLYGON" Or ItmLst(Idx) = "LINESTRING" Then

                            Idx += 1

                            Dim LatLonLst As New List(Of Point3d)

                            ' Coordinate tokens are collected until the first other token (a
                            ' key¦value token, the next geometry word or END), which ends the vertex list.
                            Do While Not ItmLst(Idx).Contains("¦") AndAlso IsNumeric(ItmLst(Idx).Split(","c)(0))

                                Dim CrdLst As New List(Of String)(ItmLst(Idx).Split(","c))

                                LatLonLst.Add(New Point3d(CDbl(CrdLst(0)), CDbl(CrdLst(1)), 0))

                                Idx += 1

                            Loop

                            Dim ExtDic As New Dictionary(Of String, String)

                            Do While ItmLst(Idx).Contains("¦")

                                Dim KeyLst As New List(Of String)(ItmLst(Idx).Split("¦"c))

                                ExtDic.Add(KeyLst(0), KeyLst(1))

                                Idx += 1

                            Loop

                            ' The list overload of FromLatLon converts the whole vertex run in one
                            ' call before SupExtPoint3d.ToPolyline builds the entity from the
                            ' result.
                            Dim VerLst As List(Of Point3d) = Project.FromLatLon(LatLonLst, -1)
                            Dim Ent As Entity = SupExtPoint3d.ToPolyline(VerLst)

                            Ent.LayerId = _CurLay
                            Ent.ColorIndex = 256

                            If ExtDic.Count > 0 Then SupExtEntity.SetExtended(Ent, ExtDic, "DSMW_XDATA")

                            _EntLst.Add(Ent)

                        Else

                            Idx += 1

                        End If

                    Loop

                    _ValMap = True

                Else

                    EchoString(ActEdt, "Drawing System Not Set, File Not Created !!!", True)

                    _ValMap = False

                End If

                Exit Select

            Case ".GML"

                Dim XmlDoc As New XmlDocument

                ' The reader is opened with UTF-8 explicitly, and the StreamReader is disposed
                ' before the document is walked.
                Using SR As New StreamReader(FilNam, Encoding.GetEncoding("UTF-8"))

                    XmlDoc.Load(SR)

                End Using

                XmlDoc.Normalize()

                Dim Root As XmlElement = XmlDoc.DocumentElement
                Dim GmlMnr As New XmlNamespaceManager(XmlDoc.NameTable)

                GmlMnr.AddNamespace("gml", XmlDoc.DocumentElement.NamespaceURI)

                ' One layer per geometry kind, named after the file with a _Polygons, _LineStrings
                ' or _Points suffix, receives the GML entities instead of _CurLay.
                Dim LayPlgId As ObjectId = LayerAdd(ActDbs, SrfNam & "_Polygons", -1)
                Dim LayLinId As ObjectId = LayerAdd(ActDbs, SrfNam & "_LineStrings", -1)
                Dim LayPntId As ObjectId = LayerAdd(ActDbs, SrfNam & "_Points", -1)

                ' _XmlDic compares keys case-insensitively, so attribute names that differ only in
                ' case share one entry.
                _XmlDic = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                ' _XmlDic and _XmlExc are reset on each GML import before any BuildXmlList call
                ' below.
                _XmlExc = New List(Of String)(New String() {"xmlns:gml", "xmlns:xsi"})

                ' Boundary names are compared lower-cased against this list, so exterior/interior
                ' and outerBoundaryIs/innerBoundaryIs match in any letter case.
                Dim BndLst As New List(Of String)(New String() {"gml:exterior", "gml:interior", "gml:outerboundaryis", "gml:innerboundaryis"})
                Dim PlgLst As XmlNodeList = XmlDoc.GetElementsByTagName("gml:Polygon")

                ' Each LinearRing of a polygon, outer or inner, becomes its own closed polyline on
                ' the polygon layer.
                For Each xPlg As XmlNode In PlgLst

                    For Each xBnd As XmlNode In xPlg

                        If BndLst.Contains(xBnd.Name.ToLower) Then

                            For Each xRng As XmlNode In xBnd

                                If xRng.Name = "gml:LinearRing" Then

                                    Dim VerLst As List(Of Point3d) = Coordinates(xRng)

                                    If VerLst.Count > 1 Then

                                        ' Closed is applied to the vertex list with tolerance 1e-8
                                        ' before the vertices are copied; the polyline is then
                                        ' marked Closed, so the last edge is drawn back to the
                                        ' first vertex.
                                        VerLst = Closed(VerLst, False, 0.00000001)

                                        Dim Pln As New Polyline(VerLst.Count)

                                        Pln.SetDatabaseDefaults()

                                        For Cnt = 0 To VerLst.Count - 1

                                            Pln.AddVertexAt(Cnt, SupExtPoint3d.To2D(VerLst(Cnt)), 0, 0, 0)

                                        Next

                                        Pln.Elevation = VerLst(0).Z
                                        Pln.LayerId = LayPlgId
                                        Pln.ColorIndex = 256
                                        Pln.Closed = True

                                        If _ExtDat Then

                                            _XmlDic.Clear()

                                            ' Attributes come from the grandparent of the Polygon
                                            ' element. _XmlDic is shared, so it is cleared first
                                            ' to keep one feature's values off the next.
                                            BuildXmlList(xPlg.ParentNode.ParentNode)

                                            SupExtEntity.SetExtended(Pln, _XmlDic, "DSMW_XDATA")

                                        End If

                                        _EntLst.Add(Pln)

                                    End If

                                End If

                            Next

                        End If

                    Next

                Next

                Dim LinLst As XmlNodeList = XmlDoc.GetElementsByTagName("gml:LineString")

                For Each xLin As XmlNode In LinLst

                    ' The inner loop always exits after its first pass, so each LineString is
                    ' converted once if it has any child node and skipped if it has none.
                    For Each xChd As XmlNode In xLin

                        Dim VerLst As List(Of Point3d) = Coordinates(xLin)

                        If VerLst.Count > 1 Then

                            Dim Pln As New Polyline(VerLst.Count)

                            Pln.SetDatabaseDefaults()

                            For Cnt = 0 To VerLst.Count - 1

                                Pln.AddVertexAt(Cnt, SupExtPoint3d.To2D(VerLst(Cnt)), 0, 0, 0)

                            Next

                            Pln.Elevation = VerLst(0).Z
                            Pln.LayerId = LayLinId
                            Pln.ColorIndex = 256

                            If _ExtDat Then

                                _XmlDic.Clear()

                                BuildXmlList(xLin.ParentNode.ParentNode)

                                SupExtEntity.SetExtended(Pln, _XmlDic, "DSMW_XDATA")

                            End If

                            _EntLst.Add(Pln)

                        End If

                        Exit For

                    Next

                Next

                Dim PntLst As XmlNodeList = XmlDoc.GetElementsByTagName("gml:Point")

                For Each xPnt As XmlNode In PntLst

                    Dim VerLst As List(Of Point3d) = Coordinates(xPnt)
                    ' Only the first coordinate returned for each Point is used.
                    Dim Dbp As New DBPoint(VerLst(0))

                    Dbp.SetDatabaseDefaults()
                    Dbp.LayerId = LayPntId
                    Dbp.ColorIndex = 256

                    If _ExtDat Then

                        _XmlDic.Clear()

                        BuildXmlList(xPnt.ParentNode.ParentNode)

                        SupExtEntity.SetExtended(Dbp, _XmlDic, "DSMW_XDATA")

                    End If

                    _EntLst.Add(Dbp)

                Next

                _ValMap = True

                Exit Select

            Case ".GZ"

                Dim TmpFil As String = ""

                If Path.GetExtension(FilNam).ToUpper = ".GZ" Then

                    EchoString(ActEdt, "DS> [" & SrfNam & "] Decompressing ... ", False)

                    ' GetTempFileName creates an empty temporary file, which File.Create then
                    ' overwrites with the decompressed data; the file is deleted once reading is
                    ' finished.
                    TmpFil = Path.GetTempFileName

                    Using FilInp As New FileStream(FilNam, FileMode.Open)

                        Using FilOut As FileStream = File.Create(TmpFil)

                            Using GzpStr As New GZipStream(FilInp, CompressionMode.Decompress)

                                ' BytAry(16384) declares 16385 bytes in VB. Each Read returns up
                                ' to that many bytes and 0 at the end of the compressed stream,
                                ' which ends the copy loop.
                                Dim BytAry(16384) As Byte
                                Dim BytCnt As Integer = GzpStr.Read(BytAry, 0, BytAry.Length)

                                Do While BytCnt <> 0

                                    FilOut.Write(BytAry, 0, BytCnt)

                                    BytCnt = GzpStr.Read(BytAry, 0, BytAry.Length)

                                Loop

                            End Using

                        End Using

                    End Using

                Else

                    TmpFil = FilNam

                End If

                EchoString(ActEdt, "DS> [" & SrfNam & "] Decompressing, Opening ... ", False)

                Dim XmlDoc As New XmlDocument

                XmlDoc.Load(TmpFil)
                XmlDoc.Normalize()

                Dim Root As XmlElement = XmlDoc.DocumentElement
                Dim GmlMnr As New XmlNamespaceManager(XmlDoc.NameTable)

                GmlMnr.AddNamespace("osgb", XmlDoc.DocumentElement.NamespaceURI)
                GmlMnr.AddNamespace("gml", XmlDoc.DocumentElement.NamespaceURI)

                EchoString(ActEdt, "DS> [" & SrfNam & "] Decompressing, Opening, Extracting ...", False)

                ' Member elements whose coordinates become points or polylines; cartographicMember
                ' is checked first and handled separately, for text.
                Dim MbrLst As New List(Of String)

                MbrLst.Add("addressPointMember")
                MbrLst.Add("boundaryMember")
                MbrLst.Add("cartographicMember")
                MbrLst.Add("networkMember")
                MbrLst.Add("roadInformationMember")
                MbrLst.Add("topographicMember")

                ' Only direct children of the root are examined, matched by LocalName so any
                ' namespace prefix works.
                For Each xMbr As XmlNode In Root

                    If xMbr.LocalName = "cartographicMember" Then

                        ' The feature is taken to be the member's first child, and its local name
                        ' picks the kind of cartographic entry.
                        Dim xElm As XmlElement = CType(xMbr.FirstChild, XmlElement)

                        Select Case xElm.LocalName

                            ' CartographicSymbol members are recognised and produce nothing.
                            Case "CartographicSymbol"

                            Case "CartographicText"

                                Dim LblTxt As New MText

                                LblTxt.Attachment = AttachmentPoint.BottomLeft
                                ' Values are cut from the member's raw InnerXml between literal
                                ' tags, so the tags must appear with exactly these prefixes and
                                ' spellings.
                                LblTxt.Location = Str2P3D(Extract(xMbr.InnerXml, "<gml:coordinates>", "</gml:coordinates>"), "XYZ")
                                LblTxt.Height = CDbl(Extract(xMbr.InnerXml, "<osgb:height>", "</osgb:height>"))
                                ' The orientation value is divided by 10 to give degrees and then
                                ' converted to radians; 900 becomes 90 degrees, then π/2.
                                LblTxt.Rotation = CDbl(Extract(xMbr.InnerXml, "<osgb:orientation>", "</osgb:orientation>")) / 10 * Math.PI / 180
                                LblTxt.Contents = Extract(xMbr.InnerXml, "<osgb:textString>", "</osgb:textString>")
                                ' InnerXml keeps XML escapes, so "&amp;" is turned back into "&"
                                ' for the label text.
                                LblTxt.Contents = LblTxt.Contents.Replace("&amp;", "&")
                                LblTxt.LayerId = _CurLay
                                LblTxt.ColorIndex = 256

                                _EntLst.Add(LblTxt)

                        End Select

                    Else

                        If MbrLst.Contains(xMbr.LocalName) Then

                            ' Every coordinates element inside the member is processed, so one
                            ' member can add several entities.
                            Dim CrdLst As List(Of String) = ExtractList(xMbr.InnerXml, "<gml:coordinates>", "</gml:coordinates>")

                            For Each CrdStr As String In CrdLst

                                CrdStr = CrdStr.Trim

                                If CrdStr.Length > 0 Then

                                    ' A string without spaces holds one tuple and becomes a point
                                    ' from its first two values. A string with spaces holds
                                    ' several tuples, which PntParseStr turns into vertices for a
                                    ' polyline.
                                    If Not CrdStr.Contains(" ") Then

                                        If CrdStr.Contains(",") Then

                                            Dim StrLst As New List(Of String)(CrdStr.Split(","c))
                                            Dim P3dIns As New Point3d(CDbl(StrLst(0)), CDbl(StrLst(1)), 0)
                                            Dim Dbp As New DBPoint(P3dIns)

                                            Dbp.SetDatabaseDefaults()
                                            Dbp.LayerId = _CurLay
                                            Dbp.ColorIndex = 256

                                            _EntLst.Add(Dbp)

                                        End If

                                    Else

                                        Dim VerLst As List(Of Point3d) = PntParseStr(CrdStr, "X,Y,Z")

                                        If VerLst.Count > 1 Then

                                            Dim Pln As New Polyline(VerLst.Count)

                                            Pln.SetDatabaseDefaults()

                                            For Cnt = 0 To VerLst.Count - 1

                                                With VerLst(Cnt)

                                                    Pln.AddVertexAt(Cnt, New Point2d(.X, .Y), 0, 0, 0)

                                                End With

                                            Next

                                            Pln.Elevation = VerLst(0).Z
                                            Pln.LayerId = _CurLay
                                            Pln.ColorIndex = 256

                                            _EntLst.Add(Pln)

                                        End If

                                    End If

                                End If

                            Next

                        End If

                    End If

                Next

                ' A root named CityModel adds a building pass over every gml:posList in the
                ' document, on top of the member pass above.
                If XmlDoc.DocumentElement.LocalName = "CityModel" Then

                    Dim BldPnt As New Dictionary(Of String, List(Of Point3d))
                    Dim BldDat As New Dictionary(Of String, Dictionary(Of String, String))
                    Dim PosLst As XmlNodeList = XmlDoc.GetElementsByTagName("gml:posList")

                    If PosLst.Count > 0 Then

                        For Each xPos As XmlNode In PosLst

                            Dim ExtDic As New Dictionary(Of String, String)
                            ' The code walks up from the posList to its enclosing bldg:Building,
                            ' whose gml:id keys both BldDat and BldPnt.
                            Dim xBld As XmlNode = xPos.ParentNode

                            Do While xBld.Name <> "bldg:Building"

                                xBld = xBld.ParentNode

                            Loop

                            Dim BldId As String = xBld.Attributes.GetNamedItem("gml:id").Value

                            ' A building's attributes are gathered again for each of its posLists,
                            ' but into the same dictionary for that id, and the first value seen
                            ' for a name is kept.
                            If BldDat.ContainsKey(BldId) Then

                                ExtDic = BldDat(BldId)

                            Else

                                BldDat.Add(BldId, ExtDic)

                            End If

                            For Each xAtr As XmlNode In xBld

                                Dim AtrNam As String = "", AtrVal As String = ""

                                ' Generic string attributes are keyed by their name attribute,
                                ' other children by element name. Values longer than 32 characters
                                ' are not stored.
                                If xAtr.Name = "gen:stringAttribute" Then

                                    AtrNam = xAtr.Attributes.GetNamedItem("name").Value

                                Else

                                    AtrNam = xAtr.Name

                                End If

                                AtrVal = xAtr.InnerText

                                If Not ExtDic.ContainsKey(AtrNam) Then

                                    If Not AtrVal.Length > 32 Then ExtDic.Add(AtrNam, AtrVal)

                                End If

                            Next

                            BldDat(BldId) = ExtDic

                            Dim Idx As Integer = 0
                            Dim VerLst As New List(Of Point3d)
                            ' The posList is read as X Y Z triples separated by single spaces, so
                            ' Idx steps by three.
                            Dim CrdLst As New List(Of String)(xPos.InnerText.Split(" "c))

                            Do While Idx < CrdLst.Count - 1

                                Dim X As Double = ToDouble(CrdLst(Idx + 0))
                                Dim Y As Double = ToDouble(CrdLst(Idx + 1))
                                Dim Z As Double = ToDouble(CrdLst(Idx + 2))

                                VerLst.Add(New Point3d(X, Y, Z))

                                Idx += 3

                            Loop

                            ' A five-point ring becomes one 3D face built from its first four
                            ' points. Any other count becomes a 2D polyline when IsFlat returns
                            ' True and a 3D polyline otherwise.
                            If VerLst.Count = 5 Then

                                Dim NewFac As New Face

                                NewFac.SetDatabaseDefaults()
                                NewFac.LayerId = _CurLay
                                NewFac.ColorIndex = 256

                                For Num As Integer = 0 To 3

                                    NewFac.SetVertexAt(CShort(Num), VerLst(Num))

                                Next

                                _EntLst.Add(NewFac)

                            Else

                                If SupExtPoint3d.IsFlat(VerLst, -1) Then

                                    Dim Pln As New Polyline(VerLst.Count)

                                    Pln.SetDatabaseDefaults()

                                    For Cnt = 0 To VerLst.Count - 1

                                        Pln.AddVertexAt(Cnt, SupExtPoint3d.To2D(VerLst(Cnt)), 0, 0, 0)

                                    Next

                                    Pln.Elevation = VerLst(0).Z
                                    Pln.LayerId = _CurLay
                                    Pln.ColorIndex = 256

                                    _EntLst.Add(Pln)

                                Else

                                    Dim Pln3d As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(VerLst), False)

                                    Pln3d.SetDatabaseDefaults()
                                    Pln3d.LayerId = _CurLay
                                    Pln3d.ColorIndex = 256

                                    _EntLst.Add(Pln3d)

                                End If

                            End If

                            ' All vertices of a building's surfaces are pooled under its id, for
                            ' the centroid computed after the loop.
                            If BldPnt.ContainsKey(BldId) Then

                                BldPnt(BldId).AddRange(VerLst.ToArray)

                            Else

                                BldPnt.Add(BldId, VerLst)

                            End If

                        Next

                    End If

                    If BldDat.Count > 0 Then

                        For Each KvpBld As KeyValuePair(Of String, Dictionary(Of String, String)) In BldDat

                            If BldPnt.ContainsKey(KvpBld.Key) Then

                                ' One point per building, placed by Centroid with the AlwaysInside
                                ' method and given colour index 1 instead of ByLayer, carries the
                                ' building's attributes as xdata.
                                Dim P3dCen As Point3d = SupExtPoint3d.Centroid(BldPnt(KvpBld.Key), SupExtPoint3d.CentroidMethod.AlwaysInside)
                                Dim Dbp As New DBPoint(P3dCen)

                                Dbp.SetDatabaseDefaults()
                                Dbp.LayerId = _CurLay
                                Dbp.ColorIndex = 1

                                SupExtEntity.SetExtended(Dbp, KvpBld.Value, "DSMW_XDATA")

                                _EntLst.Add(Dbp)

                            End If

                        Next

                    End If

                End If

                EchoString(ActEdt, "DS> [" & SrfNam & "] Decompressing, Opening, Extracting, Done.", True)

                ' The temporary decompressed file is removed only after all XML reading is
                ' finished.
                If Path.GetExtension(FilNam).ToUpper = ".GZ" Then File.Delete(TmpFil)

                _ValMap = True

                Exit Select

            Case ".GPX"

                Dim XmlDoc As New XmlDocument

                XmlDoc.Load(FilNam)
                XmlDoc.Normalize()

                Dim Root As XmlElement = XmlDoc.DocumentElement
                Dim GpxMnr As New XmlNamespaceManager(XmlDoc.NameTable)

                ' The gpx prefix is bound to the root element's own namespace, so the XPath
                ' queries below match whatever default namespace the file declares.
                GpxMnr.AddNamespace("gpx", XmlDoc.DocumentElement.NamespaceURI)

                Dim RteLst As XmlNodeList = Root.SelectNodes(".//gpx:rte", GpxMnr)

                For Each xRte As XmlNode In RteLst

                    Dim VerLst As New List(Of Point3d)
                    Dim PtsLst As XmlNodeList = xRte.SelectNodes(".//gpx:rtept", GpxMnr)

                    For Each xPnt As XmlNode In PtsLst

                        ' Longitude becomes X and latitude Y. Elevation goes through Val, so a
                        ' missing or non-numeric ele element gives 0.
                        Dim Lat As Double = CDbl(xPnt.Attributes.GetNamedItem("lat").Value)
                        Dim Lon As Double = CDbl(xPnt.Attributes.GetNamedItem("lon").Value)
                        Dim Ele As Double = 0

                        If xPnt.ChildNodes.Count > 0 Then

                            For Each xChd As XmlNode In xPnt.ChildNodes

                                ' Here the child is matched by Name, prefix included, while the
                                ' track and waypoint loops match LocalName case-insensitively.
                                If xChd.Name = "ele" Then Ele = Val(xChd.InnerText)

                            Next

                        End If

                        VerLst.Add(New Point3d(Lon, Lat, Ele))

                    Next

                    ' Routes always become 2D polylines at the first point's elevation, whatever
                    ' the other heights are.
                    If VerLst.Count > 1 Then

                        Dim Pln As New Polyline(VerLst.Count)

                        Pln.SetDatabaseDefaults()

                        For Cnt = 0 To VerLst.Count - 1

                            With VerLst(Cnt)

                                Pln.AddVertexAt(Cnt, New Point2d(.X, .Y), 0, 0, 0)

                            End With

                        Next

                        Pln.Elevation = VerLst(0).Z
                        Pln.LayerId = _CurLay
                        Pln.ColorIndex = 256

                        Dim ChdLst As XmlNodeList = xRte.ChildNodes

                        If ChdLst.Count > 0 Then

                            Dim ExtDic As New Dictionary(Of String, String)

                            For Each xChd As XmlNode In ChdLst

                                ' Direct children of the route with text shorter than 256
                                ' characters become xdata; for repeated names such as rtept only
                                ' the first is kept.
                                If xChd.InnerText.Length < 256 AndAlso Not ExtDic.ContainsKey(xChd.Name) Then ExtDic.Add(xChd.Name, xChd.InnerText)

                            Next

                            SupExtEntity.SetExtended(Pln, ExtDic, "DSMW_XDATA")

                        End If

                        _EntLst.Add(Pln)

                        VerLst.Clear()

                    End If

                Next

                Dim TrkLst As XmlNodeList = Root.SelectNodes(".//gpx:trk", GpxMnr)

                For Each xTrk As XmlNode In TrkLst

                    Dim SegLst As XmlNodeList = xTrk.SelectNodes(".//gpx:trkseg", GpxMnr)

                    For Each xSeg As XmlNode In SegLst

                        Dim VerLst As New List(Of Point3d)

                        ' Every child of a track segment is read as a track point with lat and lon
                        ' attributes.
                        For Each xPnt As XmlNode In xSeg

                            Dim Lat As Double = CDbl(xPnt.Attributes.GetNamedItem("lat").Value)
                            Dim Lon As Double = CDbl(xPnt.Attributes.GetNamedItem("lon").Value)
                            Dim Ele As Double = 0

                            For Each xChd As XmlNode In xPnt.ChildNodes

                                Select Case xChd.LocalName.ToUpper

                                    Case "ELE"

                                        Ele = Val(xChd.InnerText)

                                End Select

                            Next

                            VerLst.Add(New Point3d(Lon, Lat, Ele))

                        Next

                        If VerLst.Count > 1 Then

                            ' Flat segments become 2D polylines without xdata; only non-flat
                            ' segments get the track's child elements as xdata.
                            If SupExtPoint3d.IsFlat(VerLst, -1) Then

                                Dim Pln As New Polyline(VerLst.Count)

                                Pln.SetDatabaseDefaults()

                                For Cnt = 0 To VerLst.Count - 1

                                    With VerLst(Cnt)

                                        Pln.AddVertexAt(Cnt, New Point2d(.X, .Y), 0, 0, 0)

                                    End With

                                Next

                                Pln.Elevation = VerLst(0).Z
                                Pln.LayerId = _CurLay
                                Pln.ColorIndex = 256

                                _EntLst.Add(Pln)

                            Else

                                Dim Pln3d As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(VerLst), False)

                                Pln3d.SetDatabaseDefaults()
                                Pln3d.LayerId = _CurLay
                                Pln3d.ColorIndex = 256

                                Dim ChdLst As XmlNodeList = xTrk.ChildNodes

                                If ChdLst.Count > 0 Then

                                    Dim ExtDic As New Dictionary(Of String, String)

                                    For Each xChd As XmlNode In ChdLst

                                        If xChd.InnerText.Length < 256 AndAlso Not ExtDic.ContainsKey(xChd.Name) Then ExtDic.Add(xChd.Name, xChd.InnerText)

                                    Next

                                    SupExtEntity.SetExtended(Pln3d, ExtDic, "DSMW_XDATA")

                                End If

                                _EntLst.Add(Pln3d)

                            End If

                            VerLst.Clear()

                        End If

                    Next

                Next

                Dim WptLst As XmlNodeList = Root.SelectNodes(".//gpx:wpt", GpxMnr)

                For Each xWpt As XmlNode In WptLst

                    Dim Lat As Double = ToDouble(xWpt.Attributes.GetNamedItem("lat").Value)
                    Dim Lon As Double = ToDouble(xWpt.Attributes.GetNamedItem("lon").Value)
                    Dim Ele As Double = 0

                    For Each xChd As XmlNode In xWpt.ChildNodes

                        Select Case xChd.LocalName.ToUpper

                            Case "ELE"

                                Ele = Val(xChd.InnerText)

                        End Select

                    Next

                    Dim P3dIns As New Point3d(Lon, Lat, Ele)
                    Dim Dbp As New DBPoint(P3dIns)

                    Dbp.SetDatabaseDefaults()
                    Dbp.LayerId = _CurLay
                    Dbp.ColorIndex = 256

                    Dim ChdLst As XmlNodeList = xWpt.ChildNodes

                    If ChdLst.Count > 0 Then

                        Dim ExtDic As New Dictionary(Of String, String)

                        ' FILE records the source name before the waypoint's own children; ele is
                        ' left out because it is already the Z value.
                        ExtDic.Add("FILE", SrfNam)

                        For Each xChd As XmlNode In ChdLst

                            If Not xChd.LocalName.ToUpper.Equals("ELE") Then

                                If xChd.InnerText.Length < 256 AndAlso Not ExtDic.ContainsKey(xChd.Name) Then ExtDic.Add(xChd.Name, xChd.InnerText)

                            End If

                        Next

                        SupExtEntity.SetExtended(Dbp, ExtDic, "DSMW_XDATA")

                    End If

                    _EntLst.Add(Dbp)

                Next

                _ValMap = True

                Exit Select

            Case ".KML", ".KMZ"

                Dim KmlFil As String = FilNam
                Dim TmpDir As String = ""

                If Path.GetExtension(FilNam).ToUpper = ".KMZ" Then

                    ' A KMZ is unzipped into a new GUID-named temporary folder. The main file is
                    ' doc.kml, or the only .kml file there when doc.kml is absent.
                    TmpDir = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString.ToUpper)

                    Directory.CreateDirectory(TmpDir)

                    DecompressZip(FilNam, TmpDir)

                    KmlFil = TmpDir & "\doc.kml"

                    If Not File.Exists(KmlFil) Then

                        Dim KmlAry() As String = Directory.GetFiles(TmpDir, "*.kml")

                        If KmlAry.Length = 1 Then KmlFil = KmlAry(0)

                    End If

                End If

                Dim XmlDoc As New XmlDocument

                XmlDoc.Load(KmlFil)
                XmlDoc.Normalize()

                Dim Root As XmlElement = XmlDoc.DocumentElement
                Dim KmlMnr As New XmlNamespaceManager(XmlDoc.NameTable)

                KmlMnr.AddNamespace("kml", XmlDoc.DocumentElement.NamespaceURI)

                ' UniVal from the current system details is passed to KmlPolyStyle whenever a
                ' polyline gets a style.
                Dim UniVal As Integer = Project.SystemDetails("").UniVal
                Dim OvlLst As XmlNodeList = Root.GetElementsByTagName("GroundOverlay")
                Dim PlcLst As XmlNodeList = Root.GetElementsByTagName("Placemark")

                For Each xOvl As XmlNode In OvlLst

                    ' Rot is only declared here and never assigned, so it stays 0 and the
                    ' axis-aligned orientation below is the one used.
                    Dim Alt As Double, Rot As Double
                    Dim ImgFil As String = ""
                    Dim ImgDsc As String = ""
                    Dim LatMin As String = ""
                    Dim LonMin As String = ""
                    Dim LatMax As String = ""
                    Dim LonMax As String = ""

                    For Each xChd As XmlNode In xOvl.ChildNodes

                        Select Case xChd.LocalName.ToUpper

                            Case "ALTITUDE"

                                Alt = CDbl(xChd.InnerText)

                            Case "DESCRIPTION"

                                ImgDsc = xChd.InnerText

                            Case "ICON"

                                ImgFil = xChd("href").InnerText

                            Case "LATLONBOX"

                                LatMax = xChd("north").InnerText
                                LatMin = xChd("south").InnerText
                                LonMax = xChd("east").InnerText
                                LonMin = xChd("west").InnerText

                        End Select

                    Next

                    If GenStrings.IsValid(ImgFil) Then

                        If Path.GetExtension(FilNam).ToUpper = ".KMZ" Then

                            ' For a KMZ the image must resolve inside the extraction folder. The
                            ' href is joined to TmpDir, normalised with GetFullPath and compared
                            ' with the folder path ending in a separator, so a sibling folder
                            ' sharing the prefix does not match. A path that leaves the folder
                            ' empties ImgFil and skips the overlay.
                            Dim ImgBas As String = Path.GetFullPath(TmpDir).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
                            Dim ImgSrc As String = Path.GetFullPath(TmpDir & "\" & ImgFil.Replace("/", "\"))
                            Dim ImgDst As String = DwgPath(ActEdt) & Path.GetFileName(ImgSrc)

                            If ImgSrc.StartsWith(ImgBas, StringComparison.OrdinalIgnoreCase) Then

                                ' The image is copied beside the drawing because the temporary
                                ' folder is deleted at the end of the import. An existing file of
                                ' the same name is reused, not overwritten.
                                If Not File.Exists(ImgDst) Then File.Copy(ImgSrc, ImgDst, False)

                                ImgFil = ImgDst

                            Else

                                ImgFil = String.Empty

                            End If

                        Else

                            Dim ImgDir As String = Path.GetDirectoryName(ImgFil)

                            ' A bare file name is resolved against the KML file's folder; an href
                            ' that already has a folder part is used as it is.
                            If Not GenStrings.IsValid(ImgDir) Then ImgFil = Path.GetDirectoryName(FilNam) & "\" & ImgFil

                        End If

                        If File.Exists(ImgFil) Then

                            Dim ImgDef As RasterImageDef = ImageLoad(ActDbs, ImgFil)

                            If ImgDef IsNot Nothing Then

                                Dim ImgRas As New RasterImage

                                ImgRas.SetDatabaseDefaults()
                                ImgRas.ImageDefId = ImgDef.ObjectId

                                ' The image's lower-left corner is placed at west,south and it is
                                ' sized by the box extents in degrees. For example north 55.2,
                                ' south 55.0, east 12.6 and west 12.3 give SizX 0.3 and SizY 0.2.
                                Dim SizX As Double = Math.Abs(ToDouble(LonMax) - ToDouble(LonMin))
                                Dim SizY As Double = Math.Abs(ToDouble(LatMax) - ToDouble(LatMin))
                                Dim VecX As Vector3d, VecY As Vector3d

                                If Rot = 0 Then

                                    VecX = New Vector3d(SizX, 0, 0)
                                    VecY = New Vector3d(0, SizY, 0)

                                End If

                                ImgRas.Orientation = New CoordinateSystem3d(New Point3d(CDbl(LonMin), CDbl(LatMin), 0), VecX, VecY)

                                If _ExtDat Then

                                    Dim ExtDic As New Dictionary(Of String, String)

                                    ExtDic.Add("ALTITUDE", Alt.ToString("F4"))
                                    ExtDic.Add("DESCRIPTION", ImgDsc)
                                    ExtDic.Add("LATMIN", LatMin)
                                    ExtDic.Add("LONMIN", LonMin)
                                    ExtDic.Add("LATMAX", LatMax)
                                    ExtDic.Add("LONMAX", LonMax)
                                    ' The box values are kept as their original text in xdata, so
                                    ' the degree extent stays available beside the placed image.
                                    ExtDic.Add("TRANSFORM", "NO")

                                    SupExtEntity.SetExtended(ImgRas, ExtDic, "DSMW_XDATA")

                                End If

                                ' ImageTransparency is switched on for every overlay.
                                ImgRas.ImageTransparency = True

                                _EntLst.Add(ImgRas)

                            End If

                        Else

                            EchoString(ActEdt, "DS> Image [" & ImgFil & "] Not Found !!!", True)

                        End If

                    End If

                Next

                Dim StyDic As New Dictionary(Of String, XmlNode)
                Dim StyLst As XmlNodeList = Root.GetElementsByTagName("Style")

                For Each xSty As XmlNode In StyLst

                    ' Styles are indexed by upper-cased id, so styleUrl lookups below ignore case.
                    If xSty.Attributes.Count > 0 Then StyDic.Add(xSty.Attributes("id").Value.ToUpper, xSty)

                Next

                ProgressInit(ActEdt, "Processing:", PlcLst.Count)

                ' Children are handled in document order, and that order matters. A description or
                ' styleUrl affects a geometry only when it comes before it, because Elv, StyUrl
                ' and ExtDic are read at the moment the geometry is built.
                For Each xPlc As XmlNode In PlcLst

                    Dim Ent As Entity = Nothing
                    Dim StyUrl As String = ""
                    ' Elv starts at Double.MinValue and changes only when the description table
                    ' has an ELEVATION row; it is then passed to KmlPolyline.
                    Dim Elv As Double = Double.MinValue
                    Dim ExtDic As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

                    For Each xChd As XmlNode In xPlc.ChildNodes

                        Select Case xChd.LocalName.ToUpper

                            Case "DESCRIPTION"

                                Dim DscStr As String = xChd.InnerText

                                If DscStr.ToLower.Contains("</table>") Then

                                    ' KmlTable turns an HTML description table into "key|value"
                                    ' rows. Only rows with exactly two parts are used, colons are
                                    ' removed from the key, and the first value for a key wins.
                                    Dim TblLst As List(Of String) = KmlTable(DscStr)

                                    For Each TblRow As String In TblLst

                                        Dim RowLst As New List(Of String)(TblRow.Split("|"c))

                                        If RowLst.Count = 2 Then

                                            Dim KeyNam As String = RowLst(0).Replace(":", "")
                                            Dim KeyVal As String = RowLst(1)

                                            If Not ExtDic.ContainsKey(KeyNam) Then ExtDic.Add(KeyNam, KeyVal)

                                            If KeyNam.ToUpper = "ELEVATION" Then Elv = ToDouble(KeyVal)

                                        End If

                                    Next

                                End If

                            Case "EXTENDEDDATA"

                                If _ExtDat Then

                                    For Each xDat As XmlNode In xChd

                                        If xDat.Name.ToUpper = "DATA" Then

                                            ' Data entries use their first attribute as the name
                                            ' and the first child's text as the value. A later
                                            ' entry overwrites an earlier one, unlike description
                                            ' rows.
                                            Dim DatNam As String = xDat.Attributes(0).Value
                                            Dim DatVal As String = xDat.FirstChild.InnerText

                                            If Not ExtDic.ContainsKey(DatNam) Then

                                                ExtDic.Add(DatNam, DatVal)

                                            Else

                                                ExtDic(DatNam) = DatVal

                                            End If

                                        ElseIf xDat.Name.ToUpper = "SCHEMADATA" Then

                                            For Each xSmp As XmlNode In xDat

                                                For Each xAtr As XmlNode In xSmp.Attributes

                                                    ' SchemaData entries are keyed by each attribute
                                                    ' value of a child, with the child's text as the
                                                    ' value; these use Add, so a repeated key throws.
                                                    ExtDic.Add(xAtr.Value, xSmp.InnerText)

                                                Next

                                            Next

                                        End If

                                    Next

                                    SupExtEntity.SetExtended(Ent, ExtDic, "DSMW_XDATA")

                                End If

                            Case "NAME"

                                ExtDic.Add("Name", xChd.InnerText)

                            Case "MULTIGEOMETRY"

                                For Each xGeo As XmlNode In xChd

                                    Select Case xGeo.LocalName.ToUpper

                                        ' Within MultiGeometry each new polygon or line string
                                        ' pushes the previous one into _EntLst before replacing
                                        ' Ent, and the last one is added after the child loop.
                                        ' Points are added at once.
                                        Case "POLYGON", "LINESTRING"

                                            If Ent IsNot Nothing Then _EntLst.Add(Ent)

                                            Ent = KmlPolyline(xGeo, _CurLay, Elv, "")

                                            If Ent IsNot Nothing Then

                                                If StyUrl.Length > 0 Then

                                                    If StyDic.ContainsKey(StyUrl.ToUpper) Then KmlPolyStyle(Ent, StyDic(StyUrl.ToUpper), UniVal)

                                                End If

                                                If _ExtDat Then SupExtEntity.SetExtended(Ent, ExtDic, "DSMW_XDATA")

                                            End If

                                        Case "POINT"

                                            Dim Dbp As DBPoint = KmlPoint(xGeo, _CurLay)

                                            If _ExtDat Then SupExtEntity.SetExtended(Dbp, ExtDic, "DSMW_XDATA")

                                            _EntLst.Add(Dbp)

                                    End Select

                                Next

                            Case "POINT"

                                Ent = KmlPoint(xChd, _CurLay)

                                If _ExtDat Then SupExtEntity.SetExtended(Ent, ExtDic, "DSMW_XDATA")

                            Case "POLYGON", "LINESTRING"

                                Ent = KmlPolyline(xChd, _CurLay, Elv, "")

                                If Ent IsNot Nothing Then

                                    If StyUrl.Length > 0 Then

                                        If StyDic.ContainsKey(StyUrl.ToUpper) Then KmlPolyStyle(Ent, StyDic(StyUrl.ToUpper), UniVal)

                                    End If

                                    If _ExtDat Then SupExtEntity.SetExtended(Ent, ExtDic, "DSMW_XDATA")

                                End If

                            Case "STYLEURL"

                                ' The leading # of a local style reference is removed so it
                                ' matches the Style id keys.
                                StyUrl = xChd.InnerText.Replace("#", "")

                        End Select

                    Next

                    If Ent IsNot Nothing Then _EntLst.Add(Ent)

                    ' The progress bar advances once per Placemark, matching the count given to
                    ' ProgressInit.
                    ProgressBump(ActEdt)

                Next

                ProgressStop(ActEdt)

                ' The temporary folder is deleted with its contents only for KMZ input, after
                ' every image has been copied out.
                If TmpDir.Length > 0 Then Directory.Delete(TmpDir, True)

                _ValMap = True

                Exit Select

            Case ".KOF"

                Dim CodNum As Integer = 0
                ' CodKey starts from DateTimeKey, so 05 points read before any 09 91 line are
                ' still grouped under a key.
                Dim CodKey As String = DateTimeKey(Nothing)
                Dim SrvLst As New List(Of SurveyPoint)
                Dim ClsDic As New Dictionary(Of String, Boolean)
                Dim LinDic As New Dictionary(Of String, List(Of Point3d))
                Dim FilTit As String = Path.GetFileNameWithoutExtension(FilNam)

                Using SR As New StreamReader(FilNam, Encoding.Default)

                    Do While SR.Peek >= 0

                        ' Underscores become spaces, so fields joined by an underscore split like
                        ' spaced fields.
                        Dim Lin As String = StripDouble(SR.ReadLine).Replace("_", " ").Trim
                        Dim StrLst As New List(Of String)(Lin.Split(" "c))

                        ' The first field is the record code; only 05 and 09 records are read and
                        ' every other code is ignored.
                        Select Case StrLst(0)

                            Case "05"

                                Dim SrvPnt As New SurveyPoint

                                SrvPnt.Point = "<Auto>"

                                ' A five-field 05 line has no code of its own and joins the
                                ' current CodKey. A longer line takes field 2 as a new CodKey,
                                ' which then also applies to following five-field lines. In both
                                ' layouts northing comes before easting.
                                If StrLst.Count = 5 Then

                                    SrvPnt.Northing = ToDouble(StrLst(2))
                                    SrvPnt.Easting = ToDouble(StrLst(3))
                                    SrvPnt.Elevation = ToDouble(StrLst(4))
                                    SrvPnt.RawDescription = "C:" & CodKey

                                ElseIf StrLst.Count > 5 Then

                                    CodKey = StrLst(2)
                                    SrvPnt.Northing = ToDouble(StrLst(3))
                                    SrvPnt.Easting = ToDouble(StrLst(4))
                                    SrvPnt.Elevation = ToDouble(StrLst(5))
                                    SrvPnt.RawDescription = "C:" & CodKey & " S:" & StrLst(1)

                                End If

                                SrvLst.Add(SrvPnt)

                                If GenStrings.IsValid(CodKey) Then

                                    ' Easting becomes X and northing Y.
                                    Dim P3dPnt As New Point3d(SrvPnt.Easting, SrvPnt.Northing, SrvPnt.Elevation)

                                    If Not LinDic.ContainsKey(CodKey) Then

                                        LinDic.Add(CodKey, New List(Of Point3d)(New Point3d() {P3dPnt}))

                                    Else

                                        LinDic(CodKey).Add(P3dPnt)

                                    End If

                                End If

                            Case "09"

                                ' 09 91 starts a new key of FilTit plus a four-digit counter, so a
                                ' file named ROAD gives ROAD0001, ROAD0002 and so on. 96 and 99
                                ' record the current key in ClsDic as True or False and then clear
                                ' it.
                                If StrLst(1) = "91" Then

                                    CodNum = CodNum + 1
                                    CodKey = FilTit & CodNum.ToString("0000")

                                ElseIf StrLst(1) = "96" Then

                                    ClsDic(CodKey) = True
                                    CodKey = ""

                                ElseIf StrLst(1) = "99" Then

                                    ClsDic(CodKey) = False
                                    CodKey = ""

                                End If

                        End Select

                    Loop

                    ' When no 96 or 99 record was seen, every key is entered in ClsDic as False.
                    If ClsDic.Count = 0 Then

                        For Each KvpLin As KeyValuePair(Of String, List(Of Point3d)) In LinDic

                            ClsDic.Add(KvpLin.Key, False)

                        Next

                    End If

                    SR.Close()

                End Using

                If LinDic.Count > 0 Then

                    For Each KvpLin As KeyValuePair(Of String, List(Of Point3d)) In LinDic

                        ' Each key's points become one polyline in the order they were read.
                        ' ColorIndex is not set here, unlike most other readers.
                        If SupExtPoint3d.IsFlat(KvpLin.Value, -1) Then

                            Dim Pln As New Polyline(KvpLin.Value.Count)

                            Pln.SetDatabaseDefaults()

                            For Cnt = 0 To KvpLin.Value.Count - 1

                                With KvpLin.Value(Cnt)

                                    Pln.AddVertexAt(Cnt, New Point2d(.X, .Y), 0, 0, 0)

                                End With

                            Next

                            Pln.Elevation = KvpLin.Value(0).Z
                            Pln.LayerId = _CurLay

                            _EntLst.Add(Pln)

                        Else

                            Dim Pln3d As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(KvpLin.Value), False)

                            Pln3d.SetDatabaseDefaults()
                            Pln3d.LayerId = _CurLay

                            _EntLst.Add(Pln3d)

                        End If

                    Next

                End If

                _ValMap = True

            Case ".LIN"

            Case ".MIF" ' MapInfo MIF-MID

                Dim Lin As String = ""
                ' PenClr is parsed from PEN lines, but the entities below still use colour 256.
                Dim PenClr As Long = 256
                Dim DlmStr As String = ","
                ' ColLst keeps the column names from the COLUMNS header in order, and the .mid
                ' reader pairs values with them by position.
                Dim ColLst As New List(Of String)

                Using SR As New StreamReader(FilNam)

                    Do While SR.Peek >= 0

                        Lin = SR.ReadLine

                        If Lin IsNot Nothing AndAlso Lin.Length > 0 Then

                            Lin = StripDouble(Lin.Trim)

                            Dim StrLst As New List(Of String)(Lin.Split(" "c))

                            Select Case StrLst(0).ToUpper

                                Case "COLUMNS"

                                    ' COLUMNS n is followed by n lines whose first word is a
                                    ' column name.
                                    Dim ColCnt As Integer = CInt(StrLst(1))

                                    For Cnt = 1 To ColCnt

                                        Lin = SR.ReadLine.Trim
                                        StrLst = New List(Of String)(Lin.Split(" "c))

                                        ColLst.Add(StrLst(0))

                                    Next

                                Case "DELIMITER"

                                    ' The delimiter has its quotes removed and is used to split
                                    ' .mid rows; only its first character takes part in the split.
                                    DlmStr = StrLst(1).Replace("""", "")

                                Case "PEN"

                                    PenClr = STR2RGB(StrLst(1).Replace("(", "").Replace(")", ""))

                                Case "LINE"

                                    ' LINE carries the start and end X Y on the same line; the
                                    ' line is drawn at Z 0.
                                    Dim P3dSrt As New Point3d(CDbl(StrLst(1)), CDbl(StrLst(2)), 0)
                                    Dim P3dEnd As New Point3d(CDbl(StrLst(3)), CDbl(StrLst(4)), 0)
                                    Dim NewLin As New Line(P3dSrt, P3dEnd)

                                    NewLin.SetDatabaseDefaults()
                                    NewLin.LayerId = _CurLay
                                    NewLin.ColorIndex = 256

                                    _EntLst.Add(NewLin)

                                Case "POINT"

                                    Dim P3dIns As New Point3d(CDbl(StrLst(1)), CDbl(StrLst(2)), 0)
                                    Dim Dbp As New DBPoint(P3dIns)

                                    Dbp.SetDatabaseDefaults()
                                    Dbp.LayerId = _CurLay
                                    Dbp.ColorIndex = 256

                                    _EntLst.Add(Dbp)

                                Case "PLINE", "REGION"

                                    Dim SecCnt As Integer = 1
                                    Dim VerCnt As Integer = -1

                                    ' "PLINE 3" gives one section of three vertex lines with the
                                    ' count on the header. "PLINE MULTIPLE 2" and "REGION 2" give
                                    ' two sections, each starting with its own count line.
                                    If StrLst(0).ToUpper = "REGION" Then

                                        SecCnt = CInt(StrLst(1))

                                    ElseIf StrLst(1).ToUpper = "MULTIPLE" Then

                                        SecCnt = CInt(StrLst(2))

                                    Else

                                        VerCnt = CInt(StrLst(1))

                                    End If

                                    For Sec = 1 To SecCnt

                                        ' A section count is read from its own line whenever the
                                        ' count was not on the header or there are several
                                        ' sections.
                                        If VerCnt = -1 Or SecCnt > 1 Then VerCnt = CInt(SR.ReadLine.Trim)

                                        Dim Pln As New Polyline(VerCnt)

                                        Pln.SetDatabaseDefaults()

                                        ' Each vertex line holds X and Y separated by a space,
                                        ' after StripDouble.
                                        For Cnt = 0 To VerCnt - 1

                                            Lin = StripDouble(SR.ReadLine.Trim)

                                            Dim CrdAry() As String = Lin.Split(" "c)

                                            Pln.AddVertexAt(Cnt, New Point2d(CDbl(CrdAry(0)), CDbl(CrdAry(1))), 0, 0, 0)

                                        Next

                                        Pln.Elevation = 0
                                        Pln.LayerId = _CurLay
                                        Pln.ColorIndex = 256

                                        _EntLst.Add(Pln)

                                    Next

                            End Select

                        End If

                    Loop

                    SR.Close()

                End Using

                _ValMap = True

                ' The attribute file shares the base name and folder, with the extension .mid.
                Dim MidFil As String = Path.ChangeExtension(FilNam, ".mid")

                If File.Exists(MidFil) Then

                    Dim EntIdx As Integer = 0
                    Dim EntObj As New List(Of Object)

                    Using SR As New StreamReader(MidFil, Encoding.Default)

                        Do While SR.Peek >= 0

                            Dim MidLin As String = SR.ReadLine
                            Dim ValLst As New List(Of String)(MidLin.Split(CChar(DlmStr)))
                            Dim ExtDic As New Dictionary(Of String, String)

                            For Cnt = 0 To ColLst.Count - 1

                                Dim ColNam As String = ColLst(Cnt)
                                Dim ColVal As String = UnQuote(ValLst(Cnt))

                                ExtDic.Add(ColNam, ColVal)

                            Next

                            ' Rows are applied to _EntLst by position from index 0, so they match
                            ' only while _EntLst holds this file's entities alone, one per row, in
                            ' creation order.
                            Dim Ent As Entity = _EntLst(EntIdx)

                            SupExtEntity.SetExtended(Ent, ExtDic, "DSMW_XDATA")

                            EntObj.Add(Ent)

                            EntIdx = EntIdx + 1

                        Loop

                        SR.Close()

                    End Using

                End If

            Case ".NYL"

            Case ".OSM"

                Dim OSMDoc As New XmlDocument

                OSMDoc.Load(FilNam)
                OSMDoc.Normalize()

                Dim OSMRoot As XmlElement = OSMDoc.DocumentElement
                Dim GmlMnr As XmlNamespaceManager = New XmlNamespaceManager(OSMDoc.NameTable)

                GmlMnr.AddNamespace("osm", OSMDoc.DocumentElement.NamespaceURI)

                Dim NodDic As New Dictionary(Of Long, Point3d)
                Dim NodLst As XmlNodeList = OSMRoot.SelectNodes(".//osm:node", GmlMnr)

                ' All nodes are indexed by id first, because ways refer to nodes only by id.
                For Each xNod As XmlNode In NodLst

                    Dim ID As Long = CLng(xNod.Attributes.GetNamedItem("id").Value)
                    Dim X As Double = CDbl(xNod.Attributes.GetNamedItem("lon").Value)
                    Dim Y As Double = CDbl(xNod.Attributes.GetNamedItem("lat").Value)

                    NodDic.Add(ID, New Point3d(X, Y, 0))

                Next

                Dim WayLst As XmlNodeList = OSMRoot.SelectNodes(".//osm:way", GmlMnr)

                For Each xWay As XmlNode In WayLst

                    Dim PntLst As New List(Of Point3d)
                    Dim NdsLst As XmlNodeList = xWay.SelectNodes("nd", GmlMnr)

                    For Each xNod As XmlNode In NdsLst

                        Dim ID As Long = CLng(xNod.Attributes.GetNamedItem("ref").Value)

                        ' A way that refers to a node id not present in the file makes the
                        ' dictionary lookup throw KeyNotFoundException.
                        PntLst.Add(NodDic(ID))

                    Next

                    Dim ExtDic As New Dictionary(Of String, String)

                    ' The way's id and every k/v tag become xdata; a tag key repeated within one
                    ' way, or equal to OSMID, makes Add throw.
                    ExtDic.Add("OSMID", xWay.Attributes.GetNamedItem("id").Value)

                    Dim TagLst As XmlNodeList = xWay.SelectNodes("tag", GmlMnr)

                    For Each xTag As XmlNode In TagLst

                        Dim K As String = xTag.Attributes.GetNamedItem("k").Value, V As String = xTag.Attributes.GetNamedItem("v").Value

                        ExtDic.Add(K, V)

                    Next

                    ' Ways with fewer than two nodes produce nothing. Closed ways keep their
                    ' repeated end node and are not marked Closed.
                    If PntLst.Count > 1 Then

                        Dim Pln As New Polyline(PntLst.Count)

                        Pln.SetDatabaseDefaults()

                        For Num As Long = 0 To PntLst.Count - 1

                            With PntLst(CInt(Num))

                                Pln.AddVertexAt(CInt(Num), New Point2d(.X, .Y), 0, 0, 0)

                            End With

                        Next

                        Pln.Elevation = PntLst(0).Z
                        Pln.LayerId = _CurLay
                        Pln.ColorIndex = 256

                        SupExtEntity.SetExtended(Pln, ExtDic, "DSMW_XDATA")

                        _EntLst.Add(Pln)

                        PntLst.Clear()

                    End If

                Next

                _ValMap = True

                Exit Select

            Case ".PLN"

                Dim SSAStr As String = ""

                Using SR As New StreamReader(FilNam)

                    SSAStr = SR.ReadToEnd

                    ' Only text that starts with POLYLINE is read; any other .PLN content adds
                    ' nothing, though _ValMap is still set.
                    If SSAStr.ToUpper.StartsWith("POLYLINE") Then

                        Dim CncNum As Integer = 7, VerLst As New List(Of Point3d)
                        ' The text is split on CR, and the LF left at the start of each piece is
                        ' removed inside the loop.
                        Dim VerAry() As String = SSAStr.Split(CChar(vbCr))

                        For VerNum As UInteger = 0 To CUInt(VerAry.Length - 1)

                            VerAry(CInt(VerNum)) = VerAry(CInt(VerNum)).Replace(vbLf, "")

                            Dim Opt As Boolean = False

                            ' A blank piece or a POLYLINE header flushes the collected vertices.
                            ' The empty last piece produced by a trailing line break flushes the
                            ' final polyline.
                            If VerAry(CInt(VerNum)).Length = 0 Then

                                Opt = True

                            Else

                                If VerAry(CInt(VerNum)).ToUpper.StartsWith("POLYLINE") Then Opt = True

                            End If

                            If Opt Then

                                If VerLst.Count > 1 Then

                                    If SupExtPoint3d.IsFlat(VerLst, -1) Then

                                        Dim Pln As New Polyline(VerLst.Count)

                                        Pln.SetDatabaseDefaults()

                                        For Cnt = 0 To VerLst.Count - 1

                                            With VerLst(Cnt)

                                                Pln.AddVertexAt(Cnt, New Point2d(.X, .Y), 0, 0, 0)

                                            End With

                                        Next

                                        Pln.Elevation = VerLst(0).Z
                                        Pln.LayerId = _CurLay
                                        ' CncNum still holds the colour from the header that
                                        ' opened this polyline, because it is updated only after
                                        ' the flush.
                                        Pln.ColorIndex = CncNum

                                        _EntLst.Add(Pln)

                                    Else

                                        Dim Pln As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(VerLst), False)

                                        Pln.SetDatabaseDefaults()

                                        Pln.LayerId = _CurLay
                                        Pln.ColorIndex = CncNum

                                        _EntLst.Add(Pln)

                                    End If

                                    VerLst.Clear()

                                End If

                                If VerAry(CInt(VerNum)).Length > 0 Then

                                    Dim StrAry() As String = VerAry(CInt(VerNum)).Split(","c)

                                    ' The second comma field of a header is the colour for the
                                    ' following vertices; for example "POLYLINE,3" sets CncNum to
                                    ' 3.
                                    CncNum = GenStrings.ToInteger(StrAry(1))
                                    VerLst.Clear()

                                End If

                            Else

                                ' Any other piece is a vertex read in X, Y, Z order.
                                VerLst.Add(Str2P3D(VerAry(CInt(VerNum)), "XYZ"))

                            End If

                        Next

                    End If

                    SR.Close()

                End Using

                _ValMap = True

                Exit Select

            Case ".SHP"     ' Shape File

                Using ShpFil As New ShapeFile

                    ShpFil.Open(FilNam)

                    Dim EntCnt As Integer = CInt(ShpFil.Count), EntTyp As Integer = ShpFil.FileType

                    If ShpFil.FileType = ShapeSupport.ShapeType.Point Or _
                            EntTyp = ShapeSupport.ShapeType.PointZ Then

                        For Cnt = 0 To EntCnt - 1

                            Dim P3dIns As Point3d = ShpFil.ReadPoint(Cnt)
                            Dim Dbp As New DBPoint(P3dIns)

                            Dbp.SetDatabaseDefaults()
                            Dbp.LayerId = _CurLay
                            Dbp.ColorIndex = 256

                            ' Attributes come from ShpFil.ReadData for the same record index and
                            ' are written only when _ExtDat is set.
                            If _ExtDat Then SupExtEntity.SetExtended(Dbp, ShpFil.ReadData(Cnt), "DSMW_XDATA")

                            _EntLst.Add(Dbp)

                        Next

                    ElseIf ShpFil.FileType = ShapeSupport.ShapeType.Polyline Or _
                           ShpFil.FileType = ShapeSupport.ShapeType.Polygon Or _
                           ShpFil.FileType = ShapeSupport.ShapeType.PolylineZ Or _
                           ShpFil.FileType = ShapeSupport.ShapeType.PolygonZ Then

                        Dim VerLstLst As List(Of List(Of Point3d))

                        For Cnt = 0 To EntCnt - 1

                            ' ReadPoints returns one vertex list per part of a record; each part
                            ' with two or more vertices becomes its own entity, and each part
                            ' receives that record's attributes.
                            VerLstLst = ShpFil.ReadPoints(Cnt)

                            If VerLstLst.Count > 0 Then

                                For Each VerLst As List(Of Point3d) In VerLstLst

                                    If VerLst.Count > 1 Then

                                        Dim Closed As Boolean = False

                                        ' A last vertex equal to the first is dropped and the
                                        ' entity is marked closed instead, so the closing edge is
                                        ' not stored twice; Equals compares exactly, with no
                                        ' tolerance.
                                        If VerLst.Item(VerLst.Count - 1).Equals(VerLst.Item(0)) Then

                                            VerLst.RemoveAt(VerLst.Count - 1)

                                            Closed = True

                                        End If

                                        ' File codes 13 and 15 give 3D polylines that keep every
                                        ' Z; every other code gives 2D polylines at the first
                                        ' vertex's Z.
                                        If ShpFil.FileCode = 13 Or _
                                                ShpFil.FileCode = 15 Then

                                            Dim Pln As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(VerLst), Closed)

                                            Pln.SetDatabaseDefaults()

                                            Pln.LayerId = _CurLay
                                            Pln.ColorIndex = 256

                                            If _ExtDat Then SupExtEntity.SetExtended(Pln, ShpFil.ReadData(Cnt), "DSMW_XDATA")

                                            _EntLst.Add(Pln)

                                        Else

                                            Dim Pln As New Polyline(VerLst.Count)

                                            Pln.SetDatabaseDefaults()

                                            For VerCnt = 0 To VerLst.Count - 1

                                                Pln.AddVertexAt(VerCnt, SupExtPoint3d.To2D(VerLst.Item(VerCnt)), 0, 0, 0)

                                            Next

                                            Pln.Elevation = VerLst(0).Z
                                            Pln.LayerId = _CurLay
                                            Pln.ColorIndex = 256
                                            Pln.Closed = Closed

                                            If _ExtDat Then SupExtEntity.SetExtended(Pln, ShpFil.ReadData(Cnt), "DSMW_XDATA")

                                            _EntLst.Add(Pln)

                                        End If

                                    End If

                                Next

                            End If

                        Next

                    End If

                    ' Errors collected by ShapeFile are echoed after the import and do not change
                    ' _ValMap.
                    Dim Errors As List(Of String) = ShpFil.ErrorList

                    If Errors.Count <> 0 Then

                        EchoString(ActEdt, "DS> Errors: " & Path.GetFileNameWithoutExtension(FilNam), True)

                        For Each ErrMsg As String In Errors

                            EchoString(ActEdt, "  " & ErrMsg, True)

                        Next

                    End If

                End Using

                _ValMap = True

                Exit Select

            Case ".SOS" ' SurfCAD

                _ValMap = True

                Dim HgtDbl As Double
                Dim VerLst As New List(Of Point3d)

                Using SR As New StreamReader(FilNam, Encoding.Default)

                    While SR.Peek >= 0

                        Dim Lin As String = SR.ReadLine.Trim

                        ' Lines starting with a dot are control lines, and each one first flushes
                        ' the pending vertices.
                        If Lin.StartsWith(".") Then

                            If VerLst.Count > 1 Then

                                If SupExtPoint3d.IsFlat(VerLst, -1) Then

                                    Dim Pln As New Polyline(VerLst.Count)

                                    Pln.SetDatabaseDefaults()

                                    For Cnt = 0 To VerLst.Count - 1

                                        With VerLst(Cnt)

                                            Pln.AddVertexAt(Cnt, New Point2d(.X, .Y), 0, 0, 0)

                                        End With

                                    Next

                                    Pln.Elevation = VerLst(0).Z
                                    Pln.LayerId = _CurLay

                                    _EntLst.Add(Pln)

                                Else

                                    Dim Pln3d As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(VerLst), False)

                                    Pln3d.SetDatabaseDefaults()
                                    Pln3d.LayerId = _CurLay

                                    _EntLst.Add(Pln3d)

                                End If

                                VerLst.Clear()
                                ' The height is reset after a flush, so a new line without its own
                                ' height starts at 0.
                                HgtDbl = 0

                            End If

                            If Lin.StartsWith("..HØYDE") Then

                                ' A ..HØYDE line sets the height for the following vertices from
                                ' its last word.
                                HgtDbl = CDbl(SplitLast(Lin, " "))

                            End If

                        Else

                            ' Values are stored scaled by 100 and the first field is the Y value.
                            ' For example "650012 120034 1500" gives X 1200.34, Y 6500.12 and Z
                            ' 15.00.
                            Dim StrLst As New List(Of String)(Lin.Split(" "c))
                            Dim LinY As Double = ToDouble(StrLst.Item(1)) / 100
                            Dim LinX As Double = ToDouble(StrLst.Item(0)) / 100

                            If StrLst.Count > 2 Then

                                ' A third field starting with ... is not a height, so the last
                                ' height stays in effect; vertices without a third field also keep
                                ' it.
                                If Not StrLst.Item(2).StartsWith("...") Then

                                    HgtDbl = ToDouble(StrLst.Item(2)) / 100

                                End If

                            End If

                            VerLst.Add(New Point3d((LinY), (LinX), (HgtDbl)))

                        End If

                    End While

                    SR.Close()

                End Using

            Case ".TAB"

                Dim FctPth As String = Path.GetTempPath & "Tab2Tab.exe"
                ' The converter is unpacked from SupportExec.bin in the application folder into
                ' the temporary folder for this call.
                Dim FctFil As String = My.Application.Info.DirectoryPath & "\" & "SupportExec.bin"

                DecompressFile(FctFil, Path.GetFileName(FctPth), Path.GetTempPath)

                Dim MifFil As String = Path.GetTempPath & "Tab2Tab.mif", MidFil As String = Path.GetTempPath & "Tab2Tab.mid"

                ' Old output is deleted first, so File.Exists below reflects only this run of the
                ' converter.
                File.Delete(MifFil)

                Using Prc As New Process

                    With Prc

                        .StartInfo.UseShellExecute = False
                        .StartInfo.RedirectStandardOutput = True
                        .StartInfo.CreateNoWindow = True
                        ' Both paths are wrapped in double quotes, so names containing spaces
                        ' reach the converter as single arguments.
                        .StartInfo.Arguments = InQuotes(FilNam, """") & " " & InQuotes(MifFil, """")
                        .StartInfo.FileName = FctPth
                        .Start()
                        ' WaitForExit blocks until the converter has finished, so the MIF and MID
                        ' files are complete before Import reads them.
                        .WaitForExit()

                    End With

                End Using

                If File.Exists(MifFil) Then

                    ' The recursive call goes through the .MIF reader, which also picks up
                    ' Tab2Tab.mid as its attribute file and prints its own timing message.
                    Import(MifFil)

                End If

                ' The MIF, the MID and the unpacked converter are all removed, whether or not the
                ' conversion produced output.
                File.Delete(MifFil)
                File.Delete(MidFil)
                File.Delete(FctPth)

                _ValMap = True

                Exit Select

            Case ".TIT"

                Dim PntNum As Integer = 0
                Dim ArcLst As New List(Of Segment)

                Using SR As New StreamReader(FilNam, Encoding.Default)

                    Dim Lin1 As String, Lin2 As String
                    Dim PosLin1X As String, PosLin1Y As String, PosLin1Z As String, PosLin1Br As String, PosLin1Cr As String
                    Dim PosLin2X As String, PosLin2Y As String, PosLin2Br As String, PosLin2Cr As String, PosLin2Z As String
                    Dim SegArc As Segment

                    ' Each segment uses two consecutive lines whose fields are 11 characters wide,
                    ' starting at column 3.
                    While SR.Peek >= 0

                        PntNum = 3
                        Lin1 = SR.ReadLine

                        PosLin1Y = Lin1.Substring(PntNum, 11).Trim
                        PntNum = PntNum + 11

                        PosLin1X = Lin1.Substring(PntNum, 11).Trim
                        PntNum = PntNum + 11

                        PosLin1Z = Lin1.Substring(PntNum, 11).Trim
                        PntNum = PntNum + 11

                        PosLin1Br = Lin1.Substring(PntNum, 11).Trim
                        PntNum = PntNum + 11

                        PosLin1Cr = Lin1.Substring(PntNum, 11).Trim
                        PntNum = PntNum + 11

                        PntNum = 3
                        Lin2 = SR.ReadLine

                        PosLin2X = Lin2.Substring(PntNum, 11).Trim
                        PntNum = PntNum + 11

                        PosLin2Y = Lin2.Substring(PntNum, 11).Trim
                        PntNum = PntNum + 11

                        PosLin2Br = Lin2.Substring(PntNum, 11).Trim
                        PntNum = PntNum + 11

                        PosLin2Cr = Lin2.Substring(PntNum, 11).Trim
                        PntNum = PntNum + 11

                        PosLin2Z = Lin1.Substring(PntNum, 11).Trim
                        PntNum = PntNum + 11

                        ' Only fields from the second line feed the Segment: its second and first
                        ' fields, then its fourth and third.
                        SegArc = New Segment(CDbl(PosLin2Y), CDbl(PosLin2X), CDbl(PosLin2Cr), CDbl(PosLin2Br))
                        ArcLst.Add(SegArc)

                    End While

                    SR.Close()

                End Using

                If ArcLst.Count > 0 Then

                    ' SegmentList.ToPolyline builds a single polyline from all segments in file
                    ' order. Layer and colour stay at the database defaults.
                    Dim NewPln As Polyline = SegmentList.ToPolyline(ArcLst)

                    NewPln.SetDatabaseDefaults()

                    _EntLst.Add(NewPln)

                End If

                _ValMap = True

            Case ".XML" ' LandXML

                Dim XmlDoc As XmlDocument = New XmlDocument()

                XmlDoc.Load(FilNam)
                XmlDoc.Normalize()

                Dim Root As XmlElement = XmlDoc.DocumentElement
                Dim GmlMnr As XmlNamespaceManager = New XmlNamespaceManager(XmlDoc.NameTable)

                GmlMnr.AddNamespace("lx", XmlDoc.DocumentElement.NamespaceURI)

                ' Alignment geometry goes to a layer named after the file with -Alignments.
                Dim LayCntId As ObjectId = LayerAdd(ActDbs, SrfNam & "-Alignments", -1)
                Dim AlgLstLst As XmlNodeList = Root.SelectNodes(".//lx:Alignments", GmlMnr)

                For Each xAlgMbr As XmlNode In AlgLstLst

                    Dim AlgLst As XmlNodeList = xAlgMbr.SelectNodes(".//lx:Alignment", GmlMnr)

                    For Each xAlg As XmlNode In AlgLst

                        ' Only the first CoordGeom below each Alignment is read.
                        Dim GomNod As XmlNode = xAlg.SelectSingleNode(".//lx:CoordGeom", GmlMnr)
                        Dim GomRowLst As XmlNodeList = GomNod.ChildNodes

                        For Each xGomRow As XmlNode In GomRowLst

                            Select Case xGomRow.Name

                                Case "Line"

                                    Dim NewLin As New Line() With {.LayerId = LayCntId, .ColorIndex = 256}

                                    For Each xNod As XmlNode In xGomRow.ChildNodes

                                        Select Case xNod.Name.ToUpper

                                            Case "START"

                                                ' Start and End are read with Str2P3D using the NEZ
                                                ' field order.
                                                NewLin.StartPoint = Str2P3D(xNod.InnerText, "NEZ")

                                            Case "END"

                                                NewLin.EndPoint = Str2P3D(xNod.InnerText, "NEZ")

                                        End Select

                                    Next

                                    _EntLst.Add(NewLin)

                                Case "Curve"

                                    Dim Clk As Boolean, Rad As Double, PntSrt As Point3d, PntCen As Point3d, PntEnd As Point3d

                                    For Each xAtr As XmlNode In xGomRow.Attributes

                                        Select Case xAtr.Name.ToUpper

                                            Case "ROT"

                                                ' Clk is True only for a rot value of cw, in any
                                                ' letter case; any other value, or none, gives a
                                                ' counter-clockwise curve.
                                                Clk = CBool(IIf(xAtr.Value.ToUpper = "CW", True, False))

                                            Case "RADIUS"

                                                Rad = CDbl(xAtr.Value)

                                        End Select

                                    Next

                                    For Each xNod As XmlNode In xGomRow.ChildNodes

                                        Select Case xNod.Name.ToUpper

                                            Case "START"

                                                PntSrt = Str2P3D(xNod.InnerText, "NEZ")

                                            Case "CENTER"

                                                PntCen = Str2P3D(xNod.InnerText, "NEZ")

                                            Case "END"

                                                PntEnd = Str2P3D(xNod.InnerText, "NEZ")

                                        End Select

                                    Next

                                    Dim NewArc As Arc = Nothing, AxsDir As New Vector3d(0, 0, 1)

                                    ' An Arc always runs counter-clockwise from its start angle to
                                    ' its end angle, so a clockwise curve is built from the end
                                    ' angle to the start angle, which covers the same span.
                                    If Clk Then

                                        NewArc = New Arc(PntCen, AxsDir, Rad, AngleMath(PntCen, PntEnd), AngleMath(PntCen, PntSrt))

                                    Else

                                        NewArc = New Arc(PntCen, AxsDir, Rad, AngleMath(PntCen, PntSrt), AngleMath(PntCen, PntEnd))

                                    End If

                                    NewArc.SetDatabaseDefaults()
                                    NewArc.LayerId = LayCntId
                                    NewArc.ColorIndex = 256

                                    _EntLst.Add(NewArc)

                            End Select

                        Next

                    Next

                Next

                Dim LayPclId As ObjectId = LayerAdd(ActDbs, SrfNam & "-Parcels", -1)
                Dim PclLstLst As XmlNodeList = Root.SelectNodes(".//lx:Parcels", GmlMnr)

                For Each xPclMbr As XmlNode In PclLstLst

                    Dim PclLst As XmlNodeList = xPclMbr.SelectNodes(".//lx:Parcel", GmlMnr)

                    For Each xPcl As XmlNode In PclLst

                        Dim GomNod As XmlNode = xPcl.SelectSingleNode(".//lx:CoordGeom", GmlMnr)
                        ' Parcels without name or area attributes make GetNamedItem return Nothing
                        ' and .Value throw.
                        Dim PclNam As String = xPcl.Attributes.GetNamedItem("name").Value
                        Dim PclAre As String = xPcl.Attributes.GetNamedItem("area").Value
                        Dim GomRowLst As XmlNodeList

                        If xPcl.FirstChild.InnerText.Length < 60 Then ' AC Algorithm nominal limit

                            Dim LblTxt As New MText

                            With LblTxt

                                .Attachment = AttachmentPoint.MiddleCenter
                                .Height = 2
                                .Contents = "Parcel: " & PclNam & vbCrLf & "Area: " & PclAre
                                ' The label is centred at the point given by the parcel's first
                                ' child, drawn at a fixed height of 2.
                                .Location = Str2P3D(xPcl.FirstChild.InnerText, "NEZ")
                                .LayerId = LayPclId
                                .ColorIndex = 256

                            End With

                            _EntLst.Add(LblTxt)

                        End If

                        GomRowLst = GomNod.ChildNodes

                        For Each xGomRow As XmlNode In GomRowLst

                            Select Case xGomRow.Name

                                Case "Line"

                                    Dim NewLin As New Line()

                                    For Each xNod As XmlNode In xGomRow.ChildNodes

                                        Select Case xNod.Name.ToUpper

                                            Case "START"

                                                NewLin.StartPoint = Str2P3D(xNod.InnerText, "NEZ")

                                            Case "END"

                                                NewLin.EndPoint = Str2P3D(xNod.InnerText, "NEZ")

                                        End Select

                                    Next

                                    _EntLst.Add(NewLin)

                                Case "Curve"

                                    Dim Clk As Boolean, Rad As Double, PntSrt As Point3d, PntCen As Point3d, PntEnd As Point3d

                                    For Each xAtr As XmlNode In xGomRow.Attributes

                                        Select Case xAtr.Name.ToUpper

                                            Case "ROT"

                                                Clk = CBool(IIf(xAtr.Value.ToUpper = "CW", True, False))

                                            Case "RADIUS"

                                                Rad = CDbl(xAtr.Value)

                                        End Select

                                    Next

                                    For Each xNod As XmlNode In xGomRow.ChildNodes

                                        Select Case xNod.Name.ToUpper

                                            Case "START"

                                                PntSrt = Str2P3D(xNod.InnerText, "NEZ")

                                            Case "CENTER"

                                                PntCen = Str2P3D(xNod.InnerText, "NEZ")

                                            Case "END"

                                                PntEnd = Str2P3D(xNod.InnerText, "NEZ")

                                        End Select

                                    Next

                                    Dim NewArc As Arc = Nothing, AxsDir As New Vector3d(0, 0, 1)

                                    If Clk Then

                                        NewArc = New Arc(PntCen, AxsDir, Rad, AngleMath(PntCen, PntEnd), AngleMath(PntCen, PntSrt))

                                    Else

                                        NewArc = New Arc(PntCen, AxsDir, Rad, AngleMath(PntCen, PntSrt), AngleMath(PntCen, PntEnd))

                                    End If

                                    NewArc.SetDatabaseDefaults()

                                    _EntLst.Add(NewArc)

                            End Select

                        Next

                    Next

                Next

                Dim SrfCntLst As XmlNodeList = Root.SelectNodes(".//lx:Surfaces", GmlMnr)

                For Each Mbr As XmlNode In SrfCntLst

                    Dim SrfLst As XmlNodeList = Mbr.SelectNodes(".//lx:Surface", GmlMnr)

                    For Each xSrf As XmlNode In SrfLst

                        ' Surface point ids map to coordinates so faces can refer to them by id.
                        Dim PntKey As New Dictionary(Of Integer, Point3d)
                        Dim SurNam As String = xSrf.Attributes.GetNamedItem("name").Value
                        Dim PntNod As XmlNode = xSrf.SelectSingleNode(".//lx:Pnts", GmlMnr)

                        If PntNod IsNot Nothing Then

                            For Each xPnt As XmlNode In PntNod

                                Dim SrvPntId As Integer = CInt(xPnt.Attributes.GetNamedItem("id").Value)

                                PntKey.Add(SrvPntId, Str2P3D(xPnt.InnerText, "NEZ"))

                            Next

                            ' Each surface gets its own layers, named from the file, the surface
                            ' name and the kind of data.
                            Dim LayFacId As ObjectId = LayerAdd(ActDbs, SrfNam & "-" & SurNam & "-Faces", -1)
                            Dim FacLst As XmlNode = xSrf.SelectSingleNode(".//lx:Faces", GmlMnr)

                            For Each xFac As XmlNode In FacLst

                                Dim NewFac As Face

                                NewFac = New Face()
                                NewFac.SetDatabaseDefaults()
                                NewFac.LayerId = LayFacId
                                NewFac.ColorIndex = 256

                                ' Each face lists three point ids. The fourth vertex repeats the
                                ' first, so the face has three distinct corners. An id missing
                                ' from Pnts makes the lookup throw.
                                Dim BrkStrAry() As String = xFac.InnerText.Trim.Split(" "c)

                                NewFac.SetVertexAt(0, PntKey(GenStrings.ToInteger(BrkStrAry(0))))
                                NewFac.SetVertexAt(1, PntKey(GenStrings.ToInteger(BrkStrAry(1))))
                                NewFac.SetVertexAt(2, PntKey(GenStrings.ToInteger(BrkStrAry(2))))
                                NewFac.SetVertexAt(3, PntKey(GenStrings.ToInteger(BrkStrAry(0))))

                                _EntLst.Add(NewFac)

                            Next

                        End If

                        Dim BrkLstLst As XmlNode = xSrf.SelectSingleNode(".//lx:Breaklines", GmlMnr)

                        If BrkLstLst IsNot Nothing Then

                            Dim LayBrkId As ObjectId = LayerAdd(ActDbs, SrfNam & "-" & SurNam & "-Breaklines", -1)

                            For Each xBrkLst As XmlNode In BrkLstLst

                                Dim BrkLin() As String = xBrkLst.InnerText.Trim.Split(" "c)
                                ' The count is the number of triples; for example "x y z x y z"
                                ' has UBound 5, so (5+1)/3 gives 2 points.
                                Dim BrkCnt As Integer = CInt((UBound(BrkLin) + 1) / 3), BrkLst As New List(Of Point3d)

                                For I As Integer = 1 To BrkCnt

                                    Dim X As Double = CDbl(BrkLin(I * 3 - 3))
                                    Dim Y As Double = CDbl(BrkLin(I * 3 - 2))
                                    ' Z is read from the third value unless the whole list has at
                                    ' most two tokens. The first value of each triple becomes Y
                                    ' and the second X.
                                    Dim Z As Double = CDbl(IIf(UBound(BrkLin) > 1, CDbl(BrkLin(I * 3 - 1)), 0.0))

                                    BrkLst.Add(New Point3d((Y), (X), (Z)))

                                Next

                                Dim BrkPln3d As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(BrkLst), False)

                                BrkPln3d.SetDatabaseDefaults()

                                BrkPln3d.LayerId = LayBrkId
                                BrkPln3d.ColorIndex = 256

                                _EntLst.Add(BrkPln3d)

                            Next

                        End If

                        Dim BrdLstLst As XmlNode = xSrf.SelectSingleNode(".//lx:Boundaries", GmlMnr)

                        If BrdLstLst IsNot Nothing Then

                            Dim LayBrdId As ObjectId = LayerAdd(ActDbs, SrfNam & "-" & SurNam & "-Boundaries", -1)

                            For Each xBrdLst As XmlNode In BrdLstLst

                                Dim BrdLin() As String = xBrdLst.InnerText.Trim.Split(" "c)
                                Dim BrdCnt As Integer = CInt((UBound(BrdLin) + 1) / 3), BrdLst As New List(Of Point3d)

                                For I As Integer = 1 To BrdCnt

                                    Dim X As Double = CDbl(BrdLin(I * 3 - 3))
                                    Dim Y As Double = CDbl(BrdLin(I * 3 - 2))
                                    ' Boundaries follow the same triple layout and axis swap as
                                    ' breaklines and become open 3D polylines.
                                    Dim Z As Double = CDbl(IIf(UBound(BrdLin) > 1, CDbl(BrdLin(I * 3 - 1)), 0.0))

                                    BrdLst.Add(New Point3d((Y), (X), (Z)))

                                Next

                                Dim BrdPln3d As New Polyline3d(Poly3dType.SimplePoly, SupExtPntCollection.ToCollection(BrdLst), False)

                                BrdPln3d.SetDatabaseDefaults()

                                BrdPln3d.LayerId = LayBrdId
                                BrdPln3d.ColorIndex = 256

                                _EntLst.Add(BrdPln3d)

                            Next

                        End If

                        Dim DatPntLstLst As XmlNodeList = xSrf.SelectNodes(".//lx:DataPoints", GmlMnr)

                        If DatPntLstLst IsNot Nothing Then

                            Dim LayPntId As ObjectId = LayerAdd(ActDbs, SrfNam & "-" & SurNam & "-DataPoints", -1)

                            For Each xDatPntLst As XmlNode In DatPntLstLst

                                Dim PntLin() As String = xDatPntLst.InnerText.Trim.Split(" "c)
                                Dim PntCnt As Integer = CInt((UBound(PntLin) + 1) / 3), PntLst As New List(Of Point3d)

                                For I As Integer = 1 To PntCnt

                                    Dim X As Double = CDbl(PntLin(I * 3 - 3))
                                    Dim Y As Double = CDbl(PntLin(I * 3 - 2))
                                    Dim Z As Double = CDbl(IIf(UBound(PntLin) > 1, CDbl(PntLin(I * 3 - 1)), 0.0))
                                    ' Each data triple becomes a separate point, again with the
                                    ' first value as Y.
                                    Dim Dbp As New DBPoint(New Point3d((Y), (X), (Z)))

                                    Dbp.SetDatabaseDefaults()
                                    Dbp.LayerId = LayPntId
                                    Dbp.ColorIndex = 256

                                    _EntLst.Add(Dbp)

                                Next

                            Next

                        End If

                    Next

                Next

                _ValMap = True

                Exit Select

            Case Else

        End Select

        ' _ValMap is not reset on entry, so for .LIN, .NYL and unknown extensions the message
        ' follows whatever value an earlier call left.
        If _ValMap Then

            ' The elapsed time covers every step since BgnTim, including any recursive Import made
            ' by the .TAB reader.
            EchoString(ActEdt, "DS> Reading Map File ... " & Now.Subtract(BgnTim).TotalSeconds.ToString("0.000 Seconds"), True)

            DoEvents()

        Else

            EchoString(ActEdt, "DS> Reading Map File ... Error Occurred!", True)

            DoEvents()

        End If

    End Sub

End Class
