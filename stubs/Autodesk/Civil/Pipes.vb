' Stand-in for the host's .NET API (Autodesk.Civil.DatabaseServices): pipe networks, pipes, structures and pressure parts with their geometry and part data.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports AcDb = Autodesk.AutoCAD.DatabaseServices

Namespace Autodesk.Civil.DatabaseServices

    Public Enum DomainType
        Pipe = 1
        [Structure] = 2
    End Enum
    Public Enum PipeSubEntityType
        Straight = 1
        Curved = 2
    End Enum
    Public Enum BoundingShapeType
        Undefined = 0
        Cylinder = 1
        Box = 2
        Sphere = 3
    End Enum
    Public Enum PartType
        Undefined = 0
        StandardStormCircularCatchbasin = 101
        StandardSanitaryRimDrop = 103
    End Enum
    Public Enum PartDataContext
        Undefined = 0
        PipeInnerDiameter = 401
        StructInnerDiameter = 508
    End Enum

    Public Class PartDataField
        Public ReadOnly Property Name As String
        Public ReadOnly Property Context As PartDataContext
        Public ReadOnly Property Value As Object
        Friend Sub New(ByVal Name As String, ByVal Context As PartDataContext, ByVal Value As Object)
            Me.Name = Name : Me.Context = Context : Me.Value = Value
        End Sub
    End Class

    Public Class PartDataRecord
        Friend Fields As New List(Of PartDataField)
        Public Function GetAllDataFields() As PartDataField()
            Return Fields.ToArray()
        End Function
    End Class

    ''' <summary>A pipe network: the owner of its pipes and structures.</summary>
    <Autodesk.AutoCAD.Runtime.DxfName("AECC_NETWORK")>
    Public Class Network
        Inherits CivilEntity
        Friend Sub New()
        End Sub
        Public Shared Function Create(ByVal Doc As CivilDocument, ByRef Name As String) As ObjectId
            Return AddToModel(Doc.Database, New Network() With {.Name = Name})
        End Function
        Public Function GetPipeIds() As ObjectIdCollection
            Return IdsOf(Of Pipe)(Db, Function(P) P.NetworkId = ObjectId)
        End Function
        Public Function GetStructureIds() As ObjectIdCollection
            Return IdsOf(Of [Structure])(Db, Function(S) S.NetworkId = ObjectId)
        End Function
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Dim Lst As New List(Of Point3d)
            For Each Id As ObjectId In GetPipeIds()
                Lst.Add(CType(Id.Target, Pipe).StartPoint) : Lst.Add(CType(Id.Target, Pipe).EndPoint)
            Next
            For Each Id As ObjectId In GetStructureIds()
                Lst.Add(CType(Id.Target, [Structure]).Position)
            Next
            Return Lst
        End Function
        ''' <summary>
        ''' ApplyRules is not read in this stub. The pipe keeps the line's end points and the size's
        ''' diameter and wall exactly as given. In Civil 3D, passing true applies the network's part
        ''' rules to the new pipe.
        ''' </summary>
        Public Sub AddLinePipe(ByVal PartFamilyId As ObjectId, ByVal PartSizeId As ObjectId, ByVal Line As LineSegment3d, ByRef PipeId As ObjectId, ByVal ApplyRules As Boolean)
            Dim Sz As Styles.PartSize = TryCast(PartSizeId.Target, Styles.PartSize)
            Dim P As New Pipe() With {.NetworkId = ObjectId, .PartFamilyId = PartFamilyId, .PartSizeId = PartSizeId, .Name = "Pipe - (" & (GetPipeIds().Count + 1) & ")"}
            P.StartPoint = Line.StartPoint : P.EndPoint = Line.EndPoint
            If Sz IsNot Nothing Then P.InnerDiameterOrWidth = Sz.Diameter : P.WallThickness = Sz.Wall
            PipeId = AddToModel(Db, P)
        End Sub
        ''' <summary>
        ''' ApplyRules is not read here either. The structure sits at Location with rim and sump
        ''' both at Location.Z. In Civil 3D, passing true applies the part rules to the new
        ''' structure.
        ''' </summary>
        Public Sub AddStructure(ByVal PartFamilyId As ObjectId, ByVal PartSizeId As ObjectId, ByVal Location As Point3d, ByVal Rotation As Double, ByRef StructureId As ObjectId, ByVal ApplyRules As Boolean)
            Dim Sz As Styles.PartSize = TryCast(PartSizeId.Target, Styles.PartSize)
            Dim S As New [Structure]() With {.NetworkId = ObjectId, .PartFamilyId = PartFamilyId, .PartSizeId = PartSizeId, .Position = Location, .Rotation = Rotation, .Name = "Structure - (" & (GetStructureIds().Count + 1) & ")"}
            S.RimElevation = Location.Z : S.SumpElevation = Location.Z
            If Sz IsNot Nothing Then S.InnerDiameterOrWidth = Sz.Diameter : S.WallThickness = Sz.Wall
            StructureId = AddToModel(Db, S)
        End Sub
    End Class

    ''' <summary>Stand-in's own: what pipes and structures share (network, part, references).</summary>
    Public MustInherit Class Part
        Inherits CivilEntity
        Public Property NetworkId As ObjectId
        Public Property PartFamilyId As ObjectId
        Public Property PartSizeId As ObjectId
        Public Property RefAlignmentId As ObjectId
        Public Property RefSurfaceId As ObjectId
        Public Property Material As String = ""
        Public Property PartDescription As String = ""
        Public Property WallThickness As Double
        Public ReadOnly Property NetworkName As String
            Get
                Dim N As Network = TryCast(NetworkId.Target, Network)
                Return If(N Is Nothing, "", N.Name)
            End Get
        End Property
        Public ReadOnly Property RefAlignmentName As String
            Get
                Dim A As Alignment = TryCast(RefAlignmentId.Target, Alignment)
                Return If(A Is Nothing, "", A.Name)
            End Get
        End Property
        Public ReadOnly Property RefSurfaceName As String
            Get
                Dim S As Surface = TryCast(RefSurfaceId.Target, Surface)
                Return If(S Is Nothing, "", S.Name)
            End Get
        End Property
        Public ReadOnly Property PartFamilyName As String
            Get
                Dim F As Styles.PartFamily = TryCast(PartFamilyId.Target, Styles.PartFamily)
                Return If(F Is Nothing, "", F.Name)
            End Get
        End Property
        Friend Sub New()
        End Sub
        ''' <summary>Stand-in's own: the station and offset of a point on the reference alignment.</summary>
        Friend Sub OnAlignment(ByVal P As Point3d, ByRef Sta As Double, ByRef Ofs As Double)
            Dim A As Alignment = TryCast(RefAlignmentId.Target, Alignment)
            If A Is Nothing Then Throw New InvalidOperationException("no reference alignment")
            A.StationOffset(P.X, P.Y, Sta, Ofs)
        End Sub
        Friend Function CoverAt(ByVal P As Point3d, ByVal TopOffset As Double) As Double
            Dim S As Surface = TryCast(RefSurfaceId.Target, Surface)
            If S Is Nothing Then Throw New InvalidOperationException("no reference surface")
            Return S.FindElevationAtXY(P.X, P.Y) - (P.Z + TopOffset)
        End Function
    End Class

    ''' <summary>A gravity pipe between its start and end centre points.</summary>
    <Autodesk.AutoCAD.Runtime.DxfName("AECC_PIPE")>
    Public Class Pipe
        Inherits Part
        Friend P0 As Point3d, P1 As Point3d
        Public Property InnerDiameterOrWidth As Double = 1
        Public Property InnerHeight As Double
        Public Property StartStructureId As ObjectId
        Public Property EndStructureId As ObjectId
        Public Property FlowRate As Double
        Public Property Radius As Double
        Friend Sub New()
        End Sub
        Public Shadows Property StartPoint As Point3d
            Get
                Return P0
            End Get
            Set(ByVal Value As Point3d)
                P0 = Value
            End Set
        End Property
        Public Shadows Property EndPoint As Point3d
            Get
                Return P1
            End Get
            Set(ByVal Value As Point3d)
                P1 = Value
            End Set
        End Property
        Friend Overrides Function Segs() As List(Of Seg)
            If Radius > 0 Then
                Dim Half As Double = Math.Sqrt((P1.X - P0.X) ^ 2 + (P1.Y - P0.Y) ^ 2) / 2
                Dim Sw As Double = 2 * Math.Asin(Math.Min(1, Half / Radius))
                Return New List(Of Seg) From {Seg.FromBulge(P0, P1, Math.Tan(Sw / 4))}
            End If
            Return New List(Of Seg) From {Seg.Line(P0, P1)}
        End Function
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            P0 = P0.TransformBy(Transform) : P1 = P1.TransformBy(Transform)
        End Sub
        Public ReadOnly Property SubEntityType As PipeSubEntityType
            Get
                Return If(Radius > 0, PipeSubEntityType.Curved, PipeSubEntityType.Straight)
            End Get
        End Property
        Public ReadOnly Property Curve2d As Curve2d
            Get
                Dim A As New Point2d(P0.X, P0.Y), B As New Point2d(P1.X, P1.Y)
                If Radius <= 0 Then Return New LineSegment2d(A, B)
                Dim S As Seg = Segs()(0)
                Return New CircularArc2d(A, New Point2d(S.PointAt(0.5).X, S.PointAt(0.5).Y), B)
            End Get
        End Property
        Public ReadOnly Property OuterDiameterOrWidth As Double
            Get
                Return InnerDiameterOrWidth + 2 * WallThickness
            End Get
        End Property
        Public ReadOnly Property OuterHeight As Double
            Get
                Return If(InnerHeight > 0, InnerHeight, InnerDiameterOrWidth) + 2 * WallThickness
            End Get
        End Property
        Public ReadOnly Property Length2DCenterToCenter As Double
            Get
                If Radius > 0 Then Return Segs()(0).Length
                Return Math.Sqrt((P1.X - P0.X) ^ 2 + (P1.Y - P0.Y) ^ 2)
            End Get
        End Property
        Public ReadOnly Property Length3DCenterToCenter As Double
            Get
                Return Math.Sqrt(Length2DCenterToCenter ^ 2 + (P1.Z - P0.Z) ^ 2)
            End Get
        End Property
        Private Function StructureRadius(ByVal Id As ObjectId) As Double
            Dim S As [Structure] = TryCast(Id.Target, [Structure])
            Return If(S Is Nothing, 0, S.InnerDiameterOrWidth / 2)
        End Function
        Public ReadOnly Property Length2DToInsideEdge As Double
            Get
                Return Math.Max(0, Length2DCenterToCenter - StructureRadius(StartStructureId) - StructureRadius(EndStructureId))
            End Get
        End Property
        Public ReadOnly Property Length3DToInsideEdge As Double
            Get
                Dim F As Double = If(Length2DCenterToCenter > 0, Length2DToInsideEdge / Length2DCenterToCenter, 0)
                Return Length3DCenterToCenter * F
            End Get
        End Property
        ''' <summary>The grade from start to end (rise over run).</summary>
        Public ReadOnly Property Slope As Double
            Get
                Dim L As Double = Length2DCenterToCenter
                Return If(L > 0, (P1.Z - P0.Z) / L, 0)
            End Get
        End Property
        Public ReadOnly Property Bearing As Double
            Get
                Return Math.Atan2(P1.Y - P0.Y, P1.X - P0.X)
            End Get
        End Property
        Public ReadOnly Property FlowDirection As Integer
            Get
                Return If(P1.Z <= P0.Z, 1, 2)
            End Get
        End Property
        Public Sub SetSlopeHoldStart(ByVal Slope As Double)
            P1 = New Point3d(P1.X, P1.Y, P0.Z + Slope * Length2DCenterToCenter)
        End Sub
        Public Sub SetSlopeHoldEnd(ByVal Slope As Double)
            P0 = New Point3d(P0.X, P0.Y, P1.Z - Slope * Length2DCenterToCenter)
        End Sub
        ''' <summary>
        ''' This stub ignores ApplyRules and only stores Size as the inner diameter. In Civil 3D,
        ''' passing true applies the pipe's part rules after the resize.
        ''' </summary>
        Public Sub ResizeByInnerDiameterOrWidth(ByVal Size As Double, ByVal ApplyRules As Boolean)
            InnerDiameterOrWidth = Size
        End Sub
        Public Function GetPointAtParam(ByVal Param As Double) As Point3d
            Return GetPointAtParameter(Param)
        End Function
        Public ReadOnly Property CoverOfStartPoint As Double
            Get
                Return CoverAt(P0, OuterHeight / 2)
            End Get
        End Property
        Public ReadOnly Property CoverOfEndpoint As Double
            Get
                Return CoverAt(P1, OuterHeight / 2)
            End Get
        End Property
        Public ReadOnly Property MinimumCover As Double
            Get
                Return Math.Min(CoverOfStartPoint, CoverOfEndpoint)
            End Get
        End Property
        Public ReadOnly Property MaximumCover As Double
            Get
                Return Math.Max(CoverOfStartPoint, CoverOfEndpoint)
            End Get
        End Property
        Public ReadOnly Property StartStation As Double
            Get
                Dim S As Double, O As Double
                OnAlignment(P0, S, O) : Return S
            End Get
        End Property
        Public ReadOnly Property StartOffset As Double
            Get
                Dim S As Double, O As Double
                OnAlignment(P0, S, O) : Return O
            End Get
        End Property
        Public ReadOnly Property EndStation As Double
            Get
                Dim S As Double, O As Double
                OnAlignment(P1, S, O) : Return S
            End Get
        End Property
        Public ReadOnly Property EndOffset As Double
            Get
                Dim S As Double, O As Double
                OnAlignment(P1, S, O) : Return O
            End Get
        End Property
        Public Function GetAvailablePipeLabelIds() As ObjectIdCollection
            Return IdsOf(Of PipeLabel)(Db, Function(L) L.FeatureId = ObjectId)
        End Function
    End Class

    ''' <summary>A structure (manhole, catch basin …) at its position, from sump up to rim.</summary>
    <Autodesk.AutoCAD.Runtime.DxfName("AECC_STRUCTURE")>
    Public Class [Structure]
        Inherits Part
        Public Property Position As Point3d
        Public Property RimElevation As Double
        Public Property SumpElevation As Double
        Public Property Rotation As Double
        Public Property InnerDiameterOrWidth As Double = 1
        Public Property FloorThickness As Double
        Public Property FrameDiameter As Double
        Public Property FrameHeight As Double
        Public Property PartType As PartType
        Public Property BoundingShape As BoundingShapeType = BoundingShapeType.Cylinder
        Friend Sub New()
        End Sub
        Friend Overrides Function Segs() As List(Of Seg)
            Return New List(Of Seg) From {Seg.Line(StartPoint, EndPoint)}
        End Function
        Public Overrides ReadOnly Property StartPoint As Point3d
            Get
                Return New Point3d(Position.X, Position.Y, RimElevation)
            End Get
        End Property
        Public Overrides ReadOnly Property EndPoint As Point3d
            Get
                Return New Point3d(Position.X, Position.Y, SumpElevation)
            End Get
        End Property
        Public ReadOnly Property Location As Point3d
            Get
                Return Position
            End Get
        End Property
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Dim R As Double = DiameterOrWidth / 2
            Return New Point3d() {New Point3d(Position.X - R, Position.Y - R, SumpElevation), New Point3d(Position.X + R, Position.Y + R, RimElevation)}
        End Function
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            Dim Dz As Double = Position.TransformBy(Transform).Z - Position.Z
            Position = Position.TransformBy(Transform) : RimElevation += Dz : SumpElevation += Dz
        End Sub
        Public ReadOnly Property DiameterOrWidth As Double
            Get
                Return InnerDiameterOrWidth + 2 * WallThickness
            End Get
        End Property
        Public ReadOnly Property RimToSumpHeight As Double
            Get
                Return RimElevation - SumpElevation
            End Get
        End Property
        Public ReadOnly Property Height As Double
            Get
                Return RimToSumpHeight + FloorThickness
            End Get
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return RimToSumpHeight
            End Get
        End Property
        Public ReadOnly Property SumpDepth As Double
            Get
                Dim Inverts As List(Of Double) = ConnectedPipes().Select(Function(P) Math.Min(P.StartPoint.Z, P.EndPoint.Z) - P.InnerDiameterOrWidth / 2).ToList()
                Return If(Inverts.Count = 0, 0, Inverts.Min() - SumpElevation)
            End Get
        End Property
        Public ReadOnly Property Station As Double
            Get
                Dim S As Double, O As Double
                OnAlignment(Position, S, O) : Return S
            End Get
        End Property
        Public ReadOnly Property Offset As Double
            Get
                Dim S As Double, O As Double
                OnAlignment(Position, S, O) : Return O
            End Get
        End Property
        Private Function ConnectedPipes() As List(Of Pipe)
            If Db Is Nothing Then Return New List(Of Pipe)
            Return Db.AllObjects().OfType(Of Pipe)().Where(Function(P) P.StartStructureId = ObjectId OrElse P.EndStructureId = ObjectId).ToList()
        End Function
        Public Function GetConnectedPipeNames() As String()
            Return ConnectedPipes().Select(Function(P) P.Name).ToArray()
        End Function
        Public Function GetAvailableStructureLabelIds() As ObjectIdCollection
            Return IdsOf(Of StructureLabel)(Db, Function(L) L.FeatureId = ObjectId)
        End Function
    End Class

    ''' <summary>A pipe of a pressure network.</summary>
    <Autodesk.AutoCAD.Runtime.DxfName("AECC_PRESSUREPIPE")>
    Public Class PressurePipe
        Inherits Part
        Friend P0 As Point3d, P1 As Point3d
        Public Property InnerDiameter As Double
        Public Property OuterDiameter As Double
        Public Property PartType As String = ""
        Friend Sub New()
        End Sub
        Friend Overrides Function Segs() As List(Of Seg)
            Return New List(Of Seg) From {Seg.Line(P0, P1)}
        End Function
        Public ReadOnly Property StartElevation As Double
            Get
                Return P0.Z
            End Get
        End Property
        Public ReadOnly Property EndElevation As Double
            Get
                Return P1.Z
            End Get
        End Property
        Public ReadOnly Property Length2DCenterToCenter As Double
            Get
                Return Math.Sqrt((P1.X - P0.X) ^ 2 + (P1.Y - P0.Y) ^ 2)
            End Get
        End Property
        Public ReadOnly Property Length3DCenterToCenter As Double
            Get
                Return P0.DistanceTo(P1)
            End Get
        End Property
        Public ReadOnly Property Slope As Double
            Get
                Dim L As Double = Length2DCenterToCenter
                Return If(L > 0, (P1.Z - P0.Z) / L, 0)
            End Get
        End Property
    End Class

    ''' <summary>A fitting of a pressure network.</summary>
    <Autodesk.AutoCAD.Runtime.ClassName("AeccDbFitting")>
    <Autodesk.AutoCAD.Runtime.DxfName("AECC_PRESSURE_FITTING")>
    Public Class PressureFitting
        Inherits Part
        Public Property Position As Point3d
        Public Property PartType As String = ""
        Friend Sub New()
        End Sub
        Friend Overrides Function Segs() As List(Of Seg)
            Return New List(Of Seg) From {Seg.Line(Position, Position)}
        End Function
    End Class

End Namespace
