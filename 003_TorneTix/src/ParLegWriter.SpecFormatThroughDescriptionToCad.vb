Imports System.Text
Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

''' <summary>
''' The piece of the Legal Writer that its other pieces call: the template formatting (numbers,
''' angles, bearings, cardinals, areas, header and footer), the description of a boundary and its
''' reference, the closure panel, the point descriptions, the property grid and the handlers of
''' the editor and template tool bars.
''' </summary>
Partial Public Class ParLegWriter
    Inherits System.Windows.Forms.Form

    ' The VarDic key of each entry of TplTyp, in the order of its items.
    Private TplKey() As String = {"RefBeg", "RefEnd", "BndBeg", "BndEnd", "LinSeg", "CrvTan", "CrvCom", "CrvRev", "CrvNon", "Header", "Footer"}

    ' The html of the description last put into the editor.
    Private EdtHtm As String = ""

#Region "Formatting"

    ''' <summary>
    ''' A number with the mask, or in words when UseWrd is set. For example, 125.5 with "0.00" gives
    ''' "125.50", in words "one hundred twenty-five and 50/100".
    ''' </summary>
    Private Function SpecFormat(ByVal Val As Double, ByVal Msk As String, ByVal UseWrd As Boolean) As String
        ' Without words the mask goes straight to Format. In words, the whole part and the
        ' fraction are spelled out separately. For example 125.5 with "0.00" gives DecCnt 2,
        ' RndVal 125.5, IntVal 125 and FrcVal 50, so the result is "one hundred twenty-five and
        ' 50/100". With HunWds set, the result is "one hundred twenty-five and fifty hundredths".
        If Not UseWrd Then Return Format(Val, Msk)
        Dim DecCnt As Integer = 0
        ' DecCnt is the number of mask characters after the dot. "#,##0.000" gives 3. "0." gives
        ' 0, and a mask with no dot also gives 0, so no fraction is written.
        If Msk.Contains(".") Then DecCnt = Msk.Length - Msk.IndexOf(".") - 1
        ' The value is rounded to the mask's decimals before it is split, so a carry lands in the
        ' whole part. For example 2.999 with "0.00" rounds to 3.0, which gives "three and 00/100"
        ' rather than a fraction of 100/100.
        Dim RndVal As Double = Math.Round(Math.Abs(Val), DecCnt, MidpointRounding.AwayFromZero)
        Dim IntVal As Long = CLng(Math.Floor(RndVal))
        Dim RetStr As String = NumberWords(IntVal)
        ' The words are built from the absolute value, and the sign is put in front afterwards.
        If Val < 0 Then RetStr = "minus " & RetStr
        If DecCnt > 0 Then
            Dim DenVal As Long = CLng(10 ^ DecCnt)
            ' The fraction is rounded once more to remove floating point noise left by the
            ' subtraction. For example (125.5 - 125) * 100 gives 50.
            Dim FrcVal As Long = CLng(Math.Round((RndVal - IntVal) * DenVal))
            If CBool(VarDic("HunWds")) Then
                RetStr &= " and " & NumberWords(FrcVal) & " " & DecimalName(DecCnt)
            Else
                ' The numerator is zero-padded to DecCnt digits. For example 0.05 with two
                ' decimals gives "05/100", not "5/100".
                RetStr &= " and " & FrcVal.ToString(StrDup(DecCnt, "0")) & "/" & DenVal.ToString
            End If
        End If
        Return RetStr
    End Function

    ''' <summary>
    ''' Decimal degrees as degrees, minutes and seconds with the degree, minute and second
    ''' characters of the settings; PrcAng decimals of seconds.
    ''' </summary>
    Private Function SpecDmsAng(ByVal Deg As Double, ByVal PrcAng As Integer) As String
        ' The seconds precision is kept between 0 and 8 decimals.
        PrcAng = Math.Max(0, Math.Min(8, PrcAng))
        ' Rounding the total seconds first lets a carry roll into minutes and degrees. For example
        ' 29.9999999 degrees at precision 0 is 107999.99964 seconds, which rounds to 108000 and
        ' prints as 30 degrees, 00 minutes, 00 seconds, not 29 degrees 59 minutes 60 seconds.
        Dim TotSec As Double = Math.Round(Math.Abs(Deg) * 3600.0, PrcAng, MidpointRounding.AwayFromZero)
        Dim DegVal As Long = CLng(Math.Floor(TotSec / 3600.0))
        Dim MinVal As Long = CLng(Math.Floor((TotSec - DegVal * 3600.0) / 60.0))
        ' Math.Max stops floating point remainders from giving a tiny negative seconds value.
        Dim SecVal As Double = Math.Max(0, TotSec - DegVal * 3600.0 - MinVal * 60.0)
        ' In words, the seconds are floored to a whole number, so decimals of seconds are dropped
        ' whatever PrcAng is.
        If CBool(VarDic("WrdBrg")) Then
            Dim SecWrd As String = NumberWords(CLng(Math.Floor(SecVal)))
            Return NumberWords(DegVal) & " " & CStr(VarDic("BrgDeg")) & " " & NumberWords(MinVal) & " " & CStr(VarDic("BrgMin")) & " " & SecWrd & " " & CStr(VarDic("BrgSec"))
        End If
        ' The seconds mask has two integer digits plus PrcAng decimals. PrcAng 2 gives "00.00", so
        ' 5.5 seconds prints as "05.50". Minutes are always two digits and degrees are unpadded.
        Dim SecMsk As String = "00" & IIf(PrcAng > 0, "." & StrDup(PrcAng, "0"), "")
        Return DegVal.ToString & CStr(VarDic("BrgDeg")) & MinVal.ToString("00") & CStr(VarDic("BrgMin")) & SecVal.ToString(SecMsk) & CStr(VarDic("BrgSec"))
    End Function

    ''' <summary>
    ''' An azimuth as a quadrant bearing: the north or south text, the angle, then the east or west
    ''' text. With the Override setting a bearing that lies on a primary direction is written with
    ''' the cardinal word instead (for example "northerly").
    ''' </summary>
    Private Function SpecBearing(ByVal Azi As Double, ByVal PrcAng As Integer) As String
        ' The quadrant is found from the azimuth measured clockwise from north: 0 to 90 is
        ' north-east, up to 180 south-east, up to 270 south-west, and the rest north-west. For
        ' example 135 gives a quadrant angle of 45 with the south and east texts.
        Dim NrmAzi As Double = GenMath.AzimuthNormal(Azi)
        Dim QuaAng As Double
        Dim NorSou, EasWes As String
        ' Each boundary angle goes to the earlier branch. 90 gives north 90 east, 180 gives south
        ' 0 east and 270 gives south 90 west.
        If NrmAzi <= 90.0 Then
            QuaAng = NrmAzi : NorSou = "BrgNor" : EasWes = "BrgEas"
        ElseIf NrmAzi <= 180.0 Then
            QuaAng = 180.0 - NrmAzi : NorSou = "BrgSou" : EasWes = "BrgEas"
        ElseIf NrmAzi <= 270.0 Then
            QuaAng = NrmAzi - 180.0 : NorSou = "BrgSou" : EasWes = "BrgWes"
        Else
            QuaAng = 360.0 - NrmAzi : NorSou = "BrgNor" : EasWes = "BrgWes"
        End If
        ' The cardinal override is tested on the quadrant angle rounded to the same seconds
        ' precision that would be printed. A bearing that would show as 0 or 90 degrees is
        ' therefore written as a cardinal word.
        If CBool(VarDic("CrdOvr")) Then
            Dim RndSec As Double = Math.Round(QuaAng * 3600.0, Math.Max(0, PrcAng), MidpointRounding.AwayFromZero)
            ' For example, azimuth 89.99999 at precision 0 is 323999.964 seconds, which rounds to
            ' 324000 (90 times 3600), so the result is Cardinal(89.99999), which is the east word.
            ' The full azimuth is passed here, not the quadrant angle, so the four-way sector
            ' picks the direction.
            If RndSec = 0 OrElse RndSec = 90 * 3600.0 Then Return Cardinal(NrmAzi, False)
        End If
        ' No spaces are added between the parts, so any spacing has to be part of the BrgNor,
        ' BrgSou, BrgEas and BrgWes texts themselves.
        Return CStr(VarDic(NorSou)) & SpecDmsAng(QuaAng, PrcAng) & CStr(VarDic(EasWes))
    End Function

    ''' <summary>
    ''' The cardinal word of an azimuth: four directions (90 degree sectors centred on north, east,
    ''' south and west), or eight (45 degree sectors) when UseMin is set.
    ''' </summary>
    Private Function Cardinal(ByVal Azi As Double, ByVal UseMin As Boolean) As String
        ' Adding half a sector width before dividing centres each sector on its direction. Mod
        ' then wraps the top sector back to north.
        Dim NrmAzi As Double = GenMath.AzimuthNormal(Azi)
        If UseMin Then
            Dim CrdKey() As String = {"CrdNor", "CrdNoe", "CrdEas", "CrdSoe", "CrdSou", "CrdSow", "CrdWes", "CrdNow"}
            ' For example 350 gives floor(372.5 / 45) = 8, and 8 Mod 8 = 0, which is north. 30
            ' gives floor(52.5 / 45) = 1, which is northeast. An azimuth exactly on a sector edge,
            ' such as 22.5, goes to the clockwise neighbour (northeast).
            Return CStr(VarDic(CrdKey(CInt(Math.Floor((NrmAzi + 22.5) / 45.0)) Mod 8)))
        Else
            Dim CrdKey() As String = {"CrdNor", "CrdEas", "CrdSou", "CrdWes"}
            ' For example 44.9 gives floor(89.9 / 90) = 0, which is north. 45 gives 1, which is
            ' east. 315 gives 360 / 90 = 4, and 4 Mod 4 = 0, which is north.
            Return CStr(VarDic(CrdKey(CInt(Math.Floor((NrmAzi + 45.0) / 90.0)) Mod 4)))
        End If
    End Function

    ''' <summary>
    ''' Fills the area and parcel tokens of a template. Drawing units are feet: [AreaSF] and
    ''' [AreaSM] use the primary area precision, [AreaAC] and [AreaHE] the secondary one.
    ''' </summary>
    Private Function AreaParse(ByVal AreVal As Double, ByVal TplStr As String) As String
        ' Square feet are turned into square metres with 0.3048 squared. For example 43560 square
        ' feet is 1 acre, 4046.856 square metres and about 0.4047 hectares.
        Dim SqrMet As Double = AreVal * 0.3048 * 0.3048
        TplStr = TplStr.Replace("[AreaSF]", SpecFormat(AreVal, Ar1Msk, CBool(VarDic("WrdAr1"))))
        ' Acres are square feet divided by 43560, using the secondary precision and its own words
        ' flag.
        TplStr = TplStr.Replace("[AreaAC]", SpecFormat(AreVal / 43560.0, Ar2Msk, CBool(VarDic("WrdAr2"))))
        TplStr = TplStr.Replace("[AreaSM]", SpecFormat(SqrMet, Ar1Msk, CBool(VarDic("WrdAr1"))))
        ' Hectares are square metres divided by 10000, using the same secondary mask as acres.
        TplStr = TplStr.Replace("[AreaHE]", SpecFormat(SqrMet / 10000.0, Ar2Msk, CBool(VarDic("WrdAr2"))))
        ' The parcel tokens are filled here as well as in HeaderFooter. A template that passes
        ' through both is already complete after this step, and the later replacement finds
        ' nothing left to change.
        TplStr = TplStr.Replace("[ParName]", ParNam)
        TplStr = TplStr.Replace("[ParDesc]", ParDes)
        Return TplStr
    End Function

    ''' <summary>
    ''' Fills the date, time, drawing, parcel and closure tokens of a header, footer or ending.
    ''' </summary>
    Private Function HeaderFooter(ByVal TplStr As String) As String
        ' Now is read once, so the date and time tokens in one template all describe the same
        ' moment.
        Dim CurDat As Date = Now
        TplStr = TplStr.Replace("[DateLong]", CurDat.ToLongDateString)
        TplStr = TplStr.Replace("[Date]", CurDat.ToShortDateString)
        TplStr = TplStr.Replace("[TimeLong]", CurDat.ToLongTimeString)
        TplStr = TplStr.Replace("[Time]", CurDat.ToShortTimeString)
        ' The drawing name and path come from the active editor when the template is filled.
        TplStr = TplStr.Replace("[DwgName]", SupExtEditor.DwgName(SupExtEditor.ActEdt))
        TplStr = TplStr.Replace("[DwgPath]", SupExtEditor.DwgPath(SupExtEditor.ActEdt))
        TplStr = TplStr.Replace("[ParName]", ParNam)
        TplStr = TplStr.Replace("[ParDesc]", ParDes)
        ' The closure tokens copy whatever the closure labels show at this moment. ProcessPair
        ' resets those labels to "." before describing the polylines.
        TplStr = TplStr.Replace("[CloNor]", CloNor.Text)
        TplStr = TplStr.Replace("[CloEas]", CloEas.Text)
        TplStr = TplStr.Replace("[CloAzi]", CloAzi.Text)
        TplStr = TplStr.Replace("[CloDis]", CloDis.Text)
        TplStr = TplStr.Replace("[CloTot]", CloTot.Text)
        TplStr = TplStr.Replace("[CloRat]", CloRat.Text)
        Return TplStr
    End Function

    ''' <summary>
    ''' Whole numbers in words, for example 1205 gives "one thousand two hundred five".
    ''' </summary>
    Private Function NumberWords(ByVal Val As Long) As String
        Dim OneWrd() As String = {"zero", "one", "two", "three", "four", "five", "six", "seven", "eight", "nine", "ten", _
                                  "eleven", "twelve", "thirteen", "fourteen", "fifteen", "sixteen", "seventeen", "eighteen", "nineteen"}
        Dim TenWrd() As String = {"", "", "twenty", "thirty", "forty", "fifty", "sixty", "seventy", "eighty", "ninety"}
        ' Negative values are spelled as their absolute value with "minus" in front.
        If Val < 0 Then Return "minus " & NumberWords(-Val)
        ' Values below twenty come straight from the table, so 0 gives "zero".
        If Val < 20 Then Return OneWrd(CInt(Val))
        ' Tens are joined to their units with a hyphen, and exact tens have no suffix. 45 gives
        ' "forty-five" and 40 gives "forty".
        If Val < 100 Then Return TenWrd(CInt(Val \ 10)) & IIf(Val Mod 10 > 0, "-" & OneWrd(CInt(Val Mod 10)), "")
        ' No "and" is put after hundred. 305 gives "three hundred five" and 300 gives "three
        ' hundred".
        If Val < 1000 Then Return OneWrd(CInt(Val \ 100)) & " hundred" & IIf(Val Mod 100 > 0, " " & NumberWords(Val Mod 100), "")
        Dim GrpWrd() As String = {"thousand", "million", "billion"}
        Dim GrpVal() As Long = {1000L, 1000000L, 1000000000L}
        ' The groups are tried from billion down, and the quotient and remainder are spelled
        ' recursively. 1205 is at least 1000, so it becomes "one" + " thousand" + " two hundred
        ' five". Quotients of 1000 or more recurse again: 2,000,000,000,000 gives "two thousand
        ' billion".
        For GrpIdx As Integer = 2 To 0 Step -1
            If Val >= GrpVal(GrpIdx) Then
                Dim RstVal As Long = Val Mod GrpVal(GrpIdx)
                Return NumberWords(Val \ GrpVal(GrpIdx)) & " " & GrpWrd(GrpIdx) & IIf(RstVal > 0, " " & NumberWords(RstVal), "")
            End If
        Next
        Return Val.ToString
    End Function

    ''' <summary>
    ''' This is the name of the fraction's denominator in words, such as "hundredths" for two
    ''' decimals. SpecFormat only calls it with at least one decimal.
    ''' </summary>
    Private Function DecimalName(ByVal DecCnt As Integer) As String
        Dim DecWrd() As String = {"", "tenths", "hundredths", "thousandths", "ten-thousandths", "hundred-thousandths", "millionths"}
        If DecCnt < DecWrd.Length Then Return DecWrd(DecCnt)
        ' Beyond six decimals the name is built from the digit count. For example 8 gives "parts
        ' of 100000000".
        Return "parts of 1" & StrDup(DecCnt, "0")
    End Function

    ''' <summary>
    ''' The unit masks from the precision and comma settings (as the form's Load makes them).
    ''' </summary>
    Private Sub MasksSet()
        Dim UseCom As Boolean = CBool(VarDic("UseCom"))
        ' Each mask is an optional thousands grouping, a dot, then one zero per decimal of
        ' precision. For example PrcDis 2 with commas gives "#,##0.00", and without commas "0.00".
        ' SpecFormat counts the zeros after the dot to get its decimals.
        DisMsk = IIf(UseCom, "#,##0.", "0.") & StrDup(CInt(VarDic("PrcDis")), "0")
        CrdMsk = IIf(UseCom, "#,##0.", "0.") & StrDup(CInt(VarDic("PrcCrd")), "0")
        Ar1Msk = IIf(UseCom, "#,##0.", "0.") & StrDup(CInt(VarDic("PrcAr1")), "0")
        Ar2Msk = IIf(UseCom, "#,##0.", "0.") & StrDup(CInt(VarDic("PrcAr2")), "0")
    End Sub

