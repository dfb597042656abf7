' Stand-in for the host's .NET API (Autodesk.Gis.Map and its ObjectData, Constants, Utilities, Project, ImportExport namespaces): object data tables attached to drawing objects.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcDb = Autodesk.AutoCAD.DatabaseServices

Namespace Autodesk.Gis.Map.Constants
    Public Enum DataType
        UnknownType = 0
        [Integer] = 1
        Real = 2
        Character = 3
        Point = 4
        Integer32 = 5
        Point3d = 6
    End Enum
    Public Enum OpenMode
        OpenForRead = 0
        OpenForWrite = 1
    End Enum
End Namespace

Namespace Autodesk.Gis.Map.Utilities
    ''' <summary>A typed value of an object data record.</summary>
    Public Class MapValue
        Public ReadOnly Property Type As Constants.DataType
        Friend Value As Object
        Private Sub New()
        End Sub
        Friend Sub New(ByVal Type As Constants.DataType)
            Me.Type = Type
            Select Case Type
                Case Constants.DataType.Integer, Constants.DataType.Integer32 : Value = 0
                Case Constants.DataType.Real : Value = 0.0
                Case Constants.DataType.Point, Constants.DataType.Point3d : Value = Point3d.Origin
                Case Else : Value = ""
            End Select
        End Sub
        Public Function Assign(ByVal V As String) As MapValue
            Value = If(V, "") : Return Me
        End Function
        Public Function Assign(ByVal V As Double) As MapValue
            Value = V : Return Me
        End Function
        Public Function Assign(ByVal V As Integer) As MapValue
            Value = V : Return Me
        End Function
        Public Function Assign(ByVal V As Point3d) As MapValue
            Value = V : Return Me
        End Function
        Public ReadOnly Property StrValue As String
            Get
                Return Convert.ToString(Value, Globalization.CultureInfo.InvariantCulture)
            End Get
        End Property
        Public ReadOnly Property Int32Value As Integer
            Get
                Return Convert.ToInt32(Value)
            End Get
        End Property
        Public ReadOnly Property DoubleValue As Double
            Get
                Return Convert.ToDouble(Value)
            End Get
        End Property
        Public ReadOnly Property Point As Point3d
            Get
                Return CType(Value, Point3d)
            End Get
        End Property
    End Class

    Public Class MapUtility
        Friend Sub New()
        End Sub
        Public Function NewODFieldDefinitions() As ObjectData.FieldDefinitions
            Return New ObjectData.FieldDefinitions()
        End Function
        Public Function NewODFieldDefinition() As ObjectData.FieldDefinition
            Return New ObjectData.FieldDefinition()
        End Function
    End Class
End Namespace

Namespace Autodesk.Gis.Map.ObjectData

    Public Class FieldDefinition
        Implements IDisposable
        Public Property Name As String = ""
        Public Property Description As String = ""
        Public Property Type As Constants.DataType
        Friend Sub New()
        End Sub
        Public Shared Function Create(ByVal Name As String, ByVal Description As String, ByVal Type As Constants.DataType) As FieldDefinition
            Return New FieldDefinition() With {.Name = Name, .Description = Description, .Type = Type}
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class FieldDefinitions
        Implements IEnumerable(Of FieldDefinition)
        Friend Items As New StateList(Of FieldDefinition)
        Friend Sub New()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Integer) As FieldDefinition
            Get
                Return Items(Index)
            End Get
        End Property
        Public Function AddColumn(ByVal Def As FieldDefinition, ByVal Index As Integer) As FieldDefinition
            If GetColumnIndex(Def.Name) >= 0 Then Throw New ArgumentException("column exists: " & Def.Name)
            Items.Insert(Math.Max(0, Math.Min(Index, Items.Count)), Def)
            Return Def
        End Function
        Public Function SetColumn(ByVal Def As FieldDefinition, ByVal Index As Integer) As FieldDefinition
            Items(Index) = Def
            Return Def
        End Function
        Public Function GetColumnIndex(ByVal Name As String) As Integer
            Return Items.FindIndex(Function(F) String.Equals(F.Name, Name, StringComparison.OrdinalIgnoreCase))
        End Function
        Public Sub RemoveColumn(ByVal Index As Integer)
            Items.RemoveAt(Index)
        End Sub
        Public Sub RemoveColumn(ByVal Name As String)
            Items.RemoveAt(GetColumnIndex(Name))
        End Sub
        Friend Function Copy() As FieldDefinitions
            Dim C As New FieldDefinitions()
            C.Items.AddRange(Items.Select(Function(F) FieldDefinition.Create(F.Name, F.Description, F.Type)))
            Return C
        End Function
        Public Function GetEnumerator() As IEnumerator(Of FieldDefinition) Implements IEnumerable(Of FieldDefinition).GetEnumerator
            Return Items.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>One record: a value per field of its table.</summary>
    Public Class Record
        Implements IEnumerable(Of Utilities.MapValue)
        Friend Values As New StateList(Of Utilities.MapValue)
        Friend Target As ObjectId
        Friend Owner As Table
        Private Sub New()
        End Sub
        Public Shared Function Create() As Record
            Return New Record()
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return Values.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Integer) As Utilities.MapValue
            Get
                Return Values(Index)
            End Get
        End Property
        Public ReadOnly Property TableName As String
            Get
                Return If(Owner Is Nothing, "", Owner.Name)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator(Of Utilities.MapValue) Implements IEnumerable(Of Utilities.MapValue).GetEnumerator
            Return Values.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>The records of one object in one table; RemoveRecord takes out the one the enumeration stands on.</summary>
    Public Class Records
        Implements IEnumerable(Of Record), IDisposable
        Private ReadOnly Owner As Table
        Private ReadOnly Items As List(Of Record)
        Private Current As Integer = -1
        Friend Sub New(ByVal Owner As Table, ByVal Items As List(Of Record))
            Me.Owner = Owner : Me.Items = Items
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
        Public Sub RemoveRecord()
            Dim I As Integer = Math.Max(0, Current)
            If I >= Items.Count Then Throw New InvalidOperationException("no record to remove")
            Owner.Data.Remove(Items(I))
            Items.RemoveAt(I)
            If Current >= 0 Then Current -= 1
        End Sub
        Public Function GetEnumerator() As IEnumerator(Of Record) Implements IEnumerable(Of Record).GetEnumerator
            Return New Walker(Me)
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
        Private Class Walker
            Implements IEnumerator(Of Record)
            Private ReadOnly R As Records
            Friend Sub New(ByVal R As Records)
                Me.R = R : R.Current = -1
            End Sub
            Public ReadOnly Property Current As Record Implements IEnumerator(Of Record).Current
                Get
                    Return R.Items(R.Current)
                End Get
            End Property
            Private ReadOnly Property Current1 As Object Implements IEnumerator.Current
                Get
                    Return Current
                End Get
            End Property
            Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
                R.Current += 1
                Return R.Current < R.Items.Count
            End Function
            Public Sub Reset() Implements IEnumerator.Reset
                R.Current = -1
            End Sub
            Public Sub Dispose() Implements IDisposable.Dispose
            End Sub
        End Class
    End Class

    ''' <summary>An object data table: its fields and the records attached to objects.</summary>
    Public Class Table
        Implements IDisposable
        Public Property Name As String = ""
        Public Property Description As String = ""
        Friend Fields As FieldDefinitions
        Friend Data As New StateList(Of Record)
        Friend Sub New()
        End Sub
        Public ReadOnly Property FieldDefinitions As FieldDefinitions
            Get
                Return Fields
            End Get
        End Property
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
        Public Sub InitRecord(ByVal Rec As Record)
            Rec.Values.Clear()
            For Each F As FieldDefinition In Fields
                Rec.Values.Add(New Utilities.MapValue(F.Type))
            Next
        End Sub
        Public Sub AddRecord(ByVal Rec As Record, ByVal Id As ObjectId)
            If Rec.Values.Count <> Fields.Count Then Throw New ArgumentException("the record does not fit the table " & Name)
            Dim Cpy As Record = Record.Create()
            Cpy.Values.AddRange(Rec.Values.Select(Function(V) New Utilities.MapValue(V.Type).Assign(V.StrValue)))
            For I As Integer = 0 To Rec.Values.Count - 1
                Cpy.Values(I).Value = Rec.Values(I).Value
            Next
            Cpy.Target = Id : Cpy.Owner = Me
            Data.Add(Cpy)
        End Sub
        ''' <summary>
        ''' Reserved, Mode and OpenErased are ignored in this stub, so the records come back the
        ''' same for any mode, unlike the host API, which opens them for read or for write as Mode
        ''' asks.
        ''' </summary>
        Public Function GetObjectTableRecords(ByVal Reserved As UInteger, ByVal Id As ObjectId, ByVal Mode As Constants.OpenMode, ByVal OpenErased As Boolean) As Records
            Return New Records(Me, Data.Where(Function(R) R.Target = Id).ToList())
        End Function
    End Class

    ''' <summary>The drawing's object data tables.</summary>
    Public Class Tables
        Friend ReadOnly Store As OdStore
        Friend Sub New(ByVal Store As OdStore)
            Me.Store = Store
        End Sub
        Private Function Find(ByVal Name As String) As Table
            Return Store.TableList.FirstOrDefault(Function(T) String.Equals(T.Name, Name, StringComparison.OrdinalIgnoreCase))
        End Function
        Default Public ReadOnly Property Item(ByVal Name As String) As Table
            Get
                Dim T As Table = Find(Name)
                If T Is Nothing Then Throw New ArgumentException("no object data table " & Name)
                Return T
            End Get
        End Property
        Public Function IsTableDefined(ByVal Name As String) As Boolean
            Return Find(Name) IsNot Nothing
        End Function
        Public Function GetTableNames() As Specialized.StringCollection
            Dim C As New Specialized.StringCollection()
            C.AddRange(Store.TableList.Select(Function(T) T.Name).ToArray())
            Return C
        End Function
        ''' <summary>
        ''' XData is ignored in this stub, which always keeps the table in its own store, unlike the
        ''' host API, where this flag chooses whether the table's records are stored as extended
        ''' entity data.
        ''' </summary>
        Public Function Add(ByVal Name As String, ByVal Fields As FieldDefinitions, ByVal Description As String, ByVal XData As Boolean) As Boolean
            If IsTableDefined(Name) Then Throw New ArgumentException("object data table exists: " & Name)
            Store.TableList.Add(New Table() With {.Name = Name, .Description = If(Description, ""), .Fields = Fields.Copy()})
            Return True
        End Function
        ''' <summary>New fields; records keep their values by field name, new fields start empty.</summary>
        Public Function UpdateTable(ByVal Name As String, ByVal Fields As FieldDefinitions) As Boolean
            Dim T As Table = Item(Name)
            Dim Old As FieldDefinitions = T.Fields
            T.Fields = Fields.Copy()
            For Each R As Record In T.Data
                Dim Vals As New List(Of Utilities.MapValue)
                For Each F As FieldDefinition In T.Fields
                    Dim K As Integer = Old.GetColumnIndex(F.Name)
                    Dim V As New Utilities.MapValue(F.Type)
                    If K >= 0 Then V.Value = R.Values(K).Value
                    Vals.Add(V)
                Next
                R.Values.Clear() : R.Values.AddRange(Vals)
            Next
            Return True
        End Function
        Public Function RemoveTable(ByVal Name As String) As Boolean
            Return Store.TableList.Remove(Item(Name))
        End Function
        Public Function RenameTable(ByVal OldName As String, ByVal NewName As String) As Boolean
            If IsTableDefined(NewName) Then Throw New ArgumentException("object data table exists: " & NewName)
            Item(OldName).Name = NewName
            Return True
        End Function
    End Class

    ''' <summary>Stand-in's own: a drawing's object data, kept in its named-objects dictionary.</summary>
    Friend Class OdStore
        Inherits AcDb.DBObject
        Friend Const Key As String = "MAP_STANDIN_OBJECT_DATA"
        Friend TableList As New StateList(Of Table)
        Friend Shared Function ForDb(ByVal Db As Database) As OdStore
            Dim Nod As DBDictionary = CType(Db.NamedObjectsDictionaryId.Target, DBDictionary)
            If Nod.Contains(Key) Then Return CType(Nod.GetAt(Key).Target, OdStore)
            Dim S As New OdStore()
            Nod.SetAt(Key, S)
            Return S
        End Function
    End Class

End Namespace

Namespace Autodesk.Gis.Map.Project
    ''' <summary>The Map project of the active drawing.</summary>
    Public Class ProjectModel
        Private ReadOnly Db As Database
        Friend Sub New(ByVal Db As Database)
            Me.Db = Db
        End Sub
        Public ReadOnly Property ODTables As ObjectData.Tables
            Get
                Return New ObjectData.Tables(ObjectData.OdStore.ForDb(Db))
            End Get
        End Property
        Public ReadOnly Property MapUtility As Utilities.MapUtility
            Get
                Return New Utilities.MapUtility()
            End Get
        End Property
    End Class
