Namespace DotNetSupp

    ''' <summary>Integer helpers. A class with shared members, not a Module: only GenStrings may hold an unqualified ToDouble.</summary>
    Public NotInheritable Class GenInteger

        ''' <summary>A pair of integers with settable items (a range Item1..Item2).</summary>
        Public Class IntegerPair
            Public Property Item1 As Integer
            Public Property Item2 As Integer
            Public Sub New()
            End Sub
            Public Sub New(ByVal Val1 As Integer, ByVal Val2 As Integer)
                Item1 = Val1 : Item2 = Val2
            End Sub
        End Class

        Private Sub New()
        End Sub

        Public Shared Function Add(ByVal Val1 As Integer, ByVal Val2 As Integer) As Integer
            Return Val1 + Val2
        End Function

        Public Shared Function Subtract(ByVal Val1 As Integer, ByVal Val2 As Integer) As Integer
            Return Val1 - Val2
        End Function

        Public Shared Function ToDouble(ByVal Val As Integer) As Double
            Return CDbl(Val)
        End Function

        Public Shared Function Between(ByVal Val As Integer, ByVal Lo As Integer, ByVal Hi As Integer) As Boolean
            Return Val >= Math.Min(Lo, Hi) AndAlso Val <= Math.Max(Lo, Hi)
        End Function

        Public Shared Sub CheckAdd(ByVal Lst As List(Of Integer), ByVal Val As Integer)
            If Lst IsNot Nothing AndAlso Not Lst.Contains(Val) Then Lst.Add(Val)
        End Sub

        ''' <summary>BegVal, BegVal+1, ... EndVal (empty when EndVal is smaller).</summary>
        Public Shared Function Loop_To(ByVal BegVal As Integer, ByVal EndVal As Integer) As List(Of Integer)
            Dim RetLst As New List(Of Integer)
            For Val As Integer = BegVal To EndVal
                RetLst.Add(Val)
            Next
            Return RetLst
        End Function

        ''' <summary>Removes repeated values in place, keeping the first of each; Sort then sorts the list.</summary>
        Public Shared Sub PurgeDups(ByVal Lst As List(Of Integer), ByVal Sort As Boolean)
            If Lst Is Nothing Then Return
            Dim Unq As List(Of Integer) = Lst.Distinct.ToList
            If Sort Then Unq.Sort()
            Lst.Clear()
            Lst.AddRange(Unq)
        End Sub

        ''' <summary>The index of the first range (Item1..Item2) that holds Val, or -1.</summary>
        Public Shared Function RangeOf(ByVal Ranges As List(Of IntegerPair), ByVal Val As Integer) As Integer
            If Ranges Is Nothing Then Return -1
            For Idx As Integer = 0 To Ranges.Count - 1
                If Between(Val, Ranges(Idx).Item1, Ranges(Idx).Item2) Then Return Idx
            Next
            Return -1
        End Function

    End Class

    ''' <summary>Single helpers (a class: see GenInteger).</summary>
    Public NotInheritable Class GenSingle
        Private Sub New()
        End Sub

        Public Shared Function ToDouble(ByVal Val As Single) As Double
            Return GenStrings.ToDouble(Val)
        End Function
    End Class

End Namespace
