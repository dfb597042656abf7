' Stand-in for the host's .NET API (Autodesk.Civil.DatabaseServices): the Civil entity base and the drawing's Civil data store (stand-in's own).
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcDb = Autodesk.AutoCAD.DatabaseServices

Namespace Autodesk.Civil.DatabaseServices

    ''' <summary>Base of the Civil entities: a curve of the host (as in the host), with a name, a description and a style.</summary>
    Public MustInherit Class CivilEntity
        Inherits AcDb.Curve

        Public Property Name As String = ""
        Public Property Description As String = ""
        Public Property StyleId As ObjectId

        Friend Overrides Function Segs() As List(Of Seg)
            Throw New Autodesk.AutoCAD.Runtime.Exception(Autodesk.AutoCAD.Runtime.ErrorStatus.NotApplicable, "no curve: " & Me.GetType().Name)
        End Function

        Public ReadOnly Property StyleName As String
            Get
                Dim S As Styles.StyleBase = TryCast(StyleId.Target, Styles.StyleBase)
                Return If(S Is Nothing, "", S.Name)
            End Get
        End Property

        Public ReadOnly Property AcadObject As Object
            Get
                Return Me
            End Get
        End Property

        ''' <summary>The host's curve along the object (alignment, feature line, parcel …).</summary>
        Public Overridable ReadOnly Property BaseCurve As AcDb.Curve
            Get
                Throw New Autodesk.AutoCAD.Runtime.Exception(Autodesk.AutoCAD.Runtime.ErrorStatus.NotApplicable, "BaseCurve of " & Me.GetType().Name)
            End Get
        End Property

        ''' <summary>Stand-in's own: appends a new Civil object to model space of Db (inside the top transaction, if any).</summary>
        Friend Shared Function AddToModel(ByVal Db As Database, ByVal Ent As AcDb.Entity) As ObjectId
            If Db Is Nothing Then Throw New Autodesk.AutoCAD.Runtime.Exception(Autodesk.AutoCAD.Runtime.ErrorStatus.NotInDatabase)
            Ent.SetDatabaseDefaults(Db)
            Dim Ms As BlockTableRecord = CType(SymbolUtilityServices.GetBlockModelSpaceId(Db).Target, BlockTableRecord)
            Dim Id As ObjectId = Ms.AppendEntity(Ent)
            Dim Tr As Transaction = Db.TransactionManager.TopTransaction
            If Tr IsNot Nothing Then Tr.AddNewlyCreatedDBObject(Ent, True)
            Return Id
        End Function

        ''' <summary>Stand-in's own: the active drawing's database.</summary>
        Friend Shared Function ActiveDb() As Database
            Dim Db As Database = Applications.ActiveDatabase
            If Db Is Nothing Then Throw New Autodesk.AutoCAD.Runtime.Exception(Autodesk.AutoCAD.Runtime.ErrorStatus.NotInDatabase, "no active drawing")
            Return Db
        End Function

        ''' <summary>Stand-in's own: the ids of the live objects of type T in Db.</summary>
        Friend Shared Function IdsOf(Of T As DBObject)(ByVal Db As Database, Optional ByVal Where As Func(Of T, Boolean) = Nothing) As ObjectIdCollection
            Dim Ids As New ObjectIdCollection()
            If Db Is Nothing Then Return Ids
            For Each O As T In Db.AllObjects().OfType(Of T)()
                If Where Is Nothing OrElse Where(O) Then Ids.Add(O.ObjectId)
            Next
            Return Ids
        End Function
    End Class

    ''' <summary>A Civil entity that lives in a site (feature lines, parcels).</summary>
    Public MustInherit Class Feature
        Inherits CivilEntity
        Public Property SiteId As ObjectId
    End Class

    ''' <summary>Stand-in's own: the drawing's Civil data (styles, point groups, description keys, user-defined properties, settings), kept in the named-objects dictionary.</summary>
    Friend Class CivilStore
        Inherits AcDb.DBObject
        Friend Const Key As String = "AECC_STANDIN_CIVIL"
        Friend Styles As Styles.StylesRoot
        Friend Settings As Autodesk.Civil.Settings.SettingsRoot
        Friend PointGroups As New StateList(Of PointGroup)
        Friend KeySets As New StateList(Of PointDescriptionKeySet)
        Friend UdpClasses As New StateList(Of UDPClassification)
        Friend Sites As New StateList(Of Site)
        Friend NextPointNumber As UInteger = 1

        Friend Shared Function ForDb(ByVal Db As Database) As CivilStore
            If Db Is Nothing Then Throw New Autodesk.AutoCAD.Runtime.Exception(Autodesk.AutoCAD.Runtime.ErrorStatus.NotInDatabase)
            Dim Nod As DBDictionary = CType(Db.NamedObjectsDictionaryId.Target, DBDictionary)
            If Nod.Contains(Key) Then Return CType(Nod.GetAt(Key).Target, CivilStore)
            Dim S As New CivilStore()
            Nod.SetAt(Key, S)
            Return S
        End Function

        ''' <summary>Puts a child object of the store in the database.</summary>
        Friend Function Adopt(ByVal Obj As AcDb.DBObject) As ObjectId
            If Db IsNot Nothing Then Return Db.AddObject(Obj, Me)
            Obj.Owner = Me
            Return Obj.ObjectId
        End Function

        Friend Function Root() As Styles.StylesRoot
            If Styles Is Nothing Then Styles = New Styles.StylesRoot(Me)
            Return Styles
        End Function
    End Class

End Namespace
