' Stand-in for the Community.CsharpSqlite.SQLiteClient library (called members only): each class hands on to Mono.Data.Sqlite.
Imports System.Data
Imports System.Data.Common
Imports MDS = Mono.Data.Sqlite

Namespace Community.CsharpSqlite.SQLiteClient

    ''' <summary>
    ''' Each wrapper owns one Mono.Data.Sqlite object, and disposing the wrapper disposes that
    ''' object. The connection exposes its Mono connection as a Friend field, so SqliteCommand can
    ''' build its Mono command on that same connection. BeginTransaction and ExecuteReader wrap the
    ''' Mono transaction and reader they get back, so callers only ever see these classes.
    ''' </summary>
    Public Class SqliteConnection
        Implements IDisposable
        Friend ReadOnly Inner As MDS.SqliteConnection

        Public Sub New(ConnectionString As String)
            Inner = New MDS.SqliteConnection(ConnectionString)
        End Sub

        Public Sub Open()
            Inner.Open()
        End Sub

        Public Sub Close()
            Inner.Close()
        End Sub

        Public Function GetSchema(CollectionName As String) As DataTable
            Return Inner.GetSchema(CollectionName)
        End Function

        Public Function BeginTransaction() As SqliteTransaction
            Return New SqliteTransaction(Inner.BeginTransaction())
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub
    End Class

    Public Class SqliteTransaction
        Implements IDisposable
        Private ReadOnly Inner As MDS.SqliteTransaction

        Friend Sub New(Trans As MDS.SqliteTransaction)
            Inner = Trans
        End Sub

        Public Sub Commit()
            Inner.Commit()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub
    End Class

    Public Class SqliteCommand
        Implements IDisposable
        Private ReadOnly Inner As MDS.SqliteCommand

        Public Sub New(CommandText As String, Connection As SqliteConnection)
            Inner = New MDS.SqliteCommand(CommandText, Connection.Inner)
        End Sub

        Public Property CommandText As String
            Get
                Return Inner.CommandText
            End Get
            Set(value As String)
                Inner.CommandText = value
            End Set
        End Property

        Public Function ExecuteNonQuery() As Integer
            Return Inner.ExecuteNonQuery()
        End Function

        Public Function ExecuteReader() As SqliteDataReader
            Return New SqliteDataReader(Inner.ExecuteReader())
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub
    End Class

    ' A data reader (DataTable.Load takes it as an IDataReader); every member hands on to Mono's reader.
    Public Class SqliteDataReader
        Inherits DbDataReader
        Private ReadOnly Inner As MDS.SqliteDataReader

        Friend Sub New(Reader As MDS.SqliteDataReader)
            Inner = Reader
        End Sub

        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return Inner.HasRows
            End Get
        End Property
        Public Overrides Function Read() As Boolean
            Return Inner.Read()
        End Function
        Public Overrides Function GetOrdinal(name As String) As Integer
            Return Inner.GetOrdinal(name)
        End Function
        Public Overrides Function GetString(ordinal As Integer) As String
            Return Inner.GetString(ordinal)
        End Function
        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return Inner.FieldCount
            End Get
        End Property
        Default Public Overrides ReadOnly Property Item(ordinal As Integer) As Object
            Get
                Return Inner.Item(ordinal)
            End Get
        End Property
        Default Public Overrides ReadOnly Property Item(name As String) As Object
            Get
                Return Inner.Item(name)
            End Get
        End Property
        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return Inner.RecordsAffected
            End Get
        End Property
        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return Inner.IsClosed
            End Get
        End Property
        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return Inner.Depth
            End Get
        End Property
        Public Overrides Function NextResult() As Boolean
            Return Inner.NextResult()
        End Function
        Public Overrides Function GetSchemaTable() As DataTable
            Return Inner.GetSchemaTable()
        End Function
        Public Overrides Sub Close()
            Inner.Close()
        End Sub
        Public Overrides Function GetBoolean(ordinal As Integer) As Boolean
            Return Inner.GetBoolean(ordinal)
        End Function
        Public Overrides Function GetByte(ordinal As Integer) As Byte
            Return Inner.GetByte(ordinal)
        End Function
        Public Overrides Function GetBytes(ordinal As Integer, dataOffset As Long, buffer() As Byte, bufferOffset As Integer, length As Integer) As Long
            Return Inner.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function
        Public Overrides Function GetChar(ordinal As Integer) As Char
            Return Inner.GetChar(ordinal)
        End Function
        Public Overrides Function GetChars(ordinal As Integer, dataOffset As Long, buffer() As Char, bufferOffset As Integer, length As Integer) As Long
            Return Inner.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function
        Public Overrides Function GetDataTypeName(ordinal As Integer) As String
            Return Inner.GetDataTypeName(ordinal)
        End Function
        Public Overrides Function GetDateTime(ordinal As Integer) As Date
            Return Inner.GetDateTime(ordinal)
        End Function
        Public Overrides Function GetDecimal(ordinal As Integer) As Decimal
            Return Inner.GetDecimal(ordinal)
        End Function
        Public Overrides Function GetDouble(ordinal As Integer) As Double
            Return Inner.GetDouble(ordinal)
        End Function
        Public Overrides Function GetEnumerator() As IEnumerator
            Return DirectCast(Inner, IEnumerable).GetEnumerator()
        End Function
        Public Overrides Function GetFieldType(ordinal As Integer) As Type
            Return Inner.GetFieldType(ordinal)
        End Function
        Public Overrides Function GetFloat(ordinal As Integer) As Single
            Return Inner.GetFloat(ordinal)
        End Function
        Public Overrides Function GetGuid(ordinal As Integer) As Guid
            Return Inner.GetGuid(ordinal)
        End Function
        Public Overrides Function GetInt16(ordinal As Integer) As Short
            Return Inner.GetInt16(ordinal)
        End Function
        Public Overrides Function GetInt32(ordinal As Integer) As Integer
            Return Inner.GetInt32(ordinal)
        End Function
        Public Overrides Function GetInt64(ordinal As Integer) As Long
            Return Inner.GetInt64(ordinal)
        End Function
        Public Overrides Function GetName(ordinal As Integer) As String
            Return Inner.GetName(ordinal)
        End Function
        Public Overrides Function GetValue(ordinal As Integer) As Object
            Return Inner.GetValue(ordinal)
        End Function
        Public Overrides Function GetValues(values() As Object) As Integer
            Return Inner.GetValues(values)
        End Function
        Public Overrides Function IsDBNull(ordinal As Integer) As Boolean
            Return Inner.IsDBNull(ordinal)
        End Function
        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Inner.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
