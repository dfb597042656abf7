' Stand-in for the host's .NET API (Autodesk.AutoCAD.DatabaseServices): symbol tables, dictionaries, typed values.
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum DxfCode
        Invalid = -9999
        [Operator] = -4
        Start = 0
        Text = 1
        BlockName = 2
        AttributeTag = 2
        ShapeName = 2
        SymbolTableRecordName = 2
        AttributeInitialValue = 3
        SymbolTableName = 2
        LinetypeName = 6
        TextStyleName = 7
        LayerName = 8
        XCoordinate = 10
        YCoordinate = 20
        ZCoordinate = 30
        Elevation = 38
        Thickness = 39
        Real = 40
        TxtSize = 40
        Int16 = 70
        Int32 = 90
        Color = 62
        Handle = 5
        SoftPointerId = 330
        HardPointerId = 340
        ExtendedDataAsciiString = 1000
        ExtendedDataRegAppName = 1001
        ExtendedDataControlString = 1002
        ExtendedDataLayerName = 1003
        ExtendedDataBinaryChunk = 1004
        ExtendedDataHandle = 1005
        ExtendedDataXCoordinate = 1010
        ExtendedDataWorldXCoordinate = 1011
        ExtendedDataWorldXDisp = 1012
        ExtendedDataWorldXDir = 1013
        ExtendedDataReal = 1040
        ExtendedDataDist = 1041
        ExtendedDataScale = 1042
        ExtendedDataInteger16 = 1070
        ExtendedDataInteger32 = 1071
        LayoutName = 410
    End Enum

    Public Structure TypedValue
        Public ReadOnly Property TypeCode As Short
        Public ReadOnly Property Value As Object
        Public Sub New(ByVal TypeCode As Integer, ByVal Value As Object)
            _TypeCode = CShort(TypeCode) : _Value = Value
        End Sub
        Public Sub New(ByVal TypeCode As Integer)
            _TypeCode = CShort(TypeCode)
        End Sub
        Public Overrides Function ToString() As String
            Return "(" & TypeCode & "," & Convert.ToString(Value, Globalization.CultureInfo.InvariantCulture) & ")"
        End Function
    End Structure

    Public Class ResultBuffer
        Implements IEnumerable(Of TypedValue), IDisposable
        Private ReadOnly Vals As New List(Of TypedValue)
        Public Sub New()
        End Sub
        Public Sub New(ParamArray Values As TypedValue())
            Vals.AddRange(Values)
        End Sub
        Public Sub Add(ByVal Value As TypedValue)
            Vals.Add(Value)
        End Sub
        Public Function AsArray() As TypedValue()
            Return Vals.ToArray()
        End Function
        Public Function GetEnumerator() As ResultBufferEnumerator
            Return New ResultBufferEnumerator(Vals)
        End Function
        Private Function GetEnumeratorT() As IEnumerator(Of TypedValue) Implements IEnumerable(Of TypedValue).GetEnumerator
            Return GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
        ''' <summary>A handle to this buffer for code that passes it on as a pointer; FromUnmanagedObject gives it back.</summary>
        Public ReadOnly Property UnmanagedObject As IntPtr
            Get
                If Not Pinned.IsAllocated Then Pinned = System.Runtime.InteropServices.GCHandle.Alloc(Me)
                Return System.Runtime.InteropServices.GCHandle.ToIntPtr(Pinned)
            End Get
        End Property
        Private Pinned As System.Runtime.InteropServices.GCHandle
        ''' <summary>The buffer behind a pointer that UnmanagedObject gave.</summary>
        Public Shared Function Create(ByVal UnmanagedPointer As IntPtr, ByVal AutoDelete As Boolean) As ResultBuffer
            Return FromUnmanagedObject(UnmanagedPointer)
        End Function
        Friend Shared Function FromUnmanagedObject(ByVal Ptr As IntPtr) As ResultBuffer
            Return CType(System.Runtime.InteropServices.GCHandle.FromIntPtr(Ptr).Target, ResultBuffer)
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
            If Pinned.IsAllocated Then Pinned.Free()
        End Sub
    End Class

    ''' <summary>Steps through the values of a ResultBuffer, in order.</summary>
    Public NotInheritable Class ResultBufferEnumerator
        Implements IEnumerator(Of TypedValue)
        Private ReadOnly Vals As List(Of TypedValue)
        Private Pos As Integer = -1
        Friend Sub New(ByVal Vals As List(Of TypedValue))
            Me.Vals = Vals
        End Sub
        Public ReadOnly Property Current As TypedValue Implements IEnumerator(Of TypedValue).Current
            Get
                Return Vals(Pos)
            End Get
        End Property
        Private ReadOnly Property Current1 As Object Implements IEnumerator.Current
            Get
                Return Vals(Pos)
            End Get
        End Property
        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            If Pos < Vals.Count Then Pos += 1
            Return Pos < Vals.Count
        End Function
        Public Sub Reset() Implements IEnumerator.Reset
            Pos = -1
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>An owner of named records, kept in insertion order.</summary>
    Partial Public MustInherit Class SymbolTable
        Inherits DBObject
        Implements IEnumerable(Of ObjectId)
        Friend Records As New StateList(Of SymbolTableRecord)
        Public Function Has(ByVal Name As String) As Boolean
            Return Find(Name) IsNot Nothing
        End Function
        Public Function Has(ByVal Id As ObjectId) As Boolean
            Return Records.Contains(TryCast(Id.Target, SymbolTableRecord)) AndAlso Not Id.IsErased
        End Function
        Private Function Find(ByVal Name As String) As SymbolTableRecord
            Return Records.FirstOrDefault(Function(R) Not R.IsErased AndAlso String.Equals(R.Name, Name, StringComparison.OrdinalIgnoreCase))
        End Function
        Default Public ReadOnly Property Item(ByVal Name As String) As ObjectId
            Get
                Dim R As SymbolTableRecord = Find(Name)
                If R Is Nothing Then Throw New Runtime.Exception(ErrorStatus.KeyNotFound, Name)
                Return R.ObjectId
            End Get
        End Property
        Public Function Add(ByVal Rec As SymbolTableRecord) As ObjectId
            Return AddRecord(Rec)
        End Function
        Friend Function AddRecord(ByVal Rec As SymbolTableRecord) As ObjectId
            ' An anonymous block ("*U", "*D" ...: a star and a letter) gets its own name: the letter and the first free number.
            If TypeOf Rec Is BlockTableRecord AndAlso Rec.Name.Length = 2 AndAlso Rec.Name.StartsWith("*") Then
                Dim Num As Integer = 1
                While Find(Rec.Name & Num) IsNot Nothing : Num += 1 : End While
                Rec.Name &= Num
            End If
            If Find(Rec.Name) IsNot Nothing Then Throw New Runtime.Exception(ErrorStatus.DuplicateRecordName, Rec.Name)
            Records.Add(Rec)
            If Db IsNot Nothing Then Db.AddObject(Rec, Me) Else Rec.Owner = Me
            Return Rec.ObjectId
        End Function
        Friend Overrides Sub ForgetChild(ByVal Child As DBObject)
            Records.Remove(TryCast(Child, SymbolTableRecord))
        End Sub
        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return Records.Where(Function(R) Not R.IsErased).Select(Function(R) R.ObjectId).ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public MustInherit Class SymbolTableRecord
        Inherits DBObject
        Public Property Name As String = ""
    End Class

    Partial Public Class BlockTable
        Inherits SymbolTable
    End Class

    ''' <summary>A block definition: the entities it owns, in the order they were appended.</summary>
    Partial Public Class BlockTableRecord
        Inherits SymbolTableRecord
        Implements IEnumerable(Of ObjectId)
        Public Const ModelSpace As String = "*Model_Space"
        Public Const PaperSpace As String = "*Paper_Space"
        Friend Entities As New StateList(Of Entity)
        Public Property Origin As Geometry.Point3d
        Public Property Comments As String = ""
        Public ReadOnly Property IsLayout As Boolean
            Get
                Return Name.StartsWith("*Model_Space", StringComparison.OrdinalIgnoreCase) OrElse Name.StartsWith("*Paper_Space", StringComparison.OrdinalIgnoreCase)
            End Get
        End Property
        Public ReadOnly Property IsAnonymous As Boolean
            Get
                Return Name.StartsWith("*") AndAlso Not IsLayout
            End Get
        End Property
        Public Function AppendEntity(ByVal Ent As Entity) As ObjectId
            If Db Is Nothing Then Throw New Runtime.Exception(ErrorStatus.NotInDatabase)
            Entities.Add(Ent)
            Db.AddObject(Ent, Me)
            Ent.OnAppended()
            Return Ent.ObjectId
        End Function
        Friend Overrides Sub ForgetChild(ByVal Child As DBObject)
            Entities.Remove(TryCast(Child, Entity))
        End Sub
        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return Entities.Where(Function(E) Not E.IsErased).Select(Function(E) E.ObjectId).ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Partial Public Class LayerTable
        Inherits SymbolTable
    End Class

    Partial Public Class LayerTableRecord
        Inherits SymbolTableRecord
        Public Property IsFrozen As Boolean
        Public Property IsOff As Boolean
        Public Property IsLocked As Boolean
        Public Property IsPlottable As Boolean = True
        Public Property Description As String = ""
    End Class

    Partial Public Class TextStyleTable
        Inherits SymbolTable
    End Class

    Partial Public Class TextStyleTableRecord
        Inherits SymbolTableRecord
        Public Property FileName As String = "txt"
        Public Property TextSize As Double
    End Class

    Partial Public Class LinetypeTable
        Inherits SymbolTable
    End Class

    Partial Public Class LinetypeTableRecord
        Inherits SymbolTableRecord
        Public Property AsciiDescription As String = ""
        Public Property Comments As String = ""
        Public Property PatternLength As Double
    End Class

    Public Class RegAppTable
        Inherits SymbolTable
    End Class

    Public Class RegAppTableRecord
        Inherits SymbolTableRecord
    End Class

    Public Structure DBDictionaryEntry
        Public ReadOnly Property Key As String
        Public ReadOnly Property Value As ObjectId
        Public Sub New(ByVal Key As String, ByVal Value As ObjectId)
            _Key = Key : _Value = Value
        End Sub
        ''' <summary>The host's dictionary enumerator also serves loops that take each entry as a DictionaryEntry.</summary>
        Public Shared Widening Operator CType(ByVal Entry As DBDictionaryEntry) As System.Collections.DictionaryEntry
            Return New System.Collections.DictionaryEntry(Entry.Key, Entry.Value)
        End Operator
    End Structure

    ''' <summary>Named objects; keys are case-insensitive.</summary>
    Partial Public Class DBDictionary
        Inherits DBObject
        Implements IEnumerable(Of DBDictionaryEntry)
        Friend Keys As New StateList(Of String)
        Friend Values As New StateList(Of DBObject)
        Private Function IndexOf(ByVal Key As String) As Integer
            Return Keys.FindIndex(Function(K) String.Equals(K, Key, StringComparison.OrdinalIgnoreCase))
        End Function
        Public Function Contains(ByVal Key As String) As Boolean
            Dim I As Integer = IndexOf(Key)
            Return I >= 0 AndAlso Not Values(I).IsErased
        End Function
        Public Function Contains(ByVal Id As ObjectId) As Boolean
            Return Values.Contains(Id.Target) AndAlso Not Id.IsErased
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return Values.Where(Function(V) Not V.IsErased).Count()
            End Get
        End Property
        Public Function GetAt(ByVal Key As String) As ObjectId
            Dim I As Integer = IndexOf(Key)
            If I < 0 OrElse Values(I).IsErased Then Throw New Runtime.Exception(ErrorStatus.KeyNotFound, Key)
            Return Values(I).ObjectId
        End Function
        Default Public ReadOnly Property Item(ByVal Key As String) As ObjectId
            Get
                Return GetAt(Key)
            End Get
        End Property
        ''' <summary>
        ''' When the key already exists, this stub drops the old entry without erasing its object,
        ''' then adds the new pair at the end. In AutoCAD, SetAt on an existing key erases the
        ''' object that key held.
        ''' </summary>
        Public Function SetAt(ByVal Key As String, ByVal Obj As DBObject) As ObjectId
            Dim I As Integer = IndexOf(Key)
            If I >= 0 Then Keys.RemoveAt(I) : Values.RemoveAt(I)
            Keys.Add(Key) : Values.Add(Obj)
            If Db IsNot Nothing Then Db.AddObject(Obj, Me) Else Obj.Owner = Me
            Return Obj.ObjectId
        End Function
        Public Function Remove(ByVal Key As String) As ObjectId
            Dim I As Integer = IndexOf(Key)
            If I < 0 Then Throw New Runtime.Exception(ErrorStatus.KeyNotFound, Key)
            Dim Id As ObjectId = Values(I).ObjectId
            Keys.RemoveAt(I) : Values.RemoveAt(I)
            Return Id
        End Function
        Public Function NameAt(ByVal Id As ObjectId) As String
            Dim I As Integer = Values.IndexOf(Id.Target)
            Return If(I < 0, Nothing, Keys(I))
        End Function
        Friend Overrides Sub ForgetChild(ByVal Child As DBObject)
            Dim I As Integer = Values.IndexOf(Child)
            If I >= 0 Then Keys.RemoveAt(I) : Values.RemoveAt(I)
        End Sub
        Public Function GetEnumerator() As DbDictionaryEnumerator
            Dim Lst As New List(Of DBDictionaryEntry)
            For I As Integer = 0 To Keys.Count - 1
                If Not Values(I).IsErased Then Lst.Add(New DBDictionaryEntry(Keys(I), Values(I).ObjectId))
            Next
            Return New DbDictionaryEnumerator(Lst)
        End Function
        Private Function GetEnumeratorT() As IEnumerator(Of DBDictionaryEntry) Implements IEnumerable(Of DBDictionaryEntry).GetEnumerator
            Return GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class Xrecord
        Inherits DBObject
        Friend DataList As New StateList(Of TypedValue)
        Public Property Data As ResultBuffer
            Get
                Return New ResultBuffer(DataList.ToArray())
            End Get
            Set(ByVal Value As ResultBuffer)
                DataList.Clear()
                If Value IsNot Nothing Then DataList.AddRange(Value.AsArray())
            End Set
        End Property
    End Class

End Namespace
