Imports System.Globalization

Namespace DotNetSupp

    ''' <summary>Date and time helpers.</summary>
    Public Module GenDateTime

        ''' <summary>A sortable key of the date and time, "yyyyMMddHHmmssfff" (now when no date is given).</summary>
        Public Function DateTimeKey(Optional ByVal DatTim As Object = Nothing) As String
            Dim UseDat As Date = If(DatTim Is Nothing OrElse Not TypeOf DatTim Is Date, Date.Now, CDate(DatTim))
            Return UseDat.ToString("yyyyMMddHHmmssfff", CultureInfo.InvariantCulture)
        End Function

        ''' <summary>The date a text holds, or DBNull when it holds none (the result goes into a DataRow).</summary>
        Public Function DateFromString(ByVal DatStr As String) As Object
            Dim Res As Date = GenStrings.ToDate(DatStr)
            If Res = Date.MinValue Then Return DBNull.Value
            Return Res
        End Function

        ''' <summary>A Julian day number (days since noon 1 Jan 4713 BC) as a date and time.</summary>
        Public Function JulianToDateTime(ByVal JulDay As Double) As Date
            Dim OaDate As Double = JulDay - 2415018.5
            If OaDate < -657434.0 OrElse OaDate > 2958465.0 Then Return Date.MinValue
            Return Date.FromOADate(OaDate)
        End Function

    End Module

    ''' <summary>Boolean helpers.</summary>
    Public Module GenBoolean

        ''' <summary>A pair of flags with settable items (e.g. import / export allowed).</summary>
        Public Class BooleanPair
            Public Property Item1 As Boolean
            Public Property Item2 As Boolean
            Public Sub New()
            End Sub
            Public Sub New(ByVal Val1 As Boolean, ByVal Val2 As Boolean)
                Item1 = Val1 : Item2 = Val2
            End Sub
        End Class

        Public Function AllTrue(ByVal Lst As List(Of Boolean)) As Boolean
            Return Lst IsNot Nothing AndAlso Lst.All(Function(b) b)
        End Function

        Public Function AllFalse(ByVal Lst As List(Of Boolean)) As Boolean
            Return Lst IsNot Nothing AndAlso Lst.All(Function(b) Not b)
        End Function

        ''' <summary>1 for True, 0 for False.</summary>
        Public Function ToByte(ByVal Val As Boolean) As Byte
            Return If(Val, CByte(1), CByte(0))
        End Function

        ''' <summary>The part of a "TrueText/FalseText" pair that matches the value ("On/Off" gives "On" or "Off").</summary>
        Public Function ToString(ByVal Val As Boolean, ByVal Texts As String) As String
            Dim Parts() As String = If(Texts, "True/False").Split("/"c)
            If Parts.Length < 2 Then Return If(Val, Parts(0), "")
            Return If(Val, Parts(0), Parts(1))
        End Function

    End Module

    ''' <summary>Colour helpers: brightness, web/KML colour texts, packed RGB values.</summary>
    Public Module GenColor

        ''' <summary>A pair of colours (e.g. line and fill) with settable items.</summary>
        Public Class ColorPair
            Public Property Item1 As Color
            Public Property Item2 As Color
            Public Sub New()
            End Sub
            Public Sub New(ByVal Val1 As Color, ByVal Val2 As Color)
                Item1 = Val1 : Item2 = Val2
            End Sub
        End Class

        Private Function Clamp(ByVal Val As Double) As Integer
            Return CInt(Math.Max(0, Math.Min(255, Math.Round(Val))))
        End Function

        ''' <summary>Red, green and blue multiplied by Factor (1 = unchanged, below 1 darker, above 1 lighter), alpha kept.</summary>
        Public Function Adjust(ByVal Col As Color, ByVal Factor As Single) As Color
            Return Color.FromArgb(Col.A, Clamp(Col.R * Factor), Clamp(Col.G * Factor), Clamp(Col.B * Factor))
        End Function

        Public Function IsBlack(ByVal Col As Color) As Boolean
            Return Col.R = 0 AndAlso Col.G = 0 AndAlso Col.B = 0
        End Function

        Public Function IsWhite(ByVal Col As Color) As Boolean
            Return Col.R = 255 AndAlso Col.G = 255 AndAlso Col.B = 255
        End Function

        ''' <summary>"RRGGBB" in hex.</summary>
        Public Function ToHexSix(ByVal Col As Color) As String
            Return Col.R.ToString("X2") & Col.G.ToString("X2") & Col.B.ToString("X2")
        End Function

        ''' <summary>"#RRGGBB", the HTML form.</summary>
        Public Function ToHtmlRGB(ByVal Col As Color) As String
            Return "#" & ToHexSix(Col)
        End Function

        ''' <summary>"rgb(r,g,b)", the script/CSS form.</summary>
        Public Function ToJavaRGB(ByVal Col As Color) As String
            Return "rgb(" & Col.R & "," & Col.G & "," & Col.B & ")"
        End Function

        ''' <summary>"aabbggrr" in lower-case hex, the KML colour form.</summary>
        Public Function ToEarthABGR(ByVal Col As Color) As String
            Return (Col.A.ToString("x2") & Col.B.ToString("x2") & Col.G.ToString("x2") & Col.R.ToString("x2"))
        End Function

        ''' <summary>The host's packed entity colour (0x00RRGGBB) as a packed RGB value (the low 24 bits).</summary>
        Public Function ECL2RGB(ByVal EntCol As Integer) As Long
            Return CLng(EntCol) And &HFFFFFFL
        End Function

        ''' <summary>The colour number of a MapInfo-style "width,pattern,colour" text: its last value (0 when none).</summary>
        Public Function STR2RGB(ByVal Str As String) As Long
            If String.IsNullOrWhiteSpace(Str) Then Return 0
            Dim Parts() As String = Str.Split(","c)
            Return CLng(GenStrings.ToDouble(Parts(Parts.Length - 1)))
        End Function

    End Module

End Namespace
