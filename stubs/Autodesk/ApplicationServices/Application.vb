' Stand-in for the host's .NET API (Autodesk.AutoCAD.ApplicationServices): the application, its documents and their events.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.StandIn

Namespace Autodesk.AutoCAD.ApplicationServices

    Public NotInheritable Class Application
        Private Shared Mgr As DocumentCollection
        ''' <summary>
        ''' One table serves the whole session, so every open document reads and writes the same
        ''' values, unlike AutoCAD, which keeps many of these variables (such as CLAYER) in each
        ''' drawing.
        ''' </summary>
        Friend Shared ReadOnly SysVars As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {
            {"CMDECHO", 1S}, {"OSMODE", 0S}, {"PDMODE", 0S}, {"PDSIZE", 0.0}, {"CLAYER", "0"}, {"TEXTSIZE", 0.2}, {"DIMSCALE", 1.0},
            {"LUNITS", 2S}, {"LUPREC", 4S}, {"AUNITS", 0S}, {"AUPREC", 0S}, {"ANGBASE", 0.0}, {"ANGDIR", 0S}, {"INSUNITS", 2S},
            {"MEASUREMENT", 0S}, {"DWGNAME", "Drawing1.dwg"}, {"DWGPREFIX", ""}, {"FILEDIA", 1S}, {"PICKFIRST", 1S}, {"TILEMODE", 1S},
            {"CVPORT", 2S}, {"VIEWCTR", New Geometry.Point3d(0, 0, 0)}, {"VIEWSIZE", 10.0}, {"EXTMIN", New Geometry.Point3d(0, 0, 0)},
            {"EXTMAX", New Geometry.Point3d(0, 0, 0)}, {"CECOLOR", "BYLAYER"}, {"CELTYPE", "BYLAYER"}, {"PSLTSCALE", 1S}, {"LTSCALE", 1.0},
            {"CANNOSCALEVALUE", 1.0}, {"USERR1", 0.0}, {"USERS1", ""}, {"PLINEWID", 0.0}, {"ELEVATION", 0.0}, {"LWDISPLAY", 0S},
            {"APERTURE", 10S}, {"AUTOSNAP", 63S}, {"CGEOCS", ""}, {"CMLSCALE", 1.0}, {"COLORTHEME", 0S}, {"DELOBJ", 3S}, {"DRAWORDERCTL", 3S},
            {"FILLETRAD", 0.0}, {"GEOMARKPOSITIONSIZE", 1.0}, {"INSBASE", New Geometry.Point3d(0, 0, 0)}, {"LOGINNAME", Environment.UserName},
            {"MLEADERSCALE", 1.0}, {"MODEMACRO", ""}, {"MSLTSCALE", 1S}, {"MYDOCUMENTSPREFIX", Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)},
            {"NOMUTT", 0S}, {"ORTHOMODE", 0S}, {"OSNAPZ", 0S}, {"PICKSTYLE", 1S}, {"ROAMABLEROOTPREFIX", IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Autodesk", "StandIn") & IO.Path.DirectorySeparatorChar},
            {"SCREENSIZE", New Geometry.Point2d(1280, 800)}, {"SNAPANG", 0.0}, {"SNAPMODE", 0S}, {"SNAPUNIT", New Geometry.Point2d(0.5, 0.5)}, {"SORTENTS", 127S},
            {"USERS4", ""}, {"WIPEOUTFRAME", 1S}, {"_PKSER", ""}}

        Public Shared ReadOnly Property DocumentManager As DocumentCollection
            Get
                If Mgr Is Nothing Then Mgr = New DocumentCollection()
                Return Mgr
            End Get
        End Property

        Public Shared Event SystemVariableChanged As SystemVariableChangedEventHandler

        Public Shared Function GetSystemVariable(ByVal Name As String) As Object
            Dim Val As Object = Nothing
            Dim Doc As Document = If(Mgr Is Nothing, Nothing, Mgr.MdiActiveDocument)
            ' Read-only variables the host derives from the active drawing and the command line.
            Select Case Name.ToUpperInvariant()
                Case "CMDNAMES"
                    Return If(CommandRunner.Running, "").ToUpperInvariant()
                Case "DWGTITLED"
                    Return If(Doc IsNot Nothing AndAlso IO.Path.IsPathRooted(Doc.Name), 1S, 0S)
                Case "DWGNAME"
                    If Doc IsNot Nothing Then Return IO.Path.GetFileName(Doc.Name)
                Case "DWGPREFIX"
                    If Doc IsNot Nothing AndAlso IO.Path.IsPathRooted(Doc.Name) Then Return IO.Path.GetDirectoryName(Doc.Name) & IO.Path.DirectorySeparatorChar
            End Select
            If SysVars.TryGetValue(Name, Val) Then Return Val
            Throw New ArgumentException("Unknown system variable " & Name)
        End Function

        ''' <summary>
        ''' Any name is stored, even an unknown or read-only one, and the event fires on every call,
        ''' whether or not the value changed; AutoCAD rejects names it does not know.
        ''' </summary>
        Public Shared Sub SetSystemVariable(ByVal Name As String, ByVal Value As Object)
            SysVars(Name) = Value
            RaiseEvent SystemVariableChanged(Nothing, New SystemVariableChangedEventArgs(Name, True))
        End Sub

        Public Shared Sub ShowAlertDialog(ByVal Message As String)
            ' Writes the message to HostIO rather than opening a dialog, so nothing waits for the
            ' user, unlike AutoCAD, which shows a modal alert box.
            HostIO.Write("[Alert] " & Message & vbLf)
        End Sub

        ''' <summary>A real modal WinForms dialog; FormDriver runs what a test or script queued for it, else closes it (Cancel).</summary>
        Public Shared Function ShowModalDialog(ByVal Form As System.Windows.Forms.Form) As System.Windows.Forms.DialogResult
            Return FormDriver.ShowModal(Form, Nothing)
        End Function

        Public Shared Function ShowModalDialog(ByVal Owner As System.Windows.Forms.IWin32Window, ByVal Form As System.Windows.Forms.Form) As System.Windows.Forms.DialogResult
            Return FormDriver.ShowModal(Form, Owner)
        End Function

        Public Shared Function ShowModalDialog(ByVal Owner As System.Windows.Forms.IWin32Window, ByVal Form As System.Windows.Forms.Form, ByVal PersistSizeAndPosition As Boolean) As System.Windows.Forms.DialogResult
            ' PersistSizeAndPosition is ignored here, so the form's size and position are not
            ' remembered between showings as they are in AutoCAD.
            Return FormDriver.ShowModal(Form, Owner)
        End Function

        Public Shared Sub ShowModelessDialog(ByVal Form As System.Windows.Forms.Form)
            FormDriver.ShowModeless(Form, Nothing)
        End Sub

        Public Shared Sub ShowModelessDialog(ByVal Owner As System.Windows.Forms.IWin32Window, ByVal Form As System.Windows.Forms.Form)
            FormDriver.ShowModeless(Form, Owner)
        End Sub

        Public Shared Sub ShowModelessDialog(ByVal Owner As System.Windows.Forms.IWin32Window, ByVal Form As System.Windows.Forms.Form, ByVal PersistSizeAndPosition As Boolean)
            FormDriver.ShowModeless(Form, Owner)
        End Sub

        Private Shared Main As Global.Autodesk.AutoCAD.Windows.Window
        ''' <summary>The host's main window: a real, hidden WinForms form made on first use.</summary>
        Public Shared ReadOnly Property MainWindow As Global.Autodesk.AutoCAD.Windows.Window
            Get
                If Main Is Nothing Then Main = New Global.Autodesk.AutoCAD.Windows.Window()
                Return Main
            End Get
        End Property

        Public Shared ReadOnly Property StatusBar As New Global.Autodesk.AutoCAD.Windows.StatusBar

        Private Shared ComApp As Global.Autodesk.AutoCAD.Interop.AcadApplication
        ''' <summary>The host's ActiveX application object, which the code calls late-bound (as Object).</summary>
        Public Shared ReadOnly Property AcadApplication As Object
            Get
                If ComApp Is Nothing Then ComApp = New Global.Autodesk.AutoCAD.Interop.AcadApplication()
                Return ComApp
            End Get
        End Property

        ''' <summary>The host's ActiveX preferences (the OPTIONS settings), also called late-bound.</summary>
        Public Shared ReadOnly Property Preferences As Object
            Get
                Return CType(AcadApplication, Global.Autodesk.AutoCAD.Interop.AcadApplication).Preferences
            End Get
        End Property

        ''' <summary>
        ''' Does nothing here, unlike AutoCAD, which refreshes the display.
        ''' </summary>
        Public Shared Sub UpdateScreen()
        End Sub

        ''' <summary>Stand-in's own: the partial menus loaded (the stand-in has no menus to show).</summary>
        Public Shared ReadOnly Property LoadedMenus As New List(Of String)

        Public Shared Sub LoadPartialMenu(ByVal FileName As String)
            LoadedMenus.Add(FileName)
        End Sub

        Public Shared Sub InvokeHelp(ByVal HelpFile As String, ByVal Topic As String)
            ' Writes the file and topic to HostIO instead of opening the help viewer as AutoCAD
            ' does.
            HostIO.Write("[Help] " & HelpFile & If(String.IsNullOrEmpty(Topic), "", " " & Topic) & vbLf)
        End Sub

        ''' <summary>Raised when the host's OPTIONS dialog opens: handlers add their tabs.</summary>
        Public Shared Event DisplayingOptionDialog As TabbedDialogEventHandler

        ''' <summary>Stand-in's own: the OPTIONS dialog: raises DisplayingOptionDialog, shows the tabs added, and runs their OK actions on OK.</summary>
        Public Shared Function ShowOptionsDialog() As System.Windows.Forms.DialogResult
            Dim E As New TabbedDialogEventArgs()
            RaiseEvent DisplayingOptionDialog(Nothing, E)
            Using Dlg As New System.Windows.Forms.Form With {.Text = "Options", .Width = 640, .Height = 480}
                Dim Tabs As New System.Windows.Forms.TabControl With {.Dock = System.Windows.Forms.DockStyle.Fill}
                For Each T In E.Tabs
                    Dim Page As New System.Windows.Forms.TabPage(T.Key)
                    T.Value.Control.Dock = System.Windows.Forms.DockStyle.Fill
                    Page.Controls.Add(T.Value.Control)
                    Tabs.TabPages.Add(Page)
                Next
                Dim Bar As New System.Windows.Forms.FlowLayoutPanel With {.Dock = System.Windows.Forms.DockStyle.Bottom, .Height = 34, .FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft}
                Dim Cancel As New System.Windows.Forms.Button With {.Text = "Cancel", .Name = "Cancel", .DialogResult = System.Windows.Forms.DialogResult.Cancel}
                Dim Ok As New System.Windows.Forms.Button With {.Text = "OK", .Name = "OK", .DialogResult = System.Windows.Forms.DialogResult.OK}
                Bar.Controls.Add(Cancel) : Bar.Controls.Add(Ok)
                Dlg.Controls.Add(Tabs) : Dlg.Controls.Add(Bar)
                Dlg.AcceptButton = Ok : Dlg.CancelButton = Cancel
                Dim Res As System.Windows.Forms.DialogResult = ShowModalDialog(Dlg)
                For Each T In E.Tabs
                    T.Value.Control.Parent.Controls.Remove(T.Value.Control)
                    ' Only OnOK is ever called; OnCancel, OnHelp and OnApply are kept but never
                    ' invoked, unlike AutoCAD, which calls a tab's cancel action when the dialog
                    ' is cancelled.
                    If Res = System.Windows.Forms.DialogResult.OK AndAlso T.Value.OnOK IsNot Nothing Then T.Value.OnOK.Invoke()
                Next
                Return Res
            End Using
        End Function

        Public Shared ReadOnly Property Version As Version
            Get
                ' A fixed 24.3, whatever is running, unlike AutoCAD, which reports its own
                ' release.
                Return New Version(24, 3)
            End Get
        End Property
    End Class

    Public Delegate Sub TabbedDialogAction()
    Public Delegate Sub TabbedDialogEventHandler(ByVal Sender As Object, ByVal E As TabbedDialogEventArgs)

    ''' <summary>A tab the plug-in adds to the host's OPTIONS dialog: its control and what OK does.</summary>
    Public Class TabbedDialogExtension
        Public ReadOnly Property Control As System.Windows.Forms.Control
        Public ReadOnly Property OnOK As TabbedDialogAction
        Public ReadOnly Property OnCancel As TabbedDialogAction
        Public ReadOnly Property OnHelp As TabbedDialogAction
        Public ReadOnly Property OnApply As TabbedDialogAction
        Public Sub New(ByVal Control As System.Windows.Forms.Control, ByVal OnOK As TabbedDialogAction)
            Me.Control = Control : Me.OnOK = OnOK
        End Sub
        Public Sub New(ByVal Control As System.Windows.Forms.Control, ByVal OnOK As TabbedDialogAction, ByVal OnCancel As TabbedDialogAction, ByVal OnHelp As TabbedDialogAction, ByVal OnApply As TabbedDialogAction)
            Me.Control = Control : Me.OnOK = OnOK : Me.OnCancel = OnCancel : Me.OnHelp = OnHelp : Me.OnApply = OnApply
        End Sub
    End Class

    Public Class TabbedDialogEventArgs
        Inherits EventArgs
        Friend ReadOnly Tabs As New List(Of KeyValuePair(Of String, TabbedDialogExtension))
        Public Sub AddTab(ByVal Name As String, ByVal TabbedDialogExtension As TabbedDialogExtension)
            Tabs.Add(New KeyValuePair(Of String, TabbedDialogExtension)(Name, TabbedDialogExtension))
        End Sub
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
        Public Event DocumentBecameCurrent As DocumentCollectionEventHandler

        Public Property MdiActiveDocument As Document
            Get
                Return Active
            End Get
            Set(ByVal Value As Document)
                Active = Value
                Applications.ActiveDatabase = If(Value Is Nothing, Nothing, Value.Database)
                If Value IsNot Nothing Then
                    RaiseEvent DocumentActivated(Me, New DocumentCollectionEventArgs(Value))
                    RaiseEvent DocumentBecameCurrent(Me, New DocumentCollectionEventArgs(Value))
                End If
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
            ' TemplateFileName is ignored: each new drawing starts from a default database rather
            ' than from the template, unlike AutoCAD.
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
        Public Event ImpliedSelectionChanged As EventHandler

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

        Private GraMgr As Global.Autodesk.AutoCAD.GraphicsSystem.Manager
        ''' <summary>The document's graphics system manager (views and devices; the stand-in renders nothing).</summary>
        Public ReadOnly Property GraphicsManager As Global.Autodesk.AutoCAD.GraphicsSystem.Manager
            Get
                If GraMgr Is Nothing Then GraMgr = New Global.Autodesk.AutoCAD.GraphicsSystem.Manager(Me)
                Return GraMgr
            End Get
        End Property

        Public Function LockDocument() As DocumentLock
            ' The lock holds nothing and its Dispose is empty, so code that changes a document
            ' without locking it works here but fails in AutoCAD.
            Return New DocumentLock()
        End Function

        ''' <summary>Runs the commands in the string through the host's command runner, one line per command.</summary>
        Public Sub SendStringToExecute(ByVal Command As String, ByVal Activate As Boolean, ByVal WrapUpInactiveDoc As Boolean, ByVal EchoCommand As Boolean)
            ' Activate, WrapUpInactiveDoc and EchoCommand are ignored; the text is only queued,
            ' and it runs only when something calls CommandRunner.RunPending.
            CommandRunner.Queue(Me, Command)
        End Sub

        ''' <summary>Saves the drawing under the name and closes it.</summary>
        Public Sub CloseAndSave(ByVal FileName As String)
            Database.SaveAs(FileName, DwgVersion.Current)
            Name = FileName
            Application.DocumentManager.CloseDocument(Me)
        End Sub

        Public Sub CloseAndDiscard()
            Application.DocumentManager.CloseDocument(Me)
        End Sub

        Friend Sub RaiseImpliedSelectionChanged()
            RaiseEvent ImpliedSelectionChanged(Me, EventArgs.Empty)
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

Namespace Autodesk.AutoCAD.ApplicationServices.Core

    ''' <summary>The host's core application class: the same documents and system variables as ApplicationServices.Application.</summary>
    Public NotInheritable Class Application
        Public Shared ReadOnly Property DocumentManager As DocumentCollection
            Get
                Return ApplicationServices.Application.DocumentManager
            End Get
        End Property
        Public Shared Function GetSystemVariable(ByVal Name As String) As Object
            Return ApplicationServices.Application.GetSystemVariable(Name)
        End Function
        Public Shared Sub SetSystemVariable(ByVal Name As String, ByVal Value As Object)
            ApplicationServices.Application.SetSystemVariable(Name, Value)
        End Sub
        Public Shared ReadOnly Property Version As Version
            Get
                Return ApplicationServices.Application.Version
            End Get
        End Property
        Public Shared Sub UpdateScreen()
        End Sub
        Public Shared Custom Event SystemVariableChanged As SystemVariableChangedEventHandler
            AddHandler(ByVal Value As SystemVariableChangedEventHandler)
                AddHandler ApplicationServices.Application.SystemVariableChanged, Value
            End AddHandler
            RemoveHandler(ByVal Value As SystemVariableChangedEventHandler)
                RemoveHandler ApplicationServices.Application.SystemVariableChanged, Value
            End RemoveHandler
            RaiseEvent(ByVal Sender As Object, ByVal E As SystemVariableChangedEventArgs)
            End RaiseEvent
        End Event
    End Class

End Namespace
