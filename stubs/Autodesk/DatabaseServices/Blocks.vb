' Stand-in for the host's .NET API (Autodesk.AutoCAD.DatabaseServices): block references (INSERT) and their attributes.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    ''' <summary>An insert of a block: its place, rotation, scale and normal, and the attributes it owns.</summary>
    <Autodesk.AutoCAD.Runtime.DxfName("INSERT")>
    Public Class BlockReference
        Inherits Entity

        Friend BlockRec As BlockTableRecord
        Friend Attributes As New StateList(Of AttributeReference)
        Public Property Position As Point3d
        Public Property Rotation As Double
        Public Property ScaleFactors As Scale3d = New Scale3d(1)
        Public Property Normal As Vector3d = Vector3d.ZAxis

        Public Sub New()
        End Sub
        Public Sub New(ByVal Position As Point3d, ByVal BlockTableRecord As ObjectId)
            Me.Position = Position
            BlockRec = CType(BlockTableRecord.Target, BlockTableRecord)
        End Sub

        <NoFile>
        Public Property BlockTableRecord As ObjectId
            Get
                Return If(BlockRec Is Nothing, ObjectId.Null, BlockRec.ObjectId)
            End Get
            Set(ByVal Value As ObjectId)
                BlockRec = CType(Value.Target, BlockTableRecord)
            End Set
        End Property
        Public ReadOnly Property DynamicBlockTableRecord As ObjectId
            Get
                Return BlockTableRecord
            End Get
        End Property
        ''' <summary>The stand-in makes no dynamic blocks.</summary>
        Public ReadOnly Property IsDynamicBlock As Boolean
            Get
                Return False
            End Get
        End Property
        Public ReadOnly Property DynamicBlockReferencePropertyCollection As DynamicBlockReferencePropertyCollection
            Get
                Return New DynamicBlockReferencePropertyCollection()
            End Get
        End Property
        Public ReadOnly Property Name As String
            Get
                Return If(BlockRec Is Nothing, "", BlockRec.Name)
            End Get
        End Property

        ''' <summary>Block coordinates to world: scale, turn about the normal, move to the position (less the block's origin).</summary>
        Public ReadOnly Property BlockTransform As Matrix3d
            Get
                Dim Org As Point3d = If(BlockRec Is Nothing, Point3d.Origin, BlockRec.Origin)
                Dim S As Scale3d = ScaleFactors
                Dim Sc As New Matrix3d(New Double() {S.X, 0, 0, 0, 0, S.Y, 0, 0, 0, 0, S.Z, 0, 0, 0, 0, 1})
                Dim M As Matrix3d = Matrix3d.Displacement(Org.GetVectorTo(Point3d.Origin))
                M = Sc * M
                M = Matrix3d.Rotation(Rotation, Vector3d.ZAxis, Point3d.Origin) * M
                M = Matrix3d.PlaneToWorld(Normal) * M
                Return Matrix3d.Displacement(Position.GetAsVector()) * M
            End Get
        End Property

        Public ReadOnly Property AttributeCollection As AttributeCollection
            Get
                Return New AttributeCollection(Me)
            End Get
        End Property

        Friend Overrides Sub OnAppended()
            MyBase.OnAppended()
            For Each A As AttributeReference In Attributes
                If A.Db Is Nothing Then Db.AddObject(A, Me) : A.OnAppended()
            Next
        End Sub
        Friend Overrides Sub ForgetChild(ByVal Child As DBObject)
            Attributes.Remove(TryCast(Child, AttributeReference))
        End Sub
        Public Overrides Sub [Erase](ByVal DoErase As Boolean)
            MyBase.Erase(DoErase)
            For Each A As AttributeReference In Attributes
                A.ErasedFlag = DoErase
            Next
        End Sub

        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            ' The new place of the block's frame: origin and the three scaled axes.
            Dim Bt As Matrix3d = BlockTransform
            Dim Org As Point3d = If(BlockRec Is Nothing, Point3d.Origin, BlockRec.Origin)
            Dim P0 As Point3d = Org.TransformBy(Bt).TransformBy(Transform)
            Dim Ax As Vector3d = Vector3d.XAxis.TransformBy(Bt).TransformBy(Transform)
            Dim Ay As Vector3d = Vector3d.YAxis.TransformBy(Bt).TransformBy(Transform)
            Dim Az As Vector3d = Vector3d.ZAxis.TransformBy(Bt).TransformBy(Transform)
            Dim Sx As Double = Ax.Length, Sy As Double = Ay.Length, Sz As Double = Az.Length
            Dim N As Vector3d = Ax.CrossProduct(Ay).GetNormal()
            If N.DotProduct(Az) < 0 Then Sz = -Sz
            ' A mirror keeps the normal of the XY plane and flips X.
            If Normal.DotProduct(N) < 0 AndAlso Math.Abs(Normal.GetNormal().DotProduct(Az.GetNormal())) > 0.999999 Then
                N = Normal.GetNormal() : Sx = -Sx
                Ax = Ax.Negate()
            End If
            Normal = N
            Rotation = Ocs.AngleOf(Ax, N)
            ScaleFactors = New Scale3d(Sx, Sy, Sz)
            Position = P0
            For Each A As AttributeReference In Attributes
                A.TransformBy(Transform)
            Next
        End Sub

        ''' <summary>Copies of the block's entities (attribute definitions left out) put through the block transform; the attributes as texts.</summary>
        Public Overrides Sub Explode(ByVal EntitySet As DBObjectCollection)
            If BlockRec Is Nothing Then Throw New Runtime.Exception(ErrorStatus.NullObjectId)
            Dim M As Matrix3d = BlockTransform
            For Each Ent As Entity In BlockRec.Entities
                ' Attribute definitions are skipped here, and the visible attributes come out as
                ' texts in the loop below. AutoCAD's Explode differs: it gives back the block's
                ' attribute definitions, not the values of the reference's attributes.
                If Ent.IsErased OrElse TypeOf Ent Is AttributeDefinition Then Continue For
                Dim Cpy As Entity = CType(Ent.Clone(), Entity)
                Cpy.TransformBy(M)
                If Cpy.Layer = "0" Then Cpy.Layer = Layer
                If Cpy.Color.IsByBlock Then Cpy.Color = Color
                EntitySet.Add(Cpy)
            Next
            For Each A As AttributeReference In Attributes
                If A.IsErased OrElse A.Invisible Then Continue For
                Dim T As New DBText()
                T.SetPropertiesFrom(A)
                T.TextString = A.TextString : T.Height = A.Height : T.Rotation = A.Rotation : T.WidthFactor = A.WidthFactor
                T.Oblique = A.Oblique : T.Normal = A.Normal : T.HorizontalMode = A.HorizontalMode : T.VerticalMode = A.VerticalMode
                T.PositionPt = A.PositionPt : T.AlignPt = A.AlignPt : T.TextStyleName = A.TextStyleName
                EntitySet.Add(T)
            Next
        End Sub

        ''' <summary>Explodes into the block that owns this reference; returns the new entities' ids.</summary>
        Public Function ExplodeToOwnerSpace() As ObjectIdCollection
            ' This stub returns the ids of the new entities. In AutoCAD, ExplodeToOwnerSpace
            ' returns nothing.
            Dim Parts As New DBObjectCollection()
            Explode(Parts)
            Dim Own As BlockTableRecord = CType(Owner, BlockTableRecord)
            Dim Ids As New ObjectIdCollection()
            For Each E As Entity In Parts
                Ids.Add(Own.AppendEntity(E))
                Db.TransactionManager.AddNewlyCreatedDBObject(E, True)
            Next
            Return Ids
        End Function

        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            If BlockRec Is Nothing Then Return Nothing
            Dim M As Matrix3d = BlockTransform
            Dim Lst As New List(Of Point3d)
            For Each Ent As Entity In BlockRec.Entities
                If Ent.IsErased OrElse TypeOf Ent Is AttributeDefinition Then Continue For
                Dim Pts As IEnumerable(Of Point3d) = Ent.ExtentPoints()
                If Pts Is Nothing Then Continue For
                ' The box corners of the entity, transformed.
                Dim E As New Extents3d()
                For Each P As Point3d In Pts
                    E.AddPoint(P)
                Next
                Dim A As Point3d = E.MinPoint, B As Point3d = E.MaxPoint
                For Each P As Point3d In {A, New Point3d(B.X, A.Y, A.Z), New Point3d(A.X, B.Y, A.Z), New Point3d(B.X, B.Y, A.Z), New Point3d(A.X, A.Y, B.Z), New Point3d(B.X, A.Y, B.Z), New Point3d(A.X, B.Y, B.Z), B}
                    Lst.Add(P.TransformBy(M))
                Next
            Next
            For Each A As AttributeReference In Attributes
                If Not A.IsErased AndAlso Not A.Invisible Then Lst.AddRange(A.ExtentPoints())
            Next
            If Lst.Count = 0 Then Lst.Add(Position)
            Return Lst
        End Function
    End Class

    ''' <summary>A view of a block reference's attributes: their ids.</summary>
    Public Class AttributeCollection
        Implements IEnumerable(Of ObjectId)
        Private ReadOnly Ref As BlockReference
        Friend Sub New(ByVal Ref As BlockReference)
            Me.Ref = Ref
        End Sub
        Private Function Live() As List(Of AttributeReference)
            Return Ref.Attributes.Where(Function(A) Not A.IsErased).ToList()
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return Live().Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Integer) As ObjectId
            Get
                Return Live()(Index).ObjectId
            End Get
        End Property
        Public Function AppendAttribute(ByVal Attr As AttributeReference) As ObjectId
            Ref.Attributes.Add(Attr)
            If Ref.Db IsNot Nothing Then
                Ref.Db.AddObject(Attr, Ref)
                Attr.OnAppended()
            Else
                Attr.Owner = Ref
            End If
            Return Attr.ObjectId
        End Function
        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            ' Resident: the attributes' ids; otherwise the same ids of the unsaved attributes (null).
            Return Live().Select(Function(A) A.ObjectId).ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class DynamicBlockReferenceProperty
        Public Property PropertyName As String = ""
        Public Property Value As Object
        Public Property [ReadOnly] As Boolean
        Public Property PropertyTypeCode As Short
        Public Property Description As String = ""
        Public Property UnitsType As Integer
    End Class

    ''' <summary>The dynamic properties of a block reference: none, the stand-in making no dynamic blocks.</summary>
    Public Class DynamicBlockReferencePropertyCollection
        Implements IEnumerable(Of DynamicBlockReferenceProperty)
        Private ReadOnly Props As New List(Of DynamicBlockReferenceProperty)
        Public ReadOnly Property Count As Integer
            Get
                Return Props.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Integer) As DynamicBlockReferenceProperty
            Get
                Return Props(Index)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator(Of DynamicBlockReferenceProperty) Implements IEnumerable(Of DynamicBlockReferenceProperty).GetEnumerator
            Return Props.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

End Namespace
