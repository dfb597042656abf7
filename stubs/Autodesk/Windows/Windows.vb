' Stand-in for the host's .NET API (Autodesk.AutoCAD.Windows): palette sets as real WinForms forms, the status bar's tray items.
Imports System.Drawing
Imports System.Windows.Forms
Imports Autodesk.StandIn

Namespace Autodesk.AutoCAD.Windows

    <Flags>
    Public Enum PaletteSetStyles
        NameEditable = 1
        ShowPropertiesMenu = 2
        ShowAutoHideButton = 4
        ShowCloseButton = 8
        Snappable = 32
        ShowTabForSingle = 64
        UsePaletteNameAsTitleForSingle = 128
        NoTitleBar = 32768
        PauseAutoRollupForChildModalDialog = 65536
    End Enum

    Public Enum IconType
        None = 0
        Information = 1
        Warning = 2
        Critical = 3
    End Enum

    Public Class Palette
        Public ReadOnly Property Name As String
        Public ReadOnly Property Control As Control
        Friend Sub New(ByVal Name As String, ByVal Ctl As Control)
            Me.Name = Name : Control = Ctl
        End Sub
    End Class

    ''' <summary>A dockable window of the host: here a real WinForms form holding the palettes added (tabs when more than one).</summary>
    Public Class PaletteSet
        Implements IDisposable
        Private ReadOnly Palettes As New List(Of Palette)
        Private Tabs As TabControl
        Public ReadOnly Property Form As New Form With {.ShowInTaskbar = False, .FormBorderStyle = FormBorderStyle.SizableToolWindow, .StartPosition = FormStartPosition.Manual}
        Public ReadOnly Property Id As Guid
        ''' <summary>
        ''' Style and KeepFocus are only stored in this stub and never applied to the form, so flags
        ''' such as NoTitleBar or ShowCloseButton change nothing on screen, whereas AutoCAD's
        ''' palette set draws its title bar and buttons from Style.
        ''' </summary>
        Public Property Style As PaletteSetStyles
        Public Property KeepFocus As Boolean
        ''' <summary>
        ''' Dock is a plain number stored and never acted on here, whereas in AutoCAD it is a
        ''' DockSides value that docks the palette set.
        ''' </summary>
        Public Property Dock As Integer

        Public Sub New(ByVal Name As String)
            Me.New(Name, Guid.Empty)
        End Sub
        Public Sub New(ByVal Name As String, ByVal ToolId As Guid)
            Me.New(Name, "", ToolId)
        End Sub
        Public Sub New(ByVal Name As String, ByVal Cmd As String, ByVal ToolId As Guid)
            Form.Text = Name
            Id = ToolId
            AddHandler Form.FormClosing, Sub(S As Object, E As FormClosingEventArgs)
                                             ' the host hides a palette set on close, it does not destroy it
                                             If E.CloseReason = CloseReason.UserClosing Then E.Cancel = True : Form.Hide()
                                         End Sub
        End Sub

        Public Property Name As String
            Get
                Return Form.Text
            End Get
            Set(ByVal Value As String)
                Form.Text = Value
            End Set
        End Property

        Public Function Add(ByVal Name As String, ByVal Control As Control) As Palette
            Dim Pal As New Palette(Name, Control)
            Palettes.Add(Pal)
            If Palettes.Count = 1 Then
                Control.Dock = DockStyle.Fill
                Form.Controls.Add(Control)
            Else
                If Tabs Is Nothing Then
                    Dim First As Control = Palettes(0).Control
                    Form.Controls.Remove(First)
                    Tabs = New TabControl With {.Dock = DockStyle.Fill}
                    Tabs.TabPages.Add(New TabPage(Palettes(0).Name))
                    Tabs.TabPages(0).Controls.Add(First)
                    Form.Controls.Add(Tabs)
                End If
                Dim Page As New TabPage(Name)
                Control.Dock = DockStyle.Fill
                Page.Controls.Add(Control)
                Tabs.TabPages.Add(Page)
            End If
            Return Pal
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Palettes.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As Palette
            Get
                Return Palettes(Index)
            End Get
        End Property

        Public Property MinimumSize As Size
            Get
                Return Form.MinimumSize
            End Get
            Set(ByVal Value As Size)
                Form.MinimumSize = Value
            End Set
        End Property

        Public Property Size As Size
            Get
                Return Form.Size
            End Get
            Set(ByVal Value As Size)
                Form.Size = Value
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return Form.Visible
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Form.Show()
                Else
                    Form.Hide()
                End If
            End Set
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            Form.Dispose()
        End Sub
    End Class

    ''' <summary>A bubble notice of a tray item: printed to the command line when shown.</summary>
    Public Class TrayItemBubbleWindow
        Public Property Title As String = ""
        Public Property Text As String = ""
        Public Property Text2 As String = ""
        Public Property HyperText As String = ""
        Public Property HyperLink As String = ""
        Public Property IconType As IconType
    End Class

    Public Class TrayItem
        Public Property Icon As Icon
        Public Property ToolTipText As String = ""
        Public Property Visible As Boolean = True
        Public ReadOnly Property Shown As New List(Of TrayItemBubbleWindow)
        ''' <summary>
        ''' Instead of a balloon by the tray icon as in AutoCAD, this stub records the bubble in
        ''' Shown and prints its title and non-empty texts on one line, leaving out HyperLink.
        ''' </summary>
        Public Sub ShowBubbleWindow(ByVal Bubble As TrayItemBubbleWindow)
            Shown.Add(Bubble)
            HostIO.Write("[Notice] " & Bubble.Title & ": " & String.Join(" ", {Bubble.HyperText, Bubble.Text, Bubble.Text2}.Where(Function(T) Not String.IsNullOrEmpty(T))) & vbLf)
        End Sub
    End Class

    Public Class TrayItemCollection
        Inherits List(Of TrayItem)
    End Class

    Public Class StatusBar
        Public ReadOnly Property TrayItems As New TrayItemCollection
        ''' <summary>
        ''' Empty in this stub, whereas in AutoCAD this refreshes the status bar so tray item
        ''' changes show.
        ''' </summary>
        Public Sub Update()
        End Sub
    End Class

    ''' <summary>The host's main window: a real WinForms form, hidden, made on first use. Location and size are taken as
    ''' System.Drawing PointF/SizeF (same X/Y/Width/Height members as the host's WPF types).</summary>
    Public Class Window
        Implements IWin32Window
        Private ReadOnly Frm As New Form With {.Text = "AutoCAD stand-in", .ShowInTaskbar = False, .Width = 1280, .Height = 800, .StartPosition = FormStartPosition.Manual}
        ''' <summary>Opened once and hidden, so it is one of the open forms, where a search by title (AppActivate) finds the host.</summary>
        Public Sub New()
            Frm.Show() : Frm.Hide()
        End Sub
        Public ReadOnly Property Handle As IntPtr Implements IWin32Window.Handle
            Get
                Return Frm.Handle
            End Get
        End Property
        Public Property Text As String
            Get
                Return Frm.Text
            End Get
            Set(ByVal Value As String)
                Frm.Text = Value
            End Set
        End Property
        Public ReadOnly Property DeviceIndependentLocation As PointF
            Get
                Return New PointF(Frm.Left, Frm.Top)
            End Get
        End Property
        Public ReadOnly Property DeviceIndependentSize As SizeF
            Get
                Return New SizeF(Frm.Width, Frm.Height)
            End Get
        End Property
        Public Property Visible As Boolean
            Get
                Return Frm.Visible
            End Get
            Set(ByVal Value As Boolean)
                Frm.Visible = Value
            End Set
        End Property
    End Class

End Namespace
