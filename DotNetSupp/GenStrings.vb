Imports System.Globalization
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Text

Namespace DotNetSupp

    ''' <summary>
    ''' String helpers. This is the one Module that holds ToDouble (the callers use it unqualified), so the
    ''' Integer and Single forms of ToDouble are extension overloads here as well.
    ''' </summary>
    Public Module GenStrings

        Public Enum CaseMethod
            Upper = 0
            UPPERCASE = 0
            CmUpper = 0
            Lower = 1
            CmLower = 1
            Title = 2
            ProperCase = 2
            CmTitle = 2
            Sentence = 3
            CmSentence = 3
        End Enum

        ''' <summary>A pair of strings with settable items.</summary>
        Public Class StringPair
            Public Property Item1 As String
            Public Property Item2 As String
            Public Sub New()
                Item1 = "" : Item2 = ""
            End Sub
            Public Sub New(ByVal Val1 As String, ByVal Val2 As String)
                Item1 = Val1 : Item2 = Val2
            End Sub
            Public Overrides Function ToString() As String
                Return Item1 & "|" & Item2
            End Function
            ''' <summary>A caller may take the pair as a (String, String) tuple.</summary>
            Public Shared Widening Operator CType(ByVal Pair As StringPair) As (String, String)
                If Pair Is Nothing Then Return (Nothing, Nothing)
                Return (Pair.Item1, Pair.Item2)
            End Operator
        End Class

