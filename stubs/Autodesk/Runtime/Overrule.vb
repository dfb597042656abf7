' Stand-in for the host's .NET API (Autodesk.AutoCAD.Runtime): overrules and the progress meter.
Namespace Autodesk.AutoCAD.Runtime

    ''' <summary>Overrules registered by class; Overruling switches them all on or off. The stand-in keeps the registrations.</summary>
    Public Class Overrule
        Private Shared ReadOnly Registered As New List(Of KeyValuePair(Of RXClass, Overrule))
        Public Shared Property Overruling As Boolean
        Public Shared Sub AddOverrule(ByVal TargetClass As RXClass, ByVal Overrule As Overrule, ByVal AddAtHead As Boolean)
            Dim Item As New KeyValuePair(Of RXClass, Overrule)(TargetClass, Overrule)
            If AddAtHead Then Registered.Insert(0, Item) Else Registered.Add(Item)
        End Sub
        Public Shared Sub RemoveOverrule(ByVal TargetClass As RXClass, ByVal Overrule As Overrule)
            Registered.RemoveAll(Function(R) R.Key Is TargetClass AndAlso R.Value Is Overrule)
        End Sub
        Public Shared Function HasOverrule(ByVal Subject As Object, ByVal OverruleClass As RXClass) As Boolean
            Return Registered.Any(Function(R) R.Key.Type.IsInstanceOfType(Subject) AndAlso OverruleClass.Type.IsInstanceOfType(R.Value))
        End Function
    End Class

    ''' <summary>The host's status-bar progress meter: counts, shows nothing.</summary>
    Public Class ProgressMeter
        Implements IDisposable
        Public ReadOnly Property Limit As Integer
        Public ReadOnly Property Position As Integer
        Public ReadOnly Property Running As Boolean
        Public Sub Start()
            _Running = True : _Position = 0
        End Sub
        Public Sub Start(ByVal DisplayString As String)
            Start()
        End Sub
        Public Sub SetLimit(ByVal Max As Integer)
            _Limit = Max
        End Sub
        Public Sub MeterProgress()
            _Position += 1
        End Sub
        Public Sub [Stop]()
            _Running = False
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            _Running = False
        End Sub
    End Class

End Namespace

Namespace Autodesk.AutoCAD.DatabaseServices

    ''' <summary>Overrules of database objects' behaviour by kind; registered with Overrule.AddOverrule. The stand-in keeps them only.</summary>
    Public Class ObjectOverrule
        Inherits Runtime.Overrule
    End Class

    Public Class TransformOverrule
        Inherits Runtime.Overrule
    End Class

    Public Class GripOverrule
        Inherits Runtime.Overrule
    End Class

    Public Class OsnapOverrule
        Inherits Runtime.Overrule
    End Class

End Namespace
