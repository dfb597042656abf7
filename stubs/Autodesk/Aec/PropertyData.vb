' Stand-in for the host's .NET API (Autodesk.Aec.DatabaseServices, Autodesk.Aec.PropertyData(.DatabaseServices)): property set definitions and the property sets attached to objects.
Imports Autodesk.AutoCAD.DatabaseServices
Imports AcDb = Autodesk.AutoCAD.DatabaseServices

Namespace Autodesk.Aec.DatabaseServices

    ''' <summary>A named record of an AEC dictionary.</summary>
    Public Class DictionaryRecord
        Inherits AcDb.DBObject
        Public Property Name As String = ""
        Public Property Description As String = ""
    End Class

    ''' <summary>An AEC entity (wall, slab …): the curve it is laid along.</summary>
    Public Class Entity
        Inherits AcDb.Entity
        Friend Path As AcDb.Curve
        Friend Sub New()
        End Sub
        Public ReadOnly Property BaseCurve As AcDb.Curve
            Get
                If Path Is Nothing Then Throw New Autodesk.AutoCAD.Runtime.Exception(Autodesk.AutoCAD.Runtime.ErrorStatus.NotApplicable, "no base curve")
                Return CType(Path.Clone(), AcDb.Curve)
            End Get
        End Property
    End Class

End Namespace

Namespace Autodesk.Aec.PropertyData

    Public Enum DataType
        [Integer] = 0
        Real = 1
        Text = 2
        TrueFalse = 3
        AutoIncrement = 4
        AlphaIncrement = 5
        List = 6
        Graphic = 7
    End Enum

End Namespace

