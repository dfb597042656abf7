' Stand-in for the host's API (Autodesk.Civil.DatabaseServices): a site's parcels made from closed entities through its automation object, and a parcel's loops and parent.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcDb = Autodesk.AutoCAD.DatabaseServices

Namespace Autodesk.Civil.DatabaseServices

    Partial Public Class Site
        ''' <summary>Automation: the site's parcel segments (AddFromEntity).</summary>
        Public ReadOnly Property ParcelSegments As SiteParcelSegments
            Get
                Return New SiteParcelSegments(Me)
            End Get
        End Property
        ''' <summary>Automation: the site's parcels (their property settings).</summary>
        Public ReadOnly Property Parcels As SiteParcels
            Get
                Return New SiteParcels()
            End Get
        End Property
    End Class

    ''' <summary>Automation: the parcel segments of a site.</summary>
    Public Class SiteParcelSegments
        Private ReadOnly Owner As Site
        Friend Sub New(ByVal Owner As Site)
            Me.Owner = Owner
        End Sub
        ''' <summary>
        ''' Adds the entity's segments to the site. A closed outline (a closed polyline, or one ending where it starts) encloses
        ''' a new parcel, numbered after the site's highest number and named by the default template "Property : number".
        ''' </summary>
        Public Function AddFromEntity(ByVal Entity As Object, ByVal EraseEntity As Boolean) As Object
            Dim Pln As AcDb.Polyline = TryCast(Entity, AcDb.Polyline)
            If Pln Is Nothing Then Throw New Autodesk.AutoCAD.Runtime.Exception(Autodesk.AutoCAD.Runtime.ErrorStatus.InvalidInput, "not a polyline")
            Dim Db As Database = Pln.Database
            Dim Cnt As Integer = Pln.NumberOfVertices
            Dim Closes As Boolean = Pln.Closed OrElse (Cnt > 2 AndAlso Pln.GetPoint2dAt(0).IsEqualTo(Pln.GetPoint2dAt(Cnt - 1)))
            If Not Pln.Closed AndAlso Closes Then Cnt -= 1
            If Closes AndAlso Cnt >= 3 Then
                Dim Par As New Parcel()
                For Idx As Integer = 0 To Cnt - 1
                    Par.Pts.Add(Pln.GetPoint2dAt(Idx))
                    Par.Bulges.Add(Pln.GetBulgeAt(Idx))
                Next
                Dim Nums As IEnumerable(Of Integer) = Owner.GetParcelIds().Cast(Of ObjectId)().Select(Function(Id) CType(Id.Target, Parcel).Number)
                Par.Number = If(Nums.Any(), Nums.Max() + 1, 1)
                Par.Name = "Property : " & Par.Number
                Par.SiteId = Owner.ObjectId
                Par.StyleId = CivilStore.ForDb(Db).Root().ParcelStyles(0)
                CivilEntity.AddToModel(Db, Par)
            End If
            If EraseEntity Then Pln.Erase()
            Return Nothing
        End Function
    End Class

    ''' <summary>Automation: a site's parcels.</summary>
    Public Class SiteParcels
        Public ReadOnly Property Properties As New SiteParcelProperties()
    End Class

    ''' <summary>Automation: property settings of a site's parcels; the stand-in keeps no user-defined property classification there.</summary>
    Public Class SiteParcelProperties
        Public Function GetUserDefinedPropertyClassification(ByVal Kind As Integer) As Object
            Return Nothing
        End Function
    End Class

    Partial Public Class Parcel
        ''' <summary>Automation: the site that owns the parcel.</summary>
        Public ReadOnly Property Parent As Object
            Get
                Return SiteId.Target
            End Get
        End Property
        ''' <summary>Automation: the parcel's boundary loops (the stand-in's parcel has one, its outline).</summary>
        Public ReadOnly Property ParcelLoops As ParcelLoopList
            Get
                Dim LoopSegs As New List(Of ParcelLoopSegment)
                For Idx As Integer = 0 To Pts.Count - 1
                    Dim A As Point2d = Pts(Idx), B As Point2d = Pts((Idx + 1) Mod Pts.Count)
                    LoopSegs.Add(New ParcelLoopSegment(A, B, If(Idx < Bulges.Count, Bulges(Idx), 0)))
                Next
                Return New ParcelLoopList(New List(Of ParcelLoop) From {New ParcelLoop(LoopSegs)})
            End Get
        End Property
    End Class

    Public Class ParcelLoopList
        Private ReadOnly Loops As List(Of ParcelLoop)
        Friend Sub New(ByVal Loops As List(Of ParcelLoop))
            Me.Loops = Loops
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Loops.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Integer) As ParcelLoop
            Get
                Return Loops(Index)
            End Get
        End Property
    End Class

    Public Class ParcelLoop
        Private ReadOnly Segs As List(Of ParcelLoopSegment)
        Friend Sub New(ByVal Segs As List(Of ParcelLoopSegment))
            Me.Segs = Segs
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Segs.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Integer) As ParcelLoopSegment
            Get
                Return Segs(Index)
            End Get
        End Property
    End Class

    Public Class ParcelLoopSegment
        Public ReadOnly Property StartX As Double
        Public ReadOnly Property StartY As Double
        Public ReadOnly Property EndX As Double
        Public ReadOnly Property EndY As Double
        Public ReadOnly Property Bulge As Double
        Friend Sub New(ByVal A As Point2d, ByVal B As Point2d, ByVal Bulge As Double)
            StartX = A.X : StartY = A.Y : EndX = B.X : EndY = B.Y : Me.Bulge = Bulge
        End Sub
    End Class

End Namespace
