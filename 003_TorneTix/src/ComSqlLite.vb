Imports Community.CsharpSqlite.SQLiteClient

Module ComSqlLite
    '   Testing area.
    Sub Test()

        Dim LnzLst() As Byte = Nothing
        '   See https://www.connectionstrings.com/sqlite/ 

        Dim DBPth As String = "D:\Temp\TestFile.sqlite"
        Dim ConStr As String = "Data Source=" & DBPth

    End Sub

    '   Get the DataSet from specified .SqlLit file.

    Function GetSqlDataSet(ByVal FilNam As String) As System.Data.DataSet
        Dim ConStr As String = "Data Source=" & FilNam
        Dim TmpSet As New DataSet
        ' The data set is named after the file without its extension, so D:\Temp\Roads.sqlite
        ' gives Roads.
        TmpSet.DataSetName = System.IO.Path.GetFileNameWithoutExtension(FilNam)
        ' Constraints are not checked during loading, so rows with duplicate or null key values do
        ' not throw.
        TmpSet.EnforceConstraints = False
        '   Open the database and make a table definition && data set for each existing table.
        Using Cnn As New SqliteConnection(ConStr)
            Cnn.Open()
            '   Make a table definition && data set for each existing table.
            Dim QryTab As DataTable = Cnn.GetSchema("Tables")
            For QryRec As Integer = 0 To QryTab.Rows.Count - 1
                ' Column index 2 of each schema row is used as the table name.
                Dim RowNam As String = QryTab.Rows(QryRec)(2).ToString
                '   Make a table definition for each valid table.
                Dim EdtTab As DataTable = TmpSet.Tables.Add
                EdtTab.TableName = RowNam
                ' Embedded double quotes are doubled inside the quoted name, so My"Tab becomes
                ' "My""Tab" and names with spaces or quotes still parse.
                Using cmd As New SqliteCommand("PRAGMA table_info(""" & RowNam.Replace("""", """""") & """)", Cnn)
                Using rdr As SqliteDataReader = cmd.ExecuteReader()
                    ' The first Read happens here, so the Loop Until test moves to the next row. A
                    ' table that reports no columns skips this block.
                    If rdr.HasRows AndAlso rdr.Read() Then
                        Do
                            Dim ColNam As String = rdr.GetString(rdr.GetOrdinal("name"))
                            Dim ColTyp As String = rdr.GetString(rdr.GetOrdinal("type"))
                            ' Declared types are matched without regard to case. Types starting
                            ' with CHAR, such as CHAR(12), become String, and any other type
                            ' becomes Object.
                            Select Case ColTyp.ToUpper
                                '                       BIGINT BLOB BOOLEAN
                                Case "BIGINT"
                                    EdtTab.Columns.Add(ColNam, GetType(Long))
                                Case "BLOB"
                                    EdtTab.Columns.Add(ColNam, GetType(Object))
                                Case "BOOLEAN"
                                    EdtTab.Columns.Add(ColNam, GetType(Boolean))
                                        '                       DECIMAL DOUBLE FLOAT NUMERIC REAL
                                Case "DECIMAL", "DOUBLE", "FLOAT", "NUMERIC", "REAL"
                                    EdtTab.Columns.Add(ColNam, GetType(Double))
                                        '                       INT INTEGER
                                Case "INT", "INTEGER"
                                    EdtTab.Columns.Add(ColNam, GetType(Integer))
                                Case "TEXT"
                                    EdtTab.Columns.Add(ColNam, GetType(String))
                                Case Else
                                    If ColTyp.ToUpper.StartsWith("CHAR") Then
                                        EdtTab.Columns.Add(ColNam, GetType(String))
                                    Else
                                        EdtTab.Columns.Add(ColNam, GetType(Object))
                                    End If
                            End Select
                        Loop Until Not rdr.Read()
                    End If
                End Using
                End Using
                '   Fill the table with data.
                Dim SelCmd As String = "SELECT * FROM """ & RowNam.Replace("""", """""") & """"
                Using SqlCmd As New SqliteCommand(SelCmd, Cnn)
                    Using SqlRdr As SqliteDataReader = SqlCmd.ExecuteReader
                        ' Load fills the columns defined above in this table.
                        EdtTab.Load(SqlRdr)
                    End Using
                End Using
            Next QryRec
            Cnn.Close()
        End Using
        Return TmpSet
    End Function

    '   Write the DataSet to the specified .SqlLit file.

    Sub PutSqlDataSet(ByVal FilNam As String, ByVal DatSet As DataSet)
        '   Delete .sqlite file if it already exists.
        If IO.File.Exists(FilNam) Then IO.File.Delete(FilNam)
        ' This changes the caller's data set and is not restored afterwards.
        DatSet.EnforceConstraints = False
        Dim ConStr As String = "Data Source=" & FilNam
        '   Open the database and create table && insert the data from the existing data table.
        Using Cnn As New SqliteConnection(ConStr)
            Cnn.Open()
            For Each dt1 As DataTable In DatSet.Tables
                Dim ColNam As String = ""
                Dim CmdTxt As String = ""
                Dim TabNam As String = """" & dt1.TableName.Replace("""", """""") & """"
                ' Table and column names go into the SQL double-quoted, with embedded double
                ' quotes doubled.
                CmdTxt &= "CREATE TABLE " & TabNam & " ("
                For t2 As Integer = 0 To dt1.Columns.Count - 1
                    '           Insert a comma between each field.
                    CmdTxt &= IIf(t2 > 0, ", ", "")
                    Dim col As DataColumn = dt1.Columns(t2)
                    Dim QtdNam As String = """" & col.ColumnName.Replace("""", """""") & """"
                    '           See https://www.connectionstrings.com/store-and-retrieve-from-sqlite/
                    '           double integer bigint blob char
                    '           If System.Double then use double.
                    If col.DataType Is GetType(System.Double) Then
                        CmdTxt &= QtdNam & " double"
                        '           If System.Int32 then use integer.
                    ElseIf col.DataType Is GetType(System.Int32) Then
                        CmdTxt &= QtdNam & " integer"
                        '           If System.Int64 then use bigint.
                    ElseIf col.DataType Is GetType(System.Int64) Then
                        CmdTxt &= QtdNam & " bigint"
                        '           If System.String then use char.
                    ElseIf col.DataType Is GetType(System.String) Then
                        Dim LenByt As Integer = 0
                        ' A non-empty default value sets the char length. Otherwise the longest
                        ' text wins, so values A1 and B200 give char(4), and an empty table gives
                        ' char(0).
                        If col.DefaultValue IsNot Nothing Then
                            If col.DefaultValue.ToString.Length > 0 Then LenByt = col.DefaultValue.ToString.Length
                        End If
                        '   Calculate the maximum length if not already set.
                        If LenByt = 0 Then
                            For cRow As Integer = 0 To dt1.Rows.Count - 1
                                ' A DBNull value gives an empty string, so it counts as length 0.
                                Dim ColTxt As String = dt1.Rows(cRow).Item(col.ColumnName).ToString
                                LenByt = Math.Max(ColTxt.Length, LenByt)
                            Next cRow
                        End If
                        '   Insert the char variable with length.
                        CmdTxt &= QtdNam & " char(" & LenByt.ToString & ")"
                    ElseIf col.DataType Is GetType(System.Boolean) Then
                        CmdTxt &= QtdNam & " boolean"
                    Else
                        CmdTxt &= QtdNam & " blob"
                    End If
                    '           Add each column name as a field.
                    ColNam &= IIf(ColNam.Length > 0, ",", "")
                    ColNam &= QtdNam
                Next t2
                CmdTxt &= ") "
                Using SqlCmd As New SqliteCommand(CmdTxt, Cnn)
                    '           Create the table with columns.
                    SqlCmd.ExecuteNonQuery()
                    '           Insert the data in the table.
                    Using trans As SqliteTransaction = Cnn.BeginTransaction()
                        ' All inserts for one table share one transaction and are committed once,
                        ' after the last row.
                        For RowDat As Integer = 0 To dt1.Rows.Count - 1
                            '           Start the insert activity.
                            CmdTxt = "Insert into " & TabNam & " (" & ColNam & ") values("
                            '           Add each column as an item to insert.
                            For t2 As Integer = 0 To dt1.Columns.Count - 1
                                '               Insert a comma between each field.
                                CmdTxt &= IIf(t2 > 0, ",", "")
                                ' A null is written as NULL and a boolean as 1 or 0, as SQLite keeps them.
                                ' Every other value is quoted text with single quotes doubled, so O'Neil
                                ' becomes 'O''Neil'. Numbers use the invariant culture.
                                Dim ItmVal As Object = dt1.Rows(RowDat).Item(t2)
                                If ItmVal Is DBNull.Value Then
                                    CmdTxt &= "NULL"
                                ElseIf TypeOf ItmVal Is Boolean Then
                                    CmdTxt &= If(CBool(ItmVal), "1", "0")
                                Else
                                    CmdTxt &= "'" & System.Convert.ToString(ItmVal, System.Globalization.CultureInfo.InvariantCulture).Replace("'", "''") & "'"
                                End If
                            Next
                            CmdTxt &= ")"
                            ' The command that created the table is reused for each insert by
                            ' replacing its text.
                            SqlCmd.CommandText = CmdTxt
                            SqlCmd.ExecuteNonQuery()
                        Next RowDat
                        trans.Commit()
                    End Using
                End Using
            Next
            Cnn.Close()
        End Using
    End Sub

End Module
