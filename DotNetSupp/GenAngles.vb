Imports System.Globalization

Namespace DotNetSupp

    ''' <summary>
    ''' Angle maths. Azimuths are in degrees, clockwise from north; math angles are in radians, counter-clockwise
    ''' from east (the host's rotation).
    ''' </summary>
    Public Module GenMath

        Public Function Deg2Rad(ByVal Deg As Double) As Double
            Return Deg * Math.PI / 180.0
        End Function

        ''' <summary>Azimuth in degrees to math angle in radians, in [0, 2π).</summary>
        Public Function Azimuth2Math(ByVal Azi As Double) As Double
            Dim Ang As Double = Deg2Rad(90.0 - Azi)
            Ang = Ang Mod (2.0 * Math.PI)
            If Ang < 0 Then Ang += 2.0 * Math.PI
            Return Ang
        End Function

        ''' <summary>Math angle in radians to azimuth in degrees, in [0, 360).</summary>
        Public Function Math2Azimuth(ByVal Ang As Double) As Double
            Return AzimuthNormal(90.0 - Ang * 180.0 / Math.PI)
        End Function

        ''' <summary>The azimuth brought into [0, 360).</summary>
        Public Function AzimuthNormal(ByVal Azi As Double) As Double
            Dim Res As Double = Azi Mod 360.0
            If Res < 0 Then Res += 360.0
            If Res >= 360.0 Then Res -= 360.0
            Return Res
        End Function

        ''' <summary>The azimuth reckoned from south (the azimuth turned by 180), in [0, 360).</summary>
        Public Function AzimuthSouth(ByVal Azi As Double) As Double
            Return AzimuthNormal(Azi + 180.0)
        End Function

        ''' <summary>Arc cosine in radians, the argument clamped to [-1, 1].</summary>
        Public Function ArcCosine(ByVal Val As Double) As Double
            Return Math.Acos(Math.Max(-1.0, Math.Min(1.0, Val)))
        End Function

        ''' <summary>Arc sine in radians, the argument clamped to [-1, 1].</summary>
        Public Function ArcSin(ByVal Val As Double) As Double
            Return Math.Asin(Math.Max(-1.0, Math.Min(1.0, Val)))
        End Function

        ''' <summary>True when both values have the same sign (zero counts as its own sign).</summary>
        Public Function SignCompare(ByVal Val1 As Double, ByVal Val2 As Double) As Boolean
            Return Math.Sign(Val1) = Math.Sign(Val2)
        End Function

        ''' <summary>Num/Den close to Val (continued fractions, denominator at most 1,000,000).</summary>
        Public Sub RationalEstimate(ByVal Val As Double, ByRef Num As Integer, ByRef Den As Integer)
            Dim Sgn As Integer = If(Val < 0, -1, 1)
            Dim Rst As Double = Math.Abs(Val)
            Dim H0 As Long = 0, H1 As Long = 1, K0 As Long = 1, K1 As Long = 0
            For Stp As Integer = 1 To 40
                Dim Whl As Long = CLng(Math.Floor(Rst))
                Dim H2 As Long = Whl * H1 + H0, K2 As Long = Whl * K1 + K0
                If K2 > 1000000 OrElse H2 > Integer.MaxValue Then Exit For
                H0 = H1 : H1 = H2 : K0 = K1 : K1 = K2
                Dim Frc As Double = Rst - Whl
                If Frc < 0.000000000001 OrElse Math.Abs(Math.Abs(Val) - CDbl(H1) / K1) < 0.000000000001 Then Exit For
                Rst = 1.0 / Frc
            Next
            Num = CInt(H1) * Sgn
            Den = CInt(Math.Max(1, K1))
        End Sub

    End Module

    ''' <summary>
    ''' Angle text and byte-order conversion. DMS text is read as "DDD.MMSS" (the surveyor's compact form, e.g.
    ''' 45.3015 = 45°30'15") or as degrees, minutes and seconds separated by °, d, ', ", -, : or spaces.
    ''' </summary>
    Public Module GenConvert

        <System.Runtime.CompilerServices.Extension()>
        Public Function Rad2Deg(ByVal Rad As Double) As Double
            Return Rad * 180.0 / Math.PI
        End Function

        ''' <summary>DMS text to decimal degrees (0 when it holds no number).</summary>
        Public Function Dms2DD(ByVal DmsStr As String) As Double
            If DmsStr Is Nothing Then Return 0.0
            Dim Txt As String = DmsStr.Trim
            If Txt.Length = 0 Then Return 0.0
            Dim Neg As Boolean = Txt.StartsWith("-")
            If Neg Then Txt = Txt.Substring(1).Trim
            Dim Res As Double
            Dim Sep() As Char = {"°"c, "d"c, "D"c, "'"c, """"c, "-"c, ":"c, " "c, "º"c, "′"c, "″"c}
            If Txt.IndexOfAny(Sep) >= 0 Then
                Dim Parts() As String = Txt.Split(Sep, StringSplitOptions.RemoveEmptyEntries)
                Dim Fac As Double = 1.0
                For Each Prt As String In Parts.Take(3)
                    Res += GenStrings.ToDouble(Prt) * Fac
                    Fac /= 60.0
                Next
            Else
                Dim Val As Double = GenStrings.ToDouble(Txt)
                Dim Deg As Double = Math.Truncate(Val)
                Dim MmSs As Double = Math.Round((Val - Deg) * 100.0, 10)
                Dim Mnt As Double = Math.Truncate(MmSs)
                Dim Sec As Double = Math.Round((MmSs - Mnt) * 100.0, 8)
                Res = Deg + Mnt / 60.0 + Sec / 3600.0
            End If
            Return If(Neg, -Res, Res)
        End Function

        ''' <summary>Decimal degrees to "D°MM'SS.s"" with SecDec decimals of seconds (signed).</summary>
        Public Function Dd2Dms(ByVal DecDeg As Double, ByVal SecDec As Integer) As String
            SecDec = Math.Max(0, Math.Min(10, SecDec))
            Dim Neg As Boolean = DecDeg < 0
            Dim TotSec As Double = Math.Round(Math.Abs(DecDeg) * 3600.0, SecDec, MidpointRounding.AwayFromZero)
            Dim Deg As Long = CLng(Math.Floor(TotSec / 3600.0))
            Dim Mnt As Long = CLng(Math.Floor((TotSec - Deg * 3600.0) / 60.0))
            Dim Sec As Double = TotSec - Deg * 3600.0 - Mnt * 60.0
            If Sec < 0 Then Sec = 0
            Dim SecFmt As String = "00" & If(SecDec > 0, "." & New String("0"c, SecDec), "")
            Return If(Neg AndAlso TotSec > 0, "-", "") & Deg.ToString(CultureInfo.InvariantCulture) & "°" & Mnt.ToString("00", CultureInfo.InvariantCulture) & "'" & Sec.ToString(SecFmt, CultureInfo.InvariantCulture) & """"
        End Function

        ''' <summary>The same text as Dd2Dms (both names are called for decimal degrees).</summary>
        Public Function Dec2Dms(ByVal DecDeg As Double, ByVal SecDec As Integer) As String
            Return Dd2Dms(DecDeg, SecDec)
        End Function

        ''' <summary>Quadrant bearing angle to azimuth: NE = A, SE = 180 - A, SW = 180 + A, NW = 360 - A.</summary>
        Friend Function QuadAzimuth(ByVal Quad As Integer, ByVal Ang As Double) As Double
            Select Case Quad
                Case 2 : Return GenMath.AzimuthNormal(180.0 - Ang)
                Case 3 : Return GenMath.AzimuthNormal(180.0 + Ang)
                Case 4 : Return GenMath.AzimuthNormal(360.0 - Ang)
                Case Else : Return GenMath.AzimuthNormal(Ang)
            End Select
        End Function

        ''' <summary>A bearing text "N45°30'15""E" (or "N 45.3015 E", "S45-30-15W") to an azimuth in degrees.</summary>
        Public Function Brg2Az(ByVal BrgStr As String) As Double
            If BrgStr Is Nothing Then Return 0.0
            Dim Txt As String = BrgStr.Trim.ToUpperInvariant
            If Txt.Length < 2 Then Return Dms2DD(Txt)
            Dim NsC As Char = Txt(0), EwC As Char = Txt(Txt.Length - 1)
            If (NsC <> "N"c AndAlso NsC <> "S"c) OrElse (EwC <> "E"c AndAlso EwC <> "W"c) Then Return Dms2DD(Txt)
            Dim Ang As Double = Dms2DD(Txt.Substring(1, Txt.Length - 2).Trim)
            Dim Quad As Integer = If(NsC = "N"c, If(EwC = "E"c, 1, 4), If(EwC = "E"c, 2, 3))
            Return QuadAzimuth(Quad, Ang)
        End Function

        ''' <summary>A quadrant bearing "QDD.MMSS" (Q: 1 NE, 2 SE, 3 SW, 4 NW) to an azimuth in degrees.</summary>
        Public Function BrgQua2Az(ByVal BrgStr As String) As Double
            If BrgStr Is Nothing Then Return 0.0
            Dim Txt As String = BrgStr.Trim
            If Txt.Length = 0 Then Return 0.0
            If Char.IsLetter(Txt(0)) Then Return Brg2Az(Txt)
            Dim Quad As Integer = AscW(Txt(0)) - AscW("0"c)
            Return QuadAzimuth(Quad, Dms2DD(Txt.Substring(1)))
        End Function

#Region " BYTE ORDER "
        Public Function CInt16(ByVal Val As Integer) As Short
            Return CShort(Val)
        End Function

        Public Function CInt32(ByVal Val As Double) As Integer
            Return CInt(Val)
        End Function

        ''' <summary>The value with its bytes reversed (big-endian to little-endian and back).</summary>
        Public Function EndianInt32(ByVal Val As Integer) As Integer
            Dim Byt() As Byte = BitConverter.GetBytes(Val)
            Array.Reverse(Byt)
            Return BitConverter.ToInt32(Byt, 0)
        End Function

        Public Function EndianInt32(ByVal Val As Short) As Short
            Dim Byt() As Byte = BitConverter.GetBytes(Val)
            Array.Reverse(Byt)
            Return BitConverter.ToInt16(Byt, 0)
        End Function

        Public Function EndianInteger(ByVal Val As Double) As Integer
            Return EndianInt32(CInt(Val))
        End Function

        Public Function EndianDouble(ByVal Val As Double) As Double
            Dim Byt() As Byte = BitConverter.GetBytes(Val)
            Array.Reverse(Byt)
            Return BitConverter.ToDouble(Byt, 0)
        End Function

        Public Function EndianSingle(ByVal Val As Single) As Single
            Dim Byt() As Byte = BitConverter.GetBytes(Val)
            Array.Reverse(Byt)
            Return BitConverter.ToSingle(Byt, 0)
        End Function
#End Region

    End Module

    ''' <summary>Number and angle formatting for display.</summary>
    Public Module GenFormat

        ''' <summary>A .NET number format with Dec decimals, with thousands separators when Grouped ("#,##0.00" / "0.00").</summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Function FormatStr(ByVal Dec As Integer, ByVal Grouped As Boolean) As String
            Dim DecPrt As String = If(Dec > 0, "." & New String("0"c, Math.Min(Dec, 15)), "")
            Return If(Grouped, "#,##0", "0") & DecPrt
        End Function

        ''' <summary>Degrees as "D°MM'SS"" with SecDec decimals of seconds.</summary>
        Public Function FmtDmsAng(ByVal Deg As Double, ByVal SecDec As Integer) As String
            Return GenConvert.Dd2Dms(Deg, SecDec)
        End Function

        ''' <summary>
        ''' An azimuth in degrees as a bearing. Style 0: "N45°30'15""E"; style 1: the quadrant code form
        ''' "QDD.MMSS" of survey raw files (Q: 1 NE, 2 SE, 3 SW, 4 NW).
        ''' </summary>
        Public Function FmtBearing(ByVal Azi As Double, ByVal SecDec As Integer, ByVal Style As Integer) As String
            Dim Nrm As Double = GenMath.AzimuthNormal(Azi)
            Dim Quad As Integer, Ang As Double
            If Nrm <= 90.0 Then
                Quad = 1 : Ang = Nrm
            ElseIf Nrm <= 180.0 Then
                Quad = 2 : Ang = 180.0 - Nrm
            ElseIf Nrm <= 270.0 Then
                Quad = 3 : Ang = Nrm - 180.0
            Else
                Quad = 4 : Ang = 360.0 - Nrm
            End If
            If Style = 1 Then
                Dim Dms As String = GenConvert.Dd2Dms(Ang, SecDec)
                Dim Parts() As String = Dms.Split({"°"c, "'"c, """"c}, StringSplitOptions.RemoveEmptyEntries)
                Return Quad.ToString & Parts(0) & "." & Parts(1) & Parts(2).Replace(".", "")
            End If
            Dim NsTxt As String = If(Quad = 1 OrElse Quad = 4, "N", "S")
            Dim EwTxt As String = If(Quad = 1 OrElse Quad = 2, "E", "W")
            Return NsTxt & GenConvert.Dd2Dms(Ang, SecDec) & EwTxt
        End Function

        Public Function FmtLatitude(ByVal Lat As Double, ByVal SecDec As Integer) As String
            Return GenConvert.Dd2Dms(Math.Abs(Lat), SecDec) & If(Lat < 0, "S", "N")
        End Function

        Public Function FmtLongitude(ByVal Lng As Double, ByVal SecDec As Integer) As String
            Return GenConvert.Dd2Dms(Math.Abs(Lng), SecDec) & If(Lng < 0, "W", "E")
        End Function

        ''' <summary>A station as "12+34.56" (100 units a station) with Dec decimals.</summary>
        Public Function FmtStation(ByVal Sta As Double, ByVal Dec As Integer) As String
            Dim Neg As Boolean = Sta < 0
            Dim Val As Double = Math.Round(Math.Abs(Sta), Math.Max(0, Math.Min(Dec, 15)), MidpointRounding.AwayFromZero)
            Dim Hun As Double = Math.Floor(Val / 100.0)
            Dim Rst As Double = Val - Hun * 100.0
            Return If(Neg, "-", "") & Hun.ToString("0", CultureInfo.InvariantCulture) & "+" & Rst.ToString("00" & If(Dec > 0, "." & New String("0"c, Dec), ""), CultureInfo.InvariantCulture)
        End Function

        ''' <summary>The value with at most Sig significant digits (invariant culture).</summary>
        Public Function FormatSig(ByVal Val As Double, ByVal Sig As Integer) As String
            Return Val.ToString("G" & Math.Max(1, Math.Min(17, Sig)).ToString, CultureInfo.InvariantCulture)
        End Function

    End Module

End Namespace
