Imports System.Data
Imports System.Globalization
Imports System.IO
Imports System.IO.Compression
Imports System.Runtime.CompilerServices
Imports System.Text
Imports ClosedXML.Excel

Namespace DotNetSupp

    ''' <summary>
    ''' DataTable helpers: field analysis for dBASE/shape attribute tables, loading and saving (CSV, XML, HTML, DBF,
    ''' the compressed table file, xlsx workbooks through ClosedXML), grid and clipboard transfer.
    ''' </summary>
    Public Module GenDataTable

        ''' <summary>A dBASE field: name, type (C character, N numeric, D date, L logical), length and decimals.</summary>
        Public Class DataField
            Public Property FldNam As String = ""
            Public Property FldTyp As String = "C"
            Public Property FldLen As Integer = 1
            Public Property FldDec As Integer = 0
            ''' <summary>
            ''' With no arguments a field keeps the property defaults: a character field named "" of
            ''' length 1 with no decimals.
            ''' </summary>
            Public Sub New()
            End Sub
            Public Sub New(ByVal Nam As String, ByVal Typ As String, ByVal Len As Integer, ByVal Dec As Integer)
                FldNam = Nam : FldTyp = Typ : FldLen = Len : FldDec = Dec
            End Sub
        End Class

#Region " FIELDS "
        ''' <summary>
        ''' NumberStyles.Float with the invariant culture accepts a sign, a point decimal, an
        ''' exponent and surrounding white space but no thousands separator, so "1,234" fails and
        ''' pushes its column to text.
        ''' </summary>
        Private Function IsNum(ByVal Str As String, ByRef Val As Double) As Boolean
            Return Double.TryParse(Str, NumberStyles.Float, CultureInfo.InvariantCulture, Val)
        End Function

        ''' <summary>The field that holds every value: N (with the most decimals seen) when all are numbers, L for booleans, else C.</summary>
        Private Function AnalyzeValues(ByVal Nam As String, ByVal Vals As IEnumerable(Of String)) As DataField
            ' The starting type and length are placeholders: each of the three branches at the end
            ' sets the type and length again.
            Dim Fld As New DataField(Nam, "N", 1, 0)
            Dim AllNum As Boolean = True, AllLog As Boolean = True, AnyVal As Boolean = False
            ' All three maxima start at 1 or 0, so a column with only blank values still yields a
            ' field of length 1.
            Dim MaxLen As Integer = 1, MaxInt As Integer = 1, MaxDec As Integer = 0
            For Each Raw As String In Vals
                Dim Str As String = If(Raw, "").Trim
                MaxLen = Math.Max(MaxLen, Str.Length)
                If Str.Length = 0 Then Continue For
                AnyVal = True
                Dim Dbl As Double
                ' Numeric width is split at the point: for "-12.345" the dot is at 3, giving 3
                ' decimals (7 - 3 - 1) and an integer part of 3 characters that counts the sign.
                If IsNum(Str, Dbl) Then
                    Dim Dot As Integer = Str.IndexOf("."c)
                    MaxDec = Math.Max(MaxDec, If(Dot < 0, 0, Str.Length - Dot - 1))
                    MaxInt = Math.Max(MaxInt, If(Dot < 0, Str.Length, Dot))
                Else
                    AllNum = False
                End If
                ' The logical test runs on every non-blank value, numbers included, but only
                ' matters when the numeric test fails, because numbers are checked first below.
                If Not {"TRUE", "FALSE", "T", "F", "Y", "N"}.Contains(Str.ToUpperInvariant) Then AllLog = False
            Next
            ' Integer width and decimals may come from different values: "3.5" and "-120" give
            ' MaxInt 4 and MaxDec 1, so FldLen is 4 + 1 + 1 for the point = 6, capped at 20.
            If AnyVal AndAlso AllNum Then
                Fld.FldTyp = "N" : Fld.FldDec = Math.Min(MaxDec, 15)
                Fld.FldLen = Math.Min(20, MaxInt + If(Fld.FldDec > 0, Fld.FldDec + 1, 0))
            ElseIf AnyVal AndAlso AllLog Then
                Fld.FldTyp = "L" : Fld.FldLen = 1
            Else
                ' Character fields are capped at 254, which keeps the length within the single
                ' byte SaveDBF writes for it.
                Fld.FldTyp = "C" : Fld.FldLen = Math.Min(254, MaxLen)
            End If
            Return Fld
        End Function

        ''' <summary>One field for each key, typed and sized from its values.</summary>
        Public Function FieldAnalyze(ByVal ValDic As Dictionary(Of String, List(Of String))) As List(Of DataField)
            Dim RetLst As New List(Of DataField)
            ' A null dictionary gives an empty list; a key whose list is null is analysed as
            ' having no values, so it becomes a character field of length 1.
            If ValDic Is Nothing Then Return RetLst
            For Each Kvp As KeyValuePair(Of String, List(Of String)) In ValDic
                RetLst.Add(AnalyzeValues(Kvp.Key, If(Kvp.Value, New List(Of String))))
            Next
            Return RetLst
        End Function

        ''' <summary>A copy of the table whose text columns take the type their values fit (Integer, Double, Boolean, else String).</summary>
        Public Function FieldAnalyze(ByVal SrcTbl As DataTable) As DataTable
            ' The copy keeps the table name and column order; rows are converted below, the source
            ' is left as it is.
            Dim RetTbl As New DataTable(SrcTbl.TableName)
            For Each Col As DataColumn In SrcTbl.Columns
                ' Values are compared as invariant-culture text, with nulls read as "", so numbers
                ' print with a point whatever the current culture.
                Dim Vals As List(Of String) = SrcTbl.Rows.Cast(Of DataRow).Select(Function(r) If(r.IsNull(Col), "", Convert.ToString(r(Col), CultureInfo.InvariantCulture))).ToList
                Dim Fld As DataField = AnalyzeValues(Col.ColumnName, Vals)
                Dim Typ As Type = GetType(String)
                ' Only String columns are retyped; a column already typed (Integer, Date and so
                ' on) keeps its type even when its values would fit another.
                If Col.DataType IsNot GetType(String) Then
                    Typ = Col.DataType
                ElseIf Fld.FldTyp = "N" Then
                    ' Integer is chosen only for widths up to 9 characters: "123456789" fits
                    ' Int32, while "1234567890" (10 digits) is taken as Double to stay clear of
                    ' Int32's limit.
                    Typ = If(Fld.FldDec = 0 AndAlso Fld.FldLen <= 9, GetType(Integer), GetType(Double))
                ElseIf Fld.FldTyp = "L" Then
                    Typ = GetType(Boolean)
                End If
                RetTbl.Columns.Add(Col.ColumnName, Typ)
            Next
            For Each Row As DataRow In SrcTbl.Rows
                Dim NewRow As DataRow = RetTbl.NewRow
                For Each Col As DataColumn In SrcTbl.Columns
                    Dim Val As Object = Row(Col)
                    ' Blank text can't be converted to a number or boolean, so it becomes DBNull
                    ' in any non-String target; String targets keep it as it was.
                    If Val Is DBNull.Value OrElse (TypeOf Val Is String AndAlso CStr(Val).Trim = "" AndAlso RetTbl.Columns(Col.ColumnName).DataType IsNot GetType(String)) Then
                        NewRow(Col.ColumnName) = DBNull.Value
                    ElseIf RetTbl.Columns(Col.ColumnName).DataType Is GetType(Boolean) AndAlso TypeOf Val Is String Then
                        ' A text value counts as True when GenStrings.ToBoolean accepts it or its
                        ' trimmed, upper-cased form is "T" or "Y"; anything else is stored as
                        ' False.
                        NewRow(Col.ColumnName) = GenStrings.ToBoolean(CStr(Val)) OrElse {"T", "Y"}.Contains(CStr(Val).Trim.ToUpperInvariant)
                    Else
                        ' The invariant culture makes "3.5" convert to 3.5 regardless of the
                        ' machine's decimal separator.
                        NewRow(Col.ColumnName) = Convert.ChangeType(Val, RetTbl.Columns(Col.ColumnName).DataType, CultureInfo.InvariantCulture)
                    End If
                Next
                RetTbl.Rows.Add(NewRow)
            Next
            Return RetTbl
        End Function

        ''' <summary>
        ''' One dBASE field per column. TrnDic receives column name → field name (upper-cased, at most 10 characters,
        ''' made unique); Analyze sizes text columns from their values, otherwise from the column type.
        ''' </summary>
        Public Function FieldAnalyzeTable(ByVal SrcTbl As DataTable, ByVal TrnDic As Dictionary(Of String, String), ByVal Analyze As Boolean) As List(Of DataField)
            Dim RetLst As New List(Of DataField)
            ' Names already handed out, compared without case, so "Elev" and "ELEV" can't both be
            ' used.
            Dim Used As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For Each Col As DataColumn In SrcTbl.Columns
                Dim Vals As List(Of String) = SrcTbl.Rows.Cast(Of DataRow).Select(Function(r) If(r.IsNull(Col), "", Convert.ToString(r(Col), CultureInfo.InvariantCulture))).ToList
                Dim Fld As DataField
                ' Analyze forces value-based sizing for every column; otherwise only String
                ' columns and types not matched below are sized from their values.
                If Analyze OrElse Col.DataType Is GetType(String) Then
                    Fld = AnalyzeValues(Col.ColumnName, Vals)
                ElseIf {GetType(Integer), GetType(Short), GetType(Long), GetType(Byte)}.Contains(Col.DataType) Then
                    ' Integer-like columns get a fixed 10-character numeric field, floating ones
                    ' 19 characters with 8 decimals, whatever their values.
                    Fld = New DataField(Col.ColumnName, "N", 10, 0)
                ElseIf {GetType(Double), GetType(Single), GetType(Decimal)}.Contains(Col.DataType) Then
                    Fld = New DataField(Col.ColumnName, "N", 19, 8)
                ElseIf Col.DataType Is GetType(Boolean) Then
                    Fld = New DataField(Col.ColumnName, "L", 1, 0)
                ElseIf Col.DataType Is GetType(Date) Then
                    ' Date fields are 8 characters, matching the "yyyyMMdd" text SaveDBF writes.
                    Fld = New DataField(Col.ColumnName, "D", 8, 0)
                Else
                    Fld = AnalyzeValues(Col.ColumnName, Vals)
                End If
                Dim Bas As String = GenStrings.StripSpecial(Col.ColumnName, "_").ToUpperInvariant
                ' A name that comes out empty falls back to "FIELD", so every field has a name.
                If Bas.Length = 0 Then Bas = "FIELD"
                ' dBASE names fit an 11-byte slot; keeping 10 characters leaves the last byte as a
                ' null terminator in SaveDBF.
                Dim Nam As String = Bas.Substring(0, Math.Min(10, Bas.Length))
                Dim Cnt As Integer = 1
                ' Clashes get a counter suffix while the base is shortened to keep 10 characters:
                ' if two columns both give the base "LONGFIELDNAME", the first is "LONGFIELDN" and
                ' the second tries suffix "1" and becomes "LONGFIELD1"; a third becomes
                ' "LONGFIELD2".
                Do While Used.Contains(Nam)
                    Dim Suf As String = Cnt.ToString : Cnt += 1
                    Nam = Bas.Substring(0, Math.Min(10 - Suf.Length, Bas.Length)) & Suf
                Loop
                Used.Add(Nam)
                ' The indexer overwrites any earlier entry, so the caller ends with exactly the
                ' names written for these columns.
                If TrnDic IsNot Nothing Then TrnDic(Col.ColumnName) = Nam
                Fld.FldNam = Nam
                RetLst.Add(Fld)
            Next
            Return RetLst
        End Function

        ''' <summary>The type letter's name.</summary>
        Public Function FieldName(ByVal FldTyp As String) As String
            ' A null or padded letter is matched after trimming and upper-casing; an unknown
            ' letter is returned as passed, untrimmed and null when null.
            Select Case If(FldTyp, "").Trim.ToUpperInvariant
                Case "C" : Return "Character"
                Case "N" : Return "Numeric"
                Case "F" : Return "Float"
                Case "D" : Return "Date"
                Case "L" : Return "Logical"
                Case "M" : Return "Memo"
                Case Else : Return FldTyp
            End Select
        End Function

        Public Function Names(ByVal ColLst As List(Of DataColumn)) As List(Of String)
            ' A null list gives an empty list rather than an exception.
            If ColLst Is Nothing Then Return New List(Of String)
            Return ColLst.Select(Function(c) c.ColumnName).ToList
        End Function

        Public Function FieldNames(ByVal ColLst As List(Of DataColumn)) As List(Of String)
            Return Names(ColLst)
        End Function

        ''' <summary>True when a field (or name) of the list has the name, ignoring case.</summary>
        Public Function Contains(ByVal FldLst As IEnumerable, ByVal FldNam As String) As Boolean
            If FldLst Is Nothing Then Return False
            For Each Itm As Object In FldLst
                ' Items may be DataField objects, DataColumn objects or anything else, the last
                ' compared by its Convert.ToString text.
                Dim Nam As String = If(TypeOf Itm Is DataField, DirectCast(Itm, DataField).FldNam,
                                    If(TypeOf Itm Is DataColumn, DirectCast(Itm, DataColumn).ColumnName, Convert.ToString(Itm)))
                If String.Equals(Nam, FldNam, StringComparison.OrdinalIgnoreCase) Then Return True
            Next
            Return False
        End Function

        ''' <summary>Removes the rows whose every value is null or blank.</summary>
        Public Sub PurgeEmptyRows(ByVal Tbl As DataTable)
            ' Walking backwards lets RemoveAt drop a row without shifting the rows still to be
            ' checked.
            For Idx As Integer = Tbl.Rows.Count - 1 To 0 Step -1
                Dim Row As DataRow = Tbl.Rows(Idx)
                If Row.ItemArray.All(Function(v) v Is Nothing OrElse v Is DBNull.Value OrElse Convert.ToString(v).Trim = "") Then Tbl.Rows.RemoveAt(Idx)
            Next
        End Sub