#End Region

#Region "Description"

    ''' <summary>
    ''' Describes the boundary polyline, preceded by the reference polyline when one is set (the
    ''' commencing calls to the point of beginning), and puts the document into the editor.
    ''' </summary>
    Private Sub ProcessPair()
        ' Without a boundary polyline nothing is described, and the editor keeps its current
        ' content.
        If BndPln Is Nothing Then Exit Sub
        Dim LegBld As String = ""
        PrcClo = True
        ' The closure labels are cleared to "." before any polyline is described.
        ClosureFill(Nothing)
        If RefPln IsNot Nothing Then
            ' BegTpl and EndTpl are shared entries. They hold the reference templates around the
            ' first Poly2String call and are switched to the boundary templates before the second,
            ' so the order of these assignments matters.
            VarDic("BegTpl") = VarDic("RefBeg")
            VarDic("EndTpl") = VarDic("RefEnd")
            ' The reference ending is filled with the boundary's area and parcel tokens but not
            ' the HeaderFooter tokens. Two line breaks separate it from the boundary text.
            LegBld &= Poly2String(RefPln, False) & " " & AreaParse(BndPln.Area, CStr(VarDic("EndTpl"))) & "<br><br>"
        End If
        ' The area tokens of the boundary's beginning are filled before BegTpl is set.
        VarDic("BegTpl") = AreaParse(BndPln.Area, CStr(VarDic("BndBeg")))
        VarDic("EndTpl") = VarDic("BndEnd")
        LegBld &= Poly2String(BndPln, True)
        ' The boundary ending passes through both AreaParse and HeaderFooter, so it can use the
        ' area, date, drawing and closure tokens.
        LegBld &= " " & HeaderFooter(AreaParse(BndPln.Area, CStr(VarDic("EndTpl"))))
        Dim BldDoc As String = ""
        ' The header, body and footer each go in their own paragraph. HtmlToRtb turns each closing
        ' p into two paragraph breaks, so the parts end up separated by a blank line.
        BldDoc &= "<html><body>"
        BldDoc &= "<p>" & HeaderFooter(CStr(VarDic("Header"))) & "</p>"
        BldDoc &= "<p>" & LegBld & "</p>"
        BldDoc &= "<p>" & HeaderFooter(CStr(VarDic("Footer"))) & "</p>"
        BldDoc &= "</body></html>"
        SetEditorContent(BldDoc)
        ' Reversing is enabled only once a description exists, because it repeats this procedure.
        TbrRev.Enabled = True
    End Sub

    ''' <summary>
    ''' Shows the six closure values (north, east, azimuth, error, total, ratio), or clears them
    ''' when CloVal is Nothing.
    ''' </summary>
    Private Sub ClosureFill(ByVal CloVal As List(Of String))
        ' The labels are in the same order as the entries of CloVal: index 0 is north and index 5
        ' is the ratio. A list shorter than six leaves the rest of the labels at ".".
        Dim CloLbl() As System.Windows.Forms.Label = {CloNor, CloEas, CloAzi, CloDis, CloTot, CloRat}
        CloLyo.SuspendLayout()
        For LblIdx As Integer = 0 To CloLbl.Length - 1
            If CloVal Is Nothing OrElse LblIdx >= CloVal.Count Then
                CloLbl(LblIdx).Text = "."
            Else
                CloLbl(LblIdx).Text = CloVal(LblIdx)
            End If
        Next
        If CloVal Is Nothing Then CloLyo.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Collects the point descriptions (full or raw, per the Source setting) of the drawing's COGO
    ''' points for [PntDesc] and [PassPnts].
    ''' </summary>
    Private Sub CollectDesc()
        ' The collection is rebuilt from scratch on each call, so it matches the points in the
        ' drawing at that moment.
        DesCol.Clear()
        ' A DesSrc index of 1 chooses the raw descriptions, and any other value chooses the full
        ' ones.
        Dim UseRaw As Boolean = CInt(VarDic("DesSrc")) = 1
        For Each SvyPnt As SurveyPoint In Points.GetAll()
            Dim DesRec As New PntDesRec
            DesRec.LocNor = SvyPnt.Northing
            DesRec.LocEas = SvyPnt.Easting
            DesRec.DesStr = CStr(IIf(UseRaw, SvyPnt.RawDescription, SvyPnt.FullDescription))
            ' Points whose description fails GenStrings.IsValid are left out, so they can never be
            ' matched by GetPointDes.
            If GenStrings.IsValid(DesRec.DesStr) Then DesCol.Add(DesRec)
        Next
    End Sub

    ''' <summary>
    ''' The description of the nearest collected point within the search radius, or an empty
    ''' string.
    ''' </summary>
    Private Function GetPointDes(ByVal LocNor As Double, ByVal LocEas As Double, ByVal SchRad As Double) As String
        ' Each collected point is checked by plan distance from northings and eastings.
        Dim RetStr As String = ""
        Dim BstDis As Double = Double.MaxValue
        For Each DesRec As PntDesRec In DesCol
            Dim ChkDis As Double = Math.Sqrt((DesRec.LocNor - LocNor) ^ 2 + (DesRec.LocEas - LocEas) ^ 2)
            ' The comparison is strict, so when two points are equally near, the first one
            ' collected wins. For example, with points 2 and 3 units away and a radius of 2.5, the
            ' first point's description is returned. A negative radius matches nothing.
            If ChkDis <= SchRad AndAlso ChkDis < BstDis Then
                BstDis = ChkDis
                RetStr = DesRec.DesStr
            End If
        Next
        Return RetStr
    End Function

    ''' <summary>
    ''' Puts an html document (b, i, u, br and p tags) into the description editor.
    ''' </summary>
    Private Sub SetEditorContent(ByVal HtmDoc As String)
        ' The html is kept as it was given, separately from any edits later made in the box.
        EdtHtm = HtmDoc
        HtmlToRtb(RtfBox, HtmDoc)
    End Sub

    ''' <summary>
    ''' Puts html (b, i, u, br and p tags) into a rich text box as rich text in the box's font.
    ''' </summary>
    Private Sub HtmlToRtb(ByVal RtbObj As System.Windows.Forms.RichTextBox, ByVal HtmDoc As String)
        Dim RtfBld As New StringBuilder
        ' The rich text header names the box's font in the font table. The size is in half points,
        ' so a 10 point font gives \fs20.
        RtfBld.Append("{\rtf1\ansi\deff0{\fonttbl{\f0 " & RtbObj.Font.Name & ";}}\f0\fs" & CInt(RtbObj.Font.SizeInPoints * 2) & " ")
        ' Line ends are first reduced to LF, so each one becomes a single paragraph break. The
        ' capture group in the split keeps each tag as its own piece: "a<b>c" gives "a", "<b>" and
        ' "c".
        For Each HtmPrt As String In Regex.Split(HtmDoc.Replace(vbCrLf, vbLf), "(<[^>]*>)")
            ' Empty pieces appear between adjacent tags and are skipped.
            If HtmPrt.Length = 0 Then Continue For
            If HtmPrt.StartsWith("<") Then
                ' Tags are lower-cased, stripped of spaces and have a self-closing slash folded
                ' in, so "<BR />" matches "<br>". Any other tag, including the opening p, html and
                ' body, produces nothing. Only the closing p adds a blank line.
                Select Case HtmPrt.ToLower.Replace(" ", "").Replace("/>", ">")
                    Case "<b>", "<strong>" : RtfBld.Append("\b ")
                    Case "</b>", "</strong>" : RtfBld.Append("\b0 ")
                    Case "<i>", "<em>" : RtfBld.Append("\i ")
                    Case "</i>", "</em>" : RtfBld.Append("\i0 ")
                    Case "<u>" : RtfBld.Append("\ul ")
                    Case "</u>" : RtfBld.Append("\ulnone ")
                    Case "<br>" : RtfBld.Append("\par ")
                    Case "</p>" : RtfBld.Append("\par\par ")
                End Select
            Else
                ' &amp; is decoded last so an escaped entity stays literal. For example "&amp;lt;"
                ' becomes the text "&lt;", not "<".
                Dim TxtPrt As String = HtmPrt.Replace("&nbsp;", " ").Replace("&lt;", "<").Replace("&gt;", ">").Replace("&amp;", "&")
                For Each TxtChr As Char In TxtPrt
                    Select Case TxtChr
                        ' Backslashes and braces are control characters in rich text, so each one
                        ' is escaped with a backslash.
                        Case "\"c, "{"c, "}"c : RtfBld.Append("\" & TxtChr)
                        ' An LF inside text becomes a paragraph break, and a CR is dropped.
                        Case vbLf(0) : RtfBld.Append("\par ")
                        Case vbCr(0)
                        Case Else
                            If AscW(TxtChr) < 128 Then
                                RtfBld.Append(TxtChr)
                            Else
                                RtfBld.Append("\u" & AscW(TxtChr).ToString & "?")
                            End If
                    End Select
                Next
            End If
        Next
        RtfBld.Append("}")
        RtbObj.Rtf = RtfBld.ToString
        ' The caret is put at the start and nothing is selected after loading.
        RtbObj.Select(0, 0)
    End Sub

    ''' <summary>
    ''' The text of a rich text box as html, with b, i and u tags for the styled runs and br for
    ''' each line end.
    ''' </summary>
    Private Function RtbToHtml(ByVal RtbObj As System.Windows.Forms.RichTextBox) As String
        ' Styles are read one character at a time, by selecting each character and reading its
        ' font. The user's selection is saved first and restored at the end.
        Dim RetBld As New StringBuilder
        Dim CurSty As FontStyle = FontStyle.Regular
        Dim SelBeg As Integer = RtbObj.SelectionStart
        Dim SelLen As Integer = RtbObj.SelectionLength
        Dim AllTxt As String = RtbObj.Text
        For ChrIdx As Integer = 0 To AllTxt.Length - 1
            RtbObj.Select(ChrIdx, 1)
            Dim ChrSty As FontStyle = FontStyle.Regular
            ' If no single font is reported for the character, it is treated as regular.
            If RtbObj.SelectionFont IsNot Nothing Then ChrSty = RtbObj.SelectionFont.Style
            ' On a style change, every open tag is closed in the order u, i, b, and the new ones
            ' are opened in the order b, i, u, so the nesting always stays balanced. For example,
            ' going from bold to bold italic emits "</b><b><i>".
            If ChrSty <> CurSty Then
                If (CurSty And FontStyle.Underline) <> 0 Then RetBld.Append("</u>")
                If (CurSty And FontStyle.Italic) <> 0 Then RetBld.Append("</i>")
                If (CurSty And FontStyle.Bold) <> 0 Then RetBld.Append("</b>")
                If (ChrSty And FontStyle.Bold) <> 0 Then RetBld.Append("<b>")
                If (ChrSty And FontStyle.Italic) <> 0 Then RetBld.Append("<i>")
                If (ChrSty And FontStyle.Underline) <> 0 Then RetBld.Append("<u>")
                CurSty = ChrSty
            End If
            ' Line ends become br, a CR is dropped, and the three html-special characters are
            ' escaped, so HtmlToRtb can read the result back.
            Select Case AllTxt(ChrIdx)
                Case vbLf(0) : RetBld.Append("<br>")
                Case vbCr(0)
                Case "<"c : RetBld.Append("&lt;")
                Case ">"c : RetBld.Append("&gt;")
                Case "&"c : RetBld.Append("&amp;")
                Case Else : RetBld.Append(AllTxt(ChrIdx))
            End Select
        Next
        ' The tags still open after the last character are closed in the same order as inside the
        ' loop.
        If (CurSty And FontStyle.Underline) <> 0 Then RetBld.Append("</u>")
        If (CurSty And FontStyle.Italic) <> 0 Then RetBld.Append("</i>")
        If (CurSty And FontStyle.Bold) <> 0 Then RetBld.Append("</b>")
        RtbObj.Select(SelBeg, SelLen)
        Return RetBld.ToString
    End Function

#End Region

#Region "Settings"

    ''' <summary>
    ''' Puts the settings into the property grid's LegSetClass. The list settings show their text.
    ''' </summary>
    Private Sub PrpFieldsSet()
        ' The list settings are stored as indexes and shown as their texts.
        With LegSet
            .BrgNor = CStr(VarDic("BrgNor"))
            .BrgSou = CStr(VarDic("BrgSou"))
            .BrgEas = CStr(VarDic("BrgEas"))
            .BrgWes = CStr(VarDic("BrgWes"))
            .CrdOvr = CBool(VarDic("CrdOvr"))
            .LinBrk = CInt(VarDic("LinBrk"))
            .CrdNor = CStr(VarDic("CrdNor"))
            .CrdNoe = CStr(VarDic("CrdNoe"))
            .CrdEas = CStr(VarDic("CrdEas"))
            .CrdSoe = CStr(VarDic("CrdSoe"))
            .CrdSou = CStr(VarDic("CrdSou"))
            .CrdSow = CStr(VarDic("CrdSow"))
            .CrdWes = CStr(VarDic("CrdWes"))
            .CrdNow = CStr(VarDic("CrdNow"))
            .BrgDeg = CStr(VarDic("BrgDeg"))
            .BrgMin = CStr(VarDic("BrgMin"))
            .BrgSec = CStr(VarDic("BrgSec"))
            ' The stored index is clamped to the list's range, so an out-of-range value shows the
            ' first or last item. For example an index of 7 with three items shows the third.
            .CasStr = CasLst(Math.Max(0, Math.Min(CasLst.Count - 1, CInt(VarDic("DesCas")))))
            .DesRad = CSng(VarDic("DesRad"))
            .DesSrc = DesLst(Math.Max(0, Math.Min(DesLst.Count - 1, CInt(VarDic("DesSrc")))))
            .EndStr = CStr(VarDic("EndStr"))
            .PasStr = CStr(VarDic("PasStr"))
            .RawStr = RawLst(Math.Max(0, Math.Min(RawLst.Count - 1, CInt(VarDic("RawOpt")))))
            .PoiChk = CBool(VarDic("PoiChk"))
            .TanTol = CDbl(VarDic("TanTol"))
            .PrcAng = CInt(VarDic("PrcAng"))
            .WrdBrg = CBool(VarDic("WrdBrg"))
            .PrcDis = CInt(VarDic("PrcDis"))
            .WrdDis = CBool(VarDic("WrdDis"))
            .PrcCrd = CInt(VarDic("PrcCrd"))
            .WrdCrd = CBool(VarDic("WrdCrd"))
            .PrcAr1 = CInt(VarDic("PrcAr1"))
            .WrdAr1 = CBool(VarDic("WrdAr1"))
            .PrcAr2 = CInt(VarDic("PrcAr2"))
            .WrdAr2 = CBool(VarDic("WrdAr2"))
            .UseCom = CBool(VarDic("UseCom"))
            .HunWds = CBool(VarDic("HunWds"))
        End With
        ' Refresh makes the grid show the values that were just written into LegSet.
        PrpGrd.Refresh()
    End Sub

    ''' <summary>
    ''' Takes the property grid's values back into the settings (the list settings as indexes).
    ''' </summary>
    Private Sub PrpFieldsGet()
        With LegSet
            VarDic("BrgNor") = .BrgNor
            VarDic("BrgSou") = .BrgSou
            VarDic("BrgEas") = .BrgEas
            VarDic("BrgWes") = .BrgWes
            VarDic("CrdOvr") = .CrdOvr
            VarDic("LinBrk") = .LinBrk
            VarDic("CrdNor") = .CrdNor
            VarDic("CrdNoe") = .CrdNoe
            VarDic("CrdEas") = .CrdEas
            VarDic("CrdSoe") = .CrdSoe
            VarDic("CrdSou") = .CrdSou
            VarDic("CrdSow") = .CrdSow
            VarDic("CrdWes") = .CrdWes
            VarDic("CrdNow") = .CrdNow
            VarDic("BrgDeg") = .BrgDeg
            VarDic("BrgMin") = .BrgMin
            VarDic("BrgSec") = .BrgSec
            ' IndexOf gives -1 for a text that is not in the list, and Math.Max turns that into
            ' the first item.
            VarDic("DesCas") = Math.Max(0, CasLst.IndexOf(.CasStr))
            ' The radius is held as a Single in the grid and as a Double in the settings.
            VarDic("DesRad") = CDbl(.DesRad)
            VarDic("DesSrc") = Math.Max(0, DesLst.IndexOf(.DesSrc))
            VarDic("EndStr") = .EndStr
            VarDic("PasStr") = .PasStr
            VarDic("RawOpt") = Math.Max(0, RawLst.IndexOf(.RawStr))
            VarDic("PoiChk") = .PoiChk
            VarDic("TanTol") = .TanTol
            VarDic("PrcAng") = .PrcAng
            VarDic("WrdBrg") = .WrdBrg
            VarDic("PrcDis") = .PrcDis
            VarDic("WrdDis") = .WrdDis
            VarDic("PrcCrd") = .PrcCrd
            VarDic("WrdCrd") = .WrdCrd
            VarDic("PrcAr1") = .PrcAr1
            VarDic("WrdAr1") = .WrdAr1
            VarDic("PrcAr2") = .PrcAr2
            VarDic("WrdAr2") = .WrdAr2
            VarDic("UseCom") = .UseCom
            VarDic("HunWds") = .HunWds
        End With
        ' The masks are rebuilt because the precision and comma settings may have just changed.
        MasksSet()
    End Sub

    ''' <summary>
    ''' Keeps the template being edited when it was changed.
    ''' </summary>
    Private Sub TemplateStore()
        ' A template is stored only when one is chosen and the box was edited. It is stored as
        ' html, the same form that HtmlToRtb reads back.
        If GenStrings.IsValid(TplNam) AndAlso SetRtb.Modified Then
            VarDic(TplNam) = RtbToHtml(SetRtb)
            ' Clearing the flag stops the next call from storing the same text again.
            SetRtb.Modified = False
        End If
    End Sub

    ''' <summary>
    ''' Shows the template chosen in TplTyp and the keywords it can use.
    ''' </summary>
    Private Sub TemplateShow()
        ' With no item selected, the current template and keywords are left as they are.
        If TplTyp.SelectedIndex < 0 Then Exit Sub
        ' TplKey is parallel to the items of TplTyp, so the selected index gives the settings key.
        TplNam = TplKey(TplTyp.SelectedIndex)
        KeyWds.Items.Clear()
        ' The keyword list depends on the kind of template. The two endings get TemplateBndCom,
        ' the header and footer get TemplateEndCom, and the beginnings and segment and curve
        ' templates get TemplateCrvCom.
        Select Case TplNam
            Case "RefEnd", "BndEnd" : TemplateBndCom()
            Case "Header", "Footer" : TemplateEndCom()
            Case Else : TemplateCrvCom()
        End Select
        If KeyWds.Items.Count > 0 Then KeyWds.SelectedIndex = 0
        HtmlToRtb(SetRtb, CStr(VarDic(TplNam)))
        ' The flag is cleared after loading, so a template that is only shown is not written back
        ' on the next switch.
        SetRtb.Modified = False
        CurPos = 0
    End Sub

    ''' <summary>
    ''' The masks are rebuilt first, then the grid is filled, then the current template is shown
    ''' again from the settings.
    ''' </summary>
    Private Sub SettingsShow()
        MasksSet()
        PrpFieldsSet()
        TemplateShow()
    End Sub

    Private Sub TplTyp_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TplTyp.SelectedIndexChanged
        ' The store has to run before the show, because TemplateShow changes TplNam. The other way
        ' round, the old box text would be saved under the new template's key.
        TemplateStore()
        TemplateShow()
    End Sub

    Private Sub SetRtb_GotFocus(sender As Object, e As EventArgs) Handles SetRtb.GotFocus
        ' The caret is put back where it was when the box lost focus. A position past the end is
        ' ignored.
        If CurPos <= SetRtb.TextLength Then SetRtb.Select(CurPos, 0)
    End Sub

    Private Sub SetRtb_Validated(sender As Object, e As EventArgs) Handles SetRtb.Validated
        ' The caret is remembered, and the template is stored when the box is left.
        CurPos = SetRtb.SelectionStart
        TemplateStore()
    End Sub

    ''' <summary>
    ''' Inserts the chosen keyword's token (the bracketed text before the padding) at the cursor
    ''' of the template.
    ''' </summary>
    Private Sub KeyIns_Click(sender As Object, e As EventArgs) Handles KeyIns.Click
        If Not GenStrings.IsValid(KeyWds.Text) Then Exit Sub
        ' Only the first word of the item is inserted, which is the bracketed token before the
        ' padding and the text that follows it.
        Dim KeyTok As String = KeyWds.Text.Trim.Split(" "c)(0)
        ' The selection is collapsed to its start, so the token goes in at the cursor and any
        ' selected text stays in place.
        SetRtb.SelectionLength = 0
        SetRtb.SelectedText = KeyTok
        CurPos = SetRtb.SelectionStart
        ' The box is marked as modified so TemplateStore takes the insertion into the settings.
        SetRtb.Modified = True
        TemplateStore()
    End Sub

    ''' <summary>
    ''' Saves the settings and templates (for later sessions).
    ''' </summary>
    Private Sub SetSav_Click(sender As Object, e As EventArgs) Handles SetSav.Click
        ' The edited template and the grid values go into the settings, and the masks are rebuilt,
        ' before VariablesPut runs.
        TemplateStore()
        PrpFieldsGet()
        VariablesPut()
    End Sub

    ''' <summary>
    ''' Undoes the changes not yet saved: the saved settings come back.
    ''' </summary>
    Private Sub SetUnd_Click(sender As Object, e As EventArgs) Handles SetUnd.Click
        ' The settings are read back from VariablesGet, and the masks, grid and template are shown
        ' from them.
        VariablesGet()
        SettingsShow()
    End Sub

    ''' <summary>
    ''' Resets the settings and templates to their defaults (saved only with Save).
    ''' </summary>
    Private Sub SetRes_Click(sender As Object, e As EventArgs) Handles SetRes.Click
        ' VariablesInit sets the settings, and they are shown at once. Nothing is written until
        ' Save.
        VariablesInit()
        SettingsShow()
    End Sub

    Private Sub SetExp_Click(sender As Object, e As EventArgs) Handles SetExp.Click
        ' The open template and the grid values are captured first, so the export includes edits
        ' that have not been saved.
        TemplateStore()
        PrpFieldsGet()
        Using SavDia As New SaveFileDialog
            SavDia.Filter = "Text Files (*.txt)|*.txt|All Files (*.*)|*.*"
            SavDia.FileName = "LegalWriter.txt"
            If SavDia.ShowDialog(Me) = DialogResult.OK Then VariablesExport(SavDia.FileName)
        End Using
    End Sub

    Private Sub SetImp_Click(sender As Object, e As EventArgs) Handles SetImp.Click
        Using OpnDia As New OpenFileDialog
            OpnDia.Filter = "Text Files (*.txt)|*.txt|All Files (*.*)|*.*"
            If OpnDia.ShowDialog(Me) = DialogResult.OK Then
                VariablesImport(OpnDia.FileName)
                ' The imported settings are shown straight away in the masks, the grid and the
                ' template box.
                SettingsShow()
            End If
        End Using
    End Sub

#End Region

#Region "Editor Tool Bars"

    Private Function EditorFont() As Font
        ' No font is returned when there is no face name or the size is not positive. Callers then
        ' change nothing.
        If FntNam.Text.Length = 0 OrElse GenStrings.ToSingle(FntSiz.Text) <= 0 Then Return Nothing
        Return New Font(FntNam.Text, GenStrings.ToSingle(FntSiz.Text), FontStyle.Regular)
    End Function

    ''' <summary>
    ''' A new face or size applies to the selected text, or to the whole editor when nothing is
    ''' selected.
    ''' </summary>
    Private Sub FntNam_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FntNam.SelectedIndexChanged
        ' Changes made while the form is being set up are ignored.
        If IsInit Then Exit Sub
        Dim NewFnt As Font = EditorFont()
        If NewFnt Is Nothing Then Exit Sub
        If RtfBox.SelectionLength > 0 Then
            RtfBox.SelectionFont = NewFnt
        Else
            ' With no selection, the description editor and the template box both take the font.
            RtfBox.Font = NewFnt
            SetRtb.Font = NewFnt
        End If
    End Sub

    Private Sub FntSiz_TextChanged(sender As Object, e As EventArgs) Handles FntSiz.TextChanged
        ' A size change follows the same path as a face change.
        FntNam_SelectedIndexChanged(sender, e)
    End Sub

    Private Sub StyleToggle(ByVal StyFlg As FontStyle)
        ' When the selection has no single font, the toggle does nothing.
        If RtfBox.SelectionFont Is Nothing Then Exit Sub
        Dim CurFnt As Font = RtfBox.SelectionFont
        ' Xor flips only the chosen flag and keeps the others. For example bold italic Xor bold
        ' gives italic.
        RtfBox.SelectionFont = New Font(CurFnt, CurFnt.Style Xor StyFlg)
    End Sub

    Private Sub TbrBld_Click(sender As Object, e As EventArgs) Handles TbrBld.Click
        StyleToggle(FontStyle.Bold)
    End Sub

    Private Sub TbrIta_Click(sender As Object, e As EventArgs) Handles TbrIta.Click
        StyleToggle(FontStyle.Italic)
    End Sub

    Private Sub TbrUdl_Click(sender As Object, e As EventArgs) Handles TbrUdl.Click
        StyleToggle(FontStyle.Underline)
    End Sub

    Private Sub TbrLft_Click(sender As Object, e As EventArgs) Handles TbrLft.Click
        RtfBox.SelectionAlignment = HorizontalAlignment.Left
    End Sub

    Private Sub TbrCen_Click(sender As Object, e As EventArgs) Handles TbrCen.Click
        RtfBox.SelectionAlignment = HorizontalAlignment.Center
    End Sub

    Private Sub TbrRgt_Click(sender As Object, e As EventArgs) Handles TbrRgt.Click
        RtfBox.SelectionAlignment = HorizontalAlignment.Right
    End Sub

    Private Sub RtfTxt_Click(sender As Object, e As EventArgs) Handles RtfTxt.Click
        Using ColDia As New ColorDialog
            ColDia.Color = RtfBox.SelectionColor
            ' The chosen color applies to the selected text only.
            If ColDia.ShowDialog(Me) = DialogResult.OK Then RtfBox.SelectionColor = ColDia.Color
        End Using
    End Sub

    Private Sub RtfFil_Click(sender As Object, e As EventArgs) Handles RtfFil.Click
        Using ColDia As New ColorDialog
            ColDia.Color = RtfBox.BackColor
            ' The fill color is the background of the whole editor, not of the selection.
            If ColDia.ShowDialog(Me) = DialogResult.OK Then RtfBox.BackColor = ColDia.Color
        End Using
    End Sub

    Private Sub TbrNew_Click(sender As Object, e As EventArgs) Handles TbrNew.Click
        ' The stored html and the closure labels are cleared along with the text.
        RtfBox.Clear()
        EdtHtm = ""
        ClosureFill(Nothing)
    End Sub

    Private Sub TbrOpn_Click(sender As Object, e As EventArgs) Handles TbrOpn.Click
        Using OpnDia As New OpenFileDialog
            OpnDia.Filter = "Rich Text (*.rtf)|*.rtf|Html (*.htm;*.html)|*.htm;*.html|Text (*.txt)|*.txt"
            If OpnDia.ShowDialog(Me) = DialogResult.OK Then EditorOpen(OpnDia.FileName)
        End Using
    End Sub

    Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click
        Using SavDia As New SaveFileDialog
            SavDia.Filter = "Rich Text (*.rtf)|*.rtf|Html (*.htm;*.html)|*.htm;*.html|Text (*.txt)|*.txt"
            If GenStrings.IsValid(ParNam) Then SavDia.FileName = ParNam
            If SavDia.ShowDialog(Me) = DialogResult.OK Then EditorSave(SavDia.FileName)
        End Using
    End Sub

    ''' <summary>
    ''' Opens a file into the editor by its extension: rich text, html or plain text.
    ''' </summary>
    Private Sub EditorOpen(ByVal FilNam As String)
        ' The extension is compared in lower case, so ".RTF" and ".rtf" open the same way.
        Select Case IO.Path.GetExtension(FilNam).ToLower
            Case ".rtf" : RtfBox.LoadFile(FilNam, RichTextBoxStreamType.RichText)
            ' Html passes through SetEditorContent, so only b, strong, i, em, u, br and the
            ' closing p carry formatting. Other tags add nothing, and the text between them is
            ' kept.
            Case ".htm", ".html" : SetEditorContent(IO.File.ReadAllText(FilNam))
            ' Any other extension is read as plain text.
            Case Else : RtfBox.Text = IO.File.ReadAllText(FilNam)
        End Select
    End Sub

    ''' <summary>
    ''' Saves the editor by the file's extension: rich text, html or plain text.
    ''' </summary>
    Private Sub EditorSave(ByVal FilNam As String)
        Select Case IO.Path.GetExtension(FilNam).ToLower
            Case ".rtf" : RtfBox.SaveFile(FilNam, RichTextBoxStreamType.RichText)
            ' Html output is one paragraph built by RtbToHtml. Only bold, italic, underline and
            ' line ends survive, and colors, fonts, alignment and images do not. Only the rich
            ' text branch keeps all of them.
            Case ".htm", ".html" : IO.File.WriteAllText(FilNam, "<html><body><p>" & RtbToHtml(RtfBox) & "</p></body></html>", System.Text.Encoding.UTF8)
            Case Else : IO.File.WriteAllText(FilNam, RtfBox.Text, System.Text.Encoding.UTF8)
        End Select
    End Sub

    ''' <summary>
    ''' Reads the description aloud into a wave file (the host system's speech synthesizer).
    ''' </summary>
    Private Sub TbrWav_Click(sender As Object, e As EventArgs) Handles TbrWav.Click
        ' The synthesizer type is looked up by name at run time, so the form needs no compile-time
        ' reference to System.Speech. Its members below are called late bound.
        Dim SynTyp As Type = Type.GetType("System.Speech.Synthesis.SpeechSynthesizer, System.Speech, Version=4.0.0.0, Culture=neutral, PublicKeyToken=31bf3856ad364e35", False)
        If SynTyp Is Nothing Then
            MsgBox("No speech synthesizer is available on this system.", MsgBoxStyle.Exclamation, Text)
            Exit Sub
        End If
        Using SavDia As New SaveFileDialog
            SavDia.Filter = "Wave Files (*.wav)|*.wav"
            If SavDia.ShowDialog(Me) = DialogResult.OK Then
                ' Output is sent to the chosen wave file, and the editor's plain text is spoken
                ' into it before the synthesizer is disposed.
                Dim SynObj As Object = Activator.CreateInstance(SynTyp)
                SynObj.SetOutputToWaveFile(SavDia.FileName)
                SynObj.Speak(RtfBox.Text)
                SynObj.Dispose()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Describes the boundary in the other direction, keeping its point of beginning.
    ''' </summary>
    Private Sub TbrRev_Click(sender As Object, e As EventArgs) Handles TbrRev.Click
        If BndPln Is Nothing Then Exit Sub
        ' The start point is recorded before reversing, so a closed boundary can be made to start
        ' there again.
        Dim OrgPnt As Point3d = BndPln.StartPoint
        ' A clone is reversed, so the polyline in the drawing is left unchanged. The clone
        ' replaces BndPln, so each click flips the direction again.
        BndPln = DirectCast(BndPln.Clone, Polyline)
        BndPln.ReverseCurve()
        ' Only a closed polyline has its origin moved back. An open one keeps its reversed start.
        If BndPln.Closed AndAlso Not BndPln.StartPoint.IsEqualTo(OrgPnt) Then SupExtPolyline.SetOrigin(BndPln, OrgPnt)
        ' ProcessPair runs inside an open transaction of the active database, and nothing is
        ' committed.
        Using RevTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            ProcessPair()
        End Using
    End Sub

    Private Sub TbrUnd_Click(sender As Object, e As EventArgs) Handles TbrUnd.Click
        RtfBox.Undo()
    End Sub

    Private Sub TbrRed_Click(sender As Object, e As EventArgs) Handles TbrRed.Click
        RtfBox.Redo()
    End Sub

    Private Sub TbrExt_Click(sender As Object, e As EventArgs) Handles TbrExt.Click
        ' This selects the whole editor through the select-all routine.
        TbrSel_Click(Nothing, Nothing)
    End Sub

    Private Sub TbrSel_Click(sender As Object, e As EventArgs)
        RtfBox.SelectAll()
    End Sub

    Private Sub TbrCut_Click(sender As Object, e As EventArgs) Handles TbrCut.Click
        RtfBox.Cut()
    End Sub

    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
        RtfBox.Copy()
    End Sub

    Private Sub TbrPst_Click(sender As Object, e As EventArgs) Handles TbrPst.Click
        RtfBox.Paste()
    End Sub

    Private Sub TbrOut_Click(sender As Object, e As EventArgs) Handles TbrOut.Click
        ' The indent moves in steps of 20 and never goes below zero.
        RtfBox.SelectionIndent = Math.Max(0, RtfBox.SelectionIndent - 20)
    End Sub

    Private Sub TbrInd_Click(sender As Object, e As EventArgs) Handles TbrInd.Click
        RtfBox.SelectionIndent += 20
    End Sub

    Private Sub TbrBul_Click(sender As Object, e As EventArgs) Handles TbrBul.Click
        ' Bullets are switched on or off for the selected paragraphs.
        RtfBox.SelectionBullet = Not RtfBox.SelectionBullet
    End Sub

    ''' <summary>
    ''' Finds the next occurrence of a text after the selection, wrapping to the start.
    ''' </summary>
    Private Sub TbrFnd_Click(sender As Object, e As EventArgs) Handles TbrFnd.Click
        ' The current selection is offered as the default. A cancelled or empty answer ends the
        ' search.
        Dim FndStr As String = InputBox("Find:", Text, RtfBox.SelectedText)
        If FndStr.Length = 0 Then Exit Sub
        EditorFind(FndStr)
    End Sub

    Private Function EditorFind(ByVal FndStr As String) As Boolean
        ' The search starts after the end of the selection, so repeated finds move forward. In "ab
        ' ab" with the first "ab" selected, the next match is at 3. The start is capped at the
        ' text length.
        Dim BegPos As Integer = Math.Min(RtfBox.TextLength, RtfBox.SelectionStart + RtfBox.SelectionLength)
        Dim FndPos As Integer = RtfBox.Text.IndexOf(FndStr, BegPos, StringComparison.OrdinalIgnoreCase)
        ' With no match after the selection, the search wraps to the start. It ignores case in an
        ' ordinal comparison.
        If FndPos < 0 Then FndPos = RtfBox.Text.IndexOf(FndStr, StringComparison.OrdinalIgnoreCase)
        If FndPos < 0 Then Return False
        ' The match is selected, so the next search starts after it.
        RtfBox.Select(FndPos, FndStr.Length)
        Return True
    End Function

    Private Sub TbrImg_Click(sender As Object, e As EventArgs) Handles TbrImg.Click
        Using OpnDia As New OpenFileDialog
            OpnDia.Filter = "Images (*.bmp;*.jpg;*.png;*.gif)|*.bmp;*.jpg;*.png;*.gif"
            If OpnDia.ShowDialog(Me) = DialogResult.OK Then
                Using ImgObj As Image = Image.FromFile(OpnDia.FileName)
                    ' The image passes through the clipboard, which is left holding it. The image
                    ' is disposed after the paste.
                    Clipboard.SetImage(ImgObj)
                    RtfBox.Paste(DataFormats.GetFormat(DataFormats.Bitmap))
                End Using
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Inserts the text of a picked text or mtext at the editor's cursor.
    ''' </summary>
    Private Sub TbrTxt_Click(sender As Object, e As EventArgs) Handles TbrTxt.Click
        ' The form is hidden while the user picks in the drawing.
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        Dim TxtPrm As New PromptEntityOptions(vbCrLf & "DS> Select Text:")
        TxtPrm.SetRejectMessage("Selection Error !!!")
        ' Only text and mtext entities can be picked.
        TxtPrm.AddAllowedClass(GetType(DBText), True)
        TxtPrm.AddAllowedClass(GetType(MText), True)
        Dim TxtRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(TxtPrm)
        ' The form comes back before the result is checked, so it reappears even when the pick is
        ' cancelled.
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
        If TxtRes.Status = PromptStatus.OK Then
            Using TxtTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim TxtObj As DBObject = TxtRes.ObjectId.GetObject(OpenMode.ForRead)
                If TypeOf TxtObj Is MText Then
                    ' The picked text replaces any selection at the editor's cursor.
                    RtfBox.SelectedText = DirectCast(TxtObj, MText).Text
                ElseIf TypeOf TxtObj Is DBText Then
                    RtfBox.SelectedText = DirectCast(TxtObj, DBText).TextString
                End If
            End Using
        End If
    End Sub

    Private Sub TbrBro_Click(sender As Object, e As EventArgs) Handles TbrBro.Click
        ' A fixed name in the temporary folder is used, so each preview overwrites the one before.
        ' The file is then opened with the program registered for its extension.
        Dim HtmPth As String = IO.Path.Combine(IO.Path.GetTempPath, "LegalWriter.html")
        EditorSave(HtmPth)
        Process.Start(HtmPth)
    End Sub

    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
        ' This is the same as the browser preview but as rich text, which keeps the editor's
        ' fonts, colors and layout.
        Dim RtfPth As String = IO.Path.Combine(IO.Path.GetTempPath, "LegalWriter.rtf")
        EditorSave(RtfPth)
        Process.Start(RtfPth)
    End Sub

    ''' <summary>
    ''' Places the description as mtext at a picked point in model space.
    ''' </summary>
    Private Sub TbrAcd_Click(sender As Object, e As EventArgs) Handles TbrAcd.Click
        ' The form is hidden while the point is picked and shown again whether or not a point was
        ' given.
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        Dim InsOpt As New PromptPointOptions(vbCrLf & "DS> Insertion Point:")
        Dim InsRes As PromptPointResult = SupExtEditor.ActEdt.GetPoint(InsOpt)
        If InsRes.Status = PromptStatus.OK Then DescriptionToCad(InsRes.Value)
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
    End Sub

    ''' <summary>
    ''' The editor's text is added as one mtext entity in model space, and its object id is
    ''' returned.
    ''' </summary>
    Private Function DescriptionToCad(ByVal InsPnt As Point3d) As ObjectId
        Using AcdTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim MdlSpc As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
            Dim MtxObj As New MText
            MtxObj.Location = InsPnt
            ' Line ends are reduced to LF, trailing empty lines are trimmed, and each remaining LF
            ' becomes the mtext paragraph code \P. Styles from the editor are not carried over.
            MtxObj.Contents = RtfBox.Text.Replace(vbCrLf, vbLf).TrimEnd(vbLf(0)).Replace(vbLf, "\P")
            DescriptionToCad = MdlSpc.AppendEntity(MtxObj)
            ' The new entity is registered with the transaction before the commit makes it
            ' permanent.
            AcdTrn.AddNewlyCreatedDBObject(MtxObj, True)
            AcdTrn.Commit()
        End Using
    End Function

#End Region

End Class
