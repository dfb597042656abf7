' Stand-in for the host's .NET API (Autodesk.AutoCAD.DatabaseServices): the drawing database and its transactions.
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    Partial Public Class Database
        Implements IDisposable

        Friend ReadOnly Objects As New SortedDictionary(Of Long, DBObject)
        Friend NextHandle As Long = 1

        Public ReadOnly Property TransactionManager As TransactionManager
        Public ReadOnly Property BlockTableId As ObjectId
        Public ReadOnly Property LayerTableId As ObjectId
        Public ReadOnly Property TextStyleTableId As ObjectId
        Public ReadOnly Property LinetypeTableId As ObjectId
        Public ReadOnly Property RegAppTableId As ObjectId
        Public ReadOnly Property NamedObjectsDictionaryId As ObjectId
        Public Property Clayer As ObjectId
        Public Property Filename As String = ""

        Public Sub New()
            Me.New(True, False)
        End Sub

        Public Sub New(ByVal BuildDefaultDrawing As Boolean, ByVal NoDocument As Boolean)
            TransactionManager = New TransactionManager(Me)
            _BlockTableId = AddObject(New BlockTable(), Nothing)
            _LayerTableId = AddObject(New LayerTable(), Nothing)
            _TextStyleTableId = AddObject(New TextStyleTable(), Nothing)
            _LinetypeTableId = AddObject(New LinetypeTable(), Nothing)
            _RegAppTableId = AddObject(New RegAppTable(), Nothing)
            _NamedObjectsDictionaryId = AddObject(New DBDictionary(), Nothing)
            _ViewTableId = AddObject(New ViewTable(), Nothing)
            _ViewportTableId = AddObject(New ViewportTable(), Nothing)
            _DimStyleTableId = AddObject(New DimStyleTable(), Nothing)
            If BuildDefaultDrawing Then
                Dim Bt As BlockTable = CType(BlockTableId.Target, BlockTable)
                Bt.AddRecord(New BlockTableRecord() With {.Name = BlockTableRecord.ModelSpace})
                Bt.AddRecord(New BlockTableRecord() With {.Name = BlockTableRecord.PaperSpace})
                _Clayer = CType(LayerTableId.Target, LayerTable).AddRecord(New LayerTableRecord() With {.Name = "0"})
                CType(TextStyleTableId.Target, TextStyleTable).AddRecord(New TextStyleTableRecord() With {.Name = "Standard"})
                Dim Lt As LinetypeTable = CType(LinetypeTableId.Target, LinetypeTable)
                Lt.AddRecord(New LinetypeTableRecord() With {.Name = "ByBlock"})
                Lt.AddRecord(New LinetypeTableRecord() With {.Name = "ByLayer"})
                Lt.AddRecord(New LinetypeTableRecord() With {.Name = "Continuous"})
                CType(RegAppTableId.Target, RegAppTable).AddRecord(New RegAppTableRecord() With {.Name = "ACAD"})
                BuildDefaults()
            End If
        End Sub

        ''' <summary>
        ''' Always gives model space, as this stub has no current layout; AutoCAD returns the paper
        ''' space block when a layout is the current space.
        ''' </summary>
        Public ReadOnly Property CurrentSpaceId As ObjectId
            Get
                Return SymbolUtilityServices.GetBlockModelSpaceId(Me)
            End Get
        End Property

        ''' <summary>Stand-in's own: puts an object in this database under a new handle.</summary>
        Friend Function AddObject(ByVal Obj As DBObject, ByVal Owner As DBObject) As ObjectId
            If Obj.Db Is Me Then Return Obj.ObjectId
            Obj.Db = Me
            Obj.HandleValue = NextHandle
            NextHandle += 1
            Obj.Owner = Owner
            Objects(Obj.HandleValue) = Obj
            Return Obj.ObjectId
        End Function

        ''' <summary>Stand-in's own: takes an object out of this database (an aborted new object).</summary>
        Friend Sub RemoveObject(ByVal Obj As DBObject)
            Objects.Remove(Obj.HandleValue)
            Obj.Db = Nothing
        End Sub

        ''' <summary>
        ''' CreateIfNotFound and Reserved are ignored here, so an unknown handle always throws
        ''' KeyNotFound; in AutoCAD, passing True for CreateIfNotFound gives an id for the handle
        ''' instead.
        ''' </summary>
        Public Function GetObjectId(ByVal CreateIfNotFound As Boolean, ByVal ObjHandle As Handle, ByVal Reserved As Integer) As ObjectId
            Dim Obj As DBObject = Nothing
            If Objects.TryGetValue(ObjHandle.Value, Obj) Then Return Obj.ObjectId
            Throw New Runtime.Exception(ErrorStatus.KeyNotFound)
        End Function

        Public Function TryGetObjectId(ByVal ObjHandle As Handle, ByRef Id As ObjectId) As Boolean
            Dim Obj As DBObject = Nothing
            If Objects.TryGetValue(ObjHandle.Value, Obj) Then Id = Obj.ObjectId : Return True
            Id = ObjectId.Null
            Return False
        End Function

        ''' <summary>Stand-in's own: every live object of the database, in handle order.</summary>
        Public Function AllObjects() As IEnumerable(Of DBObject)
            Return Objects.Values.Where(Function(O) Not O.IsErased).ToList()
        End Function

        Public Event ObjectOpenedForModify As ObjectEventHandler
        Friend Sub OnOpenedForModify(ByVal Obj As DBObject)
            RaiseEvent ObjectOpenedForModify(Me, New ObjectEventArgs(Obj))
        End Sub

        Friend Disposed As Boolean
        Public Sub Dispose() Implements IDisposable.Dispose
            Disposed = True
        End Sub

    End Class

    Public Delegate Sub ObjectEventHandler(ByVal sender As Object, ByVal e As ObjectEventArgs)

    Public Class ObjectEventArgs
        Inherits EventArgs
        Public ReadOnly Property DBObject As DBObject
        Public Sub New(ByVal Obj As DBObject)
            DBObject = Obj
        End Sub
    End Class

    Public NotInheritable Class SymbolUtilityServices
        Public Const LinetypeContinuousName As String = "Continuous"
        Public Const LinetypeByLayerName As String = "ByLayer"
        Public Const LinetypeByBlockName As String = "ByBlock"
        Public Const LayerZeroName As String = "0"
        Public Shared Function GetLinetypeContinuousId(ByVal Db As Database) As ObjectId
            Return CType(Db.LinetypeTableId.Target, LinetypeTable).Item(LinetypeContinuousName)
        End Function
        Public Shared Function GetLinetypeByLayerId(ByVal Db As Database) As ObjectId
            Return CType(Db.LinetypeTableId.Target, LinetypeTable).Item(LinetypeByLayerName)
        End Function
        Public Shared Function BlockModelSpaceName() As String
            Return BlockTableRecord.ModelSpace
        End Function
        Public Shared Function IsBlockModelSpaceName(ByVal Name As String) As Boolean
            Return String.Equals(Name, BlockTableRecord.ModelSpace, StringComparison.OrdinalIgnoreCase)
        End Function
        Public Shared Function IsBlockPaperSpaceName(ByVal Name As String) As Boolean
            Return Name IsNot Nothing AndAlso Name.StartsWith(BlockTableRecord.PaperSpace, StringComparison.OrdinalIgnoreCase)
        End Function
        Private Const BadChars As String = "<>/\"":;?*|,=`"
        ''' <summary>Throws InvalidInput where the name is empty, too long or holds a character symbol names may not hold.</summary>
        Public Shared Sub ValidateSymbolName(ByVal Name As String, ByVal AllowVerticalBar As Boolean)
            If String.IsNullOrEmpty(Name) OrElse Name.Length > 255 OrElse Name.Trim() <> Name Then Throw New Runtime.Exception(ErrorStatus.InvalidInput, "invalid symbol name: " & Name)
            For Each C As Char In Name
                If C = "|"c AndAlso AllowVerticalBar Then Continue For
                If BadChars.IndexOf(C) >= 0 OrElse Char.IsControl(C) Then Throw New Runtime.Exception(ErrorStatus.InvalidInput, "invalid symbol name: " & Name)
            Next
        End Sub
        Public Shared Function RepairSymbolName(ByVal Name As String, ByVal AllowVerticalBar As Boolean) As String
            Dim Sb As New Text.StringBuilder()
            For Each C As Char In If(Name, "").Trim()
                Sb.Append(If((C = "|"c AndAlso Not AllowVerticalBar) OrElse (C <> "|"c AndAlso BadChars.IndexOf(C) >= 0) OrElse Char.IsControl(C), "_"c, C))
            Next
            Return Sb.ToString()
        End Function
        Public Shared Function GetBlockModelSpaceId(ByVal Db As Database) As ObjectId
            Return CType(Db.BlockTableId.Target, BlockTable).Item(BlockTableRecord.ModelSpace)
        End Function
        Public Shared Function GetBlockPaperSpaceId(ByVal Db As Database) As ObjectId
            Return CType(Db.BlockTableId.Target, BlockTable).Item(BlockTableRecord.PaperSpace)
        End Function
        Public Shared Function GetLayerZeroId(ByVal Db As Database) As ObjectId
            Return CType(Db.LayerTableId.Target, LayerTable).Item("0")
        End Function
    End Class

    Public Class TransactionManager
        Friend ReadOnly Db As Database
        Friend ReadOnly Stack As New List(Of Transaction)
        Friend Sub New(ByVal Db As Database)
            Me.Db = Db
        End Sub
        Public Function StartTransaction() As Transaction
            Dim Tr As New Transaction(Me)
            Stack.Add(Tr)
            Return Tr
        End Function
        ''' <summary>
        ''' Returns an ordinary transaction that is pushed on the same stack, so it becomes
        ''' TopTransaction and is counted in NumberOfActiveTransactions; AutoCAD returns an
        ''' OpenCloseTransaction, which stays off the transaction stack.
        ''' </summary>
        Public Function StartOpenCloseTransaction() As Transaction
            Return StartTransaction()
        End Function
        Public ReadOnly Property TopTransaction As Transaction
            Get
                Return If(Stack.Count = 0, Nothing, Stack(Stack.Count - 1))
            End Get
        End Property
        ''' <summary>The stand-in draws nothing: graphics flushing has nothing to flush.</summary>
        Public Sub EnableGraphicsFlush(ByVal DoEnable As Boolean)
        End Sub
        Public Sub QueueForGraphicsFlush()
        End Sub
        Public Sub FlushGraphics()
        End Sub
        Public ReadOnly Property NumberOfActiveTransactions As Integer
            Get
                Return Stack.Count
            End Get
        End Property
        Public Function GetObject(ByVal Id As ObjectId, ByVal Mode As OpenMode) As DBObject
            Return GetObject(Id, Mode, False)
        End Function
        Public Function GetObject(ByVal Id As ObjectId, ByVal Mode As OpenMode, ByVal OpenErased As Boolean) As DBObject
            If TopTransaction Is Nothing Then Throw New Runtime.Exception(ErrorStatus.NoActiveTransactions)
            Return TopTransaction.GetObject(Id, Mode, OpenErased)
        End Function
        Public Sub AddNewlyCreatedDBObject(ByVal Obj As DBObject, ByVal Add As Boolean)
            If TopTransaction IsNot Nothing Then TopTransaction.AddNewlyCreatedDBObject(Obj, Add)
        End Sub
    End Class

    ''' <summary>
    ''' Objects opened for write are copied when first opened; Abort (or Dispose without Commit) puts
    ''' those copies back and takes out the objects that were added.
    ''' </summary>
    Public Class Transaction
        Implements IDisposable

        Private ReadOnly Mgr As TransactionManager
        Private ReadOnly Saved As New Dictionary(Of DBObject, Object)
        Private ReadOnly Added As New List(Of DBObject)
        Private Done As Boolean

        Friend Sub New(ByVal Mgr As TransactionManager)
            Me.Mgr = Mgr
        End Sub

        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return Mgr
            End Get
        End Property

        Public Function GetObject(ByVal Id As ObjectId, ByVal Mode As OpenMode) As DBObject
            Return GetObject(Id, Mode, False, False)
        End Function
        Public Function GetObject(ByVal Id As ObjectId, ByVal Mode As OpenMode, ByVal OpenErased As Boolean) As DBObject
            Return GetObject(Id, Mode, OpenErased, False)
        End Function
        ''' <summary>
        ''' ForceOpenOnLockedLayer is ignored and no layer lock is checked, so a write open always
        ''' succeeds here; AutoCAD throws OnLockedLayer when an entity on a locked layer is opened
        ''' for write without the force flag.
        ''' </summary>
        Public Function GetObject(ByVal Id As ObjectId, ByVal Mode As OpenMode, ByVal OpenErased As Boolean, ByVal ForceOpenOnLockedLayer As Boolean) As DBObject
            Dim Obj As DBObject = Id.Target
            If Obj Is Nothing Then Throw New Runtime.Exception(ErrorStatus.NullObjectId)
            If Obj.IsErased AndAlso Not OpenErased Then Throw New Runtime.Exception(ErrorStatus.WasErased)
            If Mode = OpenMode.ForWrite Then
                Remember(Obj)
                Obj.OpenedForWrite = True
                If Obj.Db IsNot Nothing Then Obj.Db.OnOpenedForModify(Obj)
            End If
            Return Obj
        End Function

        ''' <summary>Stand-in's own: keeps a copy of the object's state for Abort.</summary>
        Friend Sub Remember(ByVal Obj As DBObject)
            For Each Tr As Transaction In Mgr.Stack
                If Tr.Saved.ContainsKey(Obj) OrElse Tr.Added.Contains(Obj) Then Return
            Next
            Saved(Obj) = ObjectState.Capture(Obj)
        End Sub

        Public Sub AddNewlyCreatedDBObject(ByVal Obj As DBObject, ByVal Add As Boolean)
            If Add Then
                If Obj.Db Is Nothing Then Mgr.Db.AddObject(Obj, Obj.Owner)
                Added.Add(Obj)
            End If
        End Sub

        Public Sub Commit()
            Finish()
            If Mgr.Stack.Count > 0 Then
                Dim Outer As Transaction = Mgr.TopTransaction
                For Each Kv In Saved
                    If Not Outer.Saved.ContainsKey(Kv.Key) Then Outer.Saved(Kv.Key) = Kv.Value
                Next
                Outer.Added.AddRange(Added)
            End If
        End Sub

        Public Sub Abort()
            If Done Then Return
            Finish()
            For Each Kv In Saved
                ObjectState.Restore(Kv.Key, Kv.Value)
            Next
            For Each Obj As DBObject In Added
                Obj.ErasedFlag = True
                If Obj.Owner IsNot Nothing Then Obj.Owner.ForgetChild(Obj)
                If Obj.Db IsNot Nothing Then Obj.Db.RemoveObject(Obj)
            Next
        End Sub

        Private Sub Finish()
            Done = True
            Mgr.Stack.Remove(Me)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If Not Done Then Abort()
        End Sub

    End Class

    ''' <summary>Stand-in's own: a copy of an object's fields (lists copied one level deep).</summary>
    Friend NotInheritable Class ObjectState
        Friend Shared Function Capture(ByVal Obj As DBObject) As Object
            Dim Vals As New Dictionary(Of Reflection.FieldInfo, Object)
            For Each F As Reflection.FieldInfo In Fields(Obj.GetType())
                Dim V As Object = F.GetValue(Obj)
                If TypeOf V Is ICloneableList Then V = DirectCast(V, ICloneableList).CopyList()
                Vals(F) = V
            Next
            Return Vals
        End Function
        Friend Shared Sub Restore(ByVal Obj As DBObject, ByVal State As Object)
            For Each Kv In DirectCast(State, Dictionary(Of Reflection.FieldInfo, Object))
                Dim V As Object = Kv.Value
                If TypeOf V Is ICloneableList Then V = DirectCast(V, ICloneableList).CopyList()
                Kv.Key.SetValue(Obj, V)
            Next
        End Sub
        Friend Shared Function Fields(ByVal T As Type) As List(Of Reflection.FieldInfo)
            Dim Lst As New List(Of Reflection.FieldInfo)
            While T IsNot Nothing AndAlso T IsNot GetType(Object)
                Lst.AddRange(T.GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.DeclaredOnly).Where(Function(F) Not F.IsInitOnly AndAlso F.Name <> "Db" AndAlso F.Name <> "HandleValue" AndAlso F.Name <> "Slot"))
                T = T.BaseType
            End While
            Return Lst
        End Function
    End Class

    ''' <summary>Stand-in's own: a list the transaction copies when it saves an object's state.</summary>
    Friend Interface ICloneableList
        Function CopyList() As Object
    End Interface

    Friend Class StateList(Of T)
        Inherits List(Of T)
        Implements ICloneableList
        Public Sub New()
        End Sub
        Public Sub New(ByVal Items As IEnumerable(Of T))
            MyBase.New(Items)
        End Sub
        Public Function CopyList() As Object Implements ICloneableList.CopyList
            Return New StateList(Of T)(Me)
        End Function
    End Class

End Namespace
