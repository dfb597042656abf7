' Stand-in for the host's .NET API (Autodesk.AutoCAD.Runtime): attributes, RXClass, the host exception.
Namespace Autodesk.AutoCAD.Runtime

    Public Interface IExtensionApplication
        Sub Initialize()
        Sub Terminate()
    End Interface

    <Flags>
    Public Enum CommandFlags
        Modal = 0
        Transparent = 1
        UsePickSet = 2
        Redraw = 4
        NoPerspective = 8
        NoMultiple = 16
        NoTileMode = 32
        NoPaperSpace = 64
        NoOem = 256
        Undefined = 512
        InProgress = 1024
        Defun = 2048
        NoNewStack = 65536
        NoInternalLock = 131072
        DocReadLock = 524288
        DocExclusiveLock = 1048576
        Session = 2097152
    End Enum

    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=True)>
    Public Class CommandMethodAttribute
        Inherits Attribute
        Public ReadOnly Property GlobalName As String
        Public ReadOnly Property Flags As CommandFlags
        Public ReadOnly Property GroupName As String
        Public Sub New(ByVal GlobalName As String)
            Me.GlobalName = GlobalName
        End Sub
        Public Sub New(ByVal GlobalName As String, ByVal Flags As CommandFlags)
            Me.GlobalName = GlobalName : Me.Flags = Flags
        End Sub
        Public Sub New(ByVal GroupName As String, ByVal GlobalName As String, ByVal Flags As CommandFlags)
            Me.GroupName = GroupName : Me.GlobalName = GlobalName : Me.Flags = Flags
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=True)>
    Public Class LispFunctionAttribute
        Inherits Attribute
        Public ReadOnly Property GlobalName As String
        Public Sub New(ByVal GlobalName As String)
            Me.GlobalName = GlobalName
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Assembly)>
    Public Class ExtensionApplicationAttribute
        Inherits Attribute
        Public ReadOnly Property Type As Type
        Public Sub New(ByVal Type As Type)
            Me.Type = Type
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Assembly, AllowMultiple:=True)>
    Public Class CommandClassAttribute
        Inherits Attribute
        Public ReadOnly Property Type As Type
        Public Sub New(ByVal Type As Type)
            Me.Type = Type
        End Sub
    End Class

    Public Enum ErrorStatus
        OK = 0
        NotApplicable = 3
        InvalidInput = 4
        KeyNotFound = 6
        DuplicateKey = 7
        InvalidIndex = 8
        NullObjectId = 5
        WasErased = 22
        NotOpenForWrite = 26
        InvalidDxfCode = 29
        NoActiveTransactions = 103
        DuplicateRecordName = 147
        NotInDatabase = 42
        FileNotFound = 82
        InvalidDwgVersion = 92
        UserBreak = 124
    End Enum

    Public Class Exception
        Inherits System.Exception
        Public ReadOnly Property ErrorStatus As ErrorStatus
        Public Sub New(ByVal Status As ErrorStatus)
            ' The message is the bare status name, such as WasErased, where AutoCAD's own
            ' exception messages read eWasErased.
            MyBase.New(Status.ToString())
            ErrorStatus = Status
        End Sub
        Public Sub New(ByVal Status As ErrorStatus, ByVal Message As String)
            MyBase.New(Message)
            ErrorStatus = Status
        End Sub
    End Class

    ''' <summary>The runtime class of a database object: its .NET name and its DXF name.</summary>
    Public Class RXClass
        Private Shared ReadOnly Known As New Dictionary(Of Type, RXClass)
        Public ReadOnly Property Name As String
        Public ReadOnly Property DxfName As String
        Public ReadOnly Property Type As Type
        Private Sub New(ByVal T As Type)
            Type = T
            Dim Cls As ClassNameAttribute = CType(Attribute.GetCustomAttribute(T, GetType(ClassNameAttribute), False), ClassNameAttribute)
            ' AutoCAD reads this name from the native class, which for some types, such as
            ' Polyline2d (native AcDb2dPolyline), is not a prefix plus the .NET name, so such
            ' types need ClassNameAttribute here to match.
            Name = If(Cls IsNot Nothing, Cls.ClassName, If(T.Namespace IsNot Nothing AndAlso T.Namespace.StartsWith("Autodesk.Civil"), "AeccDb", "AcDb") & T.Name)
            Dim Att As DxfNameAttribute = CType(Attribute.GetCustomAttribute(T, GetType(DxfNameAttribute)), DxfNameAttribute)
            DxfName = If(Att Is Nothing, T.Name.ToUpperInvariant(), Att.DxfName)
        End Sub
        Public Shared Function GetClass(ByVal T As Type) As RXClass
            SyncLock Known
                Dim C As RXClass = Nothing
                If Not Known.TryGetValue(T, C) Then C = New RXClass(T) : Known(T) = C
                Return C
            End SyncLock
        End Function
        Public ReadOnly Property MyParent As RXClass
            Get
                Return If(Type.BaseType Is Nothing OrElse Type.BaseType Is GetType(Object), Nothing, GetClass(Type.BaseType))
            End Get
        End Property
        Public Function IsDerivedFrom(ByVal Other As RXClass) As Boolean
            Return Other IsNot Nothing AndAlso Other.Type.IsAssignableFrom(Type)
        End Function
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    ''' <summary>Stand-in's own: the runtime class name where it is not AcDb (AeccDb for Civil) and the .NET name.</summary>
    <AttributeUsage(AttributeTargets.Class)>
    Public Class ClassNameAttribute
        Inherits Attribute
        Public ReadOnly Property ClassName As String
        Public Sub New(ByVal ClassName As String)
            Me.ClassName = ClassName
        End Sub
    End Class

    ''' <summary>Stand-in's own: the DXF name of a class where it is not its upper-case .NET name.</summary>
    <AttributeUsage(AttributeTargets.Class)>
    Public Class DxfNameAttribute
        Inherits Attribute
        Public ReadOnly Property DxfName As String
        Public Sub New(ByVal DxfName As String)
            Me.DxfName = DxfName
        End Sub
    End Class

End Namespace

Namespace Autodesk.AutoCAD.Runtime
    Public Enum LispDataType
        None = 5000
        [Double] = 5001
        Point2d = 5002
        Int16 = 5003
        Angle = 5004
        Text = 5005
        ObjectId = 5006
        SelectionSet = 5007
        Orientation = 5008
        Point3d = 5009
        Int32 = 5010
        Void = 5014
        ListBegin = 5016
        ListEnd = 5017
        DottedPair = 5018
        Nil = 5019
        T_atom = 5021
    End Enum
End Namespace
