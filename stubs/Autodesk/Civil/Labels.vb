' Stand-in for the host's .NET API (Autodesk.Civil.DatabaseServices): labels, keeping their feature, anchor, location, style and text overrides.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports AcDb = Autodesk.AutoCAD.DatabaseServices

Namespace Autodesk.Civil.DatabaseServices

    Public Class AnchorInfo
        Public ReadOnly Property Location As Point3d
        Friend Sub New(ByVal Location As Point3d)
            Me.Location = Location
        End Sub
    End Class

    Public Enum LeaderAttachmentType
        TopOfTopLine = 0
        MiddleOfTopLine = 1
        MiddleOfBottomLine = 2
        BottomOfBottomLine = 3
    End Enum

    ''' <summary>A label: what it labels, where its anchor is, where its text sits, its style and text overrides.</summary>
    Public MustInherit Class Label
        Inherits CivilEntity
        Public Property FeatureId As ObjectId
        Friend Anchor As Point3d
        Friend TextAt As Point3d?
        Public Property RotationAngle As Double
        Public Property AnchorMarkerStyleId As ObjectId
        Public Property AnchorMarkerRotationAngle As Double
        Public Property LeaderAttachment As LeaderAttachmentType
        Public Property LeaderVisibility As Boolean
        Public Property LeaderTailVisibility As Boolean
        Public Property Mask As Boolean
        Public Property Pinned As Boolean
        Friend OverrideIds As New StateList(Of ObjectId)
        Friend OverrideTexts As New StateList(Of String)
        Friend Sub New()
        End Sub

        Public ReadOnly Property AnchorInfo As AnchorInfo
            Get
                Return New AnchorInfo(Anchor)
            End Get
        End Property
        Public Property LabelLocation As Point3d
            Get
                Return If(TextAt, Anchor)
            End Get
            Set(ByVal Value As Point3d)
                TextAt = Value
            End Set
        End Property
        Public Sub ResetLocation()
            TextAt = Nothing
        End Sub
        Public Sub Reset()
            TextAt = Nothing : RotationAngle = 0
            OverrideIds.Clear() : OverrideTexts.Clear()
        End Sub
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return New Point3d() {Anchor, LabelLocation}
        End Function
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            Anchor = Anchor.TransformBy(Transform)
            If TextAt.HasValue Then TextAt = TextAt.Value.TransformBy(Transform)
        End Sub

        ''' <summary>The text components of the label's style.</summary>
        Public Function GetTextComponentIds() As ObjectIdCollection
            Dim S As Styles.LabelStyle = TryCast(StyleId.Target, Styles.LabelStyle)
            If S Is Nothing Then Return New ObjectIdCollection()
            Return New ObjectIdCollection(S.TextComponents().Select(Function(C) C.ObjectId).ToArray())
        End Function
        Public Function GetTextComponentOverride(ByVal ComponentId As ObjectId) As String
            Dim I As Integer = OverrideIds.IndexOf(ComponentId)
            Return If(I < 0, "", OverrideTexts(I))
        End Function
        Public Sub SetTextComponentOverride(ByVal ComponentId As ObjectId, ByVal Text As String)
            Dim I As Integer = OverrideIds.IndexOf(ComponentId)
            If I < 0 Then OverrideIds.Add(ComponentId) : OverrideTexts.Add(Text) Else OverrideTexts(I) = Text
        End Sub

        ''' <summary>Stand-in's own: the text the label shows where no override is set.</summary>
        Friend Overridable Function DefaultText() As String
            ' Labels built here fall back to an empty text. The subclasses' overrides use fixed
            ' formats, such as two decimals in the invariant culture for an elevation, slope or
            ' offset. In the host, by contrast, a label's text and its precision come from the
            ' text components of its label style.
            Return ""
        End Function

        ''' <summary>A block reference at the label's location whose (anonymous, not in the drawing) block holds an MText a text
        ''' component (its override, else its contents, else the label's own text) at that location.</summary>
        Public Overrides Sub Explode(ByVal EntitySet As DBObjectCollection)
            Dim Ids As ObjectIdCollection = GetTextComponentIds()
            Dim Texts As New List(Of String)
            For Each Id As ObjectId In Ids
                Dim C As Styles.LabelStyleTextComponent = CType(Id.GetObject(OpenMode.ForRead), Styles.LabelStyleTextComponent)
                Dim I As Integer = OverrideIds.IndexOf(Id)
                Texts.Add(If(I >= 0, OverrideTexts(I), If(C.Contents <> "", C.Contents, DefaultText())))
            Next
            If Ids.Count = 0 Then Texts.Add(DefaultText())
            Dim Blk As New BlockTableRecord() With {.Name = "*U", .Origin = LabelLocation}
            For Each T As String In Texts
                Dim M As New MText() With {.Contents = T, .Location = LabelLocation, .Rotation = RotationAngle}
                M.SetPropertiesFrom(Me)
                Blk.Entities.Add(M)
            Next
            Dim Ref As New BlockReference() With {.BlockRec = Blk, .Position = LabelLocation}
            Ref.SetPropertiesFrom(Me)
            EntitySet.Add(Ref)
        End Sub

        ''' <summary>Stand-in's own: a new label of the given style (the collection's first style where none).</summary>
        Friend Shared Function Place(ByVal L As Label, ByVal Db As Database, ByVal StyleId As ObjectId, ByVal Fallback As Styles.StyleCollectionBase) As ObjectId
            L.StyleId = If(StyleId.IsNull AndAlso Fallback IsNot Nothing, Fallback(0), StyleId)
            Return AddToModel(Db, L)
        End Function
        Friend Shared Function Labels(ByVal Db As Database) As Styles.LabelStylesRoot
            Return CivilDocument.GetCivilDocument(Db).Styles.LabelStyles
        End Function
    End Class

    <Autodesk.AutoCAD.Runtime.DxfName("AECC_SURFACE_ELEVATION_LABEL")>
    Public Class SurfaceElevationLabel
        Inherits Label
        Friend Sub New()
        End Sub
        Public Shared Function Create(ByVal SurfaceId As ObjectId, ByVal Location As Point2d) As ObjectId
            Dim S As Surface = CType(SurfaceId.Target, Surface)
            Dim L As New SurfaceElevationLabel() With {.FeatureId = SurfaceId, .Anchor = New Point3d(Location.X, Location.Y, S.FindElevationAtXY(Location.X, Location.Y))}
            Return Place(L, S.Database, ObjectId.Null, Labels(S.Database).SurfaceLabelStyles.SpotElevationLabelStyles)
        End Function
        Public Shared Function Create(ByVal SurfaceId As ObjectId, ByVal Location As Point3d) As ObjectId
            Return Create(SurfaceId, New Point2d(Location.X, Location.Y))
        End Function
        Public Shared Function Create(ByVal SurfaceId As ObjectId, ByVal Location As Point2d, ByVal StyleId As ObjectId, ByVal MarkerStyleId As ObjectId) As ObjectId
            Dim Id As ObjectId = Create(SurfaceId, Location)
            Dim L As SurfaceElevationLabel = CType(Id.Target, SurfaceElevationLabel)
            If Not StyleId.IsNull Then L.StyleId = StyleId
            L.AnchorMarkerStyleId = MarkerStyleId
            Return Id
        End Function
        Friend Overrides Function DefaultText() As String
            Return Anchor.Z.ToString("F2", Globalization.CultureInfo.InvariantCulture)
        End Function
        ''' <summary>The anchor with the surface's elevation there.</summary>
        Public ReadOnly Property Location As Point2d
            Get
                Return New Point2d(Anchor.X, Anchor.Y)
            End Get
        End Property
    End Class

    Public Enum SurfaceSlopeLabelType
        OnePoint = 0
        Point = 0
        AtPoint = 0
        Direction = 0
        TwoPoints = 1
        TwoPoint = 1
        TwoPointMethod = 1
        Line = 1
        AtPointToPoint = 1
    End Enum

    <Autodesk.AutoCAD.Runtime.DxfName("AECC_SURFACE_SLOPE_LABEL")>
    Public Class SurfaceSlopeLabel
        Inherits Label
        Friend Second As Point3d?
        Friend Sub New()
        End Sub
        Public Shared Function Create(ByVal SurfaceId As ObjectId, ByVal Location As Point2d) As ObjectId
            Dim S As Surface = CType(SurfaceId.Target, Surface)
            Dim L As New SurfaceSlopeLabel() With {.FeatureId = SurfaceId, .Anchor = New Point3d(Location.X, Location.Y, S.FindElevationAtXY(Location.X, Location.Y))}
            Return Place(L, S.Database, ObjectId.Null, Labels(S.Database).SurfaceLabelStyles.SlopeLabelStyles)
        End Function
        Public Shared Function Create(ByVal SurfaceId As ObjectId, ByVal Location1 As Point2d, ByVal Location2 As Point2d) As ObjectId
            Dim Id As ObjectId = Create(SurfaceId, Location1)
            Dim L As SurfaceSlopeLabel = CType(Id.Target, SurfaceSlopeLabel)
            L.Second = New Point3d(Location2.X, Location2.Y, CType(SurfaceId.Target, Surface).FindElevationAtXY(Location2.X, Location2.Y))
            Return Id
        End Function
        Friend Overrides Function DefaultText() As String
            Return (Slope * 100).ToString("F2", Globalization.CultureInfo.InvariantCulture) & "%"
        End Function
        Public ReadOnly Property SlopeLabelType As SurfaceSlopeLabelType
            Get
                Return If(Second.HasValue, SurfaceSlopeLabelType.TwoPoints, SurfaceSlopeLabelType.OnePoint)
            End Get
        End Property
        Public ReadOnly Property Location As Point2d
            Get
                Return New Point2d(Anchor.X, Anchor.Y)
            End Get
        End Property
        Public ReadOnly Property Location2 As Point2d
            Get
                If Not Second.HasValue Then Throw New InvalidOperationException("a one-point slope label has no second location")
                Return New Point2d(Second.Value.X, Second.Value.Y)
            End Get
        End Property
        ''' <summary>The slope: between the two points, or of the surface at the one point.</summary>
        Public ReadOnly Property Slope As Double
            Get
                If Second.HasValue Then
                    Dim D As Double = Math.Sqrt((Second.Value.X - Anchor.X) ^ 2 + (Second.Value.Y - Anchor.Y) ^ 2)
                    Return If(D > 0, (Second.Value.Z - Anchor.Z) / D, 0)
                End If
                Return CType(FeatureId.Target, Surface).FindSlopeAtXY(Anchor.X, Anchor.Y)
            End Get
        End Property
    End Class

    <Autodesk.AutoCAD.Runtime.DxfName("AECC_SURFACE_CONTOUR_LABEL_GROUP")>
    Public Class SurfaceContourLabelGroup
        Inherits Label
        Friend LinePts As New StateList(Of Point2d)
        Public Property IsLabelLineVisible As Boolean = True
        Public Property IsMajorContourLabelVisible As Boolean = True
        Public Property IsMinorContourLabelVisible As Boolean
        Public Property IsUserContourLabelVisible As Boolean
        Public Property MajorContourLabelStyleId As ObjectId
        Public Property MinorContourLabelStyleId As ObjectId
        Public Property UserContourLabelStyleId As ObjectId
        Friend Sub New()
        End Sub
        Public Shared Function Create(ByVal SurfaceId As ObjectId, ByVal Points As Point2dCollection) As ObjectId
            Dim S As Surface = CType(SurfaceId.Target, Surface)
            Dim L As New SurfaceContourLabelGroup() With {.FeatureId = SurfaceId}
            For Each P As Point2d In Points
                L.LinePts.Add(P)
            Next
            If L.LinePts.Count > 0 Then L.Anchor = New Point3d(L.LinePts(0).X, L.LinePts(0).Y, 0)
            Dim Coll As Styles.LabelStyleCollection = Labels(S.Database).SurfaceLabelStyles.ContourLabelStyles
            L.MajorContourLabelStyleId = Coll(0) : L.MinorContourLabelStyleId = Coll(0) : L.UserContourLabelStyleId = Coll(0)
            Return Place(L, S.Database, ObjectId.Null, Coll)
        End Function
        Public ReadOnly Property LabelLinePoints As Point2dCollection
            Get
                Return New Point2dCollection(LinePts.ToArray())
            End Get
        End Property
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return LinePts.Select(Function(P) New Point3d(P.X, P.Y, 0)).ToList()
        End Function
    End Class

    <Autodesk.AutoCAD.Runtime.DxfName("AECC_STATION_OFFSET_LABEL")>
    Public Class StationOffsetLabel
        Inherits Label
        Friend Sub New()
        End Sub
        Public Shared Function Create(ByVal AlignmentId As ObjectId, ByVal StyleId As ObjectId, ByVal MarkerStyleId As ObjectId, ByVal Location As Point2d) As ObjectId
            Dim L As New StationOffsetLabel() With {.FeatureId = AlignmentId, .Anchor = New Point3d(Location.X, Location.Y, 0), .AnchorMarkerStyleId = MarkerStyleId}
            Return Place(L, AlignmentId.Database, StyleId, Labels(AlignmentId.Database).AlignmentLabelStyles.StationOffsetLabelStyles)
        End Function
        Public ReadOnly Property Location As Point2d
            Get
                Return New Point2d(Anchor.X, Anchor.Y)
            End Get
        End Property
        Friend Overrides Function DefaultText() As String
            Return Alignment.FormatStation(Db, Station) & " " & Offset.ToString("F2", Globalization.CultureInfo.InvariantCulture)
        End Function
        ''' <summary>The station and offset of the anchor on the alignment.</summary>
        Public ReadOnly Property Station As Double
            Get
                Dim S As Double, O As Double
                CType(FeatureId.Target, Alignment).StationOffset(Anchor.X, Anchor.Y, S, O)
                Return S
            End Get
        End Property
        Public ReadOnly Property Offset As Double
            Get
                Dim S As Double, O As Double
                CType(FeatureId.Target, Alignment).StationOffset(Anchor.X, Anchor.Y, S, O)
                Return O
            End Get
        End Property
    End Class

    <Autodesk.AutoCAD.Runtime.DxfName("AECC_ALIGNMENT_PI_LABEL")>
    Public Class AlignmentPILabel
        Inherits Label
        Friend Sub New()
        End Sub
        ''' <summary>A label at the PI at the end of the alignment entity.</summary>
        Public Shared Function Create(ByVal Ent As AlignmentEntity, ByVal StyleId As ObjectId) As ObjectId
            Dim L As New AlignmentPILabel() With {.FeatureId = Ent.Owner.ObjectId, .Anchor = New Point3d(Ent.EndPoint.X, Ent.EndPoint.Y, 0)}
            Return Place(L, Ent.Owner.Database, StyleId, Nothing)
        End Function
    End Class

    <Autodesk.AutoCAD.Runtime.DxfName("AECC_ALIGNMENT_TANGENT_LABEL")>
    Public Class AlignmentTangentLabel
        Inherits Label
        Friend Sub New()
        End Sub
        ''' <summary>A label at the middle of the alignment entity.</summary>
        Public Shared Function Create(ByVal Ent As AlignmentEntity, ByVal StyleId As ObjectId) As ObjectId
            Dim M As Point3d = Ent.Piece.ToSeg().PointAt(0.5)
            Dim L As New AlignmentTangentLabel() With {.FeatureId = Ent.Owner.ObjectId, .Anchor = M}
            Return Place(L, Ent.Owner.Database, StyleId, Nothing)
        End Function
    End Class

    <Autodesk.AutoCAD.Runtime.DxfName("AECC_GENERAL_SEGMENT_LABEL")>
    Public Class GeneralSegmentLabel
        Inherits Label
        Public Property LineLabelStyleId As ObjectId
        Public Property CurveLabelStyleId As ObjectId
        Friend Sub New()
        End Sub
    End Class

    <Autodesk.AutoCAD.Runtime.DxfName("AECC_GENERAL_NOTE_LABEL")>
    Public Class NoteLabel
        Inherits Label
        Friend Sub New()
        End Sub
        Public Shared Function Create(ByVal Location As Point3d, ByVal StyleId As ObjectId, ByVal MarkerStyleId As ObjectId) As ObjectId
            Dim Db As Database = ActiveDb()
            Dim L As New NoteLabel() With {.Anchor = Location, .AnchorMarkerStyleId = MarkerStyleId}
            Return Place(L, Db, StyleId, Labels(Db).GeneralNoteLabelStyles)
        End Function
    End Class

    <Autodesk.AutoCAD.Runtime.DxfName("AECC_PIPE_LABEL")>
    Public Class PipeLabel
        Inherits Label
        Public Property ReferenceAlignmentId As ObjectId
        Friend Sub New()
        End Sub
    End Class

    <Autodesk.AutoCAD.Runtime.DxfName("AECC_STRUCTURE_LABEL")>
    Public Class StructureLabel
        Inherits Label
        Public Property ReferenceAlignmentId As ObjectId
        Friend Sub New()
        End Sub
    End Class

    <Autodesk.AutoCAD.Runtime.DxfName("AECC_FLOW_SEGMENT_LABEL")>
    Public Class FlowSegmentLabel
        Inherits Label
        Friend Sub New()
        End Sub
    End Class

End Namespace
