' Reads a surveying raw-data file and fills the WrkGrd grid with one row per setup point or
' observation. The file's extension selects the parser: DRD, FBK, GSI, GTS7, LUP, PRJ, RW5 or SDR.
' Each parser keeps running values such as station name, backsight, heights and codes. Earlier
' lines set these values, and later lines use them when a row is written, so the order of lines in
' the file decides the result. Rows are added to the grid directly or through AddRecord. The grid
' is frozen while loading and is always unfrozen and auto-sized at the end.
Imports System.IO
Imports C3D = Autodesk.Civil.ApplicationServices
Imports ACAD = Autodesk.AutoCAD
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports acDoc = Autodesk.AutoCAD.ApplicationServices.Document
Imports acDbx = Autodesk.AutoCAD.DatabaseServices
Imports acGem = Autodesk.AutoCAD.Geometry

Partial Public Class PntAddTraverse
  Inherits System.Windows.Forms.Form

#Region " File Stuff "

  ''' <summary>
  ''' Rows are built positionally. Cell 0 is the check flag, 1 the station, 2 the setup type (SP,
  ''' SS, TR and so on), 3 the measurement type, 4 the back station, 5 to 9 angles, distances and
  ''' heights, 10 the point or code, 11 to 13 coordinates, and the last value the comment. An
  ''' extension that matches no Case adds no rows but still gets the final column sizing.
  ''' </summary>
  Private Sub FileLoad(ByVal FilNam As String)

    ' DoEvents lets the wait cursor repaint before parsing, which can take a while, blocks the UI
    ' thread.
    Cursor = Cursors.WaitCursor
    DotNetSupp.GenSystem.DoEvents()

    ' Disabling the grid and suspending layout stops a redraw on every added row. The Finally
    ' block below undoes both.
    WrkGrd.Enabled = False
    WrkGrd.SuspendLayout()
    ' There is no Catch. A parse exception in any format still runs the Finally block to restore
    ' the grid and cursor, then reaches the caller.
    Try

    ' Loading replaces the grid's contents rather than appending to them.
    WrkGrd.Rows.Clear()

    ' Automatic column sizing is switched off while rows are added, so columns are not measured
    ' again after each row. It is switched back on after the Select below.
    For J As Integer = 0 To WrkGrd.ColumnCount - 1
      WrkGrd.Columns(J).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
    Next
    WrkGrd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None

    ' The same status line is completed with "Done." once every branch has finished.
    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Reading Raw Data File ... ", False)

    ' The extension is taken without its dot and in upper case, so "site.fbk" and "site.FBK" both
    ' select "FBK".
    Select Case Path.GetExtension(FilNam).Replace(".", "").ToUpper
      Case "DRD"
        ' Encoding.Default reads the text in the system's ANSI code page.
        Using SR As New StreamReader(FilNam, System.Text.Encoding.Default)
          Dim S1 As String = SR.ReadLine()
          ' Only a file whose first line equals this exact signature is loaded. Any other DRD file
          ' leaves the grid empty.
          If S1 = "AlreMex RawData 1.0" Then
            ' Number of Header Rows
            Dim ColNums As New List(Of Integer)(New Integer() {7, 8, 9, 11, 12, 13, 14, 15, 16})

            ' The second line holds the header row count and is converted implicitly, so
            ' non-numeric text throws. Rows.Add(count) creates that many blank rows, which the
            ' loop then fills cell by cell using row index hdr.
            Dim HdrRwC As Integer = SR.ReadLine()
            WrkGrd.Rows.Add(HdrRwC)
            For hdr As Integer = 0 To HdrRwC - 1
              S1 = SR.ReadLine
              ' Cells are separated by the broken-bar character, and the cell position in the line
              ' is used as the grid column index.
              Dim Hdr1() As String = S1.Split(CChar("¦"))
              For Cel As Integer = 0 To Hdr1.Length - 1
                ' Cell 0 is the check box. Text is converted with CBool, for example "True", and
                ' an empty cell is left unset.
                If Cel = 0 Then
                  Dim CelTxt As String = Hdr1(Cel)
                  If CelTxt.Length > 0 Then WrkGrd.Item(Cel, hdr).Value = CBool(CelTxt)
                Else
                  ' Column indexes in ColNums hold numbers, so they are stored as Double. An
                  ' invalid entry leaves the cell empty instead of failing CDbl.
                  If ColNums.Contains(Cel) Then
                    If DotNetSupp.GenStrings.IsValid(Hdr1(Cel)) Then
                      WrkGrd.Item(Cel, hdr).Value = CDbl(Hdr1(Cel))
                    End If
                  Else
                    ' Every other column keeps the raw text unchanged.
                    WrkGrd.Item(Cel, hdr).Value = Hdr1(Cel)
                  End If
                End If
              Next
            Next
          End If
          SR.Close()
        End Using
      ' Keyword lines are handled as follows. STN, BS, PRISM and HORIZ only update the running
      ' values. AD, F1, FC1, NEZ and ZD VD each write one row using the values set so far.
      Case "FBK"
        Dim STN_Name As String = "" ' STN
        ' These are the defaults for the first setup row when no earlier line changed them.
        Dim STN_TyTR As String = "SS" ' Create SS or TR setup
        Dim STN_MtTp As String = "AR" ' Measurement Type: horiz angle, vert angle, slope distance, no limits
        Dim STN_BakS As String = "" ' Back Station                                                             BS
        Dim STN_BakA As String = "" ' Backsight Horizontal Angle AR or AL                                      AR/AL
        Dim STN_BakV As String = "" ' Backsight Vertical Angle                                                 ZD
        Dim STN_InsH As String = "" ' Insturment Height                                                        IH
        Dim STN_PrmC As String = "" ' Prism Constant                                                           PRISM
        Dim STN_TrgH As String = "" ' Target Height                                                            HR
        Dim STN_Code As String = ""
        Dim STN_HzDa As String = ""
        Dim STN_HzDi As String = ""
        Dim STN_HzDf As String = ""
        Dim STN_Shot As String = "" ' Shot Code Description
        Dim STN_CmtL As String = ""
        Using SR As New StreamReader(FilNam, System.Text.Encoding.Default)
          ' Peek returns a negative value at end of stream, so every line is read, including blank
          ' ones.
          Do Until SR.Peek() < 0
            ' The line is trimmed, passed through StripDouble, split on single spaces and each
            ' token passed through UnQuote. The fields are then addressed purely by token index.
            Dim S1 As String = SR.ReadLine().Trim
            ' Strip out double spaces
            S1 = DotNetSupp.GenStrings.StripDouble(S1)
            ' Parse out 
            Dim S2 As New List(Of String)(S1.Split(CChar(" ")))
            For J As Integer = 0 To S2.Count - 1
              S2(J) = DotNetSupp.GenStrings.UnQuote(S2(J))
            Next
            ' Line Type
            Select Case S2(0)
              ' AD starts a TR setup, and F1 or FC1 start an SS setup. Tokens 2 to 5 are code,
              ' horizontal angle, instrument height and vertical angle, so these lines need at
              ' least six tokens.
              Case "AD", "F1", "FC1" ' Create a new record
                STN_TyTR = IIf(S2(0) = "AD", "TR", "SS")
                STN_BakA = Trim(S2(3))
                STN_BakV = Trim(S2(5))
                STN_InsH = Trim(S2(4))
                STN_Code = Trim(S2(2))
                ' The comment is optional as token 6. Without it the comment is cleared, so one
                ' record's comment does not carry over to the next.
                If S2.Count > 6 Then
                  STN_CmtL = S2(6)
                Else
                  STN_CmtL = ""
                End If
                ' Station, back station, prism constant and target height come from earlier STN,
                ' BS and PRISM lines. The three coordinate slots stay as their initial empty
                ' strings in this format.
                WrkGrd.Rows.Add( _
                             True, _
                             STN_Name, _
                             STN_TyTR, _
                             STN_MtTp, _
                             STN_BakS, _
                             STN_BakA, _
                             STN_BakV, _
                             STN_InsH, _
                             STN_PrmC, _
                             STN_TrgH, _
                             STN_Code, _
                             STN_HzDa, _
                             STN_HzDi, _
                             STN_HzDf, _
                             "", _
                             "", _
                             "", _
                             STN_CmtL)
              ' The value is stored for later AD, F1 and FC1 rows; no row is written here.
              Case "BS" ' Backsight station
                STN_BakS = Trim(S2(1))

              ' Only the two words "ANGLE RIGHT" set AR. Any other pair leaves STN_MtTp as it was.
              Case "HORIZ"
                Dim USA_Unit As String = S2(1) & " " & S2(2)
                If USA_Unit = "ANGLE RIGHT" Then
                  STN_MtTp = "AR"
                End If
              ' The value goes into STN_TrgH, which the AD, F1 and FC1 rows place in column 9.
              Case "PRISM" ' Prism height
                STN_TrgH = Trim(S2(1))
              ' Writes a setup-point row. Tokens 1 to 4 go to columns 10 to 13, and token 5 is an
              ' optional comment, so the line needs at least five tokens.
              Case "NEZ" ' Start the station
                If S2.Count > 5 Then
                  STN_CmtL = S2(5)
                Else
                  STN_CmtL = ""
                End If
                WrkGrd.Rows.Add( _
                             True, _
                             "", _
                             "SP", _
                             "", _
                             "", _
                             "", _
                             "", _
                             "", _
                             "", _
                             "", _
                             S2(1), _
                             S2(2), _
                             S2(3), _
                             S2(4), _
                             "", _
                             "", _
                             "", _
                             STN_CmtL)
              ' Sets the station name and prism constant used by every later AD, F1, FC1 and ZD VD
              ' row until the next STN line.
              Case "STN"
                STN_Name = S2(1)
                STN_PrmC = S2(2)
              ' ZD VA lines are ignored, and so is any second token other than VA or VD.
              Case "ZD"
                Select Case S2(1)
                  Case "VA"
                  ' Writes an SS row with AZ measurement type. Token 2 becomes the code, 3 the
                  ' angle, 4 column 7, 5 column 9 and 6 the comment, so the line needs seven
                  ' tokens.
                  Case "VD"
                    ' New record or we're working on next shot.
                    WrkGrd.Rows.Add( _
                                  True, _
                                  STN_Name, _
                                  "SS", _
                                  "AZ", _
                                  "", _
                                  S2(3), _
                                  "", _
                                  S2(4), _
                                  "", _
                                  S2(5), _
                                  S2(2), _
                                  "", _
                                  "", _
                                  "", _
                                  "", _
                                  "", _
                                  "", _
                                  S2(6))
                End Select
            End Select
          Loop
          SR.Close()
        End Using

      ' Fixed-width word format. Raw lines are joined into records that begin at a word starting
      ' with "11", then each record is cut into words of LineLen characters and decoded by each
      ' word's two-character key.
      Case "GSI"
        Dim STN_Name As String = "" ' STN
        Dim STN_TyTR As String = "SS" ' Create SS or TR setup
        Dim STN_MtTp As String = "AR" ' Measurement Type: horiz angle, vert angle, slope distance, no limits
        Dim STN_BakS As String = "" ' Back Station                                                             BS
        Dim STN_BakA As String = "" ' Backsight Horizontal Angle AR or AL                                      AR/AL
        Dim STN_BakV As String = "" ' Backsight Vertical Angle                                                 ZD
        Dim STN_InsH As String = "" ' Insturment Height                                                        IH
        Dim STN_PrmC As String = "" ' Prism Constant                                                           PRISM
        Dim STN_TrgH As String = "" ' Target Height                                                            HR
        Dim STN_Code As String = ""
        Dim STN_HzDa As String = ""
        Dim STN_HzDi As String = ""
        Dim STN_HzDf As String = ""
        Dim STN_Shot As String = "" ' Shot Code Description
        Dim STN_CmtL As String = ""

        ' Each entry holds one record: the text of consecutive lines from one "11" line up to the
        ' next, with asterisks removed.
        Dim AllRecords As New List(Of String)

        Dim LineLen As Integer
        Dim TmpRec As String = ""
        ' ReadAllLines loads the whole file at once. An empty file makes AllRawLines(0) throw on
        ' the next line.
        Dim AllRawLines As New List(Of String)(IO.File.ReadAllLines(FilNam))
        ' A first line starting with "*" selects 24-character words, and anything else
        ' 16-character words. The whole file is cut with this one length.
        LineLen = IIf(AllRawLines(0).StartsWith("*"), 24, 16)
        ' Asterisks are removed before testing for "11", so a line "*11..." still opens a new
        ' record. Lines that do not start with "11" are appended to the current record.
        For Each L In AllRawLines
          L = L.Replace("*", "")
          If L.StartsWith("11") Then
            If DotNetSupp.GenStrings.IsValid(TmpRec) Then
              AllRecords.Add(TmpRec)
            End If
            TmpRec = ""
          End If
          TmpRec &= L
        Next
        ' The last record has no following "11" line, so it is flushed here.
        If DotNetSupp.GenStrings.IsValid(TmpRec) Then
          AllRecords.Add(TmpRec)
        End If

        ' Coordinates and shot codes are cleared for each record. Angles, heights and prism values
        ' are not cleared, so a record lacking one of those words keeps the previous record's
        ' value.
        For Each I As String In AllRecords
          ' Reset variables
          STN_HzDa = ""
          STN_HzDi = ""
          STN_HzDf = ""
          STN_Shot = ""
          ' The record is cut according to LineLen into words, which are processed in order, so a
          ' later word with the same key overwrites an earlier one.
          Dim L1 As List(Of String) = DotNetSupp.GenStrings.SplitLength(I, LineLen, True)
          For Each L As String In L1
            ' Strip out blank lines.
            If DotNetSupp.GenStrings.IsValid(L.Trim) Then
              L = L.Trim
              ' Every non-blank word must be at least 7 characters long, or the Substring calls
              ' throw.
              Dim Key1 As String = L.Substring(0, 2)
              Dim Key2 As String = L.Substring(2, 4)
              Dim Key3 As String = L.Substring(4, 1)
              ' The value starts at position 7. Leading zeros are then stripped, so "000012345"
              ' becomes "12345", and NotAllZero decides the zero fallbacks below.
              Dim Rec1 As String = L.Substring(7)
              Dim Rec2 As String = Rec1.TrimStart(CChar("0"))
              Dim IsNonZero As Boolean = NotAllZero(Rec2)
              Select Case Key1
                ' The name is set only while empty. It is cleared after every written record, so
                ' each record's name comes from its own "11" word.
                Case "11" ' Station Identifier
                  STN_Code = Rec2
                  If STN_Name = "" Then STN_Name = STN_Code
                Case "21" ' Backsight Horizontal Angle N/E/Z
                  Rec2 = Rec2.PadLeft(6, "0"c)
                  ' The value is padded to at least 6 digits, and the last 5 digits give 4
                  ' decimals while the final digit is dropped. For example, "1234567" becomes
                  ' "12.3456" and "123" becomes "000123", then "0.0012". An all-zero value gives
                  ' "0.0000".
                  STN_BakA = If(IsNonZero, Mid(Rec2, 1, Len(Rec2) - 5) & "." & Mid(Rec2, Len(Rec2) - 4, 4), "0.0000")
                Case "22" ' Foresight Horizontal Angle N/E/Z
                  Rec2 = Rec2.PadLeft(6, "0"c)
                  ' Uses the same 4-decimal split as key 21 but has no all-zero fallback.
                  STN_BakV = Mid(Rec2, 1, Len(Rec2) - 5) & "." & Mid(Rec2, Len(Rec2) - 4, 4)
                Case "31" ' Backsight Vertical Angle
                  Rec2 = Rec2.PadLeft(4, "0"c)
                  ' The value is padded to 4 digits and the last 3 become decimals. For example,
                  ' "1500" becomes "1.500" and "5" becomes "0005", then "0.005".
                  STN_InsH = Mid(Rec2, 1, Len(Rec2) - 3) & "." & Microsoft.VisualBasic.Right(Rec2, 3)
                ' This is a string range, so keys "71" through "79" match. Non-zero values are
                ' joined with single spaces, for example "A" then "B" gives "A B".
                Case "71" To "79" ' Attribute Code
                  If IsNonZero Then
                    STN_Shot &= IIf(STN_Shot.Length > 0, " ", "")
                    STN_Shot &= Rec2
                  End If
                ' Keys 81 and 84 fill STN_HzDi, and keys 82 and 85 fill STN_HzDa, both with 3
                ' decimals. For example, "1234567" becomes "1234.567".
                Case "81", "84" ' Northing
                  Rec2 = Rec2.PadLeft(4, "0"c)
                  STN_HzDi = Mid(Rec2, 1, Len(Rec2) - 3) & "." & Microsoft.VisualBasic.Right(Rec2, 3)
                Case "82", "85" ' Easting
                  Rec2 = Rec2.PadLeft(4, "0"c)
                  STN_HzDa = Mid(Rec2, 1, Len(Rec2) - 3) & "." & Microsoft.VisualBasic.Right(Rec2, 3)
                ' Uses 2 decimals. For example, "12345" becomes "123.45", while a value of one or
                ' two digits is just prefixed, so "5" becomes "0.5".
                Case "83", "86" ' Elevation
                  If Len(Rec2) > 2 Then
                    STN_HzDf = Mid(Rec2, 1, Len(Rec2) - 2) & "." & Microsoft.VisualBasic.Right(Rec2, 2)
                  Else
                    STN_HzDf = "0." & Rec2
                  End If
                ' An empty value gives "0.00", an all-zero value gives "0.000", and anything else
                ' is split to 3 decimals. The result is stored in STN_TrgH.
                Case "87" ' Prism Constant
                  If DotNetSupp.GenStrings.IsValid(Rec2.Trim) Then
                    Rec2 = Rec2.PadLeft(4, "0"c)
                    STN_TrgH = IIf(IsNonZero, Mid(Rec2, 1, Len(Rec2) - 3) & "." & Microsoft.VisualBasic.Right(Rec2, 3), "0.000")
                  Else
                    STN_TrgH = "0.00"
                  End If
                ' Uses the same 3-decimal split with a "0.000" fallback, and stores the result in
                ' STN_PrmC.
                Case "88" ' Inst or Target Height
                  Rec2 = Rec2.PadLeft(4, "0"c)
                  STN_PrmC = If(IsNonZero, Mid(Rec2, 1, Len(Rec2) - 3) & "." & Microsoft.VisualBasic.Right(Rec2, 3), "0.000")
              End Select
            End If
          Next
          ' Only records that produced a name are written. Clearing the name afterwards makes the
          ' next record take its own "11" value.
          If DotNetSupp.GenStrings.IsValid(STN_Name) Then
            AddRecord("T", STN_Name, STN_TyTR, STN_MtTp, STN_BakS, STN_BakA, STN_BakV, _
                      STN_InsH, STN_PrmC, STN_TrgH, _
                      STN_Code, STN_HzDa, STN_HzDi, STN_HzDf, STN_Shot)
            STN_Name = ""
          End If
        Next

      ' Each line is a keyword followed by comma-separated values. Rows are written only on SD and
      ' XYZ lines, and which row is written depends on the keyword of the line just before
      ' (Line1Key).
      Case "GTS7"
        Dim STN_Name As String = "" ' STN
        Dim STN_TyTR As String = "" ' Create SS or TR setup
        Dim STN_MtTp As String = "" ' Measurement Type: horiz angle, vert angle, slope distance, no limits
        Dim STN_BakS As String = "" ' Back Station                                                             BS
        Dim STN_BakA As String = "" ' Backsight Horizontal Angle AR or AL                                      AR/AL
        Dim STN_BakV As String = "" ' Backsight Vertical Angle                                                 ZD
        Dim STN_InsH As String = "" ' Insturment Height                                                        IH
        Dim STN_PrmC As String = "" ' Prism Constant                                                           PRISM
        Dim STN_TrgH As String = "" ' Target Height                                                            HR
        Dim STN_Code As String = ""
        Dim STN_HzDa As String = ""
        Dim STN_HzDi As String = ""
        Dim STN_HzDf As String = ""
        Dim STN_Shot As String = "" ' Shot Code Description
        Dim STN_CmtL As String = ""
        ' Until a BS, FS or SS line changes it, rows use the SS setup type.
        STN_TyTR = "SS"
        ' Holds the keyword of the previous line and decides which row an SD or XYZ line produces.
        Dim Line1Key As String = ""
        ' Uses VB file number 1, so no other handle with that number may be open. The Finally
        ' block below closes it even if parsing throws.
        FileOpen(1, FilNam, OpenMode.Input)
        Try

        Do
          Dim S1 As String = LineInput(1)
          ' A space is appended so InStr always finds one. For example, "BS A1,1.50" gives S3
          ' "BS", S4 "A1,1.50" and S5 {"A1", "1.50"}. Lines with fewer values than a keyword
          ' indexes throw.
          Dim S2 As Short = InStr(S1 & " ", " ")
          Dim S3 As String = Trim(Mid(S1, 1, S2))
          Dim S4 As String = Trim(Mid(S1, S2, 1024))
          Dim S5() As String = Split(S4, ",")
          ' Keywords are compared in upper case. Unknown keywords change nothing but still become
          ' Line1Key.
          Select Case UCase(S3)
            Case "BKB" ' Benchark Backsight Only
              STN_BakS = S5(0)
              STN_BakA = S5(1)
              STN_MtTp = "AZ"
            ' Sets the back station and target height and switches to a TR setup with azimuth
            ' measurement.
            Case "BS" ' Backsight from setup
              STN_BakS = S5(0)
              STN_TrgH = S5(1)
              STN_TyTR = "TR"
              STN_MtTp = "AZ"
            ' Stores the foresight point, its target height and description for the SD line that
            ' follows.
            Case "FS" ' Foresight shot
              STN_Code = S5(0)
              STN_TrgH = S5(1)
              STN_Shot = S5(2)
              STN_TyTR = "TR"
              STN_MtTp = "AR"
            Case "HV"
              STN_BakA = S5(0)
              STN_BakV = S5(1)
            ' S5 values 0 to 2 replace the angle and height fields. After BS the row is AZ, with
            ' the back station placed in the code column. After FS or SS the row is AR. After any
            ' other keyword, no row is written.
            Case "SD" ' Slope Distance / Elevation differential between backsight and foresight
              STN_BakA = S5(0)
              STN_BakV = S5(1)
              STN_InsH = S5(2)
              ' For example, the sequence "BS", then "SD" writes the backsight row, while "BS",
              ' then "HV", then "SD" writes nothing because Line1Key is then "HV".
              Select Case Line1Key
                Case "BS"
                  AddRecord("T", STN_Name, STN_TyTR, "AZ", "", STN_BakA, STN_BakV, STN_InsH, STN_PrmC, STN_TrgH, STN_BakS, "", "", "", STN_Shot)
                Case "FS"
                  AddRecord("T", STN_Name, STN_TyTR, "AR", STN_BakS, STN_BakA, STN_BakV, STN_InsH, STN_PrmC, STN_TrgH, STN_Code, STN_HzDa, STN_HzDi, STN_HzDf, STN_Shot)
                Case "SS"
                  AddRecord("T", STN_Name, STN_TyTR, "AR", STN_BakS, STN_BakA, STN_BakV, STN_InsH, STN_PrmC, STN_TrgH, STN_Code, STN_HzDa, STN_HzDi, STN_HzDf, STN_Shot)
              End Select
              STN_HzDa = ""
              STN_HzDi = ""
              STN_HzDf = ""
              STN_Shot = ""
            ' Like FS but marks an SS setup, for side shots taken without a backsight or
            ' foresight.
            Case "SS" ' Set Setup, neither backsight nor foresight was set
              STN_Code = S5(0)
              STN_TrgH = S5(1)
              STN_Shot = S5(2)
              STN_TyTR = "SS"
              STN_MtTp = "AR"
            ' The station code also becomes the station name used in every later SD row.
            Case "STN" ' Name of Station
              STN_Code = S5(0)
              STN_PrmC = S5(1)
              STN_Shot = S5(2)

              STN_Name = STN_Code
            ' Values arrive north, east, elevation but are passed east before north. A setup-point
            ' row is written only when the previous line was STN. The coordinates and shot text
            ' are then cleared either way.
            Case "XYZ" ' Northing Easting Elevation
              STN_HzDi = S5(0)
              STN_HzDa = S5(1)
              STN_HzDf = S5(2)
              If Line1Key = "STN" Then
                AddRecord("T", "", "SP", "", "", "", "", "", "", "", STN_Code, STN_HzDa, STN_HzDi, STN_HzDf, STN_Shot)
              End If
              STN_HzDa = ""
              STN_HzDi = ""
              STN_HzDf = ""
              STN_Shot = ""
          End Select
          ' Updated after every line, whether or not its keyword was recognised.
          Line1Key = S3
        Loop Until EOF(1)
        Finally
        FileClose(1)
        End Try

      ' Fixed binary layout. A file header, skipped blocks, then Hdr1 shot records each ending in
      ' a variable-length note. Each field is read in sequence, so reading one field with the
      ' wrong size misaligns every later shot.
      Case "LUP"

        WrkGrd.Rows.Clear()

        Dim PlsCod As String
        Dim PlsNum As String
        Dim FLsNum As String
        Dim BLsNum As String
        Dim RasSfx As Short
        Dim PlsSfx As String
        Dim CgoOpt As Short
        Dim CgoHgt As String
        Dim AznFlg As String
        Dim AznDeg As Short
        Dim AznMin As Short
        Dim AznSec As Short
        Dim AddDst As Double
        Dim MtrDst As Double
        Dim TtlDst As Single
        Dim LupLen As Short
        Dim CopLen As Short
        ' Opened read-only. The Finally block disposes the reader on every path.
        Dim LupBin As System.IO.BinaryReader = New System.IO.BinaryReader(System.IO.File.Open(FilNam, IO.FileMode.Open, IO.FileAccess.Read))
        Try
          ' BinaryReader decodes ReadChars with UTF-8 by default, so for ASCII text each character
          ' consumes one byte.
          PlsCod = New String(LupBin.ReadChars(10))
          Dim Typ As String = New String(LupBin.ReadChars(6))
          ' Only a version field reading "3.0" after trimming is parsed. Any other value adds no
          ' rows.
          If Typ.Trim = "3.0" Then
            ' This value is used as the shot count at ShotC below.
            Dim Hdr1 As Short = LupBin.ReadInt16
            ' The description, a 46-byte block, Lines blocks of 20 bytes and Data2 blocks of 18
            ' bytes are read only to advance the stream to the first shot.
            Dim Desc As String = New String(LupBin.ReadChars(40))
            Dim XXXX As Byte() = LupBin.ReadBytes(46)
            Dim Lines As Short = LupBin.ReadInt16
            For AA As Short = 0 To Lines - 1
              Dim XXXX2 As Byte() = LupBin.ReadBytes(20)
            Next
            ' Only Data2 controls the skip that follows; Data1 is read to keep the stream position
            ' correct.
            Dim Data1 As Short = LupBin.ReadInt16 ' Count of point records
            Dim Data2 As Short = LupBin.ReadInt16 ' Length of total record
            For AA As Integer = 0 To Data2 - 1
              Dim XXXX2 As Byte() = LupBin.ReadBytes(18)
            Next

            Dim ShotI As Short
            ' A header count of zero or less leaves the loop empty.
            Dim ShotC As Short = Hdr1
            For ShotI = 1 To ShotC
              ' Fixed part of a shot record. It holds the point name, code option, suffix, two
              ' Double distances, a Single total, three angle integers, two integers and three
              ' text fields.
              PlsNum = New String(LupBin.ReadChars(8))  ' A08 Point Number
              CgoOpt = LupBin.ReadInt16                 ' I02 Code Option
              PlsSfx = New String(LupBin.ReadChars(8))  ' A08 Ras Suffix
              AddDst = LupBin.ReadDouble                ' F08 Add Dst
              MtrDst = LupBin.ReadDouble                ' F08 Met Dst
              TtlDst = LupBin.ReadSingle                ' F04 Total Dst
              AznDeg = LupBin.ReadInt16                 ' I02 Azm Deg
              AznMin = LupBin.ReadInt16                 ' I02 Azm Min
              AznSec = LupBin.ReadInt16                 ' I02 Azm Sec
              LupLen = LupBin.ReadInt16                 ' I02 Len
              RasSfx = LupBin.ReadInt16                 ' I02 Suffix
              CgoHgt = New String(LupBin.ReadChars(8))  ' A08 Code Height
              AznFlg = New String(LupBin.ReadChars(1))  ' A01 Azm Flag
              FLsNum = New String(LupBin.ReadChars(7))  ' A07 Fwd Azm, Back Azm
              BLsNum = New String(LupBin.ReadChars(7))  ' A07 Fwd Azm, Back Azm
              ' Need A26 for x y z
              Dim PlsXcd As Single = LupBin.ReadSingle()
              Dim PlsYcd As Single = LupBin.ReadSingle()
              Dim PlsZcd As Single = LupBin.ReadSingle()
              CopLen = LupBin.ReadInt16                 ' Copy Length for LUP notes
              ' The note length is read from the record itself, so the next shot starts right
              ' after CopLen characters.
              Dim CopLup As String = New String(LupBin.ReadChars(CopLen))
              ' Code option 1 gives TR and 2 gives SS. Shots with option 3 or higher are read but
              ' not written.
              If CgoOpt < 3 Then
                Dim StnNam As String = PlsNum.Trim
                Dim TypTRSS As String = IIf(CgoOpt = 1, "TR", "SS")
                Dim MtsTyp As String = "" ' azm/ang/dst/null
                ' Maps the angle flag to a measurement type. An unrecognised flag leaves it empty.
                Select Case AznFlg
                  Case "A"
                    MtsTyp = "AZ" ' Azimuth
                  Case "F" ' Forward angle
                    MtsTyp = "AR"
                  Case "N" ' Northerly angle
                    MtsTyp = "AL"
                  Case "R" ' Right
                    MtsTyp = "DR"
                  Case "L" ' Left
                    MtsTyp = "DL"
                  ' For bearings, the first digit of the forward field encodes the quadrant, and
                  ' that digit is then blanked. For example, "9045300" gives NE and " 045300".
                  Case "B" ' Bearing
                    Select Case FLsNum.Substring(0, 1)
                      Case "9" 'NE
                        MtsTyp = "NE"
                      Case "3" 'SE
                        MtsTyp = "SE"
                      Case "1" 'SW
                        MtsTyp = "SW"
                      Case "7" ' NW
                        MtsTyp = "NW"
                    End Select
                    ' With the quadrant digit blanked, the angle split below gives " 04.5300",
                    ' which the Trim in the AddRecord call reduces to "04.5300".
                    FLsNum = " " & FLsNum.Substring(1, 6)
                End Select
                Dim BakStn As String = CgoHgt.Trim ' Back Station
                ' The 7-character fields are split 3 plus 4 with a dot inserted. For example,
                ' "0453000" becomes "045.3000".
                Dim HzDngx As String = FLsNum.Substring(0, 3) & "." & FLsNum.Substring(3, 4)
                Dim HzDnga As String = BLsNum.Substring(0, 3) & "." & BLsNum.Substring(3, 4)
                ' ToString uses the current culture, so the decimal separator in these cells
                ' follows the machine's settings.
                Dim VtDngx As String = PlsXcd.ToString
                Dim VtDnga As String = PlsYcd.ToString
                Dim VtDeoff As String = PlsZcd.ToString
                Dim DataCde As String = PlsSfx.Trim
                Dim HzDcdx As String = AddDst.ToString
                Dim HzDcda As String = MtrDst.ToString
                Dim HzDcd As String = TtlDst.ToString
                Dim ShtTxt As String = CopLup.Trim
                AddRecord("T", StnNam, TypTRSS, MtsTyp, BakStn, HzDngx.Trim, HzDnga.Trim, VtDngx, VtDnga, VtDeoff, DataCde, HzDcdx, HzDcda, HzDcd, ShtTxt)
              End If
            Next
          End If
          LupBin.Close()
        Finally
          LupBin?.Dispose()
        End Try

      ' Each line is a two-letter tag, a separator character and data, so "PN 101" gives RecAct
      ' "PN" and RecDat "101". An AC line flushes the group collected so far and starts a new one.
      Case "PRJ"

        Dim PrvKey As String = ""
        Dim StnTtl As String = ""
        Dim PrjLin As String
        Dim RecAct As String
        Dim RecDat As String
        Dim Akey1 As String = ""
        Dim AzKey As String = ""
        Dim AzTyp As String = ""
        Dim AzA_Pt As String = ""
        Dim AzHDs As String = ""
        Dim AzVts As String = ""
        Dim AzHDr As String = ""
        Dim AzVer As String = ""
        Dim ptName As String = ""
        Dim Norths As String = ""
        Dim Easts As String = ""
        Dim Elevts As String = ""
        Dim ptCodes As String = ""
        Dim ptDesc As String = ""

        FileOpen(1, FilNam, OpenMode.Input)
        Try

        Do
          ' Leading spaces are trimmed first, so the tag must be the first non-blank text on the
          ' line.
          PrjLin = LineInput(1).Trim
          ' The tag is upper-cased, so "pn" and "PN" are handled alike.
          RecAct = UCase(Mid(PrjLin, 1, 2))
          RecDat = Mid(PrjLin, 4)

          ' Tags not listed here are ignored.
          Select Case RecAct
            ' OS and BS groups are written as setup-point rows with name, coordinates and codes
            ' only. SS groups are written as full shot rows. Afterwards only coordinates and codes
            ' are reset, so angles, heights and description carry into the next group.
            Case "AC"
              ' Issue Record
              If DotNetSupp.GenStrings.IsValid(PrvKey) Then
                Select Case PrvKey
                  ' A PR group, or any other group, writes nothing when it is flushed.
                  Case "OS", "SS", "BS" ' Write a new record
                    If AzKey = "SP" Then
                      '1st record = station point
                      AddRecord("T", "", AzKey, "", "", "", "", "", "", "", ptName, Easts, Norths, Elevts, ptCodes)
                    Else
                      AddRecord("T", StnTtl, AzKey, AzTyp, AzA_Pt, AzVts, AzHDs, ptDesc, AzVer, AzHDr, ptName, Easts, Norths, Elevts, ptCodes)
                    End If
                    ' Reset fields
                    Easts = ""
                    Norths = ""
                    Elevts = ""
                    ptCodes = ""
                  Case "PR"
                End Select
              End If
              ' An AC value other than OS, BS or SS keeps the previous AzKey, but becomes PrvKey,
              ' so that group is not written at the next flush.
              Akey1 = RecDat
              Select Case Akey1
                Case "OS"
                  AzKey = "SP"
                Case "BS"
                  AzKey = "SP"
                Case "SS"
                  AzKey = "SS"
              End Select
              ' PrvKey also drives the final flush after the loop.
              PrvKey = Akey1
            Case "DS"
              ptDesc = RecDat
            Case "HZ"
              AzVts = RecDat : AzTyp = "AR"
            Case "IH"
              AzVer = RecDat
            Case "PD"
              ptCodes = RecDat
            ' The meaning of PN depends on the group. For OS it sets the point and the station
            ' title used by later SS rows. For BS it sets both the back point and the point name.
            ' In other groups it is ignored.
            Case "PN"
              Select Case Akey1
                Case "OS"
                  ptName = RecDat
                  StnTtl = RecDat
                Case "SS"
                  ptName = RecDat
                Case "BS"
                  AzA_Pt = RecDat
                  ptName = RecDat
              End Select
            Case "SH"
              AzHDr = RecDat
            Case "VT"
              AzHDs = RecDat
            ' X, Y and Z tags fill north, east and elevation, and AddRecord receives east before
            ' north.
            Case "XX", "XC"
              Norths = RecDat
            Case "YY", "YC"
              Easts = RecDat
            Case "ZZ", "ZC"
              Elevts = RecDat
          End Select
        Loop Until EOF(1)
        ' The last group has no AC line after it, so it is written here.
        If DotNetSupp.GenStrings.IsValid(PrvKey) Then
          ' Same branches as the AC flush, applied to the group still open at end of file.
          Select Case PrvKey
            Case "OS", "SS", "BS"
              If AzKey = "SP" Then
                AddRecord("T", "", AzKey, "", "", "", "", "", "", "", ptName, Easts, Norths, Elevts, ptCodes)
              Else
                AddRecord("T", StnTtl, AzKey, AzTyp, AzA_Pt, AzVts, AzHDs, ptDesc, AzVer, AzHDr, ptName, Easts, Norths, Elevts, ptCodes)
              End If
          End Select
        End If
        Finally
        FileClose(1)
        End Try

      ' Each line is comma-separated. The first field is the record key, and each later field is a
      ' two-character label followed by a value. DicRaw holds the current value for every key in
      ' ValList, and rows are built from it.
      Case "RW5"
        Dim RwTxt As Integer = 0
        ' Records whose key is in this list have their labelled fields parsed into DicRaw.
        Dim KeyList As New List(Of String)(New String() {"BK", "OC", "SP", "TR", "SS", "FD", "FR", "BD", "BR", "LS"})
        ' Keys of DicRaw. Every key always exists, so lookups by these names never fail.
        Dim ValList As New List(Of String)(New String() {"OP", "PC", "AT", "BP", "HA", "VA", "SD", "HI", "HR", "PT", "NC", "EC", "EL", "DE"})
        Dim DicRaw As New Dictionary(Of String, String)
        Dim ptShot As New List(Of String)
        ' All values start empty, so a row built before a field is seen gets blank cells.
        For Each K As String In ValList
          DicRaw.Add(K, "")
        Next
        Using SR As New StreamReader(FilNam, System.Text.Encoding.Default)
          Do Until SR.Peek() < 0
            Dim S1 As String = SR.ReadLine.Trim
            If DotNetSupp.GenStrings.IsValid(S1) Then
              ' Get all values
              Dim S2 As New List(Of String)(S1.Split(CChar(",")))
              Dim KeyOut As Boolean = KeyList.Contains(S2(0))

              ' Comment lines ("--") are parsed too when they contain both ",OP" and ",FP". For
              ' example, "SS,OP1,FP2,AR90.0000,ZE90.0000,SD10.000,--TOP" sets OP "1", PT "2", AT
              ' "AR", HA "90.0000", VA "90.0000", SD "10.000" and DE "TOP".
              If KeyList.Contains(S2(0)) = True Or (S1.StartsWith("--") = True AndAlso S1.Contains(",OP") AndAlso S1.Contains(",FP")) Then
                For J As Integer = 1 To S2.Count - 1
                  ' Every field after the key must be at least two characters long, or Substring
                  ' throws.
                  Dim Lab As String = S2(J).Substring(0, 2)
                  Dim Val As String = S2(J).Substring(2)
                  Select Case Lab
                    Case "PN"
                      DicRaw("PT") = Val
                    Case "N "
                      DicRaw("NC") = Val
                    Case "E "
                      DicRaw("EC") = Val
                    ' A horizontal distance is stored as the distance with a vertical angle of
                    ' 90.0000, so it is treated as level.
                    Case "HD"
                      DicRaw("SD") = Val
                      DicRaw("VA") = "90.0000"
                    Case "FP"
                      DicRaw("PT") = Val
                    Case "AZ", "AL", "AR", "DL", "DR"
                      DicRaw("AT") = Lab
                      DicRaw("HA") = Val
                    ' The quadrant letters around the angle become the type. For example,
                    ' "N45.3000E" gives AT "NE" and HA "45.3000".
                    Case "BR"
                      DicRaw("AT") = Val.Substring(0, 1) & Val.Substring(Val.Length - 1, 1)
                      DicRaw("HA") = Val.Substring(1, Val.Length - 2)
                    Case "ZE"
                      DicRaw("VA") = Val
                    ' Vertical angles get an explicit sign: "5.0000" becomes "+5.0000", while
                    ' "-2.5000" is kept as is.
                    Case "VA"
                      DicRaw("VA") = IIf(Val.StartsWith("-"), Val, "+" & Val)
                    Case "--"
                      DicRaw("DE") = Val
                    Case Else
                      ' Only labels that are DicRaw keys are stored; other labels are dropped.
                      If DicRaw.ContainsKey(Lab) Then DicRaw(Lab) = Val
                  End Select
                Next
              End If

              ' The key's first two characters pick the row kind, so the key field needs at least
              ' two characters.
              Dim ProcKey As String = S2(0).Substring(0, 2)
              Select Case ProcKey
                ' Setup-point row with the point in column 10 and north, east and elevation in
                ' columns 11 to 13. The point is recorded in ptShot so that duplicate comment
                ' shots are skipped.
                Case "SP" ' Setup Key
                  WrkGrd.Rows.Add( _
                    True, _
                    "", _
                    "SP", _
                    "", _
                    "", _
                    "", _
                    "", _
                    "", _
                    "", _
                    "", _
                    DicRaw("PT"), _
                    DicRaw("NC"), _
                    DicRaw("EC"), _
                    DicRaw("EL"), _
                    "", _
                    "", _
                    "", _
                    DicRaw("DE"))
                  ptShot.Add(DicRaw("PT"))
                ' The key itself (TR or SS) becomes the setup type, and OP becomes the station
                ' column.
                Case "TR", "SS" ' Shot Key
                  WrkGrd.Rows.Add( _
                    True, _
                    DicRaw("OP"), _
                    S2(0), _
                    DicRaw("AT"), _
                    DicRaw("BP"), _
                    DicRaw("HA"), _
                    DicRaw("VA"), _
                    DicRaw("SD"), _
                    DicRaw("HI"), _
                    DicRaw("HR"), _
                    DicRaw("PT"), _
                    "", _
                    "", _
                    "", _
                    "", _
                    "", _
                    "", _
                    DicRaw("DE"))
                  ptShot.Add(DicRaw("PT"))
                ' Backsight and foresight direction records are added unchecked, and every cell
                ' except the check box is drawn grey.
                Case "BD", "FD", "BR", "FR"
                  RwTxt = WrkGrd.Rows.Add( _
                    False, _
                    DicRaw("OP"), _
                    S2(0), _
                    DicRaw("AT"), _
                    DicRaw("BP"), _
                    DicRaw("HA"), _
                    DicRaw("VA"), _
                    DicRaw("SD"), _
                    DicRaw("HI"), _
                    DicRaw("HR"), _
                    DicRaw("PT"), _
                    "", _
                    "", _
                    "", _
                    "", _
                    "", _
                    "", _
                    DicRaw("DE"))
                  ' Column 0 is skipped so the check box keeps its normal colour.
                  For W As Integer = 1 To WrkGrd.ColumnCount - 1
                    WrkGrd.Item(W, RwTxt).Style.ForeColor = Color.FromArgb(255, 192, 192, 192)
                  Next
                ' Comment lines that carry a shot are added as checked red rows, but only if their
                ' point was not already listed by an earlier SP, TR, SS or comment row.
                Case "--"
                  Dim ptInRec As Boolean = False
                  ' A comment line without OP and FP, or whose point is already listed, falls
                  ' through to the plain-comment row below.
                  If S1.Contains(",OP") = True AndAlso S1.Contains(",FP") Then
                    If ptShot.Contains(DicRaw("PT")) = False Then
                      ptShot.Add(DicRaw("PT"))
                      ptInRec = True
                    End If
                  End If
                  ' The setup-type cell gets the key with "--" removed, which is normally empty
                  ' text.
                  If ptInRec = True Then
                    RwTxt = WrkGrd.Rows.Add(New Object() { _
                      True, _
                      DicRaw("OP"), _
                      S2(0).Replace("--", ""), _
                      DicRaw("AT"), _
                      DicRaw("BP"), _
                      DicRaw("HA"), _
                      DicRaw("VA"), _
                      DicRaw("SD"), _
                      DicRaw("HI"), _
                      DicRaw("HR"), _
                      DicRaw("PT"), _
                      "", _
                      "", _
                      "", _
                      "", _
                      "", _
                      "", _
                      DicRaw("DE")})
                    For W As Integer = 1 To WrkGrd.ColumnCount - 1
                      WrkGrd.Item(W, RwTxt).Style.ForeColor = Color.FromArgb(255, 255, 0, 0)
                    Next
                  Else
                    ' A plain comment becomes an unchecked row with the line's text, minus "--",
                    ' in the last column.
                    RwTxt = WrkGrd.Rows.Add( _
                             False, _
                             "", _
                             "--", _
                             "", _
                             "", _
                             "", _
                             "", _
                             "", _
                             "", _
                             "", _
                             "", _
                             "", _
                             "", _
                             "", _
                             "", _
                             "", _
                             "", _
                             S1.Replace("--", ""))
                    ' Visibility follows the ShoCom check box at load time only.
                    WrkGrd.Rows(RwTxt).Visible = ShoCom.Checked
                  End If
              End Select


              ' Add Orientation Back
              Dim NewSetup As New List(Of String)( _
                   New String() {"OP", "BP", "HI", "HR"})
              ' After each non-blank line, every value except OP, BP, HI and HR is cleared. The
              ' setup station, back point and heights therefore carry into later shots, while shot
              ' values never leak into the next row.
              For Each K As String In ValList
                If NewSetup.Contains(K) = False Then DicRaw(K) = ""
              Next
            End If
          Loop
          SR.Close()
        End Using


      ' Fixed-column format. Record type 02 sets a value used in column 8, 03 the instrument
      ' height, 07 the back station, 08 writes setup points and 09 writes shots. SDR22 uses narrow
      ' fields and SDR33 uses 16-character fields.
      Case "SDR" ' Sokkisha Raw Data Format
        Dim SprRaw As String = ""
        Dim ptShot As New List(Of String)
        Using SR As New StreamReader(FilNam, System.Text.Encoding.Default)
          Dim Line1 As String = SR.ReadLine.Trim
          ' Any other first line, or an empty file, loads nothing.
          If Line1.StartsWith("00NMSDR") Then
            '     00NMSDRxx or 00NMSDRxxx
            Dim Line2 As String = Line1.Substring(4, 5)

            ' Characters 4 to 8 of the first line choose the layout. For example, "00NMSDR22"
            ' gives "SDR22". Other values load nothing.
            If Line2 = "SDR22" Then
              ' These values persist across records, so every later 09 shot uses the most recent
              ' 02 and 03 values.
              Dim ptHSta As Double
              Dim ptInsH As Double
              Do Until SR.Peek() < 0
                Dim ProcLine As String = SR.ReadLine.Trim
                ' Every line, including blank ones, must have at least two characters, and each
                ' record type assumes its full field width.
                Dim ProcRecd As String = ProcLine.Substring(0, 2)
                Select Case ProcRecd
                  Case "02"
                    ' Prism Constant
                    ptHSta = DotNetSupp.GenStrings.ToDouble(ProcLine.Substring(38, 10).Trim)
                  Case "03"
                    ' Inst Height
                    ptInsH = DotNetSupp.GenStrings.ToDouble(ProcLine.Substring(4).Trim)
                  ' Characters 8 to 11 of a 07 record become the back station for all following
                  ' shot rows.
                  Case "07"
                    ' Reading cord together
                    SprRaw = ProcLine.Substring(8, 4).Trim ' no longer R10 but combined record
                  ' Point name in characters 4 to 7, then north, east and elevation in
                  ' 10-character fields, and a comment from 38. A point is added only once, and
                  ' east is placed before north in the grid.
                  Case "08"
                    ' Setup point
                    Dim ptSetup As String = ProcLine.Substring(4, 4).Trim
                    ' For example, a 08 line whose characters 8 to 17 read "  1000.000" gives
                    ' north 1000.
                    Dim ptSpNrt As Double = DotNetSupp.GenStrings.ToDouble(ProcLine.Substring(8, 10).Trim)
                    Dim ptSpEst As Double = DotNetSupp.GenStrings.ToDouble(ProcLine.Substring(18, 10).Trim)
                    Dim ptSpElv As Double = DotNetSupp.GenStrings.ToDouble(ProcLine.Substring(28, 10).Trim)
                    Dim ptSpCmt As String = ProcLine.Substring(38).Trim
                    If ptShot.Contains(ptSetup) = False Then
                      WrkGrd.Rows.Add( _
                            True, _
                            "", _
                            "SP", _
                            "", _
                            "", _
                            "", _
                            "", _
                            "", _
                            "", _
                            "", _
                            ptSetup, _
                            ptSpEst, _
                            ptSpNrt, _
                            ptSpElv, _
                            "", _
                            "", _
                            "", _
                            ptSpCmt)
                      ptShot.Add(ptSetup)
                    End If
                  ' From-point in characters 4 to 7 and to-point in 8 to 11. Then distance (12 to
                  ' 21), vertical angle (22 to 31), horizontal angle (32 to 41) and description
                  ' from 42.
                  Case "09"
                    ' Shots
                    Dim ptOpt As String = ProcLine.Substring(4, 4).Trim
                    ' Both angles are converted with Dec2Dms, and the field at 32 fills the
                    ' horizontal-angle column 5 ahead of the field at 22 in column 6.
                    Dim atAzTp As String = DotNetSupp.GenConvert.Dec2Dms(DotNetSupp.GenStrings.ToDouble(ProcLine.Substring(32, 10).Trim), 0)
                    Dim atPmTp As String = DotNetSupp.GenConvert.Dec2Dms(DotNetSupp.GenStrings.ToDouble(ProcLine.Substring(22, 10).Trim), 0)
                    ' The distance is stored as a Double in column 7, next to the 02 and 03 values
                    ' in columns 8 and 9.
                    Dim atSdBp As Double = DotNetSupp.GenStrings.ToDouble(ProcLine.Substring(12, 10).Trim)
                    Dim atDesc As String = ProcLine.Substring(42).Trim
                    Dim atShot As String = ProcLine.Substring(8, 4).Trim
                    ' Only the first observation to a given point is kept. Later shots to the same
                    ' point, or to a listed setup point, are skipped.
                    If ptShot.Contains(atShot) = False Then
                      WrkGrd.Rows.Add( _
                          True, _
                          ptOpt, _
                          "SS", _
                          "AR", _
                          SprRaw, _
                          atAzTp, _
                          atPmTp, _
                          atSdBp, _
                          ptHSta, _
                          ptInsH, _
                          atShot, _
                          "", _
                          "", _
                          "", _
                          "", _
                          "", _
                          "", _
                          atDesc)
                      ptShot.Add(atShot)
                    End If
                End Select
              Loop

            ElseIf Line2 = "SDR33" Then
              ' SDR33 records keep the same meaning as SDR22 but use 16-character fields. The 02
              ' value is at 68 to 83, the 07 back station at 20 to 35, and the 08 name at 4 to 19,
              ' followed by north, east, elevation and a comment from 68.
              Dim ptHSta As Double
              Dim ptInsH As Double
              Do Until SR.Peek() < 0
                Dim ProcLine As String = SR.ReadLine.Trim
                Dim ProcRecd As String = ProcLine.Substring(0, 2)
                Select Case ProcRecd
                  Case "02"
                    ' Prism Constant
                    ptHSta = DotNetSupp.GenStrings.ToDouble(ProcLine.Substring(68, 16).Trim)
                  Case "03"
                    ' Inst Height
                    ptInsH = DotNetSupp.GenStrings.ToDouble(ProcLine.Substring(4).Trim)
                  Case "07"
                    ' Reading cord together
                    SprRaw = ProcLine.Substring(20, 16).Trim ' no longer R10 but combined record
                  Case "08"
                    ' Setup point
                    Dim ptSetup As String = ProcLine.Substring(4, 16).Trim
                    ' North, east and elevation occupy 20 to 35, 36 to 51 and 52 to 67, and are
                    ' again placed east before north in the grid.
                    Dim ptSpNrt As Double = DotNetSupp.GenStrings.ToDouble(ProcLine.Substring(20, 16).Trim)
                    Dim ptSpEst As Double = DotNetSupp.GenStrings.ToDouble(ProcLine.Substring(36, 16).Trim)
                    Dim ptSpElv As Double = DotNetSupp.GenStrings.ToDouble(ProcLine.Substring(52, 16).Trim)
                    Dim ptSpCmt As String = ProcLine.Substring(68).Trim
                    If ptShot.Contains(ptSetup) = False Then
                      WrkGrd.Rows.Add( _
                          True, _
                          "", _
                          "SP", _
                          "", _
                          "", _
                          "", _
                          "", _
                          "", _
                          "", _
                          "", _
                          ptSetup, _
                          ptSpEst, _
                          ptSpNrt, _
                          ptSpElv, _
                          "", _
                          "", _
                          "", _
                          ptSpCmt)
                      ptShot.Add(ptSetup)
                    End If
                  ' Shot fields are from-point 4 to 19, to-point 20 to 35, distance 36 to 51,
                  ' vertical angle 52 to 67, horizontal angle 68 to 83 and description from 84.
                  Case "09"
                    ' Shots
                    Dim ptOpt As String = ProcLine.Substring(4, 16).Trim
                    Dim atAzTp As String = DotNetSupp.GenConvert.Dec2Dms(DotNetSupp.GenStrings.ToDouble(ProcLine.Substring(68, 16).Trim), 0)
                    Dim atPmTp As String = DotNetSupp.GenConvert.Dec2Dms(DotNetSupp.GenStrings.ToDouble(ProcLine.Substring(52, 16).Trim), 0)
                    Dim atSdBp As Double = DotNetSupp.GenStrings.ToDouble(ProcLine.Substring(36, 16).Trim)
                    Dim atDesc As String = ProcLine.Substring(84).Trim
                    Dim atShot As String = ProcLine.Substring(20, 16).Trim
                    ' As in SDR22, only the first shot to each point is added to the grid.
                    If ptShot.Contains(atShot) = False Then
                      WrkGrd.Rows.Add( _
                      True, _
                      ptOpt, _
                      "SS", _
                      "AR", _
                      SprRaw, _
                      atAzTp, _
                      atPmTp, _
                      atSdBp, _
                      ptHSta, _
                      ptInsH, _
                      atShot, _
                      "", _
                      "", _
                      "", _
                      "", _
                      "", _
                      "", _
                      atDesc)
                      ptShot.Add(atShot)
                    End If
                End Select
              Loop

            End If
          End If
          SR.Close()
        End Using

    End Select

    ' Reached only when parsing succeeded; an exception skips this message and the sizing below.
    SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Reading Raw Data File ... Done.", True)

    ' All columns except the last fit their content. The last column fills the remaining width,
    ' and rows grow to fit multi-line cells.
    For J As Short = 0 To WrkGrd.ColumnCount - 2
      WrkGrd.Columns(J).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
    Next

    WrkGrd.Columns(WrkGrd.ColumnCount - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
    WrkGrd.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells

    WrkGrd.AutoResizeColumns()
    WrkGrd.AutoResizeRows()

    Finally
    ' Runs after success or failure, so the grid is never left disabled or frozen and the cursor
    ' always returns to normal.
    WrkGrd.ResumeLayout()
    WrkGrd.Enabled = True

    Cursor = Cursors.Default
    DotNetSupp.GenSystem.DoEvents()
    End Try
  End Sub
#End Region

End Class
