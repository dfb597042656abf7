' Stand-in for the host's .NET API (Autodesk.AutoCAD.LayerManager): layer property filters, layer groups and the filter tree.
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Autodesk.AutoCAD.LayerManager

    ''' <summary>
    ''' A layer property filter. FilterExpression holds terms as the host writes them, joined by AND / OR (AND binds first):
    ''' NAME=="pattern", NAME!="pattern" (wildcards * ? # and [..]), OFF=="True", FROZEN=="True", LOCKED=="True", PLOTTABLE=="True",
    ''' DESCRIPTION=="pattern". An empty expression lets every layer through.
    ''' </summary>
    Public Class LayerFilter
        Public Property Name As String = ""
        Public Property FilterExpression As String = ""
        Public Property AllowNested As Boolean = True
        Public Property AllowDelete As Boolean = True
        Public Property AllowRename As Boolean = True
        Public Property DynamicallyGenerated As Boolean
        Public Property Parent As LayerFilter
        Public ReadOnly Property NestedFilters As LayerFilterCollection

        Public Sub New()
            NestedFilters = New LayerFilterCollection(Me)
        End Sub

        Public Overridable ReadOnly Property IsIdFilter As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>True where the layer passes this filter (and the parent's, for a nested filter).</summary>
        Public Overridable Function Filter(ByVal Layer As LayerTableRecord) As Boolean
            If Parent IsNot Nothing AndAlso Not Parent.Filter(Layer) Then Return False
            If String.IsNullOrWhiteSpace(FilterExpression) Then Return True
            For Each OrPart As String In Text.RegularExpressions.Regex.Split(FilterExpression, "\s+OR\s+", Text.RegularExpressions.RegexOptions.IgnoreCase)
                If Text.RegularExpressions.Regex.Split(OrPart, "\s+AND\s+", Text.RegularExpressions.RegexOptions.IgnoreCase).All(Function(T) Term(T, Layer)) Then Return True
            Next
            Return False
        End Function

        Private Shared Function Term(ByVal Expr As String, ByVal Layer As LayerTableRecord) As Boolean
            Dim M As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(Expr.Trim().Trim("("c, ")"c), "^\s*(\w+)\s*(==|!=)\s*""?([^""]*)""?\s*$")
            If Not M.Success Then Throw New ArgumentException("Layer filter term not understood: " & Expr)
            Dim Value As String
            Select Case M.Groups(1).Value.ToUpperInvariant()
                Case "NAME" : Value = Layer.Name
                Case "DESCRIPTION" : Value = Layer.Description
                Case "OFF" : Value = Layer.IsOff.ToString()
                Case "FROZEN" : Value = Layer.IsFrozen.ToString()
                Case "LOCKED" : Value = Layer.IsLocked.ToString()
                Case "PLOTTABLE" : Value = Layer.IsPlottable.ToString()
                ' Other properties that AutoCAD's filter expressions can test, such as COLOR or
                ' LINETYPE, throw here instead of being matched.
                Case Else : Throw New ArgumentException("Layer filter property not known: " & M.Groups(1).Value)
            End Select
            Dim Hit As Boolean = LikeLayer(If(Value, ""), M.Groups(3).Value)
            Return If(M.Groups(2).Value = "==", Hit, Not Hit)
        End Function

        Private Shared Function LikeLayer(ByVal Value As String, ByVal Pattern As String) As Boolean
            ' Each comma-separated pattern goes through VB's Like on upper-cased text, so @ (a
            ' letter), . (a non-alphanumeric), ~ (negation) and ` (escape), which AutoCAD's
            ' wildcards give a meaning, are taken literally here, and a set is negated with [!..]
            ' rather than AutoCAD's [~..].
            Return Pattern.Split(","c).Any(Function(P) Value.ToUpperInvariant() Like P.Trim().ToUpperInvariant())
        End Function
    End Class

    ''' <summary>A layer group: the layers named by id.</summary>
    Public Class LayerGroup
        Inherits LayerFilter
        Public ReadOnly Property LayerIds As New ObjectIdCollection

        Public Overrides ReadOnly Property IsIdFilter As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides Function Filter(ByVal Layer As LayerTableRecord) As Boolean
            Return LayerIds.Contains(Layer.ObjectId)
        End Function
    End Class

    Public Class LayerFilterCollection
        Implements IEnumerable(Of LayerFilter)
        Private ReadOnly Items As New List(Of LayerFilter)
        Private ReadOnly Owner As LayerFilter

        Public Sub New()
        End Sub

        Friend Sub New(ByVal Owner As LayerFilter)
            Me.Owner = Owner
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As LayerFilter
            Get
                Return Items(Index)
            End Get
        End Property

        Public Sub Add(ByVal Filter As LayerFilter)
            Items.Add(Filter)
            If Owner IsNot Nothing Then Filter.Parent = Owner
        End Sub

        Public Sub Remove(ByVal Filter As LayerFilter)
            Items.Remove(Filter)
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of LayerFilter) Implements IEnumerable(Of LayerFilter).GetEnumerator
            Return Items.ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>A drawing's layer filters: the root ("All") and the current one.</summary>
    Public Class LayerFilterTree
        Public ReadOnly Property Root As LayerFilter
        Public ReadOnly Property Current As LayerFilter

        Public Sub New()
            Me.New(New LayerFilter With {.Name = "All", .AllowDelete = False, .AllowRename = False}, Nothing)
        End Sub

        Public Sub New(ByVal Root As LayerFilter, ByVal Current As LayerFilter)
            Me.Root = Root
            Me.Current = If(Current, Root)
        End Sub
    End Class

End Namespace
