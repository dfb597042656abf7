' Draws survey linework and symbol blocks into model space from coded point descriptions, driven
' by a grid of code rows that can be saved to and loaded from a ¦-delimited control file.
' Accept_Click reads points from a point group or a coordinate file and runs the selected coding
' style, which turns descriptions into entries of a shared dictionary whose values read
' row¦close-flag¦comma-separated point names, with braces marking arc runs. Each entry then
' becomes a polyline, fitted polyline, 3D polyline or spline that takes its layer, color and
' linetype from its grid row. Blocks are then inserted for points whose descriptions hold an
' enabled row's code, and every created entity is tagged with XData so a later run can erase it
' first. All drawing happens in one transaction that is committed at the end, while form settings
' persist in the registry between sessions.
Imports System.Text
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Public Class PntAutoDraw

    ' class constants
    Private AppNam As String = "DSMW_AUTODRAW"
    ''' <summary>
    ''' Registry subkey under which the form's settings are stored and restored, and the topic
    ''' passed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "PntDrwAut"

    ''' <summary>
    ''' Runs the whole draw in a fixed order: collect points, let the chosen style fill the key
    ''' dictionary, erase earlier tagged output if asked, draw the strings, place blocks, tag
    ''' everything, commit. The SDMS branch's Exit Sub leaves inside the Using block, so the
    ''' transaction is disposed uncommitted and nothing from this click is kept.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click

        ' True while an arc run has been opened with "{" and not yet closed; reused as that flag
        ' by the CS, EP, FBK and TGO styles.
        Dim InSpline As Boolean
        ' TGO only: True while a string started by an S code is still collecting points; cleared
        ' after each grid row.
        Dim InCurve As Boolean

        ' One transaction covers erasing, drawing, block loading and XData tagging, so the result
        ' is committed all together at the end.
        Using DocTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim ModelSpaceBlock As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)

            ' Stays empty when neither source option applies or the file box fails
            ' GenStrings.IsValid, which leads to the No Points Defined message below.
            Dim PntAll As New List(Of SurveyPoint)
            If OptGrp.Checked = True _
            Then
                PntAll = Points.GetGroup(GrpLst.Text)
            ElseIf OptFil.Checked And GenStrings.IsValid(SvyFil.Text) _
            Then
                PntAll = PointSupport.PntFileRead(SvyFil.Text)
            End If

            If PntAll.Count > 0 _
            Then
                ' Zero-padded prefix that keeps keys distinct when several strings share one code:
                ' the first CS or Generic string for EP gets key 00000¦EP, the next string of any
                ' row gets 00001¦...; TGO advances it once per started string.
                Dim SetCount As Integer = 0

                Dim PointOne As SurveyPoint = Nothing
                ' IDs of each entity created in this click; all of them receive the XData tag once
                ' drawing is finished.
                Dim LineWork As New List(Of ObjectId)
                ' One entry per string. Example value 3¦O¦1,{2,3,4},5 means grid row 3, open, a
                ' straight segment 1 to 2, an arc through 2, 3 and 4, then straight to 5. The flag
                ' letter comes from the first character of the Close column (O for Open, C for
                ' Close, B for BClose) unless a style code overrides it.
                Dim PlineKeys As New Dictionary(Of String, String)

                ' The wait cursor stays until the end of a successful run; the SDMS file message
                ' restores it before leaving.
                Me.Cursor = Cursors.WaitCursor
                ' Lets the cursor change appear before the long processing starts.
                GenSystem.DoEvents()

                Dim OrdValue As Double
                Dim CodeList As List(Of String)

                ' Each case only fills PlineKeys; drawing and block placement after the Select are
                ' shared by all styles. A method text matching no case leaves PlineKeys empty, so
                ' only blocks are placed.
                Select Case PrcMth.Text
                    Case "CS Style Coding"
                        ' An NE word zeroes that point's elevation before any string is built, so
                        ' every later lookup of the point, including block placement, sees Z = 0.
                        For Each PntCurr As SurveyPoint In PntAll
                            If GenStrings.IsValid(PntCurr.RawDescription) _
                            Then
                                ' Descriptions are trimmed, upper-cased and split on single
                                ' spaces, so codes must match whole words; doubled spaces yield
                                ' empty words that match nothing.
                                CodeList = New List(Of String)(PntCurr.RawDescription.Trim.ToUpper.Split(New Char() {Chr(32)}))
                                If CodeList.Contains("NE") _
                                Then
                                    PntCurr.Elevation = 0.0
                                End If
                            End If
                        Next

                        ' The progress range is the grid row count less one, matching the number
                        ' of rows the loop below visits and bumps.
                        ProgressInit(ActEdt, "Evaluating:", WrkGrd.Rows.Count - 1)
                        ' Rows.Count - 2 stops before the grid's last row, the same row the save
                        ' routine leaves out of its row count.
                        For ControlRow As Integer = 0 To WrkGrd.Rows.Count - 2
                            If WrkGrd("ColTog", ControlRow).Value = True _
                            Then
                                ' Starts from the row's Close column; a CLO or RECT word on any
                                ' matching point overrides it with C or B for the whole string.
                                Dim SegClose As String = "N"
                                InSpline = False
                                Dim PntLast As String = ""
                                Dim PntList As String = ""

                                Dim PntCode As String = WrkGrd("ColCod", ControlRow).Value.ToString.ToUpper
                                SegClose = WrkGrd("ColCls", ControlRow).Value.ToString.ToUpper
                                ' The key is prepared before scanning, but it is stored, and
                                ' SetCount advanced, only when the row gathers at least one point.
                                PntLast = SetCount.ToString("00000") & "¦" & PntCode

                                ' Rows whose Connect value fails GenStrings.IsValid build no
                                ' string here but can still place blocks later.
                                If GenStrings.IsValid(WrkGrd("ColDrw", ControlRow).Value.ToString) _
                                Then
                                    ' Points are taken in list order, so each string follows the
                                    ' order of the group or file.
                                    For LineLoop As Integer = 0 To PntAll.Count - 1
                                        PointOne = PntAll(LineLoop)
                                        If GenStrings.IsValid(PointOne.RawDescription) _
                                        Then
                                            CodeList = New List(Of String)(PointOne.RawDescription.Trim.ToUpper.Split(New Char() {Chr(32)}))
                                            If CodeList.Contains(PntCode) _
                                            Then
                                                Dim PointFeed As String = PointOne.Point
                                                If CodeList.Contains("CLO") _
                                                Then
                                                    SegClose = "C"
                                                ElseIf CodeList.Contains("RECT") _
                                                Then
                                                    SegClose = "B"
                                                End If
                                                ' PT closes an open arc by suffixing "}". If the
                                                ' same point also carries PC, it is written here as
                                                ' the arc end and stripped of braces so the PC
                                                ' branch writes it again as "{p"; for point 4 coded
                                                ' "EP PT PC" the list gets ...,4},{4,... and the
                                                ' next arc starts where the last one ended.
                                                If CodeList.Contains("PT") _
                                                Then
                                                    If InSpline = True _
                                                    Then
                                                        PointFeed &= "}"
                                                        If CodeList.Contains("PC") _
                                                        Then
                                                            PntList &= "," & PointFeed
                                                            PointFeed = PointFeed.Replace("{", "").Replace("}", "")
                                                        End If
                                                        InSpline = False
                                                    End If
                                                End If
                                                ' PC opens an arc only when none is open, so a
                                                ' second PC inside an arc adds no extra brace.
                                                If CodeList.Contains("PC") _
                                                Then
                                                    If InSpline = False _
                                                    Then
                                                        PointFeed = "{" & PointFeed
                                                        InSpline = True
                                                    End If
                                                End If
                                                ' Separates every point after the first with a
                                                ' comma.
                                                PntList &= IIf(GenStrings.IsValid(PntList), ",", "")
                                                PntList &= PointFeed
                                            End If
                                        End If
                                    Next
                                    If GenStrings.IsValid(PntList) _
                                    Then
                                        ' Substring(0, 1) reduces OPEN, CLOSE or BCLOSE to O, C or
                                        ' B; a C or B set by CLO or RECT is already one letter.
                                        PlineKeys.Add(PntLast, ControlRow.ToString & "¦" & SegClose.Substring(0, 1) & "¦" & PntList)
                                        SetCount += 1
                                    End If
                                End If
                            End If
                            ' Bumped for every visited row, enabled or not, so the bar reaches its
                            ' full range.
                            ProgressBump(ActEdt)
                        Next
                        ProgressStop(ActEdt)

                    Case "EP Style Coding"
                        ' PntLast holds the previously processed point across all rows and line
                        ' numbers; a "-" suffix uses it as the arc start.
                        Dim PntLast As String = ""
                        ' Line keys that received points after they were finished; reported at the
                        ' end.
                        Dim DupList As New List(Of String)
                        ' Line keys finished by a "+" or "!" suffix; later points for these keys
                        ' are refused.
                        Dim DupName As New List(Of String)
                        ' Every key created, echoed alongside the duplicates so the used line
                        ' names can be compared.
                        Dim DupUsed As New List(Of String)
                        For ControlRow As Integer = 0 To WrkGrd.Rows.Count - 2
                            If WrkGrd("ColTog", ControlRow).Value = True _
                            Then
                                If GenStrings.IsValid(WrkGrd("ColDrw", ControlRow).Value.ToString) _
                                Then
                                    ' First character of the Close column text, for example O from
                                    ' Open.
                                    Dim SegClose As String = WrkGrd("ColCls", ControlRow).Value.ToString.Substring(0, 1)
                                    ' Dots are removed from the row code so it can equal the first
                                    ' dot-separated part of a description.
                                    Dim ForCode As String = WrkGrd("ColCod", ControlRow).Value.ToString.ToUpper.Replace(".", "")
                                    For Each PointEach As SurveyPoint In PntAll
                                        Dim PointNumb As String = PointEach.RawDescription
                                        If GenStrings.IsValid(PointNumb) _
                                        Then
                                            ' The suffix marks + - ! / are removed before
                                            ' splitting, so EP.1.2- gives the parts EP, 1 and 2;
                                            ' the unmodified RawDescription is still checked for
                                            ' those suffixes below.
                                            PointNumb = GenStrings.RemoveChars(PointNumb, "+-!/")
                                            Dim NameList As New List(Of String)(PointNumb.ToUpper.Split(New Char() {"."c}))
                                            If NameList(0).Equals(ForCode.ToUpper) _
                                            Then
                                                If NameList.Count > 1 _
                                                Then
                                                    ' Each line part is passed through
                                                    ' GenStrings.StripNonNumber before it is used in a
                                                    ' key.
                                                    For NextList As Integer = 1 To NameList.Count - 1
                                                        NameList(NextList) = GenStrings.StripNonNumber(NameList(NextList), True)
                                                    Next
                                                    ' One point can feed several numbered lines: parts 1
                                                    ' and 2 add it to both EP-1 and EP-2.
                                                    For NextList As Integer = 1 To NameList.Count - 1
                                                        Dim PntKey As String = ForCode & "-" & NameList(NextList)
                                                        ' Keys already finished take no more points; their
                                                        ' names are collected in DupList instead.
                                                        If DupName.Contains(PntKey) = False _
                                                        Then
                                                            Dim PntFeed As String = PointEach.Point.ToString
                                                            If PlineKeys.ContainsKey(PntKey) = False _
                                                            Then
                                                                ' A new value ends with ¦ and holds no points yet,
                                                                ' which the EndsWith check below relies on to skip
                                                                ' the leading comma.
                                                                PlineKeys.Add(PntKey, ControlRow.ToString & "¦" & SegClose & "¦")
                                                                DupUsed.Add(PntKey)
                                                            End If
                                                            If PlineKeys(PntKey).EndsWith("¦") = False _
                                                            Then
                                                                PlineKeys(PntKey) &= ","
                                                            End If
                                                            PlineKeys(PntKey) &= PntFeed
                                                            ' InSpline was set by the previous point's "-"
                                                            ' suffix, so this point closes the arc. Example: 1
                                                            ' EP.1, 2 EP.1-, 3 EP.1 gives 1, then {1,2, and
                                                            ' finally {1,2,3}, a three-point arc.
                                                            If InSpline = True _
                                                            Then
                                                                PlineKeys(PntKey) &= "}"
                                                                InSpline = False
                                                            End If
                                                            ' A "-" suffix opens an arc at the previous
                                                            ' processed point. If that point already ends an
                                                            ' arc, as in ...,5},6, it cannot also take "{", so
                                                            ' the trailing 6 is rewritten to {5,6 and 5 is
                                                            ' repeated as the new start; otherwise BraceLast
                                                            ' puts "{" on the last occurrence of the previous
                                                            ' point.
                                                            If PointEach.RawDescription.EndsWith("-") = True _
                                                            Then
                                                                If PlineKeys(PntKey).EndsWith("}," & PntFeed) _
                                                                Then
                                                                    PlineKeys(PntKey) = PlineKeys(PntKey).Substring(0, PlineKeys(PntKey).Length - PntFeed.Length) & "{" & PntLast & "," & PntFeed
                                                                Else
                                                                    PlineKeys(PntKey) = BraceLast(PlineKeys(PntKey), PntLast)
                                                                End If
                                                                InSpline = True
                                                            End If
                                                            ' "+" closes the line by replacing its close flag
                                                            ' with C and finishes it; "!" finishes it with the
                                                            ' flag unchanged.
                                                            If PointEach.RawDescription.EndsWith("+") = True _
                                                            Then
                                                                PlineKeys(PntKey) = PlineKeys(PntKey).Replace("¦" & SegClose & "¦", "¦C¦")
                                                                GenStrings.CheckAdd(DupName, PntKey)
                                                            ElseIf PointEach.RawDescription.EndsWith("!") = True _
                                                            Then
                                                                GenStrings.CheckAdd(DupName, PntKey)
                                                            End If
                                                            PntLast = PntFeed
                                                        Else
                                                            GenStrings.CheckAdd(DupList, PntKey)
                                                        End If
                                                    Next
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        Next
                        ' Used and duplicate key names are echoed only when at least one duplicate
                        ' occurred.
                        If DupList.Count > 0 _
                        Then
                            DupUsed.Sort()
                            DupList.Sort()
                            EchoString(ActEdt, vbCrLf & "DS> Used: " & GenStrings.Joined(DupUsed, ", "), True)
                            EchoString(ActEdt, vbCrLf & "DS> Dups: " & GenStrings.Joined(DupList, ", "), True)
                        End If

                    Case "FBK Style Coding"
                        ' PntLast is only a scratch copy of a value while appending.
                        Dim PntLast As String = ""
                        ' Key that most recently received a point; the C code closes that string.
                        Dim FeatCode As String = ""
                        Dim FeatAdd As String = ""
                        ' Position within the current curve; 1 means the next matched point starts
                        ' it.
                        Dim CodeSeen As Integer = 0
                        ' Number of points in the current curve, counting its start and end
                        ' points.
                        Dim CodeFeat As Integer = 0
                        ' Close flag letter taken from the row being evaluated.
                        Dim CodeName As String = "O"
                        InSpline = False
                        For LineLoop As Integer = 0 To PntAll.Count - 1
                            PointOne = PntAll(LineLoop)
                            If GenStrings.IsValid(PointOne.RawDescription) _
                            Then
                                ' Each pair of spaces becomes one before splitting, and case is
                                ' kept, so codes here are matched as written.
                                CodeList = New List(Of String)(PointOne.RawDescription.Replace("  ", " ").Split(" "))
                                ' C3 starts a three-point arc at this point.
                                If CodeList.Contains("C3") _
                                Then
                                    InSpline = True
                                    CodeSeen = 1
                                    CodeFeat = 3
                                ElseIf CodeList.Contains("MCS") _
                                Then
                                    InSpline = True
                                    CodeSeen = 1
                                    For RangeLoop As Integer = LineLoop To PntAll.Count - 1
                                        Dim MCECheck As New List(Of String)(PntAll(RangeLoop).RawDescription.Split(" "))
                                        If MCECheck.Contains("MCE") _
                                        Then
                                            CodeFeat = RangeLoop - LineLoop + 1
                                            Exit For
                                        End If
                                    Next
                                End If
                                ' Every enabled row is tried against each point, so one point can
                                ' extend strings for several rows.
                                For ControlRow As Integer = 0 To WrkGrd.Rows.Count - 2
                                    If WrkGrd("ColTog", ControlRow).Value = True _
                                    Then
                                        ' This style stores the first letter of the ColCls text as
                                        ' the close flag. The C code below replaces it
                                        ' with C.
                                        CodeName = Strings.Left(CStr(WrkGrd("ColCls", ControlRow).Value), 1).ToUpper
                                        Dim ForCode As String = WrkGrd("ColCod", ControlRow).Value.ToString.ToUpper
                                        If GenStrings.IsValid(WrkGrd("ColDrw", ControlRow).Value.ToString.ToUpper) _
                                        Then
                                            For Each PointCode As String In CodeList
                                                ' Like lets a row code act as a pattern, so EP*
                                                ' matches EP1 and EP2; the matched word, not the row
                                                ' code, becomes the key, giving each distinct word
                                                ' its own string. Only the first matching word of a
                                                ' point is used per row.
                                                If PointCode Like ForCode _
                                                Then
                                                    Dim PntFeed As String = PointOne.Point
                                                    ' With CodeFeat 3 the counter runs 1 (prefix "{",
                                                    ' becomes 2), 2 (becomes 3), then 3 (suffix "}",
                                                    ' curve ends), so three points read {a,b,c}.
                                                    If InSpline = True _
                                                    Then
                                                        If CodeSeen = 1 _
                                                        Then
                                                            PntFeed = "{" & PntFeed
                                                            CodeSeen += 1
                                                        ElseIf CodeSeen = CodeFeat _
                                                        Then
                                                            PntFeed &= "}"
                                                            InSpline = False
                                                        Else
                                                            CodeSeen += 1
                                                        End If
                                                    End If
                                                    ' An existing string gets the point appended after a
                                                    ' comma; otherwise a new entry starts with this row
                                                    ' and its flag.
                                                    If PlineKeys.ContainsKey(PointCode) = True Then
                                                        PntLast = PlineKeys(PointCode)
                                                        FeatAdd = PntLast & "," & PntFeed
                                                        PlineKeys(PointCode) = FeatAdd
                                                        FeatCode = PointCode
                                                    Else
                                                        FeatCode = PointCode
                                                        PlineKeys.Add(PointCode, ControlRow.ToString & "¦" & CodeName & "¦" & PntFeed)
                                                    End If
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                    End If
                                Next

                                ' C closes the string last fed: its value is split on ¦, the flag
                                ' field set to C, rejoined and stored again under the same key.
                                If CodeList.Contains("C") _
                                Then
                                    If GenStrings.IsValid(FeatCode) _
                                    Then
                                        PntLast = PlineKeys(FeatCode)
                                        PlineKeys.Remove(FeatCode)
                                        Dim FeatPart As String() = PntLast.Split("¦"c)
                                        FeatPart(1) = "C"
                                        FeatAdd = String.Join("¦", FeatPart)
                                        PlineKeys.Add(FeatCode, FeatAdd)
                                    End If
                                End If
                            End If
                        Next

                    Case "Generic Connect"
                        ' Each enabled row collects, in list order, every point whose description
                        ' has the row code as a whole word; no arc or close codes apply, so the
                        ' Close column alone sets the flag.
                        For ControlRow As Integer = 0 To WrkGrd.Rows.Count - 2
                            If WrkGrd("ColTog", ControlRow).Value = True _
                            Then
                                Dim SegClose As String = ""
                                Dim PntLast As String = ""
                                Dim PntList As String = ""

                                Dim PntCode As String = WrkGrd("ColCod", ControlRow).Value.ToString.ToUpper
                                SegClose = WrkGrd("ColCls", ControlRow).Value.ToString.ToUpper
                                PntLast = SetCount.ToString("00000") & "¦" & PntCode

                                If GenStrings.IsValid(WrkGrd("ColDrw", ControlRow).Value.ToString) _
                                Then
                                    For LineLoop As Integer = 0 To PntAll.Count - 1
                                        PointOne = PntAll(LineLoop)
                                        If GenStrings.IsValid(PointOne.RawDescription) _
                                        Then
                                            CodeList = New List(Of String)(PointOne.RawDescription.Trim.ToUpper.Split(New Char() {Chr(32)}))
                                            If CodeList.Contains(PntCode) _
                                            Then
                                                Dim PointFeed As String = PointOne.Point
                                                PntList &= IIf(GenStrings.IsValid(PntList), ",", "")
                                                PntList &= PointFeed
                                            End If
                                        End If
                                    Next
                                    If GenStrings.IsValid(PntList) _
                                    Then
                                        PlineKeys.Add(PntLast, ControlRow.ToString & "¦" & SegClose.Substring(0, 1) & "¦" & PntList)
                                        SetCount += 1
                                    End If
                                End If
                            End If
                        Next

                    Case "SDMS Figure Code"
                        ' The raw file is needed because its PL: records are read directly below.
                        If GenStrings.IsValid(SvyFil.Text) = True _
                        Then
                            Dim PntLast As String = ""
                            Points.Add(PntAll, True, "")
                            Dim FigFeats As New Dictionary(Of String, String)
                            For Each PointEach As SurveyPoint In PntAll
                                ' Extended data can supply FE, which replaces the point's
                                ' description, and FG, which names the figure the point joins;
                                ' points are appended to figures in list order.
                                Dim PointData As Dictionary(Of String, String) = PointEach.Extended
                                If PointData IsNot Nothing Then
                                    If PointData.Count > 0 _
                                    Then
                                        If PointData.ContainsKey("FE") _
                                        Then
                                            PointEach.RawDescription = PointData("FE")
                                        End If
                                        If PointData.ContainsKey("FG") _
                                        Then
                                            PntLast = PointData("FG")
                                            If GenStrings.IsValid(PntLast) _
                                            Then
                                                If FigFeats.ContainsKey(PntLast) = False _
                                                Then
                                                    FigFeats.Add(PntLast, PointEach.Point)
                                                Else
                                                    FigFeats(PntLast) &= "," & PointEach.Point
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Next

                            ' Re-reads the file as text: an FE: line sets the current figure name
                            ' and a PL: line gives a point range that Points.RangeList expands;
                            ' those names are appended to that figure after any points already
                            ' tagged through FG.
                            Using WrkFil As New System.IO.StreamReader(SvyFil.Text, Encoding.Default)
                                Do While WrkFil.Peek >= 0
                                    Dim Inputs As String = WrkFil.ReadLine.Trim
                                    If Inputs.StartsWith("FE:") = True _
                                    Then
                                        PntLast = Inputs.Substring(3)
                                    ElseIf Inputs.StartsWith("PL:") = True _
                                    Then
                                        Inputs = Inputs.Substring(3)
                                        Dim PntList As List(Of String) = Points.RangeList(Inputs)
                                        Dim PointList As String = Join(PntList.ToArray, ",")
                                        If FigFeats.ContainsKey(PntLast) = False _
                                        Then
                                            FigFeats.Add(PntLast, PointList)
                                        Else
                                            FigFeats(PntLast) &= "," & PointList
                                        End If
                                    End If
                                Loop
                                WrkFil.Close()
                            End Using

                            ' Each figure name is matched against the Code column to find the grid
                            ' row that supplies its style.
                            For Each FigKey As KeyValuePair(Of String, String) In FigFeats
                                Dim RowCode As Integer = -1
                                For RowLoop As Integer = 0 To WrkGrd.RowCount - 1
                                    If WrkGrd("ColCod", RowLoop).Value = FigKey.Key _
                                    Then
                                        RowCode = RowLoop
                                        Exit For
                                    End If
                                Next
                                ' A figure with no matching row gets a new enabled Open row; its
                                ' Connect value is 2DPoly when GenDouble.IsFlat judges the
                                ' figure's Z values flat, otherwise 3DPoly.
                                If RowCode = -1 _
                                Then
                                    Dim ZList As New List(Of Double)
                                    For Each PntOne As String In Points.RangeList(FigKey.Value)
                                        Dim PntNumb As Integer = PointList.IndexOf(PntAll, PntOne)
                                        If PntNumb > -1 _
                                        Then
                                            Dim PointFig As SurveyPoint = PntAll(PntNumb)
                                            ZList.Add(PointFig.Location.Z)
                                        End If
                                    Next
                                    RowCode = WrkGrd.Rows.Add(New Object() {True, FigKey.Key, "", "", "", "Open", False, "", "", "", ""})
                                    WrkGrd("ColDrw", RowCode).Value = IIf(GenDouble.IsFlat(ZList), "2DPoly", "3DPoly")
                                End If
                                ' SDMS strings are always stored with the O flag, whatever the
                                ' row's Close column says.
                                PlineKeys.Add(FigKey.Key, RowCode & "¦O¦" & FigKey.Value)
                                SetCount += 1
                            Next
                        Else
                            MsgBox("Data File Not Found", MsgBoxStyle.Exclamation, Me.Text)
                            Me.Cursor = Cursors.Default
                            Exit Sub
                        End If

                    ' Within each enabled row a string opens on S and ends on C (flag C), CR (flag
                    ' B), F directly after the code, or S directly after the code, which also
                    ' opens the next string; one still open after the last point is stored with
                    ' the row's flag. Example: 1 EP S, 2 EP SC, 3 EP, 4 EP FC, 5 EP F gives
                    ' 1,{2,3,4},5.
                    Case "TGO Style Coding"
                        InSpline = False
                        Dim PntLast As String = ""
                        Dim FeatCode As String = ""
                        Dim FeatAdd As String = ""
                        Dim CodeName As String = ""
                        For ControlRow As Integer = 0 To WrkGrd.Rows.Count - 2
                            If WrkGrd("ColTog", ControlRow).Value = True _
                            Then
                                Dim ForCode As String = WrkGrd("ColCod", ControlRow).Value.ToString.ToUpper
                                CodeName = WrkGrd("ColCls", ControlRow).Value.ToString.ToUpper
                                If GenStrings.IsValid(WrkGrd("ColDrw", ControlRow).Value.ToString) _
                                Then
                                    For LineLoop As Integer = 0 To PntAll.Count - 1
                                        PointOne = PntAll(LineLoop)
                                        If GenStrings.IsValid(PointOne.RawDescription) _
                                        Then
                                            CodeList = New List(Of String)(PointOne.RawDescription.Trim.ToUpper.Split(Chr(32)))
                                            If CodeList.Contains(ForCode) _
                                            Then
                                                ' S right after the code ends the current string,
                                                ' closing any open arc first, before the check below
                                                ' opens a new one.
                                                If InCurve = True And CodeList.Contains("S") = True _
                                                Then
                                                    If CodeList.IndexOf("S") = CodeList.IndexOf(ForCode) + 1 _
                                                    Then
                                                        InCurve = False
                                                        If InSpline = True And FeatAdd.EndsWith("}") = False _
                                                        Then
                                                            FeatAdd &= "}"
                                                        End If
                                                        If GenStrings.IsValid(FeatAdd) _
                                                        Then
                                                            PlineKeys.Add(PntLast, ControlRow.ToString & "¦" & CodeName.Substring(0, 1) & "¦" & FeatAdd)
                                                        End If
                                                    End If
                                                End If
                                                ' Each new string takes a fresh numbered key and
                                                ' starts with empty text and no open arc.
                                                If InCurve = False _
                                                Then
                                                    If CodeList.Contains("S") = True _
                                                    Then
                                                        PntLast = SetCount.ToString("00000") & "¦" & ForCode
                                                        FeatAdd = ""
                                                        InSpline = False
                                                        InCurve = True
                                                        SetCount += 1
                                                    End If
                                                End If
                                                If InCurve = True Then
                                                    ' FeatCode here holds this point's name, not a key.
                                                    FeatCode = PointOne.Point
                                                    ' JTP replaces the collected text with the word
                                                    ' after it, so the string begins at that named
                                                    ' point.
                                                    If CodeList.Contains("JTP") _
                                                    Then
                                                        FeatAdd = CodeList(CodeList.IndexOf("JTP") + 1)
                                                    End If
                                                    ' SC counts only within two words after the code; it
                                                    ' writes a comma and "{" so this point becomes the
                                                    ' start of an arc.
                                                    If CodeList.Contains("SC") _
                                                    Then
                                                        If CodeList.IndexOf("SC") - CodeList.IndexOf(ForCode) <= 2 _
                                                        Then
                                                            ' If an arc is already open, or this point also
                                                            ' carries FC, the point first closes that arc, so it
                                                            ' appears as both the end of one arc and the start
                                                            ' of the next.
                                                            If InSpline = True Or CodeList.Contains("FC") _
                                                            Then
                                                                FeatAdd &= "," & FeatCode & "}"
                                                            End If
                                                            If GenStrings.IsValid(FeatAdd) _
                                                            Then
                                                                FeatAdd &= IIf(GenStrings.IsValid(FeatAdd), ",", "")
                                                            End If
                                                            FeatAdd &= "{"
                                                            InSpline = True
                                                        End If
                                                    End If
                                                    ' A comma is added unless the text is empty or
                                                    ' already ends in ¦, a comma or "{".
                                                    If FeatAdd.EndsWith("¦") = False Then
                                                        If FeatAdd.EndsWith(",") = False Then
                                                            If FeatAdd.EndsWith("{") = False Then
                                                                FeatAdd &= IIf(GenStrings.IsValid(FeatAdd), ",", "")
                                                            End If
                                                        End If
                                                    End If
                                                    FeatAdd &= FeatCode
                                                    ' FC ends the arc at this point.
                                                    If CodeList.Contains("FC") _
                                                    Then
                                                        FeatAdd &= "}"
                                                        InSpline = False
                                                    End If
                                                    If CodeList.Contains("C") _
                                                    Then
                                                        If GenStrings.IsValid(FeatAdd) _
                                                        Then
                                                            PlineKeys.Add(PntLast, ControlRow.ToString & "¦C¦" & FeatAdd)
                                                        End If
                                                        InCurve = False
                                                    End If
                                                    If CodeList.Contains("CR") _
                                                    Then
                                                        If GenStrings.IsValid(FeatAdd) _
                                                        Then
                                                            PlineKeys.Add(PntLast, ControlRow.ToString & "¦B¦" & FeatAdd)
                                                        End If
                                                        InCurve = False
                                                    End If
                                                    If CodeList.Contains("F") Then
                                                        If CodeList.IndexOf("F") = CodeList.IndexOf(ForCode) + 1 Then
                                                            If InSpline = True And FeatAdd.EndsWith("}") = False Then
                                                                FeatAdd &= "}"
                                                            End If
                                                            If GenStrings.IsValid(FeatAdd) Then
                                                                PlineKeys.Add(PntLast, ControlRow.ToString & "¦" & CodeName.Substring(0, 1) & "¦" & FeatAdd)
                                                            End If
                                                            InCurve = False
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                                ' A string still open when the row's points run out is stored with
                                ' the row's close flag.
                                If InCurve = True Then
                                    If InSpline = True And FeatAdd.EndsWith("}") = False Then
                                        FeatAdd &= "}"
                                    End If
                                    If GenStrings.IsValid(FeatAdd) Then
                                        PlineKeys.Add(PntLast, ControlRow.ToString & "¦" & CodeName.Substring(0, 1) & "¦" & FeatAdd)
                                    End If
                                End If
                                ' Reset so the next row cannot continue this row's string.
                                InCurve = False
                            End If
                        Next
                    Case Else : ' Don't do anything

                End Select

                ' Erases every entity carrying this form's XData application name, so a rerun
                ' replaces earlier output instead of adding to it.
                If DelOld.Checked _
                Then
                    Dim FiltList As New List(Of TypedValue)
                    FiltList.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AppNam))
                    Dim FiltSet As SelectionFilter = New SelectionFilter(FiltList.ToArray)
                    Dim SelSet As PromptSelectionResult = ActEdt.SelectAll(New SelectionFilter(FiltList.ToArray))
                    If SelSet.Value IsNot Nothing _
                    Then
                        ObjectErase(ActDbs, New List(Of ObjectId)(SelSet.Value.GetObjectIds))
                    End If
                End If

                ' Value passed to ExtCircularArc.Points when arcs are turned into point runs for
                ' 3DPolyArc; the form's default is 0.25.
                OrdValue = GenStrings.ToDouble(MidOrd.Text)
                For Each PntKeys As KeyValuePair(Of String, String) In PlineKeys
                    Dim RowData As String = PntKeys.Value
                    ' Part 0 is the grid row, part 1 the close flag, part 2 the point list.
                    Dim RowWork As New List(Of String)(RowData.Split("¦"))
                    Dim PntName As String = GenDateTime.DateTimeKey(Nothing)
                    ' The row number indexes the grid for connect type and style, so the grid must
                    ' keep its rows between building keys and drawing.
                    Dim RowCode As Integer = CInt(RowWork.Item(0))
                    Dim SegClose As String = RowWork(1)
                    Dim GeomTyp As String = WrkGrd("ColDrw", RowCode).Value.ToString.ToUpper
                    ' FltAll forces flattening for every string; otherwise the row's ColFlt
                    ' checkbox decides.
                    Dim FltLine As String = IIf(FltAll.Checked = True, "Y", IIf(WrkGrd("ColFlt", RowCode).Value = True, "Y", "N"))
                    Dim SegLayr As String = WrkGrd("ColLay", RowCode).Value
                    Dim SegColr As String = WrkGrd("ColCol", RowCode).Value
                    Dim SegLtyp As String = WrkGrd("ColLtp", RowCode).Value
                    ' Only C closes here; a B string is closed below when a closing point is
                    ' found.
                    Dim SegClsd As Boolean = IIf(SegClose = "C", True, False)

                    Dim PntList As New List(Of String)(RowWork.Item(2).Split(","))
                    If PntList.Count > 0 _
                    Then
                        ' PntLine holds vertices and PntMidd the bulge for the segment leaving
                        ' each vertex, so both lists must stay the same length.
                        Dim PntLine As New List(Of Point3d)
                        Dim PntMidd As New List(Of Double)
                        ' Arc-densified points used only by the 3DPolyArc type.
                        Dim LinePnts As New List(Of Point3d)
                        ' Without braces every point becomes a straight-segment vertex with zero
                        ' bulge.
                        If RowData.Contains("{") = False Then
                            For Each PntEach As String In PntList
                                PntEach = PntEach.Replace("{", "").Replace("}", "")
                                PntLine.Add(PointList.LocationOf(PntAll, PntEach))
                                PntMidd.Add(0.0)
                            Next
                        Else
                            ' Brace-free names kept at the same indexes as PntList, used for point
                            ' lookups.
                            Dim WrkList As New List(Of String)(PntList.Count)
                            For Each PntEach As String In PntList
                                WrkList.Add(PntEach.Replace("{", "").Replace("}", ""))
                            Next
                            ' Example 1,{2,3,4},5: index 0 adds 1; index 1 finds the closing brace
                            ' at 3, RangeLen 3, arc through 2, 3 and 4; AryLoop jumps to 3, so the
                            ' next pass handles 5.
                            For AryLoop As Integer = 0 To PntList.Count - 1
                                Dim PntEach As String = PntList(AryLoop)
                                If PntEach.StartsWith("{") = True Then
                                    Dim StBound As Integer = AryLoop
                                    Dim EnBound As Integer = 0
                                    ' The arc ends at the first later token ending in "}".
                                    For LookLoop As Integer = AryLoop + 1 To PntList.Count - 1
                                        If PntList(LookLoop).EndsWith("}") Then
                                            EnBound = LookLoop
                                            Exit For
                                        End If
                                    Next
                                    ' A "{" token with no later closing brace adds nothing for
                                    ' that token.
                                    If EnBound > 0 Then
                                        Dim RangeLen As Integer = EnBound - StBound + 1
                                        ' An arc needs at least three points; shorter runs are
                                        ' reported with the whole string.
                                        If RangeLen > 2 _
                                        Then
                                            Dim ArcPnts As New CircularArc3d
                                            ' Exactly three points give a circular arc through all
                                            ' three.
                                            If RangeLen = 3 _
                                            Then
                                                Dim PointFst As Point3d = PointList.LocationOf(PntAll, WrkList(AryLoop + 0))
                                                Dim PointTwo As Point3d = PointList.LocationOf(PntAll, WrkList(AryLoop + 1))
                                                Dim PointThr As Point3d = PointList.LocationOf(PntAll, WrkList(AryLoop + 2))
                                                ArcPnts = New CircularArc3d(PointFst, PointTwo, PointThr)
                                            Else
                                                ' Four or more points are passed with weight 1.0
                                                ' each to ExtCircularArc.SetWeighted, which sets the
                                                ' arc.
                                                Dim PointAry As New List(Of Point3d)
                                                Dim WghtAry As New List(Of Double)
                                                For AryCurr As Integer = 0 To RangeLen - 1
                                                    Dim PntEle As String = WrkList(AryLoop + AryCurr)
                                                    PointAry.Add(PointList.LocationOf(PntAll, PntEle))
                                                    WghtAry.Add(1.0)
                                                Next
                                                ExtCircularArc.SetWeighted(ArcPnts, PointAry, WghtAry)
                                            End If
                                            ' When the arc starts where the last vertex already
                                            ' is, that vertex's bulge is replaced instead of
                                            ' adding a duplicate vertex; this joins arcs that
                                            ' share a point, such as 4},{4.
                                            If SupExtPoint3d.EndsWith(PntLine, ArcPnts.StartPoint) = False Then
                                                PntLine.Add(ArcPnts.StartPoint)
                                                PntMidd.Add(ExtCircularArc.BulgeFactor(ArcPnts))
                                            Else
                                                PntMidd.Item(PntMidd.Count - 1) = ExtCircularArc.BulgeFactor(ArcPnts)
                                            End If
                                            ' The arc's end vertex carries zero bulge, so the
                                            ' segment after it is straight unless another arc
                                            ' starts there.
                                            PntLine.Add(ArcPnts.EndPoint)
                                            PntMidd.Add(0.0)
                                            If SupExtPoint3d.EndsWith(LinePnts, ArcPnts.StartPoint) = False Then
                                                LinePnts.Add(ArcPnts.StartPoint)
                                            End If
                                            LinePnts.AddRange(ExtCircularArc.Points(ArcPnts, OrdValue))
                                            LinePnts.Add(ArcPnts.EndPoint)
                                            ArcPnts.Dispose()
                                            ' Skips the tokens the arc used; the For loop adds the
                                            ' final 1.
                                            AryLoop += RangeLen - 1
                                        Else
                                            EchoString(ActEdt, "Curve failure in the following line string:", True)
                                            EchoString(ActEdt, RowData, True)
                                        End If
                                    End If
                                Else
                                    Dim PntPos As Point3d = PointList.LocationOf(PntAll, WrkList(AryLoop))
                                    PntLine.Add(PntPos)
                                    PntMidd.Add(0.0)
                                    If SupExtPoint3d.EndsWith(LinePnts, PntPos) = False Then
                                        LinePnts.Add(PntPos)
                                    End If
                                End If
                            Next
                        End If

                        ' Flattens both vertex lists to elevation 0.
                        If FltLine = "Y" _
                        Then
                            SupExtPoint3d.SetElevation(PntLine, 0.0)
                            SupExtPoint3d.SetElevation(LinePnts, 0.0)
                        End If

                        ' PolyBldgClose supplies an extra vertex for a BClose string; when it
                        ' returns a valid point, the point is appended and the shape is drawn
                        ' closed.
                        If SegClose = "B" Then
                            Dim PointCls As Point3d = SupExtPolyline.PolyBldgClose(PntLine)
                            If SupExtPoint3d.IsValid(PointCls) _
                            Then
                                PntLine.Add(PointCls)
                                PntMidd.Add(0.0)
                                LinePnts.Add(PointCls)
                                SegClsd = True
                            End If
                        End If

                        ' One vertex alone draws nothing.
                        If PntLine.Count > 1 Then

                            Select Case GeomTyp
                                ' A lightweight polyline keeps the arc bulges; FEATURE builds it
                                ' but does not add it to the drawing, and the Using block disposes
                                ' it.
                                Case "2DPOLY", "FEATURE"
                                    Using NewPoly As New Polyline(PntLine.Count)
                                        NewPoly.SetDatabaseDefaults()
                                        For AddLoop As Integer = 0 To PntLine.Count - 1
                                            NewPoly.AddVertexAt(AddLoop, SupExtPoint3d.To2D(PntLine(AddLoop)), PntMidd(AddLoop), 0.0, 0.0)
                                        Next
                                        ' The lightweight polyline is planar, so every vertex
                                        ' takes the first point's elevation.
                                        NewPoly.Elevation = PntLine.Item(0).Z
                                        NewPoly.Closed = SegClsd
                                        NewPoly.LayerId = LayerAdd(ActDbs, SegLayr, -1)
                                        NewPoly.LinetypeId = LtypeAdd(ActDbs, SegLtyp)
                                        NewPoly.ColorIndex = SupExtColor.String2Index(SegColr)
                                        ' Generates the linetype pattern continuously along the
                                        ' whole polyline instead of restarting at each vertex.
                                        NewPoly.Plinegen = True
                                        If GeomTyp = "2DPOLY" _
                                        Then
                                            ModelSpaceBlock.AppendEntity(NewPoly)
                                            DocTrans.AddNewlyCreatedDBObject(NewPoly, True)
                                            LineWork.Add(NewPoly.ObjectId)
                                        End If
                                    End Using

                                Case "2DPOLYFIT"

                                    ' A 2D polyline curve-fitted through the vertices; bulges are
                                    ' not used.
                                    Dim PlineType As Poly2dType = Poly2dType.FitCurvePoly
                                    Dim PolyPnts As Point3dCollection = SupExtPntCollection.ToCollection(PntLine)
                                    Using NewPoly As New Polyline2d(PlineType, PolyPnts, PntLine.Item(0).Z, SegClsd, 0.0, 0.0, Nothing)
                                        NewPoly.SetDatabaseDefaults()
                                        NewPoly.LayerId = LayerAdd(ActDbs, SegLayr, -1)
                                        NewPoly.LinetypeId = LtypeAdd(ActDbs, SegLtyp)
                                        NewPoly.ColorIndex = SupExtColor.String2Index(SegColr)
                                        ModelSpaceBlock.AppendEntity(NewPoly)
                                        DocTrans.AddNewlyCreatedDBObject(NewPoly, True)
                                        LineWork.Add(NewPoly.ObjectId)
                                    End Using

                                ' 3D polylines have no bulges: 3DPoly connects the vertices
                                ' straight, 3DPolyArc uses the densified arc points, and 3DPolySpl
                                ' uses a cubic spline fit.
                                Case "3DPOLY", "3DPOLYARC", "3DPOLYSPL"
                                    Dim PolyPnts As New Point3dCollection
                                    Dim PlineType As Poly3dType = Poly3dType.SimplePoly
                                    Select Case GeomTyp
                                        Case "3DPOLY"
                                            PolyPnts = SupExtPntCollection.ToCollection(PntLine)
                                        Case "3DPOLYARC"
                                            ' When no arc was found, LinePnts is empty, so the
                                            ' plain vertices are used.
                                            If LinePnts.Count > 0 _
                                            Then
                                                PolyPnts = SupExtPntCollection.ToCollection(LinePnts)
                                            Else
                                                PolyPnts = SupExtPntCollection.ToCollection(PntLine)
                                            End If
                                        Case "3DPOLYSPL"
                                            PolyPnts = SupExtPntCollection.ToCollection(PntLine)
                                            PlineType = Poly3dType.CubicSplinePoly
                                    End Select
                                    Using NewPoly As New Polyline3d(PlineType, PolyPnts, SegClsd)
                                        NewPoly.SetDatabaseDefaults()
                                        NewPoly.LayerId = LayerAdd(ActDbs, SegLayr, -1)
                                        NewPoly.LinetypeId = LtypeAdd(ActDbs, SegLtyp)
                                        NewPoly.ColorIndex = SupExtColor.String2Index(SegColr)
                                        ModelSpaceBlock.AppendEntity(NewPoly)
                                        DocTrans.AddNewlyCreatedDBObject(NewPoly, True)
                                        LineWork.Add(NewPoly.ObjectId)
                                    End Using

                                Case "SPLINE"
                                    ' A spline fitted through the vertex points; bulges and the
                                    ' closed flag are not applied.
                                    Using NewSpline As New Spline(SupExtPntCollection.ToCollection(PntLine), 4, 0.0)
                                        NewSpline.SetDatabaseDefaults()
                                        NewSpline.LayerId = LayerAdd(ActDbs, SegLayr, -1)
                                        NewSpline.LinetypeId = LtypeAdd(ActDbs, SegLtyp)
                                        NewSpline.ColorIndex = SupExtColor.String2Index(SegColr)
                                        ModelSpaceBlock.AppendEntity(NewSpline)
                                        DocTrans.AddNewlyCreatedDBObject(NewSpline, True)
                                        LineWork.Add(NewSpline.ObjectId)
                                    End Using

                            End Select
                        End If
                    End If
                Next

                ' Names of blocks already defined in the drawing, extended as blocks are loaded so
                ' each file is loaded at most once per run.
                Dim BlckList As List(Of String) = BlockList(ActDbs, False, False)
                For PointLoop As Integer = 0 To PntAll.Count - 1
                    PointOne = PntAll(PointLoop)
                    ' Words are upper-cased and split on spaces so row codes match whole words.
                    Dim PntList As New List(Of String)(PointOne.RawDescription.ToUpper.Split(" "))
                    ' This loop includes the grid's last row, unlike the string loops.
                    For ControlRow As Integer = 0 To WrkGrd.Rows.Count - 1
                        If WrkGrd("ColTog", ControlRow).Value = True _
                        Then
                            Dim BlckCode As String = UCase(WrkGrd("ColCod", ControlRow).Value)
                            If PntList.Contains(BlckCode.ToUpper) _
                            Then
                                ' Forward slashes become backslashes so paths are recognised by
                                ' the check below.
                                Dim BlckName As String = WrkGrd("ColSym", ControlRow).Value.ToString.Replace("/", "\")
                                If GenStrings.IsValid(BlckName) = True _
                                Then
                                    Dim FltLayr As String = IIf(FltAll.Checked = True, "Y", IIf(WrkGrd("ColFlt", ControlRow).Value = True, "Y", "N"))
                                    Dim SegLayr As String = WrkGrd("ColLay", ControlRow).Value
                                    Dim SegColr As String = WrkGrd("ColCol", ControlRow).Value
                                    Dim SegScal As String = WrkGrd("ColScl", ControlRow).Value
                                    ' Uses the row's Scale value, or the drawing's LTSCALE when
                                    ' that is blank.
                                    Dim BlckScal As Double = IIf(GenStrings.IsValid(SegScal), GenStrings.ToDouble(SegScal), Application.GetSystemVariable("LTSCALE"))
                                    ' Inserts at elevation 0 when flattening applies, otherwise at
                                    ' the point's 3D location.
                                    Dim BlckLocn As Point3d = IIf(FltLayr = "Y", New Point3d(PointOne.Easting, PointOne.Northing, 0.0), PointOne.Location)
                                    Dim BlckName1 As String = "" ' block name
                                    Dim BlckName2 As String = "" ' full name and path
                                    ' A name with a backslash must be an existing file, whose name
                                    ' without extension becomes the block name; a bare name is
                                    ' searched for with FindDrawing.
                                    If BlckName.Contains("\") = True _
                                    Then
                                        If System.IO.File.Exists(BlckName) Then
                                            BlckName2 = BlckName
                                            BlckName1 = System.IO.Path.GetFileNameWithoutExtension(BlckName)
                                        End If
                                    Else
                                        BlckName1 = BlckName
                                        BlckName2 = FindDrawing(ActEdt, BlckName1, "")
                                    End If
                                    If GenStrings.IsValid(BlckName1) Then
                                        ' Loads the block from file only when it is not yet
                                        ' defined and a file was found; if loading fails,
                                        ' BlckCheck stays False and no reference is created.
                                        Dim BlckCheck As Boolean = BlckList.Contains(BlckName1)
                                        If BlckCheck = False _
                                        Then
                                            If GenStrings.IsValid(BlckName2) _
                                            Then
                                                BlckCheck = BlockLoad(ActDbs, BlckName2, BlckName1)
                                                BlckList.Add(BlckName1)
                                            End If
                                        End If
                                        If BlckCheck = True _
                                        Then
                                            Using BlckTable As BlockTable = ActDbs.BlockTableId.GetObject(OpenMode.ForRead)
                                                Using NewBlock As New BlockReference(BlckLocn, BlckTable(BlckName1))
                                                    NewBlock.SetDatabaseDefaults()
                                                    NewBlock.ScaleFactors = New Scale3d(BlckScal, BlckScal, BlckScal)
                                                    NewBlock.LayerId = LayerAdd(ActDbs, SegLayr, -1)
                                                    NewBlock.ColorIndex = SupExtColor.String2Index(SegColr)

                                                    ' !RA gives a rotation value read up to the next
                                                    ' space, such as TREE !RA45; a point 1 unit away in
                                                    ' that direction is made and its angle from the
                                                    ' insertion point is applied. !RP names a point to
                                                    ' face instead, used only when that point is found.
                                                    If PointOne.RawDescription.Contains("!RA") = True _
                                                    Then
                                                        Dim BlckRota As String = GenStrings.Extract(PointOne.RawDescription, "!RA", " ")
                                                        Dim PntRota As Point3d = SupExtMath.PntPolar(NewBlock.Position, GenStrings.ToDouble(BlckRota), 1.0, Double.MinValue)
                                                        NewBlock.Rotation = SupExtMath.AngleMath(NewBlock.Position, PntRota)
                                                    ElseIf PointOne.RawDescription.Contains("!RP") = True _
                                                    Then
                                                        Dim BlckRota As String = GenStrings.Extract(PointOne.RawDescription, "!RP", " ")
                                                        Dim PntRota As Point3d = PointList.LocationOf(PntAll, BlckRota)
                                                        If SupExtPoint3d.IsValid(PntRota) Then
                                                            NewBlock.Rotation = SupExtMath.AngleMath(NewBlock.Position, PntRota)
                                                        End If
                                                    End If
                                                    ModelSpaceBlock.AppendEntity(NewBlock)
                                                    DocTrans.AddNewlyCreatedDBObject(NewBlock, True)
                                                    LineWork.Add(NewBlock.ObjectId)
                                                End Using
                                            End Using
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                Next

                ' The application name must be registered in the database before XData naming it
                ' can be attached.
                RegAppAdd(ActDbs, AppNam)

                ' One buffer holding the application name and a version string is assigned to
                ' every created entity.
                Using XData As New ResultBuffer()
                    XData.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AppNam))
                    XData.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "2.0"))  ' version number, not AppName version
                    For Each CurrID As ObjectId In LineWork
                        Using CurrObj As Entity = CurrID.GetObject(OpenMode.ForWrite)
                            CurrObj.XData = XData
                        End Using
                    Next
                End Using

                ' The temporary group made by GrpTmp is deleted once drawing is done.
                If GrpLst.Items.Contains("TempPointGroup") _
                Then
                    Points.GroupDelete("TempPointGroup")
                End If

                Accept.DialogResult = Windows.Forms.DialogResult.OK
                Me.Cursor = Cursors.Default
                GenSystem.DoEvents()
                ' Committing here keeps the erase, new entities and XData together; closing
                ' follows.
                DocTrans.Commit()
                Me.Close()
            Else
                ' No points were read, so the transaction ends uncommitted and the form stays
                ' open.
                MsgBox("No Points Defined", MsgBoxStyle.Exclamation, Me.Text)
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Closes without drawing; no transaction was started.
    ''' </summary>
    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Hides the form so points can be picked in the drawing; when a temporary group is made, its
    ''' name is added to the list and selected.
    ''' </summary>
    Private Sub GrpTmp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpTmp.Click
        FormHide(ActEdt, Me, False)
        Using DocTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            If Points.GroupMakeTemp = True _
            Then
                GenForms.CheckAdd(GrpLst, "TempPointGroup")
                GrpLst.Text = "TempPointGroup"
            End If
            DocTrans.Commit()
        End Using
        FormShow(ActEdt, Me, False)
    End Sub

    ''' <summary>
    ''' Saves the file name, options, method and text fields under ObjKey so MainForm_Load restores
    ''' them next time.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object,
                                     ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        GenRegistry.RegPutValue("C3DTools", ObjKey, "AdcFil", AdcFil.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "DelOld", DelOld.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "FltAll", FltAll.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "OptGrp", OptGrp.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "OptFil", OptFil.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "MidOrd", MidOrd.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "PrcMth", PrcMth.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "SplSeg", SplSeg.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "SplWgt", SplWgt.Text)
    End Sub

    ''' <summary>
    ''' Restores settings, fills the group list and combo columns, then loads the remembered control
    ''' file into the grid.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' Set theme and caption
        If DarkTheme(ActEdt) _
            Then
            GenForms.SetDark(Me, AppSupport.AppUseBlu)
        End If
        ' Prefixes the caption only outside the debugger.
        If System.Diagnostics.Debugger.IsAttached = False Then
            Me.Text = "C3DTools " & Me.Text
        End If

        AdcFil.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "AdcFil", "")
        ' Defaults apply when a value is missing: delete old output on, flatten off, point-group
        ' source, Generic Connect, mid-ordinate 0.25.
        DelOld.Checked = CBool(GenRegistry.RegGetValue("C3DTools", ObjKey, "DelOld", True))
        FltAll.Checked = CBool(GenRegistry.RegGetValue("C3DTools", ObjKey, "FltAll", False))
        MidOrd.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "MidOrd", "0.25")
        OptGrp.Checked = CBool(GenRegistry.RegGetValue("C3DTools", ObjKey, "OptGrp", True))
        OptFil.Checked = CBool(GenRegistry.RegGetValue("C3DTools", ObjKey, "OptFil", False))
        PrcMth.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "PrcMth", "Generic Connect")
        SplSeg.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "SplSeg", "8")
        SplWgt.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "SplWgt", "0.6")
        ' Called directly so the enabled controls match the restored radio buttons.
        OptPts_CheckedChanged(Nothing, Nothing)

        ' Read-only use, so the transaction is not committed.
        Using DocTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim GrpList As List(Of String) = Points.GroupNames
            If GrpList.Count > 0 _
            Then
                GrpLst.Items.AddRange(GrpList.ToArray)
                GrpLst.SelectedIndex = 0
                ' Accept is enabled only when the drawing has at least one point group.
                Accept.Enabled = True
            End If
        End Using

        ' These item texts, upper-cased, are what the drawing Select matches on, so they must stay
        ' in step with it; the Close items give the O, C and B flag letters.
        Dim PntCnnt As DataGridViewComboBoxColumn = WrkGrd.Columns("ColDrw")
        Dim PntList As String() = New String() {"(None)", "2DPoly", "2DPolyFit", "3DPoly", "3DPolyArc", "3DPolySpl", "Spline"}
        PntCnnt.Items.AddRange(PntList)
        PntCnnt = WrkGrd.Columns("ColCls")
        PntList = New String() {"(None)", "Open", "Close", "BClose"}
        PntCnnt.Items.AddRange(PntList)

        ' Fills the grid from the file named in AdcFil, if it exists.
        LoadControl()
        Cancel.Focus()
    End Sub

    Private Sub MainForm_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        WrkGrd.AutoResizeColumns()
    End Sub

    Private Sub OptPts_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptGrp.CheckedChanged, OptFil.CheckedChanged
        GrpLst.Enabled = OptGrp.Checked
        GrpTmp.Enabled = OptGrp.Checked
        SvyFil.Enabled = OptFil.Checked
        SvySel.Enabled = OptFil.Checked
    End Sub

    ''' <summary>
    ''' Commits checkbox and combo edits as soon as they change, so cell values read elsewhere are
    ''' current without leaving the cell.
    ''' </summary>
    Private Sub WrkGrd_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles WrkGrd.CurrentCellDirtyStateChanged
        If WrkGrd.IsCurrentCellDirty Then
            WrkGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    ''' <summary>
    ''' Handling the event suppresses the grid's default error dialog, such as for a loaded value
    ''' that is not among a combo column's items.
    ''' </summary>
    Private Sub WrkGrd_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles WrkGrd.DataError
        ' do nothing
    End Sub

    ''' <summary>
    ''' New rows start enabled, with 2DPoly in column 4 and Open in column 5.
    ''' </summary>
    Private Sub WrkGrd_RowsAdded(ByVal sender As Object, ByVal e As DataGridViewRowsAddedEventArgs) Handles WrkGrd.RowsAdded
        WrkGrd(0, e.RowIndex).Value = True
        WrkGrd(4, e.RowIndex).Value = "2DPoly"
        WrkGrd(5, e.RowIndex).Value = "Open"
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Picks the coordinate file used for the file source and by the SDMS style.
    ''' </summary>
    Private Sub SvySel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SvySel.Click

        Dim SvyOpen As New OpenFileDialog
        SvyOpen.Filter = GenSystem.ExtFilters(PointSupport.PntImportFilters())
        SvyOpen.Title = "Select Coordinate File"

        If SvyOpen.ShowDialog = Windows.Forms.DialogResult.OK _
            Then
            SvyFil.Text = SvyOpen.FileName
        End If

        WrkGrd.Focus()

    End Sub

    ''' <summary>
    ''' Checks the enable column of every row.
    ''' </summary>
    Private Sub TbrAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrAll.Click
        For RowNumb As Integer = 0 To WrkGrd.Rows.Count - 1
            WrkGrd(0, RowNumb).Value = True
        Next
    End Sub

    Private Sub TbrAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrAdd.Click
        ' Adds a defaulted row and scrolls so it is visible.
        WrkGrd.Rows.Add()
        WrkGrd.FirstDisplayedScrollingRowIndex = WrkGrd.Rows.Count - 1
    End Sub

    Private Sub TbrCpy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        SupExtDataGrid.Copy(WrkGrd)
    End Sub

    Private Sub TbrCut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrCut.Click
        SupExtDataGrid.Cut(WrkGrd)
    End Sub

    Private Sub TbrDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrDel.Click
        SupExtDataGrid.RowDelete(WrkGrd)
    End Sub

    Private Sub TbrExl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        SupExtDataGrid.SendToExcel(WrkGrd, False)
    End Sub

    Private Sub TbrIns_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrIns.Click
        SupExtDataGrid.RowInsert(WrkGrd)
    End Sub

    Private Sub TbrMdn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrMdn.Click
        SupExtDataGrid.MoveRowsDown(WrkGrd)
    End Sub

    Private Sub TbrMup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrMup.Click
        SupExtDataGrid.MoveRowsUp(WrkGrd)
    End Sub

    ''' <summary>
    ''' Clears all rows; the control file is untouched until saved.
    ''' </summary>
    Private Sub TbrNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrNew.Click
        WrkGrd.Rows.Clear()
    End Sub

    Private Sub TbrNon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrNon.Click
        For RowNumb As Integer = 0 To WrkGrd.Rows.Count - 1
            WrkGrd(0, RowNumb).Value = False
        Next
    End Sub

    ''' <summary>
    ''' Replaces the grid with the chosen control file's rows.
    ''' </summary>
    Private Sub TbrOpn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrOpn.Click

        Dim AdcOpen As New OpenFileDialog
        AdcOpen.Filter = "Auto Draw Control File (*.adc)|*.adc"
        AdcOpen.Title = "Select Data File"

        If AdcOpen.ShowDialog = Windows.Forms.DialogResult.OK _
        Then
            WrkGrd.Rows.Clear()
            AdcFil.Text = AdcOpen.FileName
            LoadControl()
        End If

        WrkGrd.Focus()

    End Sub

    Private Sub TbrPrt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrPrt.Click
        SupExtDataGrid.SendToBrowser(WrkGrd)
    End Sub

    Private Sub TbrPst_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrPst.Click
        SupExtDataGrid.Paste(WrkGrd)
    End Sub

    ''' <summary>
    ''' Writes the expected header, the row count, a column-name line, then one ¦-separated line per
    ''' row; columns 0 and 6 are written as Y or N and the rest as trimmed text. OverwritePrompt is
    ''' off, and Output mode replaces an existing file.
    ''' </summary>
    Private Sub TbrSav_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrSav.Click
        Dim AdcSave As New SaveFileDialog
        AdcSave.Filter = "Auto Draw Control File (*.adc)|*.adc"
        AdcSave.Title = "Create Data File"
        AdcSave.OverwritePrompt = False
        If AdcSave.ShowDialog = Windows.Forms.DialogResult.OK _
        Then
            AdcFil.Text = AdcSave.FileName
            FileOpen(1, AdcFil.Text, Microsoft.VisualBasic.OpenMode.Output)
            PrintLine(1, "AlreMex ADC 1.0")
            ' The count excludes the grid's last row, matching the loop below and what LoadControl
            ' reads back.
            PrintLine(1, Format(WrkGrd.Rows.Count - 1, ""))
            PrintLine(1, "*¦Code¦Symbol¦Scale¦Connect¦Close¦-¦Layer¦Color¦Linetype¦Description")

            For RowCurr As Integer = 0 To WrkGrd.RowCount - 2
                For ColCurr As Integer = 0 To WrkGrd.ColumnCount - 1
                    If ColCurr = 0 Or ColCurr = 6 Then
                        Print(1, IIf(WrkGrd(ColCurr, RowCurr).Value = True, "Y", "N"))
                    Else
                        Print(1, Trim(WrkGrd(ColCurr, RowCurr).Value))
                    End If
                    If ColCurr < WrkGrd.Columns.Count - 1 Then
                        Print(1, "¦")
                    End If
                Next
                Print(1, vbCrLf)
            Next
            FileClose(1)
        End If
        WrkGrd.Focus()
    End Sub

    Private Sub TbrSrt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrSrt.Click
        SupExtDataGrid.Sort(WrkGrd, 1, "A")
    End Sub

    Private Sub TbrTbl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
        SupExtDataGrid.SendToTable(WrkGrd)
    End Sub

    Private Sub TbrWrd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(WrkGrd, False)
    End Sub

    ''' <summary>
    ''' Compares two point names: both numeric compare as integers, a numeric name sorts before a
    ''' non-numeric one, and two non-numeric names use ordinary string comparison; returns 1, -1 or
    ''' 0.
    ''' </summary>
    Private Function CompNumb(ByVal PntOne As String,
                              ByVal PntTwo As String) As Integer
        If IsNumeric(PntOne) And IsNumeric(PntTwo) _
        Then
            If GenStrings.ToInteger(PntOne) > GenStrings.ToInteger(PntTwo) _
            Then
                Return 1
            ElseIf GenStrings.ToInteger(PntOne) < GenStrings.ToInteger(PntTwo) Then
                Return -1
            Else
                Return 0
            End If
        ElseIf IsNumeric(PntOne) = True And IsNumeric(PntTwo) = False Then
            Return -1
        ElseIf IsNumeric(PntOne) = False And IsNumeric(PntTwo) = True Then
            Return 1
        Else
            If PntOne > PntTwo _
            Then
                Return 1
            ElseIf PntOne < PntTwo _
            Then
                Return -1
            Else
                Return 0
            End If
        End If
    End Function

    ''' <summary>
    ''' This puts "{" before the last item of the point list that equals ItemName.
    ''' </summary>
    Private Function BraceLast(ByVal KeyText As String, ByVal ItemName As String) As String
        ' Index just past the last ¦, so the header stays intact. For 3¦O¦1,2,5,4 and item 5 the
        ' result is 3¦O¦1,2,{5,4; with no match the text is rebuilt unchanged.
        Dim HeadLen As Integer = KeyText.LastIndexOf("¦"c) + 1
        Dim ItemList As New List(Of String)(KeyText.Substring(HeadLen).Split(","c))
        For ItemLoop As Integer = ItemList.Count - 1 To 0 Step -1
            If ItemList(ItemLoop) = ItemName Then
                ItemList(ItemLoop) = "{" & ItemName
                Exit For
            End If
        Next
        Return KeyText.Substring(0, HeadLen) & String.Join(",", ItemList)
    End Function

    ''' <summary>
    ''' Loads rows from the control file named in AdcFil; a missing file or a first line that is not
    ''' the expected header leaves the grid untouched.
    ''' </summary>
    Private Sub LoadControl()
        ' Layout is suspended while many cells are set and resumed at the end.
        WrkGrd.SuspendLayout()
        If System.IO.File.Exists(AdcFil.Text) = True Then
            Using WrkFil As New System.IO.StreamReader(AdcFil.Text, Encoding.Default)
                Dim Inputs As String = WrkFil.ReadLine
                If Inputs = "AlreMex ADC 1.0" Then
                    WrkGrd.Rows.Clear()
                    ' The second line gives the number of data rows that follow.
                    Dim GrdCount As Integer = GenStrings.ToInteger(WrkFil.ReadLine)
                    ' Auto-sizing is switched off while filling, so columns are not resized after
                    ' every cell.
                    For ColumnLoop As Integer = 0 To WrkGrd.Columns.Count - 1
                        WrkGrd.Columns(ColumnLoop).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                    Next
                    If GrdCount > 0 Then
                        WrkGrd.Rows.Add(GrdCount)
                    End If
                    ' Skips the column-name line.
                    Inputs = WrkFil.ReadLine

                    For RowLoop As Integer = 0 To GrdCount - 1
                        Inputs = WrkFil.ReadLine.Trim
                        ' Older connect values 2Dpoly and Feature become 2DPoly so they match the
                        ' combo column's items.
                        Inputs = Inputs.Replace("2Dpoly", "2DPoly")
                        Inputs = Inputs.Replace("Feature", "2DPoly")
                        Dim DataLine As New List(Of String)(Inputs.Split("¦"))
                        For ColumnLoop As Integer = 0 To DataLine.Count - 1
                            ' Columns 0 and 6 hold Y or N and become checkbox booleans; other
                            ' fields are trimmed text.
                            If ColumnLoop = 0 Or ColumnLoop = 6 Then
                                WrkGrd(ColumnLoop, RowLoop).Value = IIf(DataLine(ColumnLoop) = "Y", True, False)
                            Else
                                WrkGrd(ColumnLoop, RowLoop).Value = Trim(DataLine(ColumnLoop))
                            End If
                        Next
                    Next
                    ' All columns but the last size to their contents; the last fills the
                    ' remaining width.
                    For ColumnLoop As Integer = 0 To WrkGrd.Columns.Count - 2
                        WrkGrd.Columns(ColumnLoop).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                    Next
                    WrkGrd.Columns(WrkGrd.Columns.Count - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                End If
                WrkFil.Close()
            End Using
        End If
        WrkGrd.ResumeLayout()
    End Sub

End Class