#End Region

#Region " DBF "
        ''' <summary>The fields of a dBASE file's header.</summary>
        Public Function DbfFields(ByVal DbfFil As String) As List(Of DataField)
            Dim RetLst As New List(Of DataField)
            Using Rdr As New BinaryReader(File.OpenRead(DbfFil))
                ' The first 32 bytes are the file header, which holds no field data.
                Rdr.ReadBytes(32)
                Do
                    Dim Byt() As Byte = Rdr.ReadBytes(32)
                    ' Field descriptors follow in 32-byte blocks until the 0x0D terminator or a
                    ' short read at the end of the file.
                    If Byt.Length < 32 OrElse Byt(0) = &HD Then Exit Do
                    Dim Nam As String = Encoding.ASCII.GetString(Byt, 0, 11).TrimEnd(ControlChars.NullChar, " "c)
                    ' Name from bytes 0-10, type letter from byte 11, length from byte 16 and
                    ' decimals from byte 17 of each descriptor.
                    RetLst.Add(New DataField(Nam, ChrW(Byt(11)).ToString, Byt(16), Byt(17)))
                Loop
            End Using
            Return RetLst
        End Function

        ''' <summary>Writes the table as a dBASE III file (fields from FieldAnalyzeTable).</summary>
        Public Sub SaveDBF(ByVal Tbl As DataTable, ByVal DbfFil As String)
            ' Analyze is False, so typed columns get the fixed sizes of FieldAnalyzeTable; the
            ' fields come back in column order, which the record loop below relies on.
            Dim Flds As List(Of DataField) = FieldAnalyzeTable(Tbl, Nothing, False)
            ' Each record starts with a one-byte deletion flag: fields of 10 and 19 characters
            ' give 30 bytes.
            Dim RecLen As Integer = 1 + Flds.Sum(Function(f) f.FldLen)
            Using Wrt As New BinaryWriter(File.Create(DbfFil))
                ' Version byte 3, followed by the update date as year since 1900, month and day.
                Wrt.Write(CByte(3))
                Wrt.Write(CByte(Date.Today.Year - 1900)) : Wrt.Write(CByte(Date.Today.Month)) : Wrt.Write(CByte(Date.Today.Day))
                ' BinaryWriter writes the record count as a little-endian Int32, as dBASE expects.
                Wrt.Write(Tbl.Rows.Count)
                ' Header length: 32 for the file header, 32 per field and 1 for the terminator,
                ' e.g. 97 bytes for two fields.
                Wrt.Write(CShort(32 + 32 * Flds.Count + 1))
                Wrt.Write(CShort(RecLen))
                ' Twenty zero bytes complete the 32-byte header (1 + 3 + 4 + 2 + 2 + 20).
                Wrt.Write(New Byte(19) {})
                For Each Fld As DataField In Flds
                    ' Eleven bytes; copying at most 10 guarantees a trailing null.
                    Dim Nam(10) As Byte
                    Dim NamByt() As Byte = Encoding.ASCII.GetBytes(Fld.FldNam)
                    Array.Copy(NamByt, Nam, Math.Min(10, NamByt.Length))
                    Wrt.Write(Nam)
                    Wrt.Write(CByte(AscW(Fld.FldTyp(0))))
                    Wrt.Write(New Byte(3) {})
                    ' One byte each; the lengths FieldAnalyzeTable produces stay at or below 254,
                    ' so CByte does not overflow.
                    Wrt.Write(CByte(Fld.FldLen)) : Wrt.Write(CByte(Fld.FldDec))
                    ' Four reserved bytes before and fourteen after make each descriptor 32 bytes
                    ' (11 + 1 + 4 + 1 + 1 + 14).
                    Wrt.Write(New Byte(13) {})
                Next
                ' The 0x0D terminator that DbfFields stops at.
                Wrt.Write(CByte(&HD))
                For Each Row As DataRow In Tbl.Rows
                    ' A space flag marks the record as not deleted.
                    Wrt.Write(CByte(AscW(" "c)))
                    For Idx As Integer = 0 To Flds.Count - 1
                        Dim Fld As DataField = Flds(Idx)
                        ' Values are taken by position, which matches Flds because
                        ' FieldAnalyzeTable returns one field per column in column order.
                        Dim Val As Object = Row(Idx)
                        Dim Txt As String
                        If Val Is DBNull.Value Then
                            Txt = ""
                        ElseIf Fld.FldTyp = "N" Then
                            ' Numbers are right-aligned with the field's decimals: 3.5 in a field
                            ' of length 6 with 1 decimal is written as "   3.5".
                            Txt = Convert.ToDouble(Val, CultureInfo.InvariantCulture).ToString("F" & Fld.FldDec, CultureInfo.InvariantCulture).PadLeft(Fld.FldLen)
                        ElseIf Fld.FldTyp = "L" Then
                            Txt = If(GenStrings.ToBoolean(Convert.ToString(Val)) OrElse {"T", "Y"}.Contains(Convert.ToString(Val).Trim.ToUpperInvariant), "T", "F")
                        ElseIf Fld.FldTyp = "D" Then
                            Txt = Convert.ToDateTime(Val).ToString("yyyyMMdd", CultureInfo.InvariantCulture)
                        Else
                            Txt = Convert.ToString(Val, CultureInfo.InvariantCulture)
                        End If
                        ' Every value is cut or space-padded to exactly FldLen characters so each
                        ' record is exactly RecLen bytes.
                        Txt = If(Txt.Length > Fld.FldLen, Txt.Substring(0, Fld.FldLen), Txt.PadRight(Fld.FldLen))
                        ' ASCII gives one byte per character, so the byte count equals the padded
                        ' length.
                        Wrt.Write(Encoding.ASCII.GetBytes(Txt))
                    Next
                Next
                ' 0x1A ends the data.
                Wrt.Write(CByte(&H1A))
            End Using
        End Sub
