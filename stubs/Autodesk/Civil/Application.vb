' Stand-in for the host's .NET API (Autodesk.Civil.ApplicationServices): the Civil application and the Civil view of a drawing.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.DatabaseServices

Namespace Autodesk.Civil.ApplicationServices

    Public NotInheritable Class CivilApplication
        Private Sub New()
        End Sub
        Public Shared ReadOnly Property ActiveDocument As CivilDocument
            Get
                Return CivilDocument.GetCivilDocument(CivilEntity.ActiveDb())
            End Get
        End Property
    End Class

    ''' <summary>The Civil view of one drawing database: its Civil objects, styles, points and settings.</summary>
    Public Class CivilDocument
        Implements IDisposable

        Private ReadOnly Db As Database

        Private Sub New(ByVal Db As Database)
            Me.Db = Db
        End Sub

        Public Shared Function GetCivilDocument(ByVal Db As Database) As CivilDocument
            If Db Is Nothing Then Throw New ArgumentNullException(NameOf(Db))
            Return New CivilDocument(Db)
        End Function

        Public ReadOnly Property Database As Database
            Get
                Return Db
            End Get
        End Property

        Friend ReadOnly Property Store As CivilStore
            Get
                Return CivilStore.ForDb(Db)
            End Get
        End Property

        Public ReadOnly Property Styles As DatabaseServices.Styles.StylesRoot
            Get
                Return Store.Root()
            End Get
        End Property

        Public ReadOnly Property Settings As Autodesk.Civil.Settings.SettingsRoot
            Get
                Dim S As CivilStore = Store
                If S.Settings Is Nothing Then S.Settings = New Autodesk.Civil.Settings.SettingsRoot()
                Return S.Settings
            End Get
        End Property

        Public ReadOnly Property CogoPoints As CogoPointCollection
            Get
                Return New CogoPointCollection(Db)
            End Get
        End Property

        Public ReadOnly Property PointGroups As PointGroupCollection
            Get
                Return New PointGroupCollection(Db)
            End Get
        End Property

        Public ReadOnly Property PointUDPs As UDPCollection
            Get
                Dim Lst As New List(Of UDP)
                For Each C As UDPClassification In Store.UdpClasses
                    If Not C.IsErased Then Lst.AddRange(C.UdpList.Where(Function(U) Not U.IsErased))
                Next
                Return New UDPCollection(Lst)
            End Get
        End Property

        Public Function GetSurfaceIds() As ObjectIdCollection
            Return CivilEntity.IdsOf(Of Autodesk.Civil.DatabaseServices.Surface)(Db)
        End Function
        Public Function GetAlignmentIds() As ObjectIdCollection
            Return CivilEntity.IdsOf(Of Alignment)(Db)
        End Function
        Public Function GetSitelessAlignmentIds() As ObjectIdCollection
            Return CivilEntity.IdsOf(Of Alignment)(Db, Function(A) A.SiteId.IsNull)
        End Function
        Public Function GetSiteIds() As ObjectIdCollection
            Return CivilEntity.IdsOf(Of Site)(Db)
        End Function
        Public Function GetPipeNetworkIds() As ObjectIdCollection
            Return CivilEntity.IdsOf(Of Network)(Db)
        End Function
        Public Function GetNoteLabelIds() As ObjectIdCollection
            Return CivilEntity.IdsOf(Of NoteLabel)(Db)
        End Function
        Public Function GetParcelSegmentTableIds() As ObjectIdCollection
            Return CivilEntity.IdsOf(Of ParcelSegmentTable)(Db)
        End Function
        Public Function GetIntersectionIds() As ObjectIdCollection
            Return CivilEntity.IdsOf(Of Intersection)(Db)
        End Function
        Public ReadOnly Property AssemblyCollection As ObjectIdCollection
            Get
                Return CivilEntity.IdsOf(Of Assembly)(Db)
            End Get
        End Property
        Public ReadOnly Property CorridorCollection As ObjectIdCollection
            Get
                Return CivilEntity.IdsOf(Of Corridor)(Db)
            End Get
        End Property
        Public ReadOnly Property SubassemblyCollection As ObjectIdCollection
            Get
                Return CivilEntity.IdsOf(Of Subassembly)(Db)
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
