' Four editor commands that work on survey points: HyperLink attaches image files to points,
' Interp creates points at fixed elevation steps between two picks, Inverse reports distances and
' directions between picks, and Isect4Points creates a point where two picked lines cross. Each
' command opens a transaction on the active database, gathers input through the active editor, and
' commits that transaction at its end even when a prompt is cancelled part way. HyperLink, Interp
' and Inverse read their options from the "C3DTools" registry area and write the chosen values
' back once the user confirms, so the last choices become the next run's defaults. Point picks
' come from SelectPoint, whose ValPik flag gates every following step, so a failed or cancelled
' pick ends the chain of prompts.
Imports System.Windows.Forms
Imports System.Text.RegularExpressions

Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports DotNetSupp

Imports TorneTix.MapInfo

Partial Public Module PntCmdUtils

    ''' <summary>  
    ''' Command: Hyperlink  
    ''' </summary>  
    Public Sub HyperLink()

        SetCommandHelp(ActEdt, "")

        ' Registry section name shared by all five HyperLink settings, so the reads below and the
        ' writes on Enter address the same stored values.
        Dim _cKey As String = "PntHypDes"
        Dim _cFul As String = FullName(ActEdt)
        ' The drawing's own folder is the fallback image folder, and the full drawing path in
        ' _cFul is the base for relative links later.
        Dim _cDir As String = System.IO.Path.GetDirectoryName(FullName(ActEdt))

        Dim _cIfl As String = CType(GenRegistry.RegGetValue("C3DTools", _cKey, "ImgFol", _cDir), String)
        Dim _cIex As String = CType(GenRegistry.RegGetValue("C3DTools", _cKey, "ImgExt", "Jpg"), String)
        ' The default pattern "[^-]+$" keeps the trailing run of characters after the last hyphen,
        ' e.g. a description "TREE-0123" yields "0123", which then becomes the image file name.
        Dim _cRgs As String = CType(GenRegistry.RegGetValue("C3DTools", _cKey, "RegStr", "[^-]+$"), String)
        Dim _cRlp As String = CType(GenRegistry.RegGetValue("C3DTools", _cKey, "RelPth", "Yes"), String)
        ' "Desc" matches the regex against the point's full description; any other value matches
        ' against the point name.
        Dim _cUse As String = CType(GenRegistry.RegGetValue("C3DTools", _cKey, "UseTyp", "Desc"), String)

        ' AllowNone lets a bare Enter return PromptStatus.None, which is the signal to save the
        ' settings and start assigning links.
        Dim _oKwo As New PromptKeywordOptions(vbCrLf & "DS> Option or <Enter to start>")
        _oKwo.Keywords.Add("Extension")
        _oKwo.Keywords.Add("Folder")
        _oKwo.Keywords.Add("Mask")
        _oKwo.Keywords.Add("Relative")
        _oKwo.Keywords.Add("Type")
        _oKwo.AllowNone = True

        Dim _iLop As Boolean = False
        ' The loop re-echoes the current settings after every option change and ends only after an
        ' Enter run or any other prompt status such as cancel.
        While _iLop = False

            EchoString(ActEdt, String.Format("DS> Regex: {0}, Relative: {1}, Extension: {2}, Type: {3}", _cRgs, _cRlp, _cIex, _cUse), True)
            EchoString(ActEdt, String.Format("DS> Folder: {0}", _cIfl), True)

            Dim _oPko As PromptResult = ActEdt.GetKeywords(_oKwo)
            If _oPko.Status = PromptStatus.OK Then

                Select Case _oPko.StringResult.ToUpper
                    Case "EXTENSION"
                        Dim _oKex As New PromptKeywordOptions(vbCrLf & "DS> File Extension:")
                        _oKex.Keywords.Add("Bmp")
                        _oKex.Keywords.Add("Gif")
                        _oKex.Keywords.Add("Jpg")
                        _oKex.Keywords.Add("Png")
                        _oKex.Keywords.Add("Tif")
                        ' The stored registry value is offered as the default keyword, with the
                        ' session value used only when nothing is stored yet.
                        _oKex.Keywords.Default = CStr(GenRegistry.RegGetValue("C3DTools", _cKey, "ImgExt", _cIex))
                        Dim _oPkx As PromptResult = ActEdt.GetKeywords(_oKex)
                        ' Both OK and Keyword statuses are accepted, so picking a keyword or
                        ' taking the default both update the extension.
                        If _oPkx.Status = PromptStatus.OK Or _oPkx.Status = PromptStatus.Keyword Then _cIex = _oPkx.StringResult
                    Case "FOLDER"
                        Dim _vFlr As DialogResult
                        ' The dialog is disposed by Using; a cancelled dialog leaves the previous
                        ' folder unchanged.
                        Using _oBfl As New FolderBrowserDialog
                            _oBfl.Description = "Select Image Folder"
                            _oBfl.ShowNewFolderButton = False
                            _oBfl.SelectedPath = _cIfl
                            _vFlr = _oBfl.ShowDialog()
                            If _vFlr = DialogResult.OK Then _cIfl = _oBfl.SelectedPath
                        End Using
                    Case "MASK"
                        Dim _oPso As New PromptStringOptions(vbCrLf & "DS> Regex String:")
                        _oPso.DefaultValue = _cRgs
                        Dim _oPss As PromptResult = ActEdt.GetString(_oPso)
                        ' A cancelled string prompt keeps the previous pattern.
                        If _oPss.Status = PromptStatus.OK Then _cRgs = _oPss.StringResult
                    Case "RELATIVE"
                        Dim _oKre As New PromptKeywordOptions(vbCrLf & "DS> Relative Path:")
                        _oKre.Keywords.Add("Yes")
                        _oKre.Keywords.Add("No")
                        _oKre.Keywords.Default = CStr(GenRegistry.RegGetValue("C3DTools", _cKey, "RelPth", _cRlp))
                        Dim _oPkr As PromptResult = ActEdt.GetKeywords(_oKre)
                        If _oPkr.Status = PromptStatus.OK Or _oPkr.Status = PromptStatus.Keyword Then _cRlp = _oPkr.StringResult
                    Case "TYPE"
                        ' Type has no sub-prompt; each choice flips between "Desc" and "Name".
                        _cUse = IIf(_cUse = "Desc", "Name", "Desc")
                End Select

            ElseIf _oPko.Status = PromptStatus.None Then

                'Save Registry
                GenRegistry.RegPutValue("C3DTools", _cKey, "ImgFol", _cIfl)
                ' Settings are written before points are selected, so they persist even when the
                ' selection turns out empty.
                GenRegistry.RegPutValue("C3DTools", _cKey, "ImgExt", _cIex)
                GenRegistry.RegPutValue("C3DTools", _cKey, "RegStr", _cRgs)
                GenRegistry.RegPutValue("C3DTools", _cKey, "RelPth", _cRlp)
                GenRegistry.RegPutValue("C3DTools", _cKey, "UseTyp", _cUse)

                'Assign Hyperlinks
                Using _oTrx As Transaction = ActDbs.TransactionManager.StartTransaction

                    ' An empty selection skips the loop, but the transaction is still committed
                    ' below.
                    Dim _aPnt As List(Of SurveyPoint) = SelectPoints("")
                    If _aPnt.Count > 0 Then

                        For Each _oPnt As SurveyPoint In _aPnt

                            Dim _cTxt As String = IIf(_cUse = "Desc", _oPnt.FullDescription, _oPnt.Point)
                            ' Match.ToString gives the matched text, or an empty string when
                            ' nothing matches, which the IsValid check then filters out.
                            Dim _cMat As String = Regex.Match(_cTxt, _cRgs).ToString

                            If GenStrings.IsValid(_cMat) Then
                                'Define Image Path
                                Dim _cImg As String = _cIfl & "\" & _cMat & "." & _cIex.ToLower
                                ' The path is folder, backslash, match, dot and lowercased
                                ' extension, e.g. folder C:\Img, match "0123" and "Jpg" give
                                ' C:\Img\0123.jpg; points without an existing file are only
                                ' reported.
                                If IO.File.Exists(_cImg) Then

                                    Dim _cUrl As String = _cImg
                                    ' The point entity is opened for write inside the command's
                                    ' transaction; when RelPth is "Yes" in any letter case the
                                    ' link text becomes a path relative to the drawing file.
                                    Dim _oObj As Entity = _oPnt.ObjectId.GetObject(OpenMode.ForWrite)

                                    'Make Relative
                                    If _cRlp.ToUpper = "YES" Then _cUrl = GenSystem.GetRelativePath(_cFul, _cUrl)

                                    Using _oCol As HyperLinkCollection = _oObj.Hyperlinks

                                        'Remove Matching Link
                                        Dim _oLnk As HyperLink = Nothing
                                        ' An existing link with the same text, compared
                                        ' case-insensitively, is removed first so repeated runs
                                        ' replace the link rather than stack duplicates; only the
                                        ' first such link is found and removed.
                                        If _oCol.Count > 0 Then
                                            For Each _oHyp As HyperLink In _oCol
                                                If _oHyp.Name.ToUpper = _cUrl.ToUpper Then
                                                    _oLnk = _oHyp
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                        If Not _oLnk Is Nothing Then _oCol.Remove(_oLnk)

                                        Using _oHyp As New HyperLink
                                            _oHyp.Name = _cUrl
                                            ' The link description is the file name without
                                            ' extension, e.g. "0123" for ..\Img\0123.jpg.
                                            _oHyp.Description = IO.Path.GetFileNameWithoutExtension(_cUrl)
                                            _oCol.Add(_oHyp)
                                        End Using

                                    End Using

                                Else
                                    EchoString(ActEdt, "DS> Image [" & _cImg & "] Not Found", True)
                                End If

                            End If

                        Next

                    End If

                    ' Committing saves all hyperlink changes made in the loop at once.
                    _oTrx.Commit()

                End Using

                ' After one assignment pass the command ends instead of returning to the option
                ' prompt.
                _iLop = True

            Else
                ' Cancel or any other status ends the command without saving settings.
                _iLop = True
            End If

        End While

    End Sub

    ''' <summary>  
    ''' Command: Interpolate  
    ''' </summary>  
    Public Sub Interp()

        SetCommandHelp(ActEdt, "")

        Using _oTrx As Transaction = ActDbs.TransactionManager.StartTransaction

            Dim _oBeg As Points.PickPoint = SelectPoint("DS> Begin Point:", Nothing)
            If _oBeg.ValPik Then

                ' The ending pick is rubber-banded from the begin point's location.
                Dim _oEnd As Points.PickPoint = SelectPoint("DS> Ending Point:", _oBeg.PntLoc)
                If _oEnd.ValPik Then

                    Dim _oPko As New PromptDoubleOptions(vbCrLf & "DS> Begin Elev:")
                    ' The default begin elevation is the begin Z truncated toward zero plus one,
                    ' e.g. 100.3 gives 101 and -3.4 gives -2.
                    _oPko.DefaultValue = (Fix(_oBeg.PntLoc.Z) + 1)
                    Dim _oPkr As PromptDoubleResult = ActEdt.GetDouble(_oPko)

                    If _oPkr.Status = PromptStatus.OK Then

                        Dim _oPki As New PromptDoubleOptions(vbCrLf & "DS> Increment:")
                        ' The increment default comes from the shared "AppGenSet" section, falling
                        ' back to 1.0.
                        _oPki.DefaultValue = CDbl(GenRegistry.RegGetValue("C3DTools", "AppGenSet", "ElvInc", 1.0))
                        Dim _oPkt As PromptDoubleResult = ActEdt.GetDouble(_oPki)

                        If _oPkt.Status = PromptStatus.OK Then
                            ' Only a positive increment runs; the stored value is saved only in
                            ' that case.
                            If _oPkt.Value > 0 Then

                                Dim _oPnts As New List(Of SurveyPoint)

                                'Save Registry
                                GenRegistry.RegPutValue("C3DTools", "AppGenSet", "ElvInc", _oPkt.Value)

                                Dim _dAzi As Double = SupExtMath.Azimuth(_oBeg.PntLoc, _oEnd.PntLoc)
                                Dim _dDis As Double = SupExtMath.Distance(_oBeg.PntLoc, _oEnd.PntLoc, False)
                                Dim _dRse As Double = _oEnd.PntLoc.Z - _oBeg.PntLoc.Z
                                ' _dSlp is the horizontal distance per unit of rise, e.g. a 50
                                ' unit run with a 10 unit rise gives 5.
                                Dim _dSlp As Double = 1 / (_dRse / _dDis)

                                Dim _dBeg As Double = _oPkr.Value
                                ' The last elevation is the end Z truncated, so the loop stops at
                                ' or before the end point's whole elevation.
                                Dim _dEnd As Double = Fix(_oEnd.PntLoc.Z)
                                Dim _dInc As Double = _oPkt.Value
                                ' With begin Z 100.3, end Z 105.8, begin elevation 101 and step 1,
                                ' points are made at 101 through 105; their rises above the begin
                                ' point are 0.7 to 4.7, placed 3.5 to 23.5 along the line when
                                ' _dSlp is 5.
                                For _dLop As Double = _dBeg To _dEnd Step _dInc
                                    Dim _dOff As Double = _dLop - _oBeg.PntLoc.Z
                                    ' Each location is offset from the begin point along the
                                    ' begin-to-end azimuth by the rise times _dSlp.
                                    Dim _oLoc As Point3d = SupExtMath.PntPolar(_oBeg.PntLoc, _dAzi, _dSlp * _dOff, Double.MinValue)
                                    Dim _oSpt As New SurveyPoint
                                    _oSpt.Point = "<Auto>"
                                    _oSpt.Northing = _oLoc.Y
                                    _oSpt.Easting = _oLoc.X
                                    ' The point takes the loop elevation exactly, not a Z derived
                                    ' from the offset location.
                                    _oSpt.Elevation = _dLop
                                    _oSpt.RawDescription = ""
                                    _oPnts.Add(_oSpt)
                                Next

                                ' Points.Add returns the points it created; a shorter list than
                                ' requested means at least one failed, reported with a single
                                ' message.
                                Dim _aOut As List(Of SurveyPoint) = Points.Add(_oPnts, True, "")
                                If _aOut.Count < _oPnts.Count Then
                                    EchoString(ActEdt, "DS> Error Creating One or More Points !!!", True)
                                End If

                            End If
                        End If

                    End If

                End If

            End If

            ' The commit runs whether or not points were created, including after cancelled
            ' prompts.
            _oTrx.Commit()

        End Using

    End Sub

    ''' <summary>  
    ''' Command: Inverse  
    ''' </summary>  
    Public Sub Inverse()

        SetCommandHelp(ActEdt, "")

        Using _oTrx As Transaction = ActDbs.TransactionManager.StartTransaction

            Dim _bRgn As Boolean = False
            Dim _iPrC As String = CStr(GenFormat.FormatStr(CInt(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("LUPREC")), True))

            'Select Method
            Dim _oKmo As New PromptKeywordOptions(vbCrLf & "DS> Method ")
            _oKmo.Keywords.Add("Arc")
            _oKmo.Keywords.Add("Normal")
            _oKmo.Keywords.Add("Radial")
            _oKmo.Keywords.Add("Sequential")
            ' The method offered by default is the one stored from the last run, falling back to
            ' "Normal".
            _oKmo.Keywords.Default = CStr(GenRegistry.RegGetValue("C3DTools", "PntMulCmd", "InvMth", "Normal"))
            Dim _oPkm As PromptResult = ActEdt.GetKeywords(_oKmo)

            If _oPkm.Status = PromptStatus.OK Or _oPkm.Status = PromptStatus.Keyword Then

                'Save Registry
                Dim _cStr As String = _oPkm.StringResult
                ' The chosen method is stored before it runs, so it becomes the default even if
                ' later picks are cancelled.
                GenRegistry.RegPutValue("C3DTools", "PntMulCmd", "InvMth", _cStr)

                Select Case _cStr.ToUpper
                    Case "ARC"

                        Dim _oHub As Points.PickPoint = SelectPoint("DS> Hub Point:", Nothing)
                        If _oHub.ValPik Then

                            EchoString(ActEdt, "DS> Designate pick points in clockwise order !!!", True)
                            Dim _oP1 As Points.PickPoint = SelectPoint("DS> 1st Point:", _oHub.PntLoc)
                            If _oP1.ValPik Then

                                Dim _oP2 As Points.PickPoint = SelectPoint("DS> 2nd Point:", _oHub.PntLoc)
                                If _oP2.ValPik Then

                                    Dim _dR1 As Double = SupExtMath.Distance(_oHub.PntLoc, _oP1.PntLoc, False)
                                    Dim _dR2 As Double = SupExtMath.Distance(_oHub.PntLoc, _oP2.PntLoc, False)
                                    ' The arc's middle point sits at the average hub distance on
                                    ' the azimuth toward the chord midpoint, e.g. hub (0,0), P1
                                    ' (10,0), P2 (0,10) give radius 10, midpoint (5,5), and a
                                    ' middle point near (7.07,7.07).
                                    Dim _dRA As Double = (_dR1 + _dR2) * 0.5
                                    Dim _oAvg As Point3d = SupExtPoint3d.HalfWayTo(_oP1.PntLoc, _oP2.PntLoc)
                                    Dim _oLoc As Point3d = SupExtMath.PntPolar(_oHub.PntLoc, SupExtMath.Azimuth(_oHub.PntLoc, _oAvg), _dRA, Double.MinValue)

                                    ' The variance between both hub distances is shown alongside
                                    ' the averaged radius so an uneven pick can be seen.
                                    EchoString(ActEdt, "DS> Radius Variance " & GenDouble.Variance(_dR1, _dR2).ToString("0.0000") & "%, " & _dRA.ToString("0.0000") & " Average", True)
                                    EchoString(ActEdt, "DS> " & StrDup(25, "-"), True)

                                    ' The three-point arc is disposed by Using after every derived
                                    ' value has been echoed from it.
                                    Using _oArc As New CircularArc3d(_oP1.PntLoc, _oLoc, _oP2.PntLoc)

                                        EchoString(ActEdt, "ArcCot: " & ExtCircularArc.ArcCotangent(_oArc).ToString, True)
                                        EchoString(ActEdt, "ArcLen: " & ExtCircularArc.ArcLength2D(_oArc).ToString, True)
                                        EchoString(ActEdt, "ArcMid: " & SupExtPoint3d.ToStringXYZ(ExtCircularArc.ArcMidPoint(_oArc), ""), True)
                                        EchoString(ActEdt, "BegAzi: " & GenFormat.FmtDmsAng(ExtCircularArc.BeginAzimuth(_oArc), 0), True)
                                        EchoString(ActEdt, "BulFac: " & ExtCircularArc.BulgeFactor(_oArc).ToString, True)
                                        EchoString(ActEdt, "ChdAzi: " & GenFormat.FmtDmsAng(ExtCircularArc.ChordAzimuth(_oArc), 0), True)
                                        EchoString(ActEdt, "ChdBrg: " & GenFormat.FmtBearing(ExtCircularArc.ChordAzimuth(_oArc), 0, 0), True)
                                        EchoString(ActEdt, "ChdLen: " & ExtCircularArc.ChordDistance(_oArc).ToString, True)
                                        EchoString(ActEdt, "ChdMid: " & SupExtPoint3d.ToStringXYZ(ExtCircularArc.ChordMidPoint(_oArc), ""), True)
                                        EchoString(ActEdt, "CrvDir: " & GenFormat.FmtDmsAng(ExtCircularArc.CurveDirection(_oArc), 0), True)
                                        EchoString(ActEdt, "DegCrv: " & ExtCircularArc.DegreeOfCurve(_oArc).ToString, True)
                                        EchoString(ActEdt, "EndAzi: " & GenFormat.FmtDmsAng(ExtCircularArc.EndAzimuth(_oArc), 0), True)
                                        EchoString(ActEdt, "ExtDis: " & ExtCircularArc.ExternalDistance(_oArc).ToString, True)
                                        EchoString(ActEdt, "IntAng: " & ExtCircularArc.InteriorAngle(_oArc).ToString, True)
                                        EchoString(ActEdt, "MidOrd: " & ExtCircularArc.MiddleOrdinate(_oArc).ToString, True)
                                        EchoString(ActEdt, "PntInt: " & SupExtPoint3d.ToStringXYZ(ExtCircularArc.PointOfIntersection(_oArc), ""), True)
                                        ' This radius is the three-point arc's own, which equals
                                        ' the hub distance only when both picks lie the same
                                        ' distance from the hub.
                                        EchoString(ActEdt, "RadLen: " & _oArc.Radius.ToString, True)
                                        EchoString(ActEdt, "SecAre: " & ExtCircularArc.SecantArea(_oArc).ToString, True)
                                        EchoString(ActEdt, "SegAre: " & ExtCircularArc.SegmentArea(_oArc).ToString, True)
                                        EchoString(ActEdt, "TanLen: " & ExtCircularArc.TangentLength(_oArc).ToString, True)

                                    End Using

                                End If

                            End If

                        End If

                    Case "NORMAL"
                        ' Normal repeats independent pairs of picks until either pick of a pair
                        ' fails.
                        Dim _bExe As Boolean = False
                        While _bExe = False

                            Dim _oPic As Points.PickPoint = SelectPoint("DS> First Point:", Nothing)
                            If _oPic.ValPik Then

                                Dim _oPi2 As Points.PickPoint = SelectPoint("DS> Second Point:", _oPic.PntLoc)
                                If _oPi2.ValPik Then

                                    Dim _oExt As Extents3d = SupExtEditor.Extents(ActEdt)
                                    ' The view zooms to the pair only when at least one of the two
                                    ' points lies outside the current view extents.
                                    If Not (_oExt.Encloses(_oPic.PntLoc, True) And _oExt.Encloses(_oPi2.PntLoc, True)) Then
                                        ActEdt.ZoomWindow(_oPic.PntLoc, _oPi2.PntLoc, 0.1F)
                                    End If

                                    ' Output order is first point, the figures between the points,
                                    ' then the second point.
                                    InversePoint(_oPic.PntNam, _oPic.PntLoc)
                                    InverseMiddle(_oPic.PntLoc, _oPi2.PntLoc)
                                    InversePoint(_oPi2.PntNam, _oPi2.PntLoc)

                                    ActEdt.DrawVector(_oPic.PntLoc, _oPi2.PntLoc, 1, True)
                                    ' Setting _bRgn makes the command call Redraw once it
                                    ' finishes, after the temporary vectors were drawn.
                                    _bRgn = True

                                Else
                                    _bExe = True
                                End If

                            Else
                                _bExe = True
                            End If

                        End While

                    Case "RADIAL"
                        Dim _oHub As Points.PickPoint = SelectPoint("DS> Hub Point:", Nothing)
                        If _oHub.ValPik Then

                            EchoString(ActEdt, "DS> Designate Target Points ...", True)
                            ' Each selected target is reported against the same hub, with the hub
                            ' details repeated per target and a dashed separator between blocks.
                            Dim _aOut As List(Of SurveyPoint) = SelectPoints("")

                            If _aOut.Count > 0 Then
                                EchoString(ActEdt, StrDup(50, "-"), True)
                                For Each _oTgt As SurveyPoint In _aOut
                                    InversePoint(_oHub.PntNam, _oHub.PntLoc)
                                    InverseMiddle(_oHub.PntLoc, _oTgt.Location)
                                    InversePoint(_oTgt.Point, _oTgt.Location)
                                    EchoString(ActEdt, StrDup(50, "-"), True)
                                Next
                            End If

                        End If
                    Case "SEQUENTIAL"
                        Dim _oP1 As Points.PickPoint = SelectPoint("DS> First Point:", Nothing)
                        If _oP1.ValPik Then

                            ' _dTot accumulates the distance of every leg until the next pick
                            ' fails.
                            Dim _dTot As Double = 0
                            Dim _bRun As Boolean = False
                            While _bRun = False

                                ' Each next pick is rubber-banded from the previous point, so legs
                                ' form a chain.
                                Dim _oP2 As Points.PickPoint = SelectPoint("DS> Next Point:", _oP1.PntLoc)
                                If _oP2.ValPik Then

                                    Dim _oExt As Extents3d = SupExtEditor.Extents(ActEdt)
                                    If Not (_oExt.Encloses(_oP1.PntLoc, True) And _oExt.Encloses(_oP2.PntLoc, True)) Then
                                        ActEdt.ZoomWindow(_oP1.PntLoc, _oP2.PntLoc, 0.1F)
                                    End If

                                    InversePoint(_oP1.PntNam, _oP1.PntLoc)
                                    InverseMiddle(_oP1.PntLoc, _oP2.PntLoc)
                                    InversePoint(_oP2.PntNam, _oP2.PntLoc)
                                    _dTot += SupExtMath.Distance(_oP1.PntLoc, _oP2.PntLoc, False)

                                    ActEdt.DrawVector(_oP1.PntLoc, _oP2.PntLoc, 1, True)
                                    ' The second point becomes the start of the next leg.
                                    _oP1 = _oP2
                                    _bRgn = True

                                Else
                                    _bRun = True
                                End If
                            End While

                            ' The total is echoed once the chain ends, and is 0 if no leg was
                            ' completed.
                            EchoString(ActEdt, "DS> Total Distance: " & _dTot.ToString, True)
                        End If
                End Select

            End If

            ' Redraw runs only when Normal or Sequential drew at least one vector.
            If _bRgn = True Then Redraw(ActEdt, Nothing, 1)

            _oTrx.Commit()

        End Using

    End Sub

    ''' <summary>  
    ''' Command: Intersection  
    ''' </summary>  
    Public Sub Isect4Points()

        SetCommandHelp(ActEdt, "")

        ' The picks and the intersection point are declared outside the transaction and filled
        ' step by step inside it.
        Dim _oLp1 As Points.PickPoint
        Dim _oLp2 As Points.PickPoint
        Dim _oLp3 As Points.PickPoint
        Dim _oLp4 As Points.PickPoint
        Dim _oPnt As Point3d
        Using _oTrx As Transaction = ActDbs.TransactionManager.StartTransaction

            _oLp1 = SelectPoint("DS> Base Point One:", Nothing)
            If _oLp1.ValPik Then

                _oLp2 = SelectPoint("DS> Ending Point One:", _oLp1.PntLoc)
                If _oLp2.ValPik Then

                    ' The first line is drawn as soon as its two points are known so the second
                    ' line can be picked against it.
                    DrawLine(ActEdt, _oLp1.PntLoc, _oLp2.PntLoc, 1)
                    _oLp3 = SelectPoint("DS> Base Point Two:", Nothing)
                    If _oLp3.ValPik Then

                        _oLp4 = SelectPoint("DS> Ending Point Two:", _oLp3.PntLoc)
                        If _oLp4.ValPik Then

                            DrawLine(ActEdt, _oLp3.PntLoc, _oLp4.PntLoc, 1)
                            ' A positive result is treated as an intersection being found, and
                            ' _oPnt is then used as its location; otherwise no point is created.
                            If SupExtMath.PntIntDirDir(_oLp1.PntLoc, _oLp2.PntLoc, _oLp3.PntLoc, _oLp4.PntLoc, _oPnt) > 0 Then
                                DrawDot(ActEdt, _oPnt, 10)
                                Dim _oSpt As New SurveyPoint
                                ' Elevation and description are only prompted when the MapDefault
                                ' flags ask for them; a cancelled prompt leaves that field unset.
                                If MapDefault.PntPmtElv Then
                                    Dim _oPko As New PromptDoubleOptions(vbCrLf & "DS> Point Elevation:")
                                    Dim _oPkr As PromptDoubleResult = ActEdt.GetDouble(_oPko)
                                    If _oPkr.Status = PromptStatus.OK Then _oSpt.Elevation = _oPkr.Value
                                End If
                                If MapDefault.PntPmtDes Then
                                    Dim _oPso As New PromptStringOptions(vbCrLf & "DS> Point Description:")
                                    Dim _oPss As PromptResult = ActEdt.GetString(_oPso)
                                    If _oPss.Status = PromptStatus.OK Then _oSpt.RawDescription = _oPss.StringResult
                                End If
                                Dim _oPnts As New List(Of SurveyPoint)
                                ' The new point's name comes from GetNext, and its northing and
                                ' easting are the intersection's Y and X.
                                _oSpt.Point = GetNext.ToString
                                _oSpt.Northing = _oPnt.Y
                                _oSpt.Easting = _oPnt.X
                                _oPnts.Add(_oSpt)
                                Dim _aOut As List(Of SurveyPoint) = Points.Add(_oPnts, True, "")
                                ' Points.Add returning fewer points than requested is reported as
                                ' a creation error.
                                If _aOut.Count < _oPnts.Count Then EchoString(ActEdt, "DS> Error Creating One or More Points !!!", True)
                            End If
                        End If
                    End If
                End If
            End If

            _oTrx.Commit()
        End Using
        ' DrawClear runs after the transaction is disposed, on every path, including cancelled
        ' picks and a missing intersection.
        SupExtEditor.DrawClear(ActEdt)
    End Sub

End Module
