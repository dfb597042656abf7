' Stand-in for the host's .NET API (Autodesk.AutoCAD.EditorInput): prompt options, keywords and prompt results.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.EditorInput

    Public Enum PromptStatus
        [Error] = -5001
        Cancel = -5002
        None = 5000
        Modeless = 5027
        Other = 5028
        OK = 5100
        Keyword = -5005
    End Enum

    Public Class Keyword
        Public Property GlobalName As String
        Public Property LocalName As String
        Public Property DisplayName As String
        Public Property Visible As Boolean = True
        Public Property Enabled As Boolean = True
        Public Property IsReadOnly As Boolean
    End Class

    ''' <summary>The keywords of a prompt; Default is the keyword Enter gives.</summary>
    Public Class KeywordCollection
        Implements IEnumerable(Of Keyword)
        Private ReadOnly Items As New List(Of Keyword)
        Public Property [Default] As String = ""

        Public Sub Add(ByVal GlobalName As String)
            Add(GlobalName, GlobalName, GlobalName, True, True)
        End Sub
        Public Sub Add(ByVal GlobalName As String, ByVal LocalName As String)
            Add(GlobalName, LocalName, LocalName, True, True)
        End Sub
        Public Sub Add(ByVal GlobalName As String, ByVal LocalName As String, ByVal DisplayName As String)
            Add(GlobalName, LocalName, DisplayName, True, True)
        End Sub
        Public Sub Add(ByVal GlobalName As String, ByVal LocalName As String, ByVal DisplayName As String, ByVal Visible As Boolean, ByVal Enabled As Boolean)
            Items.Add(New Keyword With {.GlobalName = GlobalName, .LocalName = LocalName, .DisplayName = DisplayName, .Visible = Visible, .Enabled = Enabled})
        End Sub
        Public Sub Clear()
            Items.Clear()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Integer) As Keyword
            Get
                Return Items(Index)
            End Get
        End Property
        ''' <summary>As the host shows them: [A/B/C].</summary>
        Public Function GetDisplayString(ByVal ShowNoDefault As Boolean) As String
            Dim Vis As String() = Items.Where(Function(K) K.Visible AndAlso K.Enabled).Select(Function(K) K.DisplayName).ToArray()
            Return If(Vis.Length = 0, "", "[" & String.Join("/", Vis) & "]")
        End Function
        ''' <summary>Stand-in's own: the keyword a typed word names (whole name or unique start, any case), else Nothing.</summary>
        Friend Function Match(ByVal Typed As String) As Keyword
            If String.IsNullOrEmpty(Typed) Then Return Nothing
            Dim Live As List(Of Keyword) = Items.Where(Function(K) K.Enabled).ToList()
            For Each K As Keyword In Live
                If String.Equals(K.GlobalName, Typed, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(K.LocalName, Typed, StringComparison.OrdinalIgnoreCase) OrElse
                   String.Equals(K.DisplayName, Typed, StringComparison.OrdinalIgnoreCase) Then Return K
            Next
            Dim Starts As List(Of Keyword) = Live.Where(Function(K) K.LocalName.StartsWith(Typed, StringComparison.OrdinalIgnoreCase) OrElse
                                                             K.GlobalName.StartsWith(Typed, StringComparison.OrdinalIgnoreCase)).ToList()
            Return If(Starts.Count = 1, Starts(0), Nothing)
        End Function
        Public Function GetEnumerator() As IEnumerator(Of Keyword) Implements IEnumerable(Of Keyword).GetEnumerator
            Return Items.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public MustInherit Class PromptOptions
        Public Property Message As String = ""
        Public ReadOnly Property Keywords As New KeywordCollection
        Public Property AppendKeywordsToMessage As Boolean = True
        Public Property IsReadOnly As Boolean
        Protected Sub New(ByVal Message As String)
            Me.Message = If(Message, "")
        End Sub
        ''' <summary>
        ''' As in SetMessageAndKeywords below, the bracketed list in the message is not read here,
        ''' so each keyword's local and display names equal its global name, unlike in the host.
        ''' </summary>
        Protected Sub New(ByVal MessageAndKeywords As String, ByVal GlobalKeywords As String)
            Me.New(MessageAndKeywords)
            For Each K As String In If(GlobalKeywords, "").Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                Keywords.Add(K)
            Next
        End Sub
        ''' <summary>
        ''' Each global keyword becomes its own local and display name, and the bracketed list in
        ''' the message is ignored. The host instead takes the local names from that list in order
        ''' and throws when the two lists do not agree.
        ''' </summary>
        Public Sub SetMessageAndKeywords(ByVal MessageAndKeywords As String, ByVal GlobalKeywords As String)
            Message = MessageAndKeywords
            Keywords.Clear()
            For Each K As String In If(GlobalKeywords, "").Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                Keywords.Add(K)
            Next
        End Sub
        ''' <summary>Stand-in's own: the default the host shows in angle brackets, else Nothing.</summary>
        Friend Overridable Function DefaultText() As String
            Return Nothing
        End Function
        ''' <summary>Stand-in's own: the prompt as the host shows it: message [keywords] &lt;default&gt;:</summary>
        Friend Function Display() As String
            Dim Msg As String = Message
            Dim Colon As Boolean = Msg.TrimEnd().EndsWith(":")
            If Colon Then Msg = Msg.TrimEnd().TrimEnd(":"c).TrimEnd()
            If AppendKeywordsToMessage AndAlso Not Msg.Contains("[") Then
                Dim Kw As String = Keywords.GetDisplayString(True)
                If Kw <> "" Then Msg &= " " & Kw
            End If
            Dim Def As String = DefaultText()
            If Def IsNot Nothing AndAlso Def <> "" AndAlso Not Msg.Contains("<") Then Msg &= " <" & Def & ">"
            Return Msg & If(Colon OrElse Def IsNot Nothing, ": ", If(Msg.EndsWith(" "), "", " "))
        End Function
    End Class

    Public MustInherit Class PromptEditorOptions
        Inherits PromptOptions
        Protected Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
        Protected Sub New(ByVal MessageAndKeywords As String, ByVal GlobalKeywords As String)
            MyBase.New(MessageAndKeywords, GlobalKeywords)
        End Sub
    End Class

    Public Class PromptKeywordOptions
        Inherits PromptOptions
        Public Property AllowNone As Boolean
        Public Property AllowArbitraryInput As Boolean
        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
        Public Sub New(ByVal MessageAndKeywords As String, ByVal GlobalKeywords As String)
            MyBase.New(MessageAndKeywords, GlobalKeywords)
        End Sub
        Friend Overrides Function DefaultText() As String
            If String.IsNullOrEmpty(Keywords.Default) Then Return Nothing
            Dim K As Keyword = Keywords.Match(Keywords.Default)
            Return If(K Is Nothing, Keywords.Default, K.DisplayName)
        End Function
    End Class

    Public MustInherit Class PromptNumericalOptions
        Inherits PromptOptions
        Public Property AllowNone As Boolean
        Public Property AllowZero As Boolean = True
        Public Property AllowNegative As Boolean = True
        Public Property AllowArbitraryInput As Boolean
        Public Property UseDefaultValue As Boolean
        Protected Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
        Protected Sub New(ByVal MessageAndKeywords As String, ByVal GlobalKeywords As String)
            MyBase.New(MessageAndKeywords, GlobalKeywords)
        End Sub
    End Class

    Public Class PromptDoubleOptions
        Inherits PromptNumericalOptions
        Private DefVal As Double
        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
        Public Sub New(ByVal MessageAndKeywords As String, ByVal GlobalKeywords As String)
            MyBase.New(MessageAndKeywords, GlobalKeywords)
        End Sub
        ''' <summary>Setting a default also makes it used, as in the host.</summary>
        Public Property DefaultValue As Double
            Get
                Return DefVal
            End Get
            Set(ByVal Value As Double)
                DefVal = Value : UseDefaultValue = True
            End Set
        End Property
        Friend Overrides Function DefaultText() As String
            Return If(UseDefaultValue, Editor.FormatNumber(DefVal), Nothing)
        End Function
    End Class

    Public Class PromptDistanceOptions
        Inherits PromptDoubleOptions
        Public Property BasePoint As Point3d
        Public Property UseBasePoint As Boolean
        Public Property UseDashedLine As Boolean
        Public Property Only2d As Boolean
        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
        Public Sub New(ByVal MessageAndKeywords As String, ByVal GlobalKeywords As String)
            MyBase.New(MessageAndKeywords, GlobalKeywords)
        End Sub
    End Class

    Public Class PromptAngleOptions
        Inherits PromptDoubleOptions
        Public Property BasePoint As Point3d
        Public Property UseBasePoint As Boolean
        Public Property UseAngleBase As Boolean
        Public Property UseDashedLine As Boolean
        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
        Public Sub New(ByVal MessageAndKeywords As String, ByVal GlobalKeywords As String)
            MyBase.New(MessageAndKeywords, GlobalKeywords)
        End Sub
        Friend Overrides Function DefaultText() As String
            Return If(UseDefaultValue, Editor.FormatNumber(DefaultValue * 180.0 / Math.PI), Nothing)
        End Function
    End Class

    Public Class PromptIntegerOptions
        Inherits PromptNumericalOptions
        Private DefVal As Integer
        Public Property LowerLimit As Integer = Integer.MinValue
        Public Property UpperLimit As Integer = Integer.MaxValue
        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
        Public Sub New(ByVal MessageAndKeywords As String, ByVal GlobalKeywords As String)
            MyBase.New(MessageAndKeywords, GlobalKeywords)
        End Sub
        Public Sub New(ByVal Message As String, ByVal DefaultValue As Integer, ByVal LowerLimit As Integer, ByVal UpperLimit As Integer)
            MyBase.New(Message)
            Me.DefaultValue = DefaultValue : Me.LowerLimit = LowerLimit : Me.UpperLimit = UpperLimit
        End Sub
        Public Property DefaultValue As Integer
            Get
                Return DefVal
            End Get
            Set(ByVal Value As Integer)
                DefVal = Value : UseDefaultValue = True
            End Set
        End Property
        Friend Overrides Function DefaultText() As String
            Return If(UseDefaultValue, DefVal.ToString(Globalization.CultureInfo.InvariantCulture), Nothing)
        End Function
    End Class

    Public Class PromptStringOptions
        Inherits PromptEditorOptions
        Private DefVal As String = ""
        Public Property AllowSpaces As Boolean
        Public Property UseDefaultValue As Boolean
        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
        Public Property DefaultValue As String
            Get
                Return DefVal
            End Get
            Set(ByVal Value As String)
                DefVal = If(Value, "") : UseDefaultValue = True
            End Set
        End Property
        Friend Overrides Function DefaultText() As String
            Return If(UseDefaultValue AndAlso DefVal <> "", DefVal, Nothing)
        End Function
    End Class

    Public Class PromptPointOptions
        Inherits PromptEditorOptions
        Public Property AllowNone As Boolean
        Public Property AllowArbitraryInput As Boolean
        Public Property BasePoint As Point3d
        Public Property UseBasePoint As Boolean
        Public Property UseDashedLine As Boolean
        Public Property LimitsChecked As Boolean
        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
        Public Sub New(ByVal MessageAndKeywords As String, ByVal GlobalKeywords As String)
            MyBase.New(MessageAndKeywords, GlobalKeywords)
        End Sub
    End Class

    Public Class PromptCornerOptions
        Inherits PromptEditorOptions
        Public Property AllowNone As Boolean
        Public Property AllowArbitraryInput As Boolean
        Public Property BasePoint As Point3d
        Public Property UseDashedLine As Boolean
        Public Sub New(ByVal Message As String, ByVal BasePoint As Point3d)
            MyBase.New(Message)
            Me.BasePoint = BasePoint
        End Sub
    End Class

    Public Class PromptEntityOptions
        Inherits PromptEditorOptions
        Friend ReadOnly Allowed As New List(Of KeyValuePair(Of Type, Boolean))
        Friend RejectMessage As String = ""
        Public Property AllowNone As Boolean
        Public Property AllowObjectOnLockedLayer As Boolean
        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
        Public Sub New(ByVal MessageAndKeywords As String, ByVal GlobalKeywords As String)
            MyBase.New(MessageAndKeywords, GlobalKeywords)
        End Sub
        Public Sub SetRejectMessage(ByVal Message As String)
            RejectMessage = If(Message, "")
        End Sub
        Public Sub AddAllowedClass(ByVal Type As Type, ByVal ExactMatch As Boolean)
            ' The host throws unless SetRejectMessage has been called before this method. This
            ' stub records the class whether or not a reject message is set.
            Allowed.Add(New KeyValuePair(Of Type, Boolean)(Type, ExactMatch))
        End Sub
        Public Sub RemoveAllowedClass(ByVal Type As Type)
            Allowed.RemoveAll(Function(A) A.Key Is Type)
        End Sub
        ''' <summary>Stand-in's own: whether an entity of this type may be picked.</summary>
        Friend Function IsAllowed(ByVal T As Type) As Boolean
            If Allowed.Count = 0 Then Return True
            Return Allowed.Any(Function(A) If(A.Value, A.Key Is T, A.Key.IsAssignableFrom(T)))
        End Function
    End Class

    Public Class PromptNestedEntityOptions
        Inherits PromptEditorOptions
        Public Property AllowNone As Boolean
        Public Property NonInteractivePickPoint As Point3d
        Public Property UseNonInteractivePickPoint As Boolean
        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub
    End Class

    Public Class PromptSelectionOptions
        Public Property MessageForAdding As String = "Select objects:"
        Public Property MessageForRemoval As String = "Remove objects:"
        Public Property SingleOnly As Boolean
        Public Property SinglePickInSpace As Boolean
        Public Property AllowDuplicates As Boolean
        Public Property RejectObjectsOnLockedLayers As Boolean
        Public ReadOnly Property Keywords As New KeywordCollection
    End Class

    ''' <summary>The answer to a prompt.</summary>
    Public Class PromptResult
        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property StringResult As String
        Friend Sub New(ByVal Status As PromptStatus, ByVal StringResult As String)
            _Status = Status : _StringResult = If(StringResult, "")
        End Sub
        Public Overrides Function ToString() As String
            Return "(" & Status.ToString() & "," & StringResult & ")"
        End Function
    End Class

    Public Class PromptDoubleResult
        Inherits PromptResult
        Public ReadOnly Property Value As Double
        Friend Sub New(ByVal Status As PromptStatus, ByVal StringResult As String, ByVal Value As Double)
            MyBase.New(Status, StringResult)
            _Value = Value
        End Sub
    End Class

    Public Class PromptIntegerResult
        Inherits PromptResult
        Public ReadOnly Property Value As Integer
        Friend Sub New(ByVal Status As PromptStatus, ByVal StringResult As String, ByVal Value As Integer)
            MyBase.New(Status, StringResult)
            _Value = Value
        End Sub
    End Class

    Public Class PromptPointResult
        Inherits PromptResult
        Public ReadOnly Property Value As Point3d
        Friend Sub New(ByVal Status As PromptStatus, ByVal StringResult As String, ByVal Value As Point3d)
            MyBase.New(Status, StringResult)
            _Value = Value
        End Sub
    End Class

    Public Class PromptEntityResult
        Inherits PromptResult
        Public ReadOnly Property ObjectId As ObjectId
        Public ReadOnly Property PickedPoint As Point3d
        Friend Sub New(ByVal Status As PromptStatus, ByVal StringResult As String, ByVal Id As ObjectId, ByVal PickedPoint As Point3d)
            MyBase.New(Status, StringResult)
            _ObjectId = Id : _PickedPoint = PickedPoint
        End Sub
    End Class

    Public Class PromptNestedEntityResult
        Inherits PromptEntityResult
        Private ReadOnly Containers As ObjectId()
        Public ReadOnly Property Transform As Matrix3d
        Friend Sub New(ByVal Status As PromptStatus, ByVal StringResult As String, ByVal Id As ObjectId, ByVal PickedPoint As Point3d, ByVal Containers As ObjectId())
            MyBase.New(Status, StringResult, Id, PickedPoint)
            Me.Containers = Containers
            ' Transform is always the identity here, even for an entity nested in block
            ' references. The host gives the combined transform of the containing references.
            _Transform = Matrix3d.Identity
        End Sub
        Public Function GetContainers() As ObjectId()
            Return CType(Containers.Clone(), ObjectId())
        End Function
    End Class

    Public Class PromptSelectionResult
        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property Value As SelectionSet
        Friend Sub New(ByVal Status As PromptStatus, ByVal Value As SelectionSet)
            _Status = Status : _Value = Value
        End Sub
        Public Overrides Function ToString() As String
            Return "(" & Status.ToString() & "," & If(Value Is Nothing, 0, Value.Count) & ")"
        End Function
    End Class

End Namespace
