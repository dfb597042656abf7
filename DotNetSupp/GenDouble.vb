Imports System.Runtime.CompilerServices

Namespace DotNetSupp

    ''' <summary>
    ''' Double helpers: arithmetic the callers spell out, rounding, tolerance tests, list statistics, degree/radian
    ''' conversion. The Integer form of Between lives here too (GenInteger is a class, extensions need a Module).
    ''' </summary>
    Public Module GenDouble

        ''' <summary>A pair of doubles with settable items.</summary>
        Public Class DoublePair
            Public Property Item1 As Double
            Public Property Item2 As Double
            Public Sub New()
            End Sub
            Public Sub New(ByVal Val1 As Double, ByVal Val2 As Double)
                Item1 = Val1 : Item2 = Val2
            End Sub
        End Class

#Region " ARITHMETIC "
        Public Function Add(ByVal Val1 As Double, ByVal Val2 As Double) As Double
            Return Val1 + Val2
        End Function

        Public Function Subtract(ByVal Val1 As Double, ByVal Val2 As Double) As Double
            Return Val1 - Val2
        End Function

        <Extension>
        Public Function MultiplyBy(ByVal Val1 As Double, ByVal Val2 As Double) As Double
            Return Val1 * Val2
        End Function

        ''' <summary>Val1 / Val2, and 0 when Val2 is 0 (callers divide by counts and lengths that may be 0).</summary>
        Public Function DivideBy(ByVal Val1 As Double, ByVal Val2 As Double) As Double
            If Val2 = 0.0 Then Return 0.0
            Return Val1 / Val2
        End Function

        ''' <summary>The sign flipped (a bulge or grade run the other way).</summary>
        <Extension>
        Public Function Inverted(ByVal Val As Double) As Double
            Return -Val
        End Function

        ''' <summary>Always negative (or zero): -|Val|.</summary>
        Public Function Negative(ByVal Val As Double) As Double
            Return -Math.Abs(Val)
        End Function

        ''' <summary>The remainder of Val / Div (0.0 for a whole number when Div is 1).</summary>
        Public Function Remainder(ByVal Val As Double, ByVal Div As Double) As Double
            If Div = 0.0 Then Return 0.0
            Return Val - Div * Math.Floor(Val / Div)
        End Function

        ''' <summary>The difference of Val from Ref in percent of Ref.</summary>
        Public Function Variance(ByVal Val As Double, ByVal Ref As Double) As Double
            If Ref = 0.0 Then Return 0.0
            Return (Val - Ref) / Ref * 100.0
        End Function

        ''' <summary>-1, 0 or 1 as Val1 is less than, equal to or greater than Val2.</summary>
        Public Function Compare(ByVal Val1 As Double, ByVal Val2 As Double) As Integer
            Return Val1.CompareTo(Val2)
        End Function

        ''' <summary>Truncated toward zero.</summary>
        Public Function ToInteger(ByVal Val As Double) As Integer
            Return CInt(Math.Truncate(Val))
        End Function
#End Region

#Region " ROUNDING AND TESTS "
        ''' <summary>Rounded to Dec decimals (away from zero at .5).</summary>
        <Extension>
        Public Function RoundTo(ByVal Val As Double, ByVal Dec As Integer) As Double
            Return Math.Round(Val, Math.Max(0, Math.Min(15, Dec)), MidpointRounding.AwayFromZero)
        End Function

        ''' <summary>
        ''' To a multiple of |Inc|: a positive Inc rounds up, a negative one down (an extent's minimum is rounded
        ''' with -Inc, its maximum with +Inc).
        ''' </summary>
        Public Function RoundBy(ByVal Val As Double, ByVal Inc As Double) As Double
            If Inc = 0.0 Then Return Val
            Dim Stp As Double = Math.Abs(Inc)
            Dim Qot As Double = Math.Round(Val / Stp, 9)
            If Inc > 0 Then Return Math.Ceiling(Qot) * Stp
            Return Math.Floor(Qot) * Stp
        End Function

        <Extension>
        Public Function FuzzEqual(ByVal Val1 As Double, ByVal Val2 As Double, ByVal Tol As Double) As Boolean
            Return Math.Abs(Val1 - Val2) <= Math.Abs(Tol)
        End Function

        ''' <summary>Val within [Lo, Hi] (either order).</summary>
        <Extension>
        Public Function Between(ByVal Val As Double, ByVal Lo As Double, ByVal Hi As Double) As Boolean
            Return Val >= Math.Min(Lo, Hi) AndAlso Val <= Math.Max(Lo, Hi)
        End Function

        <Extension>
        Public Function Between(ByVal Val As Integer, ByVal Lo As Integer, ByVal Hi As Integer) As Boolean
            Return Val >= Math.Min(Lo, Hi) AndAlso Val <= Math.Max(Lo, Hi)
        End Function
