' Stand-in for the host's .NET API (Autodesk.AutoCAD.ApplicationServices): the application, its documents and their events.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.StandIn

Namespace Autodesk.AutoCAD.ApplicationServices

    Public NotInheritable Class Application
        Private Shared Mgr As DocumentCollection
        Friend Shared ReadOnly SysVars As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {
            {"CMDECHO", 1S}, {"OSMODE", 0S}, {"PDMODE", 0S}, {"PDSIZE", 0.0}, {"CLAYER", "0"}, {"TEXTSIZE", 0.2}, {"DIMSCALE", 1.0},
            {"LUNITS", 2S}, {"LUPREC", 4S}, {"AUNITS", 0S}, {"AUPREC", 0S}, {"ANGBASE", 0.0}, {"ANGDIR", 0S}, {"INSUNITS", 2S},
            {"MEASUREMENT", 0S}, {"DWGNAME", "Drawing1.dwg"}, {"DWGPREFIX", ""}, {"FILEDIA", 1S}, {"PICKFIRST", 1S}, {"TILEMODE", 1S},
            {"CVPORT", 2S}, {"VIEWCTR", New Geometry.Point3d(0, 0, 0)}, {"VIEWSIZE", 10.0}, {"EXTMIN", New Geometry.Point3d(0, 0, 0)},
            {"EXTMAX", New Geometry.Point3d(0, 0, 0)}, {"CECOLOR", "BYLAYER"}, {"CELTYPE", "BYLAYER"}, {"PSLTSCALE", 1S}, {"LTSCALE", 1.0},
            {"CANNOSCALEVALUE", 1.0}, {"USERR1", 0.0}, {"USERS1", ""}, {"PLINEWID", 0.0}, {"ELEVATION", 0.0}, {"LWDISPLAY", 0S}}

        Public Shared ReadOnly Property DocumentManager As DocumentCollection
            Get
                If Mgr Is Nothing Then Mgr = New DocumentCollection()
                Return Mgr
            End Get
        End Property

        Public Shared Event SystemVariableChanged As SystemVariableChangedEventHandler

        Public Shared Function GetSystemVariable(ByVal Name As String) As Object
            Dim Val As Object = Nothing
            If SysVars.TryGetValue(Name, Val) Then Return Val
            Throw New ArgumentException("Unknown system variable " & Name)
        End Function

        Public Shared Sub SetSystemVariable(ByVal Name As String, ByVal Value As Object)
            SysVars(Name) = Value
            RaiseEvent SystemVariableChanged(Nothing, New SystemVariableChangedEventArgs(Name, True))
        End Sub

        Public Shared Sub ShowAlertDialog(ByVal Message As String)
            HostIO.Write("[Alert] " & Message & vbLf)
        End Sub

        Public Shared Function ShowModalDialog(ByVal Form As Windows.Forms.Form) As Windows.Forms.DialogResult
            Return Form.ShowDialog()
        End Function

        Public Shared Function ShowModalDialog(ByVal Owner As Windows.Forms.IWin32Window, ByVal Form As Windows.Forms.Form) As Windows.Forms.DialogResult
            Return Form.ShowDialog(Owner)
        End Function

        Public Shared Function ShowModalDialog(ByVal Owner As Windows.Forms.IWin32Window, ByVal Form As Windows.Forms.Form, ByVal PersistSizeAndPosition As Boolean) As Windows.Forms.DialogResult
            Return Form.ShowDialog(Owner)
        End Function

        Public Shared Sub ShowModelessDialog(ByVal Form As Windows.Forms.Form)
            Form.Show()
        End Sub

        Public Shared ReadOnly Property Version As Version
            Get
                Return New Version(24, 3)
            End Get
        End Property
    End Class

    Public Delegate Sub SystemVariableChangedEventHandler(ByVal Sender As Object, ByVal E As SystemVariableChangedEventArgs)

    Public Class SystemVariableChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property Name As String
        Public ReadOnly Property Changed As Boolean
        Public Sub New(ByVal Name As String, ByVal Changed As Boolean)
            Me.Name = Name : Me.Changed = Changed
        End Sub
    End Class

    Public Delegate Sub DocumentCollectionEventHandler(ByVal Sender As Object, ByVal E As DocumentCollectionEventArgs)

    Public Class DocumentCollectionEventArgs
        Inherits EventArgs
        Public ReadOnly Property Document As Document
        Public Sub New(ByVal Doc As Document)
            Document = Doc
        End Sub
    End Class

    Public Class DocumentCollection
        Implements IEnumerable(Of Document)
        Private ReadOnly Docs As New List(Of Document)
        Private Active As Document

        Public Event DocumentCreated As DocumentCollectionEventHandler
        Public Event DocumentActivated As DocumentCollectionEventHandler
        Public Event DocumentToBeDestroyed As DocumentCollectionEventHandler

        Public Property MdiActiveDocument As Document
            Get
                Return Active
            End Get
            Set(ByVal Value As Document)
                Active = Value
                Applications.ActiveDatabase = If(Value Is Nothing, Nothing, Value.Database)
                If Value IsNot Nothing Then RaiseEvent DocumentActivated(Me, New DocumentCollectionEventArgs(Value))
            End Set
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Docs.Count
            End Get
        End Property

        ''' <summary>Stand-in's own: makes a document of a database and makes it active.</summary>
        Public Function AddDocument(ByVal Db As Database, ByVal Name As String) As Document
            Dim Doc As New Document(Db, Name)
            Docs.Add(Doc)
            RaiseEvent DocumentCreated(Me, New DocumentCollectionEventArgs(Doc))
            MdiActiveDocument = Doc
            Return Doc
        End Function

        Public Function Add(ByVal TemplateFileName As String) As Document
            Return AddDocument(New Database(True, False), "Drawing" & (Docs.Count + 1) & ".dwg")
        End Function

        Public Function Open(ByVal FileName As String) As Document
            Dim Db As New Database(False, True)
            Db.ReadDwgFile(FileName, IO.FileShare.Read, True, "")
            Return AddDocument(Db, FileName)
        End Function

        Public Sub CloseDocument(ByVal Doc As Document)
            RaiseEvent DocumentToBeDestroyed(Me, New DocumentCollectionEventArgs(Doc))
            Docs.Remove(Doc)
            MdiActiveDocument = Docs.LastOrDefault()
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of Document) Implements IEnumerable(Of Document).GetEnumerator
            Return Docs.ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Delegate Sub CommandEventHandler(ByVal Sender As Object, ByVal E As CommandEventArgs)

    Public Class CommandEventArgs
        Inherits EventArgs
        Public ReadOnly Property GlobalCommandName As String
        Public Sub New(ByVal Name As String)
            GlobalCommandName = Name
        End Sub
    End Class

    Public Class DocumentLock
        Implements IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class Document
        Public ReadOnly Property Database As Database
        Public ReadOnly Property Editor As Editor
        Public Property Name As String
        Public ReadOnly Property UserData As New Hashtable

        Public Event CommandWillStart As CommandEventHandler
        Public Event CommandEnded As CommandEventHandler
        Public Event CommandCancelled As CommandEventHandler
        Public Event CommandFailed As CommandEventHandler

        Friend Sub New(ByVal Db As Database, ByVal Name As String)
            Database = Db
            Me.Name = Name
            Editor = New Editor(Me)
        End Sub

        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return Database.TransactionManager
            End Get
        End Property

        Public Function LockDocument() As DocumentLock
            Return New DocumentLock()
        End Function

        ''' <summary>Runs the commands in the string through the host's command runner, one line per command.</summary>
        Public Sub SendStringToExecute(ByVal Command As String, ByVal Activate As Boolean, ByVal WrapUpInactiveDoc As Boolean, ByVal EchoCommand As Boolean)
            CommandRunner.Queue(Me, Command)
        End Sub

        ''' <summary>Stand-in's own: raised by the host around each command.</summary>
        Public Sub RaiseCommandWillStart(ByVal Name As String)
            RaiseEvent CommandWillStart(Me, New CommandEventArgs(Name))
        End Sub
        Public Sub RaiseCommandEnded(ByVal Name As String)
            RaiseEvent CommandEnded(Me, New CommandEventArgs(Name))
        End Sub
        Public Sub RaiseCommandCancelled(ByVal Name As String)
            RaiseEvent CommandCancelled(Me, New CommandEventArgs(Name))
        End Sub
        Public Sub RaiseCommandFailed(ByVal Name As String)
            RaiseEvent CommandFailed(Me, New CommandEventArgs(Name))
        End Sub
    End Class

End Namespace
