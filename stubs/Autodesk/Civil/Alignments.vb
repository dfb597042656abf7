' Stand-in for the host's .NET API (Autodesk.Civil.DatabaseServices): alignments with their entities and stations, profiles, views, sample lines and sections.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports AcDb = Autodesk.AutoCAD.DatabaseServices

Namespace Autodesk.Civil.DatabaseServices

    Public Enum AlignmentEntityType
        Line = 257
        Arc = 258
        Spiral = 259
    End Enum

    <Flags>
    Public Enum StationTypes
        GeometryPoint = 1
        Major = 2
        Minor = 4
        All = 255
    End Enum

    Public Enum StationDelimiterPositionType
        OneDigitLeftOfThePlus = 1
        TwoDigitLeftOfThePlus = 2
        ThreeDigitLeftOfThePlus = 3
        FourDigitLeftOfThePlus = 4
        FiveDigitLeftOfThePlus = 5
    End Enum

    ''' <summary>Stand-in's own: the data of one alignment entity (a fixed line or circular arc in plan).</summary>
    Friend Class AlignmentPiece
        Friend IsArc As Boolean
        Friend StartPoint As Point2d, EndPoint As Point2d
        Friend Radius As Double, Clockwise As Boolean, Large As Boolean

        Friend Function ToSeg() As Seg
            Dim A As New Point3d(StartPoint.X, StartPoint.Y, 0), B As New Point3d(EndPoint.X, EndPoint.Y, 0)
            If Not IsArc Then Return Seg.Line(A, B)
            Dim C As Point3d = Center()
            Dim U As Vector3d = C.GetVectorTo(A).GetNormal()
            Dim V As Vector3d = If(Clockwise, U.CrossProduct(Vector3d.ZAxis), Vector3d.ZAxis.CrossProduct(U))
            Dim E As Vector3d = C.GetVectorTo(B)
            Dim Sw As Double = Math.Atan2(E.DotProduct(V), E.DotProduct(U))
            If Sw <= 0 Then Sw += 2 * Math.PI
            Dim S As Seg = Seg.Arc(C, Radius, U, V, Sw)
            S.P0 = A : S.P1 = B
            Return S
        End Function

        Friend Function Center() As Point3d
            Dim Mx As Double = (StartPoint.X + EndPoint.X) / 2, My As Double = (StartPoint.Y + EndPoint.Y) / 2
            Dim Dx As Double = EndPoint.X - StartPoint.X, Dy As Double = EndPoint.Y - StartPoint.Y
            Dim Half As Double = Math.Sqrt(Dx * Dx + Dy * Dy) / 2
            If Half < 1.0E-300 Then Return New Point3d(Mx, My, 0)
            If Radius < Half Then Radius = Half
            Dim H As Double = Math.Sqrt(Radius * Radius - Half * Half)
            ' The centre lies left of the chord for a counter-clockwise minor arc.
            Dim Lx As Double = -Dy / (2 * Half), Ly As Double = Dx / (2 * Half)
            Dim Sgn As Double = If(Clockwise, -1, 1) * If(Large, -1, 1)
            Return New Point3d(Mx + Lx * H * Sgn, My + Ly * H * Sgn, 0)
        End Function
    End Class

    Public MustInherit Class AlignmentEntity
        Friend ReadOnly Piece As AlignmentPiece
        Friend ReadOnly Owner As Alignment
        Friend Sub New(ByVal Owner As Alignment, ByVal Piece As AlignmentPiece)
            Me.Owner = Owner : Me.Piece = Piece
        End Sub
        Public ReadOnly Property EntityType As AlignmentEntityType
            Get
                Return If(Piece.IsArc, AlignmentEntityType.Arc, AlignmentEntityType.Line)
            End Get
        End Property
        Public ReadOnly Property StartPoint As Point2d
            Get
                Return Piece.StartPoint
            End Get
        End Property
        Public ReadOnly Property EndPoint As Point2d
            Get
                Return Piece.EndPoint
            End Get
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return Piece.ToSeg().Length
            End Get
        End Property
        Public ReadOnly Property StartStation As Double
            Get
                Return Owner.StartingStation + Owner.Pieces.TakeWhile(Function(P) P IsNot Piece).Sum(Function(P) P.ToSeg().Length)
            End Get
        End Property
        Public ReadOnly Property EndStation As Double
            Get
                Return StartStation + Length
            End Get
        End Property
        Public ReadOnly Property EntityId As Integer
            Get
                Return Owner.Pieces.IndexOf(Piece) + 1
            End Get
        End Property
    End Class

    Public Class AlignmentLine
        Inherits AlignmentEntity
        Friend Sub New(ByVal Owner As Alignment, ByVal Piece As AlignmentPiece)
            MyBase.New(Owner, Piece)
        End Sub
        Public ReadOnly Property Direction As Double
            Get
                Return Math.Atan2(EndPoint.Y - StartPoint.Y, EndPoint.X - StartPoint.X)
            End Get
        End Property
    End Class

    Public Class AlignmentArc
        Inherits AlignmentEntity
        Friend Sub New(ByVal Owner As Alignment, ByVal Piece As AlignmentPiece)
            MyBase.New(Owner, Piece)
        End Sub
        Public ReadOnly Property Radius As Double
            Get
                Return Piece.Radius
            End Get
        End Property
        Public ReadOnly Property Clockwise As Boolean
            Get
                Return Piece.Clockwise
            End Get
        End Property
        Public ReadOnly Property CenterPoint As Point2d
            Get
                Dim C As Point3d = Piece.Center()
                Return New Point2d(C.X, C.Y)
            End Get
        End Property
    End Class

    Public Class AlignmentEntityCollection
        Implements IEnumerable(Of AlignmentEntity)
        Private ReadOnly Owner As Alignment
        Friend Sub New(ByVal Owner As Alignment)
            Me.Owner = Owner
        End Sub
        Private Function Wrap(ByVal P As AlignmentPiece) As AlignmentEntity
            If P.IsArc Then Return New AlignmentArc(Owner, P)
            Return New AlignmentLine(Owner, P)
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return Owner.Pieces.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Integer) As AlignmentEntity
            Get
                Return Wrap(Owner.Pieces(Index))
            End Get
        End Property
        Public Function AddFixedLine(ByVal StartPoint As Point3d, ByVal EndPoint As Point3d) As AlignmentLine
            Dim P As New AlignmentPiece() With {.StartPoint = New Point2d(StartPoint.X, StartPoint.Y), .EndPoint = New Point2d(EndPoint.X, EndPoint.Y)}
            Owner.Pieces.Add(P)
            Return New AlignmentLine(Owner, P)
        End Function
        Public Function AddFixedCurve(ByVal StartPoint As Point3d, ByVal EndPoint As Point3d, ByVal Radius As Double, ByVal IsClockwise As Boolean, Optional ByVal IsGreaterThan180 As Boolean = False) As AlignmentArc
            Dim P As New AlignmentPiece() With {.IsArc = True, .StartPoint = New Point2d(StartPoint.X, StartPoint.Y), .EndPoint = New Point2d(EndPoint.X, EndPoint.Y), .Radius = Radius, .Clockwise = IsClockwise, .Large = IsGreaterThan180}
            Owner.Pieces.Add(P)
            Return New AlignmentArc(Owner, P)
        End Function
        Public Function EntityAtStation(ByVal Station As Double) As AlignmentEntity
            Dim S As Double = Owner.StartingStation
            For Each P As AlignmentPiece In Owner.Pieces
                Dim L As Double = P.ToSeg().Length
                If Station <= S + L + 0.000001 AndAlso Station >= S - 0.000001 Then Return Wrap(P)
                S += L
            Next
            Throw New ArgumentException("station off the alignment: " & Station)
        End Function
        Public Sub Clear()
            Owner.Pieces.Clear()
        End Sub
        Public Function GetEnumerator() As IEnumerator(Of AlignmentEntity) Implements IEnumerable(Of AlignmentEntity).GetEnumerator
            Return Owner.Pieces.Select(Function(P) Wrap(P)).ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class Station
        Public ReadOnly Property RawStation As Double
        ''' <summary>The station's plan location.</summary>
        Public ReadOnly Property Location As Point2d
        Public ReadOnly Property StationType As StationTypes
        Friend Sub New(ByVal Raw As Double, ByVal Loc As Point3d, ByVal Kind As StationTypes)
            RawStation = Raw : Location = New Point2d(Loc.X, Loc.Y) : StationType = Kind
        End Sub
    End Class

    Public Class StationEquationCollection
        Inherits List(Of Double)
    End Class

    ''' <summary>An alignment: its fixed lines and arcs in order, stationed from StartingStation.</summary>
    <Autodesk.AutoCAD.Runtime.DxfName("AECC_ALIGNMENT")>
    Public Class Alignment
        Inherits CivilEntity
        Friend Pieces As New StateList(Of AlignmentPiece)
        Public Property SiteId As ObjectId
        Public Property ReferencePointStation As Double

        Friend Sub New()
        End Sub

        ''' <summary>
        ''' The label set name is ignored in this stub, so no labels come with the new alignment,
        ''' whereas Civil 3D applies the named label set to the alignment it creates.
        ''' </summary>
        Public Shared Function Create(ByVal Doc As CivilDocument, ByVal Name As String, ByVal SiteName As String, ByVal LayerName As String, ByVal StyleName As String, ByVal LabelSetName As String) As ObjectId
            Dim A As New Alignment() With {.Name = Name}
            A.StyleId = Styles.StylesRoot.Find(Doc.Styles.AlignmentStyles, StyleName)
            If Not String.IsNullOrEmpty(SiteName) Then A.SiteId = Site.Named(Doc.Database, SiteName).ObjectId
            If Not String.IsNullOrEmpty(LayerName) Then A.Layer = EnsureLayer(Doc.Database, LayerName)
            Return AddToModel(Doc.Database, A)
        End Function
        ''' <summary>
        ''' The label set id is ignored in this stub, whereas Civil 3D applies that label set to the
        ''' new alignment.
        ''' </summary>
        Public Shared Function Create(ByVal Db As Database, ByVal Name As String, ByVal SiteId As ObjectId, ByVal LayerId As ObjectId, ByVal StyleId As ObjectId, ByVal LabelSetId As ObjectId) As ObjectId
            Dim A As New Alignment() With {.Name = Name, .SiteId = SiteId, .StyleId = StyleId}
            Dim Id As ObjectId = AddToModel(Db, A)
            If Not LayerId.IsNull Then A.LayerId = LayerId
            Return Id
        End Function

        ''' <summary>Stand-in's own: the layer of that name, made where missing.</summary>
        Friend Shared Function EnsureLayer(ByVal Db As Database, ByVal Name As String) As String
            Dim Lt As LayerTable = CType(Db.LayerTableId.Target, LayerTable)
            If Not Lt.Has(Name) Then Lt.Add(New LayerTableRecord() With {.Name = Name})
            Return Name
        End Function

        Public ReadOnly Property Entities As AlignmentEntityCollection
            Get
                Return New AlignmentEntityCollection(Me)
            End Get
        End Property
        Friend Overrides Function Segs() As List(Of Seg)
            If Pieces.Count = 0 Then Throw New Autodesk.AutoCAD.Runtime.Exception(Autodesk.AutoCAD.Runtime.ErrorStatus.InvalidInput, "alignment without entities")
            Return Pieces.Select(Function(P) P.ToSeg()).ToList()
        End Function
        Friend Overrides Function ClosedCurve() As Boolean
            Return Pieces.Count > 1 AndAlso Pieces(0).StartPoint.GetDistanceTo(Pieces(Pieces.Count - 1).EndPoint) < 0.000001
        End Function
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            For Each P As AlignmentPiece In Pieces
                Dim A As Point3d = New Point3d(P.StartPoint.X, P.StartPoint.Y, 0).TransformBy(Transform)
                Dim B As Point3d = New Point3d(P.EndPoint.X, P.EndPoint.Y, 0).TransformBy(Transform)
                Dim Sc As Double = New Vector3d(1, 0, 0).TransformBy(Transform).Length
                P.StartPoint = New Point2d(A.X, A.Y) : P.EndPoint = New Point2d(B.X, B.Y) : P.Radius *= Sc
            Next
        End Sub

        Public ReadOnly Property Length As Double
            Get
                Return Pieces.Sum(Function(P) P.ToSeg().Length)
            End Get
        End Property
        Public ReadOnly Property StartingStation As Double
            Get
                Return ReferencePointStation
            End Get
        End Property
        Public ReadOnly Property EndingStation As Double
            Get
                Return ReferencePointStation + Length
            End Get
        End Property
        Public ReadOnly Property IsSiteless As Boolean
            Get
                Return SiteId.IsNull
            End Get
        End Property
        Public ReadOnly Property SiteName As String
            Get
                Dim S As Site = TryCast(SiteId.Target, Site)
                Return If(S Is Nothing, "", S.Name)
            End Get
        End Property
        ''' <summary>
        ''' Each read gives a new empty collection in this stub, so equations added to it are lost
        ''' and stationing never uses them, whereas Civil 3D returns the alignment's own station
        ''' equations.
        ''' </summary>
        Public ReadOnly Property StationEquations As StationEquationCollection
            Get
                Return New StationEquationCollection()
            End Get
        End Property
        Public Overrides ReadOnly Property BaseCurve As AcDb.Curve
            Get
                Dim Pl As New AcDb.Polyline()
                Dim I As Integer = 0
                For Each P As AlignmentPiece In Pieces
                    If I > 0 AndAlso Pl.GetPoint2dAt(I - 1).GetDistanceTo(P.StartPoint) < 0.000001 Then I -= 1 : Pl.RemoveVertexAt(I)
                    Dim Bulge As Double = 0
                    If P.IsArc Then Bulge = Math.Tan(P.ToSeg().Sweep / 4) * If(P.Clockwise, -1, 1)
                    Pl.AddVertexAt(I, P.StartPoint, Bulge, 0, 0)
                    Pl.AddVertexAt(I + 1, P.EndPoint, 0, 0, 0)
                    I += 2
                Next
                Pl.SetPropertiesFrom(Me)
                Return Pl
            End Get
        End Property

        Public Sub Update()
        End Sub

        ''' <summary>Station and offset (right of the alignment positive) of a point whose foot lies on the alignment.</summary>
        Public Sub StationOffset(ByVal Easting As Double, ByVal Northing As Double, ByRef Station As Double, ByRef Offset As Double)
            Dim P As New Point3d(Easting, Northing, 0)
            Dim Best As Double = Double.MaxValue, Along As Double = 0, Found As Boolean = False
            For Each S As Seg In Segs()
                Dim T As Double = FootT(S, P)
                If T >= -0.000000001 AndAlso T <= 1.000000001 Then
                    T = Math.Max(0, Math.Min(1, T))
                    Dim Q As Point3d = S.PointAt(T)
                    Dim D As Double = Q.DistanceTo(P)
                    If D < Best Then
                        Best = D : Found = True
                        Dim Tan As Vector3d = S.DerivAt(T)
                        Dim Side As Double = Tan.X * (P.Y - Q.Y) - Tan.Y * (P.X - Q.X)
                        Station = StartingStation + Along + S.Length * T
                        Offset = If(Side > 0, -D, D)
                    End If
                End If
                Along += S.Length
            Next
            If Not Found Then Throw New PointNotOnEntityException("the point is beyond the alignment's ends")
        End Sub
        Private Shared Function FootT(ByVal S As Seg, ByVal P As Point3d) As Double
            If Not S.IsArc Then
                Dim D As Vector3d = S.P0.GetVectorTo(S.P1)
                Dim L2 As Double = D.DotProduct(D)
                Return If(L2 < 1.0E-300, 0, S.P0.GetVectorTo(P).DotProduct(D) / L2)
            End If
            Dim W As Vector3d = S.C.GetVectorTo(P)
            Dim A As Double = Math.Atan2(W.DotProduct(S.V), W.DotProduct(S.U))
            If A < 0 Then A += 2 * Math.PI
            If A > S.Sweep Then
                ' Past the end: nearer to the end or to the start, by angle.
                If A - S.Sweep < 2 * Math.PI - A Then Return A / S.Sweep
                Return (A - 2 * Math.PI) / S.Sweep
            End If
            Return A / S.Sweep
        End Function

        ''' <summary>Easting and northing at the station, Offset to its right.</summary>
        Public Sub PointLocation(ByVal Station As Double, ByVal Offset As Double, ByRef Easting As Double, ByRef Northing As Double)
            Dim D As Double = Station - StartingStation
            If D < -0.000001 OrElse D > Length + 0.000001 Then Throw New PointNotOnEntityException("the station is off the alignment")
            D = Math.Max(0, Math.Min(Length, D))
            Dim Along As Double = 0
            Dim Lst As List(Of Seg) = Segs()
            For K As Integer = 0 To Lst.Count - 1
                Dim S As Seg = Lst(K)
                If D <= Along + S.Length OrElse K = Lst.Count - 1 Then
                    Dim T As Double = If(S.Length < 1.0E-300, 0, (D - Along) / S.Length)
                    Dim Q As Point3d = S.PointAt(T)
                    Dim Tan As Vector3d = S.DerivAt(T).GetNormal()
                    Easting = Q.X + Tan.Y * Offset
                    Northing = Q.Y - Tan.X * Offset
                    Return
                End If
                Along += S.Length
            Next
        End Sub

        ''' <summary>The radius at the station (0 on a line).</summary>
        Public Function GetInstantaneousRadius(ByVal Station As Double) As Double
            Dim E As AlignmentEntity = Entities.EntityAtStation(Station)
            Return If(E.Piece.IsArc, E.Piece.Radius, 0)
        End Function

        Public Function GetStationStringWithEquations(ByVal Station As Double) As String
            Return FormatStation(Db, Station)
        End Function
        ''' <summary>Stand-in's own: a station as text by the drawing's station settings ("12+34.56").</summary>
        Friend Shared Function FormatStation(ByVal Db As Database, ByVal Station As Double) As String
            Dim St As Autodesk.Civil.Settings.SettingsAmbient.SettingsStation = If(Db Is Nothing, New Autodesk.Civil.Settings.SettingsAmbient.SettingsStation(), CivilDocument.GetCivilDocument(Db).Settings.DrawingSettings.AmbientSettings.Station)
            Dim Digits As Integer = CInt(St.StationDelimiterPosition.Value)
            Dim Prec As Integer = St.Precision.Value
            Dim Unit As Double = Math.Pow(10, Digits)
            Dim Neg As Boolean = Station < 0
            Dim A As Double = Math.Round(Math.Abs(Station), Prec)
            Dim Hundreds As Double = Math.Floor(A / Unit + 0.0000000001)
            Dim Rest As Double = A - Hundreds * Unit
            Dim RestText As String = Rest.ToString("F" & Prec, Globalization.CultureInfo.InvariantCulture)
            Dim IntLen As Integer = If(Prec > 0, RestText.IndexOf("."c), RestText.Length)
            RestText = New String("0"c, Math.Max(0, Digits - IntLen)) & RestText
            Return If(Neg, "-", "") & Hundreds.ToString(Globalization.CultureInfo.InvariantCulture) & "+" & RestText
        End Function

        ''' <summary>The geometry points (entity ends) and, with Interval above 0, every station on it.</summary>
        Public Function GetStationSet(ByVal Types As StationTypes, ByVal Interval As Double) As Station()
            Dim Lst As New List(Of Station)
            Dim S As Double = StartingStation
            Dim E As Double = 0, N As Double = 0
            If (Types And StationTypes.GeometryPoint) <> 0 Then
                PointLocation(S, 0, E, N) : Lst.Add(New Station(S, New Point3d(E, N, 0), StationTypes.GeometryPoint))
                For Each P As AlignmentPiece In Pieces
                    S += P.ToSeg().Length
                    PointLocation(S, 0, E, N) : Lst.Add(New Station(S, New Point3d(E, N, 0), StationTypes.GeometryPoint))
                Next
            End If
            If Interval > 0 AndAlso (Types And StationTypes.Major) <> 0 Then
                Dim X As Double = Math.Ceiling(StartingStation / Interval) * Interval
                While X <= EndingStation + 0.000001
                    PointLocation(Math.Min(X, EndingStation), 0, E, N) : Lst.Add(New Station(X, New Point3d(E, N, 0), StationTypes.Major))
                    X += Interval
                End While
            End If
            Return Lst.OrderBy(Function(Q) Q.RawStation).ToArray()
        End Function

        Public Function GetAlignmentLabelIds() As ObjectIdCollection
            Return IdsOf(Of Label)(Db, Function(L) L.FeatureId = ObjectId AndAlso (TypeOf L Is AlignmentPILabel OrElse TypeOf L Is AlignmentTangentLabel OrElse TypeOf L Is StationOffsetLabel))
        End Function
        Public Function GetSampleLineGroupIds() As ObjectIdCollection
            Return IdsOf(Of SampleLineGroup)(Db, Function(G) G.ParentAlignmentId = ObjectId)
        End Function
        Public Function GetProfileIds() As ObjectIdCollection
            Return IdsOf(Of Profile)(Db, Function(P) P.AlignmentId = ObjectId)
        End Function
        Public Function GetProfileViewIds() As ObjectIdCollection
            Return IdsOf(Of ProfileView)(Db, Function(P) P.AlignmentId = ObjectId)
        End Function
    End Class

    ' ---- profiles ----

    Public Class ProfilePVI
        Public ReadOnly Property Station As Double
        Public ReadOnly Property Elevation As Double
        Friend Sub New(ByVal Station As Double, ByVal Elevation As Double)
            Me.Station = Station : Me.Elevation = Elevation
        End Sub
    End Class

    Public Class ProfilePVICollection
        Implements IEnumerable(Of ProfilePVI)
        Private ReadOnly Owner As Profile
        Friend Sub New(ByVal Owner As Profile)
            Me.Owner = Owner
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Owner.PviList.Count
            End Get
        End Property
        Public Function AddPVI(ByVal Station As Double, ByVal Elevation As Double) As ProfilePVI
            Owner.AddPvi(Station, Elevation)
            Return New ProfilePVI(Station, Elevation)
        End Function
        Public Function GetEnumerator() As IEnumerator(Of ProfilePVI) Implements IEnumerable(Of ProfilePVI).GetEnumerator
            Return Owner.PviList.Select(Function(P) New ProfilePVI(P.X, P.Y)).ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class ProfileEntityCollection
        Private ReadOnly Owner As Profile
        Friend Sub New(ByVal Owner As Profile)
            Me.Owner = Owner
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Math.Max(0, Owner.PviList.Count - 1)
            End Get
        End Property
        ''' <summary>A tangent through two (station, elevation) points: both become PVIs.</summary>
        Public Sub AddFixedTangent(ByVal StartPoint As Point2d, ByVal EndPoint As Point2d)
            ' Returns nothing in this stub, whereas Civil 3D's AddFixedTangent returns the new
            ' profile tangent. Here the two points only become PVIs, which AddPvi merges by
            ' station.
            Owner.AddPvi(StartPoint.X, StartPoint.Y)
            Owner.AddPvi(EndPoint.X, EndPoint.Y)
        End Sub
        Public Sub Clear()
            Owner.PviList.Clear()
        End Sub
    End Class

    ''' <summary>A profile: its PVIs (station, elevation) with straight grades between them.</summary>
    <Autodesk.AutoCAD.Runtime.ClassName("AeccDbVAlignment")>
    <Autodesk.AutoCAD.Runtime.DxfName("AECC_PROFILE")>
    Public Class Profile
        Inherits CivilEntity
        Friend PviList As New StateList(Of Point2d)
        Public Property AlignmentId As ObjectId
        Friend Sub New()
        End Sub

        ''' <summary>
        ''' The label set name is ignored in this stub, whereas Civil 3D applies the named label set
        ''' to the new profile.
        ''' </summary>
        Public Shared Function CreateByLayout(ByVal Name As String, ByVal Doc As CivilDocument, ByVal AlignmentName As String, ByVal LayerName As String, ByVal StyleName As String, ByVal LabelSetName As String) As ObjectId
            Dim A As Alignment = Doc.Database.AllObjects().OfType(Of Alignment)().FirstOrDefault(Function(Q) String.Equals(Q.Name, AlignmentName, StringComparison.OrdinalIgnoreCase))
            If A Is Nothing Then Throw New ArgumentException("no alignment " & AlignmentName)
            Dim P As New Profile() With {.Name = Name, .AlignmentId = A.ObjectId}
            P.StyleId = Styles.StylesRoot.Find(Doc.Styles.ProfileStyles, StyleName)
            If Not String.IsNullOrEmpty(LayerName) Then P.Layer = Alignment.EnsureLayer(Doc.Database, LayerName)
            Return AddToModel(Doc.Database, P)
        End Function
        ''' <summary>
        ''' The label set id is ignored in this stub, whereas Civil 3D applies that label set to the
        ''' new profile.
        ''' </summary>
        Public Shared Function CreateByLayout(ByVal Name As String, ByVal AlignmentId As ObjectId, ByVal LayerId As ObjectId, ByVal StyleId As ObjectId, ByVal LabelSetId As ObjectId) As ObjectId
            Dim P As New Profile() With {.Name = Name, .AlignmentId = AlignmentId, .StyleId = StyleId}
            Dim Id As ObjectId = AddToModel(AlignmentId.Database, P)
            If Not LayerId.IsNull Then P.LayerId = LayerId
            Return Id
        End Function

        Friend Sub AddPvi(ByVal Station As Double, ByVal Elevation As Double)
            Dim K As Integer = PviList.FindIndex(Function(P) Math.Abs(P.X - Station) < 0.000001)
            If K >= 0 Then PviList(K) = New Point2d(Station, Elevation) : Return
            PviList.Add(New Point2d(Station, Elevation))
            PviList.Sort(Function(A, B) A.X.CompareTo(B.X))
        End Sub

        Public ReadOnly Property PVIs As ProfilePVICollection
            Get
                Return New ProfilePVICollection(Me)
            End Get
        End Property
        Public ReadOnly Property Entities As ProfileEntityCollection
            Get
                Return New ProfileEntityCollection(Me)
            End Get
        End Property
        Public ReadOnly Property StartingStation As Double
            Get
                Return If(PviList.Count = 0, 0, PviList(0).X)
            End Get
        End Property
        Public ReadOnly Property EndingStation As Double
            Get
                Return If(PviList.Count = 0, 0, PviList(PviList.Count - 1).X)
            End Get
        End Property

        ''' <summary>The elevation at the station, on the grade between the PVIs around it.</summary>
        Public Function ElevationAt(ByVal Station As Double) As Double
            If PviList.Count = 0 OrElse Station < PviList(0).X - 0.000001 OrElse Station > PviList(PviList.Count - 1).X + 0.000001 Then Throw New ArgumentOutOfRangeException(NameOf(Station), "station off the profile")
            For K As Integer = 1 To PviList.Count - 1
                If Station <= PviList(K).X + 0.000001 Then
                    Dim A As Point2d = PviList(K - 1), B As Point2d = PviList(K)
                    Return A.Y + (B.Y - A.Y) * (Station - A.X) / (B.X - A.X)
                End If
            Next
            Return PviList(0).Y
        End Function

        ''' <summary>The profile in each of its alignment's profile views: a reference to a new anonymous block of lines from PVI to PVI.</summary>
        Public Overrides Sub Explode(ByVal EntitySet As DBObjectCollection)
            If Db Is Nothing Then Return
            Dim Bt As BlockTable = CType(Db.BlockTableId.Target, BlockTable)
            For Each V As ProfileView In Db.AllObjects().OfType(Of ProfileView)().Where(Function(Q) Q.AlignmentId = AlignmentId)
                Dim Num As Integer = 1
                While Bt.Has("*U" & Num) : Num += 1 : End While
                Dim Blk As New BlockTableRecord() With {.Name = "*U" & Num}
                Bt.Add(Blk)
                Dim X As Double = 0, Y As Double = 0, Pts As New List(Of Point3d)
                For Each P As Point2d In PviList
                    V.FindXYAtStationAndElevation(P.X, P.Y, X, Y)
                    Pts.Add(New Point3d(X, Y, 0))
                Next
                For K As Integer = 1 To Pts.Count - 1
                    Blk.AppendEntity(New AcDb.Line(Pts(K - 1), Pts(K)))
                Next
                Dim Ref As New BlockReference(Point3d.Origin, Blk.ObjectId)
                Ref.SetPropertiesFrom(Me)
                EntitySet.Add(Ref)
            Next
        End Sub
    End Class

    ''' <summary>A profile view: a graph of the alignment's stations (x) and elevations (y) placed at its location.</summary>
    <Autodesk.AutoCAD.Runtime.DxfName("AECC_PROFILE_VIEW")>
    Public Class ProfileView
        Inherits CivilEntity
        Public Property AlignmentId As ObjectId
        Public Property Location As Point3d
        Public Property ElevationMin As Double
        Public Property ElevationMax As Double = 10
        Public Property StationStart As Double
        Public Property StationEnd As Double
        Public Property VerticalExaggeration As Double = 1
        Friend Sub New()
        End Sub

        ''' <summary>
        ''' The band set id is ignored in this stub, so the view gets no bands, whereas Civil 3D
        ''' applies that band set to the new profile view.
        ''' </summary>
        Public Shared Function Create(ByVal AlignmentId As ObjectId, ByVal InsertionPoint As Point3d, ByVal Name As String, ByVal BandSetId As ObjectId, ByVal StyleId As ObjectId, Optional ByVal Reserved As Object = Nothing) As ObjectId
            Dim A As Alignment = CType(AlignmentId.Target, Alignment)
            Dim V As New ProfileView() With {.Name = Name, .AlignmentId = AlignmentId, .Location = InsertionPoint, .StyleId = StyleId, .StationStart = A.StartingStation, .StationEnd = A.EndingStation}
            Dim Prs As List(Of Profile) = A.Database.AllObjects().OfType(Of Profile)().Where(Function(P) P.AlignmentId = AlignmentId AndAlso P.PviList.Count > 0).ToList()
            If Prs.Count > 0 Then
                V.ElevationMin = Math.Floor(Prs.Min(Function(P) P.PviList.Min(Function(Q) Q.Y)))
                V.ElevationMax = Math.Ceiling(Prs.Max(Function(P) P.PviList.Max(Function(Q) Q.Y)))
                If V.ElevationMax <= V.ElevationMin Then V.ElevationMax = V.ElevationMin + 1
            End If
            Return AddToModel(A.Database, V)
        End Function

        Public Function FindStationAndElevationAtXY(ByVal X As Double, ByVal Y As Double, ByRef Station As Double, ByRef Elevation As Double) As Boolean
            Station = StationStart + (X - Location.X)
            Elevation = ElevationMin + (Y - Location.Y) / VerticalExaggeration
            Return Station >= StationStart - 0.000001 AndAlso Station <= StationEnd + 0.000001 AndAlso Elevation >= ElevationMin - 0.000001 AndAlso Elevation <= ElevationMax + 0.000001
        End Function
        Public Function FindXYAtStationAndElevation(ByVal Station As Double, ByVal Elevation As Double, ByRef X As Double, ByRef Y As Double) As Boolean
            X = Location.X + (Station - StationStart)
            Y = Location.Y + (Elevation - ElevationMin) * VerticalExaggeration
            Return Station >= StationStart - 0.000001 AndAlso Station <= StationEnd + 0.000001
        End Function
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return New Point3d() {Location, New Point3d(Location.X + StationEnd - StationStart, Location.Y + (ElevationMax - ElevationMin) * VerticalExaggeration, Location.Z)}
        End Function
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            Location = Location.TransformBy(Transform)
        End Sub
    End Class

    ''' <summary>A pipe network part drawn in a profile view.</summary>
    <Autodesk.AutoCAD.Runtime.DxfName("AECC_GRAPH_PROFILE_NETWORK_PART")>
    Public Class ProfileViewPart
        Inherits CivilEntity
        Public Property ModelPartId As ObjectId
        Public Property ProfileViewId As ObjectId
        Friend Corners As New StateList(Of Point3d)
        Friend Sub New()
        End Sub
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return Corners.ToList()
        End Function
    End Class

    ' ---- sample lines and sections ----

    Public Class SampleLineVertex
        Public ReadOnly Property Location As Point3d
        Friend Sub New(ByVal Location As Point3d)
            Me.Location = Location
        End Sub
    End Class

    Public Class SampleLineVertexCollection
        Implements IEnumerable(Of SampleLineVertex)
        Private ReadOnly Items As List(Of SampleLineVertex)
        Friend Sub New(ByVal Pts As IEnumerable(Of Point3d))
            Items = Pts.Select(Function(P) New SampleLineVertex(P)).ToList()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Integer) As SampleLineVertex
            Get
                Return Items(Index)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator(Of SampleLineVertex) Implements IEnumerable(Of SampleLineVertex).GetEnumerator
            Return Items.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>A group of sample lines along an alignment.</summary>
    Public Class SampleLineGroup
        Inherits AcDb.DBObject
        Public Property Name As String = ""
        Public Property ParentAlignmentId As ObjectId
        Friend Sub New()
        End Sub
        Public Shared Function Create(ByVal Name As String, ByVal AlignmentId As ObjectId) As ObjectId
            Dim G As New SampleLineGroup() With {.Name = Name, .ParentAlignmentId = AlignmentId}
            Dim A As AcDb.DBObject = AlignmentId.Target
            Return A.Database.AddObject(G, A)
        End Function
        Public Function GetSampleLineIds() As ObjectIdCollection
            Return CivilEntity.IdsOf(Of SampleLine)(Db, Function(S) S.GroupId = ObjectId)
        End Function
    End Class

    ''' <summary>A sample line across an alignment: its vertices, its station where it crosses the alignment.</summary>
    <Autodesk.AutoCAD.Runtime.DxfName("AECC_SAMPLE_LINE")>
    Public Class SampleLine
        Inherits CivilEntity
        Friend Pts As New StateList(Of Point3d)
        Public Property GroupId As ObjectId
        Public Property Number As Integer
        Friend Sub New()
        End Sub

        Public Shared Function Create(ByVal Name As String, ByVal GroupId As ObjectId, ByVal Points As Point2dCollection) As ObjectId
            Dim S As New SampleLine() With {.Name = Name, .GroupId = GroupId}
            For Each P As Point2d In Points
                S.Pts.Add(New Point3d(P.X, P.Y, 0))
            Next
            Dim Db As Database = GroupId.Database
            S.Number = Db.AllObjects().OfType(Of SampleLine)().Where(Function(Q) Q.GroupId = GroupId).Select(Function(Q) Q.Number).DefaultIfEmpty(0).Max() + 1
            Return AddToModel(Db, S)
        End Function

        Public ReadOnly Property Vertices As SampleLineVertexCollection
            Get
                Return New SampleLineVertexCollection(Pts)
            End Get
        End Property
        Friend Overrides Function Segs() As List(Of Seg)
            Dim Lst As New List(Of Seg)
            For I As Integer = 0 To Pts.Count - 2
                Lst.Add(Seg.Line(Pts(I), Pts(I + 1)))
            Next
            Return Lst
        End Function
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            For I As Integer = 0 To Pts.Count - 1
                Pts(I) = Pts(I).TransformBy(Transform)
            Next
        End Sub
        ''' <summary>The station where the line crosses its group's alignment.</summary>
        Public ReadOnly Property Station As Double
            Get
                Dim G As SampleLineGroup = TryCast(GroupId.Target, SampleLineGroup)
                Dim A As Alignment = If(G Is Nothing, Nothing, TryCast(G.ParentAlignmentId.Target, Alignment))
                If A Is Nothing Then Throw New InvalidOperationException("the sample line has no alignment")
                Dim Sta(Pts.Count - 1) As Double, Ofs(Pts.Count - 1) As Double, Ok(Pts.Count - 1) As Boolean
                For I As Integer = 0 To Pts.Count - 1
                    Try
                        A.StationOffset(Pts(I).X, Pts(I).Y, Sta(I), Ofs(I)) : Ok(I) = True
                    Catch Ex As PointNotOnEntityException
                    End Try
                Next
                For I As Integer = 0 To Pts.Count - 2
                    If Ok(I) AndAlso Ok(I + 1) AndAlso Ofs(I) * Ofs(I + 1) <= 0 Then
                        If Ofs(I) = Ofs(I + 1) Then Return Sta(I)
                        Return Sta(I) + (Sta(I + 1) - Sta(I)) * Ofs(I) / (Ofs(I) - Ofs(I + 1))
                    End If
                Next
                Throw New InvalidOperationException("the sample line does not cross its alignment")
            End Get
        End Property
        Public Function GetSectionIds() As ObjectIdCollection
            Return IdsOf(Of Section)(Db, Function(S) S.SampleLineId = ObjectId)
        End Function
        Public Function GetSectionViewIds() As ObjectIdCollection
            Return IdsOf(Of SectionView)(Db, Function(S) S.SampleLineId = ObjectId)
        End Function
    End Class

    Public Class SectionPoint
        Public ReadOnly Property Location As Point3d
        Friend Sub New(ByVal Location As Point3d)
            Me.Location = Location
        End Sub
    End Class

    Public Class SectionPointCollection
        Implements IEnumerable(Of SectionPoint)
        Private ReadOnly Items As List(Of SectionPoint)
        Friend Sub New(ByVal Pts As IEnumerable(Of Point3d))
            Items = Pts.Select(Function(P) New SectionPoint(P)).ToList()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Integer) As SectionPoint
            Get
                Return Items(Index)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator(Of SectionPoint) Implements IEnumerable(Of SectionPoint).GetEnumerator
            Return Items.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>A section of a surface along a sample line: points of (offset, elevation).</summary>
    <Autodesk.AutoCAD.Runtime.DxfName("AECC_SECTION")>
    Public Class Section
        Inherits CivilEntity
        Public Property SampleLineId As ObjectId
        Public Property SourceId As ObjectId
        Friend Pts As New StateList(Of Point3d)
        Friend Sub New()
        End Sub
        Public ReadOnly Property SectionPoints As SectionPointCollection
            Get
                Return New SectionPointCollection(Pts)
            End Get
        End Property
    End Class

    ''' <summary>A section view: offsets (x) and elevations (y) placed at its location (its lower left corner).</summary>
    <Autodesk.AutoCAD.Runtime.DxfName("AECC_GRAPH_SECTION_VIEW")>
    Public Class SectionView
        Inherits CivilEntity
        Public Property SampleLineId As ObjectId
        Public Property Location As Point3d
        Public Property ElevationMin As Double
        Public Property ElevationMax As Double = 10
        Public Property OffsetLeft As Double = 10
        Public Property OffsetRight As Double = 10
        Public Property IsElevationRangeAutomatic As Boolean = True
        Public Property IsOffsetRangeAutomatic As Boolean = True
        Friend Sub New()
        End Sub
        Public ReadOnly Property ParentEntityId As ObjectId
            Get
                Return SampleLineId
            End Get
        End Property
        Public Function FindXYAtOffsetAndElevation(ByVal Offset As Double, ByVal Elevation As Double, ByRef X As Double, ByRef Y As Double) As Boolean
            X = Location.X + OffsetLeft + Offset
            Y = Location.Y + Elevation - ElevationMin
            Return Offset >= -OffsetLeft - 0.000001 AndAlso Offset <= OffsetRight + 0.000001 AndAlso Elevation >= ElevationMin - 0.000001 AndAlso Elevation <= ElevationMax + 0.000001
        End Function
        Public Function FindOffsetAndElevationAtXY(ByVal X As Double, ByVal Y As Double, ByRef Offset As Double, ByRef Elevation As Double) As Boolean
            Offset = X - Location.X - OffsetLeft
            Elevation = Y - Location.Y + ElevationMin
            Return Offset >= -OffsetLeft - 0.000001 AndAlso Offset <= OffsetRight + 0.000001 AndAlso Elevation >= ElevationMin - 0.000001 AndAlso Elevation <= ElevationMax + 0.000001
        End Function
        Friend Overrides Function ExtentPoints() As IEnumerable(Of Point3d)
            Return New Point3d() {Location, New Point3d(Location.X + OffsetLeft + OffsetRight, Location.Y + ElevationMax - ElevationMin, Location.Z)}
        End Function
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            Location = Location.TransformBy(Transform)
        End Sub
    End Class

End Namespace