End Namespace

Namespace Autodesk.Gis.Map.ImportExport
    ''' <summary>The Map importer. No import format is served by the stand-in: Import says so.</summary>
    Public Class Importer
        Public ReadOnly Property FormatName As String = ""
        Public ReadOnly Property FileName As String = ""
        Friend Sub New()
        End Sub
        Public Sub Init(ByVal FormatName As String, ByVal FileName As String)
            _FormatName = FormatName : _FileName = FileName
        End Sub
        Public Function Import() As Object
            Throw New NotSupportedException("the stand-in's Map importer reads no " & FormatName & " files")
        End Function
        Public Function Import(ByVal UseTransaction As Boolean) As Object
            Return Import()
        End Function
    End Class
End Namespace

Namespace Autodesk.Gis.Map
    Public Class MapApplication
        Friend Sub New()
        End Sub
        Public ReadOnly Property ActiveProject As Project.ProjectModel
            Get
                Dim Db As Database = Applications.ActiveDatabase
                If Db Is Nothing Then Throw New InvalidOperationException("no active drawing")
                Return New Project.ProjectModel(Db)
            End Get
        End Property
        Public ReadOnly Property Importer As ImportExport.Importer = New ImportExport.Importer()
    End Class

    Public NotInheritable Class HostMapApplicationServices
        Private Shared ReadOnly App As New MapApplication()
        Private Sub New()
        End Sub
        Public Shared ReadOnly Property Application As MapApplication
            Get
                Return App
            End Get
        End Property
    End Class
End Namespace
