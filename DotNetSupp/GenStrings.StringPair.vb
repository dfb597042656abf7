Namespace DotNetSupp

    Partial Public Module GenStrings

        ''' <summary>Two pairs with the same items are the same pair (PntInqCompare finds a pair already listed by List.Contains).</summary>
        Partial Public Class StringPair
            Public Overrides Function Equals(ByVal Obj As Object) As Boolean
                Dim Other As StringPair = TryCast(Obj, StringPair)
                Return Other IsNot Nothing AndAlso String.Equals(Item1, Other.Item1) AndAlso String.Equals(Item2, Other.Item2)
            End Function
            Public Overrides Function GetHashCode() As Integer
                Return If(Item1, "").GetHashCode() Xor (If(Item2, "").GetHashCode() * 31)
            End Function
        End Class

    End Module

End Namespace