#Region " TESTS "
        <Extension>
        Public Function IsValid(ByVal Str As String) As Boolean
            Return Not String.IsNullOrWhiteSpace(Str)
        End Function

        <Extension>
        Public Function IsInvalid(ByVal Str As String) As Boolean
            Return String.IsNullOrWhiteSpace(Str)
        End Function

        Public Function AllIntegers(ByVal Str As String) As Boolean
            If String.IsNullOrEmpty(Str) Then Return False
            Return Str.All(Function(c) Char.IsDigit(c))
        End Function

        Public Function CharOccurs(ByVal Str As String, ByVal Chr As String) As Integer
            If String.IsNullOrEmpty(Str) OrElse String.IsNullOrEmpty(Chr) Then Return 0
            Return (Str.Length - Str.Replace(Chr, "").Length) \ Chr.Length
        End Function

        ''' <summary>True when the list holds the string; IgnCas compares without case.</summary>
        Public Function Contains(ByVal StrLst As IEnumerable(Of String), ByVal Str As String, Optional ByVal IgnCas As Boolean = True) As Boolean
            If StrLst Is Nothing Then Return False
            Dim Cmp As StringComparison = If(IgnCas, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal)
            For Each Itm As String In StrLst
                If String.Equals(Itm, Str, Cmp) Then Return True
            Next
            Return False
        End Function
#End Region

#Region " CONVERSIONS "
        Private Function NumText(ByVal Str As String) As String
            If Str Is Nothing Then Return ""
            Return Str.Trim.Replace(" ", "")
        End Function

        ''' <summary>The number the text holds (invariant or current culture), else 0.</summary>
        <Extension>
        Public Function ToDouble(ByVal Str As String) As Double
            Dim Res As Double
            Dim Txt As String = NumText(Str)
            If Txt = "" Then Return 0.0
            If Double.TryParse(Txt, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.InvariantCulture, Res) Then Return Res
            If Double.TryParse(Txt, NumberStyles.Any, CultureInfo.CurrentCulture, Res) Then Return Res
            Return 0.0
        End Function

        <Extension>
        Public Function ToDouble(ByVal Val As Integer) As Double
            Return CDbl(Val)
        End Function

        <Extension>
        Public Function ToDouble(ByVal Val As Single) As Double
            ' Through the shortest text form, so 0.1F gives 0.1 and not 0.100000001490116.
            Return Double.Parse(Val.ToString("R", CultureInfo.InvariantCulture), CultureInfo.InvariantCulture)
        End Function

        ''' <summary>The whole number the text holds (a decimal is rounded), else 0.</summary>
        <Extension>
        Public Function ToInteger(ByVal Str As String) As Integer
            Dim Res As Integer
            Dim Txt As String = NumText(Str)
            If Integer.TryParse(Txt, NumberStyles.Integer Or NumberStyles.AllowThousands, CultureInfo.InvariantCulture, Res) Then Return Res
            Dim Dbl As Double = ToDouble(Txt)
            If Dbl > Integer.MaxValue OrElse Dbl < Integer.MinValue Then Return 0
            Return CInt(Math.Round(Dbl))
        End Function

        Public Function ToSingle(ByVal Str As String) As Single
            Return CSng(ToDouble(Str))
        End Function

        Public Function ToByte(ByVal Str As String) As Byte
            Return CByte(Math.Max(0, Math.Min(255, ToInteger(Str))))
        End Function

        ''' <summary>True for "true", "yes", "y", "on" and any non-zero number; else False.</summary>
        Public Function ToBoolean(ByVal Str As String) As Boolean
            If Str Is Nothing Then Return False
            Select Case Str.Trim.ToUpperInvariant
                Case "TRUE", "T", "YES", "Y", "ON" : Return True
                Case "FALSE", "F", "NO", "N", "OFF", "" : Return False
            End Select
            Return ToDouble(Str) <> 0.0
        End Function

        ''' <summary>The date the text holds (invariant, current culture or yyyyMMdd[HHmmss]), else Date.MinValue.</summary>
        Public Function ToDate(ByVal Str As String) As Date
            Dim Res As Date
            If String.IsNullOrWhiteSpace(Str) Then Return Date.MinValue
            Dim Txt As String = Str.Trim
            If Date.TryParse(Txt, CultureInfo.InvariantCulture, DateTimeStyles.None, Res) Then Return Res
            If Date.TryParse(Txt, CultureInfo.CurrentCulture, DateTimeStyles.None, Res) Then Return Res
            If Date.TryParseExact(Txt, {"yyyyMMddHHmmss", "yyyyMMdd", "yyyyMMdd-HHmmss"}, CultureInfo.InvariantCulture, DateTimeStyles.None, Res) Then Return Res
            Return Date.MinValue
        End Function

        ''' <summary>The text split at Sep into a list of trimmed parts.</summary>
        Public Function ToList(ByVal Str As String, ByVal Sep As String) As List(Of String)
            Dim RetLst As New List(Of String)
            If String.IsNullOrEmpty(Str) Then Return RetLst
            For Each Itm As String In Str.Split({Sep}, StringSplitOptions.None)
                RetLst.Add(Itm.Trim)
            Next
            Return RetLst
        End Function

        <Extension>
        Public Function ToCase(ByVal Str As String, ByVal CasMet As CaseMethod) As String
            If Str Is Nothing Then Return ""
            Select Case CasMet
                Case CaseMethod.Upper : Return Str.ToUpper
                Case CaseMethod.Lower : Return Str.ToLower
                Case CaseMethod.Title : Return CultureInfo.CurrentCulture.TextInfo.ToTitleCase(Str.ToLower)
                Case Else
                    Dim Low As String = Str.ToLower
                    If Low.Length = 0 Then Return Low
                    Return Char.ToUpper(Low(0)) & Low.Substring(1)
            End Select
        End Function
#End Region

