' Stand-in for the host's .NET API (Autodesk.Civil.DatabaseServices): feature lines, survey figures, sites, parcels, catchments and other named Civil objects.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports AcDb = Autodesk.AutoCAD.DatabaseServices

Namespace Autodesk.Civil.DatabaseServices

    ''' <summary>A feature line: its points in order (PI points and elevation points), a bulge after each point.</summary>
    <Autodesk.AutoCAD.Runtime.DxfName("AECC_FEATURE_LINE")>
    Public Class FeatureLine
        Inherits Feature
        Friend Pts As New StateList(Of Point3d)
        Friend IsPI As New StateList(Of Boolean)
        Friend Bulges As New StateList(Of Double)

        Friend Sub New()
        End Sub

        Public Shared Function Create(ByVal Name As String, ByVal EntityId As ObjectId) As ObjectId
            Return Create(Name, EntityId, ObjectId.Null)
        End Function
        ''' <summary>A feature line along a curve (its vertices become PI points, its arcs bulges).</summary>
        Public Shared Function Create(ByVal Name As String, ByVal EntityId As ObjectId, ByVal SiteId As ObjectId) As ObjectId
            Dim Crv As AcDb.Curve = CType(EntityId.Target, AcDb.Curve)
            Dim F As New FeatureLine() With {.Name = Name, .SiteId = SiteId}
            F.SetPropertiesFrom(Crv)
            Dim Lst As List(Of Seg) = Crv.Segs()
            For Each S As Seg In Lst
                F.Pts.Add(S.P0) : F.IsPI.Add(True)
                F.Bulges.Add(If(S.IsArc, Math.Tan(S.Sweep / 4) * Math.Sign(S.Normal.Z), 0))
            Next
            F.Pts.Add(Lst(Lst.Count - 1).P1) : F.IsPI.Add(True) : F.Bulges.Add(0)
            Return AddToModel(EntityId.Database, F)
        End Function

        Public Shared Sub MoveToSite(ByVal FeatureLineId As ObjectId, ByVal SiteId As ObjectId)
            CType(FeatureLineId.Target, FeatureLine).SiteId = SiteId
        End Sub

        Friend Overrides Function Segs() As List(Of Seg)
            If Pts.Count = 0 Then Throw New Autodesk.AutoCAD.Runtime.Exception(Autodesk.AutoCAD.Runtime.ErrorStatus.InvalidInput, "feature line without points")
            Dim Lst As New List(Of Seg)
            If Pts.Count = 1 Then Lst.Add(Seg.Line(Pts(0), Pts(0))) : Return Lst
            For I As Integer = 0 To Pts.Count - 2
                Lst.Add(If(Bulges(I) = 0, Seg.Line(Pts(I), Pts(I + 1)), Seg.Graded(Pts(I), Pts(I + 1), Bulges(I))))
            Next
            Return Lst
        End Function
        Friend Overrides Function ClosedCurve() As Boolean
            Return Pts.Count > 2 AndAlso Pts(0).DistanceTo(Pts(Pts.Count - 1)) < 0.000001
        End Function
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            For I As Integer = 0 To Pts.Count - 1
                Pts(I) = Pts(I).TransformBy(Transform)
            Next
        End Sub

        Public Function GetPoints(ByVal PointType As FeatureLinePointType) As Point3dCollection
            Dim Res As New Point3dCollection()
            For I As Integer = 0 To Pts.Count - 1
                If PointType = FeatureLinePointType.AllPoints OrElse (PointType = FeatureLinePointType.PIPoint) = IsPI(I) Then Res.Add(Pts(I))
            Next
            Return Res
        End Function
        Public ReadOnly Property PIPointsCount As Integer
            Get
                Return IsPI.Where(Function(B) B).Count()
            End Get
        End Property
        Public ReadOnly Property ElevationPointsCount As Integer
            Get
                Return IsPI.Where(Function(B) Not B).Count()
            End Get
        End Property
        Public ReadOnly Property Length2D As Double
            Get
                Return Segs().Sum(Function(S) If(S.IsArc, S.Length, Math.Sqrt((S.P1.X - S.P0.X) ^ 2 + (S.P1.Y - S.P0.Y) ^ 2)))
            End Get
        End Property
        Public ReadOnly Property Length3D As Double
            Get
                Return Segs().Sum(Function(S) If(S.IsArc, Math.Sqrt(S.Length ^ 2 + (S.P1.Z - S.P0.Z) ^ 2), S.Length))
            End Get
        End Property
        Public ReadOnly Property MaxElevation As Double
            Get
                Return Pts.Max(Function(P) P.Z)
            End Get
        End Property
        Public ReadOnly Property MinElevation As Double
            Get
                Return Pts.Min(Function(P) P.Z)
            End Get
        End Property
        Private Function Grades() As List(Of Double)
            Return Segs().Where(Function(S) S.Length > 0).Select(Function(S) (S.P1.Z - S.P0.Z) / Math.Max(1.0E-300, If(S.IsArc, S.R * S.Sweep, Math.Sqrt((S.P1.X - S.P0.X) ^ 2 + (S.P1.Y - S.P0.Y) ^ 2)))).ToList()
        End Function
        Public ReadOnly Property MaxGrade As Double
            Get
                Return Grades().Max()
            End Get
        End Property
        Public ReadOnly Property MinGrade As Double
            Get
                Return Grades().Min()
            End Get
        End Property

        ''' <summary>The bulge of the segment after the point at Index.</summary>
        Public Function GetBulge(ByVal Index As Integer) As Double
            Return Bulges(Index)
        End Function

        ''' <summary>Stand-in's own: the segment whose plan is nearest to (X, Y) and the fraction along it.</summary>
        Private Function Nearest(ByVal P As Point3d, ByRef T As Double) As Integer
            Dim Best As Double = Double.MaxValue, K As Integer = -1
            Dim Lst As List(Of Seg) = Segs()
            Dim Flat As New Point3d(P.X, P.Y, 0)
            For I As Integer = 0 To Lst.Count - 1
                Dim S As Seg = Lst(I)
                Dim S2 As Seg = If(S.IsArc, Seg.FromBulge(New Point3d(S.P0.X, S.P0.Y, 0), New Point3d(S.P1.X, S.P1.Y, 0), Bulges(I)), Seg.Line(New Point3d(S.P0.X, S.P0.Y, 0), New Point3d(S.P1.X, S.P1.Y, 0)))
                Dim Tt As Double = S2.ClosestT(Flat, False, False)
                Dim D As Double = S2.PointAt(Tt).DistanceTo(Flat)
                If D < Best Then Best = D : K = I : T = Tt
            Next
            Return K
        End Function

        ''' <summary>Inserts an elevation point at the plan position of Point, with its elevation.</summary>
        Public Sub InsertElevationPoint(ByVal Point As Point3d)
            InsertPoint(Point, False)
        End Sub
        Public Sub InsertPIPoint(ByVal Point As Point3d)
            InsertPoint(Point, True)
        End Sub
        Private Sub InsertPoint(ByVal Point As Point3d, ByVal Pi As Boolean)
            Dim T As Double
            Dim K As Integer = Nearest(Point, T)
            If K < 0 Then Pts.Add(Point) : IsPI.Add(True) : Bulges.Add(0) : Return
            If T <= 0.000000001 Then Pts(K) = New Point3d(Pts(K).X, Pts(K).Y, Point.Z) : Return
            If T >= 1 - 0.000000001 Then Pts(K + 1) = New Point3d(Pts(K + 1).X, Pts(K + 1).Y, Point.Z) : Return
            Dim S As Seg = Segs()(K)
            Dim OnPlan As Point3d = S.PointAt(T)
            Dim B As Double = Bulges(K)
            If B <> 0 Then
                Dim Sw As Double = 4 * Math.Atan(Math.Abs(B))
                Bulges(K) = Math.Tan(Sw * T / 4) * Math.Sign(B)
                B = Math.Tan(Sw * (1 - T) / 4) * Math.Sign(B)
            End If
            Pts.Insert(K + 1, New Point3d(OnPlan.X, OnPlan.Y, Point.Z))
            IsPI.Insert(K + 1, Pi)
            Bulges.Insert(K + 1, B)
        End Sub
        ''' <summary>True where P lies at Point's plan location (within 0.0001 in X and Y).</summary>
        Private Shared Function AtPlan(ByVal P As Point3d, ByVal Point As Point3d) As Boolean
            Return Math.Abs(P.X - Point.X) <= 0.0001 AndAlso Math.Abs(P.Y - Point.Y) <= 0.0001
        End Function
        Private Function IndexAt(ByVal Point As Point3d) As Integer
            Dim K As Integer = Pts.FindIndex(Function(P) AtPlan(P, Point))
            If K < 0 Then Throw New ArgumentException("no feature line point at that location")
            Return K
        End Function
        Public Sub DeleteElevationPoint(ByVal Point As Point3d)
            Dim K As Integer = IndexAt(Point)
            If IsPI(K) Then Throw New ArgumentException("that point is a PI point")
            Pts.RemoveAt(K) : IsPI.RemoveAt(K)
            If Bulges(K - 1) <> 0 OrElse Bulges(K) <> 0 Then
                Dim Sw As Double = 4 * Math.Atan(Math.Abs(Bulges(K - 1))) + 4 * Math.Atan(Math.Abs(Bulges(K)))
                Bulges(K - 1) = Math.Tan(Sw / 4) * Math.Sign(Bulges(K - 1) + Bulges(K))
            End If
            Bulges.RemoveAt(K)
        End Sub
        ''' <summary>Sets the elevation of the point at Index (all points counted).</summary>
        Public Sub SetPointElevation(ByVal Index As Integer, ByVal Elevation As Double)
            Pts(Index) = New Point3d(Pts(Index).X, Pts(Index).Y, Elevation)
        End Sub
        ''' <summary>Automation: every point (all types, a closed line's start repeated at its end) as one flat X, Y, Z array.</summary>
        Public Function GetPoints() As Double()
            Return Pts.SelectMany(Function(P) {P.X, P.Y, P.Z}).ToArray()
        End Function
        ''' <summary>Automation: the bulge of the segment that starts at the point at the plan location of the X, Y(, Z) array.</summary>
        Public Function GetBulgeAtPoint(ByVal Point As Double()) As Double
            Return Bulges(IndexAt(New Point3d(Point(0), Point(1), 0)))
        End Function
        ''' <summary>Automation: for each X, Y, Z of the flat array, the points at that plan location take that Z.</summary>
        Public Sub SetPointsElevation(ByVal Points As Double())
            For I As Integer = 0 To Points.Length - 3 Step 3
                Dim At As New Point3d(Points(I), Points(I + 1), 0)
                For K As Integer = IndexAt(At) To Pts.Count - 1
                    If AtPlan(Pts(K), At) Then Pts(K) = New Point3d(Pts(K).X, Pts(K).Y, Points(I + 2))
                Next
            Next
        End Sub

        ''' <summary>Where every point has one elevation, a polyline with the bulges at that elevation; otherwise a 3D polyline
        ''' through the points with each arc drawn as chords of at most 5 degrees of turn.</summary>
        Public Overrides ReadOnly Property BaseCurve As AcDb.Curve
            Get
                Dim Res As AcDb.Curve
                If Pts.All(Function(P) P.Z = Pts(0).Z) Then
                    Dim Pl As New Polyline() With {.Elevation = Pts(0).Z}
                    For I As Integer = 0 To Pts.Count - 1
                        Pl.AddVertexAt(I, New Point2d(Pts(I).X, Pts(I).Y), Bulges(I), 0, 0)
                    Next
                    Res = Pl
                Else
                    Dim Chords As New Point3dCollection()
                    For Each S As Seg In Segs()
                        Dim N As Integer = If(S.IsArc, CInt(Math.Ceiling(S.Sweep / (Math.PI / 36) - 0.000000001)), 1)
                        For K As Integer = 0 To N - 1
                            Chords.Add(S.PointAt(K / N))
                        Next
                    Next
                    Chords.Add(Pts(Pts.Count - 1))
                    Res = New Polyline3d(Poly3dType.SimplePoly, Chords, False)
                End If
                Res.SetPropertiesFrom(Me)
                Return Res
            End Get
        End Property
    End Class

    ''' <summary>A survey figure: a feature line of the survey database.</summary>
    <Autodesk.AutoCAD.Runtime.ClassName("AeccDbSvFigure")>
    <Autodesk.AutoCAD.Runtime.DxfName("AECC_SVFIGURE")>
    Public Class SurveyFigure
        Inherits FeatureLine
        Friend Sub New()
        End Sub
    End Class

    ''' <summary>A site: the owner of parcels, feature lines and alignments.</summary>
    Public Class Site
        Inherits AcDb.DBObject
        Public Property Name As String = ""
        Public Property Description As String = ""
        Friend Sub New()
        End Sub
        Public Shared Function Create(ByVal Doc As CivilDocument, ByVal Name As String) As ObjectId
            Dim Store As CivilStore = CivilStore.ForDb(Doc.Database)
            If Store.Sites.Any(Function(S) Not S.IsErased AndAlso String.Equals(S.Name, Name, StringComparison.OrdinalIgnoreCase)) Then Throw New ArgumentException("site exists: " & Name)
            Dim Si As New Site() With {.Name = Name}
            Store.Sites.Add(Si)
            Dim Id As ObjectId = Store.Adopt(Si)
            Dim Tr As Transaction = Doc.Database.TransactionManager.TopTransaction
            If Tr IsNot Nothing Then Tr.AddNewlyCreatedDBObject(Si, True)
            Return Id
        End Function
        Friend Shared Function Named(ByVal Db As Database, ByVal Name As String) As Site
            Dim S As Site = CivilStore.ForDb(Db).Sites.FirstOrDefault(Function(Q) Not Q.IsErased AndAlso String.Equals(Q.Name, Name, StringComparison.OrdinalIgnoreCase))
            If S Is Nothing Then Throw New ArgumentException("no site " & Name)
            Return S
        End Function
        ''' <summary>
        ''' In this stub, AcadObject gives back this .NET Site object itself. In Civil 3D it gives
        ''' the site's COM automation object.
        ''' </summary>
        Public ReadOnly Property AcadObject As Object
            Get
                Return Me
            End Get
        End Property
        Public Function GetParcelIds() As ObjectIdCollection
            Return CivilEntity.IdsOf(Of Parcel)(Db, Function(P) P.SiteId = ObjectId)
        End Function
        Public Function GetFeatureLineIds() As ObjectIdCollection
            Return CivilEntity.IdsOf(Of FeatureLine)(Db, Function(F) F.SiteId = ObjectId)
        End Function
        Public Function GetAlignmentIds() As ObjectIdCollection
            Return CivilEntity.IdsOf(Of Alignment)(Db, Function(A) A.SiteId = ObjectId)
        End Function
    End Class

    ''' <summary>A parcel: its closed boundary (vertices and bulges), number and area.</summary>
    <Autodesk.AutoCAD.Runtime.DxfName("AECC_PARCEL")>
    Public Class Parcel
        Inherits Feature
        Friend Pts As New StateList(Of Point2d)
        Friend Bulges As New StateList(Of Double)
        Public Property Number As Integer
        Friend LabelAt As Point3d?
        Friend Sub New()
        End Sub
        Friend Overrides Function Segs() As List(Of Seg)
            If Pts.Count = 0 Then Throw New Autodesk.AutoCAD.Runtime.Exception(Autodesk.AutoCAD.Runtime.ErrorStatus.InvalidInput, "parcel without boundary")
            Dim Lst As New List(Of Seg)
            For I As Integer = 0 To Pts.Count - 1
                Dim A As New Point3d(Pts(I).X, Pts(I).Y, 0), B As Point2d = Pts((I + 1) Mod Pts.Count)
                Dim Bb As Double = If(I < Bulges.Count, Bulges(I), 0)
                Lst.Add(If(Bb = 0, Seg.Line(A, New Point3d(B.X, B.Y, 0)), Seg.FromBulge(A, New Point3d(B.X, B.Y, 0), Bb)))
            Next
            Return Lst
        End Function
        Friend Overrides Function ClosedCurve() As Boolean
            Return True
        End Function
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            For I As Integer = 0 To Pts.Count - 1
                Dim P As Point3d = New Point3d(Pts(I).X, Pts(I).Y, 0).TransformBy(Transform)
                Pts(I) = New Point2d(P.X, P.Y)
            Next
        End Sub
        Public Overrides ReadOnly Property Area As Double
            Get
                Return Math.Abs(MyBase.Area)
            End Get
        End Property
        Public ReadOnly Property Length2D As Double
            Get
                Return Segs().Sum(Function(S) S.Length)
            End Get
        End Property
        ''' <summary>The centroid of the boundary polygon (arcs by their chords).</summary>
        Public ReadOnly Property Centroid As Point3d
            Get
                Dim A As Double = 0, Cx As Double = 0, Cy As Double = 0
                For I As Integer = 0 To Pts.Count - 1
                    Dim P As Point2d = Pts(I), Q As Point2d = Pts((I + 1) Mod Pts.Count)
                    Dim Cr As Double = P.X * Q.Y - Q.X * P.Y
                    A += Cr : Cx += (P.X + Q.X) * Cr : Cy += (P.Y + Q.Y) * Cr
                Next
                If Math.Abs(A) < 1.0E-300 Then Return New Point3d(Pts(0).X, Pts(0).Y, 0)
                Return New Point3d(Cx / (3 * A), Cy / (3 * A), 0)
            End Get
        End Property
        Public ReadOnly Property AreaSelectionLabelLocation As Point3d
            Get
                If LabelAt.HasValue Then Return LabelAt.Value
                Return Centroid
            End Get
        End Property
        Public ReadOnly Property AreaLocation As Point3d
            Get
                Return AreaSelectionLabelLocation
            End Get
        End Property
        Public Overrides ReadOnly Property BaseCurve As AcDb.Curve
            Get
                Dim Pl As New AcDb.Polyline()
                For I As Integer = 0 To Pts.Count - 1
                    Pl.AddVertexAt(I, Pts(I), If(I < Bulges.Count, Bulges(I), 0), 0, 0)
                Next
                Pl.Closed = True
                Pl.SetPropertiesFrom(Me)
                Return Pl
            End Get
        End Property
    End Class

    Public Class ParcelSegment
        Inherits CivilEntity
        Friend A As Point2d, B As Point2d, Bulge As Double
        Friend Sub New()
        End Sub
        Friend Overrides Function Segs() As List(Of Seg)
            Dim P As New Point3d(A.X, A.Y, 0), Q As New Point3d(B.X, B.Y, 0)
            Return New List(Of Seg) From {If(Bulge = 0, Seg.Line(P, Q), Seg.FromBulge(P, Q, Bulge))}
        End Function
        Public Overrides ReadOnly Property BaseCurve As AcDb.Curve
            Get
                Dim Pl As New AcDb.Polyline()
                Pl.AddVertexAt(0, A, Bulge, 0, 0)
                Pl.AddVertexAt(1, B, 0, 0, 0)
                Return Pl
            End Get
        End Property
    End Class

    ''' <summary>A parcel segment table (a drawing table of segments).</summary>
    <Autodesk.AutoCAD.Runtime.DxfName("AECC_PARCEL_SEGMENT_TABLE")>
    Public Class ParcelSegmentTable
        Inherits CivilEntity
        Friend Sub New()
        End Sub
    End Class

    ''' <summary>A catchment area: its boundary, discharge point and hydrology values.</summary>
    <Autodesk.AutoCAD.Runtime.ClassName("AeccDbCatchmentArea")>
    <Autodesk.AutoCAD.Runtime.DxfName("AECC_CATCHMENT")>
    Public Class Catchment
        Inherits CivilEntity
        Friend Boundary As New StateList(Of Point3d)
        Friend FlowPath As New StateList(Of Point3d)
        Public Property DischargePoint As Point3d
        Public Property ImperviousArea As Double
        Public Property ManningsCoefficient As Double
        Public Property RunoffCoefficient As Double
        Public Property TimeOfConcentration As Double
        Public Property ReferenceSurfaceId As ObjectId
        Friend Sub New()
        End Sub
        Friend Overrides Function Segs() As List(Of Seg)
            Dim Lst As New List(Of Seg)
            For I As Integer = 0 To Boundary.Count - 1
                Lst.Add(Seg.Line(Boundary(I), Boundary((I + 1) Mod Boundary.Count)))
            Next
            Return Lst
        End Function
        Friend Overrides Function ClosedCurve() As Boolean
            Return True
        End Function
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            For I As Integer = 0 To Boundary.Count - 1
                Boundary(I) = Boundary(I).TransformBy(Transform)
            Next
            DischargePoint = DischargePoint.TransformBy(Transform)
        End Sub
        Public ReadOnly Property BoundaryPolyline3d As Point3dCollection
            Get
                Return New Point3dCollection(Boundary.ToArray())
            End Get
        End Property
        Public ReadOnly Property Area2d As Double
            Get
                Return Math.Abs(Area)
            End Get
        End Property
        Public ReadOnly Property Perimeter2d As Double
            Get
                Dim L As Double = 0
                For I As Integer = 0 To Boundary.Count - 1
                    Dim P As Point3d = Boundary(I), Q As Point3d = Boundary((I + 1) Mod Boundary.Count)
                    L += Math.Sqrt((Q.X - P.X) ^ 2 + (Q.Y - P.Y) ^ 2)
                Next
                Return L
            End Get
        End Property
        Public ReadOnly Property ReferenceSurfaceName As String
            Get
                Dim S As Surface = TryCast(ReferenceSurfaceId.Target, Surface)
                Return If(S Is Nothing, "", S.Name)
            End Get
        End Property
        Public Function GetAvailableFlowSegmentLabelIds() As ObjectIdCollection
            Return IdsOf(Of FlowSegmentLabel)(Db, Function(L) L.FeatureId = ObjectId)
        End Function
        ''' <summary>A reference to an anonymous block holding the boundary (closed) and the flow path (open) as 3D polylines.</summary>
        Public Overrides Sub Explode(ByVal EntitySet As DBObjectCollection)
            Dim Blk As New BlockTableRecord() With {.Name = "*U"}
            Blk.Entities.Add(New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection(Boundary.ToArray()), True))
            Blk.Entities.Add(New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection(FlowPath.ToArray()), False))
            Dim Ref As New BlockReference() With {.BlockRec = Blk}
            Ref.SetPropertiesFrom(Me)
            EntitySet.Add(Ref)
        End Sub
    End Class

    ''' <summary>A view frame of a plan production set: its outline.</summary>
    <Autodesk.AutoCAD.Runtime.DxfName("AECC_VIEWFRAME")>
    Public Class ViewFrame
        Inherits CivilEntity
        Friend Outline As New StateList(Of Point3d)
        Friend Sub New()
        End Sub
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return Outline.ToList()
        End Function
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            For I As Integer = 0 To Outline.Count - 1
                Outline(I) = Outline(I).TransformBy(Transform)
            Next
        End Sub
        Public Overrides Sub Explode(ByVal EntitySet As DBObjectCollection)
            Dim Pl As New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection(Outline.ToArray()), True)
            Pl.SetPropertiesFrom(Me)
            EntitySet.Add(Pl)
        End Sub
    End Class

    ''' <summary>
    ''' Apart from an internal constructor, this stub has no members of its own. The Civil 3D
    ''' Assembly class declares its own properties and methods, and none of them are provided here.
    ''' </summary>
    Public Class Assembly
        Inherits CivilEntity
        Friend Sub New()
        End Sub
    End Class
    ''' <summary>
    ''' Apart from an internal constructor, this stub has no members of its own. The Civil 3D
    ''' Subassembly class declares its own properties and methods, and none of them are provided
    ''' here.
    ''' </summary>
    Public Class Subassembly
        Inherits CivilEntity
        Friend Sub New()
        End Sub
    End Class
    ''' <summary>
    ''' Apart from an internal constructor, this stub has no members of its own. The Civil 3D
    ''' Corridor class has baselines and a rebuild method, and none of its own members are provided
    ''' here.
    ''' </summary>
    Public Class Corridor
        Inherits CivilEntity
        Friend Sub New()
        End Sub
    End Class
    ''' <summary>
    ''' Apart from an internal constructor, this stub has no members of its own. The Civil 3D
    ''' Intersection class declares its own properties and methods, and none of them are provided
    ''' here.
    ''' </summary>
    Public Class Intersection
        Inherits CivilEntity
        Friend Sub New()
        End Sub
    End Class

End Namespace
