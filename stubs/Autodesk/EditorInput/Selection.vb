' Stand-in for the host's .NET API (Autodesk.AutoCAD.EditorInput): selection sets and selection filters over the drawing.
Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.EditorInput

    Public Enum SelectionMethod
        NonGraphical = 0
        PickPoint = 1
        Window = 2
        Crossing = 3
        Fence = 4
        SubEntity = 5
        Unavailable = 6
    End Enum

    Public Class SelectedObject
        Public ReadOnly Property ObjectId As ObjectId
        Public ReadOnly Property SelectionMethod As SelectionMethod
        Public Sub New(ByVal Id As ObjectId, ByVal Method As SelectionMethod)
            ObjectId = Id : SelectionMethod = Method
        End Sub
    End Class

    Public Class FenceSelectedObject
        Inherits SelectedObject
        Private ReadOnly Crossings As Point3d()
        Public Sub New(ByVal Id As ObjectId, ByVal Crossings As Point3d())
            MyBase.New(Id, SelectionMethod.Fence)
            Me.Crossings = Crossings
        End Sub
        ''' <summary>Where the fence crosses the object, in the fence's order.</summary>
        Public Function GetIntersectionPoints() As PickPointDescriptor()
            Return Crossings.Select(Function(P) New PickPointDescriptor(PickPointKind.InfiniteLine, P, New Vector3d(0, 0, 1))).ToArray()
        End Function
    End Class

    Public Enum PickPointKind
        InfiniteLine = 0
        Ray = 1
        LineSegment = 2
    End Enum

    ''' <summary>A point where a pick (here: a fence leg) meets an object, with the direction of the pick ray.</summary>
    Public Structure PickPointDescriptor
        Public ReadOnly Property Kind As PickPointKind
        Public ReadOnly Property PointOnLine As Point3d
        Public ReadOnly Property Direction As Vector3d
        Public Sub New(ByVal Kind As PickPointKind, ByVal PointOnLine As Point3d, ByVal Direction As Vector3d)
            _Kind = Kind : _PointOnLine = PointOnLine : _Direction = Direction
        End Sub
    End Structure

    ''' <summary>The objects a selection gave, in the order they were selected.</summary>
    Public Class SelectionSet
        Implements IEnumerable(Of SelectedObject)
        Private ReadOnly Items As New List(Of SelectedObject)

        Friend Sub New(ByVal Objs As IEnumerable(Of SelectedObject))
            Items.AddRange(Objs)
        End Sub

        Public Shared Function FromObjectIds(ByVal Ids As ObjectId()) As SelectionSet
            Return New SelectionSet(Ids.Select(Function(I) New SelectedObject(I, SelectionMethod.NonGraphical)))
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As SelectedObject
            Get
                Return Items(Index)
            End Get
        End Property

        Public Function GetObjectIds() As ObjectId()
            Return Items.Select(Function(S) S.ObjectId).ToArray()
        End Function

        Public Function GetEnumerator() As IEnumerator(Of SelectedObject) Implements IEnumerable(Of SelectedObject).GetEnumerator
            Return Items.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' A list of DXF code/value pairs an entity must pass: 0 type (DXF name), 2 block name, 8 layer, 410 layout,
    ''' 1001 has xdata of that application, 62 colour, 6 linetype; -4 groups &lt;OR OR&gt;, &lt;AND AND&gt;, &lt;NOT NOT&gt;, &lt;XOR XOR&gt;.
    ''' Names are matched as the host's wildcards (*, ?, #, @, ., [..], ~, ` and comma lists), any case.
    ''' </summary>
    Public Class SelectionFilter
        Private ReadOnly Vals As TypedValue()

        Public Sub New(ByVal Values As TypedValue())
            Vals = If(Values, New TypedValue() {})
        End Sub

        Public Function GetFilter() As TypedValue()
            Return CType(Vals.Clone(), TypedValue())
        End Function

        ''' <summary>Stand-in's own: whether an entity passes the filter.</summary>
        Friend Function Passes(ByVal Ent As Entity) As Boolean
            Dim Pos As Integer = 0
            Dim Result As Boolean = True
            While Pos < Vals.Length
                Result = Result And EvalItem(Ent, Pos)
            End While
            Return Result
        End Function

        ''' <summary>Evaluates the item or group at Pos and moves Pos past it.</summary>
        Private Function EvalItem(ByVal Ent As Entity, ByRef Pos As Integer) As Boolean
            Dim V As TypedValue = Vals(Pos)
            Pos += 1
            If V.TypeCode <> -4 Then Return Test(Ent, V)
            Dim Op As String = CStr(V.Value).Trim().ToUpperInvariant()
            If Not Op.StartsWith("<") Then Return True ' a closing operator on its own, or a relational one: no test of its own
            Op = Op.Substring(1)
            Dim Parts As New List(Of Boolean)
            While Pos < Vals.Length AndAlso Not (Vals(Pos).TypeCode = -4 AndAlso CStr(Vals(Pos).Value).Trim().ToUpperInvariant() = Op & ">")
                Parts.Add(EvalItem(Ent, Pos))
            End While
            Pos += 1 ' the closing operator
            Select Case Op
                Case "OR" : Return Parts.Any(Function(P) P)
                Case "XOR" : Return Parts.Where(Function(P) P).Count() = 1
                Case "NOT" : Return Not Parts.All(Function(P) P)
                Case Else : Return Parts.All(Function(P) P)
            End Select
        End Function

        Private Shared Function Test(ByVal Ent As Entity, ByVal V As TypedValue) As Boolean
            Dim Text As String = Convert.ToString(V.Value, Globalization.CultureInfo.InvariantCulture)
            Select Case CInt(V.TypeCode)
                Case 0
                    Return WcMatch(Ent.ObjectId.ObjectClass.DxfName, Text)
                Case 2
                    Dim NameProp As Reflection.PropertyInfo = Ent.GetType().GetProperty("Name", GetType(String))
                    Return NameProp IsNot Nothing AndAlso WcMatch(CStr(NameProp.GetValue(Ent, Nothing)), Text)
                Case 8
                    Return WcMatch(Ent.Layer, Text)
                Case 6
                    Return WcMatch(Ent.Linetype, Text)
                Case 62
                    Return Ent.ColorIndex = CInt(V.Value)
                Case 410
                    Return WcMatch(LayoutOf(Ent), Text)
                Case 1001
                    For Each App As String In Text.Split(","c)
                        If Ent.GetXDataForApplication(App.Trim()) IsNot Nothing Then Return True
                    Next
                    Return False
                Case Else
                    Return True ' codes the stand-in does not hold pass, and the report says so
            End Select
        End Function

        ''' <summary>Stand-in's own: the layout an entity lies in: Model for model space, else its paper space name.</summary>
        Friend Shared Function LayoutOf(ByVal Ent As Entity) As String
            Dim Owner As ObjectId = Ent.OwnerId
            If Owner.IsNull Then Return ""
            Dim Btr As BlockTableRecord = TryCast(Owner.GetObject(OpenMode.ForRead), BlockTableRecord)
            If Btr Is Nothing Then Return ""
            If String.Equals(Btr.Name, BlockTableRecord.ModelSpace, StringComparison.OrdinalIgnoreCase) Then Return "Model"
            ' The layout is named from the block record, so the first paper space block gives
            ' Layout1 and a numeric suffix n gives Layout(n+1): a suffix of 1 gives Val(1)+1 = 2,
            ' hence Layout2. The host matches code 410 against the layout's own name, which a
            ' rename changes.
            If Btr.Name.StartsWith(BlockTableRecord.PaperSpace, StringComparison.OrdinalIgnoreCase) Then Return "Layout" & (If(Btr.Name.Length > BlockTableRecord.PaperSpace.Length, Val(Btr.Name.Substring(BlockTableRecord.PaperSpace.Length)) + 1, 1))
            Return Btr.Name
        End Function

        Private Shared ReadOnly Patterns As New Dictionary(Of String, Regex)

        ''' <summary>The host's wildcard match (wcmatch), any case.</summary>
        Public Shared Function WcMatch(ByVal Value As String, ByVal Pattern As String) As Boolean
            Dim Rx As Regex = Nothing
            SyncLock Patterns
                If Not Patterns.TryGetValue(Pattern, Rx) Then
                    Rx = New Regex(WcToRegex(Pattern), RegexOptions.IgnoreCase Or RegexOptions.CultureInvariant)
                    Patterns(Pattern) = Rx
                End If
            End SyncLock
            Return Rx.IsMatch(If(Value, ""))
        End Function

        Private Shared Function WcToRegex(ByVal Pattern As String) As String
            Dim Alts As New List(Of String)
            Dim Cur As New Text.StringBuilder()
            Dim Negate As Boolean = False
            Dim I As Integer = 0
            Dim Flush = Sub()
                            Alts.Add(If(Negate, "(?!^" & Cur.ToString() & "$).*", Cur.ToString()))
                            Cur.Clear() : Negate = False
                        End Sub
            While I < Pattern.Length
                Dim C As Char = Pattern(I)
                Select Case C
                    Case ","c : Flush()
                    Case "~"c
                        If Cur.Length = 0 AndAlso Not Negate Then Negate = True Else Cur.Append("~")
                    Case "*"c : Cur.Append(".*")
                    Case "?"c : Cur.Append(".")
                    Case "#"c : Cur.Append("[0-9]")
                    Case "@"c : Cur.Append("[A-Za-z]")
                    Case "."c : Cur.Append("[^A-Za-z0-9]")
                    Case "`"c
                        I += 1
                        If I < Pattern.Length Then Cur.Append(Regex.Escape(Pattern(I).ToString()))
                    Case "["c
                        Dim Close As Integer = Pattern.IndexOf("]"c, I + 1)
                        If Close < 0 Then
                            Cur.Append("\[")
                        Else
                            Dim Body As String = Pattern.Substring(I + 1, Close - I - 1)
                            Dim Neg As Boolean = Body.StartsWith("~")
                            If Neg Then Body = Body.Substring(1)
                            Cur.Append("[" & If(Neg, "^", "") & Body.Replace("\", "\\").Replace("^", "\^") & "]")
                            I = Close
                        End If
                    Case Else : Cur.Append(Regex.Escape(C.ToString()))
                End Select
                I += 1
            End While
            Flush()
            Return "^(?:" & String.Join("|", Alts) & ")$"
        End Function
    End Class

End Namespace
