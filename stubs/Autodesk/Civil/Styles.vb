' Stand-in for the host's .NET API (Autodesk.Civil.DatabaseServices.Styles): the drawing's styles, each collection holding at least "Standard".
Imports Autodesk.AutoCAD.DatabaseServices
Imports AcDb = Autodesk.AutoCAD.DatabaseServices

Namespace Autodesk.Civil.DatabaseServices.Styles

    Public MustInherit Class StyleBase
        Inherits AcDb.DBObject
        Public Property Name As String = ""
        Public Property Description As String = ""
        Public Property CreatedBy As String = ""
        ''' <summary>Stand-in's own: a view's display style of that kind, made on first use.</summary>
        Friend Shared Function DisplayStyleOf(ByVal View As StateList(Of DisplayStyle), ByVal Kind As Integer) As DisplayStyle
            While View.Count <= Kind
                View.Add(New DisplayStyle())
            End While
            Return View(Kind)
        End Function
    End Class

    ''' <summary>Styles of one kind, by name; a new collection starts with "Standard".</summary>
    Public MustInherit Class StyleCollectionBase
        Implements IEnumerable(Of ObjectId)
        Friend Store As CivilStore
        Friend Items As New StateList(Of StyleBase)
        Friend MustOverride Function NewStyle() As StyleBase
        ''' <summary>
        ''' Each collection here starts with a single "Standard" style, whereas in Civil 3D a
        ''' collection holds whatever styles the drawing contains, which need not include that name.
        ''' </summary>
        Friend Sub Init(ByVal Store As CivilStore)
            Me.Store = Store
            Add("Standard")
        End Sub
        Private Function Live() As List(Of StyleBase)
            Return Items.Where(Function(S) Not S.IsErased).ToList()
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return Live().Count
            End Get
        End Property
        Public Function Contains(ByVal Name As String) As Boolean
            Return Live().Any(Function(S) String.Equals(S.Name, Name, StringComparison.OrdinalIgnoreCase))
        End Function
        Public Function Contains(ByVal Id As ObjectId) As Boolean
            Return Live().Any(Function(S) S.ObjectId = Id)
        End Function
        Default Public ReadOnly Property Item(ByVal Name As String) As ObjectId
            Get
                Dim S As StyleBase = Live().FirstOrDefault(Function(Q) String.Equals(Q.Name, Name, StringComparison.OrdinalIgnoreCase))
                If S Is Nothing Then Throw New ArgumentException("no style " & Name)
                Return S.ObjectId
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Integer) As ObjectId
            Get
                Return Live()(Index).ObjectId
            End Get
        End Property
        Public Function Add(ByVal Name As String) As ObjectId
            If Contains(Name) Then Throw New ArgumentException("style exists: " & Name)
            Dim S As StyleBase = NewStyle()
            S.Name = Name
            Items.Add(S)
            Return Store.Adopt(S)
        End Function
        Public Sub Remove(ByVal Name As String)
            CType(Item(Name).Target, StyleBase).Erase()
        End Sub
        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return Live().Select(Function(S) S.ObjectId).ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class ContourStyle
        Public Property MinorContourInterval As Double = 1
        Public Property MajorContourInterval As Double = 5
    End Class

    Public Class DisplayStyle
        Public Property Color As Autodesk.AutoCAD.Colors.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByLayer, 256)
        Public Property Layer As String = "0"
        Public Property Visible As Boolean = True
    End Class

    Public Enum ParcelDisplayStyleType
        Segments = 0
        AreaFill = 1
        Fill = 2
    End Enum
    Public Enum PointMarkerDisplayType
        UseSymbol = 0
        UseSymbolForMarker = 0
        UseCustomMarker = 1
        UseBlockSymbol = 2
    End Enum
    Public Enum LabelDisplayModeType
        Multiline = 0
        Tag = 1
    End Enum

    Public Enum SurfaceDisplayStyleType
        Points = 0
        Triangles = 1
        Border = 2
        MajorContour = 3
        MinorContour = 4
        UserContours = 5
        Gridded = 6
        Directions = 7
        Elevations = 8
        Slopes = 9
        SlopeArrows = 10
        Watersheds = 11
    End Enum
    Public Class SurfaceStyle
        Inherits StyleBase
        Public ReadOnly Property ContourStyle As New ContourStyle()
        Friend Plan As New StateList(Of DisplayStyle), Model As New StateList(Of DisplayStyle)
        Public Function GetDisplayStylePlan(ByVal Kind As SurfaceDisplayStyleType) As DisplayStyle
            Return DisplayStyleOf(Plan, Kind)
        End Function
        Public Function GetDisplayStyleModel(ByVal Kind As SurfaceDisplayStyleType) As DisplayStyle
            Return DisplayStyleOf(Model, Kind)
        End Function
    End Class
    Public Class LabelStyleTextComponent
        Inherits AcDb.DBObject
        Public Property Name As String = ""
        Public Property Contents As String = ""
    End Class
    Public Class LabelStyleLabelProperties
        Public ReadOnly Property DisplayMode As New Autodesk.Civil.Settings.[Property](Of LabelDisplayModeType)(LabelDisplayModeType.Multiline)
        Public ReadOnly Property Visibility As New Autodesk.Civil.Settings.[Property](Of Boolean)(True)
    End Class
    Public Class LabelStyleProperties
        Public ReadOnly Property Label As New LabelStyleLabelProperties()
    End Class
    Public Class LabelStyle
        Inherits StyleBase
        Public ReadOnly Property Properties As New LabelStyleProperties()
        Friend Components As New StateList(Of LabelStyleTextComponent)
        ''' <summary>Stand-in's own: the style's text components (a new style has one, "Label Text").</summary>
        Friend Function TextComponents() As List(Of LabelStyleTextComponent)
            If Components.Count = 0 Then
                Dim C As New LabelStyleTextComponent() With {.Name = "Label Text"}
                Components.Add(C)
                If Db IsNot Nothing Then Db.AddObject(C, Me) Else C.Owner = Me
            End If
            Return Components.Where(Function(C) Not C.IsErased).ToList()
        End Function
        ''' <summary>
        ''' Kind is ignored, so every text component of the style is returned, unlike Civil 3D,
        ''' where the component type passed in limits the result to components of that type.
        ''' </summary>
        Public Function GetComponents(ByVal Kind As Integer) As ObjectIdCollection
            Return New ObjectIdCollection(TextComponents().Select(Function(C) C.ObjectId).ToArray())
        End Function
    End Class
    Public Class PointStyle
        Inherits StyleBase
        Public Property MarkerSymbolName As String = ""
        Public Property MarkerType As PointMarkerDisplayType
    End Class
    Public Class MarkerStyle
        Inherits StyleBase
    End Class
    Public Class ParcelStyle
        Inherits StyleBase
        Friend Plan As New StateList(Of DisplayStyle)
        Public Function GetDisplayStylePlan(ByVal Kind As ParcelDisplayStyleType) As DisplayStyle
            Return DisplayStyleOf(Plan, Kind)
        End Function
    End Class
    Public Class FeatureLineStyle
        Inherits StyleBase
    End Class
    Public Class AlignmentStyle
        Inherits StyleBase
    End Class
    Public Class AlignmentLabelSetStyle
        Inherits StyleBase
    End Class
    Public Class ProfileStyle
        Inherits StyleBase
    End Class
    Public Class ProfileLabelSetStyle
        Inherits StyleBase
    End Class
    Public Class ProfileViewStyle
        Inherits StyleBase
    End Class
    Public Class ProfileViewBandSetStyle
        Inherits StyleBase
    End Class

    ''' <summary>A part size (metres): its data fields (inner diameter, wall, outer diameter) in the catalog's unit, millimetres in a
    ''' metric drawing (INSUNITS 6), inches otherwise; the inner diameter is the field of the size's context.</summary>
    Public Class PartSize
        Inherits AcDb.DBObject
        Public Property Name As String = ""
        Friend Diameter As Double, Wall As Double, Context As PartDataContext
        Public ReadOnly Property SizeDataRecord As PartDataRecord
            Get
                Dim R As New PartDataRecord()
                ' The fields are computed from the stored diameter and wall, scaled by INSUNITS (6
                ' gives a factor of 1000, any other value 1/0.0254), whereas Civil 3D reads them
                ' from the parts catalog; for example, diameter 0.3 and wall 0.05 in a metric
                ' drawing give 300, 50 and 400.
                Dim Fac As Double = If(CInt(Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("INSUNITS")) = 6, 1000, 1 / 0.0254)
                R.Fields.Add(New PartDataField("InnerDiameter", Context, Diameter * Fac))
                R.Fields.Add(New PartDataField("WallThickness", PartDataContext.Undefined, Wall * Fac))
                R.Fields.Add(New PartDataField("OuterDiameter", PartDataContext.Undefined, (Diameter + 2 * Wall) * Fac))
                Return R
            End Get
        End Property
    End Class
    Public Class PartFamily
        Inherits AcDb.DBObject
        Public Property Name As String = ""
        Public Property Domain As DomainType
        Friend Sizes As New StateList(Of PartSize)
        Public ReadOnly Property PartSizeCount As Integer
            Get
                Return Sizes.Count
            End Get
        End Property
        Public Function Item(ByVal Index As Integer) As ObjectId
            Return Sizes(Index).ObjectId
        End Function
    End Class
    Public Class PartsList
        Inherits StyleBase
        Friend Families As New StateList(Of PartFamily)
        Public Function GetPartFamilyIdsByDomain(ByVal Domain As DomainType) As ObjectIdCollection
            Return New ObjectIdCollection(Families.Where(Function(F) Not F.IsErased AndAlso F.Domain = Domain).Select(Function(F) F.ObjectId).ToArray())
        End Function
        ''' <summary>Stand-in's own: a family with its sizes, owned by this list.</summary>
        Friend Sub AddFamily(ByVal Name As String, ByVal Domain As DomainType, ByVal Diameters As Double(), ByVal Wall As Double, ByVal Context As PartDataContext)
            Dim F As New PartFamily() With {.Name = Name, .Domain = Domain}
            Families.Add(F)
            Db.AddObject(F, Me)
            For Each Diameter As Double In Diameters
                Dim S As New PartSize() With {.Name = Name & " " & Diameter, .Diameter = Diameter, .Wall = Wall, .Context = Context}
                F.Sizes.Add(S)
                Db.AddObject(S, F)
            Next
        End Sub
    End Class

    Public Class SurfaceStyleCollection
        Inherits StyleCollectionBase
        Friend Overrides Function NewStyle() As StyleBase
            Return New SurfaceStyle()
        End Function
    End Class
    Public Class LabelStyleCollection
        Inherits StyleCollectionBase
        Friend Overrides Function NewStyle() As StyleBase
            Return New LabelStyle()
        End Function
    End Class
    Public Class PointStyleCollection
        Inherits StyleCollectionBase
        Friend Overrides Function NewStyle() As StyleBase
            Return New PointStyle()
        End Function
    End Class
    Public Class MarkerStyleCollection
        Inherits StyleCollectionBase
        Friend Overrides Function NewStyle() As StyleBase
            Return New MarkerStyle()
        End Function
    End Class
    Public Class ParcelStyleCollection
        Inherits StyleCollectionBase
        Friend Overrides Function NewStyle() As StyleBase
            Return New ParcelStyle()
        End Function
    End Class
    Public Class FeatureLineStyleCollection
        Inherits StyleCollectionBase
        Friend Overrides Function NewStyle() As StyleBase
            Return New FeatureLineStyle()
        End Function
    End Class
    Public Class AlignmentStyleCollection
        Inherits StyleCollectionBase
        Friend Overrides Function NewStyle() As StyleBase
            Return New AlignmentStyle()
        End Function
    End Class
    Public Class AlignmentLabelSetStyleCollection
        Inherits StyleCollectionBase
        Friend Overrides Function NewStyle() As StyleBase
            Return New AlignmentLabelSetStyle()
        End Function
    End Class
    Public Class ProfileStyleCollection
        Inherits StyleCollectionBase
        Friend Overrides Function NewStyle() As StyleBase
            Return New ProfileStyle()
        End Function
    End Class
    Public Class ProfileLabelSetStyleCollection
        Inherits StyleCollectionBase
        Friend Overrides Function NewStyle() As StyleBase
            Return New ProfileLabelSetStyle()
        End Function
    End Class
    Public Class ProfileViewStyleCollection
        Inherits StyleCollectionBase
        Friend Overrides Function NewStyle() As StyleBase
            Return New ProfileViewStyle()
        End Function
    End Class
    Public Class ProfileViewBandSetStyleCollection
        Inherits StyleCollectionBase
        Friend Overrides Function NewStyle() As StyleBase
            Return New ProfileViewBandSetStyle()
        End Function
    End Class
    Public Class PartsListCollection
        Inherits StyleCollectionBase
        Friend Overrides Function NewStyle() As StyleBase
            Return New PartsList()
        End Function
    End Class

    Public Class SurfaceLabelStylesRoot
        Public ReadOnly Property SpotElevationLabelStyles As LabelStyleCollection
        Public ReadOnly Property SlopeLabelStyles As LabelStyleCollection
        Public ReadOnly Property ContourLabelStyles As LabelStyleCollection
        Friend Sub New(ByVal Store As CivilStore)
            SpotElevationLabelStyles = StylesRoot.Make(Of LabelStyleCollection)(Store)
            SlopeLabelStyles = StylesRoot.Make(Of LabelStyleCollection)(Store)
            ContourLabelStyles = StylesRoot.Make(Of LabelStyleCollection)(Store)
        End Sub
    End Class
    Public Class PointLabelStylesRoot
        Public ReadOnly Property LabelStyles As LabelStyleCollection
        Friend Sub New(ByVal Store As CivilStore)
            LabelStyles = StylesRoot.Make(Of LabelStyleCollection)(Store)
        End Sub
    End Class
    Public Class AlignmentLabelStylesRoot
        Public ReadOnly Property StationOffsetLabelStyles As LabelStyleCollection
        Public ReadOnly Property TangentLabelStyles As LabelStyleCollection
        Public ReadOnly Property PILabelStyles As LabelStyleCollection
        Friend Sub New(ByVal Store As CivilStore)
            StationOffsetLabelStyles = StylesRoot.Make(Of LabelStyleCollection)(Store)
            TangentLabelStyles = StylesRoot.Make(Of LabelStyleCollection)(Store)
            PILabelStyles = StylesRoot.Make(Of LabelStyleCollection)(Store)
        End Sub
    End Class
    Public Class LabelStylesRoot
        Public ReadOnly Property SurfaceLabelStyles As SurfaceLabelStylesRoot
        Public ReadOnly Property PointLabelStyles As PointLabelStylesRoot
        Public ReadOnly Property AlignmentLabelStyles As AlignmentLabelStylesRoot
        Public ReadOnly Property GeneralNoteLabelStyles As LabelStyleCollection
        Friend Sub New(ByVal Store As CivilStore)
            SurfaceLabelStyles = New SurfaceLabelStylesRoot(Store)
            PointLabelStyles = New PointLabelStylesRoot(Store)
            AlignmentLabelStyles = New AlignmentLabelStylesRoot(Store)
            GeneralNoteLabelStyles = StylesRoot.Make(Of LabelStyleCollection)(Store)
        End Sub
    End Class
    Public Class LabelSetStylesRoot
        Public ReadOnly Property AlignmentLabelSetStyles As AlignmentLabelSetStyleCollection
        Public ReadOnly Property ProfileLabelSetStyles As ProfileLabelSetStyleCollection
        Friend Sub New(ByVal Store As CivilStore)
            AlignmentLabelSetStyles = StylesRoot.Make(Of AlignmentLabelSetStyleCollection)(Store)
            ProfileLabelSetStyles = StylesRoot.Make(Of ProfileLabelSetStyleCollection)(Store)
        End Sub
    End Class

    ''' <summary>All the drawing's styles.</summary>
    Public Class StylesRoot
        Public ReadOnly Property SurfaceStyles As SurfaceStyleCollection
        Public ReadOnly Property PointStyles As PointStyleCollection
        Public ReadOnly Property MarkerStyles As MarkerStyleCollection
        Public ReadOnly Property ParcelStyles As ParcelStyleCollection
        Public ReadOnly Property FeatureLineStyles As FeatureLineStyleCollection
        Public ReadOnly Property AlignmentStyles As AlignmentStyleCollection
        Public ReadOnly Property ProfileStyles As ProfileStyleCollection
        Public ReadOnly Property ProfileViewStyles As ProfileViewStyleCollection
        Public ReadOnly Property ProfileViewBandSetStyles As ProfileViewBandSetStyleCollection
        Public ReadOnly Property PartsListSet As PartsListCollection
        Public ReadOnly Property LabelStyles As LabelStylesRoot
        Public ReadOnly Property LabelSetStyles As LabelSetStylesRoot

        Friend Sub New(ByVal Store As CivilStore)
            SurfaceStyles = Make(Of SurfaceStyleCollection)(Store)
            PointStyles = Make(Of PointStyleCollection)(Store)
            MarkerStyles = Make(Of MarkerStyleCollection)(Store)
            ParcelStyles = Make(Of ParcelStyleCollection)(Store)
            FeatureLineStyles = Make(Of FeatureLineStyleCollection)(Store)
            AlignmentStyles = Make(Of AlignmentStyleCollection)(Store)
            ProfileStyles = Make(Of ProfileStyleCollection)(Store)
            ProfileViewStyles = Make(Of ProfileViewStyleCollection)(Store)
            ProfileViewBandSetStyles = Make(Of ProfileViewBandSetStyleCollection)(Store)
            PartsListSet = Make(Of PartsListCollection)(Store)
            ' The first parts list, the "Standard" one added by Init, is filled with a fixed pipe
            ' family of seven diameters and a structure family of one, rather than with families
            ' from the drawing's catalog as in Civil 3D.
            Dim Std As PartsList = CType(PartsListSet(0).Target, PartsList)
            Std.AddFamily("Circular Pipe", DomainType.Pipe, {0.3, 0.45, 0.6, 0.75, 0.9, 1.05, 1.2}, 0.05, PartDataContext.PipeInnerDiameter)
            Std.AddFamily("Circular Structure", DomainType.Structure, {1.2}, 0.1, PartDataContext.StructInnerDiameter)
            LabelStyles = New LabelStylesRoot(Store)
            LabelSetStyles = New LabelSetStylesRoot(Store)
        End Sub

        Friend Shared Function Make(Of T As {StyleCollectionBase, New})(ByVal Store As CivilStore) As T
            Dim C As New T()
            C.Init(Store)
            Return C
        End Function

        ''' <summary>Stand-in's own: the style of that name in the collection (none for an empty name).</summary>
        Friend Shared Function Find(ByVal Coll As StyleCollectionBase, ByVal Name As String) As ObjectId
            If String.IsNullOrEmpty(Name) Then Return ObjectId.Null
            Return Coll(Name)
        End Function
    End Class

End Namespace