#Region " SPLITTING "
        ' A separator of "" means the dot of a qualified type name (e.g. "Ns.Sub.CogoPoint" gives "CogoPoint").
        Private Function SepOf(ByVal Sep As String) As String
            Return If(String.IsNullOrEmpty(Sep), ".", Sep)
        End Function

        ''' <summary>The part after the last separator (the whole text when it has none).</summary>
        Public Function SplitLast(ByVal Str As String, Optional ByVal Sep As String = "") As String
            If Str Is Nothing Then Return ""
            Dim Idx As Integer = Str.LastIndexOf(SepOf(Sep), StringComparison.Ordinal)
            If Idx < 0 Then Return Str
            Return Str.Substring(Idx + SepOf(Sep).Length)
        End Function

        ''' <summary>The part before the first separator (the whole text when it has none).</summary>
        Public Function SplitFirst(ByVal Str As String, Optional ByVal Sep As String = "") As String
            If Str Is Nothing Then Return ""
            Dim Idx As Integer = Str.IndexOf(SepOf(Sep), StringComparison.Ordinal)
            If Idx < 0 Then Return Str
            Return Str.Substring(0, Idx)
        End Function

        ''' <summary>The zero-based Idx-th part of the text split at Sep ("" = space), or "" when there is none.</summary>
        Public Function SplitIndex(ByVal Str As String, ByVal Idx As Integer, ByVal Sep As String) As String
            If Str Is Nothing Then Return ""
            Dim Parts() As String = Str.Split({If(String.IsNullOrEmpty(Sep), " ", Sep)}, StringSplitOptions.RemoveEmptyEntries)
            If Idx < 0 OrElse Idx >= Parts.Length Then Return ""
            Return Parts(Idx)
        End Function

        ''' <summary>The separator a delimited line uses: tab, comma, semicolon, pipe or else space.</summary>
        Public Function SplitChar(ByVal Str As String) As Char()
            If Str Is Nothing Then Return {" "c}
            For Each Chr As Char In {ControlChars.Tab, ","c, ";"c, "|"c}
                If Str.Contains(Chr) Then Return {Chr}
            Next
            Return {" "c}
        End Function

        ''' <summary>The text cut into pieces of at most Length characters; AtWord breaks at the last space of a piece.</summary>
        Public Function SplitLength(ByVal Str As String, ByVal Length As Integer, ByVal AtWord As Boolean) As List(Of String)
            Dim RetLst As New List(Of String)
            If String.IsNullOrEmpty(Str) Then Return RetLst
            If Length <= 0 Then RetLst.Add(Str) : Return RetLst
            Dim Rst As String = Str
            Do While Rst.Length > Length
                Dim Cut As Integer = Length
                If AtWord Then
                    Dim Spc As Integer = Rst.LastIndexOf(" "c, Length)
                    If Spc > 0 Then Cut = Spc
                End If
                RetLst.Add(Rst.Substring(0, Cut).TrimEnd)
                Rst = Rst.Substring(Cut).TrimStart
            Loop
            If Rst.Length > 0 Then RetLst.Add(Rst)
            Return RetLst
        End Function

        ''' <summary>Each character as a string; Distinct keeps only the first of each.</summary>
        Public Function CharList(ByVal Str As String, ByVal Distinct As Boolean) As List(Of String)
            Dim RetLst As New List(Of String)
            If Str Is Nothing Then Return RetLst
            For Each Chr As Char In Str
                If Not Distinct OrElse Not RetLst.Contains(Chr.ToString) Then RetLst.Add(Chr.ToString)
            Next
            Return RetLst
        End Function

        ''' <summary>The text between the first BegTxt and the following EndTxt, or "".</summary>
        Public Function Extract(ByVal Str As String, ByVal BegTxt As String, ByVal EndTxt As String) As String
            If Str Is Nothing Then Return ""
            Dim Beg As Integer = Str.IndexOf(BegTxt, StringComparison.Ordinal)
            If Beg < 0 Then Return ""
            Beg += BegTxt.Length
            Dim Fin As Integer = Str.IndexOf(EndTxt, Beg, StringComparison.Ordinal)
            If Fin < 0 Then Return ""
            Return Str.Substring(Beg, Fin - Beg)
        End Function

        ''' <summary>Every text between BegTxt and EndTxt, in order.</summary>
        Public Function ExtractList(ByVal Str As String, ByVal BegTxt As String, ByVal EndTxt As String) As List(Of String)
            Dim RetLst As New List(Of String)
            If Str Is Nothing Then Return RetLst
            Dim Pos As Integer = 0
            Do
                Dim Beg As Integer = Str.IndexOf(BegTxt, Pos, StringComparison.Ordinal)
                If Beg < 0 Then Exit Do
                Beg += BegTxt.Length
                Dim Fin As Integer = Str.IndexOf(EndTxt, Beg, StringComparison.Ordinal)
                If Fin < 0 Then Exit Do
                RetLst.Add(Str.Substring(Beg, Fin - Beg))
                Pos = Fin + EndTxt.Length
            Loop
            Return RetLst
        End Function

        ''' <summary>The digits, sign and decimal point of the text, in order.</summary>
        Public Function Numbers(ByVal Str As String) As String
            If Str Is Nothing Then Return ""
            Return New String(Str.Where(Function(c) Char.IsDigit(c) OrElse c = "."c OrElse c = "-"c).ToArray)
        End Function
#End Region

#Region " STRIPPING "
        ''' <summary>Runs of spaces become one space.</summary>
        <Extension>
        Public Function StripDouble(ByVal Str As String) As String
            If Str Is Nothing Then Return ""
            Dim Res As String = Str
            Do While Res.Contains("  ")
                Res = Res.Replace("  ", " ")
            Loop
            Return Res
        End Function

        <Extension>
        Public Function StripSpaces(ByVal Str As String) As String
            If Str Is Nothing Then Return ""
            Return Str.Replace(" ", "")
        End Function

        ''' <summary>Only letters, digits and the characters of Keep remain.</summary>
        Public Function StripSpecial(ByVal Str As String, ByVal Keep As String) As String
            If Str Is Nothing Then Return ""
            Keep = If(Keep, "")
            Return New String(Str.Where(Function(c) Char.IsLetterOrDigit(c) OrElse Keep.Contains(c)).ToArray)
        End Function

        ''' <summary>The letters are removed.</summary>
        Public Function StripAlpha(ByVal Str As String) As String
            If Str Is Nothing Then Return ""
            Return New String(Str.Where(Function(c) Not Char.IsLetter(c)).ToArray)
        End Function

        ''' <summary>Only the characters of a number remain (digits, sign, point); KeepSpace keeps spaces too.</summary>
        <Extension>
        Public Function StripNonNumber(ByVal Str As String, ByVal KeepSign As Boolean) As String
            If Str Is Nothing Then Return ""
            ' The flag keeps the minus sign (a coordinate may be negative).
            Return New String(Str.Where(Function(c) Char.IsDigit(c) OrElse c = "."c OrElse (KeepSign AndAlso c = "-"c)).ToArray)
        End Function

        ''' <summary>The text before the first Sep (the whole text when it has none).</summary>
        Public Function StripAfter(ByVal Str As String, ByVal Sep As String) As String
            If Str Is Nothing Then Return ""
            Dim Idx As Integer = Str.IndexOf(Sep, StringComparison.Ordinal)
            Return If(Idx < 0, Str, Str.Substring(0, Idx))
        End Function

        ''' <summary>Every trailing occurrence of EndTxt is removed.</summary>
        Public Function StripEndingChars(ByVal Str As String, ByVal EndTxt As String) As String
            If Str Is Nothing Then Return ""
            If String.IsNullOrEmpty(EndTxt) Then Return Str
            Dim Res As String = Str
            Do While Res.EndsWith(EndTxt, StringComparison.Ordinal)
                Res = Res.Substring(0, Res.Length - EndTxt.Length)
            Loop
            Return Res
        End Function

        ''' <summary>The text up to its first null character.</summary>
        Public Function StripTerminator(ByVal Str As String) As String
            If Str Is Nothing Then Return ""
            Dim Idx As Integer = Str.IndexOf(ControlChars.NullChar)
            Return If(Idx < 0, Str, Str.Substring(0, Idx))
        End Function

        ''' <summary>Control characters and tabs become spaces.</summary>
        Public Function BlankSpecial(ByVal Str As String) As String
            If Str Is Nothing Then Return ""
            Return New String(Str.Select(Function(c) If(Char.IsControl(c), " "c, c)).ToArray)
        End Function

        ''' <summary>Every character of Chars is removed.</summary>
        Public Function RemoveChars(ByVal Str As String, ByVal Chars As String) As String
            If Str Is Nothing Then Return ""
            Return New String(Str.Where(Function(c) Not If(Chars, "").Contains(c)).ToArray)
        End Function

        ''' <summary>Replaces until no occurrence is left.</summary>
        Public Function ReplaceAll(ByVal Str As String, ByVal OldTxt As String, ByVal NewTxt As String) As String
            If Str Is Nothing Then Return ""
            If String.IsNullOrEmpty(OldTxt) Then Return Str
            Dim Res As String = Str
            Dim Cnt As Integer = 0
            Do While Res.Contains(OldTxt) AndAlso Cnt < 1000
                Res = Res.Replace(OldTxt, If(NewTxt, ""))
                Cnt += 1
            Loop
            Return Res
        End Function

        ''' <summary>Replaces OldTxt in Str (in place) when Str holds it.</summary>
        Public Sub ContainsReplace(ByRef Str As String, ByVal OldTxt As String, ByVal NewTxt As String)
            If Str IsNot Nothing AndAlso Not String.IsNullOrEmpty(OldTxt) AndAlso Str.Contains(OldTxt) Then Str = Str.Replace(OldTxt, If(NewTxt, ""))
        End Sub

        ''' <summary>The outer quotes (double or single) are removed.</summary>
        Public Function UnQuote(ByVal Str As String) As String
            If Str Is Nothing Then Return ""
            Dim Res As String = Str.Trim
            If Res.Length >= 2 AndAlso ((Res.StartsWith("""") AndAlso Res.EndsWith("""")) OrElse (Res.StartsWith("'") AndAlso Res.EndsWith("'"))) Then
                Return Res.Substring(1, Res.Length - 2)
            End If
            Return Res
        End Function
#End Region

#Region " LAYOUT "
        Public Function InQuotes(ByVal Str As String, ByVal Quo As String) As String
            Return Quo & Str & Quo
        End Function

        ''' <summary>Right-aligned in Length characters, filled with Fill; longer text keeps its last Length characters.</summary>
        Public Function RightChars(ByVal Str As String, ByVal Length As Integer, ByVal Fill As String) As String
            Str = If(Str, "")
            If Str.Length >= Length Then Return Str.Substring(Str.Length - Length)
            If String.IsNullOrEmpty(Fill) Then Return Str
            Return New String(Fill(0), Length - Str.Length) & Str
        End Function

        ''' <summary>Left-aligned in Length characters, filled on the right with Fill (longer text is kept whole).</summary>
        Public Function LeftSet(ByVal Str As String, ByVal Length As Integer, ByVal Fill As String) As String
            Str = If(Str, "")
            If Str.Length >= Length OrElse String.IsNullOrEmpty(Fill) Then Return Str
            Return Str & New String(Fill(0), Length - Str.Length)
        End Function

        ''' <summary>The number of decimals a number's text carries.</summary>
        Public Function DecLength(ByVal Str As String) As Byte
            If Str Is Nothing Then Return 0
            Dim Idx As Integer = Str.LastIndexOfAny({"."c, ","c})
            If Idx < 0 Then Return 0
            Return CByte(Math.Min(255, Str.Length - Idx - 1))
        End Function