Namespace Autodesk.Aec.PropertyData.DatabaseServices

    ''' <summary>One property of a property set definition.</summary>
    Public Class PropertyDefinition
        Implements IDisposable
        Public Property Name As String = ""
        Public Property Description As String = ""
        Public Property DataType As Autodesk.Aec.PropertyData.DataType = Autodesk.Aec.PropertyData.DataType.Text
        Public Property DefaultData As Object
        Public Property IsReadOnly As Boolean
        Public Property IsVisible As Boolean = True
        Public Property Automatic As Boolean
        Public Property Id As Integer
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Empty in this stub, so the definition keeps only the values set on it; the host's
        ''' SetToStandard sets the object up with the standard defaults for the given database.
        ''' </summary>
        Public Sub SetToStandard(ByVal Db As Database)
        End Sub
        ''' <summary>
        ''' Does nothing in this stub and ignores Db; the host's method fills in the
        ''' database-dependent defaults.
        ''' </summary>
        Public Sub SubSetDatabaseDefaults(ByVal Db As Database)
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class PropertyDefinitionCollection
        Implements IEnumerable(Of PropertyDefinition)
        Private ReadOnly Owner As PropertySetDefinition
        Friend Sub New(ByVal Owner As PropertySetDefinition)
            Me.Owner = Owner
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Owner.Defs.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Integer) As PropertyDefinition
            Get
                Return Owner.Defs(Index)
            End Get
        End Property
        Public Function Add(ByVal Def As PropertyDefinition) As Integer
            Def.Id = If(Owner.Defs.Count = 0, 1, Owner.Defs.Max(Function(D) D.Id) + 1)
            Owner.Defs.Add(Def)
            Return Owner.Defs.Count - 1
        End Function
        Public Function IndexOf(ByVal Name As String) As Integer
            Return Owner.Defs.FindIndex(Function(D) String.Equals(D.Name, Name, StringComparison.OrdinalIgnoreCase))
        End Function
        Public Function IndexOf(ByVal Def As PropertyDefinition) As Integer
            Return Owner.Defs.IndexOf(Def)
        End Function
        Public Function Contains(ByVal Name As String) As Boolean
            Return IndexOf(Name) >= 0
        End Function
        ' A property is known in its set by its name: a new definition of a name the set holds is contained.
        Public Function Contains(ByVal Def As PropertyDefinition) As Boolean
            Return Owner.Defs.Contains(Def) OrElse Contains(Def.Name)
        End Function
        Public Sub RemoveAt(ByVal Index As Integer)
            Owner.Defs.RemoveAt(Index)
        End Sub
        Public Function GetEnumerator() As IEnumerator(Of PropertyDefinition) Implements IEnumerable(Of PropertyDefinition).GetEnumerator
            Return Owner.Defs.ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>A property set definition: its properties and the classes it applies to.</summary>
    Public Class PropertySetDefinition
        Inherits Autodesk.Aec.DatabaseServices.DictionaryRecord
        Friend Defs As New StateList(Of PropertyDefinition)
        Friend Filter As New StateList(Of String)
        Friend AppliesToAll As Boolean
        Public Sub New()
        End Sub
        Public ReadOnly Property Definitions As PropertyDefinitionCollection
            Get
                Return New PropertyDefinitionCollection(Me)
            End Get
        End Property
        ''' <summary>
        ''' Empty in this stub, unlike the host's SetToStandard, which sets the property set
        ''' definition up with standard defaults for the database.
        ''' </summary>
        Public Sub SetToStandard(ByVal Db As Database)
        End Sub
        Public Sub SubSetDatabaseDefaults(ByVal Db As Database)
        End Sub
        Public Sub SetAppliesToFilter(ByVal Filter As Specialized.StringCollection, ByVal AppliesToAll As Boolean)
            Me.Filter = New StateList(Of String)(Filter.Cast(Of String)())
            Me.AppliesToAll = AppliesToAll
        End Sub
        Public ReadOnly Property AppliesToFilter As Specialized.StringCollection
            Get
                Dim C As New Specialized.StringCollection()
                C.AddRange(Filter.ToArray())
                Return C
            End Get
        End Property
        Public Sub RemoveField(ByVal Name As String)
            Defs.RemoveAll(Function(D) String.Equals(D.Name, Name, StringComparison.OrdinalIgnoreCase))
        End Sub
        Public Sub RemoveField(ByVal Index As Integer)
            Defs.RemoveAt(Index)
        End Sub
    End Class

    ''' <summary>The drawing's property set definitions (a dictionary under the named-objects dictionary).</summary>
    Public Class DictionaryPropertySetDefinitions
        Friend Const Key As String = "AEC_PROPERTY_SET_DEFS"
        Private ReadOnly Dict As DBDictionary
        Public Sub New(ByVal Db As Database)
            Dim Nod As DBDictionary = CType(Db.NamedObjectsDictionaryId.Target, DBDictionary)
            If Nod.Contains(Key) Then
                Dict = CType(Nod.GetAt(Key).Target, DBDictionary)
            Else
                Dict = New DBDictionary()
                Nod.SetAt(Key, Dict)
            End If
        End Sub
        ''' <summary>
        ''' The transaction argument is ignored here, and the name is looked up directly in the
        ''' dictionary; the host's Has reads the dictionary through the transaction it is given.
        ''' </summary>
        Public Function Has(ByVal Name As String, ByVal Tr As Transaction) As Boolean
            Return Dict.Contains(Name)
        End Function
        Public Function GetAt(ByVal Name As String) As ObjectId
            Return Dict.GetAt(Name)
        End Function
        Public Sub AddNewRecord(ByVal Name As String, ByVal Rec As Autodesk.Aec.DatabaseServices.DictionaryRecord)
            If Dict.Contains(Name) Then Throw New ArgumentException("record exists: " & Name)
            Rec.Name = Name
            Dict.SetAt(Name, Rec)
            Dim Tr As Transaction = Dict.Database.TransactionManager.TopTransaction
            If Tr IsNot Nothing Then Tr.AddNewlyCreatedDBObject(Rec, True)
        End Sub
        Public ReadOnly Property NamesInUse As Specialized.StringCollection
            Get
                Dim C As New Specialized.StringCollection()
                For Each E As DBDictionaryEntry In Dict
                    C.Add(E.Key)
                Next
                Return C
            End Get
        End Property
        ''' <summary>
        ''' Tr is ignored in this stub, which simply removes the record and stores it again under
        ''' the new name; the host's Rename works through the given transaction.
        ''' </summary>
        Public Sub Rename(ByVal OldName As String, ByVal NewName As String, ByVal Tr As Transaction)
            Dim Rec As Autodesk.Aec.DatabaseServices.DictionaryRecord = CType(Dict.GetAt(OldName).Target, Autodesk.Aec.DatabaseServices.DictionaryRecord)
            Dict.Remove(OldName)
            Rec.Name = NewName
            Dict.SetAt(NewName, Rec)
        End Sub
    End Class

    Public Class PropertySetData
        Private ReadOnly Owner As PropertySet
        Public ReadOnly Property Id As Integer
        Public ReadOnly Property Name As String
        Friend Sub New(ByVal Owner As PropertySet, ByVal Id As Integer, ByVal Name As String)
            Me.Owner = Owner : Me.Id = Id : Me.Name = Name
        End Sub
        Public Function GetData() As Object
            Return Owner.GetAt(Id)
        End Function
        Public Sub SetData(ByVal Value As Object)
            Owner.SetAt(Id, Value)
        End Sub
    End Class

    Public Class PropertySetDataCollection
        Implements IEnumerable(Of PropertySetData)
        Private ReadOnly Items As List(Of PropertySetData)
        Friend Sub New(ByVal Items As IEnumerable(Of PropertySetData))
            Me.Items = Items.ToList()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Integer) As PropertySetData
            Get
                Return Items(Index)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator(Of PropertySetData) Implements IEnumerable(Of PropertySetData).GetEnumerator
            Return Items.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>A property set attached to an object: values by property id, defaults from the definition.</summary>
    Public Class PropertySet
        Inherits AcDb.DBObject
        Friend DefinitionId As ObjectId
        Friend Ids As New StateList(Of Integer)
        Friend Values As New StateList(Of Object)
        Friend Sub New()
        End Sub
        Private ReadOnly Property Definition As PropertySetDefinition
            Get
                Return CType(DefinitionId.Target, PropertySetDefinition)
            End Get
        End Property
        Public ReadOnly Property PropertySetDefinition As ObjectId
            Get
                Return DefinitionId
            End Get
        End Property
        Public ReadOnly Property PropertySetDefinitionName As String
            Get
                Return Definition.Name
            End Get
        End Property
        Public Function PropertyNameToId(ByVal Name As String) As Integer
            Dim D As PropertyDefinition = Definition.Defs.FirstOrDefault(Function(Q) String.Equals(Q.Name, Name, StringComparison.OrdinalIgnoreCase))
            If D Is Nothing Then Throw New ArgumentException("no property " & Name)
            Return D.Id
        End Function
        Public Function GetAt(ByVal Id As Integer) As Object
            Dim I As Integer = Ids.IndexOf(Id)
            If I >= 0 Then Return Values(I)
            Dim D As PropertyDefinition = Definition.Defs.FirstOrDefault(Function(Q) Q.Id = Id)
            If D Is Nothing Then Throw New ArgumentException("no property id " & Id)
            Return D.DefaultData
        End Function
        Public Sub SetAt(ByVal Id As Integer, ByVal Value As Object)
            If Not Definition.Defs.Any(Function(Q) Q.Id = Id) Then Throw New ArgumentException("no property id " & Id)
            Dim I As Integer = Ids.IndexOf(Id)
            If I < 0 Then Ids.Add(Id) : Values.Add(Value) Else Values(I) = Value
        End Sub
        Public ReadOnly Property PropertySetData As PropertySetDataCollection
            Get
                Return New PropertySetDataCollection(Definition.Defs.Select(Function(D) New PropertySetData(Me, D.Id, D.Name)))
            End Get
        End Property
    End Class

    ''' <summary>Attaching property sets to objects (kept in the object's extension dictionary).</summary>
    Public NotInheritable Class PropertyDataServices
        Private Const Key As String = "AEC_PROPERTY_SETS"
        Private Sub New()
        End Sub
        Private Shared Function SetsOf(ByVal Obj As AcDb.DBObject, ByVal Create As Boolean) As DBDictionary
            If Obj.ExtensionDictionary.IsNull Then
                If Not Create Then Return Nothing
                Obj.CreateExtensionDictionary()
            End If
            Dim Ext As DBDictionary = CType(Obj.ExtensionDictionary.Target, DBDictionary)
            If Ext.Contains(Key) Then Return CType(Ext.GetAt(Key).Target, DBDictionary)
            If Not Create Then Return Nothing
            Dim D As New DBDictionary()
            Ext.SetAt(Key, D)
            Return D
        End Function
        Public Shared Function GetPropertySets(ByVal Obj As AcDb.DBObject) As ObjectIdCollection
            Dim Ids As New ObjectIdCollection()
            Dim D As DBDictionary = SetsOf(Obj, False)
            If D Is Nothing Then Return Ids
            For Each E As DBDictionaryEntry In D
                Ids.Add(E.Value)
            Next
            Return Ids
        End Function
        Public Shared Sub AddPropertySet(ByVal Obj As AcDb.DBObject, ByVal DefinitionId As ObjectId)
            Dim D As DBDictionary = SetsOf(Obj, True)
            Dim Name As String = CType(DefinitionId.Target, PropertySetDefinition).Name
            If D.Contains(Name) Then Throw New ArgumentException("the object has the property set " & Name)
            D.SetAt(Name, New PropertySet() With {.DefinitionId = DefinitionId})
        End Sub
        Public Shared Function GetPropertySet(ByVal Obj As AcDb.DBObject, ByVal DefinitionId As ObjectId) As ObjectId
            Dim D As DBDictionary = SetsOf(Obj, False)
            Dim Name As String = CType(DefinitionId.Target, PropertySetDefinition).Name
            If D Is Nothing OrElse Not D.Contains(Name) Then Throw New ArgumentException("the object has no property set " & Name)
            Return D.GetAt(Name)
        End Function
    End Class

End Namespace
