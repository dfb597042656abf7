' Stand-in for the host's .NET API (Autodesk.AutoCAD.EditorInput): jigs and the point monitor.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface

Namespace Autodesk.AutoCAD.EditorInput

    Public Enum SamplerStatus
        OK = 0
        NoChange = 1
        Cancel = 2
    End Enum

    <Flags>
    Public Enum UserInputControls
        GovernedByUCSDetect = 0
        GovernedByOrthoMode = 1
        NullResponseAccepted = 2
        DontEchoCancelForCtrlC = 4
        DontUpdateLastPoint = 8
        NoDwgLimitsChecking = 16
        NoZeroResponseAccepted = 32
        NoNegativeResponseAccepted = 64
        Accept3dCoordinates = 128
        AcceptMouseUpAsPoint = 256
        AnyBlankTerminatesInput = 512
        InitialBlankTerminatesInput = 1024
        AcceptOtherInputString = 2048
        NoZDirectionOrtho = 8192
        UseBasePointElevation = 32768
    End Enum

    Public MustInherit Class JigPromptOptions
        Public Property Message As String = ""
        Public ReadOnly Property Keywords As New KeywordCollection
        Public Property UserInputControls As UserInputControls
        Public Sub SetMessageAndKeywords(ByVal MessageAndKeywords As String, ByVal GlobalKeywords As String)
            Message = MessageAndKeywords
            Keywords.Clear()
            For Each K As String In If(GlobalKeywords, "").Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                Keywords.Add(K)
            Next
        End Sub
    End Class

    Public Class JigPromptPointOptions
        Inherits JigPromptOptions
        Public Property BasePoint As Point3d
        Public Property UseBasePoint As Boolean
        Public Sub New()
        End Sub
        Public Sub New(ByVal Message As String)
            Me.Message = Message
        End Sub
    End Class

    ''' <summary>What a jig's Sampler acquires: read from the command line as the matching prompt does.</summary>
    Public Class JigPrompts
        Private ReadOnly Ed As Editor
        Friend LastResult As PromptResult
        Friend Sub New(ByVal Ed As Editor)
            Me.Ed = Ed
        End Sub
        Public Function AcquirePoint(ByVal Options As JigPromptPointOptions) As PromptPointResult
            Dim Opt As New PromptPointOptions(Options.Message) With {
                .AllowNone = (Options.UserInputControls And UserInputControls.NullResponseAccepted) <> 0,
                .AllowArbitraryInput = (Options.UserInputControls And UserInputControls.AcceptOtherInputString) <> 0,
                .BasePoint = Options.BasePoint, .UseBasePoint = Options.UseBasePoint}
            For Each K As Keyword In Options.Keywords
                Opt.Keywords.Add(K.GlobalName, K.LocalName, K.DisplayName, K.Visible, K.Enabled)
            Next
            Opt.Keywords.Default = Options.Keywords.Default
            ' Here a single Editor.GetPoint call answers the whole sample, and only the
            ' NullResponseAccepted and AcceptOtherInputString bits of UserInputControls reach it.
            ' In the host, AcquirePoint follows the cursor while the user drags, so the jig is
            ' sampled again on each move.
            Dim Res As PromptPointResult = Ed.GetPoint(Opt)
            LastResult = Res
            Return Res
        End Function
    End Class

    Public MustInherit Class Jig
        Protected Friend MustOverride Function Sampler(ByVal Prompts As JigPrompts) As SamplerStatus
        ''' <summary>Stand-in's own: what the host does once a sample is taken.</summary>
        Friend MustOverride Sub AfterSample()
    End Class

    Public MustInherit Class DrawJig
        Inherits Jig
        Protected Friend MustOverride Function WorldDraw(ByVal Draw As WorldDraw) As Boolean
        Friend Overrides Sub AfterSample()
            WorldDraw(New WorldDraw())
        End Sub
    End Class

    Public MustInherit Class EntityJig
        Inherits Jig
        Protected ReadOnly Property Entity As DatabaseServices.Entity
        Protected Sub New(ByVal Ent As DatabaseServices.Entity)
            Entity = Ent
        End Sub
        Public Function GetEntity() As DatabaseServices.Entity
            Return Entity
        End Function
        Protected Friend MustOverride Function Update() As Boolean
        Friend Overrides Sub AfterSample()
            Update()
        End Sub
    End Class

    Public Delegate Sub PointMonitorEventHandler(ByVal Sender As Object, ByVal E As PointMonitorEventArgs)

    Public Class InputPointContext
        Public ReadOnly Property RawPoint As Point3d
        Public ReadOnly Property ComputedPoint As Point3d
        Private ReadOnly Picked As FullSubentityPath()
        Friend Sub New(ByVal Raw As Point3d)
            Me.New(Raw, New FullSubentityPath() {})
        End Sub
        Friend Sub New(ByVal Raw As Point3d, ByVal Picked As FullSubentityPath())
            ' ComputedPoint is always the raw point in this stub. The host gives there the point
            ' after object snap and ortho have acted on the cursor.
            RawPoint = Raw : ComputedPoint = Raw : Me.Picked = Picked
        End Sub
        ''' <summary>The entities under the cursor (within the pick aperture), as the host lists them.</summary>
        Public Function GetPickedEntities() As FullSubentityPath()
            Return CType(Picked.Clone(), FullSubentityPath())
        End Function
    End Class

    Public Class PointMonitorEventArgs
        Inherits EventArgs
        Private ReadOnly Tips As New Text.StringBuilder()
        Public ReadOnly Property Context As InputPointContext
        Friend Sub New(ByVal Context As InputPointContext)
            Me.Context = Context
        End Sub
        Public Sub AppendToolTipText(ByVal Text As String)
            Tips.Append(Text)
        End Sub
        ''' <summary>Stand-in's own: the tool tip text the handlers appended.</summary>
        Public ReadOnly Property ToolTipText As String
            Get
                Return Tips.ToString()
            End Get
        End Property
    End Class

End Namespace
