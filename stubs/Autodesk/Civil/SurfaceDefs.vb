' Stand-in for the host's .NET API (Autodesk.Civil.DatabaseServices): surface definitions and operations, grid and volume surfaces.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcDb = Autodesk.AutoCAD.DatabaseServices

Namespace Autodesk.Civil.DatabaseServices

    ''' <summary>One step of a surface's definition, in the order it was added.</summary>
    Public Class SurfaceOperation
        Public Property Enabled As Boolean = True
        Friend Boundary As SurfaceBoundaryData
        Friend Breakline As Double()
        Friend Added As New StateList(Of Point3d)
    End Class
    Public Class SurfaceOperationAddBoundary
        Inherits SurfaceOperation
        Public Property Name As String
            Get
                Return Boundary.Name
            End Get
            Set(ByVal Value As String)
                Boundary.Name = Value
            End Set
        End Property
        Public ReadOnly Property BoundaryType As SurfaceBoundaryType
            Get
                Return Boundary.Kind
            End Get
        End Property
    End Class
    Public Class SurfaceOperationAddBreakline
        Inherits SurfaceOperation
        Public Property Description As String = ""
        Public Property MaximumDistance As Double
        Public Property MidOrdinateDistance As Double
        Public Property WeedingAngle As Double
        Public Property WeedingDistance As Double
    End Class
    Public Class SurfaceOperationAddContours
        Inherits SurfaceOperation
    End Class
    Public Class SurfaceOperationAddDEMFile
        Inherits SurfaceOperation
        Public Property DEMFileName As String = ""
    End Class
    Public Class SurfaceOperationAddXmlFile
        Inherits SurfaceOperation
        Public Property XmlFileName As String = ""
    End Class
    Public Class SurfaceOperationAdd3DFaces
        Inherits SurfaceOperation
    End Class
    Public Class SurfaceOperationAddTinFile
        Inherits SurfaceOperation
    End Class
    Public Class SurfaceOperationAddPoints
        Inherits SurfaceOperation
    End Class
    Public Enum SurfaceTransformType
        Matrix = 0
    End Enum
    Public Class SurfaceOperationTransformBy
        Inherits SurfaceOperation
        Public ReadOnly Property TransformMatrix As Matrix3d
        Public ReadOnly Property TransformType As SurfaceTransformType
        Friend Sub New(ByVal M As Matrix3d)
            TransformMatrix = M
        End Sub
    End Class

    Public Class SurfaceOperationCollection
        Implements IEnumerable(Of SurfaceOperation)
        Private ReadOnly Surf As Surface
        Friend Sub New(ByVal Surf As Surface)
            Me.Surf = Surf
        End Sub
        Private ReadOnly Property Items As List(Of SurfaceOperation)
            Get
                Return Surf.OperationList
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Integer) As SurfaceOperation
            Get
                Return Items(Index)
            End Get
        End Property
        ''' <summary>Takes the operation out of the definition (with the data it brought) and rebuilds.</summary>
        Public Sub RemoveAt(ByVal Index As Integer)
            Dim Op As SurfaceOperation = Items(Index)
            Dim Def As New SurfaceDefinitionPoints(Surf)
            Def.RemoveOp(Op)
        End Sub
        Public Function GetEnumerator() As IEnumerator(Of SurfaceOperation) Implements IEnumerable(Of SurfaceOperation).GetEnumerator
            Return Items.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>The operations of one kind in a surface's definition.</summary>
    Public MustInherit Class SurfaceDefinition
        Friend ReadOnly Surf As Surface
        Friend Sub New(ByVal Surf As Surface)
            Me.Surf = Surf
        End Sub
        Friend MustOverride Function Mine(ByVal Op As SurfaceOperation) As Boolean
        Private Function Ops() As List(Of SurfaceOperation)
            Return Surf.OperationList.Where(Function(O) Mine(O)).ToList()
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return Ops().Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Integer) As SurfaceOperation
            Get
                Return Ops()(Index)
            End Get
        End Property
        Public Sub RemoveAt(ByVal Index As Integer)
            RemoveOp(Ops()(Index))
        End Sub
        Friend Sub RemoveOp(ByVal Op As SurfaceOperation)
            Surf.OperationList.Remove(Op)
            If Op.Boundary IsNot Nothing Then Surf.Boundaries.Remove(Op.Boundary)
            If Op.Breakline IsNot Nothing Then Surf.Breaklines.Remove(Op.Breakline)
            For Each P As Point3d In Op.Added
                Dim K As Integer = Surf.Pts.FindIndex(Function(Q) Surface.SameXY(Q, P))
                If K >= 0 Then Surf.Pts.RemoveAt(K)
            Next
            Surf.Build()
        End Sub
        ''' <summary>Stand-in's own: adds an operation and the points it brings, then rebuilds.</summary>
        Friend Function Apply(Of T As SurfaceOperation)(ByVal Op As T, ByVal Points As IEnumerable(Of Point3d)) As T
            If Points IsNot Nothing Then Op.Added.AddRange(Points) : Surf.AddPointsData(Op.Added)
            Surf.OperationList.Add(Op)
            Surf.Build()
            Return Op
        End Function

        ''' <summary>Stand-in's own: the points along a curve (arcs divided so no chord strays more than MidOrdinate).</summary>
        Friend Shared Function CurvePoints(ByVal Id As ObjectId, ByVal MidOrdinate As Double) As List(Of Point3d)
            Dim Lst As New List(Of Point3d)
            Dim Obj As DBObject = Id.Target
            For Each S As Seg In CType(Obj, AcDb.Curve).Segs()
                Dim N As Integer = 1
                If S.IsArc Then
                    Dim Mo As Double = If(MidOrdinate > 0, MidOrdinate, 0.1)
                    Dim Half As Double = If(Mo >= S.R, Math.PI / 2, Math.Acos(1 - Mo / S.R))
                    N = Math.Max(2, CInt(Math.Ceiling(S.Sweep / (2 * Half))))
                End If
                For I As Integer = If(Lst.Count = 0, 0, 1) To N
                    Lst.Add(S.PointAt(I / N))
                Next
            Next
            Return Lst
        End Function
    End Class

    Public Class SurfaceDefinitionBoundaries
        Inherits SurfaceDefinition
        Friend Sub New(ByVal Surf As Surface)
            MyBase.New(Surf)
        End Sub
        Friend Overrides Function Mine(ByVal Op As SurfaceOperation) As Boolean
            Return TypeOf Op Is SurfaceOperationAddBoundary
        End Function
        Default Public Shadows ReadOnly Property Item(ByVal Index As Integer) As SurfaceOperationAddBoundary
            Get
                Return CType(MyBase.Item(Index), SurfaceOperationAddBoundary)
            End Get
        End Property
        Public Function AddBoundaries(ByVal Ids As ObjectIdCollection, ByVal MidOrdinateDistance As Double, ByVal BoundaryType As SurfaceBoundaryType, ByVal UseNonDestructiveBreakline As Boolean) As SurfaceOperationAddBoundary
            Dim Op As SurfaceOperationAddBoundary = Nothing
            For Each Id As ObjectId In Ids
                Dim B As New SurfaceBoundaryData() With {.Kind = BoundaryType, .NonDestructive = UseNonDestructiveBreakline, .Points = CurvePoints(Id, MidOrdinateDistance).ToArray()}
                Surf.Boundaries.Add(B)
                Op = Apply(New SurfaceOperationAddBoundary() With {.Boundary = B}, Nothing)
            Next
            Return Op
        End Function
        Public Function AddBoundaries(ByVal Points As Point3dCollection, ByVal MidOrdinateDistance As Double, ByVal BoundaryType As SurfaceBoundaryType, ByVal UseNonDestructiveBreakline As Boolean) As SurfaceOperationAddBoundary
            Dim B As New SurfaceBoundaryData() With {.Kind = BoundaryType, .NonDestructive = UseNonDestructiveBreakline, .Points = Points.Cast(Of Point3d)().ToArray()}
            Surf.Boundaries.Add(B)
            Return Apply(New SurfaceOperationAddBoundary() With {.Boundary = B}, Nothing)
        End Function
    End Class

    Public Class SurfaceDefinitionBreaklines
        Inherits SurfaceDefinition
        Friend Sub New(ByVal Surf As Surface)
            MyBase.New(Surf)
        End Sub
        Friend Overrides Function Mine(ByVal Op As SurfaceOperation) As Boolean
            Return TypeOf Op Is SurfaceOperationAddBreakline
        End Function
        Default Public Shadows ReadOnly Property Item(ByVal Index As Integer) As SurfaceOperationAddBreakline
            Get
                Return CType(MyBase.Item(Index), SurfaceOperationAddBreakline)
            End Get
        End Property
        ''' <summary>Each curve's vertices join the surface's points; the breakline itself is kept as data.</summary>
        Public Function AddStandardBreaklines(ByVal Ids As ObjectIdCollection, ByVal MidOrdinateDistance As Double, ByVal MaximumDistance As Double, ByVal WeedingDistance As Double, ByVal WeedingAngle As Double) As SurfaceOperationAddBreakline
            ' The maximum distance, weeding distance and weeding angle arguments are only stored
            ' on the returned operation in this stub, and every divided curve vertex goes into the
            ' surface unchanged. Civil 3D instead weeds breakline vertices by the weeding distance
            ' and angle, and adds vertices along long segments by the maximum distance.
            Dim Pts As New List(Of Point3d)
            For Each Id As ObjectId In Ids
                Dim L As List(Of Point3d) = CurvePoints(Id, MidOrdinateDistance)
                Surf.Breaklines.Add(Flat.FromPoints(L))
                Pts.AddRange(L)
            Next
            Return Apply(New SurfaceOperationAddBreakline() With {.MidOrdinateDistance = MidOrdinateDistance, .MaximumDistance = MaximumDistance, .WeedingDistance = WeedingDistance, .WeedingAngle = WeedingAngle, .Breakline = Flat.FromPoints(Pts)}, Pts)
        End Function
        ''' <summary>Proximity breaklines: the curves' vertices take the elevations of the nearest surface points.</summary>
        Public Function AddProximityBreaklines(ByVal Ids As ObjectIdCollection, ByVal MidOrdinateDistance As Double) As SurfaceOperationAddBreakline
            Dim Pts As New List(Of Point3d)
            For Each Id As ObjectId In Ids
                For Each P As Point3d In CurvePoints(Id, MidOrdinateDistance)
                    If Surf.Pts.Count = 0 Then Continue For
                    Dim Near As Point3d = Surf.Pts.OrderBy(Function(Q) (Q.X - P.X) ^ 2 + (Q.Y - P.Y) ^ 2).First()
                    Pts.Add(New Point3d(P.X, P.Y, Near.Z))
                Next
            Next
            Surf.Breaklines.Add(Flat.FromPoints(Pts))
            Return Apply(New SurfaceOperationAddBreakline() With {.MidOrdinateDistance = MidOrdinateDistance, .Breakline = Flat.FromPoints(Pts)}, Pts)
        End Function
    End Class

    Public Class SurfaceDefinitionContours
        Inherits SurfaceDefinition
        Friend Sub New(ByVal Surf As Surface)
            MyBase.New(Surf)
        End Sub
        Friend Overrides Function Mine(ByVal Op As SurfaceOperation) As Boolean
            Return TypeOf Op Is SurfaceOperationAddContours
        End Function
        Public Function AddContours(ByVal Ids As ObjectIdCollection, ByVal WeedingDistance As Double, ByVal WeedingAngle As Double, ByVal MaximumDistance As Double, ByVal MidOrdinateDistance As Double) As SurfaceOperationAddContours
            ' The weeding distance, weeding angle and maximum distance arguments are ignored in
            ' this stub, so every divided vertex becomes a surface point. Civil 3D weeds contour
            ' vertices by those values and supplements long segments with extra points.
            Dim Pts As New List(Of Point3d)
            For Each Id As ObjectId In Ids
                Dim Z As Double? = Nothing
                If TypeOf Id.Target Is AcDb.Polyline Then Z = CType(Id.Target, AcDb.Polyline).Elevation
                For Each P As Point3d In CurvePoints(Id, MidOrdinateDistance)
                    Pts.Add(If(Z.HasValue, New Point3d(P.X, P.Y, Z.Value), P))
                Next
            Next
            Return Apply(New SurfaceOperationAddContours(), Pts)
        End Function
    End Class

    Public Class SurfaceDefinitionPoints
        Inherits SurfaceDefinition
        Friend Sub New(ByVal Surf As Surface)
            MyBase.New(Surf)
        End Sub
        Friend Overrides Function Mine(ByVal Op As SurfaceOperation) As Boolean
            Return TypeOf Op Is SurfaceOperationAddPoints
        End Function
        Public Function AddPoints(ByVal Points As Point3dCollection) As SurfaceOperationAddPoints
            Return Apply(New SurfaceOperationAddPoints(), Points.Cast(Of Point3d)().ToList())
        End Function
    End Class

    Public Class SurfaceDefinitionDEMFiles
        Inherits SurfaceDefinition
        Friend Sub New(ByVal Surf As Surface)
            MyBase.New(Surf)
        End Sub
        Friend Overrides Function Mine(ByVal Op As SurfaceOperation) As Boolean
            Return TypeOf Op Is SurfaceOperationAddDEMFile
        End Function
        Public Function AddDEMFile(ByVal FileName As String) As SurfaceOperationAddDEMFile
            ' This stub reads only the ESRI ASCII grid text form, and AsciiGrid.Read throws on
            ' anything else. Civil 3D's DEM import also accepts other formats, such as USGS DEM
            ' and GeoTIFF.
            Dim G As AsciiGrid = AsciiGrid.Read(FileName)
            Dim Grid As GridSurface = TryCast(Surf, GridSurface)
            If Grid IsNot Nothing Then
                Grid.Load(G)
                Return Apply(New SurfaceOperationAddDEMFile() With {.DEMFileName = FileName}, Nothing)
            End If
            Return Apply(New SurfaceOperationAddDEMFile() With {.DEMFileName = FileName}, G.Points())
        End Function
    End Class

    ''' <summary>Stand-in's own: a DEM in the plain ESRI ASCII grid form (ncols, nrows, xllcorner, yllcorner, cellsize, NODATA_value, rows from the top).</summary>
    Friend Class AsciiGrid
        Friend Cols As Integer, Rows As Integer, X0 As Double, Y0 As Double, Cell As Double, NoData As Double = -9999
        Friend Z As Double(,)
        Friend Shared Function Read(ByVal FileName As String) As AsciiGrid
            If Not IO.File.Exists(FileName) Then Throw New IO.FileNotFoundException("DEM file not found", FileName)
            Dim Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
            Dim Words As New Queue(Of String)(IO.File.ReadAllText(FileName).Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries))
            Dim G As New AsciiGrid()
            Dim Center As Boolean = False
            While Words.Count > 0 AndAlso Char.IsLetter(Words.Peek()(0))
                Dim K As String = Words.Dequeue().ToLowerInvariant()
                Dim V As Double = Double.Parse(Words.Dequeue(), Inv)
                Select Case K
                    Case "ncols" : G.Cols = CInt(V)
                    Case "nrows" : G.Rows = CInt(V)
                    Case "xllcorner" : G.X0 = V
                    Case "yllcorner" : G.Y0 = V
                    Case "xllcenter" : G.X0 = V : Center = True
                    Case "yllcenter" : G.Y0 = V : Center = True
                    Case "cellsize" : G.Cell = V
                    Case "nodata_value" : G.NoData = V
                    Case Else : Throw New IO.InvalidDataException("not an ASCII grid DEM: " & K)
                End Select
            End While
            If G.Cols <= 0 OrElse G.Rows <= 0 OrElse G.Cell <= 0 Then Throw New IO.InvalidDataException("not an ASCII grid DEM")
            If Not Center Then G.X0 += G.Cell / 2 : G.Y0 += G.Cell / 2
            ReDim G.Z(G.Rows - 1, G.Cols - 1)
            For R As Integer = G.Rows - 1 To 0 Step -1
                For C As Integer = 0 To G.Cols - 1
                    G.Z(R, C) = Double.Parse(Words.Dequeue(), Inv)
                Next
            Next
            Return G
        End Function
        ''' <summary>The grid's points (row 0 at the bottom), without the no-data cells.</summary>
        Friend Function Points() As List(Of Point3d)
            Dim Lst As New List(Of Point3d)
            For R As Integer = 0 To Rows - 1
                For C As Integer = 0 To Cols - 1
                    If Z(R, C) <> NoData Then Lst.Add(New Point3d(X0 + C * Cell, Y0 + R * Cell, Z(R, C)))
                Next
            Next
            Return Lst
        End Function
    End Class

    Public Structure GridLocation
        Public ReadOnly Property RowIndex As Integer
        Public ReadOnly Property ColumnIndex As Integer
        Public Sub New(ByVal ColumnIndex As Integer, ByVal RowIndex As Integer)
            _ColumnIndex = ColumnIndex : _RowIndex = RowIndex
        End Sub
    End Structure

    ''' <summary>A grid surface: elevations at grid locations (rows along the rotated Y, columns along the rotated X from the origin).</summary>
    <Autodesk.AutoCAD.Runtime.DxfName("AECC_GRID_SURFACE")>
    Public Class GridSurface
        Inherits Surface
        Friend Sx As Double = 1, Sy As Double = 1, Ori As Double
        Friend Origin As Point2d
        Friend Rows As New StateList(Of Integer)
        Friend Cols As New StateList(Of Integer)
        Friend CellZ As New StateList(Of Double)

        Friend Sub New()
        End Sub

        Public Shared Function Create(ByVal Db As Database, ByVal Name As String) As ObjectId
            Return AddToModel(Db, New GridSurface() With {.Name = Name})
        End Function
        Public Shared Function Create(ByVal Name As String, ByVal SpacingX As Double, ByVal SpacingY As Double, ByVal Orientation As Double, ByVal StyleId As ObjectId) As ObjectId
            Return AddToModel(ActiveDb(), New GridSurface() With {.Name = Name, .Sx = SpacingX, .Sy = SpacingY, .Ori = Orientation, .StyleId = StyleId})
        End Function
        Public Shared Function CreateFromDEM(ByVal Db As Database, ByVal FileName As String) As ObjectId
            Dim S As New GridSurface() With {.Name = IO.Path.GetFileNameWithoutExtension(FileName)}
            S.DEMFilesDefinition.AddDEMFile(FileName)
            Return AddToModel(Db, S)
        End Function

        Public ReadOnly Property SpacingX As Double
            Get
                Return Sx
            End Get
        End Property
        Public ReadOnly Property SpacingY As Double
            Get
                Return Sy
            End Get
        End Property
        Public ReadOnly Property Orientation As Double
            Get
                Return Ori
            End Get
        End Property

        Friend Function IndexAt(ByVal Row As Integer, ByVal Col As Integer) As Integer
            For K As Integer = 0 To Rows.Count - 1
                If Rows(K) = Row AndAlso Cols(K) = Col Then Return K
            Next
            Return -1
        End Function
        ''' <summary>Stand-in's own: the (row, column) of each elevation.</summary>
        Friend ReadOnly Property Keys As List(Of Integer())
            Get
                Return Enumerable.Range(0, Rows.Count).Select(Function(K) New Integer() {Rows(K), Cols(K)}).ToList()
            End Get
        End Property

        Friend Sub Load(ByVal G As AsciiGrid)
            Sx = G.Cell : Sy = G.Cell : Ori = 0 : Origin = New Point2d(G.X0, G.Y0)
            For R As Integer = 0 To G.Rows - 1
                For C As Integer = 0 To G.Cols - 1
                    If G.Z(R, C) <> G.NoData Then SetZ(R, C, G.Z(R, C))
                Next
            Next
            Build()
        End Sub

        Friend Function LocationOf(ByVal Row As Integer, ByVal Col As Integer, ByVal Z As Double) As Point3d
            Dim Dx As Double = Col * Sx, Dy As Double = Row * Sy
            Return New Point3d(Origin.X + Dx * Math.Cos(Ori) - Dy * Math.Sin(Ori), Origin.Y + Dx * Math.Sin(Ori) + Dy * Math.Cos(Ori), Z)
        End Function
        Private Sub SetZ(ByVal Row As Integer, ByVal Col As Integer, ByVal Z As Double)
            Dim K As Integer = IndexAt(Row, Col)
            If K >= 0 Then CellZ(K) = Z Else Rows.Add(Row) : Cols.Add(Col) : CellZ.Add(Z)
        End Sub
        Friend Function ZAt(ByVal Row As Integer, ByVal Col As Integer) As Double?
            Dim K As Integer = IndexAt(Row, Col)
            Return If(K >= 0, CellZ(K), CType(Nothing, Double?))
        End Function

        Public Shared Function Create(ByVal Db As Database, ByVal Name As String, ByVal SpacingX As Double, ByVal SpacingY As Double, ByVal Orientation As Double) As ObjectId
            Return AddToModel(Db, New GridSurface() With {.Name = Name, .Sx = SpacingX, .Sy = SpacingY, .Ori = Orientation})
        End Function

        Public Sub DeletePoints(ByVal Locations As IEnumerable(Of GridLocation))
            For Each L As GridLocation In Locations
                Dim K As Integer = IndexAt(L.RowIndex, L.ColumnIndex)
                If K >= 0 Then Rows.RemoveAt(K) : Cols.RemoveAt(K) : CellZ.RemoveAt(K)
            Next
            Build()
        End Sub

        Public Sub AddPoint(ByVal Location As GridLocation, ByVal Elevation As Double)
            SetZ(Location.RowIndex, Location.ColumnIndex, Elevation)
            Build()
        End Sub

        ''' <summary>Moves the grid's origin (its points are made from it) as the transform moves that point.</summary>
        Public Overrides Sub TransformBy(ByVal Transform As Matrix3d)
            Dim P As Point3d = New Point3d(Origin.X, Origin.Y, 0).TransformBy(Transform)
            Origin = New Point2d(P.X, P.Y)
            MyBase.TransformBy(Transform)
        End Sub

        ''' <summary>The grid's points and two triangles a full cell.</summary>
        Friend Overrides Function MakeTriangles() As List(Of Integer())
            Pts.Clear()
            Dim Index As New Dictionary(Of Long, Integer)
            For K As Integer = 0 To Keys.Count - 1
                Index(CLng(Keys(K)(0)) * 4294967296L + Keys(K)(1)) = Pts.Count
                Pts.Add(LocationOf(Keys(K)(0), Keys(K)(1), CellZ(K)))
            Next
            Dim Lst As New List(Of Integer())
            For Each C As Integer() In Keys
                Dim Bl As Integer = 0, Br As Integer = 0, Tl As Integer = 0, Tr As Integer = 0
                If Index.TryGetValue(CLng(C(0)) * 4294967296L + C(1) + 1, Br) AndAlso Index.TryGetValue(CLng(C(0) + 1) * 4294967296L + C(1), Tl) AndAlso Index.TryGetValue(CLng(C(0) + 1) * 4294967296L + C(1) + 1, Tr) Then
                    Bl = Index(CLng(C(0)) * 4294967296L + C(1))
                    Lst.Add(New Integer() {Bl, Br, Tr})
                    Lst.Add(New Integer() {Bl, Tr, Tl})
                End If
            Next
            Return Lst
        End Function

        Public Function GetVertices(ByVal IncludeInvisible As Boolean) As GridSurfaceVertexCollection
            ' IncludeInvisible is ignored in this stub, so every stored location with an elevation
            ' is returned. In Civil 3D the argument decides whether invisible vertices are
            ' included.
            Return New GridSurfaceVertexCollection(Enumerable.Range(0, Keys.Count).Select(Function(K) New GridSurfaceVertex(Me, Keys(K)(0), Keys(K)(1))))
        End Function

        ''' <summary>Every cell over the grid's range of rows and columns (IsValid tells the full ones).</summary>
        Public ReadOnly Property Cells As GridSurfaceCellCollection
            Get
                Dim Lst As New List(Of GridSurfaceCell)
                If Keys.Count > 0 Then
                    For R As Integer = Keys.Min(Function(K) K(0)) To Keys.Max(Function(K) K(0)) - 1
                        For C As Integer = Keys.Min(Function(K) K(1)) To Keys.Max(Function(K) K(1)) - 1
                            Lst.Add(New GridSurfaceCell(Me, R, C))
                        Next
                    Next
                End If
                Return New GridSurfaceCellCollection(Lst)
            End Get
        End Property

        Public ReadOnly Property DEMFilesDefinition As SurfaceDefinitionDEMFiles
            Get
                Return New SurfaceDefinitionDEMFiles(Me)
            End Get
        End Property
    End Class

    Public Class GridSurfaceVertex
        Private ReadOnly Surf As GridSurface
        Private ReadOnly Row As Integer, Col As Integer
        Friend Sub New(ByVal Surf As GridSurface, ByVal Row As Integer, ByVal Col As Integer)
            Me.Surf = Surf : Me.Row = Row : Me.Col = Col
        End Sub
        Public ReadOnly Property GridLocation As GridLocation
            Get
                Return New GridLocation(Col, Row)
            End Get
        End Property
        Public ReadOnly Property Location As Point3d
            Get
                Dim Z As Double? = Surf.ZAt(Row, Col)
                Return Surf.LocationOf(Row, Col, If(Z, 0.0))
            End Get
        End Property
        Public ReadOnly Property IsValid As Boolean
            Get
                Return Surf.ZAt(Row, Col).HasValue
            End Get
        End Property
    End Class

    Public Class GridSurfaceCell
        Private ReadOnly Surf As GridSurface
        Private ReadOnly Row As Integer, Col As Integer
        Friend Sub New(ByVal Surf As GridSurface, ByVal Row As Integer, ByVal Col As Integer)
            Me.Surf = Surf : Me.Row = Row : Me.Col = Col
        End Sub
        Public ReadOnly Property BottomLeftVertex As GridSurfaceVertex
            Get
                Return New GridSurfaceVertex(Surf, Row, Col)
            End Get
        End Property
        Public ReadOnly Property BottomRightVertex As GridSurfaceVertex
            Get
                Return New GridSurfaceVertex(Surf, Row, Col + 1)
            End Get
        End Property
        Public ReadOnly Property TopLeftVertex As GridSurfaceVertex
            Get
                Return New GridSurfaceVertex(Surf, Row + 1, Col)
            End Get
        End Property
        Public ReadOnly Property TopRightVertex As GridSurfaceVertex
            Get
                Return New GridSurfaceVertex(Surf, Row + 1, Col + 1)
            End Get
        End Property
        ''' <summary>A cell is valid where all four corners have elevations.</summary>
        Public ReadOnly Property IsValid As Boolean
            Get
                Return BottomLeftVertex.IsValid AndAlso BottomRightVertex.IsValid AndAlso TopLeftVertex.IsValid AndAlso TopRightVertex.IsValid
            End Get
        End Property
    End Class

    Public Class GridSurfaceCellCollection
        Implements IEnumerable(Of GridSurfaceCell)
        Private ReadOnly Items As List(Of GridSurfaceCell)
        Friend Sub New(ByVal Items As IEnumerable(Of GridSurfaceCell))
            Me.Items = Items.ToList()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator(Of GridSurfaceCell) Implements IEnumerable(Of GridSurfaceCell).GetEnumerator
            Return Items.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class GridSurfaceVertexCollection
        Implements IEnumerable(Of GridSurfaceVertex)
        Private ReadOnly Items As List(Of GridSurfaceVertex)
        Friend Sub New(ByVal Items As IEnumerable(Of GridSurfaceVertex))
            Me.Items = Items.ToList()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator(Of GridSurfaceVertex) Implements IEnumerable(Of GridSurfaceVertex).GetEnumerator
            Return Items.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>A volume surface: the comparison surface's elevations less the base's, where both are defined.</summary>
    <Autodesk.AutoCAD.Runtime.DxfName("AECC_TINVOLUME_SURFACE")>
    Public Class TinVolumeSurface
        Inherits Surface
        Friend BaseId As ObjectId, ComparisonId As ObjectId
        Public Property CutFactor As Double = 1
        Public Property FillFactor As Double = 1

        Friend Sub New()
        End Sub

        Public Shared Function Create(ByVal Name As String, ByVal BaseSurfaceId As ObjectId, ByVal ComparisonSurfaceId As ObjectId, ByVal StyleId As ObjectId) As ObjectId
            Dim V As New TinVolumeSurface() With {.Name = Name, .BaseId = BaseSurfaceId, .ComparisonId = ComparisonSurfaceId, .StyleId = StyleId}
            Dim Id As ObjectId = AddToModel(If(BaseSurfaceId.Database, ActiveDb()), V)
            V.Rebuild()
            Return Id
        End Function

        Public ReadOnly Property BaseSurfaceId As ObjectId
            Get
                Return BaseId
            End Get
        End Property
        Public ReadOnly Property ComparisonSurfaceId As ObjectId
            Get
                Return ComparisonId
            End Get
        End Property

        Friend Overrides Function MakeTriangles() As List(Of Integer())
            Dim Bs As Surface = CType(BaseId.Target, Surface), Cs As Surface = CType(ComparisonId.Target, Surface)
            Pts.Clear()
            Dim W As Double() = Nothing
            For Each P As Point3d In Bs.Pts.Concat(Cs.Pts)
                If Bs.Locate(P.X, P.Y, W) >= 0 AndAlso Cs.Locate(P.X, P.Y, W) >= 0 Then AddPointData(New Point3d(P.X, P.Y, Cs.FindElevationAtXY(P.X, P.Y) - Bs.FindElevationAtXY(P.X, P.Y)))
            Next
            ' Both surfaces' breaklines stay edges, so the difference is linear on each triangle where theirs are.
            Return Delaunay.Constrain(Pts, Delaunay.Triangulate(Pts), Bs.Breaklines.Concat(Cs.Breaklines).Select(AddressOf Flat.ToPoints))
        End Function

        ''' <summary>Cut and fill: the volume below and above zero of the difference surface, triangle by triangle.</summary>
        Public Function GetVolumeProperties() As VolumeSurfaceProperties
            Dim Cut As Double = 0, Fill As Double = 0
            For Each T As Integer() In Tris
                Dim A As Point3d = Pts(T(0)), B As Point3d = Pts(T(1)), C As Point3d = Pts(T(2))
                Dim Ar As Double = Delaunay.Area2d(A, B, C)
                Fill += PositivePart(Ar, A.Z, B.Z, C.Z)
                Cut += PositivePart(Ar, -A.Z, -B.Z, -C.Z)
            Next
            Return New VolumeSurfaceProperties(Cut, Fill, CutFactor, FillFactor)
        End Function

        ''' <summary>The volume of max(z, 0) over a triangle of area Ar with linear z.</summary>
        Private Shared Function PositivePart(ByVal Ar As Double, ByVal Za As Double, ByVal Zb As Double, ByVal Zc As Double) As Double
            Dim Z As Double() = {Za, Zb, Zc}
            Array.Sort(Z)
            If Z(0) >= 0 Then Return Ar * (Z(0) + Z(1) + Z(2)) / 3
            If Z(2) <= 0 Then Return 0
            If Z(1) <= 0 Then
                ' One corner above: a small triangle with that corner.
                Dim F1 As Double = Z(2) / (Z(2) - Z(0)), F2 As Double = Z(2) / (Z(2) - Z(1))
                Return Ar * F1 * F2 * Z(2) / 3
            End If
            ' One corner below: the whole less the part below zero.
            Dim G1 As Double = -Z(0) / (Z(1) - Z(0)), G2 As Double = -Z(0) / (Z(2) - Z(0))
            Return Ar * (Z(0) + Z(1) + Z(2)) / 3 + Ar * G1 * G2 * -Z(0) / 3
        End Function
    End Class

    <Autodesk.AutoCAD.Runtime.DxfName("AECC_GRIDVOLUME_SURFACE")>
    Public Class GridVolumeSurface
        Inherits Surface
        ''' <summary>
        ''' This stub has only a hidden constructor, so it can neither create a grid volume surface
        ''' nor report its volumes. Civil 3D's GridVolumeSurface has a Create method and returns
        ''' volume properties.
        ''' </summary>
        Friend Sub New()
        End Sub
    End Class

    Public Class VolumeSurfaceProperties
        Public ReadOnly Property UnadjustedCutVolume As Double
        Public ReadOnly Property UnadjustedFillVolume As Double
        Public ReadOnly Property UnadjustedNetVolume As Double
        Public ReadOnly Property AdjustedCutVolume As Double
        Public ReadOnly Property AdjustedFillVolume As Double
        Public ReadOnly Property AdjustedNetVolume As Double
        Friend Sub New(ByVal Cut As Double, ByVal Fill As Double, ByVal CutFactor As Double, ByVal FillFactor As Double)
            UnadjustedCutVolume = Cut : UnadjustedFillVolume = Fill : UnadjustedNetVolume = Fill - Cut
            AdjustedCutVolume = Cut * CutFactor : AdjustedFillVolume = Fill * FillFactor : AdjustedNetVolume = AdjustedFillVolume - AdjustedCutVolume
        End Sub
    End Class

End Namespace
