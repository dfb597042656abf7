Imports System.Math
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' This module has function that extend the mesh class
''' </summary>
''' <remarks>PolyFaceMesh, PolygonMesh.</remarks>
Public Module SupExtMesh

    ''' <summary>
    ''' Defines a structure to hold and Integer pair
    ''' </summary>
    ''' <remarks></remarks>
    Private Structure IntPair
        Dim RowVal As Integer
        Dim ColVal As Integer
    End Structure

    ''' <summary>
    ''' Deconstruct a polyfacemesh object into a List of Triangles.
    ''' </summary>
    ''' <param name="MesObj">The Mesh.</param>
    ''' <returns>Triangle List.</returns>
    ''' <remarks>
    ''' PolyFaceMesh - now handles triangles and quadrilaterals.
    ''' FaceRecord - now handles triangles and quadrilaterals.
    ''' Z is invariant.
    ''' </remarks>
    <Runtime.CompilerServices.Extension()> _
    Public Function Triangles(ByVal MesObj As PolyFaceMesh) As List(Of Triangle)
        Dim ResCol As New List(Of Triangle)

        'This collection holds the vertices
        Dim FacCol As New Point3dCollection
        ' Vertex records come before face records in iteration, so every face index refers to a
        ' position already in FacCol.
        For Each ObjOid As ObjectId In MesObj
            Dim ChkEnt As DBObject = ObjOid.GetObject(OpenMode.ForRead)
            If TypeOf ChkEnt Is PolyFaceMeshVertex Then
                Dim ChkFac As PolyFaceMeshVertex = DirectCast(ChkEnt, PolyFaceMeshVertex)
                FacCol.Add(ChkFac.Position)
            ElseIf TypeOf ChkEnt Is FaceRecord Then
                'This collection holds the face vertices.
                Dim VerCol As New Point3dCollection
                Dim ChkFac As FaceRecord = DirectCast(ChkEnt, FaceRecord)
                For Idx As Short = 0 To 3
                    Dim IndVer As Short = ChkFac.GetVertexAt(Idx)
                    ' Face indices are one based. Zero marks an unused corner and a negative value
                    ' marks an invisible edge, so Abs minus one gives the list position.
                    If Not IndVer = 0 Then
                        VerCol.Add(FacCol(Abs(IndVer) - 1))
                    End If

                Next
                ' Faces with fewer than three used corners are skipped. A quad 0,1,2,3 is split
                ' along the diagonal from corner 0 to corner 2.
                If VerCol.Count = 3 Then
                    ResCol.Add(New Triangle(VerCol(0), VerCol(1), VerCol(2), 0))
                ElseIf VerCol.Count = 4 Then
                    ResCol.Add(New Triangle(VerCol(0), VerCol(1), VerCol(2), 0))
                    ResCol.Add(New Triangle(VerCol(0), VerCol(2), VerCol(3), 0))
                End If
            End If
        Next
        Return ResCol
    End Function

    ''' <summary>
    ''' Deconstruct a polygonmesh object into a List of Triangles.
    ''' </summary>
    ''' <param name="MesObj">The Mesh.</param>
    ''' <returns>Triangle List.</returns>
    ''' <remarks>Only simple meshes are handled.</remarks>
    <Runtime.CompilerServices.Extension()> _
    Public Function Triangles(ByVal MesObj As PolygonMesh) As List(Of Triangle)
        Dim ResCol As New List(Of Triangle)
        Dim MesLst As New List(Of Point3d)

        ' Only simple meshes are read; other mesh types return an empty list.
        If MesObj.PolyMeshType = PolyMeshType.SimpleMesh Then
            For Each ObjOid As ObjectId In MesObj
                Dim ChkEnt As Entity = DirectCast(ObjOid.GetObject(OpenMode.ForRead), Entity)
                If TypeOf ChkEnt Is PolygonMeshVertex Then
                    Dim CurVer As PolygonMeshVertex = DirectCast(ChkEnt, PolygonMeshVertex)
                    MesLst.Add(CurVer.Position)
                End If
            Next
            Dim Cnt As Integer = 0                  'Index of the Current Element, when advanced by Row Width.
            Dim RowWdt As Integer = MesObj.NSize    'Width of Each Column.
            Dim RowCnt As Integer = MesObj.MSize    'Count of Rows. Optional*
            Dim ColCnt As Integer = MesObj.NSize    'Count of Columns. Optional*

            'Data Check
            If MesLst.Count = ColCnt * RowCnt Then
                ' Vertices are read row by row with NSize per row, and a count other than MSize
                ' times NSize returns an empty list. Each cell gives two triangles, so a 3 by 4
                ' mesh has 2 x 3 cells and 12 triangles.
                For RowIdx As Integer = 0 To RowCnt - 2                 'Outer Loop (Advances each Row)
                    For ColIdx As Integer = 0 To ColCnt - 2             'Inner Loop (For Each Column Record)
                        Dim TriOne As New Triangle
                        ' Cnt is the index where the row starts, and adding RowWdt reaches the
                        ' same column in the next row.
                        TriOne.PointA = MesLst(Cnt + ColIdx + 1)
                        TriOne.PointB = MesLst(Cnt + ColIdx + 0)
                        TriOne.PointC = MesLst(Cnt + ColIdx + 0 + RowWdt)
                        ResCol.Add(TriOne)                              'Create and Add the Upper Triangle to the List.
                        Dim TriTwo As New Triangle
                        TriTwo.PointA = MesLst(Cnt + ColIdx + 1)
                        TriTwo.PointB = MesLst(Cnt + ColIdx + 0 + RowWdt)
                        TriTwo.PointC = MesLst(Cnt + ColIdx + 1 + RowWdt)
                        ResCol.Add(TriTwo)                              'Create and Add the Lower Triangle to the List.
                    Next
                    Cnt += RowWdt
                Next
            End If
        End If
        Return ResCol
    End Function

    ''' <summary>
    ''' Applies a flatten to a mesh and optionally an elevation.
    ''' </summary>
    ''' <param name="MesObj">The Mesh.</param>
    ''' <param name="PntLst">The List of Points.</param>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension()> _
    Public Sub ApplyOrtho(ByVal MesObj As SubDMesh, ByVal PntLst As List(Of Point3d))
        Dim MinMax As Extents3d = PntLst.Extents
        Dim TmpLst As New List(Of Point3d)(PntLst.ToArray)  'Data is a single continuous grid.
        Dim BasVec As Vector3d = MinMax.MinPoint.GetVectorTo(New Point3d(0, 0, 0))
        ' The copy is flattened, rounded to two places and moved so its lowest corner sits at the
        ' origin. Only the index list is built from it, while the mesh keeps the original points.
        ' Order is unchanged, so the indices still match PntLst.
        TmpLst = TmpLst.Flattened(0).Rounded(2).Moved(BasVec)

        Dim SubInd As New Int32Collection(MeshIndex(TmpLst).ToArray)
        MesObj.SetSubDMesh(PntLst.ToCollection, SubInd, 0)
    End Sub

    ''' <summary>
    ''' Grab the vertexes and move them into the defined elevation
    ''' </summary>
    ''' <param name="MesObj">The Mesh.</param>
    ''' <param name="NewElv">The new Elevation.</param>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension()> _
    Public Sub Flatten(ByVal MesObj As SubDMesh, ByVal NewElv As Double)
        Dim VerInd As Int32Collection = MesObj.FaceArray
        Dim VerLst As List(Of Point3d) = MesObj.Vertices.ToList3D 'Data is a single continuous grid.

        'Flatten the Point List.
        VerLst = VerLst.Flattened(NewElv)
        ' The face array is reused as it stands, since flattening keeps the vertex order and
        ' count.
        MesObj.SetSubDMesh(VerLst.ToCollection, VerInd, 0)
    End Sub

    ''' <summary>
    ''' Converts a SubDMesh to a List of Faces
    ''' </summary>
    ''' <param name="MesObj">The Mesh object</param>
    ''' <returns>List of Faces</returns>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension()> _
    Public Function ToFaces(ByVal MesObj As SubDMesh) As List(Of Face)
        Dim ResCol As New List(Of Face)
        Dim VerCol As Point3dCollection = MesObj.Vertices
        Dim CntLst As Int32Collection = MesObj.FaceArray

        Dim ColLop As Boolean = True
        Dim ColInd As Integer
        Dim CntInd As Integer = 0
        Dim NewFac As Face

        ' FaceArray holds each face as its corner count followed by that many vertex indices. For
        ' example, 3,0,1,2,4,2,1,3,5 is a triangle then a quad, and CntInd jumps by the count plus
        ' one.
        Do Until CntInd >= CntLst.Count
            'Add the Face
            NewFac = New Face()
            NewFac.SetPropertiesFrom(MesObj)
            ' Face colours are read by face index until the first read throws. After that, every
            ' later face keeps only the properties copied from the mesh.
            If ColLop Then
                Try
                    NewFac.Color = MesObj.GetSubentColor(New SubentityId(SubentityType.Face, New IntPtr(ColInd)))
                    ColInd += 1
                Catch ex As Exception
                    ColLop = False
                End Try
            End If

            Dim IdxMod As Integer = CntLst(CntInd)
            If IdxMod = 3 Then

                NewFac.SetVertexAt(0, VerCol(CntLst(CntInd + 1)))
                NewFac.SetVertexAt(1, VerCol(CntLst(CntInd + 2)))
                NewFac.SetVertexAt(2, VerCol(CntLst(CntInd + 3)))
                ' A Face always has four corners, so a triangle repeats its first vertex as the
                ' fourth.
                NewFac.SetVertexAt(3, VerCol(CntLst(CntInd + 1)))
            ElseIf IdxMod = 4 Then
                NewFac.SetVertexAt(0, VerCol(CntLst(CntInd + 1)))
                NewFac.SetVertexAt(1, VerCol(CntLst(CntInd + 2)))
                NewFac.SetVertexAt(2, VerCol(CntLst(CntInd + 3)))
                NewFac.SetVertexAt(3, VerCol(CntLst(CntInd + 4)))
            End If
            CntInd += IdxMod + 1

            ResCol.Add(NewFac)
        Loop

        Return ResCol
    End Function

    ''' <summary>
    ''' Convert SubDMesh object into a List of Triangles.
    ''' </summary>
    ''' <param name="MesObj">The Mesh Object.</param>
    ''' <returns>Triangle List.</returns>
    ''' <remarks>
    ''' Obviously will only make triangles out of SubDFaces with three or four edges.
    ''' Faces containing 5 or more will fail silently.
    ''' </remarks>
    <Runtime.CompilerServices.Extension()> _
    Public Function Triangles(ByVal MesObj As SubDMesh) As List(Of Triangle)
        Dim ResCol As New List(Of Triangle)
        Dim VerCol As Point3dCollection = MesObj.Vertices
        Dim CntLst As Int32Collection = MesObj.FaceArray

        Dim CntInd As Integer = 0
        Do Until CntInd >= CntLst.Count
            Dim IdxMod As Integer = CntLst(CntInd)
            If IdxMod = 3 Then
                ResCol.Add(New Triangle(VerCol(CntLst(CntInd + 1)), VerCol(CntLst(CntInd + 2)), VerCol(CntLst(CntInd + 3)), 0))
            ElseIf IdxMod = 4 Then
                ' A quad a,b,c,d is split into a,b,c and a,c,d.
                ResCol.Add(New Triangle(VerCol(CntLst(CntInd + 1)), VerCol(CntLst(CntInd + 2)), VerCol(CntLst(CntInd + 3)), 0))
                ResCol.Add(New Triangle(VerCol(CntLst(CntInd + 1)), VerCol(CntLst(CntInd + 3)), VerCol(CntLst(CntInd + 4)), 0))
            End If
            CntInd += IdxMod + 1
        Loop
        Return ResCol
    End Function

    ''' <summary>
    ''' Return the Index List of a Triangle Mesh.
    ''' </summary>
    ''' <param name="WrkLst">The List of Points.</param>
    ''' <returns>List of Integer.</returns>
    ''' <remarks>A mesh operates by using a list of coordinates and an index list. 
    ''' Each row of three integers represents the three vertices of one triangle, referencing the associated coordinate regardless of whether x and y are somewhat integer.
    ''' Any non existent triangles will stop gathering and should form triangular islands.
    '''</remarks>
    <Runtime.CompilerServices.Extension()> _
    Public Function MeshIndex(ByVal WrkLst As List(Of Point3d)) As List(Of Integer)

        'Initialize
        Dim WrkExt As Extents3d = WrkLst.Extents
        ' Moving the flattened points so the minimum corner sits at the origin lets the first row
        ' and column be found by zero coordinates.
        Dim BasVec As Vector3d = WrkExt.MinPoint.GetVectorTo(New Point3d(0, 0, 0))
        WrkLst = WrkLst.Flattened(0).Moved(BasVec)
        WrkExt = WrkLst.Extents
        Dim ResLst As New List(Of Integer)

        '------We Get the Column and Row Counts
        Dim NumRow As Integer = 0               'So first we count the number of columns with an X Value of Zero.
        Dim NumCol As Integer = 0               'Not really correct as rows will hava a Y Value of Zero.
        For Each IdxPnt As Point3d In WrkLst
            ' Points in the first column (X of 0) count the rows, and points in the first row (Y
            ' of 0) count the columns. At least two of each are needed, because the cell sizes
            ' below divide by the count minus one.
            If DotNetSupp.GenDouble.ToInteger(IdxPnt.X).Equals(0) Then NumRow += 1
            If DotNetSupp.GenDouble.ToInteger(IdxPnt.Y).Equals(0) Then NumCol += 1
        Next

        '------We build a table of Height and Width running left to right and bottom to top.
        Dim RowHgt As Double = WrkExt.Height / (NumRow - 1) 'One is subtracted because we need the vertex count.
        Dim ColWdt As Double = WrkExt.Width / (NumCol - 1)
        Dim IntOne As IntPair
        Dim IntAll As New List(Of IntPair)
        For Each IdxPnt As Point3d In WrkLst
            IntOne.ColVal = CInt(IdxPnt.X / ColWdt)
            IntOne.RowVal = CInt(IdxPnt.Y / RowHgt)
            IntAll.Add(IntOne)
        Next
        Dim IdxOne As Integer = 0
        Dim IdxTwo As Integer = 1
        For LstLop As Integer = 0 To NumRow - 2
            Dim IdxRTO As Integer = 0
            Dim IdxRTT As Integer = 1
            For ColLop As Integer = 0 To NumCol - 2
                Dim IdTLOne As Integer = -1
                Dim IdTRTwo As Integer = -1
                Dim IdBLThr As Integer = -1
                Dim IdBRFou As Integer = -1
                ' Every cell scans all points, so the cost grows with cells times points. If two
                ' points share a grid slot, the later one is used.
                For IdTabLop As Integer = 0 To IntAll.Count - 1
                    Dim IdxIntPair As IntPair = IntAll(IdTabLop)
                    If IdxIntPair.ColVal = IdxRTO AndAlso IdxIntPair.RowVal = IdxOne Then
                        IdTLOne = IdTabLop
                    ElseIf IdxIntPair.ColVal = IdxRTT AndAlso IdxIntPair.RowVal = IdxOne Then
                        IdTRTwo = IdTabLop

                    ElseIf IdxIntPair.ColVal = IdxRTO AndAlso IdxIntPair.RowVal = IdxTwo Then
                        IdBLThr = IdTabLop
                    ElseIf IdxIntPair.ColVal = IdxRTT AndAlso IdxIntPair.RowVal = IdxTwo Then
                        IdBRFou = IdTabLop
                    End If
                Next
                'In a mesh we use the order of 1,2,4,3 
                If IdTLOne > -1 AndAlso IdTRTwo > -1 AndAlso IdBLThr > -1 AndAlso IdBRFou > -1 Then
                    ' A cell is written only when all four corners exist, so gaps in the grid
                    ' leave holes. Each quad is the count 4 followed by row r col c, row r col
                    ' c+1, row r+1 col c+1, row r+1 col c, which walks around its edge.
                    ResLst.Add(4)
                    ResLst.Add(IdTLOne)
                    ResLst.Add(IdTRTwo)
                    ResLst.Add(IdBRFou)
                    ResLst.Add(IdBLThr)
                End If
                IdxRTO += 1
                IdxRTT += 1
            Next
            IdxTwo += 1
            IdxOne += 1
        Next

        Return ResLst

    End Function

End Module
