Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports DotNetSupp
'''<summary>
''' Module for managing the I/O operations for Common Surface Files
''' </summary>
Public Module ComSurFileIO
    ''' <summary>
    ''' Triangles across the three edges of one triangle, as indexes into the triangle array, or -1
    ''' where the edge lies on the boundary. Id1 faces edge Id1-Id2, Id2 faces Id2-Id3 and Id3 faces
    ''' Id3-Id1.
    ''' </summary>
    Public Structure TinNeighbor
        Public Id1 As Integer
        Public Id2 As Integer
        Public Id3 As Integer
    End Structure


    ''' <summary>
    ''' Turns each grid cell into a four-sided face. Row 0 lies at NorMin and rows step north by
    ''' CelHgt; columns start at EasMin and step east by CelWid.
    ''' </summary>
    Public Function ReadFaces(FilNam As String) As List(Of Face)
        Dim FacLst As New List(Of Face)
        Dim GrdHed As New GridSupport.GridHeader
        Dim AryArr(,) As Double = Nothing

        '*** Note: There are no facets for a grid that is imported from a file.  Positively square
        '          grids created from surveys, however, generally do have facets.
        Dim RetVal As Boolean = ReadGridFile(FilNam, GrdHed, AryArr)
        Dim NorLoc As Double = GrdHed.NorMin
        ' Loops stop one short of the last row and column because each cell also reads the next
        ' row and column; a 3 by 4 grid gives at most 2 by 3 = 6 faces.
        For RowIdx As Integer = 0 To GrdHed.NumRow - 2
            Dim EasLoc As Double = GrdHed.EasMin
            For ColIdx As Integer = 0 To GrdHed.NumCol - 2
                ' A cell becomes a face only when all four corners differ from the null value; one
                ' null corner drops the whole cell.
                If AryArr(RowIdx, ColIdx) <> GrdHed.NulVal Then
                    If AryArr(RowIdx + 1, ColIdx) <> GrdHed.NulVal Then
                        If AryArr(RowIdx + 1, ColIdx + 1) <> GrdHed.NulVal Then
                            If AryArr(RowIdx, ColIdx + 1) <> GrdHed.NulVal Then
                                ' Corners go south-west, north-west, north-east, south-east.
                                Dim CelPt1 As New Point3d(EasLoc, NorLoc, AryArr(RowIdx, ColIdx))
                                Dim CelPt2 As New Point3d(EasLoc, NorLoc + GrdHed.CelHgt, AryArr(RowIdx + 1, ColIdx))
                                Dim CelPt3 As New Point3d(EasLoc + GrdHed.CelWid, NorLoc + GrdHed.CelHgt, AryArr(RowIdx + 1, ColIdx + 1))
                                Dim CelPt4 As New Point3d(EasLoc + GrdHed.CelWid, NorLoc, AryArr(RowIdx, ColIdx + 1))
                                FacLst.Add(New Face(CelPt1, CelPt2, CelPt3, CelPt4, True, True, True, True))
                            End If
                        End If
                    End If
                End If
                ' Advances even for dropped cells so later cells keep their true position.
                EasLoc += GrdHed.CelWid
            Next ColIdx
            NorLoc += GrdHed.CelHgt
        Next RowIdx
        Return FacLst
    End Function

    ''' <summary>
    ''' Vertex ids in each triangle are zero-based indexes into the point array read from the same
    ''' file.
    ''' </summary>
    Public Function ReadTriangles(FilNam As String) As List(Of Triangle)
        ' Stays empty when the TIN file cannot be read.
        Dim RetLst As New List(Of Triangle)
        Dim TnfHed As New TinSupport.OldHeader
        Dim TnfPts(0) As Point3d
        Dim TnfTri(0) As TinSupport.TinTriangle
        Dim TnfEdg(0) As TinSupport.TinEdge

        '*** Read the TIN File
        If ReadTinFile(FilNam, TnfHed, TnfEdg, TnfTri, TnfPts) Then

            '*** Assign Triangles
            Dim TriVrt1 As Point3d
            Dim TriVrt2 As Point3d
            Dim TriVrt3 As Point3d
            For TriIdx As Integer = 0 To TnfHed.NumTri - 1
                TriVrt1 = TnfPts(TnfTri(TriIdx).Id1)
                TriVrt2 = TnfPts(TnfTri(TriIdx).Id2)
                TriVrt3 = TnfPts(TnfTri(TriIdx).Id3)

                Call RetLst.Add(New Triangle(TriVrt1, TriVrt2, TriVrt3, 0))
            Next
        End If

        'Return the triangles
        Return RetLst
    End Function

    '''<summary>
    ''' Function to create the surface file import format dialogs
    '''</summary>
    '''<returns>List of strings containing the dialog formats</returns>
    Public Function SurImpFmtList() As List(Of String)
        Dim RetLst As New List(Of String)
        ' Grid and TIN filters are merged and sorted together, so the two kinds appear mixed by
        ' name.
        RetLst.AddRange(GridSupport.GrdImportFilters().ToArray)
        RetLst.AddRange(TinSupport.TinImportFilters().ToArray)
        RetLst.Sort()
        Return RetLst
    End Function
    '''<summary>
    ''' Function to return the surface file import format description for given file extension
    '''</summary>
    '''<param name="FilExt">File extension to find</param>
    '''<returns>String containing the description</returns>
    Public Function SurImpFmtDesc(ByVal FilExt As String) As String
        ' Stays "" when no filter mentions the extension.
        Dim RetStr As String = ""

        'Find the extension and return the description
        For Each StrVal As String In SurImpFmtList()
            ' Case-insensitive substring test, so the first filter in sorted order that contains
            ' the text wins.
            If StrVal.ToUpper.Contains(FilExt.ToUpper) Then
                ' The description is the text before "(" less the character just ahead of it;
                ' "Grid File (*.grd)" gives position 11 and so "Grid File".
                Dim LftPos As Int16 = InStr(StrVal, "(")
                RetStr = Mid(StrVal, 1, LftPos - 2).Trim
                Exit For
            End If
        Next
        Return RetStr
    End Function

    ''' <summary>
    ''' On success copies the header and elevations out and returns True; HdrOnl is passed on to the
    ''' import. On failure returns False and leaves both ByRef arguments unchanged.
    ''' </summary>
    Public Function ReadGridFile(ByVal FilNam As String, ByRef GrdHed As GridSupport.GridHeader, _
                                 ByRef GrdArr(,) As Double, Optional ByVal HdrOnl As Boolean = False) As Boolean
        Dim RetVal As Boolean = False

        Dim GrdFil As New TorneTix.GridFile
        Call GrdFil.Import(FilNam, HdrOnl)

        '*** Get the Data
        If GrdFil.IsValid Then
            '*** Assign the Header Data
            GrdHed.CelHgt = GrdFil.CellHeight
            GrdHed.CelWid = GrdFil.CellWidth
            GrdHed.CreNam = GrdFil.Creator
            GrdHed.DatTim = GrdFil.DateTime
            GrdHed.DesStr = GrdFil.Description
            ' Extents map X to easting, Y to northing and Z to elevation.
            GrdHed.EasMin = GrdFil.Extents.MinPoint.X
            GrdHed.EasMax = GrdFil.Extents.MaxPoint.X
            GrdHed.ElvMin = GrdFil.Extents.MinPoint.Z
            GrdHed.ElvMax = GrdFil.Extents.MaxPoint.Z
            GrdHed.NorMin = GrdFil.Extents.MinPoint.Y
            GrdHed.NorMax = GrdFil.Extents.MaxPoint.Y
            GrdHed.NulVal = GrdFil.NullValue
            GrdHed.NumCol = GrdFil.ColumnCount
            GrdHed.NumRow = GrdFil.RowCount
            ' The project code is text in the file and an integer in the header.
            GrdHed.PrjCod = GenStrings.ToInteger(GrdFil.ProjectCode)
            GrdHed.Rotate = GrdFil.Rotation

            '*** Assign the Array Data
            GrdArr = GrdFil.Elevations

            '*** File Version Information
            GrdHed.HdrVer = 0
            GrdHed.HdrStr = ""

            RetVal = True
        End If

        'Release the grid file class to free up the memory
        GrdFil = Nothing

        Return RetVal
    End Function

    ''' <summary>
    ''' On failure writes a message to the editor and returns False, leaving the ByRef arguments as
    ''' they were.
    ''' </summary>
    Public Function ReadTinFile(ByVal FilNam As String, ByRef TinHed As TinSupport.OldHeader, _
                                ByRef TinEdg As TinSupport.TinEdge(), ByRef TinTri As TinSupport.TinTriangle(), _
                                ByRef TinPts As Point3d(), Optional ByVal HdrOnl As Boolean = False) As Boolean

        '*** Announce the time
        Dim BegTim As DateTime = Now

        '*** Create the new TIN Model File
        Dim TinFil As New TorneTix.TinFile

        '*** Read in the points, triangles and attributes
        Call TinFil.Import(FilNam, False)

        '*** If the file read process was successful then return the data back to the calling procedure
        If TinFil.IsValid Then
            '*** Assign the Points, Extents, Edges, and Triangles
            TinPts = TinFil.Points.ToArray
            TinEdg = TinFil.Edges.ToArray
            TinTri = TinFil.Triangles.ToArray

            '*** Assign the Header Data
            TinHed.CreNam = TinFil.Creator
            TinHed.PrjCod = GenStrings.ToInteger(TinFil.ProjectCode)
            TinHed.DesStr = TinFil.Description
            TinHed.EasMin = TinFil.Extents.MinPoint.X
            TinHed.EasMax = TinFil.Extents.MaxPoint.X
            TinHed.ElvMin = TinFil.Extents.MinPoint.Z
            TinHed.ElvMax = TinFil.Extents.MaxPoint.Z
            TinHed.NorMin = TinFil.Extents.MinPoint.Y
            TinHed.NorMax = TinFil.Extents.MaxPoint.Y
            TinHed.DatTim = TinFil.DateTime
            ' Counts come from the arrays actually read.
            TinHed.NumPts = TinPts.Length
            TinHed.NumEdg = TinEdg.Length
            TinHed.NumTri = TinTri.Length
            TinHed.HdrStr = ""
            TinHed.HdrVer = 0

            Return True
        Else
            EchoString(ActEdt(), "DS> Error Occurred Reading TIN File !!!", True)
            ' Lets the message show before control returns.
            Call GenSystem.DoEvents()
            Return False
        End If
    End Function

    ''' <summary>
    ''' Copies the header fields one for one onto a grid file and exports it with FilOpt.
    ''' </summary>
    Public Function WriteGridFile(ByVal FilNam As String, ByVal FilOpt As Integer, _
                                  ByVal GrdHed As GridSupport.GridHeader, ByVal GrdArr(,) As Double) As Boolean
        '*** Create and Assign the Grid
        Dim GrdFil As New TorneTix.GridFile

        '*** Assign the Header Information
        GrdFil.CellHeight = GrdHed.CelHgt
        GrdFil.CellWidth = GrdHed.CelWid
        GrdFil.Creator = GrdHed.CreNam
        GrdFil.DateTime = GrdHed.DatTim
        GrdFil.Description = GrdHed.DesStr
        ' Extents are rebuilt from the separate minimum and maximum fields.
        GrdFil.MinPoint = New Point3d(GrdHed.EasMin, GrdHed.NorMin, GrdHed.ElvMin)
        GrdFil.MaxPoint = New Point3d(GrdHed.EasMax, GrdHed.NorMax, GrdHed.ElvMax)
        GrdFil.NullValue = GrdHed.NulVal
        GrdFil.ColumnCount = GrdHed.NumCol
        GrdFil.RowCount = GrdHed.NumRow
        ' Turned back into text to match the file's project code.
        GrdFil.ProjectCode = GrdHed.PrjCod.ToString
        GrdFil.Rotation = GrdHed.Rotate

        '*** Assign the Grid Array
        GrdFil.Elevations = GrdArr

        '*** Export the Grid File
        Dim RetVal As Boolean = GrdFil.Export(FilNam, FilOpt)
        GrdFil = Nothing
        Return RetVal
    End Function

    ''' <summary>
    ''' TinHed is ByRef, so the empty description set below is seen by the caller. Edges may be
    ''' Nothing; then none are assigned. Returns the result of Export.
    ''' </summary>
    Public Function WriteTinFile(ByVal FilNam As String, ByVal FilOpt As Integer, _
                                 ByRef TinHed As TinSupport.OldHeader, ByRef TinEdg As TinSupport.TinEdge(), _
                                 ByRef TinTri As TinSupport.TinTriangle(), ByRef TinPts() As Point3d, _
                                 Optional ByVal ProgBar As Object = Nothing) As Boolean

        '*** Announce the time
        Dim BegTim As DateTime = Now

        '*** Check for no description
        If Not GenStrings.IsValid(TinHed.DesStr) Then TinHed.DesStr = ""

        '*** Print out the stats information
        EchoString(ActEdt(), "DS> Writing Triangulation File ... ", False)
        ' Lets the message appear before the export starts.
        Call GenSystem.DoEvents()

        '*** Create the new file so we can write it out
        Dim TinFil As New TorneTix.TinFile

        '*** Assign the Extents
        Dim TinMin As Point3d = New Point3d(TinHed.EasMin, TinHed.NorMin, TinHed.ElvMin)
        Dim TinMax As Point3d = New Point3d(TinHed.EasMax, TinHed.NorMax, TinHed.ElvMax)
        TinFil.Extents = New Extents3d(TinMin, TinMax)

        '*** Assign the Header Information
        ' A header without a project code (0) or date keeps the file's own: no code, the time of writing.
        TinFil.Creator = TinHed.CreNam
        TinFil.Description = TinHed.DesStr
        If TinHed.PrjCod <> 0 Then TinFil.ProjectCode = TinHed.PrjCod.ToString
        If TinHed.DatTim <> Date.MinValue Then TinFil.DateTime = TinHed.DatTim

        '*** Assign the Points, Edges, and Triangles
        TinFil.Points = New List(Of Point3d)(TinPts)
        TinFil.Triangles = New List(Of TinSupport.TinTriangle)(TinTri)
        If TinEdg IsNot Nothing Then TinFil.Edges = New List(Of TinSupport.TinEdge)(TinEdg)

        '*** Export the file
        If TinFil.Export(FilNam, FilOpt) Then
            ' Elapsed time is written as, for example, "1.250 Seconds".
            EchoString(ActEdt(), "DS> Writing Triangulation File ... " & _
                       Now.Subtract(BegTim).TotalSeconds.ToString("0.000 Seconds"), True)
            Call GenSystem.DoEvents()
            Return True
        Else
            EchoString(ActEdt(), "DS> Writing Triangulation File ... Error Occurred!", True)
            Call GenSystem.DoEvents()
            Return False
        End If
    End Function

    ''' <summary>
    ''' Rebuilds the unique edge list from the triangles and flags each edge shared by two or more
    ''' triangles as internal. PrcEdg and PrcHed.NumEdg are replaced; PrcTri is only read.
    ''' </summary>
    Public Sub TinEdgeSet(ByRef PrcHed As TinSupport.OldHeader, ByRef PrcEdg As TinSupport.TinEdge(), _
                              ByRef PrcTri As TinSupport.TinTriangle())

        Dim NewEdg As New TinSupport.TinEdge With {.Int = True}
        Dim EdgLst As New List(Of TinSupport.TinEdge)

        '*** Generate a list of triangle edges
        Dim EdgBeg1, EdgBeg2, EdgBeg3, EdgEnd1, EdgEnd2, EdgEnd3 As Integer
        For Each TinTriVal As TinSupport.TinTriangle In PrcTri
            EdgBeg1 = TinTriVal.Id1
            EdgEnd1 = TinTriVal.Id2
            ' Each edge is stored with the smaller id first so the same edge taken from two
            ' triangles compares equal.
            If EdgBeg1 > EdgEnd1 Then SwapWith(EdgBeg1, EdgEnd1)
            EdgBeg2 = TinTriVal.Id2
            EdgEnd2 = TinTriVal.Id3
            If EdgBeg2 > EdgEnd2 Then SwapWith(EdgBeg2, EdgEnd2)
            EdgBeg3 = TinTriVal.Id3
            EdgEnd3 = TinTriVal.Id1
            If EdgBeg3 > EdgEnd3 Then SwapWith(EdgBeg3, EdgEnd3)

            '*** Add this to the table
            NewEdg.Id1 = EdgBeg1
            NewEdg.Id2 = EdgEnd1
            EdgLst.Add(NewEdg)

            '*** Add in the second edge
            NewEdg.Id1 = EdgBeg2
            NewEdg.Id2 = EdgEnd2
            EdgLst.Add(NewEdg)

            '*** Add in the third edge
            NewEdg.Id1 = EdgBeg3
            NewEdg.Id2 = EdgEnd3
            EdgLst.Add(NewEdg)
        Next

        '*** Sort the list in ascending order
        EdgLst.Sort(AddressOf TinEdgeComp)

        '*** Loop thru this, checking for duplicates
        '--- NOTE: Duplicate edges are assigned internal edge property true ---
        NewEdg.Id1 = Int32.MaxValue
        NewEdg.Id2 = Int32.MaxValue
        EdgLst.Add(NewEdg)

        '*** Now traverse the edge list; checking for duplicates (Type 1)
        Dim UniLst As New List(Of TinSupport.TinEdge)
        Dim DupCnt As Int16 = 0
        Dim ChkId1 As Integer = EdgLst.Item(0).Id1
        Dim ChkId2 As Integer = EdgLst.Item(0).Id2
        Dim UniEdg As New TinSupport.TinEdge
        ' DupCnt counts copies of the current edge; the first pass matches the starting check ids
        ' and sets it to 1. An edge seen twice is shared by two triangles and marked internal;
        ' seen once, it lies on the boundary.
        For Each NewEdg In EdgLst
            If NewEdg.Id1 = ChkId1 And NewEdg.Id2 = ChkId2 Then
                DupCnt += 1
            Else
                UniEdg.Id1 = ChkId1
                UniEdg.Id2 = ChkId2
                UniEdg.Int = IIf(DupCnt > 1, True, False)
                UniLst.Add(UniEdg)
                ChkId1 = NewEdg.Id1
                ChkId2 = NewEdg.Id2
                DupCnt = 1
            End If
        Next

        '*** Reset the output values
        PrcEdg = UniLst.ToArray
        PrcHed.NumEdg = UniLst.Count
    End Sub

    '''<summary>
    ''' Return -1 if EdgOne Id1 is less than EdgTwo Id1
    ''' Return 1 if EdgOne Id1 is greater than EdgTwo Id1
    ''' If Id1s are equal then...
    '''   Return -1 if EdgOne Id2 less than EdgTwo Id2
    '''   Return 1 if EdgOne Id2 greater than EdgTwo Id2
    '''   Return 0 if Id1s and Id2s are equal
    '''</summary>
    '''<param name="EdgOne">Edge One to check</param>
    '''<param name="EdgTwo">Edge Two to check against</param>
    '''<returns>Integer value for less than (-1), greater than (1) or same as (0)</returns>
    Private Function TinEdgeComp(ByVal EdgOne As TinSupport.TinEdge, ByVal EdgTwo As TinSupport.TinEdge) As Integer
        ' Orders by Id1, then by Id2, as the duplicate scan needs.
        If EdgOne.Id1 < EdgTwo.Id1 Then Return -1
        If EdgOne.Id1 > EdgTwo.Id1 Then Return 1
        If EdgOne.Id2 < EdgTwo.Id2 Then Return -1
        If EdgOne.Id2 > EdgTwo.Id2 Then Return 1
        Return 0
    End Function

    ''' <summary>
    ''' Returns one entry per triangle, in triangle order. Each edge is searched across all other
    ''' triangles, so the time grows with the square of the triangle count.
    ''' </summary>
    Public Function TinGetNeighbors(ByVal TinTri As TinSupport.TinTriangle()) As List(Of TinNeighbor)
        Dim RetLst As New List(Of TinNeighbor)
        For IterFrs As Integer = 0 To TinTri.Length - 1
            Dim Neighbor As New TinNeighbor
            '*** Connectivity for triangle first
            Dim FrsTri As TinSupport.TinTriangle = TinTri(IterFrs)
            Dim FrsId1 As Integer = FrsTri.Id1
            Dim FrsId2 As Integer = FrsTri.Id2
            ' Edges are normalized smaller id first, as TinGetNeighbor expects.
            If FrsId1 > FrsId2 Then SwapWith(FrsId1, FrsId2)
            Dim FrsId3 As Integer = FrsTri.Id2
            Dim FrsId4 As Integer = FrsTri.Id3
            If FrsId3 > FrsId4 Then SwapWith(FrsId3, FrsId4)
            Dim FrsId5 As Integer = FrsTri.Id3
            Dim FrsId6 As Integer = FrsTri.Id1
            If FrsId5 > FrsId6 Then SwapWith(FrsId5, FrsId6)

            '*** Check for the two forward triangles
            Neighbor.Id1 = TinGetNeighbor(TinTri, IterFrs, FrsId1, FrsId2)
            Neighbor.Id2 = TinGetNeighbor(TinTri, IterFrs, FrsId3, FrsId4)
            Neighbor.Id3 = TinGetNeighbor(TinTri, IterFrs, FrsId5, FrsId6)

            '*** Add it to the list
            RetLst.Add(Neighbor)
        Next
        Return RetLst
    End Function
    ''' <summary>
    ''' Returns the index of the first triangle other than SkpInd that has the edge BegInd-EndInd,
    ''' or -1 if none. BegInd must be the smaller id to match the normalization below.
    ''' </summary>
    Private Function TinGetNeighbor(ByVal TinTri As TinSupport.TinTriangle(), _
                                    ByVal SkpInd As Integer, ByVal BegInd As Integer, ByVal EndInd As Integer) As Integer
        Dim RetVal As Integer = -1

        '*** Find the neighbor triangle for this first triangle, edge one to two
        For IterNxt As Integer = 0 To TinTri.Length - 1
            If IterNxt = SkpInd Then Continue For

            '*** Connectivity for triangle first
            Dim NxtTri As TinSupport.TinTriangle = TinTri(IterNxt)
            Dim NxtId1 As Integer = NxtTri.Id1
            Dim NxtId2 As Integer = NxtTri.Id2
            If NxtId1 > NxtId2 Then SwapWith(NxtId1, NxtId2)
            Dim NxtId3 As Integer = NxtTri.Id2
            Dim NxtId4 As Integer = NxtTri.Id3
            If NxtId3 > NxtId4 Then SwapWith(NxtId3, NxtId4)
            Dim NxtId5 As Integer = NxtTri.Id3
            Dim NxtId6 As Integer = NxtTri.Id1
            If NxtId5 > NxtId6 Then SwapWith(NxtId5, NxtId6)

            '*** Do the forward triangles have a common edge
            If NxtId1 = BegInd And NxtId2 = EndInd Then
                RetVal = IterNxt
                Exit For
            ElseIf NxtId3 = BegInd And NxtId4 = EndInd Then
                RetVal = IterNxt
                Exit For
            ElseIf NxtId5 = BegInd And NxtId6 = EndInd Then
                RetVal = IterNxt
                Exit For
            End If
        Next
        Return RetVal
    End Function

End Module
