' Turns a string into AutoCAD polylines drawn with a built-in single-stroke vector font, so text
' becomes plain geometry instead of text entities. A module-level dictionary, filled once from
' GetFont, maps each character to its strokes. FontPaths walks the string and lays the strokes out
' left to right in font units. It then moves, scales, optionally spreads and rotates the resulting
' polylines around the base point. The font grid is 21 units tall, and every layout constant in
' FontPaths is derived from that height, so the dictionary data and those constants must agree.
#Region "Imports"
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
#End Region


Module SupExtVectFont


#Region "Variables"
    ''' <summary>
    ''' Built once, when the module is first used. GetFont returns an empty dictionary for any name
    ''' other than SR21, which would leave every non-space character skipped.
    ''' </summary>
    Private FntDic As Dictionary(Of String, String) = GetFont("SR21")
#End Region

#Region "Functions"
    ''' <summary>
    ''' OvrHgt is the final height of the 21-unit grid in drawing units. OvrWid is a target overall
    ''' width, where 0 leaves the width set by the height scale alone. RotAng is a rotation in
    ''' radians about the Z axis through BasPnt. AliPos picks which of nine reference points lands
    ''' on BasPnt: 1 to 3 top, 4 to 6 middle, 7 to 9 bottom, each row ordered left, centre, right.
    ''' </summary>
    Public Function FontPaths(ByVal DrwStr As String, ByVal BasPnt As Point3d, ByVal OvrHgt As Double, _
                              ByVal OvrWid As Double, ByVal RotAng As Double, Optional AliPos As Int32 = 1) _
                              As List(Of Polyline)
        ' Font units: glyphs are designed 21 high, a space advances 10.5, and each drawn glyph is
        ' followed by a 5.25 gap.
        Dim TexHgt As Double = 21 : Dim TexWid As Double = TexHgt * 0.5 : Dim TewSpa As Double = TexHgt * 0.25
        ' PnLt2d collects the points of the stroke being read. StrLen is the pen's x position for
        ' the next glyph, and StrWid is the rightmost x reached by any point, which the alignment
        ' uses as the text width.
        Dim PolLst As New List(Of Polyline) : Dim ChrLst As List(Of String) = DotNetSupp.GenStrings.CharList(DrwStr, False)
        Dim StrLen As Double = 0 : Dim StrWid As Double = 0 : Dim PnLt2d As New List(Of Point2d)
        For Each ChrStr As String In ChrLst
            ' Spaces are checked before the dictionary, so they always advance the pen by 10.5
            ' units without drawing.
            If ChrStr <> " " Then
                ' Characters without a dictionary entry produce nothing and do not move the pen,
                ' so they vanish without leaving a gap.
                If FntDic.ContainsKey(ChrStr) Then
                    Dim AcWLen As Double = 0
                    ' A definition is a list of space-separated tokens: each x,y pair is a vertex
                    ' in glyph coordinates, and a lone * closes the current stroke.
                    Dim ChrCmd As List(Of String) = New List(Of String)(FntDic(ChrStr).Split(CChar(" ")))
                    For Each ChrStp As String In ChrCmd
                        If ChrStp <> "*" Then

                            ' Only the first two comma parts are read, so a token with a trailing
                            ' comma still yields one point.
                            Dim ValStp As New List(Of String)(ChrStp.Split(CChar(",")))
                            Dim PosiX As Double = CDbl(ValStp(0))
                            Dim PosiY As Double = CDbl(ValStp(1))
                            ' Shifting x by StrLen places the glyph after the previous ones. y
                            ' stays in glyph units, so descenders remain below 0.
                            Dim TmpPnt As New Point2d(PosiX + StrLen, PosiY)
                            StrWid = Math.Max(StrWid, TmpPnt.X)
                            ' AcWLen becomes this glyph's advance width, its largest x. For
                            ' example, a glyph reaching x 16 moves the pen on by 16 + 5.25 =
                            ' 21.25.
                            AcWLen = Math.Max(AcWLen, PosiX)
                            PnLt2d.Add(TmpPnt)
                        Else
                            ' Each * turns the points gathered since the previous * into one open
                            ' polyline with straight segments and zero width, then empties the
                            ' list, so a glyph with two strokes yields two polylines. Points after
                            ' a glyph's last * would carry into the next glyph's first stroke, so
                            ' definitions end with *.
                            Dim TmpPol As New Polyline(PnLt2d.Count)
                            For VerCou As Int32 = 0 To PnLt2d.Count - 1
                                TmpPol.AddVertexAt(VerCou, PnLt2d(VerCou), 0, 0, 0)
                            Next VerCou
                            PolLst.Add(TmpPol) : PnLt2d.Clear()

                        End If
                    Next ChrStp
                    ' For glyphs 16 and then 14 wide, the second starts at 21.25 and StrWid ends
                    ' at 35.25. The trailing 5.25 gap is counted in StrLen but not in StrWid.
                    StrLen += AcWLen + TewSpa
                End If
            Else : StrLen += TexWid
            End If
        Next ChrStr
        ' Offsets are in font units and move the chosen reference point of the 0 to 21 box onto
        ' the origin: X shifts by 0, half or all of StrWid, and Y by the full height, half of it
        ' or nothing. Glyph parts outside 0 to 21, such as descenders, are not part of this box.
        Dim LinAliX As Double = 0 : Dim LinAliY As Double = 0
        Select Case AliPos
            Case 1 : LinAliY = -TexHgt
            Case 2 : LinAliX = -StrWid * 0.5 : LinAliY = -TexHgt
            Case 3 : LinAliX = -StrWid : LinAliY = -TexHgt
            Case 4 : LinAliY = -TexHgt * 0.5
            Case 5 : LinAliX = -StrWid * 0.5 : LinAliY = -TexHgt * 0.5
            Case 6 : LinAliX = -StrWid : LinAliY = -TexHgt * 0.5
            ' 7 is the bottom-left corner, the glyph origin itself. Any AliPos outside 1 to 9 also
            ' gets no offset and behaves the same way.
            Case 7 : 'NOP
            Case 8 : LinAliX = -StrWid * 0.5
            Case 9 : LinAliX = -StrWid
        End Select
        ' For example, OvrHgt 2.1 gives FinSca 0.1, so a 21-unit glyph comes out 2.1 high.
        Dim FinSca As Double = OvrHgt / TexHgt
        ' The displacement adds the base point to the alignment offset, so the reference point
        ' lands exactly on BasPnt. Scaling about BasPnt afterwards keeps it there while drawing
        ' everything else toward it. With AliPos 1, vertex (0,21) moves to BasPnt and stays there
        ' after scaling.
        Dim AliVec As New Vector3d(BasPnt.X + LinAliX, BasPnt.Y + LinAliY, BasPnt.Z)
        For Each TmpPol As Polyline In PolLst
            TmpPol.TransformBy(Matrix3d.Displacement(AliVec))
            TmpPol.TransformBy(Matrix3d.Scaling(FinSca, New Point3d(BasPnt.X, BasPnt.Y, BasPnt.Z)))
        Next TmpPol
        ' A nonzero OvrWid redistributes the polylines horizontally after scaling, so it is
        ' measured in drawing units.
        If OvrWid <> 0 Then
            ' The union is seeded with the first polyline's extents whenever at least one polyline
            ' exists.
            Dim TotExt As Extents3d = If(PolLst.Count > 0, PolLst(0).GeometricExtents, New Extents3d)
            For Each TmpPol As Polyline In PolLst : TotExt.AddExtents(TmpPol.GeometricExtents) : Next TmpPol
            Dim WidSca As Double = 1
            ' The width is zero when all strokes lie on one x, such as a single straight vertical
            ' glyph. The height-based ratio is used in that case.
            If SupExtExtents3d.Width(TotExt) > 0 Then
                WidSca = OvrWid / SupExtExtents3d.Width(TotExt)
            Else
                WidSca = OvrHgt / SupExtExtents3d.Height(TotExt)
            End If
            If WidSca <> 1 Then
                For Each TmpPol As Polyline In PolLst
                    ' Only positions change. Each polyline's left-edge distance from the overall
                    ' left edge is multiplied by WidSca, while the stroke keeps its shape and
                    ' size. With a total width of 10 and OvrWid 20, a stroke starting 4 from the
                    ' left edge moves 4 to the right, to 8.
                    Dim OldDis As Double = TmpPol.GeometricExtents.MinPoint.X - TotExt.MinPoint.X
                    Dim NewDis As Double = OldDis * WidSca
                    Dim CurVec As New Vector3d(NewDis - OldDis, 0, 0)
                    TmpPol.TransformBy(Matrix3d.Displacement(CurVec))
                Next TmpPol
            End If
        End If
        ' Rotation is done last, about the Z axis through BasPnt, so alignment, scaling and
        ' spreading are all worked out on horizontal text. RotAng is in radians, as
        ' Matrix3d.Rotation expects.
        If RotAng <> 0 Then
            Dim RotVec As New Vector3d(0, 0, 1)
            For Each TmpPol As Polyline In PolLst
                TmpPol.TransformBy(Matrix3d.Rotation(RotAng, RotVec, BasPnt))
            Next TmpPol
        End If
        ' The polylines are new objects that are not added to any database here, so the caller
        ' must append or dispose of them.
        Return PolLst
    End Function
    ''' <summary>
    ''' Each call builds a new dictionary, and an unknown name returns it empty. Keys are single
    ''' characters, and Dictionary.Add throws on a repeated key, which would make the module's field
    ''' initializer fail on first use.
    ''' </summary>
    Private Function GetFont(ByVal FntNam As String) As Dictionary(Of String, String)
        Dim FntDic As New Dictionary(Of String, String)
        Select Case FntNam
            Case "SR21"
                ' PLEASE BE CAREFUL IF YOU CHANGE THIS, EVERYTHING WILL CHANGE!
                FntDic.Add(Chr(CInt("34")), "0,21 0,14 * 8,21 8,14 *")
                ' All coordinates sit on a grid where 0 is the baseline and 21 the top of the box.
                ' Some glyphs reach 25 above or -7 below. Changing a glyph's largest x changes its
                ' advance width, since FontPaths derives the width from it.
                FntDic.Add((CChar("°")), "1,19 2,20 3,20 4,19 4,18 3,17 2,17 1,18 1,18 1,19 *")
                FntDic.Add(Chr(CInt("33")), "1,21 1,7 * 1,2 0,1 1,0 2,1 1,2 *")
                FntDic.Add(Chr(CInt("35")), "8,25 1,-7 * 14,25 7,-7 * 1,12 15,12 * 0,6 14,6 *")
                FntDic.Add(Chr(CInt("36")), "0,3 2,1 5,0 5,-4 5,0 5,25 5,0 9,0 9,-4 9,25 9,0 12,1 14,3 14,6 13,8 12,9 10,10 4,12 2,13 0,15 0,18 2,20 5,21 9,21 12,20 14,18 *")
                FntDic.Add(Chr(CInt("37")), "18,21 0,0 * 5,21 7,19 7,17 6,15 4,14 2,14 0,16 0,18 1,20 3,21 5,21 7,20 10,19 13,19 16,20 18,21 * 14,7 12,6 11,4 11,2 13,0 15,0 17,1 18,3 18,5 16,7 14,7 *")
                FntDic.Add(Chr(CInt("38")), "20,12 20,13 19,14 18,14 17,13 16,11 14,6 12,3 10,1 8,0 4,0 2,1 1,2 0,4 0,6 1,8 2,9 9,13 10,14 11,16 11,18 10,20 8,21 6,20 5,18 5,16 6,13 8,10 13,3 15,1 17,0 19,0 20,1 20,2 *")
                FntDic.Add(Chr(CInt("39")), "0,21 0,14 *")
                FntDic.Add(Chr(CInt("40")), "7,25 5,23 3,20 1,16 0,11 0,7 1,2 3,-2 5,-5 7,-7 *")
                FntDic.Add(Chr(CInt("41")), "0,25 2,23 4,20 6,16 7,11 7,7 6,2 4,-2 2,-5 0,-7 *")
                FntDic.Add(Chr(CInt("42")), "5,15 5,3 * 0,12 10,6 * 10,12 0,6 *")
                FntDic.Add(Chr(CInt("43")), "9,18 9,0 * 0,9 18,9 *")
                FntDic.Add(Chr(CInt("44")), "2,1 1,0 0,1 1,2 2,1 2,-1 1,-3 0,-4 *")
                FntDic.Add(Chr(CInt("45")), "0,9 18,9 *")
                FntDic.Add(Chr(CInt("46")), "1,2 0,1 1,0 2,1 1,2 *")
                FntDic.Add(Chr(CInt("47")), "18,25 0,-7 *")
                FntDic.Add(Chr(CInt("48")), "6,21 3,20 1,17 0,12 0,9 1,4 3,1 6,0 8,0 11,1 13,4 14,9 14,12 13,17 11,20 8,21 6,21 *")
                FntDic.Add(Chr(CInt("49")), "0,17 2,18 5,21 5,0 *")
                FntDic.Add(Chr(CInt("50")), "1,16 1,17 2,19 3,20 5,21 9,21 11,20 12,19 13,17 13,15 12,13 10,10 0,0 14,0 *")
                FntDic.Add(Chr(CInt("51")), "2,21 13,21 7,13 10,13 12,12 13,11 14,8 14,6 13,3 11,1 8,0 5,0 2,1 1,2 0,4 *")
                FntDic.Add(Chr(CInt("52")), "10,0 10,21 0,7 15,7 *")
                FntDic.Add(Chr(CInt("53")), "12,21 2,21 1,12 2,13 5,14 8,14 11,13 13,11 14,8 14,6 13,3 11,1 8,0 5,0 2,1 1,2 0,4 *")
                FntDic.Add(Chr(CInt("54")), "12,18 11,20 8,21 6,21 3,20 1,17 0,12 0,7 1,3 3,1 6,0 7,0 10,1 12,3 13,6 13,7 12,10 10,12 7,13 6,13 3,12 1,10 0,7 *")
                FntDic.Add(Chr(CInt("55")), "0,21 14,21 4,0 *")
                FntDic.Add(Chr(CInt("56")), "5,21 2,20 1,18 1,16 2,14 4,13 8,12 11,11 13,9 14,7 14,4 13,2 12,1 9,0 5,0 2,1 1,2 0,4 0,7 1,9 3,11 6,12 10,13 12,14 13,16 13,18 12,20 9,21 5,21 *")
                FntDic.Add(Chr(CInt("57")), "13,14 12,11 10,9 7,8 6,8 3,9 1,11 0,14 0,15 1,18 3,20 6,21 7,21 10,20 12,18 13,14 13,9 12,4 10,1 7,0 5,0 2,1 1,3 *")
                FntDic.Add((CChar(":")), "1,14 0,13 1,12 2,13 1,14 * 1,2 0,1 1,0 2,1 1,2 *")
                FntDic.Add((CChar(";")), "1,14 0,13 1,12 2,13 1,14 * 2,1 1,0 0,1 1,2 2,1 2,-1 1,-3 0,-4 *")
                FntDic.Add((CChar("<")), "16,18 0,9 16,0 *")
                FntDic.Add(Chr(CInt("61")), "0,12 18,12 * 0,6 18,6 *")
                FntDic.Add((CChar(">")), "0,18 16,9 0,0 *")
                FntDic.Add(Chr(CInt("63")), "0,16 0,17 1,19 2,20 4,21 8,21 10,20 11,19 12,17 12,15 11,13 10,12 6,10 6,7 * 6,2 5,1 6,0 7,1 6,2 *")
                FntDic.Add((CChar("@")), "14,8 13,6 11,5 8,5 6,6 5,8 5,11 6,14 7,15 9,16 12,16 14,15 15,13 15,10 14,8 14,6 16,5 18,5 20,7 21,10 21,12 20,15 19,17 17,19 15,20 12,21 9,21 6,20 4,19 2,17 1,15 0,12 0,9 1,6 2,4 4,2 6,1 9,0 12,0 15,1 17,2 18,3 *")
                FntDic.Add(Chr(CInt("65")), "0,0 8,21 16,0 * 3,7 13,7 *")
                ' Some tokens here carry trailing commas. FontPaths reads only the first two comma
                ' parts, so they still parse as ordinary points.
                FntDic.Add((CChar("Ã")), "0,0 8,17 16,0 * 4,8 12,8 * 3,19 5,21, 7,21, 9,19 11,19 13,21 *")
                FntDic.Add(Chr(CInt("66")), "0,0 0,21 9,21 12,20 13,19 14,17 14,15 13,13 12,12 9,11 12,10 13,9 14,7 14,4 13,2 12,1 9,0 0,0 * 0,11 9,11 *")
                FntDic.Add(Chr(CInt("67")), "15,16 14,18 12,20 10,21 6,21 4,20 2,18 1,16 0,13 0,8 1,5 2,3 4,1 6,0 10,0 12,1 14,3 15,5 *")
                FntDic.Add(Chr(CInt("68")), "0,0 0,21 7,21 10,20 12,18 13,16 14,13 14,8 13,5 12,3 10,1 7,0 0,0 *")
                FntDic.Add(Chr(CInt("69")), "13,0 0,0 0,21 13,21 * 0,11 8,11 *")
                FntDic.Add(Chr(CInt("70")), "0,0 0,21 13,21 * 0,11 8,11 *")
                FntDic.Add(Chr(CInt("71")), "15,16 14,18 12,20 10,21 6,21 4,20 2,18 1,16 0,13 0,8 1,5 2,3 4,1 6,0 10,0 12,1 14,3 15,5 15,9 10,9 *")
                FntDic.Add(Chr(CInt("72")), "0,21 0,0 * 14,21 14,0 * 0,11 14,11 *")
                FntDic.Add(Chr(CInt("73")), "0,21 0,0 *")
                FntDic.Add(Chr(CInt("74")), "10,21 10,5 9,2 8,1 6,0 4,0 2,1 1,2 0,5 0,7 *")
                FntDic.Add(Chr(CInt("75")), "0,0 0,21 * 0,7 14,21 * 5,12 14,0 *")
                FntDic.Add(Chr(CInt("76")), "0,21 0,0 12,0 *")
                FntDic.Add(Chr(CInt("77")), "0,0 0,21 8,0 16,21 16,0 *")
                FntDic.Add(Chr(CInt("78")), "0,0 0,21 14,0 14,21 *")
                FntDic.Add(Chr(CInt("79")), "6,21 4,20 2,18 1,16 0,13 0,8 1,5 2,3 4,1 6,0 10,0 12,1 14,3 15,5 16,8 16,13 15,16 14,18 12,20 10,21 6,21 *")
                FntDic.Add(Chr(CInt("80")), "0,0 0,21 9,21 12,20 13,19 14,17 14,14 13,12 12,11 9,10 0,10 *")
                FntDic.Add(Chr(CInt("81")), "6,21 4,20 2,18 1,16 0,13 0,8 1,5 2,3 4,1 6,0 10,0 12,1 14,3 15,5 16,8 16,13 15,16 14,18 12,20 10,21 6,21 * 9,4 15,-2 *")
                FntDic.Add(Chr(CInt("82")), "0,0 0,21 9,21 12,20 13,19 14,17 14,15 13,13 12,12 9,11 0,11 * 7,11 14,0 *")
                FntDic.Add(Chr(CInt("83")), "14,18 12,20 9,21 5,21 2,20 0,18 0,16 1,14 2,13 4,12 10,10 12,9 13,8 14,6 14,3 12,1 9,0 5,0 2,1 0,3 *")
                FntDic.Add(Chr(CInt("84")), "7,21 7,0 * 0,21 14,21 *")
                FntDic.Add(Chr(CInt("85")), "0,21 0,6 1,3 3,1 6,0 8,0 11,1 13,3 14,6 14,21 *")
                FntDic.Add(Chr(CInt("86")), "0,21 8,0 16,21 *")
                FntDic.Add(Chr(CInt("87")), "0,21 5,0 10,21 15,0 20,21 *")
                FntDic.Add(Chr(CInt("88")), "0,21 14,0 * 14,21 0,0 *")
                FntDic.Add(Chr(CInt("89")), "0,21 8,11 8,0 * 16,21 8,11 *")
                FntDic.Add(Chr(CInt("90")), "0,21 14,21 0,0 14,0 *")
                FntDic.Add(Chr(CInt("91")), "7,25 0,25 0,-7 7,-7 *")
                FntDic.Add(Chr(CInt("92")), "0,23 18,3 *")
                FntDic.Add(Chr(CInt("93")), "0,25 7,25 7,-7 0,-7 *")
                FntDic.Add(Chr(CInt("94")), "0,10 7,21 14,10 *")
                FntDic.Add(Chr(CInt("95")), "0,-2 21,-2 *")
                FntDic.Add(Chr(CInt("96")), "0,6 0,8 1,11 3,12 5,12 7,11 11,8 13,7 15,7 17,8 18,10 * 0,8 1,10 3,11 5,11 7,10 11,7 13,6 15,6 17,7 18,10 18,12 *")
                FntDic.Add(Chr(CInt("97")), "12,11 10,13 8,14 5,14 3,13 1,11 0,8 0,6 1,3 3,1 5,0 8,0 10,1 12,3 12,14 12,0 *")
                FntDic.Add(Chr(CInt("98")), "0,21 0,0 * 0,11 2,13 4,14 7,14 9,13 11,11 12,8 12,6 11,3 9,1 7,0 4,0 2,1 0,3 *")
                FntDic.Add(Chr(CInt("99")), "12,11 10,13 8,14 5,14 3,13 1,11 0,8 0,6 1,3 3,1 5,0 8,0 10,1 12,3 *")
                FntDic.Add(Chr(CInt("100")), "12,11 10,13 8,14 5,14 3,13 1,11 0,8 0,6 1,3 3,1 5,0 8,0 10,1 12,3 12,21 12,0 *")
                FntDic.Add(Chr(CInt("101")), "0,8 12,8 12,10 11,12 10,13 8,14 5,14 3,13 1,11 0,8 0,6 1,3 3,1 5,0 8,0 10,1 12,3 *")
                FntDic.Add(Chr(CInt("102")), "8,21 6,21 4,20 3,17 3,0 * 0,14 7,14 *")
                FntDic.Add(Chr(CInt("103")), "12,14 12,-2 11,-5 10,-6 8,-7 5,-7 3,-6 * 12,11 10,13 8,14 5,14 3,13 1,11 0,8 0,6 1,3 3,1 5,0 8,0 10,1 12,3 *")
                FntDic.Add(Chr(CInt("104")), "0,21 0,0 * 0,10 3,13 5,14 8,14 10,13 11,10 11,0 *")
                FntDic.Add(Chr(CInt("105")), "0,21 1,20 2,21 1,22 0,21 * 1,14 1,0 *")
                FntDic.Add(Chr(CInt("106")), "4,21 5,20 6,21 5,22 4,21 * 5,14 5,-3 4,-6 2,-7 0,-7 *")
                FntDic.Add(Chr(CInt("107")), "0,21 0,0 * 10,14 0,4 * 4,8 11,0 *")
                FntDic.Add(Chr(CInt("108")), "0,21 0,0 *")
                FntDic.Add(Chr(CInt("109")), "0,14 0,0 * 0,10 3,13 5,14 8,14 10,13 11,10 11,0 * 11,10 14,13 16,14 19,14 21,13 22,10 22,0 *")
                FntDic.Add(Chr(CInt("110")), "0,14 0,0 * 0,10 3,13 5,14 8,14 10,13 11,10 11,0 *")
                FntDic.Add(Chr(CInt("111")), "5,14 3,13 1,11 0,8 0,6 1,3 3,1 5,0 8,0 10,1 12,3 13,6 13,8 12,11 10,13 8,14 5,14 *")
                FntDic.Add(Chr(CInt("112")), "0,14 0,-7 * 0,11 2,13 4,14 7,14 9,13 11,11 12,8 12,6 11,3 9,1 7,0 4,0 2,1 0,3 *")
                FntDic.Add(Chr(CInt("113")), "12,14 12,-7 * 12,11 10,13 8,14 5,14 3,13 1,11 0,8 0,6 1,3 3,1 5,0 8,0 10,1 12,3 *")
                FntDic.Add(Chr(CInt("114")), "0,14 0,0 * 0,8 1,11 3,13 5,14 8,14 *")
                FntDic.Add(Chr(CInt("115")), "11,11 10,13 7,14 4,14 1,13 0,11 1,9 3,8 8,7 10,6 11,4 11,3 10,1 7,0 4,0 1,1 0,3 *")
                FntDic.Add(Chr(CInt("116")), "3,21 3,4 4,1 6,0 8,0 * 0,14 7,14 *")
                FntDic.Add(Chr(CInt("117")), "0,14 0,4 1,1 3,0 6,0 8,1 11,4 * 11,14 11,0 *")
                FntDic.Add(Chr(CInt("118")), "0,14 6,0 * 12,14 6,0 *")
                FntDic.Add(Chr(CInt("119")), "0,14 4,0 * 8,14 4,0 * 8,14 12,0 * 16,14 12,0 *")
                FntDic.Add(Chr(CInt("120")), "0,14 11,0 * 11,14 0,0 *")
                FntDic.Add(Chr(CInt("121")), "1,14 7,0 * 13,14 7,0 5,-4 3,-6 1,-7 0,-7 *")
                FntDic.Add(Chr(CInt("122")), "11,14 0,0 * 0,14 11,14 * 0,0 11,0 *")
                FntDic.Add(Chr(CInt("123")), "3,24 2,22 2,20 3,18 4,17 5,15 5,13 4,11 0,9 4,7 5,5 5,3 4,1 3,0 2,-2 2,-4 3,-6 *")
                FntDic.Add(Chr(CInt("124")), "0,25 0,-7 *")
                FntDic.Add(Chr(CInt("125")), "2,24 3,22 3,20 2,18 1,17 0,15 0,13 1,11 5,9 1,7 0,5 0,3 1,1 2,0 3,-2 3,-4 2,-6 *")
                FntDic.Add(Chr(CInt("126")), "0,6 0,8 1,11 3,12 5,12 7,11 11,8 13,7 15,7 17,8 18,10 * 0,8 1,10 3,11 5,11 7,10 11,7 13,6 15,6 17,7 18,10 18,12 *")
                FntDic.Add((CChar("ø")), "0,-2 21,-2 *")
        End Select
        Return FntDic
    End Function

#End Region

End Module
