' Turns one AutoCAD polyline into a bearing-and-distance description by filling templates held in
' VarDic. A beginning template covers the first vertex, then each segment gets one call, built
' from the line template or one of four curve templates. Poly2String walks the segments in order
' and carries the previous start point, bulge and arc center forward, so each arc can be judged
' reverse, compound, tangent or non-tangent against what came before. When PriBnd is set, it also
' builds raw traverse records, dead-reckons a traverse from the rounded bearings and distances,
' exports the records and reports the misclosure through ClosureFill. Alignment station and
' offset, point descriptions and passing points come from the form's alignment list, GetPointDes
' and DesCol.
Imports System.Runtime.InteropServices.Marshal
Imports System.Text
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports DotNetSupp
Imports TorneTix.GS
Partial Public Class ParLegWriter

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the assembled description. PriBnd additionally turns on the raw record output and
    ''' the closure report, which are produced only on that path; the polyline itself is only read.
    ''' </summary>
    Private Function Poly2String(PrcPln As Polyline, Optional PriBnd As Boolean = False) As String
        Dim RawStr As String = ""
        Dim BrgStr As String = ""
        Dim VtxCnt As Integer = PrcPln.NumberOfVertices
        Dim PrvCrv As Boolean
        Dim IsTan As Boolean
        Dim BegPnt, CurPnt, PrvCen, PrvPnt, FroPnt, ToPnt As Point3d
        Dim Bulge, PrvBlg, SegDis, TotDis As Double
        Dim LegStr, CalStr As String
        Dim FstPnt As Point3d
        Dim ChrLst1, ChrLst2 As List(Of String)
        ' A closed polyline gets an extra call from the last vertex back to the first. Its last
        ' vertex stands as the point before the first one, so the first arc can be tested for
        ' tangency.
        If PrcPln.Closed Then
            PrvPnt = PrcPln.GetPoint3dAt(VtxCnt - 1)
            Bulge = PrcPln.GetBulgeAt(VtxCnt - 1)
            If Not Bulge = 0 Then
                FroPnt = PrcPln.GetPoint3dAt(VtxCnt - 1)
                ToPnt = PrcPln.GetPoint3dAt(0)
                ' Center of the closing arc from its bulge b: the chord midpoint is offset
                ' perpendicular to the chord by (1/b - b)/4 of the chord vector. For (0,0) to
                ' (2,0) with b = 0.5, CenFac = 0.75 and the center is (1, 0.75), 1.25 from both
                ' ends, which is the radius.
                Dim CenFac As Double = (1 / Bulge - Bulge) * 0.5
                Dim CenX As Double = (FroPnt.X + ToPnt.X - (ToPnt.Y - FroPnt.Y) * CenFac) / 2
                Dim CenY As Double = (FroPnt.Y + ToPnt.Y + (ToPnt.X - FroPnt.X) * CenFac) / 2
                PrvCen = New Point3d(CenX, CenY, 0)
                PrvBlg = Bulge
                PrvCrv = True
            End If
            ' Raising the count makes the loop run one segment past the last stored vertex; the
            ' closing segment's end point is supplied as FstPnt inside the loop.
            VtxCnt += 1
        Else
            ' Sentinel coordinates mean there is no preceding segment; the first arc of an open
            ' polyline is recognized by them and is not tested for tangency.
            PrvPnt = New Point3d(-999999999.0, -999999999.0, 0)
            PrvCrv = False
        End If
        LegStr = ""
        ' The opening text is the beginning template with the first vertex's description,
        ' coordinates and alignment values substituted.
        CalStr = CStr(VarDic("BegTpl"))
        FstPnt = PrcPln.GetPoint3dAt(0)
        If InStr(CalStr, "[PntDesc]") > 0 Then
            Dim PntDes As String = ""
            PntDes = GetPointDes(FstPnt.Y, FstPnt.X, CDbl(VarDic("DesRad")))
            CalStr = CalStr.Replace("[PntDesc]", GenStrings.ToCase(PntDes, CType(VarDic("DesCas"), GenStrings.CaseMethod)))
        End If
        CalStr = CalStr.Replace("[PntNorth]", SpecFormat(FstPnt.Y, CrdMsk, CBool(VarDic("WrdCrd"))))
        CalStr = CalStr.Replace("[PntEast]", SpecFormat(FstPnt.X, CrdMsk, CBool(VarDic("WrdCrd"))))
        Dim AliSta, AliOff As Double
        If AliLst.SelectedIndex > -1 Then
            Dim AliId As ObjectId = Alignments.GetObjectId(AliLst.Text)
            If Alignments.StationOffset(AliId, FstPnt.Y, FstPnt.X, AliSta, AliOff) Then
                ' In tolerance when the tolerance is zero or less, or when the absolute offset
                ' does not exceed it: with tolerance 5, an offset of -7 is out and -4 is in.
                Dim InTol As Boolean = CBool(IIf(CDbl(TolVal.Value) > 0 AndAlso Math.Abs(AliOff) > CDbl(TolVal.Value), False, True))
                If InTol Then
                    ' A pipe in the list text marks a prefix, and the name starts two characters
                    ' after it, so "Site | Main" gives "Main". A negative offset is reported as
                    ' left.
                    CalStr = CalStr.Replace("[AliName]", CStr(IIf(AliLst.Text.Contains("|"), AliLst.Text.Substring(AliLst.Text.IndexOf("|") + 2), AliLst.Text)))
                    CalStr = CalStr.Replace("[AliSide]", CStr(IIf(AliOff < 0, "left", "right")))
                    CalStr = CalStr.Replace("[AliStation]", AliSta.ToString(MapDefault.AliStaFmt))
                    CalStr = CalStr.Replace("[AliOffset]", Format(AliOff, DisMsk))
                    ' Brace pairs delimit the alignment text. In tolerance it is kept minus the
                    ' braces; otherwise the braced part is passed to GenStrings.Extract.
                    CalStr = CalStr.Replace("{", "").Replace("}", "")
                Else
                    If CalStr.Contains("{") AndAlso CalStr.Contains("}") Then CalStr = GenStrings.Extract(CalStr, "{", "}")
                End If
            End If
        End If
        LegStr &= CalStr
        ' FroPnt is the start of the current segment and is advanced at the end of each pass.
        FroPnt = FstPnt
        ' The raw list opens with a start-point record for point 1 at the first vertex; BegPnt and
        ' CurPnt seed the dead-reckoned traverse used for closure.
        If PriBnd Then
            RawStr = "SP,PN1,N " & Format(FstPnt.Y, "0.0000") & ",E " & Format(FstPnt.X, "0.0000") & ",EL0,--POB"
            TotDis = 0
            BegPnt = FstPnt
            CurPnt = BegPnt
        End If
        Dim PntSta, PntOff As Double
        ' Segment SegIdx runs from vertex SegIdx-1 to vertex SegIdx, with its bulge stored on the
        ' start vertex; call numbers and raw point numbers follow SegIdx.
        For SegIdx As Integer = 1 To VtxCnt - 1
            Bulge = PrcPln.GetBulgeAt(SegIdx - 1)
            ' On the closing segment the index equals the original vertex count, past the last
            ' stored vertex, so the first vertex is used as the end instead.
            If PrcPln.Closed And SegIdx = VtxCnt - 1 Then
                ToPnt = FstPnt
            Else
                ToPnt = PrcPln.GetPoint3dAt(SegIdx)
            End If
            ' A zero bulge is a straight line; any other bulge is an arc handled through
            ' ExtCurveX.
            If Bulge = 0 Then
                CalStr = CStr(VarDic("LinSeg"))
                ' [NorAzi] and [SouAzi] give the north- and south-based azimuth of the segment and
                ' [Bearing] its bearing, each at the precision in PrcAng.
                CalStr = CalStr.Replace("[NorAzi]", SpecDmsAng(SupExtMath.Azimuth(FroPnt, ToPnt), CInt(VarDic("PrcAng"))))
                CalStr = CalStr.Replace("[SouAzi]", SpecDmsAng(GenMath.AzimuthSouth(SupExtMath.Azimuth(FroPnt, ToPnt)), CInt(VarDic("PrcAng"))))
                CalStr = CalStr.Replace("[Bearing]", SpecBearing(SupExtMath.Azimuth(FroPnt, ToPnt), CInt(VarDic("PrcAng"))))
                CalStr = CalStr.Replace("[CallNum]", Format(SegIdx, "0"))
                CalStr = CalStr.Replace("[CardMaj]", Cardinal(SupExtMath.Azimuth(FroPnt, ToPnt), False))
                CalStr = CalStr.Replace("[CardMin]", Cardinal(SupExtMath.Azimuth(FroPnt, ToPnt), True))
                ' [DistanceW] passes True as SpecFormat's third argument regardless of WrdDis. The
                ' F and M variants multiply and divide by 3.280839895013123, the number of feet in
                ' one meter.
                CalStr = CalStr.Replace("[Distance]", SpecFormat(SupExtMath.Distance(FroPnt, ToPnt, False), DisMsk, CBool(VarDic("WrdDis"))))
                CalStr = CalStr.Replace("[DistanceW]", SpecFormat(SupExtMath.Distance(FroPnt, ToPnt, False), DisMsk, True))
                CalStr = CalStr.Replace("[DistanceF]", SpecFormat(SupExtMath.Distance(FroPnt, ToPnt, False) * 3.280839895013123, DisMsk, CBool(VarDic("WrdDis"))))
                CalStr = CalStr.Replace("[DistanceM]", SpecFormat(SupExtMath.Distance(FroPnt, ToPnt, False) / 3.280839895013123, DisMsk, CBool(VarDic("WrdDis"))))
                ' Passing points are description points lying on this line between its ends,
                ' listed in order of distance from its start.
                If CalStr.Contains("[PassPnts]") Then
                    Dim PasStr As String = ""
                    Dim PasTpl As String = CStr(VarDic("PasStr"))
                    Dim SegAzi As Double = SupExtMath.Azimuth(FroPnt, ToPnt)
                    Dim SegLen As Double = SupExtMath.Distance(FroPnt, ToPnt, False)
                    Dim PasDic As New SortedDictionary(Of Double, String)
                    For DesIdx As Integer = 0 To DesCol.Count - 1
                        Dim DesPnt As New Point3d(DesCol(DesIdx).LocEas, DesCol(DesIdx).LocNor, 0)
                        Dim DesAzi As Double = SupExtMath.Azimuth(FroPnt, DesPnt)
                        Dim DesDis As Double = SupExtMath.Distance(FroPnt, DesPnt, False)
                        ' A point counts as on the line when its azimuth from the start matches
                        ' the segment's within 1e-8 and it is nearer than the segment end; points
                        ' behind the start have an opposite azimuth and fall out.
                        If GenDouble.FuzzEqual(DesAzi, SegAzi, 0.00000001) AndAlso DesDis < SegLen Then
                            ' The dictionary is keyed by distance, so an equal distance is nudged
                            ' up by 1e-8 until it is unique rather than dropping the point.
                            While PasDic.ContainsKey(DesDis)
                                DesDis += 0.00000001
                            End While
                            PasDic.Add(DesDis, DesCol(DesIdx).DesStr)
                        End If
                    Next
                    ' The pass template is split at its first " a ": the text before it is the
                    ' prefix, and the rest, with closing parentheses removed, is the per-point
                    ' item. For "(passing a {PntDesc} at {Distance})", two points give "(passing a
                    ' X at 10, a Y at 20)".
                    Dim SepPos As Integer = PasTpl.IndexOf(" a ")
                    Dim PasPre As String = PasTpl.Substring(0, SepPos).Trim()
                    Dim PasItm As String = PasTpl.Substring(SepPos).Trim().Replace(")", "")
                    If PasDic.Count > 0 Then
                        PasStr = PasPre
                        Dim PasCnt As Integer = 0
                        For Each PasPair As KeyValuePair(Of Double, String) In PasDic
                            Dim ItmStr As String = PasItm
                            ItmStr = ItmStr.Replace("{Distance}", SpecFormat(PasPair.Key, DisMsk, CBool(VarDic("WrdDis"))))
                            ItmStr = ItmStr.Replace("{PntDesc}", PasPair.Value)
                            PasStr = PasStr & " " & ItmStr
                            ' A comma follows every item but the last.
                            If PasDic.Count > 1 And PasCnt < PasDic.Count - 1 Then PasStr &= ","
                            PasCnt += 1
                        Next
                        If PasTpl.EndsWith(")") Then PasStr &= ")"
                    End If
                    ' With no points on the line, the placeholder becomes empty.
                    CalStr = CalStr.Replace("[PassPnts]", PasStr)
                End If
                If PriBnd Then
                    Dim LinBrg As String = GenFormat.FmtBearing(SupExtMath.Azimuth(FroPnt, ToPnt), 0, 1)
                    Dim LinDis As String = Format(SupExtMath.Distance(FroPnt, ToPnt, False), DisMsk)
                    ' Each line becomes a traverse record from point SegIdx to point SegIdx+1,
                    ' with a zero vertical angle and the horizontal distance.
                    Dim LinRec As String = "TR,OP" & Format(SegIdx, "0") & ",FP" & Format(SegIdx + 1, "0") & ",BR" & LinBrg & ",VA0,HD" & LinDis & ",--Line Call"
                    RawStr = RawStr & vbCrLf & LinRec
                    ' The traverse step converts the bearing text back to an azimuth and parses
                    ' the distance after DisMsk rounding. CurPnt therefore drifts from the true
                    ' vertex by the rounding, and the closure measures that drift.
                    BrgStr = GenFormat.FmtBearing(SupExtMath.Azimuth(FroPnt, ToPnt), 0, 0)
                    LinDis = Format(SupExtMath.Distance(FroPnt, ToPnt, False), DisMsk)
                    SegDis = GenStrings.ToDouble(LinDis)
                    TotDis += SegDis
                    CurPnt = SupExtMath.PntPolar(CurPnt, GenConvert.Brg2Az(BrgStr), SegDis, Double.MinValue)
                End If
                PrvBlg = 0
                PrvCrv = False
            Else
                ' Arcs are described from an ExtCurveX built on the chord ends and bulge, which is
                ' disposed once the call is complete.
                Using Crv As New ExtCurveX(FroPnt, ToPnt, Bulge)
                    Dim PoiChk As Boolean = CBool(VarDic("PoiChk"))
                    ' TanTol is stored in seconds of arc; dividing by 3600 gives degrees, so 10
                    ' becomes about 0.00278.
                    Dim TanTol As Double = CDbl(VarDic("TanTol") / 3600.0)
                    ' For the first arc with no prior segment, the tangent template is used with
                    ' the word tangent replaced by a bold question-mark marker, leaving the
                    ' relationship visibly unsettled.
                    If PrvPnt.Y = -999999999.0 And PrvPnt.X = -999999999.0 Then
                        CalStr = CStr(VarDic("CrvTan").Replace("tangent", "<b>???????</b>"))
                    Else
                        IsTan = False
                        ' Two arcs are tangent at a shared point when both centers lie on one line
                        ' through that point.
                        If PrvCrv Then
                            ' After a curve, the angle at the shared point between the previous
                            ' center and this center is tested against every multiple of 180 from 0
                            ' to 360.
                            Dim CenAng As Double = Math.Abs(SupExtMath.AngleInt(FroPnt, PrvCen, Crv.CenPnt))
                            Dim ChkAng As Double = 0
                            Do
                                If GenDouble.FuzzEqual(CenAng, ChkAng, TanTol) Then IsTan = True
                                ChkAng += 180
                            Loop While ChkAng <= 360
                        Else
                            ' After a line, PoiChk treats the arc as tangent when the previous
                            ' start, the shared point and the arc's intersection point lie on a
                            ' straight line at 180 degrees.
                            If PoiChk Then
                                Dim PiAng As Double = Math.Abs(SupExtMath.AngleInt(FroPnt, PrvPnt, Crv.IntPnt))
                                If GenDouble.FuzzEqual(PiAng, 180, TanTol) Then IsTan = True
                            End If
                            If Not IsTan Then
                                ' Otherwise the line must meet the radius at a right angle; 90 and
                                ' 270 cover both turning directions.
                                Dim RadAng As Double = Math.Abs(SupExtMath.AngleInt(FroPnt, PrvPnt, Crv.CenPnt))
                                If GenDouble.FuzzEqual(RadAng, 90, TanTol) Then IsTan = True
                                If GenDouble.FuzzEqual(RadAng, 270, TanTol) Then IsTan = True
                            End If
                        End If
                        If IsTan Then
                            ' A tangent arc takes the reverse template when GenMath.SignCompare
                            ' says Bulge and PrvBlg differ in sign. Otherwise it takes the
                            ' compound template after an arc, or the tangent template.
                            If Not GenMath.SignCompare(Bulge, PrvBlg) Then
                                CalStr = CStr(VarDic("CrvRev"))
                            ElseIf PrvCrv AndAlso IsTan Then
                                CalStr = CStr(VarDic("CrvCom"))
                            Else
                                CalStr = CStr(VarDic("CrvTan"))
                            End If
                        Else
                            ' The arc does not meet the previous segment tangentially within
                            ' TanTol.
                            CalStr = CStr(VarDic("CrvNon"))
                        End If
                    End If
                    ' Every placeholder below is filled for whichever curve template was chosen;
                    ' placeholders absent from the template leave it unchanged.
                    CalStr = CalStr.Replace("[CallNum]", Format(SegIdx, "0"))
                    CalStr = CalStr.Replace("[CardMaj]", Cardinal(Crv.ChdAzi, False))
                    CalStr = CalStr.Replace("[CardMin]", Cardinal(Crv.ChdAzi, True))
                    CalStr = CalStr.Replace("[CenNorth]", SpecFormat(Crv.CenPnt.Y, CrdMsk, CBool(VarDic("WrdCrd"))))
                    CalStr = CalStr.Replace("[CenEast]", SpecFormat(Crv.CenPnt.X, CrdMsk, CBool(VarDic("WrdCrd"))))
                    CalStr = CalStr.Replace("[IntNorth]", SpecFormat(Crv.IntPnt.Y, CrdMsk, CBool(VarDic("WrdCrd"))))
                    CalStr = CalStr.Replace("[IntEast]", SpecFormat(Crv.IntPnt.X, CrdMsk, CBool(VarDic("WrdCrd"))))
                    CalStr = CalStr.Replace("[ArcLength]", SpecFormat(Crv.ArcLen, DisMsk, CBool(VarDic("WrdDis"))))
                    CalStr = CalStr.Replace("[ArcLengthF]", SpecFormat(Crv.ArcLen * 3.280839895013123, DisMsk, CBool(VarDic("WrdDis"))))
                    CalStr = CalStr.Replace("[ArcLengthM]", SpecFormat(Crv.ArcLen / 3.280839895013123, DisMsk, CBool(VarDic("WrdDis"))))
                    CalStr = CalStr.Replace("[ArcLengthW]", SpecFormat(Crv.ArcLen, DisMsk, True))
                    CalStr = CalStr.Replace("[BrgBegInt]", SpecBearing(SupExtMath.Azimuth(Crv.BegPnt, Crv.IntPnt), CInt(VarDic("PrcAng"))))
                    CalStr = CalStr.Replace("[BrgIntEnd]", SpecBearing(SupExtMath.Azimuth(Crv.IntPnt, Crv.EndPnt), CInt(VarDic("PrcAng"))))
                    CalStr = CalStr.Replace("[BrgCenBeg]", SpecBearing(SupExtMath.Azimuth(Crv.CenPnt, FroPnt), CInt(VarDic("PrcAng"))))
                    CalStr = CalStr.Replace("[BrgBegCen]", SpecBearing(SupExtMath.Azimuth(FroPnt, Crv.CenPnt), CInt(VarDic("PrcAng"))))
                    CalStr = CalStr.Replace("[BrgCenEnd]", SpecBearing(SupExtMath.Azimuth(Crv.CenPnt, ToPnt), CInt(VarDic("PrcAng"))))
                    CalStr = CalStr.Replace("[ChordBrg]", SpecBearing(Crv.ChdAzi, CInt(VarDic("PrcAng"))))
                    CalStr = CalStr.Replace("[ChordDis]", SpecFormat(Crv.ChdDis, DisMsk, CBool(VarDic("WrdDis"))))
                    CalStr = CalStr.Replace("[ChordDisF]", SpecFormat(Crv.ChdDis * 3.280839895013123, DisMsk, CBool(VarDic("WrdDis"))))
                    CalStr = CalStr.Replace("[ChordDisM]", SpecFormat(Crv.ChdDis / 3.280839895013123, DisMsk, CBool(VarDic("WrdDis"))))
                    CalStr = CalStr.Replace("[ChordNor]", SpecDmsAng(Crv.ChdAzi, CInt(VarDic("PrcAng"))))
                    CalStr = CalStr.Replace("[ChordSou]", SpecDmsAng(GenMath.AzimuthSouth(Crv.ChdAzi), CInt(VarDic("PrcAng"))))
                    ' [ConcDir] is the bearing from the arc midpoint toward the center, the
                    ' direction in which the curve is concave.
                    CalStr = CalStr.Replace("[ConcDir]", SpecBearing(SupExtMath.Azimuth(Crv.ArcMid, Crv.CenPnt), CInt(VarDic("PrcAng"))))
                    CalStr = CalStr.Replace("[ConcCardMaj]", Cardinal(SupExtMath.Azimuth(Crv.ArcMid, Crv.CenPnt), False))
                    CalStr = CalStr.Replace("[ConcCardMin]", Cardinal(SupExtMath.Azimuth(Crv.ArcMid, Crv.CenPnt), True))
                    CalStr = CalStr.Replace("[External]", SpecFormat(Crv.ExtDis, DisMsk, CBool(VarDic("WrdDis"))))
                    ' IntAng from ExtCurveX is converted from radians to degrees before DMS
                    ' formatting.
                    CalStr = CalStr.Replace("[IntAngle]", SpecDmsAng(GenConvert.Rad2Deg(Crv.IntAng), CInt(VarDic("PrcAng"))))
                    CalStr = CalStr.Replace("[MidOrd]", SpecFormat(Crv.MidOrd, DisMsk, CBool(VarDic("WrdDis"))))
                    CalStr = CalStr.Replace("[NorBegCen]", SpecDmsAng(SupExtMath.Azimuth(FroPnt, Crv.CenPnt), CInt(VarDic("PrcAng"))))
                    CalStr = CalStr.Replace("[NorCenEnd]", SpecDmsAng(SupExtMath.Azimuth(Crv.CenPnt, ToPnt), CInt(VarDic("PrcAng"))))
                    CalStr = CalStr.Replace("[Radius]", SpecFormat(Crv.Radius, DisMsk, CBool(VarDic("WrdDis"))))
                    CalStr = CalStr.Replace("[RadiusF]", SpecFormat(Crv.Radius * 3.280839895013123, DisMsk, CBool(VarDic("WrdDis"))))
                    CalStr = CalStr.Replace("[RadiusM]", SpecFormat(Crv.Radius / 3.280839895013123, DisMsk, CBool(VarDic("WrdDis"))))
                    CalStr = CalStr.Replace("[RadiusW]", SpecFormat(Crv.Radius, DisMsk, True))
                    ' This uses the same sign test as the template choice: "reverse" when the
                    ' bulges differ, empty otherwise.
                    CalStr = CalStr.Replace("[RevNon]", CStr(IIf(GenMath.SignCompare(Bulge, PrvBlg), "", "reverse")))
                    CalStr = CalStr.Replace("[SouBegCen]", SpecDmsAng(GenMath.AzimuthSouth(SupExtMath.Azimuth(FroPnt, Crv.CenPnt)), CInt(VarDic("PrcAng"))))
                    CalStr = CalStr.Replace("[SouCenEnd]", SpecDmsAng(GenMath.AzimuthSouth(SupExtMath.Azimuth(Crv.CenPnt, ToPnt)), CInt(VarDic("PrcAng"))))
                    CalStr = CalStr.Replace("[Tangent]", SpecFormat(Crv.TanLen, DisMsk, CBool(VarDic("WrdDis"))))
                    ' AutoCAD bulges are negative for clockwise arcs, so a negative bulge turns
                    ' right and a positive one turns left.
                    CalStr = CalStr.Replace("[TurningLR]", CStr(IIf(Bulge < 0, "right", "left")))
                    ' Arcs enter the raw list and the traverse as their chord, so closure is
                    ' computed over chords.
                    If PriBnd Then
                        Dim ChdBrg As String = GenFormat.FmtBearing(SupExtMath.Azimuth(FroPnt, ToPnt), 0, 1)
                        Dim ChdDis As String = Format(SupExtMath.Distance(FroPnt, ToPnt, False), DisMsk)
                        Dim ChdRec As String = "TR,OP" & Format(SegIdx, "0") & ",FP" & Format(SegIdx + 1, "0") & ",BR" & ChdBrg & ",VA0,HD" & ChdDis & ",--Chord Call"
                        RawStr = RawStr & vbCrLf & ChdRec
                        BrgStr = GenFormat.FmtBearing(SupExtMath.Azimuth(FroPnt, ToPnt), 0, 0)
                        ChdDis = Format(SupExtMath.Distance(FroPnt, ToPnt, False), DisMsk)
                        SegDis = GenStrings.ToDouble(ChdDis)
                        TotDis += GenStrings.ToDouble(ChdDis)
                        CurPnt = SupExtMath.PntPolar(CurPnt, GenConvert.Brg2Az(BrgStr), SegDis, Double.MinValue)
                    End If
                    ' Recorded so the next arc can run the center-collinearity test.
                    PrvCen = Crv.CenPnt
                    PrvBlg = Bulge
                    PrvCrv = True
                End Using
            End If
            ' PrvPnt must take the old start before FroPnt advances, so the next segment tests
            ' tangency against this segment's start.
            PrvPnt = FroPnt
            FroPnt = ToPnt
            ' Only the closing call of a closed polyline gets the ending text. This runs before
            ' the vertex placeholders below, so a [PntDesc] here is consumed by EndStr instead of
            ' the looked-up description.
            If SegIdx = VtxCnt - 1 And PrcPln.Closed Then
                If GenStrings.IsValid(VarDic("EndStr").ToString()) Then
                    If InStr(CalStr, "[PntDesc]") > 0 Then
                        CalStr = CalStr.Replace("[PntDesc]", CStr(VarDic("EndStr")))
                        ' With EndStr in place of the description, a standalone "to a" loses its
                        ' article.
                        CalStr = System.Text.RegularExpressions.Regex.Replace(CalStr, "\bto a\b", "to")
                    Else
                        If CalStr.EndsWith(";") Then
                            ' A trailing semicolon is dropped and EndStr appended, with "to" added
                            ' unless EndStr already begins with it in any case.
                            If VarDic("EndStr").ToUpper().Trim().StartsWith("TO") Then
                                CalStr = Mid(CalStr, 1, Len(CalStr) - 1) & " " & VarDic("EndStr")
                            Else
                                CalStr = Mid(CalStr, 1, Len(CalStr) - 1) & " to " & VarDic("EndStr")
                            End If
                        Else
                            CalStr = CalStr & " to " & VarDic("EndStr")
                        End If
                    End If
                    If AliLst.SelectedIndex > -1 Then
                        ' With an alignment selected, everything after the first occurrence of
                        ' EndStr is cut, so alignment text following it is dropped; an occurrence
                        ' at position 0 is left alone.
                        Dim EndPos As Integer = CalStr.IndexOf(VarDic("EndStr"))
                        If EndPos > 0 Then
                            EndPos = EndPos + VarDic("EndStr").Length
                            CalStr = CalStr.Substring(0, EndPos)
                        End If
                    End If
                End If
            End If
                ' For every call, this vertex is the call's end point.
                Dim VtxPnt As Point3d = ToPnt
                ' The end vertex's coordinates, description and alignment values fill the call in
                ' the same way as the first vertex above.
                CalStr = CalStr.Replace("[PntNorth]", SpecFormat(VtxPnt.Y, CrdMsk, CBool(VarDic("WrdCrd"))))
                CalStr = CalStr.Replace("[PntEast]", SpecFormat(VtxPnt.X, CrdMsk, CBool(VarDic("WrdCrd"))))
                If InStr(CalStr, "[PntDesc]") > 0 Then
                    Dim VtxDes As String = GetPointDes(VtxPnt.Y, VtxPnt.X, CDbl(VarDic("DesRad")))
                    CalStr = CalStr.Replace("[PntDesc]", GenStrings.ToCase(VtxDes, CType(VarDic("DesCas"), GenStrings.CaseMethod)))
                End If
                If AliLst.SelectedIndex > -1 Then
                    Dim VtxAli As ObjectId = Alignments.GetObjectId(AliLst.Text)
                    If Alignments.StationOffset(VtxAli, VtxPnt.Y, VtxPnt.X, PntSta, PntOff) Then
                        Dim VtxTol As Boolean = CBool(IIf(CDbl(TolVal.Value) > 0 AndAlso Math.Abs(PntOff) > CDbl(TolVal.Value), False, True))
                        If VtxTol Then
                            CalStr = CalStr.Replace("[AliName]", CStr(IIf(AliLst.Text.Contains("|"), AliLst.Text.Substring(AliLst.Text.IndexOf("|") + 2), AliLst.Text)))
                            CalStr = CalStr.Replace("[AliSide]", CStr(IIf(PntOff < 0, "left", "right")))
                            CalStr = CalStr.Replace("[AliStation]", Format(PntSta, MapDefault.AliStaFmt))
                            CalStr = CalStr.Replace("[AliOffset]", Format(PntOff, DisMsk))
                            CalStr = CalStr.Replace("{", "").Replace("}", "")
                        Else
                            If CalStr.Contains("{") AndAlso CalStr.Contains("}") Then CalStr = GenStrings.Extract(CalStr, "{", "}")
                        End If
                    End If
                End If
            ' A positive LinBrk puts each call on its own line after that many <br> breaks;
            ' otherwise calls are joined by a single space.
            If VarDic("LinBrk") > 0 Then
                For BrkIdx As Short = 1 To CShort(VarDic("LinBrk"))
                    LegStr &= "<br>"
                Next
                LegStr &= CalStr
            Else
                LegStr = LegStr & " " & CalStr
            End If
        Next
        If PriBnd Then
            ' RawOpt 1 copies the records to the clipboard, and 2 writes them beside the drawing
            ' with the .RW5 extension, replacing any existing file; other values skip export.
            Select Case VarDic("RawOpt")
                Case 1
                    RawStr &= vbCrLf
                    My.Computer.Clipboard.SetText(RawStr)
                Case 2
                    Dim RawPth As String = System.IO.Path.ChangeExtension(SupExtEditor.DwgFull(SupExtEditor.ActEdt()), ".RW5")
                    Using RawWrt As New System.IO.StreamWriter(RawPth, False, Encoding.Default)
                        RawWrt.WriteLine(RawStr)
                        RawWrt.Close()
                    End Using
            End Select
            ' Closure compares the dead-reckoned end CurPnt with BegPnt: northing and easting
            ' differences, the azimuth and distance back to the start, the total run and the
            ' precision ratio.
            If PrcClo Then
                Dim CloVal As New List(Of String)
                CloVal.Add(Math.Abs(CurPnt.Y - BegPnt.Y).ToString("0.000000"))
                CloVal.Add(Math.Abs(CurPnt.X - BegPnt.X).ToString("0.000000"))
                CloVal.Add(GenFormat.FmtDmsAng(SupExtMath.Azimuth(CurPnt, BegPnt), CInt(VarDic("PrcAng"))))
                Dim CloDis As Double = SupExtMath.Distance(CurPnt, BegPnt, False)
                CloVal.Add(CloDis.ToString("0.000000"))
                CloVal.Add(TotDis.ToString("0.000"))
                ' Precision is the total distance over the misclosure, so 1000 over 0.01 gives
                ' 1/100000. No misclosure gives 1/Infinity, and ratios above one million are
                ' capped.
                Dim CloPrc As String = "1/Infinity"
                If CloDis > 0 Then
                    Dim PrcRat As Double = TotDis / CloDis
                    If PrcRat > 1000000.0 Then
                        CloPrc = "1/1000000+"
                    Else
                        CloPrc = "1/" & PrcRat.ToString("0")
                    End If
                End If
                CloVal.Add(CloPrc)
                ClosureFill(CloVal)
                CloLyo.ResumeLayout()
            End If
        End If
        ' Parcel name and description placeholders are filled once over the whole text, so they
        ' may appear in any template.
        LegStr = LegStr.Replace("[ParName]", ParNam)
        LegStr = LegStr.Replace("[ParDesc]", ParDes)
        LegStr = LegStr.Replace("&nbsp;", " ")
        ' One pass collapses pairs only, so three spaces become two.
        LegStr = LegStr.Replace("  ", " ")
        ChrLst1 = GenStrings.CharList(LegStr, True)
        ' A positive DesCas applies that case method to the whole description, after the point
        ' descriptions were already cased individually.
        If VarDic("DesCas") > 0 Then LegStr = GenStrings.ToCase(LegStr, CType(VarDic("DesCas"), GenStrings.CaseMethod))
        ChrLst2 = GenStrings.CharList(LegStr, True)
        ' The closure panel is usable only when closure was requested, and DoEvents lets the form
        ' repaint before returning.
        CloLyo.Enabled = PrcClo
        GenSystem.DoEvents()
        Return LegStr
    End Function

End Class