#End Region

#Region " ANGLES "
        Public Function ToDegrees(ByVal Rad As Double) As Double
            Return Rad * 180.0 / Math.PI
        End Function

        Public Function ToRadians(ByVal Deg As Double) As Double
            Return Deg * Math.PI / 180.0
        End Function
#End Region

#Region " LISTS "
        Private Function Safe(ByVal Lst As List(Of Double)) As List(Of Double)
            Return If(Lst, New List(Of Double))
        End Function

        <Extension>
        Public Function Minimum(ByVal Lst As List(Of Double)) As Double
            If Safe(Lst).Count = 0 Then Return 0.0
            Return Lst.Min
        End Function

        <Extension>
        Public Function Maximum(ByVal Lst As List(Of Double)) As Double
            If Safe(Lst).Count = 0 Then Return 0.0
            Return Lst.Max
        End Function

        ''' <summary>The mean; with a second list, the mean of Lst weighted by Wgt.</summary>
        <Extension>
        Public Function Average(ByVal Lst As List(Of Double), Optional ByVal Wgt As List(Of Double) = Nothing) As Double
            If Safe(Lst).Count = 0 Then Return 0.0
            If Wgt Is Nothing OrElse Wgt.Count <> Lst.Count Then Return Enumerable.Average(Lst)
            Dim SumWgt As Double = Wgt.Sum
            If SumWgt = 0.0 Then Return Enumerable.Average(Lst)
            Dim SumVal As Double = 0.0
            For Idx As Integer = 0 To Lst.Count - 1
                SumVal += Lst(Idx) * Wgt(Idx)
            Next
            Return SumVal / SumWgt
        End Function

        <Extension>
        Public Function Median(ByVal Lst As List(Of Double)) As Double
            If Safe(Lst).Count = 0 Then Return 0.0
            Dim Srt As List(Of Double) = Lst.OrderBy(Function(d) d).ToList
            Dim Mid As Integer = Srt.Count \ 2
            If Srt.Count Mod 2 = 1 Then Return Srt(Mid)
            Return (Srt(Mid - 1) + Srt(Mid)) / 2.0
        End Function

        ''' <summary>True when every value is the same (exactly).</summary>
        Public Function IsEqual(ByVal Lst As List(Of Double)) As Boolean
            If Safe(Lst).Count = 0 Then Return True
            Return Lst.All(Function(d) d = Lst(0))
        End Function

        ''' <summary>True when every value is within 1e-8 of the first (a flat set of elevations).</summary>
        Public Function IsFlat(ByVal Lst As List(Of Double)) As Boolean
            If Safe(Lst).Count = 0 Then Return True
            Return Lst.All(Function(d) Math.Abs(d - Lst(0)) <= 0.00000001)
        End Function

        ''' <summary>Adds the value when the list does not hold it yet.</summary>
        Public Sub CheckAdd(ByVal Lst As List(Of Double), ByVal Val As Double)
            If Lst IsNot Nothing AndAlso Not Lst.Contains(Val) Then Lst.Add(Val)
        End Sub

        ''' <summary>Adds BegVal, BegVal+Inc, ... up to EndVal.</summary>
        Public Sub AddRange(ByVal Lst As List(Of Double), ByVal BegVal As Double, ByVal EndVal As Double, ByVal Inc As Double)
            If Lst Is Nothing OrElse Inc <= 0.0 Then Return
            Dim Cnt As Integer = CInt(Math.Floor((EndVal - BegVal) / Inc + 0.000000001))
            For Idx As Integer = 0 To Cnt
                Lst.Add(BegVal + Idx * Inc)
            Next
        End Sub

        ''' <summary>The list becomes Count copies of Val.</summary>
        Public Sub SetValues(ByRef Lst As List(Of Double), ByVal Count As Integer, ByVal Val As Double)
            If Lst Is Nothing Then Lst = New List(Of Double)
            Lst.Clear()
            For Idx As Integer = 1 To Count
                Lst.Add(Val)
            Next
        End Sub

        ''' <summary>The list value nearest to Val; Angular compares directions in degrees (359 is next to 1).</summary>
        Public Function Closest(ByVal Lst As List(Of Double), ByVal Val As Double, ByVal Angular As Boolean) As Double
            If Safe(Lst).Count = 0 Then Return Val
            Dim BstVal As Double = Lst(0)
            Dim BstDif As Double = Double.MaxValue
            For Each Itm As Double In Lst
                Dim Dif As Double = Math.Abs(Itm - Val)
                If Angular Then
                    Dif = Dif Mod 360.0
                    If Dif > 180.0 Then Dif = 360.0 - Dif
                End If
                If Dif < BstDif Then BstDif = Dif : BstVal = Itm
            Next
            Return BstVal
        End Function
#End Region

    End Module

End Namespace
