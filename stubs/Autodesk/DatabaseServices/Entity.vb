' Stand-in for the host's .NET API (Autodesk.AutoCAD.DatabaseServices): the entity base and the basic entities.
Imports Autodesk.AutoCAD.Geometry

Namespace Autodesk.AutoCAD.DatabaseServices

    Public MustInherit Class Entity
        Inherits DBObject

        Public Property Layer As String = ""
        Public Property ColorIndex As Integer = 256
        Public Property Linetype As String = "ByLayer"
        Public Property LinetypeScale As Double = 1
        Public Property Visible As Boolean = True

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
            If Layer = "" AndAlso Applications.ActiveDatabase IsNot Nothing Then Layer = CType(Applications.ActiveDatabase.Clayer.Target, LayerTableRecord).Name
        End Sub

        Public Sub SetDatabaseDefaults(ByVal Db As Database)
            If Layer = "" Then Layer = CType(Db.Clayer.Target, LayerTableRecord).Name
        End Sub

        Public Overridable Sub TransformBy(ByVal Transform As Matrix3d)
            Throw New NotSupportedException("TransformBy of " & Me.GetType().Name)
        End Sub

    End Class

    ''' <summary>Stand-in's own: the database of the active document, for SetDatabaseDefaults.</summary>
    Public NotInheritable Class Applications
        Public Shared Property ActiveDatabase As Database
    End Class

End Namespace
