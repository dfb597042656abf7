Imports System.Data
Imports System.IO
Imports DotNetSupp

''' <summary>The support library's rules the plug-in's callers rest on.</summary>
Public Class DotNetSuppTests

    ''' <summary>
    ''' Values written with RegPutValue come back through RegGetValue as string, Boolean and Double,
    ''' and any key not yet written returns the default passed in.
    ''' </summary>
    <Fact>
    Public Sub RegistryRoundTripGivesDefaultsWhenAbsent()
        ' A new GUID in the section name keeps earlier runs from leaving values behind, so the
        ' first reads here see only the defaults.
        Dim Sec As String = "DnsTest" & Guid.NewGuid.ToString("N")
        Assert.Equal("Forward", CStr(GenRegistry.RegGetValue("C3DTools", Sec, "PriOpt", "Forward")))
        Assert.Equal(1.5, CDbl(GenRegistry.RegGetValue("C3DTools", Sec, "StaVal", 1.5)))
        GenRegistry.RegPutValue("C3DTools", Sec, "PriOpt", "Backward")
        GenRegistry.RegPutValue("C3DTools", Sec, "UseIt", True)
        GenRegistry.RegPutValue("C3DTools", Sec, "StaVal", 12.25)
        Assert.Equal("Backward", CStr(GenRegistry.RegGetValue("C3DTools", Sec, "PriOpt", "Forward")))
        Assert.True(CBool(GenRegistry.RegGetValue("C3DTools", Sec, "UseIt", False)))
        Assert.Equal(12.25, CDbl(GenRegistry.RegGetValue("C3DTools", Sec, "StaVal", 0.0)))
        ' "Other" is never written, so it still returns the default 7 after the other puts.
        Assert.Equal(7, CInt(GenRegistry.RegGetValue("C3DTools", Sec, "Other", 7)))
    End Sub

    <Fact>
    Public Sub NumbersParseRoundAndCompare()
        ' Thousands separators are accepted, and text that is not a number parses to 0 rather than
        ' throwing.
        Assert.Equal(1234.5, GenStrings.ToDouble("1,234.5"))
        Assert.Equal(-0.25, "-0.25".ToDouble)
        Assert.Equal(0.0, GenStrings.ToDouble("abc"))
        Assert.Equal(0.1, GenSingle.ToDouble(0.1F))
        Assert.Equal(42, GenStrings.ToInteger(" 42 "))
        ' "2.6" gives 3, so ToInteger rounds rather than truncating.
        Assert.Equal(3, GenStrings.ToInteger("2.6"))
        ' With tolerance 0.0001, 1.00001 differs by 0.00001 and counts as equal; 1.01 differs by
        ' 0.01 and does not.
        Assert.True(GenDouble.FuzzEqual(1.00001, 1.0, 0.0001))
        Assert.False(GenDouble.FuzzEqual(1.01, 1.0, 0.0001))
        Assert.Equal(2.35, GenDouble.RoundTo(2.345, 2))
        ' A negative increment rounds down, a positive one up.
        Assert.Equal(1000.0, GenDouble.RoundBy(1234.5, -1000))
        Assert.Equal(2000.0, GenDouble.RoundBy(1234.5, 1000))
        ' Dividing by zero yields 0 instead of infinity or an exception.
        Assert.Equal(0.0, GenDouble.DivideBy(5, 0))
        ' The four values sort to 1, 2, 3, 4; with an even count the median is the mean of the
        ' middle pair, (2 + 3) / 2 = 2.5.
        Assert.Equal(2.5, GenDouble.Median(New List(Of Double) From {4, 1, 2, 3}))
        Assert.Equal(10.0, GenDouble.Variance(110, 100), 9)
        ' Three decimals give the ".000" part; True adds the "#,##" grouping.
        Assert.Equal("#,##0.000", GenFormat.FormatStr(3, True))
        ' 1234.567 splits into 12 hundreds before the plus and 34.567 after it, rounded to two
        ' places as 34.57.
        Assert.Equal("12+34.57", GenFormat.FmtStation(1234.567, 2))
    End Sub

    <Fact>
    Public Sub AnglesAndBearingsConvertBothWays()
        ' DDD.MMSS input: 45.3015 is 45°30'15".
        Assert.Equal(45.504166666666663, GenConvert.Dms2DD("45.3015"), 9)
        ' The same angle written with degree, minute and second marks parses to the same decimal
        ' degrees, 45 + 30/60 + 15/3600.
        Assert.Equal(45.504166666666663, GenConvert.Dms2DD("45°30'15"""), 9)
        Assert.Equal("45°30'15""", GenFormat.FmtDmsAng(45.504166666666663, 0))
        ' For -33.51, 0.51 × 60 = 30.6 minutes and 0.6 × 60 = 36 seconds; the seconds show two
        ' decimals and the sign is kept.
        Assert.Equal("-33°30'36.00""", GenConvert.Dd2Dms(-33.51, 2))
        ' Azimuth 135 is S45E; the formatted bearing parses back to the same azimuth.
        Dim Brg As String = GenFormat.FmtBearing(135.0, 0, 0)
        Assert.Equal("S45°00'00""E", Brg)
        Assert.Equal(135.0, GenConvert.Brg2Az(Brg), 9)
        Assert.Equal(315.0, GenConvert.Brg2Az("N45.0000W"), 9)
        ' "320.3000" yields 200.5, which is 180 plus 20°30' with 20.3000 read as DDD.MMSS.
        Assert.Equal(200.5, GenConvert.BrgQua2Az("320.3000"), 9)
        ' Azimuth 90 (east) is math angle 0; azimuth 0 (north) is π/2.
        Assert.Equal(0.0, GenMath.Azimuth2Math(90.0), 9)
        Assert.Equal(Math.PI / 2, GenMath.Azimuth2Math(0.0), 9)
        Assert.Equal(0.0, GenMath.Math2Azimuth(Math.PI / 2), 9)
        ' A negative azimuth wraps into the 0 to 360 range: -10 + 360 = 350.
        Assert.Equal(350.0, GenMath.AzimuthNormal(-10.0), 9)
        Assert.Equal(180.0, GenConvert.Rad2Deg(Math.PI), 9)
    End Sub

    <Fact>
    Public Sub StringsSplitStripAndCase()
        ' With an empty separator the text after the last dot comes back; when the separator is
        ' absent, the whole string is returned.
        Assert.Equal("CogoPoint", GenStrings.SplitLast("Autodesk.Civil.DatabaseServices.CogoPoint", ""))
        Assert.Equal("c", GenStrings.SplitLast("a|b|c", "|"))
        Assert.Equal("a", GenStrings.SplitFirst("a|b|c", "|"))
        Assert.Equal("none", GenStrings.SplitLast("none", "|"))
        Assert.True(GenStrings.IsValid("x"))
        ' Whitespace-only text counts as invalid, as does Nothing.
        Assert.False("  ".IsValid)
        Assert.True(GenStrings.IsInvalid(Nothing))
        Assert.Equal("a b c", GenStrings.StripDouble("a   b  c"))
        Assert.Equal("Elevations", GenStrings.Extract("<x>Elevations</x>", "<x>", "</x>"))
        ' "1" is padded on the left with spaces to three characters.
        Assert.Equal("  1", GenStrings.RightChars("1", 3, " "))
        Assert.Equal("ABC", GenStrings.ToCase("abc", GenStrings.CaseMethod.UPPERCASE))
        Assert.Equal("ABC", "abc".ToCase(GenStrings.CaseMethod.CmUpper))
        Assert.Equal("Hello World", GenStrings.ToCase("hELLO wORLD", GenStrings.CaseMethod.Title))
        Assert.Equal("Hello world", GenStrings.ToCase("hELLO wORLD", GenStrings.CaseMethod.CmSentence))
        ' Numbers sort first, then letters, and "P2" precedes "P10", so digit runs compare by
        ' value.
        Dim Lst As New List(Of String) From {"P10", "P2", "A", "1"}
        GenStrings.SortNumericAlpha(Lst)
        Assert.Equal(New List(Of String) From {"1", "A", "P2", "P10"}, Lst)
        ' "A" is already present, so adding "a" is skipped; the check ignores case and the count
        ' stays 4.
        GenStrings.CheckAdd(Lst, "a")
        Assert.Equal(4, Lst.Count)
        ' Items are trimmed of the spaces around the commas.
        Assert.Equal(New List(Of String) From {"1", "2", "3"}, GenStrings.ToList("1, 2,3", ","))
        Dim A As Integer = 1, B As Integer = 2
        GenSystem.SwapWith(A, B)
        Assert.Equal(2, A)
        ' The listed extensions have no dot and are lower case, yet ".GRD" matches.
        Assert.True(GenSystem.ExtContains(New List(Of String) From {"grd", "asc"}, ".GRD"))
        ' Only the first four characters, which hold the year, are checked.
        Assert.Equal("2024", GenDateTime.DateTimeKey(New Date(2024, 5, 6, 7, 8, 9)).Substring(0, 4))
    End Sub

    <Fact>
    Public Sub DataTableHelpersAnalyzeAndRoundTrip()
        Dim Dic As New Dictionary(Of String, List(Of String)) From {
            {"AREA", New List(Of String) From {"12.5", "100.25"}},
            {"NAME", New List(Of String) From {"Lot 1", "Lot 22"}},
            {"COUNT", New List(Of String) From {"3", "14"}}}
        ' The fields follow the dictionary's insertion order: "100.25" gives AREA 2 decimals, "Lot
        ' 22" gives NAME a width of 6, and COUNT's whole numbers give 0 decimals.
        Dim Flds As List(Of GenDataTable.DataField) = GenDataTable.FieldAnalyze(Dic)
        Assert.Equal("N", Flds(0).FldTyp) : Assert.Equal(2, Flds(0).FldDec)
        Assert.Equal("C", Flds(1).FldTyp) : Assert.Equal(6, Flds(1).FldLen)
        Assert.Equal("N", Flds(2).FldTyp) : Assert.Equal(0, Flds(2).FldDec)

        Dim Tbl As New DataTable("Pts")
        Tbl.Columns.Add("Number", GetType(String)) : Tbl.Columns.Add("Elev", GetType(String))
        Tbl.Rows.Add("1", "10.5") : Tbl.Rows.Add("2", "11.25") : Tbl.Rows.Add("", "")
        ' The third row has only empty cells and is dropped.
        GenDataTable.PurgeEmptyRows(Tbl)
        Assert.Equal(2, Tbl.Rows.Count)
        ' The result is a table whose column types come from the text: whole numbers become
        ' Integer and decimals become Double.
        Dim Typed As DataTable = GenDataTable.FieldAnalyze(Tbl)
        Assert.Equal(GetType(Integer), Typed.Columns("Number").DataType)
        Assert.Equal(GetType(Double), Typed.Columns("Elev").DataType)

        Dim Dir As String = Path.Combine(Path.GetTempPath, "dnstest" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Dir)
        Try
            Dim DatFil As String = Path.Combine(Dir, "a.dtz")
            ' The table name and the typed values survive the save and load, so the second row's
            ' Elev reads back as 11.25.
            GenDataTable.SaveData(Typed, DatFil)
            Dim Back As New DataTable
            GenDataTable.LoadData(Back, DatFil)
            Assert.Equal("Pts", Back.TableName)
            Assert.Equal(11.25, CDbl(Back.Rows(1)("Elev")))

            Dim CsvFil As String = Path.Combine(Dir, "a.csv")
            ' The untyped table is written here, and the CSV load returns its cells as the text
            ' "10.5".
            GenDataTable.SaveCSV(Tbl, CsvFil)
            Dim Csv As New DataTable
            GenDataTable.LoadCSV(Csv, CsvFil)
            Assert.Equal("10.5", Csv.Rows(0)("Elev"))

            Dim DbfFil As String = Path.Combine(Dir, "a.dbf")
            GenDataTable.SaveDBF(Typed, DbfFil)
            Dim DbfLst As List(Of GenDataTable.DataField) = GenDataTable.DbfFields(DbfFil)
            ' Field names come back upper case, and Elev is numeric.
            Assert.Equal(New String() {"NUMBER", "ELEV"}, DbfLst.Select(Function(f) f.FldNam).ToArray)
            Assert.Equal("N", DbfLst(1).FldTyp)
        Finally
            ' The temp folder is removed even when an assertion fails.
            Directory.Delete(Dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub WorkbookRoundTrip()
        Dim Dir As String = Path.Combine(Path.GetTempPath, "dnsxls" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Dir)
        Try
            Dim Tbl As New DataTable("Keys")
            Tbl.Columns.Add("Code", GetType(String)) : Tbl.Columns.Add("Size", GetType(Double))
            Tbl.Rows.Add("TREE*", 2.5) : Tbl.Rows.Add("MH", 10)
            Dim OutSet As New DataSet : OutSet.Tables.Add(Tbl)
            Dim XlsFil As String = Path.Combine(Dir, "keys.xlsx")
            ' A first save to a new path returns True; a second call with False on the
            ' now-existing file returns False.
            Assert.True(OutSet.SaveXLSx(XlsFil, True))
            Assert.False(GenDataTable.SaveXLSx(OutSet, XlsFil, False))
            Dim InSet As New DataSet
            InSet.LoadXLSx(XlsFil)
            Dim Got As DataTable = InSet.Tables("Keys")
            Assert.Equal(2, Got.Rows.Count)
            Assert.Equal("TREE*", Got.Rows(0)("Code"))
            ' Size is read as text and parsed, so the check holds whatever cell type the load
            ' produces.
            Assert.Equal(2.5, GenStrings.ToDouble(CStr(Got.Rows(0)("Size"))))
            Assert.Equal(10.0, GenStrings.ToDouble(CStr(Got.Rows(1)("Size"))))
        Finally
            Directory.Delete(Dir, True)
        End Try
    End Sub

End Class
