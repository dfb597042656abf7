' Stand-in for the host's .NET API (Autodesk.AutoCAD.DatabaseServices): the entity base and the basic entities.
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.DatabaseServices

    Partial Public MustInherit Class Entity
        Inherits DBObject

        Public Property Layer As String = ""
        Public Property Color As Colors.Color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByLayer, 256)
        Public Property Linetype As String = "ByLayer"
        Public Property LinetypeScale As Double = 1
        Public Property Visible As Boolean = True
        Public Property LineWeight As LineWeight = LineWeight.ByLayer
        Public Property Transparency As Colors.Transparency
        Friend HyperlinkList As New StateList(Of HyperLink)

        <NoFile>
        Public Property ColorIndex As Integer
            Get
                Return Color.ColorIndex
            End Get
            Set(ByVal Value As Integer)
                Color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, CShort(Value))
            End Set
        End Property

        <NoFile>
        Public Property LinetypeId As ObjectId
            Get
                If Db Is Nothing Then Return ObjectId.Null
                Dim Lt As LinetypeTable = CType(Db.LinetypeTableId.Target, LinetypeTable)
                Return If(Lt.Has(Linetype), Lt(Linetype), ObjectId.Null)
            End Get
            Set(ByVal Value As ObjectId)
                Linetype = CType(Value.Target, LinetypeTableRecord).Name
            End Set
        End Property

        Public ReadOnly Property Hyperlinks As HyperLinkCollection
            Get
                Return New HyperLinkCollection(HyperlinkList)
            End Get
        End Property

        <NoFile>
        Public Property LayerId As ObjectId
            Get
                If Db Is Nothing Then Return ObjectId.Null
                Dim Lt As LayerTable = CType(Db.LayerTableId.Target, LayerTable)
                Return If(Lt.Has(Layer), Lt(Layer), ObjectId.Null)
            End Get
            Set(ByVal Value As ObjectId)
                Layer = CType(Value.Target, LayerTableRecord).Name
            End Set
        End Property

        Public ReadOnly Property BlockId As ObjectId
            Get
                Return OwnerId
            End Get
        End Property

        ''' <summary>Stand-in's own: an entity appended with no layer goes on the current layer.</summary>
        Friend Overridable Sub OnAppended()
            If Layer = "" Then Layer = CType(Db.Clayer.Target, LayerTableRecord).Name
        End Sub

        Public Sub SetDatabaseDefaults()
            ' Only the layer is filled in, and only while it is still empty. AutoCAD's
            ' SetDatabaseDefaults sets the layer, color, linetype, linetype scale, lineweight and
            ' visibility from the database's current settings, whatever the entity held before.
            If Layer = "" AndAlso Applications.ActiveDatabase IsNot Nothing Then Layer = CType(Applications.ActiveDatabase.Clayer.Target, LayerTableRecord).Name
        End Sub

        Public Sub SetDatabaseDefaults(ByVal Db As Database)
            ' As in the overload above, only an empty layer is replaced here, taken from the given
            ' database's current layer. AutoCAD also applies that database's current color,
            ' linetype, linetype scale and lineweight.
            If Layer = "" Then Layer = CType(Db.Clayer.Target, LayerTableRecord).Name
        End Sub

        Public Overridable Sub TransformBy(ByVal Transform As Matrix3d)
            Throw New Runtime.Exception(Runtime.ErrorStatus.NotApplicable, "TransformBy of " & Me.GetType().Name)
        End Sub

        Public Function GetTransformedCopy(ByVal Transform As Matrix3d) As Entity
            Dim Cpy As Entity = CType(Clone(), Entity)
            Cpy.TransformBy(Transform)
            Return Cpy
        End Function

        ''' <summary>Stand-in's own: points whose box is the entity's extents (Nothing where it has no geometry).</summary>
        Friend Overridable Function ExtentPoints() As IEnumerable(Of Point3d)
            Return Nothing
        End Function

        Public ReadOnly Property GeometricExtents As Extents3d
            Get
                Dim Pts As IEnumerable(Of Point3d) = ExtentPoints()
                If Pts Is Nothing OrElse Not Pts.Any() Then Throw New Runtime.Exception(Runtime.ErrorStatus.NotApplicable)
                Dim E As New Extents3d()
                For Each P As Point3d In Pts
                    E.AddPoint(P)
                Next
                Return E
            End Get
        End Property

        Public Overridable Sub Explode(ByVal EntitySet As DBObjectCollection)
            Throw New Runtime.Exception(Runtime.ErrorStatus.NotApplicable, "Explode of " & Me.GetType().Name)
        End Sub

        Public Sub SetPropertiesFrom(ByVal Source As Entity)
            Layer = Source.Layer : Color = Source.Color : Linetype = Source.Linetype : LinetypeScale = Source.LinetypeScale
            LineWeight = Source.LineWeight : Visible = Source.Visible : Transparency = Source.Transparency
        End Sub

        ''' <summary>
        ''' Highlight and Unhighlight do nothing in this stub, whereas AutoCAD redraws the entity
        ''' highlighted or normal in the drawing window.
        ''' </summary>
        Public Sub Highlight()
        End Sub
        Public Sub Unhighlight()
        End Sub

    End Class

    Public Enum LineWeight
        ByLayer = -1
        ByBlock = -2
        ByLineWeightDefault = -3
        LineWeight000 = 0
        LineWeight005 = 5
        LineWeight009 = 9
        LineWeight013 = 13
        LineWeight015 = 15
        LineWeight018 = 18
        LineWeight020 = 20
        LineWeight025 = 25
        LineWeight030 = 30
        LineWeight035 = 35
        LineWeight040 = 40
        LineWeight050 = 50
        LineWeight053 = 53
        LineWeight060 = 60
        LineWeight070 = 70
        LineWeight080 = 80
        LineWeight090 = 90
        LineWeight100 = 100
        LineWeight106 = 106
        LineWeight120 = 120
        LineWeight140 = 140
        LineWeight158 = 158
        LineWeight200 = 200
        LineWeight211 = 211
    End Enum

    Public Class HyperLink
        Implements IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
        Public Property Name As String = ""
        Public Property Description As String = ""
        Public Property SubLocation As String = ""
        Public Property DisplayString As String = ""
    End Class

    ''' <summary>A view of an entity's hyperlinks.</summary>
    Public Class HyperLinkCollection
        Implements IEnumerable(Of HyperLink)
        Private ReadOnly Lst As List(Of HyperLink)
        Friend Sub New(ByVal Lst As List(Of HyperLink))
            Me.Lst = Lst
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Lst.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Integer) As HyperLink
            Get
                Return Lst(Index)
            End Get
        End Property
        Public Sub Add(ByVal Link As HyperLink)
            If String.IsNullOrEmpty(Link.DisplayString) Then Link.DisplayString = If(String.IsNullOrEmpty(Link.Description), Link.Name, Link.Description)
            Lst.Add(Link)
        End Sub
        Public Sub Remove(ByVal Link As HyperLink)
            Lst.Remove(Link)
        End Sub
        Public Sub RemoveAt(ByVal Index As Integer)
            Lst.RemoveAt(Index)
        End Sub
        Public Function GetEnumerator() As IEnumerator(Of HyperLink) Implements IEnumerable(Of HyperLink).GetEnumerator
            Return Lst.ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class DBObjectCollection
        Inherits List(Of DBObject)
        Implements IDisposable
        Public Sub New()
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>Stand-in's own: a property the drawing file leaves out (it is made from another one).</summary>
    <AttributeUsage(AttributeTargets.Property Or AttributeTargets.Field)>
    Friend Class NoFileAttribute
        Inherits Attribute
    End Class

    ''' <summary>Stand-in's own: the database of the active document, for SetDatabaseDefaults.</summary>
    Public NotInheritable Class Applications
        Public Shared Property ActiveDatabase As Database
    End Class

End Namespace
