' Stand-in for the host's .NET API (Autodesk.AutoCAD.DatabaseServices): more members of the symbol tables, records and dictionaries.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    Partial Public MustInherit Class SymbolTable
        ''' <summary>The table with its erased records too.</summary>
        Public ReadOnly Property IncludingErased As SymbolTable
            Get
                Return New ErasedView(Me)
            End Get
        End Property
        Private Class ErasedView
            Inherits SymbolTable
            Implements IEnumerable(Of ObjectId)
            Private ReadOnly Tbl As SymbolTable
            Friend Sub New(ByVal Tbl As SymbolTable)
                Me.Tbl = Tbl : Records = Tbl.Records
            End Sub
            Public Shadows Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
                Return Tbl.Records.Select(Function(R) R.ObjectId).ToList().GetEnumerator()
            End Function
        End Class
    End Class

    Partial Public Class BlockTableRecord
        Friend LayoutRef As Layout
        Public Property PathName As String = ""
        ''' <summary>0 none, 1 attached, 2 overlaid.</summary>
        Friend XrefKind As Integer
        Public Property Units As UnitsValue = UnitsValue.Undefined
        Public Property Explodable As Boolean = True
        Public ReadOnly Property IsFromExternalReference As Boolean
            Get
                Return XrefKind <> 0
            End Get
        End Property
        Public ReadOnly Property IsFromOverlayReference As Boolean
            Get
                Return XrefKind = 2
            End Get
        End Property
        Public ReadOnly Property IsDynamicBlock As Boolean
            Get
                ' Always False in this stub. In AutoCAD it is true for dynamic block definitions.
                Return False
            End Get
        End Property
        Public ReadOnly Property HasAttributeDefinitions As Boolean
            Get
                Return Entities.Any(Function(E) Not E.IsErased AndAlso TypeOf E Is AttributeDefinition)
            End Get
        End Property
        ''' <summary>The stand-in renders no previews.</summary>
        Public ReadOnly Property HasPreviewIcon As Boolean
            Get
                Return False
            End Get
        End Property
        Public ReadOnly Property PreviewIcon As System.Drawing.Bitmap
            Get
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property LayoutId As ObjectId
            Get
                Return If(LayoutRef Is Nothing, ObjectId.Null, LayoutRef.ObjectId)
            End Get
        End Property
        ''' <summary>The draw order table, made in the block's extension dictionary (ACAD_SORTENTS) when first asked for.</summary>
        Public ReadOnly Property DrawOrderTableId As ObjectId
            Get
                CreateExtensionDictionary()
                Dim D As DBDictionary = CType(ExtDict, DBDictionary)
                If D.Contains("ACAD_SORTENTS") Then Return D.GetAt("ACAD_SORTENTS")
                Return D.SetAt("ACAD_SORTENTS", New DrawOrderTable())
            End Get
        End Property
        ''' <summary>The anonymous blocks made from this (dynamic) block: the stand-in makes none.</summary>
        Public Function GetAnonymousBlockIds() As ObjectIdCollection
            Return New ObjectIdCollection()
        End Function
        ''' <summary>
        ''' DirectOnly is ignored here: the scan covers every BlockReference in the database whose
        ''' block is this one. In AutoCAD, passing False for DirectOnly also adds references found
        ''' through blocks that nest this one.
        ''' </summary>
        Public Function GetBlockReferenceIds(ByVal DirectOnly As Boolean, ByVal IncludeErased As Boolean) As ObjectIdCollection
            Dim Lst As New ObjectIdCollection()
            If Db Is Nothing Then Return Lst
            For Each O As DBObject In Db.Objects.Values
                Dim Br As BlockReference = TryCast(O, BlockReference)
                If Br IsNot Nothing AndAlso Br.BlockRec Is Me AndAlso (IncludeErased OrElse Not Br.IsErased) Then Lst.Add(Br.ObjectId)
            Next
            Return Lst
        End Function
    End Class

    Partial Public Class LayerTable
        ''' <summary>IsUsed of the records is worked out when read; nothing to prepare.</summary>
        Public Sub GenerateUsageData()
        End Sub
    End Class

    Partial Public Class LayerTableRecord
        Public Property LinetypeName As String = "Continuous"
        Public Property LineWeight As LineWeight = LineWeight.ByLineWeightDefault
        Public Property Transparency As Colors.Transparency
        Public Property Color As Colors.Color = Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, 7)
        <NoFile>
        Public Property LinetypeObjectId As ObjectId
            Get
                If Db Is Nothing Then Return ObjectId.Null
                Dim Lt As LinetypeTable = CType(Db.LinetypeTableId.Target, LinetypeTable)
                Return If(Lt.Has(LinetypeName), Lt(LinetypeName), ObjectId.Null)
            End Get
            Set(ByVal Value As ObjectId)
                LinetypeName = CType(Value.Target, LinetypeTableRecord).Name
            End Set
        End Property
        ''' <summary>Whether any entity is on this layer.</summary>
        Public ReadOnly Property IsUsed As Boolean
            Get
                If Db Is Nothing Then Return False
                Return Db.Objects.Values.Any(Function(O) Not O.IsErased AndAlso TypeOf O Is Entity AndAlso String.Equals(CType(O, Entity).Layer, Name, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
        Public ReadOnly Property IsDependent As Boolean
            Get
                Return Name.Contains("|")
            End Get
        End Property
    End Class

    Partial Public Class TextStyleTableRecord
        Public Property BigFontFileName As String = ""
        Public Property XScale As Double = 1
        Public Property ObliquingAngle As Double
        Public Property IsVertical As Boolean
        Public Property IsShapeFile As Boolean
        Public Property Annotative As AnnotativeStates = AnnotativeStates.NotApplicable
        Public Property Font As GraphicsInterface.FontDescriptor
        Public ReadOnly Property IsDependent As Boolean
            Get
                Return Name.Contains("|")
            End Get
        End Property
    End Class

    ''' <summary>A linetype's pattern: per dash its length and any shape or text drawn on it.</summary>
    Partial Public Class LinetypeTableRecord
        Friend Dashes As New StateList(Of LinetypeDash)
        Public Property IsScaledToFit As Boolean
        Public Property NumDashes As Integer
            Get
                Return Dashes.Count
            End Get
            Set(ByVal Value As Integer)
                While Dashes.Count < Value
                    Dashes.Add(New LinetypeDash())
                End While
                If Dashes.Count > Value Then Dashes.RemoveRange(Value, Dashes.Count - Value)
            End Set
        End Property
        Private Function Dash(ByVal Index As Integer) As LinetypeDash
            If Index < 0 OrElse Index >= Dashes.Count Then Throw New Runtime.Exception(ErrorStatus.InvalidIndex)
            Return Dashes(Index)
        End Function
        Public Sub SetDashLengthAt(ByVal Index As Integer, ByVal Value As Double)
            Dash(Index).Length = Value
        End Sub
        Public Function DashLengthAt(ByVal Index As Integer) As Double
            Return Dash(Index).Length
        End Function
        Public Sub SetShapeStyleAt(ByVal Index As Integer, ByVal Id As ObjectId)
            Dash(Index).ShapeStyle = Id
        End Sub
        Public Sub SetShapeNumberAt(ByVal Index As Integer, ByVal Value As Integer)
            Dash(Index).ShapeNumber = Value
        End Sub
        Public Sub SetShapeOffsetAt(ByVal Index As Integer, ByVal Value As Vector2d)
            Dash(Index).ShapeOffset = Value
        End Sub
        Public Sub SetShapeScaleAt(ByVal Index As Integer, ByVal Value As Double)
            Dash(Index).ShapeScale = Value
        End Sub
        Public Sub SetShapeRotationAt(ByVal Index As Integer, ByVal Value As Double)
            Dash(Index).ShapeRotation = Value
        End Sub
        Public Sub SetShapeIsUcsOrientedAt(ByVal Index As Integer, ByVal Value As Boolean)
            Dash(Index).ShapeIsUcsOriented = Value
        End Sub
        Public Sub SetTextAt(ByVal Index As Integer, ByVal Value As String)
            Dash(Index).Text = Value
        End Sub
        Public Function TextAt(ByVal Index As Integer) As String
            Return Dash(Index).Text
        End Function
    End Class

    Public Class LinetypeDash
        Public Length As Double
        Public ShapeStyle As ObjectId
        Public ShapeNumber As Integer
        Public ShapeOffset As Vector2d
        Public ShapeScale As Double = 1
        Public ShapeRotation As Double
        Public ShapeIsUcsOriented As Boolean
        Public Text As String = ""
    End Class

    Partial Public Class DBDictionary
        ''' <summary>Gives the entry OldName the key NewName.</summary>
        Public Sub SetName(ByVal OldName As String, ByVal NewName As String)
            Dim I As Integer = Keys.FindIndex(Function(K) String.Equals(K, OldName, StringComparison.OrdinalIgnoreCase))
            If I < 0 Then Throw New Runtime.Exception(ErrorStatus.KeyNotFound, OldName)
            If Not String.Equals(OldName, NewName, StringComparison.OrdinalIgnoreCase) AndAlso Contains(NewName) Then Throw New Runtime.Exception(ErrorStatus.DuplicateKey, NewName)
            Keys(I) = NewName
        End Sub
    End Class

End Namespace
