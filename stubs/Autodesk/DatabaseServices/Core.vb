' Stand-in for the host's .NET API (Autodesk.AutoCAD.DatabaseServices): ids, handles, objects, the database.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum OpenMode
        ForRead = 0
        ForWrite = 1
        ForNotify = 2
    End Enum

    Public Structure Handle
        Public ReadOnly Property Value As Long
        Public Sub New(ByVal Value As Long)
            _Value = Value
        End Sub
        Public Overrides Function ToString() As String
            Return _Value.ToString("X")
        End Function
        Public Overrides Function Equals(ByVal Obj As Object) As Boolean
            Return TypeOf Obj Is Handle AndAlso DirectCast(Obj, Handle).Value = _Value
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return _Value.GetHashCode()
        End Function
        Public Shared Operator =(ByVal A As Handle, ByVal B As Handle) As Boolean
            Return A.Value = B.Value
        End Operator
        Public Shared Operator <>(ByVal A As Handle, ByVal B As Handle) As Boolean
            Return A.Value <> B.Value
        End Operator
    End Structure

    ''' <summary>Refers to one object of one database.</summary>
    Public Structure ObjectId
        Implements IComparable(Of ObjectId)

        ' The id holds the object's slot, so that after SwapIdWith the id refers to the other object.
        Private ReadOnly Slot As IdSlot

        Friend Sub New(ByVal Obj As DBObject)
            If Obj IsNot Nothing Then Slot = Obj.GetSlot()
        End Sub

        ''' <summary>The id OldIdPtr gave (the handle, in the working database).</summary>
        Public Sub New(ByVal OldId As IntPtr)
            ' In AutoCAD the pointer is the address of the id in memory and can refer to an object
            ' of any open database. This stub only looks the value up as a handle in the working
            ' database, and any other value gives a null id.
            Dim Db As Database = HostApplicationServices.WorkingDatabase
            Dim Obj As DBObject = Nothing
            If Db IsNot Nothing AndAlso Db.Objects.TryGetValue(OldId.ToInt64(), Obj) Then Slot = Obj.GetSlot()
        End Sub

        Friend ReadOnly Property Target As DBObject
            Get
                Return If(Slot Is Nothing, Nothing, Slot.Obj)
            End Get
        End Property
        Public ReadOnly Property IsResident As Boolean
            Get
                Return Target IsNot Nothing
            End Get
        End Property

        Public Shared ReadOnly Property Null As ObjectId
            Get
                Return New ObjectId(CType(Nothing, DBObject))
            End Get
        End Property
        Public ReadOnly Property IsNull As Boolean
            Get
                Return Target Is Nothing
            End Get
        End Property
        Public ReadOnly Property IsValid As Boolean
            Get
                Return Target IsNot Nothing
            End Get
        End Property
        Public ReadOnly Property IsErased As Boolean
            Get
                Return Target IsNot Nothing AndAlso Target.IsErased
            End Get
        End Property
        Public ReadOnly Property IsEffectivelyErased As Boolean
            Get
                ' This stub reads only the object's own erased flag. In AutoCAD an id is also
                ' effectively erased when an owner of its object is erased.
                Return IsErased
            End Get
        End Property
        Public ReadOnly Property Handle As Handle
            Get
                Return If(Target Is Nothing, New Handle(0), Target.Handle)
            End Get
        End Property
        Public ReadOnly Property Database As Database
            Get
                Return If(Target Is Nothing, Nothing, Target.Database)
            End Get
        End Property
        Public ReadOnly Property ObjectClass As RXClass
            Get
                Return If(Target Is Nothing, Nothing, RXClass.GetClass(Target.GetType()))
            End Get
        End Property
        Public ReadOnly Property OldIdPtr As IntPtr
            Get
                Return New IntPtr(Handle.Value)
            End Get
        End Property
        Public Function GetObject(ByVal Mode As OpenMode) As DBObject
            Return GetObject(Mode, False)
        End Function
        Public Function GetObject(ByVal Mode As OpenMode, ByVal OpenErased As Boolean) As DBObject
            If Target Is Nothing Then Throw New Runtime.Exception(ErrorStatus.NullObjectId)
            ' With no top transaction, the object is handed back directly after the erased check.
            ' AutoCAD's ObjectId.GetObject instead throws when no transaction is active.
            Dim Tr As Transaction = Target.Database?.TransactionManager.TopTransaction
            If Tr IsNot Nothing Then Return Tr.GetObject(Me, Mode, OpenErased)
            If Target.IsErased AndAlso Not OpenErased Then Throw New Runtime.Exception(ErrorStatus.WasErased)
            Return Target
        End Function
        Public Function CompareTo(ByVal Other As ObjectId) As Integer Implements IComparable(Of ObjectId).CompareTo
            Return Handle.Value.CompareTo(Other.Handle.Value)
        End Function
        Public Overrides Function Equals(ByVal Obj As Object) As Boolean
            Return TypeOf Obj Is ObjectId AndAlso DirectCast(Obj, ObjectId).Slot Is Slot
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return If(Slot Is Nothing, 0, System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(Slot))
        End Function
        Public Shared Operator =(ByVal A As ObjectId, ByVal B As ObjectId) As Boolean
            Return A.Slot Is B.Slot
        End Operator
        Public Shared Operator <>(ByVal A As ObjectId, ByVal B As ObjectId) As Boolean
            Return A.Slot IsNot B.Slot
        End Operator
        Public Overrides Function ToString() As String
            Return "(" & Handle.Value.ToString() & ")"
        End Function
    End Structure

    ''' <summary>Stand-in's own: the place an ObjectId refers to; SwapIdWith exchanges two objects' places.</summary>
    Friend NotInheritable Class IdSlot
        Friend Obj As DBObject
    End Class

    Public Class ObjectIdCollection
        Inherits List(Of ObjectId)
        Implements IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
        Public Sub New()
        End Sub
        Public Sub New(ByVal Ids As ObjectId())
            MyBase.New(Ids)
        End Sub
    End Class

    ''' <summary>Base of every database object.</summary>
    Public Class DBObject
        Implements IDisposable

        Friend Db As Database
        Friend HandleValue As Long
        Friend Owner As DBObject
        Friend ErasedFlag As Boolean
        Friend ExtDict As DBObject
        Friend XDataList As New StateList(Of TypedValue)
        Friend OpenedForWrite As Boolean
        Friend Slot As IdSlot

        Friend Function GetSlot() As IdSlot
            If Slot Is Nothing Then Slot = New IdSlot With {.Obj = Me}
            Return Slot
        End Function

        ''' <summary>
        ''' This object takes the other's id, handle and place in its owner, and the other takes this one's;
        ''' ids held elsewhere follow (an id refers to a slot). With SwapXData / SwapExtDict those stay with the ids.
        ''' </summary>
        Public Sub SwapIdWith(ByVal OtherId As ObjectId, ByVal SwapXData As Boolean, ByVal SwapExtDict As Boolean)
            Dim B As DBObject = OtherId.Target
            If B Is Nothing Then Throw New Runtime.Exception(ErrorStatus.NullObjectId)
            If B Is Me Then Return
            If B.Db IsNot Db OrElse Db Is Nothing Then Throw New Runtime.Exception(ErrorStatus.NotInDatabase)
            Dim Sa As IdSlot = GetSlot(), Sb As IdSlot = B.GetSlot()
            Sa.Obj = B : Sb.Obj = Me : Slot = Sb : B.Slot = Sa
            Dim H As Long = HandleValue : HandleValue = B.HandleValue : B.HandleValue = H
            Db.Objects(HandleValue) = Me : Db.Objects(B.HandleValue) = B
            Dim Oa As DBObject = Owner, Ob As DBObject = B.Owner
            If Oa IsNot Nothing AndAlso Oa Is Ob Then
                Oa.ReplaceChild(Me, B, True)
            Else
                If Oa IsNot Nothing Then Oa.ReplaceChild(Me, B)
                If Ob IsNot Nothing Then Ob.ReplaceChild(B, Me)
            End If
            Owner = Ob : B.Owner = Oa
            If SwapXData Then
                Dim X As New List(Of TypedValue)(XDataList)
                XDataList.Clear() : XDataList.AddRange(B.XDataList)
                B.XDataList.Clear() : B.XDataList.AddRange(X)
            End If
            If SwapExtDict Then
                Dim E As DBObject = ExtDict : ExtDict = B.ExtDict : B.ExtDict = E
                If ExtDict IsNot Nothing Then ExtDict.Owner = Me
                If B.ExtDict IsNot Nothing Then B.ExtDict.Owner = B
            End If
        End Sub

        ''' <summary>Stand-in's own: an owner puts New where Old stood in its lists (Both: exchanges the two).</summary>
        Friend Sub ReplaceChild(ByVal Old As DBObject, ByVal [New] As DBObject, Optional ByVal Both As Boolean = False)
            For Each F As Reflection.FieldInfo In ObjectState.Fields(Me.GetType())
                Dim L As IList = TryCast(F.GetValue(Me), IList)
                If L Is Nothing OrElse Not TypeOf L Is ICloneableList Then Continue For
                Dim Ia As Integer = L.IndexOf(Old), Ib As Integer = L.IndexOf([New])
                If Ia < 0 Then Continue For
                If Not GetType(DBObject).IsAssignableFrom(L.GetType().GetGenericArguments()(0)) OrElse Not L.GetType().GetGenericArguments()(0).IsInstanceOfType([New]) Then Continue For
                L(Ia) = [New]
                If Both AndAlso Ib >= 0 Then L(Ib) = Old
            Next
        End Sub

        ''' <summary>The stand-in has no COM layer: an object is its own automation object.</summary>
        Public ReadOnly Property AcadObject As Object
            Get
                Return Me
            End Get
        End Property
        Public Shared Function FromAcadObject(ByVal AcadObj As Object) As ObjectId
            Dim Obj As DBObject = TryCast(AcadObj, DBObject)
            Return If(Obj Is Nothing, ObjectId.Null, Obj.ObjectId)
        End Function

        Public ReadOnly Property ObjectId As ObjectId
            Get
                Return If(Db Is Nothing, ObjectId.Null, New ObjectId(Me))
            End Get
        End Property
        Public ReadOnly Property Id As ObjectId
            Get
                Return ObjectId
            End Get
        End Property
        Public ReadOnly Property Handle As Handle
            Get
                Return New Handle(HandleValue)
            End Get
        End Property
        Public ReadOnly Property Database As Database
            Get
                Return Db
            End Get
        End Property
        Public Property OwnerId As ObjectId
            Get
                Return If(Owner Is Nothing, ObjectId.Null, Owner.ObjectId)
            End Get
            Set(ByVal Value As ObjectId)
                Owner = Value.Target
            End Set
        End Property
        Public ReadOnly Property IsErased As Boolean
            Get
                Return ErasedFlag
            End Get
        End Property
        Public ReadOnly Property IsNewObject As Boolean
            Get
                Return Db Is Nothing
            End Get
        End Property
        Public ReadOnly Property IsWriteEnabled As Boolean
            Get
                Return OpenedForWrite OrElse Db Is Nothing
            End Get
        End Property
        Public ReadOnly Property IsReadEnabled As Boolean
            Get
                Return True
            End Get
        End Property
        Public ReadOnly Property ExtensionDictionary As ObjectId
            Get
                Return If(ExtDict Is Nothing, ObjectId.Null, ExtDict.ObjectId)
            End Get
        End Property
        Public Sub [Erase]()
            [Erase](True)
        End Sub
        Public Overridable Sub [Erase](ByVal DoErase As Boolean)
            ' This stub makes no open-for-write check. In AutoCAD, erasing an object that is not
            ' open for write throws.
            ErasedFlag = DoErase
        End Sub
        Public Sub UpgradeOpen()
            If Not OpenedForWrite Then
                Dim Tr As Transaction = Db?.TransactionManager.TopTransaction
                If Tr IsNot Nothing Then Tr.Remember(Me)
                OpenedForWrite = True
                If Db IsNot Nothing Then Db.OnOpenedForModify(Me)
            End If
        End Sub
        Public Sub DowngradeOpen()
            OpenedForWrite = False
        End Sub
        Public Sub CreateExtensionDictionary()
            If ExtDict Is Nothing OrElse ExtDict.IsErased Then
                ExtDict = New DBDictionary()
                If Db IsNot Nothing Then Db.AddObject(ExtDict, Me)
            End If
        End Sub
        Public Property XData As ResultBuffer
            Get
                Return If(XDataList.Count = 0, Nothing, New ResultBuffer(XDataList.ToArray()))
            End Get
            Set(ByVal Value As ResultBuffer)
                ' As in the host: each application's group in Value replaces that application's group; a handle (1005) is kept
                ' and given back as its hex text.
                If Value Is Nothing Then Return
                Dim Groups As List(Of List(Of TypedValue)) = SplitXData(Value.AsArray().Select(Function(V) If(V.TypeCode = DxfCode.ExtendedDataHandle AndAlso TypeOf V.Value Is Handle, New TypedValue(V.TypeCode, V.Value.ToString()), V)).ToArray())
                Dim Kept As List(Of List(Of TypedValue)) = SplitXData(XDataList.ToArray())
                For Each G In Groups
                    Kept.RemoveAll(Function(K) String.Equals(CStr(K(0).Value), CStr(G(0).Value), StringComparison.OrdinalIgnoreCase))
                    If G.Count > 1 Then Kept.Add(G)
                Next
                XDataList.Clear()
                For Each G In Kept
                    XDataList.AddRange(G)
                Next
            End Set
        End Property
        Public Function GetXDataForApplication(ByVal AppName As String) As ResultBuffer
            For Each G In SplitXData(XDataList.ToArray())
                If String.Equals(CStr(G(0).Value), AppName, StringComparison.OrdinalIgnoreCase) Then Return New ResultBuffer(G.ToArray())
            Next
            Return Nothing
        End Function
        Private Shared Function SplitXData(ByVal Vals As TypedValue()) As List(Of List(Of TypedValue))
            Dim Groups As New List(Of List(Of TypedValue))
            For Each V As TypedValue In Vals
                If V.TypeCode = DxfCode.ExtendedDataRegAppName Then
                    Groups.Add(New List(Of TypedValue) From {V})
                ElseIf Groups.Count > 0 Then
                    Groups(Groups.Count - 1).Add(V)
                End If
            Next
            Return Groups
        End Function
        ''' <summary>A copy outside any database: lists copied, owned child objects cloned too.</summary>
        Public Overridable Function Clone() As Object
            Dim Cpy As DBObject = CType(MemberwiseClone(), DBObject)
            Cpy.Db = Nothing : Cpy.HandleValue = 0 : Cpy.Owner = Nothing : Cpy.ErasedFlag = False
            Cpy.ExtDict = Nothing : Cpy.OpenedForWrite = True : Cpy.Slot = Nothing
            For Each F As Reflection.FieldInfo In ObjectState.Fields(Cpy.GetType())
                Dim V As Object = F.GetValue(Cpy)
                If TypeOf V Is ICloneableList Then
                    Dim L As IList = CType(DirectCast(V, ICloneableList).CopyList(), IList)
                    For I As Integer = 0 To L.Count - 1
                        Dim Child As DBObject = TryCast(L(I), DBObject)
                        If Child IsNot Nothing AndAlso Child.Owner Is Me Then
                            Dim ChildCpy As DBObject = CType(Child.Clone(), DBObject)
                            ChildCpy.Owner = Cpy
                            L(I) = ChildCpy
                        End If
                    Next
                    F.SetValue(Cpy, L)
                End If
            Next
            Return Cpy
        End Function

        ''' <summary>Stand-in's own: an owner forgets a child that is taken out.</summary>
        Friend Overridable Sub ForgetChild(ByVal Child As DBObject)
        End Sub
        Public Overridable Sub Dispose() Implements IDisposable.Dispose
            _IsDisposed = True
        End Sub
        Public ReadOnly Property IsDisposed As Boolean
    End Class

End Namespace