#End Region

#Region " TEXT FILES "
        Private Function CsvField(ByVal Val As Object) As String
            Dim Txt As String = If(Val Is Nothing OrElse Val Is DBNull.Value, "", Convert.ToString(Val, CultureInfo.InvariantCulture))
            ' Only values with a comma, quote or line break are quoted, with inner quotes doubled:
            ' He said "hi" becomes "He said ""hi""".
            If Txt.IndexOfAny({","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then Txt = """" & Txt.Replace("""", """""") & """"
            Return Txt
        End Function

        ''' <summary>
        ''' Splits one line on commas outside quotes; a quote outside quotes starts quoted text even
        ''' in mid-field, and a doubled quote inside quotes is one literal quote.
        ''' </summary>
        Private Function CsvSplit(ByVal Lin As String) As List(Of String)
            Dim RetLst As New List(Of String)
            Dim Cur As New StringBuilder
            Dim InQ As Boolean = False
            Dim Idx As Integer = 0
            Do While Idx < Lin.Length
                Dim Chr As Char = Lin(Idx)
                If InQ Then
                    If Chr = """"c AndAlso Idx + 1 < Lin.Length AndAlso Lin(Idx + 1) = """"c Then
                        Cur.Append(""""c) : Idx += 1
                    ElseIf Chr = """"c Then
                        InQ = False
                    Else
                        Cur.Append(Chr)
                    End If
                ElseIf Chr = """"c Then
                    InQ = True
                ElseIf Chr = ","c Then
                    RetLst.Add(Cur.ToString) : Cur.Clear()
                Else
                    Cur.Append(Chr)
                End If
                Idx += 1
            Loop
            ' The last field is always added, so "a," gives "a" and "", and an empty line gives
            ' one empty field.
            RetLst.Add(Cur.ToString)
            Return RetLst
        End Function

        ''' <summary>Reads a CSV file with a header line into the table (text columns added as needed).</summary>
        Public Sub LoadCSV(ByVal Tbl As DataTable, ByVal CsvFil As String)
            Dim Lines() As String = File.ReadAllLines(CsvFil)
            If Lines.Length = 0 Then Return
            Dim Hdr As List(Of String) = CsvSplit(Lines(0))
            For Each Nam As String In Hdr
                ' Existing columns keep their type; only missing ones are added as text.
                If Not Tbl.Columns.Contains(Nam) Then Tbl.Columns.Add(Nam, GetType(String))
            Next
            For Each Lin As String In Lines.Skip(1)
                If Lin.Trim.Length = 0 Then Continue For
                Dim Vals As List(Of String) = CsvSplit(Lin)
                Dim Row As DataRow = Tbl.NewRow
                ' Values past the header's count are dropped; missing trailing values leave the
                ' column's default.
                For Idx As Integer = 0 To Math.Min(Hdr.Count, Vals.Count) - 1
                    ' An empty value can't be stored in a typed column, so it goes in as DBNull
                    ' there.
                    Row(Hdr(Idx)) = If(Vals(Idx) = "" AndAlso Tbl.Columns(Hdr(Idx)).DataType IsNot GetType(String), CObj(DBNull.Value), Vals(Idx))
                Next
                Tbl.Rows.Add(Row)
            Next
        End Sub

        Public Sub SaveCSV(ByVal Tbl As DataTable, ByVal CsvFil As String)
            Dim Sb As New StringBuilder
            ' The header uses captions, which default to the column names and carry the grid
            ' header texts set by LoadGrid.
            Sb.AppendLine(String.Join(",", Tbl.Columns.Cast(Of DataColumn).Select(Function(c) CsvField(c.Caption))))
            For Each Row As DataRow In Tbl.Rows
                Sb.AppendLine(String.Join(",", Row.ItemArray.Select(Function(v) CsvField(v))))
            Next
            File.WriteAllText(CsvFil, Sb.ToString)
        End Sub

        ''' <summary>The table as tab-separated text (header line first) on the clipboard.</summary>
        Public Sub SaveClip(ByVal Tbl As DataTable)
            Dim Sb As New StringBuilder
            Sb.AppendLine(String.Join(vbTab, Tbl.Columns.Cast(Of DataColumn).Select(Function(c) c.Caption)))
            For Each Row As DataRow In Tbl.Rows
                Sb.AppendLine(String.Join(vbTab, Row.ItemArray.Select(Function(v) If(v Is DBNull.Value, "", Convert.ToString(v, CultureInfo.InvariantCulture)))))
            Next
            ' The text always holds at least the header line and its line break, so it is never
            ' empty when passed to Clipboard.SetText.
            Clipboard.SetText(Sb.ToString)
        End Sub

        Public Sub SaveHTML(ByVal Tbl As DataTable, ByVal HtmFil As String)
            ' Every cell, the title and the headers are HTML-encoded so markup characters in
            ' values show as text.
            Dim Enc As Func(Of Object, String) = Function(v) Net.WebUtility.HtmlEncode(If(v Is DBNull.Value, "", Convert.ToString(v, CultureInfo.InvariantCulture)))
            Dim Sb As New StringBuilder
            Sb.AppendLine("<html><head><meta charset='utf-8'><title>" & Enc(Tbl.TableName) & "</title></head><body>")
            Sb.AppendLine("<table border='1'>")
            Sb.AppendLine("<tr>" & String.Concat(Tbl.Columns.Cast(Of DataColumn).Select(Function(c) "<th>" & Enc(c.Caption) & "</th>")) & "</tr>")
            For Each Row As DataRow In Tbl.Rows
                Sb.AppendLine("<tr>" & String.Concat(Row.ItemArray.Select(Function(v) "<td>" & Enc(v) & "</td>")) & "</tr>")
            Next
            Sb.AppendLine("</table></body></html>")
            File.WriteAllText(HtmFil, Sb.ToString)
        End Sub

        ''' <summary>The table with its schema as XML.</summary>
        Public Sub SaveXML(ByVal Tbl As DataTable, ByVal XmlFil As String)
            ' WriteXml with a schema needs a table name; an unnamed table is renamed on the
            ' caller's object itself.
            If String.IsNullOrEmpty(Tbl.TableName) Then Tbl.TableName = "Table1"
            Tbl.WriteXml(XmlFil, XmlWriteMode.WriteSchema)
        End Sub

        ''' <summary>The table file: the table with its schema and name as XML, GZip-compressed.</summary>
        Public Sub SaveData(ByVal Tbl As DataTable, ByVal DatFil As String)
            If String.IsNullOrEmpty(Tbl.TableName) Then Tbl.TableName = "Table1"
            ' The Using block disposes the GZip stream before the file, so the compressed data is
            ' flushed before the file closes.
            Using Fst As FileStream = File.Create(DatFil), Zst As New GZipStream(Fst, CompressionMode.Compress)
                Tbl.WriteXml(Zst, XmlWriteMode.WriteSchema)
            End Using
        End Sub

        ''' <summary>Reads a table file written by SaveData into the table (name, columns and rows).</summary>
        Public Sub LoadData(ByVal Tbl As DataTable, ByVal DatFil As String)
            Dim Tmp As New DataSet
            Using Fst As FileStream = File.OpenRead(DatFil), Zst As New GZipStream(Fst, CompressionMode.Decompress)
                Tmp.ReadXml(Zst, XmlReadMode.ReadSchema)
            End Using
            ' A file with no table leaves Tbl unchanged.
            If Tmp.Tables.Count = 0 Then Return
            Dim Src As DataTable = Tmp.Tables(0)
            Tbl.TableName = Src.TableName
            ' Columns missing from Tbl are added from the file's schema; rows are appended, or
            ' matched on a primary key when both tables have one.
            Tbl.Merge(Src, False, MissingSchemaAction.Add)
        End Sub

        ''' <summary>
        ''' Loads the grid's rows into the table (both callers hand a new table and then save it): a column per grid
        ''' column by its name, made when the table lacks it (typed as the grid column's value type, else text); the
        ''' new-row placeholder is left out; empty cells stay DBNull. Each new column is captioned with the grid
        ''' column's header text, which the Save routines write as the header line. Every grid column is kept: a name
        ''' an earlier grid column took gets "_" added.
        ''' </summary>
        Public Sub LoadGrid(ByVal Tbl As DataTable, ByVal Grd As DataGridView)
            ' Holds the table column for each grid column by position, read back below through
            ' GrdCol.Index.
            Dim Cols As New List(Of DataColumn)
            For Each GrdCol As DataGridViewColumn In Grd.Columns
                Dim Nam As String = GrdCol.Name
                ' A name is renamed only when an earlier grid column already claimed it: two grid
                ' columns named "X" map to "X" and "X_", while a column Tbl already had but no
                ' grid column took is reused.
                Do While Tbl.Columns.Contains(Nam) AndAlso Cols.Contains(Tbl.Columns(Nam)) : Nam &= "_" : Loop
                ' A grid column with no value type gives a String column; the caption is set only
                ' on columns created here.
                If Not Tbl.Columns.Contains(Nam) Then Tbl.Columns.Add(Nam, If(GrdCol.ValueType, GetType(String))).Caption = GrdCol.HeaderText
                Cols.Add(Tbl.Columns(Nam))
            Next
            For Each GrdRow As DataGridViewRow In Grd.Rows
                If GrdRow.IsNewRow Then Continue For
                Dim Row As DataRow = Tbl.NewRow()
                For Each GrdCol As DataGridViewColumn In Grd.Columns
                    Dim Val As Object = GrdRow.Cells(GrdCol.Index).Value
                    ' Null, DBNull, and empty text bound for a non-String column are skipped, so
                    ' those cells stay DBNull.
                    If Val IsNot Nothing AndAlso Not IsDBNull(Val) AndAlso Not (TypeOf Val Is String AndAlso CStr(Val) = "" AndAlso Cols(GrdCol.Index).DataType IsNot GetType(String)) Then
                        Row(Cols(GrdCol.Index)) = Val
                    End If
                Next
                Tbl.Rows.Add(Row)
            Next
        End Sub
#End Region

#Region " WORKBOOKS "
        ''' <summary>
        ''' Adds one table per worksheet (named as the sheet); the first used row gives the column names, cells are
        ''' read as text (numbers in invariant form).
        ''' </summary>
        <Extension>
        Public Sub LoadXLSx(ByVal DatSet As DataSet, ByVal XlsFil As String)
            Using Wbk As New XLWorkbook(XlsFil)
                For Each Wks As IXLWorksheet In Wbk.Worksheets
                    Dim Tbl As New DataTable(Wks.Name)
                    ' An empty sheet has no used range; it still yields a table, with no columns.
                    Dim Rng As IXLRange = Wks.RangeUsed
                    If Rng IsNot Nothing Then
                        Dim ColCnt As Integer = Rng.ColumnCount
                        For Col As Integer = 1 To ColCnt
                            ' The header text is trimmed; a blank header becomes "Column" and the
                            ' column number, and repeats get "_" added until unique.
                            Dim Nam As String = Rng.Cell(1, Col).GetFormattedString.Trim
                            If Nam = "" Then Nam = "Column" & Col
                            Do While Tbl.Columns.Contains(Nam) : Nam &= "_" : Loop
                            Tbl.Columns.Add(Nam, GetType(String))
                        Next
                        ' Rows and columns count from the used range, so the header is the first
                        ' used row even when that is not sheet row 1.
                        For RowIdx As Integer = 2 To Rng.RowCount
                            Dim Row As DataRow = Tbl.NewRow
                            For Col As Integer = 1 To ColCnt
                                Dim Cel As IXLCell = Rng.Cell(RowIdx, Col)
                                If Cel.IsEmpty Then Continue For
                                If Cel.DataType = XLDataType.Number Then
                                    ' Numbers are stored in round-trip invariant form (0.1 as
                                    ' "0.1"), ignoring the cell's display format; other cells use
                                    ' the formatted text.
                                    Row(Col - 1) = Cel.GetDouble.ToString("R", CultureInfo.InvariantCulture)
                                Else
                                    Row(Col - 1) = Cel.GetFormattedString
                                End If
                            Next
                            Tbl.Rows.Add(Row)
                        Next
                    End If
                    ' A table of the same name already in the set is replaced by the sheet's
                    ' table.
                    If DatSet.Tables.Contains(Tbl.TableName) Then DatSet.Tables.Remove(Tbl.TableName)
                    DatSet.Tables.Add(Tbl)
                Next
            End Using
        End Sub

        ''' <summary>
        ''' Writes one worksheet per table (header row of the column names, or of the captions when Captions is set,
        ''' then values; numbers and dates keep their type). An existing file is replaced only when Overwrite is set.
        ''' Returns False when nothing was written.
        ''' </summary>
        <Extension>
        Public Function SaveXLSx(ByVal DatSet As DataSet, ByVal XlsFil As String, ByVal Overwrite As Boolean, Optional ByVal Captions As Boolean = False) As Boolean
            If DatSet Is Nothing OrElse String.IsNullOrEmpty(XlsFil) Then Return False
            ' An existing file is kept when Overwrite is off, and False is returned.
            If File.Exists(XlsFil) AndAlso Not Overwrite Then Return False
            Try
                Using Wbk As New XLWorkbook
                    Dim Num As Integer = 0
                    For Each Tbl As DataTable In DatSet.Tables
                        Num += 1
                        ' Passes the characters Excel forbids in sheet names; an unnamed table is
                        ' called "Sheet" with its position.
                        Dim Nam As String = GenStrings.RemoveChars(If(String.IsNullOrEmpty(Tbl.TableName), "Sheet" & Num, Tbl.TableName), ":\/?*[]")
                        ' Excel limits sheet names to 31 characters.
                        If Nam.Length > 31 Then Nam = Nam.Substring(0, 31)
                        ' A name left empty or already used falls back to "Sheet" and the table's
                        ' position.
                        If Nam.Length = 0 OrElse Wbk.Worksheets.Contains(Nam) Then Nam = "Sheet" & Num
                        Dim Wks As IXLWorksheet = Wbk.Worksheets.Add(Nam)
                        For Col As Integer = 0 To Tbl.Columns.Count - 1
                            Wks.Cell(1, Col + 1).Value = If(Captions, Tbl.Columns(Col).Caption, Tbl.Columns(Col).ColumnName)
                        Next
                        For RowIdx As Integer = 0 To Tbl.Rows.Count - 1
                            For Col As Integer = 0 To Tbl.Columns.Count - 1
                                Dim Val As Object = Tbl.Rows(RowIdx)(Col)
                                Dim Cel As IXLCell = Wks.Cell(RowIdx + 2, Col + 1)
                                ' Null values leave the cell blank.
                                If Val Is DBNull.Value OrElse Val Is Nothing Then Continue For
                                Select Case True
                                    Case TypeOf Val Is Double, TypeOf Val Is Single, TypeOf Val Is Decimal, TypeOf Val Is Integer, TypeOf Val Is Long, TypeOf Val Is Short, TypeOf Val Is Byte
                                        ' Every numeric type becomes a Double so Excel stores a
                                        ' number rather than text.
                                        Cel.Value = Convert.ToDouble(Val, CultureInfo.InvariantCulture)
                                    Case TypeOf Val Is Boolean
                                        Cel.Value = CBool(Val)
                                    Case TypeOf Val Is Date
                                        Cel.Value = CDate(Val)
                                    Case Else
                                        Cel.Value = Convert.ToString(Val, CultureInfo.InvariantCulture)
                                End Select
                            Next
                        Next
                    Next
                    ' With no tables nothing is saved and no file is created.
                    If Num = 0 Then Return False
                    Wbk.SaveAs(XlsFil)
                End Using
                Return True
            Catch ex As IOException
                Return False
            End Try
        End Function
#End Region

    End Module

End Namespace
