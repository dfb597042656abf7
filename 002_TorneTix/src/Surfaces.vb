' Wraps the Civil surface API for TIN and grid surfaces in the active drawing. It looks surfaces
' up by name, samples elevations, slopes and intersections, extracts contours, borders and points,
' reports statistics, and moves surfaces to and from files. Most lookups walk GetSurfaceIds and
' compare names, usually ignoring case. A module-level cache holds a current surface: Activate
' fills CurSur and either CurTin or CurGrd, CheckSetCurrent and Intersection refresh only CurSur
' and CurNam, and Deactivate clears them all, so GetTriangleAt and GetTriangles depend on an
' earlier Activate. Export and TinExport gather header, vertices and triangles for ComSurFileIO,
' while Import routes a file through FileType to ImportGrid or ImportTin.
Imports System.Math
Imports DotNetSupp
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Geometry = Autodesk.AutoCAD.Geometry
Imports as2 = Autodesk.AutoCAD.GraphicsInterface
Imports ac1 = Autodesk.AutoCAD.ApplicationServices
Imports ade = Autodesk.AutoCAD.DatabaseServices
Imports aed = Autodesk.AutoCAD.EditorInput

Public Module Surfaces

    ''' <summary>
    ''' Record filled by EditorSelect: name, description, extents and id of the picked surface,
    ''' "TIN" or "GRD" in SurTyp and "DWG" in StoTyp. ValRes becomes True only when a surface was
    ''' actually resolved, so callers test it to tell a filled record from the default one.
    ''' </summary>
    Public Structure SurfaceInfo
        Public SurNam As String
        Public SurDes As String
        Public ExtBox As Autodesk.AutoCAD.DatabaseServices.Extents3d
        Public KeyNam As String
        Public SurTyp As String
        Public StoTyp As String
        Public ObjOid As ade.ObjectId
        Public ValRes As Boolean
    End Structure

    ''' <summary>
    ''' Name last resolved by CheckSetCurrent or Intersection, compared case-sensitively, so
    ''' "Ground" and "GROUND" trigger separate lookups. Activate does not write it, so the first
    ''' CheckSetCurrent after Activate still looks the name up.
    ''' </summary>
    Dim CurNam As String = ""
    ''' <summary>
    ''' Set only by Activate and read by GetTriangleAt and GetTriangles. Activating a grid
    ''' afterwards does not clear it, so it keeps the last TIN that was activated until Deactivate.
    ''' </summary>
    Dim CurTin As TinSurface = Nothing
    ''' <summary>
    ''' Set only by Activate when the matched surface is a grid; like CurTin it is cleared only by
    ''' Deactivate.
    ''' </summary>
    Dim CurGrd As GridSurface = Nothing
    ''' <summary>
    ''' Surface used by Contours and both GetPoints overloads; replaced by Activate, CheckSetCurrent
    ''' and Intersection, cleared by Deactivate.
    ''' </summary>
    Dim CurSur As Surface = Nothing

    ''' <summary>
    ''' Compares upper-cased names, so the first surface matching in any case becomes current and
    ''' True is returned; with no match nothing in the cache changes. ObjectId.GetObject works
    ''' through the top transaction, so the caller must have one open.
    ''' </summary>
    Public Function Activate(ByVal SurNam As String) As Boolean
        Activate = False
        For Each ObjOid As ade.ObjectId In CivilApplication.ActiveDocument.GetSurfaceIds
            Dim SurObj As Surface = ObjOid.GetObject(ade.OpenMode.ForRead)
            If SurObj.Name.ToUpper = SurNam.ToUpper Then
                CurSur = SurObj
                If TypeOf SurObj Is TinSurface Then
                    CurTin = SurObj
                ElseIf TypeOf SurObj Is GridSurface Then
                    CurGrd = SurObj
                End If
                Activate = True
                Exit Function
            End If

        Next

    End Function

    Public Function Attach(FilNam As String) As Boolean
        Attach = False
        Dim SurNam As String = IO.Path.GetFileNameWithoutExtension(FilNam)
        If GetNameDict.ContainsKey(SurNam) Then Exit Function
        Dim FilTyp As String = IO.Path.GetExtension(FilNam).ToUpper
        Dim gfx As String = GridSupport.GrdImportFilters()
        Dim grd As String = GenSystem.ExtString(gfx).ToUpper
        Dim tfx As String = TinSupport.TinImportFilters()
        Dim tin As String = GenSystem.ExtString(tfx).ToUpper
    End Function

    ''' <summary>
    ''' Returns the tessellation settings of the breakline group that holds BrkOid, or an empty
    ''' dictionary when no group holds it. The group is found by its position ii in the COM
    ''' Breaklines collection and that same position indexes BreaklinesDefinition, so the lookup
    ''' relies on both collections listing groups in the same order.
    ''' </summary>
    Public Function BreaklineData(ByVal TinObj As TinSurface, ByVal BrkOid As ade.ObjectId) As Dictionary(Of String, Double)
        BreaklineData = New Dictionary(Of String, Double)
        Dim lyrs As Object
        ' Late-bound COM access through AcadObject; lyrs and objs are plain Objects, so member
        ' calls on them resolve at run time.
        lyrs = TinObj.AcadObject.Breaklines
        For ii As Integer = 0 To (lyrs.Count - 1)
            Dim objs As Object = lyrs(ii).BreaklineEntities
            For Each obj As Object In objs
                ' Converts each COM entity back to an ObjectId so it can be compared with BrkOid.
                Dim obid As ade.ObjectId = ade.DBObject.FromAcadObject(obj)
                If obid.Equals(BrkOid) Then
                    Dim brk As SurfaceOperationAddBreakline = TinObj.BreaklinesDefinition(ii)
                    BreaklineData.Add("MaxDis", brk.MaximumDistance)
                    BreaklineData.Add("MidOrd", brk.MidOrdinateDistance)
                    BreaklineData.Add("WedAng", brk.WeedingAngle)
                    BreaklineData.Add("WedDis", brk.WeedingDistance)
                    ' Ends only the entity loop of this group; the outer loop still scans the
                    ' remaining groups.
                    Exit For
                End If
            Next
        Next
    End Function

    ''' <summary>
    ''' Flattens every breakline group into one id list, in group order then entity order; an entity
    ''' that appears in two groups is listed twice.
    ''' </summary>
    Public Function BreaklineIds(ByVal TinObj As TinSurface) As List(Of ade.ObjectId)
        BreaklineIds = New List(Of ade.ObjectId)
        Dim lyrs As Object
        lyrs = TinObj.AcadObject.Breaklines
        For ii As Integer = 0 To (lyrs.Count - 1)
            Dim objs As Object = lyrs(ii).BreaklineEntities
            For Each obj As Object In objs
                Dim obid As ade.ObjectId = ade.DBObject.FromAcadObject(obj)
                BreaklineIds.Add(obid)
            Next
        Next
    End Function

    ''' <summary>
    ''' Reads the drawing's defaults for the add-breaklines command under the same four keys that
    ''' BreaklineData uses, so defaults and a given breakline's values can be compared key by key.
    ''' </summary>
    Public Function BreaklineParms() As Dictionary(Of String, Double)
        BreaklineParms = New Dictionary(Of String, Double)
        Dim mySettings As Settings.SettingsCmdAddSurfaceBreaklines = CivilApplication.ActiveDocument.Settings.GetSettings(Of Settings.SettingsCmdAddSurfaceBreaklines)()
        ' MaxDis is taken from the supplementing distance setting, matching the MaximumDistance
        ' read in BreaklineData.
        BreaklineParms.Add("MaxDis", CDbl(mySettings.DataOptions.SupplementingDistance.Value))
        BreaklineParms.Add("MidOrd", CDbl(mySettings.DataOptions.MidOrdinateDistance.Value))
        ' The setting is held in radians and converted for the dictionary; for example 0.0872665
        ' rad becomes about 5 degrees.
        BreaklineParms.Add("WedAng", GenConvert.Rad2Deg(mySettings.DataOptions.WeedingAngle.Value))
        BreaklineParms.Add("WedDis", CDbl(mySettings.DataOptions.WeedingDistance.Value))
    End Function

    ''' <summary>
    ''' Contours come from CurSur, made current from SurNam. Returns an empty list when ConElv lies
    ''' outside the surface's elevation range.
    ''' </summary>
    Public Function Contours(ByVal SurNam As String, ByVal ConElv As Double) As List(Of List(Of Geometry.Point3d))
        Contours = New List(Of List(Of Geometry.Point3d))
        If GenStrings.IsValid(SurNam) = False Then Exit Function
        ' An unknown name makes CheckSetCurrent throw, so only the IsValid test above guards this
        ' call.
        CheckSetCurrent(SurNam)
        Dim SurObj As GeneralSurfaceProperties = CurSur.GetGeneralProperties
        If GenDouble.Between(ConElv, SurObj.MinimumElevation, SurObj.MaximumElevation) = False Then Exit Function
        ' The transaction is aborted at the end, so the contour polylines that ExtractContoursAt
        ' adds to the drawing are rolled back; only the point lists copied inside the transaction
        ' survive.
        Using myTras As ade.Transaction = ActDbs.TransactionManager.StartTransaction
            Dim CnlOid As ade.ObjectIdCollection = New ade.ObjectIdCollection
            If TypeOf CurSur Is TinSurface Then
                CnlOid = DirectCast(CurSur, TinSurface).ExtractContoursAt(ConElv)
            ElseIf TypeOf CurSur Is GridSurface Then
                CnlOid = DirectCast(CurSur, GridSurface).ExtractContoursAt(ConElv)
            End If
            If CnlOid.Count > 0 Then
                For Each CnlId As ade.ObjectId In CnlOid
                    Dim CnlObj As ade.Polyline = CnlId.GetObject(ade.OpenMode.ForRead)
                    ' Keeps only polylines whose elevation is exactly ConElv, compared with
                    ' Double.Equals and no tolerance.
                    If CnlObj.Elevation.Equals(ConElv) Then
                        Contours.Add(SupExtTransform.GetPoints(CnlObj.ObjectId))
                    End If
                Next
            End If
            myTras.Abort()
        End Using
    End Function

    ''' <summary>
    ''' Clears the whole cache; the next CheckSetCurrent or Intersection call therefore performs a
    ''' fresh name lookup, and GetTriangleAt and GetTriangles return nothing until Activate runs
    ''' again.
    ''' </summary>
    Public Sub Deactivate()
        CurTin = Nothing
        CurGrd = Nothing
        CurSur = Nothing
        CurNam = ""
    End Sub

    ''' <summary>
    ''' With exactly one surface in the drawing it is taken without prompting; otherwise the user
    ''' picks one. A cancelled or failed pick leaves SurOid Null, and the returned record then has
    ''' ValRes False and empty fields.
    ''' </summary>
    Public Function EditorSelect() As SurfaceInfo
        EditorSelect = Nothing
        Dim SurInf As New Surfaces.SurfaceInfo
        Dim SurOid As ade.ObjectId = ade.ObjectId.Null
        ' The automatic path takes the only surface whatever its class, so SurTyp stays Nothing
        ' when that surface is neither a TIN nor a grid.
        If CivilApplication.ActiveDocument.GetSurfaceIds.Count = 1 Then
            SurOid = CivilApplication.ActiveDocument.GetSurfaceIds.Item(0)
            EchoString(ActEdt, "DS> One Surface Defined, Selection is Automatic", True)
        Else
            Dim Peo As New aed.PromptEntityOptions(vbLf & "DS> Select Surface: ")
            Peo.SetRejectMessage(vbLf & "DS> Selection Error !")
            ' The True argument asks for an exact class match, so surfaces of derived classes are
            ' refused at the prompt.
            Peo.AddAllowedClass(GetType(TinSurface), True)
            Peo.AddAllowedClass(GetType(GridSurface), True)
            Dim Per As aed.PromptEntityResult = ActEdt.GetEntity(Peo)
            If Per.Status = aed.PromptStatus.OK Then SurOid = Per.ObjectId
        End If
        If SurOid.IsValid Then
            Dim SurObj As Surface = SurOid.GetObject(ade.OpenMode.ForRead)
            SurInf.SurNam = SurObj.Name
            SurInf.SurDes = SurObj.Description
            SurInf.ExtBox = CType(SurObj, ade.Entity).GeometricExtents
            SurInf.ObjOid = SurOid
            If TypeOf SurObj Is TinSurface Then
                SurInf.SurTyp = "TIN"
            ElseIf TypeOf SurObj Is GridSurface Then
                SurInf.SurTyp = "GRD"
            End If
            SurInf.StoTyp = "DWG"
            SurInf.ValRes = True
        End If
        EditorSelect = SurInf
    End Function

    ''' <summary>
    ''' Returns -32767 both when no surface has the name (case ignored) and when the point lies
    ''' outside the surface, since PointNotOnEntityException is swallowed; any other exception
    ''' propagates.
    ''' </summary>
    Public Function ElevAtPoint(ByVal ChkPnt As Geometry.Point3d, ByVal SurNam As String) As Double
        ElevAtPoint = -32767
        Try
            For Each ObjOid As ade.ObjectId In CivilApplication.ActiveDocument.GetSurfaceIds
                Dim SurObj As Surface = ObjOid.GetObject(ade.OpenMode.ForRead)
                If SurObj.Name.ToUpper = SurNam.ToUpper Then
                    ElevAtPoint = SurObj.FindElevationAtXY(ChkPnt.X, ChkPnt.Y)
                    Exit For
                End If
            Next
        Catch ex As PointNotOnEntityException

        End Try
    End Function

    ''' <summary>
    ''' Replaces the Z of each point with the surface elevation at its XY, using the first surface
    ''' whose name matches ignoring case. Points outside the surface get NaN; an empty or invalid
    ''' name, or a name that matches nothing, leaves the list untouched.
    ''' </summary>
    Public Sub ElevatePoints(ByRef PntLst As List(Of Geometry.Point3d), _
            Optional ByVal SurNam As String = "")
        If GenStrings.IsValid(SurNam) Then
            For Each ObjOid As ade.ObjectId In CivilApplication.ActiveDocument.GetSurfaceIds
                Dim SurObj As Surface = ObjOid.GetObject(ade.OpenMode.ForRead)
                If SurObj.Name.ToUpper = SurNam.ToUpper Then
                    For pp As Integer = 0 To PntLst.Count - 1
                        Dim PnwObj As Geometry.Point3d = PntLst(pp)
                        Try
                            Dim Elval As Double = SurObj.FindElevationAtXY(PnwObj.X, PnwObj.Y)
                            ' PntLst(pp) is a list indexer, so passing it ByRef makes VB copy the
                            ' value in and write the changed point back into the list.
                            SetElevAbsolute(PntLst(pp), Elval)
                        Catch ex As PointNotOnEntityException
                            SetElevAbsolute(PntLst(pp), Double.NaN)
                        End Try
                    Next
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes the named surface (case ignored) through ComSurFileIO with OutOpt passed on
    ''' unchanged. Returns False for an unknown name, and also for a surface that is neither TIN nor
    ''' grid, because neither branch runs.
    ''' </summary>
    Public Function Export(ByVal SurNam As String, _
            ByVal FilNam As String, ByVal OutOpt As Integer) As Boolean
        Export = False
        Dim SurObj As ade.ObjectId = GetObjectId(SurNam)
        If SurObj.IsValid = False Then Exit Function
        Using mTrans As ade.Transaction = ActDbs.TransactionManager.StartTransaction
            Dim SurFac As Surface = SurObj.GetObject(ade.OpenMode.ForRead)
            If TypeOf SurFac Is TinSurface Then
                Dim TinObj As TinSurface = DirectCast(SurFac, TinSurface)
                Dim TinHed As New TinSupport.OldHeader
                EchoString(ActEdt, "DS> Obtaining Tin Surface Data ...", False)
                Dim GenTin As GeneralSurfaceProperties = SurFac.GetGeneralProperties
                Dim TinPro As TinSurfaceProperties = TinObj.GetTinProperties
                TinHed.HdrStr = ""
                TinHed.CreNam = "AlreMex Civil/Survey"
                TinHed.DesStr = TinObj.Description
                TinHed.EasMin = GenTin.MinimumCoordinateX
                TinHed.NorMin = GenTin.MinimumCoordinateY
                TinHed.EasMax = GenTin.MaximumCoordinateX
                TinHed.NorMax = GenTin.MaximumCoordinateY
                TinHed.ElvMin = GenTin.MinimumElevation
                TinHed.ElvMax = GenTin.MaximumElevation
                TinHed.NumPts = GenTin.NumberOfPoints
                TinHed.NumTri = TinPro.NumberOfTriangles
                Dim TinPnt As New List(Of Geometry.Point3d)
                For Each TinVer As TinSurfaceVertex In TinObj.Vertices
                    TinPnt.Add(TinVer.Location)
                Next
                ' Vertices are sorted by XY so each triangle corner can be mapped to its array
                ' index by BinarySearch; Compare3dByXY must order points exactly as Point3dByXY
                ' does, or the searches miss.
                TinPnt.Sort(AddressOf Point3dByXY)

                Dim CpnXY As New Compare3dByXY
                Dim Tritms As New List(Of TinSupport.TinTriangle)
                For Each Tri As TinSurfaceTriangle In TinObj.Triangles
                    Dim TinTri As New TinSupport.TinTriangle
                    TinTri.Id1 = CUInt(TinPnt.BinarySearch(Tri.Vertex1.Location, CpnXY))
                    TinTri.Id2 = CUInt(TinPnt.BinarySearch(Tri.Vertex2.Location, CpnXY))
                    TinTri.Id3 = CUInt(TinPnt.BinarySearch(Tri.Vertex3.Location, CpnXY))
                    Tritms.Add(TinTri)
                Next

                Dim TinTrx As TinSupport.TinTriangle() = Tritms.ToArray
                Dim TinEdg As TinSupport.TinEdge() = Nothing
                ' Derives the edge array from the triangles and header; the edges are written
                ' alongside triangles and points below.
                ComSurFileIO.TinEdgeSet(TinHed, TinEdg, TinTrx)
                EchoString(ActEdt, "DS> Obtaining Tin Surface Data ... Done.", True)
                Dim TinRes As Boolean = ComSurFileIO.WriteTinFile(FilNam, OutOpt, TinHed, TinEdg, TinTrx, TinPnt.ToArray, Nothing)
                Export = TinRes
            ElseIf TypeOf SurFac Is GridSurface Then
                Dim GrdHed As New GridSupport.GridHeader
                Dim GrdObj As GridSurface = DirectCast(SurFac, GridSurface)
                EchoString(ActEdt, "DS> Obtaining Grid Surface Data ...", False)
                Dim GenGrd As GeneralSurfaceProperties = SurFac.GetGeneralProperties
                Dim GrdPro As GridSurfaceProperties = GrdObj.GetGridProperties
                GrdHed.CreNam = "AlreMex Civil/Survey"
                GrdHed.DesStr = GrdObj.Description
                GrdHed.EasMin = GenGrd.MinimumCoordinateX
                GrdHed.NorMin = GenGrd.MinimumCoordinateY
                GrdHed.EasMax = GenGrd.MaximumCoordinateX
                GrdHed.NorMax = GenGrd.MaximumCoordinateY
                GrdHed.ElvMin = GenGrd.MinimumElevation
                GrdHed.ElvMax = GenGrd.MaximumElevation
                GrdHed.CelWid = GrdPro.SpacingX
                GrdHed.CelHgt = GrdPro.SpacingY
                ' Row and column counts come from the extents and cell size. For example EasMin
                ' 1000, EasMax 1100 and CelWid 10 give 100 / 10 + 1 = 11 columns, one per grid
                ' line.
                GrdHed.NumRow = CInt((GrdHed.NorMax - GrdHed.NorMin) / GrdHed.CelHgt + 1)
                GrdHed.NumCol = CInt((GrdHed.EasMax - GrdHed.EasMin) / GrdHed.CelWid + 1)
                ' Marks cells that receive no vertex; -32767 is also the value ElevAtPoint returns
                ' for a miss.
                GrdHed.NulVal = -32767
                GrdHed.Rotate = GrdPro.Orientation
                Dim ArrDbl(GrdHed.NumRow, GrdHed.NumCol) As Double
                For rr As Integer = 0 To GrdHed.NumRow - 1
                    For cc As Integer = 0 To GrdHed.NumCol - 1
                        ArrDbl(rr, cc) = GrdHed.NulVal
                    Next
                Next
                Dim VrtSet As GridSurfaceVertexCollection = GrdObj.GetVertices(False)
                For Each VrtObj As GridSurfaceVertex In VrtSet
                    Dim PntObj As Geometry.Point3d = VrtObj.Location
                    ' Each vertex is placed by its offset from the lower-left corner divided by
                    ' cell size. Row 0 is the NorMin edge, and rows grow northward.
                    Dim cvl As Double = PntObj.X - GrdHed.EasMin
                    Dim rvl As Double = PntObj.Y - GrdHed.NorMin
                    ' CInt rounds to the nearest integer, so a vertex at X 1049.9 with EasMin 1000
                    ' and CelWid 10 gives 4.99 and lands in column 5, absorbing small floating
                    ' error in vertex positions.
                    Dim cin As Integer = CInt(cvl / GrdHed.CelWid)
                    Dim rin As Integer = CInt(rvl / GrdHed.CelHgt)
                    ArrDbl(rin, cin) = VrtObj.Location.Z
                Next
                EchoString(ActEdt, "DS> Obtaining Grid Surface Data ... Done.", True)

                Dim GrdRes As Boolean = ComSurFileIO.WriteGridFile(FilNam, OutOpt, GrdHed, ArrDbl)
                Export = GrdRes

            End If
            ' The surface was only read, so committing changes nothing in the drawing.
            mTrans.Commit()
        End Using

    End Function

    ''' <summary>
    ''' Uses GetObjectId, which ignores case. An unknown name gives the empty Extents3d.
    ''' </summary>
    Public Function Extents(ByVal SurNam As String) As Autodesk.AutoCAD.DatabaseServices.Extents3d
        Extents = New Autodesk.AutoCAD.DatabaseServices.Extents3d
        Dim SurOid As ade.ObjectId = GetObjectId(SurNam)
        If SurOid.IsValid = False Then Exit Function
        Dim SurFac As Surface = SurOid.GetObject(ade.OpenMode.ForRead)
        Extents = CType(SurFac, ade.Entity).GeometricExtents
    End Function

    ''' <summary>
    ''' Classifies a file as "GRID" or "TIN" by testing whether its upper-cased extension occurs in
    ''' the text built from each import filter list. Grids are tested first, so an extension in both
    ''' lists gives "GRID"; an unknown extension gives "". An empty extension is contained in any
    ''' string, so a file without one counts as a grid whenever the grid text is non-empty.
    ''' </summary>
    Public Function FileType(ByVal FilNam As String) As String
        FileType = ""
        Dim FilAbr As String = IO.Path.GetExtension(FilNam).ToUpper
        Dim gfx As String = GridSupport.GrdImportFilters()
        Dim grd As String = GenSystem.ExtString(gfx).ToUpper
        Dim tfx As String = TinSupport.TinImportFilters()
        Dim tin As String = GenSystem.ExtString(tfx).ToUpper
        If grd.Contains(FilAbr) Then
            FileType = "GRID"
        ElseIf tin.Contains(FilAbr) Then
            FileType = "TIN"
        End If
    End Function

    ''' <summary>
    ''' Matches names ignoring case, as Activate, ElevAtPoint and Samples do. Returns ObjectId.Null
    ''' when no surface matches.
    ''' </summary>
    Public Function GetObjectId(ByVal SurNam As String) As ade.ObjectId
        GetObjectId = ade.ObjectId.Null
        For Each ObjOid As ade.ObjectId In CivilApplication.ActiveDocument.GetSurfaceIds
            Dim SurObj As Surface = ObjOid.GetObject(ade.OpenMode.ForRead)
            If SurObj.Name.Equals(SurNam, StringComparison.OrdinalIgnoreCase) Then
                GetObjectId = SurObj.ObjectId
                Exit For
            End If
        Next

    End Function

    ''' <summary>
    ''' Maps every TIN or grid surface name to "TIN" or "GRID". TypeOf also accepts derived classes,
    ''' so those are listed under their base kind. Two names differing only in case make the sorted
    ''' dictionary's Add throw. The result ignores case, which Attach, Import and Rename rely on for
    ''' their clash checks.
    ''' </summary>
    Public Function GetNameDict() As Dictionary(Of String, String)
        Dim NamDic As New SortedDictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each ObjOid As ade.ObjectId In CivilApplication.ActiveDocument.GetSurfaceIds
            Dim SurObj As Surface = ObjOid.GetObject(ade.OpenMode.ForRead)
            If TypeOf SurObj Is TinSurface Then
                NamDic.Add(SurObj.Name, "TIN")
            ElseIf TypeOf SurObj Is GridSurface Then
                NamDic.Add(SurObj.Name, "GRID")
            End If
        Next
        ' The case-insensitive result is filled from the sorted dictionary, which puts the names
        ' in order ignoring case.
        GetNameDict = New Dictionary(Of String, String)(StringComparer.CurrentCultureIgnoreCase)
        For Each KeyVal As KeyValuePair(Of String, String) In NamDic
            GetNameDict.Add(KeyVal.Key, KeyVal.Value)
        Next
    End Function

    ''' <summary>
    ''' Returns every vertex location of the named surface through the CurSur cache. A surface that
    ''' is neither TIN nor grid gives an empty list.
    ''' </summary>
    Public Function GetPoints(ByVal SurNam As String) As List(Of Geometry.Point3d)
        GetPoints = New List(Of Geometry.Point3d)
        CheckSetCurrent(SurNam)
        If TypeOf CurSur Is TinSurface Then
            Dim SurObj As TinSurface = CType(CurSur, TinSurface)
            For Each Ver As TinSurfaceVertex In SurObj.Vertices
                GetPoints.Add(Ver.Location)
            Next
        ElseIf TypeOf CurSur Is GridSurface Then
            Dim SurObj As GridSurface = DirectCast(CurSur, GridSurface)
            Dim VerSet As GridSurfaceVertexCollection = SurObj.GetVertices(False)
            For Each Ver As GridSurfaceVertex In VerSet
                GetPoints.Add(Ver.Location)
            Next
        End If
    End Function

    ''' <summary>
    ''' Same walk as the overload above, but a vertex is kept only when BoxExt.Encloses accepts it.
    ''' </summary>
    Public Function GetPoints(ByVal SurNam As String, ByVal BoxExt As ade.Extents3d) As List(Of Geometry.Point3d)
        GetPoints = New List(Of Geometry.Point3d)
        CheckSetCurrent(SurNam)
        If TypeOf CurSur Is TinSurface Then
            Dim SurObj As TinSurface = CType(CurSur, TinSurface)
            For Each Ver As TinSurfaceVertex In SurObj.Vertices
                If BoxExt.Encloses(Ver.Location, True) Then GetPoints.Add(Ver.Location)
            Next
        ElseIf TypeOf CurSur Is GridSurface Then
            Dim SurObj As GridSurface = DirectCast(CurSur, GridSurface)
            Dim VerSet As GridSurfaceVertexCollection = SurObj.GetVertices(False)
            For Each Ver As GridSurfaceVertex In VerSet
                If BoxExt.Encloses(Ver.Location, True) Then GetPoints.Add(Ver.Location)
            Next
        End If
    End Function

    ''' <summary>
    ''' Builds display statistics keyed by label. The type's short name selects the branch: TIN and
    ''' TIN volume surfaces get triangle properties, and grid and grid volume surfaces get grid
    ''' properties. Only plain TinSurface and GridSurface also get areas and slopes. TIN values use
    ''' four decimals and grid values default formatting, and key spellings differ between branches
    ''' ("2D Surface Area" against "2dSurfaceArea"), so each kind must be looked up by its own keys.
    ''' </summary>
    Public Function GetStatDict(ByVal SurOid As ade.ObjectId, _
            Optional ExtSta As Boolean = False) As Dictionary(Of String, String)
        GetStatDict = New Dictionary(Of String, String)
        Dim SurFac As Surface = SurOid.GetObject(ade.OpenMode.ForRead)
        Dim SurTyp As String = GenStrings.SplitLast(SurFac.GetType.ToString, "")
        Dim GenSur As GeneralSurfaceProperties = SurFac.GetGeneralProperties
        GetStatDict.Add("SurfaceName", SurFac.Name)
        GetStatDict.Add("SurfaceType", SurTyp)
        GetStatDict.Add("Description", SurFac.Description)
        GetStatDict.Add("RevisionNumber", CStr(GenSur.RevisionNumber))
        GetStatDict.Add("NumberOfPoints", CStr(GenSur.NumberOfPoints))
        GetStatDict.Add("MinNorthing", GenSur.MinimumCoordinateY.ToString("F4"))
        GetStatDict.Add("MinEasting", GenSur.MinimumCoordinateX.ToString("F4"))
        GetStatDict.Add("MaxEasting", GenSur.MaximumCoordinateX.ToString("F4"))
        GetStatDict.Add("MaxNorthing", GenSur.MaximumCoordinateY.ToString("F4"))
        GetStatDict.Add("MinElevation", GenSur.MinimumElevation.ToString("F4"))
        GetStatDict.Add("MaxElevation", GenSur.MaximumElevation.ToString("F4"))
        GetStatDict.Add("MeanElevation", GenSur.MeanElevation.ToString("F4"))
        ' Volume variants share the triangle statistics but skip the per-triangle loop below.
        If SurTyp = "TinSurface" OrElse SurTyp = "TinVolumeSurface" Then
            Dim TinPro As TinSurfaceProperties = SurFac.GetTinProperties
            GetStatDict.Add("Number of Triangles", CStr(TinPro.NumberOfTriangles))
            GetStatDict.Add("Maximum Triangle Area", TinPro.MaximumTriangleArea.ToString("F4"))
            GetStatDict.Add("Minimum Triangle Area", TinPro.MinimumTriangleArea.ToString("F4"))
            GetStatDict.Add("Maximum Triangle Length", TinPro.MaximumTriangleLength.ToString("F4"))
            GetStatDict.Add("Minimum Triangle Length", TinPro.MinimumTriangleLength.ToString("F4"))
            If SurTyp = "TinSurface" Then
                Dim Tris As TinSurface = CType(SurFac, TinSurface)
                Dim TriSlps As New List(Of Double)
                Dim TriAreas As New List(Of Double)
                Dim Area2D As Double
                Dim Area3D As Double
                ' Sums planimetric and sloped areas over every triangle, keeping each triangle's
                ' 3D area beside its slope for the average below.
                For Each Tri As TinSurfaceTriangle In Tris.Triangles
                    Dim p1 As Geometry.Point3d = Tri.Vertex1.Location
                    Dim p2 As Geometry.Point3d = Tri.Vertex2.Location
                    Dim p3 As Geometry.Point3d = Tri.Vertex3.Location
                    Dim triObj As New Triangle(p1, p2, p3, 0)
                    Area2D += triObj.Area2D()
                    Area3D += triObj.Area3D()
                    TriAreas.Add(triObj.Area3D)
                    TriSlps.Add(triObj.Slope)
                Next
                GetStatDict.Add("2D Surface Area", Area2D.ToString("F4"))
                GetStatDict.Add("3D Surface Area", Area3D.ToString("F4"))
                GetStatDict.Add("Minimum Slope", GenDouble.Minimum(TriSlps).ToString("F4"))
                GetStatDict.Add("Maximum Slope", GenDouble.Maximum(TriSlps).ToString("F4"))
                ' The two-argument Average receives the 3D areas alongside the slopes; the grid
                ' branch uses the one-argument form.
                GetStatDict.Add("Average Slope:", GenDouble.Average(TriSlps, TriAreas).ToString("F4"))
            End If
        ElseIf SurTyp = "GridSurface" OrElse SurTyp = "GridVolumeSurface" Then
            Dim GrdPro As GridSurfaceProperties = SurFac.GetGridProperties
            Dim OvrWid As Double = GenSur.MaximumCoordinateX - GenSur.MinimumCoordinateX
            Dim OvrHgt As Double = GenSur.MaximumCoordinateY - GenSur.MinimumCoordinateY
            ' The implicit conversion to Integer rounds to the nearest even value at .5, so a
            ' height of 95 with spacing 10 gives 10.5 + 1, which becomes 12, while 105 gives 11.5
            ' + 1 and also becomes 12.
            Dim NumRow As Integer = OvrHgt / GrdPro.SpacingY + 1
            Dim NumCol As Integer = OvrWid / GrdPro.SpacingX + 1
            GetStatDict.Add("CellHeight", CStr(GrdPro.SpacingY))
            GetStatDict.Add("CellWidth", CStr(GrdPro.SpacingX))
            GetStatDict.Add("Orientation", CStr(GrdPro.Orientation))
            GetStatDict.Add("NumberofRows", CStr(NumRow))
            GetStatDict.Add("NumberofColumns", CStr(NumCol))
            GetStatDict.Add("OverallHeight", CStr(OvrHgt))
            GetStatDict.Add("OverallWidth", CStr(OvrWid))
            If SurTyp = "GridSurface" Then
                Dim Tris As GridSurface = CType(SurFac, GridSurface)
                Dim TriSlps As New List(Of Double)
                Dim Area2D As Double
                Dim Area3D As Double
                ' Each valid cell is split along its bottom-left to top-right diagonal into two
                ' triangles, and their areas and absolute slopes are added; cells failing IsValid
                ' contribute nothing.
                For Each GrdCel As GridSurfaceCell In Tris.Cells
                    If GrdCel.IsValid Then
                        Dim p1 As Geometry.Point3d = GrdCel.BottomLeftVertex.Location
                        Dim p2 As Geometry.Point3d = GrdCel.TopLeftVertex.Location
                        Dim p3 As Geometry.Point3d = GrdCel.TopRightVertex.Location
                        Dim p4 As Geometry.Point3d = GrdCel.BottomRightVertex.Location
                        Dim triObj As New Triangle(p1, p2, p3, 0)
                        Dim tri2Obj As New Triangle(p3, p4, p1, 0)
                        Area2D += triObj.Area2D()
                        Area2D += tri2Obj.Area2D()
                        Area3D += triObj.Area3D()
                        Area3D += tri2Obj.Area3D()
                        TriSlps.Add(Math.Abs(triObj.Slope))
                        TriSlps.Add(Math.Abs(tri2Obj.Slope))
                    End If
                Next
                GetStatDict.Add("2dSurfaceArea", Area2D.ToString())
                GetStatDict.Add("3dSurface Area", Area3D.ToString())
                GetStatDict.Add("Minimum Slope", GenDouble.Minimum(TriSlps).ToString())
                GetStatDict.Add("Maximum Slope", GenDouble.Maximum(TriSlps).ToString())
                GetStatDict.Add("Average Slope", GenDouble.Average(TriSlps).ToString())
                GetStatDict.Add("Median Slope", GenDouble.Median(TriSlps).ToString())
            End If
        End If
    End Function

    ''' <summary>
    ''' Fills the output arguments with the header, vertices, triangles, edges and border of the
    ''' named TIN. The name must match exactly, case included. When nothing matches, SurFac stays
    ''' Nothing and the property reads below fail; a grid surface fails at the conversion to
    ''' TinSurface.
    ''' </summary>
    Public Sub GetTinData(ByVal SurNam As String, _
            ByRef TinHed As TinSupport.OldHeader, _
            ByRef TinPts() As Geometry.Point3d, _
            ByRef TinTri() As TinSupport.TinTriangle, _
            ByRef TinEdg() As TinSupport.TinEdge, _
            ByRef BdrPts() As Geometry.Point3d)
        Dim SurFac As Surface = Nothing
        For Each SurOid As ade.ObjectId In CivilApplication.ActiveDocument.GetSurfaceIds
            Dim SurObj As Surface = SurOid.GetObject(ade.OpenMode.ForRead)
            If SurObj.Name = SurNam Then
                SurFac = SurObj
                Exit For
            End If
        Next
        Dim TinObj As TinSurface = SurFac
        Dim GenTin As GeneralSurfaceProperties = TinObj.GetGeneralProperties
        Dim TinPro As TinSurfaceProperties = SurFac.GetTinProperties
        TinHed.HdrStr = ""
        TinHed.CreNam = "AlreMex Civil/Survey"
        TinHed.DesStr = TinObj.Description
        TinHed.EasMin = GenTin.MinimumCoordinateX
        TinHed.NorMin = GenTin.MinimumCoordinateY
        TinHed.EasMax = GenTin.MaximumCoordinateX
        TinHed.NorMax = GenTin.MaximumCoordinateY
        TinHed.ElvMin = GenTin.MinimumElevation
        TinHed.ElvMax = GenTin.MaximumElevation
        TinHed.NumPts = GenTin.NumberOfPoints
        TinHed.NumTri = TinPro.NumberOfTriangles
        ' Vertices keep the enumeration order of the surface and are not sorted, unlike in Export.
        Dim TinPnt As New List(Of Geometry.Point3d)
        For Each TinVer As TinSurfaceVertex In TinObj.Vertices
            TinPnt.Add(TinVer.Location)
        Next
        TinPts = TinPnt.ToArray

        Dim Tritms As New List(Of TinSupport.TinTriangle)
        For Each Tri As TinSurfaceTriangle In TinObj.Triangles
            Dim TriItm As New TinSupport.TinTriangle
            ' IndexOf scans the list linearly for each corner, so the cost grows with triangles
            ' times vertices, and a corner must equal a vertex location exactly.
            TriItm.Id1 = CUInt(TinPnt.IndexOf(Tri.Vertex1.Location))
            TriItm.Id2 = CUInt(TinPnt.IndexOf(Tri.Vertex2.Location))
            TriItm.Id3 = CUInt(TinPnt.IndexOf(Tri.Vertex3.Location))
            Tritms.Add(TriItm)
        Next
        TinTri = Tritms.ToArray
        ComSurFileIO.TinEdgeSet(TinHed, TinEdg, TinTri)

        Dim Segs As New List(Of Segment)
        ' Edges whose Int flag is False are treated as border edges and joined by JoinVectors;
        ' only the first joined chain is returned in BdrPts.
        For ii As Integer = 0 To TinEdg.Length - 1
            If TinEdg(ii).Int = False Then
                Dim p1 As Geometry.Point3d = TinPnt(TinEdg(ii).Id1)
                Dim p2 As Geometry.Point3d = TinPnt(TinEdg(ii).Id2)
                Segs.Add(New Segment(p1, p2, 0))
            End If
        Next
        Dim Verts As List(Of List(Of Geometry.Point3d)) = SegmentList.JoinVectors(Segs)
        BdrPts = Verts(0).ToArray
        TinObj = Nothing

    End Sub

    ''' <summary>
    ''' Looks up the triangle under the point on CurTin, the TIN last set by Activate, and returns
    ''' it as a Triangle. Without an activated TIN, or for a point off the surface or any other
    ''' exception, it returns Nothing.
    ''' </summary>
    Public Function GetTriangleAt(ByVal ChkPnt As Geometry.Point3d, _
            ByVal SurNam As String) As Triangle
        GetTriangleAt = Nothing
        If CurTin IsNot Nothing Then
            Try
                Dim CurTri As TinSurfaceTriangle = CurTin.FindTriangleAtXY(ChkPnt.X, ChkPnt.Y)
                GetTriangleAt = New Triangle(CurTri.Vertex1.Location, CurTri.Vertex2.Location, CurTri.Vertex3.Location, 0)
            Catch ex As Exception

            End Try
        End If
    End Function

    ''' <summary>
    ''' Copies every triangle of CurTin into the module's Triangle type; without an activated TIN
    ''' the list is empty.
    ''' </summary>
    Public Function GetTriangles(ByVal SurNam As String) As List(Of Triangle)
        GetTriangles = New List(Of Triangle)
        If CurTin IsNot Nothing Then
            For Each Tri As TinSurfaceTriangle In CurTin.Triangles
                GetTriangles.Add(New Triangle(Tri.Vertex1.Location, Tri.Vertex2.Location, Tri.Vertex3.Location, 0))
            Next
        End If
    End Function

    ''' <summary>
    ''' Picks the surface name, which defaults to the upper-cased file name, e.g. "c:\data\site.xml"
    ''' becomes "SITE". It refuses a name that already exists ignoring case, with a message, and
    ''' then routes by FileType. A file that is neither grid nor TIN returns False without a
    ''' message.
    ''' </summary>
    Public Function Import(ByVal FilNam As String, _
            Optional ByVal SurNam As String = "") As Boolean
        Import = False
        If SurNam = "" Then SurNam = IO.Path.GetFileNameWithoutExtension(FilNam).ToUpper
        If GetNameDict.ContainsKey(SurNam) Then
            EchoString(ActEdt, "DS> Surface Import Error, [" + SurNam + "] Already Exists !!!", True)
        ElseIf FileType(FilNam) = "GRID" Then
            Import = ImportGrid(FilNam, SurNam, "")
        ElseIf FileType(FilNam) = "TIN" Then
            Import = ImportTin(FilNam, SurNam, "")
        End If

    End Function

    ''' <summary>
    ''' Builds a grid surface from a file. ".ASC" files go through the DEM importer; any other grid
    ''' format is read by ComSurFileIO and added point by point.
    ''' </summary>
    Public Function ImportGrid(ByVal FilNam As String, ByVal SurNam As String, _
            Optional ByVal SurDes As String = "") As Boolean
        ImportGrid = False
        If IO.Path.GetExtension(FilNam).ToUpper = ".ASC" Then
            Dim GenId As ade.ObjectId = ade.ObjectId.Null
            GenId = GridSurface.CreateFromDEM(ActDbs, FilNam)
            Dim GenObj As GridSurface = GenId.GetObject(ade.OpenMode.ForWrite)
            ' The snapshot is taken while the DEM data is still present, so the removed DEM
            ' definitions are no longer needed to rebuild the surface.
            GenObj.CreateSnapshot()
            For ii As Integer = 0 To GenObj.DEMFilesDefinition.Count - 1
                GenObj.DEMFilesDefinition.RemoveAt(ii)
            Next
            GenObj.RebuildSnapshot()
            GenObj.Name = SurNam
            If GenStrings.IsValid(SurDes) Then
                GenObj.Description = SurDes
            Else
                GenObj.Description = "Created by AlreMex C3DTools"
            End If
        Else
            Dim GrdHed As GridSupport.GridHeader = Nothing
            Dim ArrDbl(,) As Double = Nothing
            If ComSurFileIO.ReadGridFile(FilNam, GrdHed, ArrDbl, False) = True Then
                Dim TimSta As Date = Now
                EchoString(ActEdt, "DS> Importing Grid (Coordinate Mode) ... ", False)
                GenSystem.DoEvents()
                Dim DocObj As Autodesk.Civil.ApplicationServices.CivilDocument = CivilApplication.ActiveDocument
                If DocObj.Styles.SurfaceStyles.Contains("Border Only") = False Then
                    DocObj.Styles.SurfaceStyles.Add("Border Only")
                End If
                Dim StyId As ade.ObjectId = DocObj.Styles.SurfaceStyles("Border Only")
                ' The surface is created with the header's cell sizes and rotation and the "Border
                ' Only" style, which is added to the drawing first if missing.
                Dim SurId As ade.ObjectId = GridSurface.Create(SurNam, GrdHed.CelWid, GrdHed.CelHgt, _
                    GrdHed.Rotate, StyId)
                Dim SurObj As GridSurface = SurId.GetObject(ade.OpenMode.ForWrite)
                SurObj.Description = "Created by AlreMex C3DTools"
                SurObj.CreateSnapshot()
                SurObj.RebuildSnapshot()
                Dim OldPrg As Integer
                Dim NewPrg As Integer
                ' Adds one grid point per array cell, addressed by (column, row); cells holding
                ' exactly NulVal are left empty.
                For rr As Integer = 0 To GrdHed.NumRow - 1
                    For cc As Integer = 0 To GrdHed.NumCol - 1
                        If ArrDbl(rr, cc) <> GrdHed.NulVal Then
                            Dim GrdLoc As Autodesk.Civil.DatabaseServices.GridLocation = New Autodesk.Civil.DatabaseServices.GridLocation(cc, rr)
                            SurObj.AddPoint(GrdLoc, ArrDbl(rr, cc))
                        End If
                    Next
                    ' Percent of rows done, reported only when it changes; e.g. with 400 rows, row
                    ' 2 gives 0.5, which rounds to 0, and row 3 gives 0.75, which rounds to 1.
                    NewPrg = CInt(rr / GrdHed.NumRow * 100)
                    If NewPrg <> OldPrg Then
                        SetStatus(ActEdt, NewPrg & "% Complete")
                        GenSystem.DoEvents()
                        OldPrg = NewPrg
                    End If
                Next
                SurObj.Rebuild()
                SetStatus(ActEdt, "")
                ' Points were placed by grid index from the origin, so the finished surface is
                ' shifted by the header's lower-left corner to reach its real coordinates.
                SurObj.TransformBy(Autodesk.AutoCAD.Geometry.Matrix3d.Displacement(New Geometry.Vector3d(GrdHed.EasMin, GrdHed.NorMin, 0))) ' Coordinate Transformation
                EchoString(ActEdt, "DS> Importing Grid (Coordinate Mode) ... " & Now.Subtract(TimSta).TotalSeconds.ToString("0.000 Seconds"), True)
                GenSystem.DoEvents()
                ImportGrid = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Imports a LandXML file through the Civil COM object model, then finds the new surface by the
    ''' name the COM import reports (case-sensitive). It strips its build operations, snapshots it
    ''' and renames it to SurNam, which defaults to the upper-cased file name.
    ''' </summary>
    Public Function ImportTin(ByVal FilNam As String, _
            ByVal SurNam As String, _
            Optional ByVal SurDes As String = "") As Boolean
        ImportTin = False
        If SurNam = "" Then SurNam = IO.Path.GetFileNameWithoutExtension(FilNam).ToUpper
        Dim DocObj As Autodesk.Civil.ApplicationServices.CivilDocument = CivilApplication.ActiveDocument
        If DocObj.Styles.SurfaceStyles.Contains("Border Only") = False Then
            DocObj.Styles.SurfaceStyles.Add("Border Only")
        End If
        Dim TinObj As Object = ac1.Application.AcadApplication.GetInterfaceObject(CivCommon.CivAppStr).ActiveDocument.Surfaces
        Dim SurTin As Object = TinObj.ImportXML(FilNam)
        For Each ObjOid As ade.ObjectId In CivilApplication.ActiveDocument.GetSurfaceIds
            Dim SurObj As Surface = ObjOid.GetObject(ade.OpenMode.ForWrite)
            If SurObj.Name = SurTin.Name Then
                SurObj.StyleId = CivCommon.SurfaceStyleBasicId(DocObj)
                Dim TinFac As TinSurface = SurObj
                ' Operations are removed from last to first so each RemoveAt leaves the indexes
                ' still to visit unchanged.
                For kk As Integer = TinFac.Operations.Count - 1 To 0 Step -1
                    TinFac.Operations.RemoveAt(kk)
                Next
                SurObj.CreateSnapshot()
                SurObj.Name = SurNam
                If GenStrings.IsValid(SurDes) Then SurObj.Description = SurDes
                ImportTin = True
            End If
        Next
    End Function

    ''' <summary>
    ''' Casts a ray from PriPnt in the unit direction toward SecPnt and returns its hit on the named
    ''' surface (exact name). Point3d is a structure, so the Nothing start value is the origin. A
    ''' miss, an unknown name, a PointNotOnEntityException or an ArgumentException all return
    ''' (0,0,0).
    ''' </summary>
    Public Function Intersection(ByVal SurNam As String, ByVal PriPnt As Geometry.Point3d, _
            ByVal SecPnt As Geometry.Point3d) As Geometry.Point3d
        Intersection = Nothing
        ' Shares CurNam and CurSur with CheckSetCurrent; a failed lookup clears both, so the next
        ' call searches again.
        If SurNam <> CurNam Then
            CurNam = ""
            CurSur = Nothing
            For Each ObjOid As ade.ObjectId In CivilApplication.ActiveDocument.GetSurfaceIds
                Dim SurObj As Surface = ObjOid.GetObject(ade.OpenMode.ForRead)
                If SurObj.Name = SurNam Then
                    CurNam = SurNam
                    CurSur = SurObj
                    Exit For
                End If
            Next
        End If
        If CurSur IsNot Nothing Then
            Try
                Dim Vec As Geometry.Vector3d = PriPnt.GetVectorTo(SecPnt)
                Dim Nrm As Geometry.Vector3d = Vec.GetNormal
                Intersection = CurSur.GetIntersectionPoint(PriPnt, Nrm)
            Catch ex As PointNotOnEntityException

            Catch ex As ArgumentException

            End Try
        End If
    End Function

    ''' <summary>
    ''' Extracts the surface border as drawing entities, turns the first of them into a point list
    ''' through Points and Flattened, then erases every extracted entity so none stay in the
    ''' drawing. Only the first extracted entity contributes points.
    ''' </summary>
    Public Function OuterBorder(SurOid As ade.ObjectId) As List(Of Geometry.Point3d)
        OuterBorder = New List(Of Geometry.Point3d)
        Dim SurObj As Surface = SurOid.GetObject(ade.OpenMode.ForRead)
        Dim BorSet As ade.ObjectIdCollection = Nothing
        If TypeOf SurObj Is TinSurface Then
            BorSet = DirectCast(SurObj, TinSurface).ExtractBorder(SurfaceExtractionSettingsType.Model)
        ElseIf TypeOf SurObj Is GridSurface Then
            BorSet = DirectCast(SurObj, GridSurface).ExtractBorder(SurfaceExtractionSettingsType.Model)
        End If
        If BorSet.Count > 0 Then
            OuterBorder = Flattened(Points(BorSet.Item(0).GetObject(ade.OpenMode.ForRead), 0), 0)
            ObjectErase(ActDbs, ToList(BorSet))
        End If
    End Function

    ''' <summary>
    ''' Gathers points from several files, routing each by extension to the cloud, grid or TIN
    ''' reader in that order; the first matching filter list wins and files matching none are
    ''' skipped. An empty list gives an empty result.
    ''' </summary>
    Public Function QuickCollect(ByVal FilLst As List(Of String)) As List(Of Geometry.Point3d)
        QuickCollect = New List(Of Geometry.Point3d)

        If FilLst.Count > 0 Then
            For Each FilNam As String In FilLst
                If GenSystem.ExtContains(CloudSupport.CldImportFilters(), IO.Path.GetExtension(FilNam)) Then
                    Using TmpCld As New CloudFile
                        TmpCld.Import(FilNam, False)
                        QuickCollect.AddRange(TmpCld.Points(2))
                    End Using
                ElseIf GenSystem.ExtContains(GridSupport.GrdImportFilters(), IO.Path.GetExtension(FilNam)) Then
                    Dim TmpGrd As GridFile = New GridFile
                    TmpGrd.Import(FilNam, False)
                    QuickCollect.AddRange(TmpGrd.Points(2).ToArray)
                    TmpGrd = Nothing
                ElseIf GenSystem.ExtContains(TinSupport.TinImportFilters(), IO.Path.GetExtension(FilNam)) Then
                    Dim TmpTin As TinFile = New TinFile
                    TmpTin.Import(FilNam, False)
                    QuickCollect.AddRange(TmpTin.Points.ToArray)
                    TmpTin = Nothing
                End If

            Next
        End If
    End Function

    ''' <summary>
    ''' Creates a TIN named SurNam with the "Border Only" style (added if missing) from the points
    ''' after PurgeDups, adding all vertices in one call before a single rebuild. Returns True
    ''' whenever no exception is raised.
    ''' </summary>
    Public Function QuickMakeTin(ByVal PntLst As List(Of Geometry.Point3d), ByVal SurNam As String) As Boolean

        PurgeDups(PntLst, False)
        Dim Db As Autodesk.AutoCAD.DatabaseServices.Database = ac1.Core.Application.DocumentManager.MdiActiveDocument.Database

        Dim DocCiv As Autodesk.Civil.ApplicationServices.CivilDocument = CivilApplication.ActiveDocument

        Using tras As ade.Transaction = Db.TransactionManager.StartTransaction()

            If Not DocCiv.Styles.SurfaceStyles.Contains("Border Only") Then
                DocCiv.Styles.SurfaceStyles.Add("Border Only")
            End If

            Dim StyleId As ade.ObjectId = DocCiv.Styles.SurfaceStyles("Border Only")

            Dim tinseoid As ade.ObjectId = TinSurface.Create(SurNam, StyleId)
            Dim tinsusur As TinSurface = DirectCast(tinseoid.GetObject(ade.OpenMode.ForWrite), TinSurface)
            tinsusur.Description = "Imported Using AlreMex Mass Points Processor"
            Dim clcPnt3ds As Geometry.Point3dCollection = PntLst.ToCollection
            tinsusur.AddVertices(clcPnt3ds)
            tinsusur.Rebuild()
            tras.Commit()
        End Using
        QuickMakeTin = True
    End Function

    ''' <summary>
    ''' Writes the triangles to "tempfile.xml" in the temp folder, imports it through ImportXML and
    ''' renames the single new surface. The fixed file name means concurrent calls share one file.
    ''' The file is deleted whether or not the import succeeded; File.Delete does not throw when the
    ''' file is missing.
    ''' </summary>
    Public Function QuickMakeTin(ByVal TriLst As List(Of Triangle), _
            ByVal SurNam As String) As Boolean
        QuickMakeTin = False
        Dim TmpDir As String = System.IO.Path.GetTempPath()
        Dim TmpFil As String = TmpDir + "tempfile.xml"
        If TriangleList.WriteXML(TriLst, TmpFil, "") Then
            Dim SurLst As List(Of ade.ObjectId) = ImportXML(TmpFil)
            ' Succeeds only if exactly one surface is new after the import; the local CurSur
            ' shadows the module field, so the cache is not touched.
            If SurLst.Count = 1 Then
                Dim CurSur As Surface = SurLst(0).GetObject(ade.OpenMode.ForWrite)
                CurSur.Name = SurNam
                CurSur.Description = "Split Solid " & GenDateTime.DateTimeKey(Nothing)
                QuickMakeTin = True
            End If
        End If
        System.IO.File.Delete(TmpFil)

    End Function

    ''' <summary>
    ''' The new-name check ignores case, so renaming a surface to a case variant of its own name
    ''' returns False. The old name is matched ignoring case, and an unknown old name gives False.
    ''' </summary>
    Public Function Rename(ByVal OldNam As String, ByVal NewNam As String) As Boolean
        Rename = False
        If GetNameDict.ContainsKey(NewNam) = False Then
            Dim SurOid As ade.ObjectId = GetObjectId(OldNam)
            If SurOid.IsValid = False Then Exit Function
            Dim SurObj As Surface = SurOid.GetObject(ade.OpenMode.ForWrite)
            SurObj.Name = NewNam
            Rename = True
        End If
    End Function
    ''' <summary>
    ''' Returns True, or False for an unknown name. The module cache is left as is.
    ''' </summary>
    Public Function Remove(ByVal SurNam As String) As Boolean
        Dim SurOid As ade.ObjectId = GetObjectId(SurNam)
        If SurOid.IsValid = False Then Exit Function
        Dim SurObj As Surface = SurOid.GetObject(ade.OpenMode.ForWrite)
        SurObj.Erase()
        Remove = True
    End Function

    ''' <summary>
    ''' Samples the named surface (case ignored) along the 2D path through PntLst. A temporary
    ''' lightweight polyline is built in model space for SampleElevations and discarded when the
    ''' transaction aborts. Should several surfaces match, each is sampled and the last result is
    ''' kept; with no match the list is empty.
    ''' </summary>
    Public Function Samples(ByVal SurNam As String, ByVal PntLst As List(Of Geometry.Point3d)) As List(Of Geometry.Point3d)
        Samples = New List(Of Geometry.Point3d)
        Dim DocObj As Autodesk.Civil.ApplicationServices.CivilDocument = CivilApplication.ActiveDocument
        For Each ObjOid As ade.ObjectId In DocObj.GetSurfaceIds
            Dim SurObj As Surface = ObjOid.GetObject(ade.OpenMode.ForRead)
            If SurObj.Name.ToUpper.Equals(SurNam.ToUpper) Then
                Dim P1Oid As ade.ObjectId = ade.ObjectId.Null
                Using Tras As Autodesk.AutoCAD.DatabaseServices.Transaction = ActDbs.TransactionManager.StartTransaction()
                    Dim mSpace As ade.BlockTableRecord = ModelSpace(ActDbs, ade.OpenMode.ForWrite)
                    Dim objPoly As New Autodesk.AutoCAD.DatabaseServices.Polyline(PntLst.Count)
                    For ii As Integer = 0 To PntLst.Count - 1
                        ' To2D drops the Z of each input point; only the XY path matters for
                        ' sampling.
                        objPoly.AddVertexAt(ii, To2D(PntLst(ii)), 0, 0, 0)
                    Next
                    mSpace.AppendEntity(objPoly)
                    Tras.AddNewlyCreatedDBObject(objPoly, True)
                    If TypeOf SurObj Is TinSurface Then
                        Samples = CType(SurObj, TinSurface).SampleElevations(objPoly.ObjectId).ToList3D()
                    ElseIf TypeOf SurObj Is GridSurface Then
                        Samples = CType(SurObj, GridSurface).SampleElevations(objPoly.ObjectId).ToList3D()
                    End If
                    Tras.Abort()
                End Using
            End If
        Next
    End Function

    ''' <summary>
    ''' Returns a slope label's value as a percentage. A point label uses the surface slope at its
    ''' location, e.g. 0.025 becomes 2.5. A line label uses the slope between the surface elevations
    ''' at its two ends. Other label types give 0, and a non-negative NumDec rounds the result.
    ''' </summary>
    Public Function SlopeOf(ByRef SurObj As Surface, ByVal LabObj As SurfaceSlopeLabel, Optional ByVal NumDec As Integer = -1) As Double
        SlopeOf = 0
        If LabObj.SlopeLabelType() = SurfaceSlopeLabelType.Point Then
            SlopeOf = GenDouble.MultiplyBy(SurObj.FindSlopeAtXY(LabObj.Location.X, LabObj.Location.Y), 100)
        ElseIf LabObj.SlopeLabelType() = SurfaceSlopeLabelType.Line Then
            Dim P1 As Geometry.Point3d = To3D(LabObj.Location)
            Dim P2 As Geometry.Point3d = To3D(LabObj.Location2)
            SetElevAbsolute(P1, SurObj.FindElevationAtXY(P1.X, P1.Y))
            SetElevAbsolute(P2, SurObj.FindElevationAtXY(P2.X, P2.Y))
            SlopeOf = GenDouble.MultiplyBy(SlopeTo(P1, P2), 100)
        End If
        If NumDec > -1 Then SlopeOf = Math.Round(SlopeOf, NumDec)
    End Function

    ''' <summary>
    ''' The cache compares names case-sensitively, the lookup ignores case. An unknown name gives a
    ''' Null id, and GetObject then throws before CurNam changes. Only CurSur is refreshed; CurTin
    ''' and CurGrd keep their earlier values.
    ''' </summary>
    Private Sub CheckSetCurrent(ByVal SurNam As String)
        If SurNam.Equals(CurNam) = False Then
            CurSur = GetObjectId(SurNam).GetObject(ade.OpenMode.ForRead)
            CurNam = SurNam
        End If
    End Sub

    ''' <summary>
    ''' Collects the points of entities carrying xdata for AppNam, each keyed by the second xdata
    ''' value (ObjVal(1)). Nothing in ObjLst means every such entity in the drawing; an empty list
    ''' means none. Returns an empty result when AppNam is not registered in the database.
    ''' </summary>
    Public Function GetTaggedData(ByVal ObjLst As List(Of ade.ObjectId), _
            ByVal AppNam As String, _
            Optional ByVal LayNam As String = "") _
            As List(Of KeyValuePair(Of Integer, List(Of Geometry.Point3d)))
        GetTaggedData = New List(Of KeyValuePair(Of Integer, List(Of Geometry.Point3d)))
        Dim LayFil As New List(Of String)
        ' Chr(44) is a comma, so LayNam is a comma-separated list of layers, compared with each
        ' entity's layer after both are upper-cased.
        If GenStrings.IsValid(LayNam) Then LayFil.AddRange(LayNam.ToUpper.Split(Chr(44)))
        Dim WrkDbs As Autodesk.AutoCAD.DatabaseServices.Database = ActDbs()
        If HasAppId(WrkDbs, AppNam) = False Then Exit Function
        Dim WrkOid As New List(Of ade.ObjectId)
        If ObjLst Is Nothing = False Then
            If ObjLst.Count > 0 Then WrkOid.AddRange(ObjLst.ToArray)
        Else
            Dim TvlSet As New List(Of ade.TypedValue)
            ' Group code 1001 filters on the registered application name, so SelectAll returns
            ' only entities with xdata for AppNam.
            TvlSet.Add(New ade.TypedValue(1001, AppNam))
            Dim TvsFil As New aed.SelectionFilter(TvlSet.ToArray)
            Dim SelRes As aed.PromptSelectionResult
            SelRes = ActEdt.SelectAll(TvsFil)
            If SelRes.Value Is Nothing = False Then WrkOid.AddRange(SelRes.Value.GetObjectIds)
        End If
        For Each ObjOid As ade.ObjectId In WrkOid
            Dim ShtVal As Short() = Nothing
            Dim ObjVal As Object() = Nothing
            Dim EntObj As ade.Entity = ObjOid.GetObject(ade.OpenMode.ForRead)
            Dim LayOkt As Boolean = True
            If GenStrings.IsValid(LayNam) Then LayOkt = (LayFil.Contains(EntObj.Layer.ToUpper))
            If LayOkt Then
                If XdataGet(EntObj, AppNam, ShtVal, ObjVal) Then
                    Dim EntLst As List(Of Geometry.Point3d) = Points(EntObj, 0)
                    GetTaggedData.Add(New KeyValuePair(Of Integer, List(Of Geometry.Point3d))(ObjVal(1), EntLst))
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Writes an already opened TIN surface through ComSurFileIO, echoing progress and elapsed
    ''' time. It follows the TIN branch of Export: vertices sorted by XY and triangle corners mapped
    ''' to indexes by BinarySearch before the edges are derived. The result of WriteTinFile is
    ''' returned.
    ''' </summary>
    Public Function TinExport(ByVal TinObj As TinSurface, _
            ByVal FilNam As String, _
            ByVal OutOpt As Integer) As Boolean
        Dim TinHed As New TinSupport.OldHeader
        Dim StrTim As Date = Now
        EchoString(ActEdt, "DS> Obtaining Tin ...", False)
        Dim GenTin As GeneralSurfaceProperties = TinObj.GetGeneralProperties
        Dim TinPro As TinSurfaceProperties = TinObj.GetTinProperties
        TinHed.HdrStr = ""
        TinHed.CreNam = "AlreMex Civil/Survey"
        TinHed.DesStr = TinObj.Description
        TinHed.EasMin = GenTin.MinimumCoordinateX
        TinHed.NorMin = GenTin.MinimumCoordinateY
        TinHed.EasMax = GenTin.MaximumCoordinateX
        TinHed.NorMax = GenTin.MaximumCoordinateY
        TinHed.ElvMin = GenTin.MinimumElevation
        TinHed.ElvMax = GenTin.MaximumElevation
        TinHed.NumPts = GenTin.NumberOfPoints
        TinHed.NumTri = TinPro.NumberOfTriangles
        EchoString(ActEdt, "DS> Obtaining Tin Points ...", False)
        Dim TinPnt As New List(Of Geometry.Point3d)
        For Each TinVer As TinSurfaceVertex In TinObj.Vertices
            TinPnt.Add(TinVer.Location)
        Next
        EchoString(ActEdt, "DS> Obtaining Tin Points, Sorting ...", False)
        TinPnt.Sort(AddressOf Point3dByXY)

        EchoString(ActEdt, "DS> Obtaining Tin Points, Sorting, Triangles ...", False)
        Dim Tritms As New List(Of TinSupport.TinTriangle)
        Dim CpnXY As New Compare3dByXY
        For Each Tri As TinSurfaceTriangle In TinObj.Triangles
            Dim TinTri As New TinSupport.TinTriangle
            TinTri.Id1 = CUInt(TinPnt.BinarySearch(Tri.Vertex1.Location, CpnXY))
            TinTri.Id2 = CUInt(TinPnt.BinarySearch(Tri.Vertex2.Location, CpnXY))
            TinTri.Id3 = CUInt(TinPnt.BinarySearch(Tri.Vertex3.Location, CpnXY))
            If TinTri.Id1 < 0 Then TinTri.Id1 = CUInt(TinPnt.IndexOf(Tri.Vertex1.Location))
            If TinTri.Id2 < 0 Then TinTri.Id2 = CUInt(TinPnt.IndexOf(Tri.Vertex1.Location))
            If TinTri.Id3 < 0 Then TinTri.Id3 = CUInt(TinPnt.IndexOf(Tri.Vertex1.Location))
            Tritms.Add(TinTri)
        Next
        CpnXY = Nothing

        Dim TinTrx As TinSupport.TinTriangle() = Tritms.ToArray
        Dim TinEdg As TinSupport.TinEdge() = Nothing
        ComSurFileIO.TinEdgeSet(TinHed, TinEdg, TinTrx)
        EchoString(ActEdt, "DS> Obtaining Tin Points, Sorting, Triangles ... " & Now.Subtract(StrTim).TotalSeconds.ToString("0.0000 Seconds"), True)
        GenSystem.DoEvents()
        EchoString(ActEdt, "DS> Writing Tin Export File ...", False)
        TinExport = ComSurFileIO.WriteTinFile(FilNam, OutOpt, TinHed, TinEdg, _
            TinTrx, TinPnt.ToArray, Nothing)
        EchoString(ActEdt, "DS> Writing Tin Export File ... Done.", True)
        Return TinExport

    End Function

    ''' <summary>
    ''' Imports a LandXML file through the COM surfaces collection and returns the ids of surfaces
    ''' whose names did not exist before (case-sensitive). Each new surface gets the basic style and
    ''' a rebuild, loses all build operations (removed last to first), and is snapshotted so it
    ''' keeps its data without them. Each new surface is converted to TinSurface, so it must be a
    ''' TIN.
    ''' </summary>
    Private Function ImportXML(ByVal XmlFil As String) As List(Of ade.ObjectId)
        ImportXML = New List(Of ade.ObjectId)
        Dim ActDat As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ActDbs As ade.Database = ActDat.Database
        Dim DocObj As Autodesk.Civil.ApplicationServices.CivilDocument = CivilApplication.ActiveDocument
        ' Names recorded before the import are the only way new surfaces are told apart
        ' afterwards.
        Dim SurNam As New List(Of String)
        For Each SurOid As ade.ObjectId In DocObj.GetSurfaceIds
            Dim SurObj As Surface = SurOid.GetObject(ade.OpenMode.ForRead)
            SurNam.Add(SurObj.Name)
        Next
        Dim TinObj As Object = ac1.Application.AcadApplication.GetInterfaceObject(CivCommon.CivAppStr).ActiveDocument.Surfaces
        TinObj.ImportXML(XmlFil)
        For Each SurOid As ade.ObjectId In DocObj.GetSurfaceIds
            Dim SurObj As Surface = SurOid.GetObject(ade.OpenMode.ForRead)
            If SurNam.Contains(SurObj.Name) = False Then
                SurObj.UpgradeOpen()
                SurObj.StyleId = CivCommon.SurfaceStyleBasicId(DocObj)
                SurObj.Rebuild()
                Dim TinFac As TinSurface = SurObj
                For kk As Integer = TinFac.Operations.Count - 1 To 0 Step -1
                    TinFac.Operations.RemoveAt(kk)
                Next
                SurObj.CreateSnapshot()
                SurObj.RebuildSnapshot()
                ImportXML.Add(SurObj.ObjectId)
            End If
        Next

    End Function
End Module