#End Region

#Region " LISTS "
        ''' <summary>Adds the string when the list does not hold it yet (case-insensitive).</summary>
        Public Sub CheckAdd(ByVal StrLst As List(Of String), ByVal Str As String)
            If StrLst Is Nothing Then Return
            If Not Contains(StrLst, Str, True) Then StrLst.Add(Str)
        End Sub

        Public Function Joined(ByVal StrLst As IEnumerable(Of String), ByVal Sep As String) As String
            If StrLst Is Nothing Then Return ""
            Return String.Join(Sep, StrLst)
        End Function

        ''' <summary>Adds to DstLst each item of SrcLst it lacks (AllowDups adds all).</summary>
        Public Sub Merge(ByVal DstLst As List(Of String), ByVal SrcLst As List(Of String), ByVal AllowDups As Boolean)
            If DstLst Is Nothing OrElse SrcLst Is Nothing Then Return
            For Each Itm As String In SrcLst
                If AllowDups OrElse Not DstLst.Contains(Itm) Then DstLst.Add(Itm)
            Next
        End Sub

        Public Function RemoveDups(ByVal StrLst As List(Of String)) As List(Of String)
            If StrLst Is Nothing Then Return New List(Of String)
            Return StrLst.Distinct.ToList
        End Function

        ''' <summary>Each item trimmed, empty items dropped.</summary>
        <Extension>
        Public Function Trimmed(ByVal StrLst As List(Of String)) As List(Of String)
            If StrLst Is Nothing Then Return New List(Of String)
            Return StrLst.Select(Function(s) If(s, "").Trim).Where(Function(s) s.Length > 0).ToList
        End Function

        ''' <summary>Sorts in place: numbers by value first, then the rest alphabetically (natural order: "P2" before "P10").</summary>
        <Extension>
        Public Sub SortNumericAlpha(ByVal StrLst As List(Of String))
            If StrLst Is Nothing Then Return
            StrLst.Sort(AddressOf CompareNumericAlpha)
        End Sub

        Private Function CompareNumericAlpha(ByVal StrA As String, ByVal StrB As String) As Integer
            StrA = If(StrA, "") : StrB = If(StrB, "")
            Dim IdxA As Integer = 0, IdxB As Integer = 0
            Do While IdxA < StrA.Length AndAlso IdxB < StrB.Length
                If Char.IsDigit(StrA(IdxA)) AndAlso Char.IsDigit(StrB(IdxB)) Then
                    Dim EndA As Integer = IdxA, EndB As Integer = IdxB
                    Do While EndA < StrA.Length AndAlso Char.IsDigit(StrA(EndA)) : EndA += 1 : Loop
                    Do While EndB < StrB.Length AndAlso Char.IsDigit(StrB(EndB)) : EndB += 1 : Loop
                    Dim NumA As String = StrA.Substring(IdxA, EndA - IdxA).TrimStart("0"c)
                    Dim NumB As String = StrB.Substring(IdxB, EndB - IdxB).TrimStart("0"c)
                    If NumA.Length <> NumB.Length Then Return NumA.Length.CompareTo(NumB.Length)
                    Dim Cmp As Integer = String.CompareOrdinal(NumA, NumB)
                    If Cmp <> 0 Then Return Cmp
                    IdxA = EndA : IdxB = EndB
                Else
                    Dim Cmp As Integer = String.Compare(StrA(IdxA).ToString, StrB(IdxB).ToString, StringComparison.OrdinalIgnoreCase)
                    If Cmp <> 0 Then Return Cmp
                    IdxA += 1 : IdxB += 1
                End If
            Loop
            Return (StrA.Length - IdxA).CompareTo(StrB.Length - IdxB)
        End Function

        ''' <summary>Writes the lines to the file (replacing it).</summary>
        Public Sub SaveFile(ByVal StrLst As List(Of String), ByVal FilNam As String)
            File.WriteAllLines(FilNam, If(StrLst, New List(Of String)))
        End Sub
#End Region

    End Module

End Namespace
