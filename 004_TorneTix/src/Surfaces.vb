' Wraps the Civil 3D surface API for the rest of the program: finding surfaces by name, reading
' their vertices, triangles, contours, borders, statistics and elevations, and creating,
' importing, exporting, renaming and erasing TIN and grid surfaces. Module-level fields hold a
' current surface. Activate fills CurSur plus CurTin or CurGrd, CheckSetCurrent and Intersection
' refresh only CurSur and CurNam, and Deactivate clears all four, so GetTriangleAt and
' GetTriangles see a TIN only after Activate. Most name lookups scan
' CivilApplication.ActiveDocument.GetSurfaceIds ignoring case, while GetTinData, Intersection and
' ImportTin compare names exactly. File formats go through ComSurFileIO, GridSupport and
' TinSupport, and this module converts between their headers and arrays and the drawing's surface
' objects.
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Civil
Imports Autodesk.Civil.Settings
Imports DS = DotNetSupp
Imports Surface = Autodesk.Civil.DatabaseServices.Surface

Public Module Surfaces

    ''' <summary>
    ''' Name last matched by CheckSetCurrent or Intersection. An exact, case-sensitive comparison
    ''' against this value decides whether CurSur must be looked up again.
    ''' </summary>
    Private CurNam As String = ""
    ''' <summary>
    ''' Set only by Activate and cleared by Deactivate. GetTriangleAt and GetTriangles read it and
    ''' do nothing while it is Nothing.
    ''' </summary>
    Private CurTin As TinSurface = Nothing
    ''' <summary>
    ''' Set only by Activate when the matched surface is a GridSurface, and cleared by Deactivate.
    ''' </summary>
    Private CurGrd As GridSurface = Nothing
    ''' <summary>
    ''' Shared current surface read by Contours, GetPoints and Intersection. Several methods can
    ''' replace it, so its value depends on the order of calls.
    ''' </summary>
    Private CurSur As Surface = Nothing

    ''' <summary>
    ''' Result of EditorSelect. ValRes is True only when a surface id was obtained, and the other
    ''' fields are meaningful only in that case.
    ''' </summary>
    Public Structure SurfaceInfo
        Dim SurNam As String
        Dim SurDes As String
        Dim ExtBox As Extents3d
        Dim KeyNam As String
        ''' <summary>
        ''' "TIN" or "GRD" as filled by EditorSelect. This differs from the "GRID" string used by
        ''' GetNameDict and FileType.
        ''' </summary>
        Dim SurTyp As String
        Dim StoTyp As String
        Dim ObjOid As ObjectId
        Dim ValRes As Boolean
    End Structure

    ''' <summary>
    ''' Returns True and stops at the first surface whose name matches. TinSurface and GridSurface
    ''' are tested separately, so the previous CurTin or CurGrd is left untouched when the other
    ''' type matches.
    ''' </summary>
    Public Function Activate(ByVal SurNam As String) As Boolean

        Activate = False

        ' The match is case-insensitive against the drawing names.
            For Each SurOid As ObjectId In CivilApplication.ActiveDocument.GetSurfaceIds
                Dim SurObj As Surface = SurOid.GetObject(OpenMode.ForRead)
                If SurObj.Name.ToUpper = SurNam.ToUpper Then
                    CurSur = SurObj
                    If TypeOf (SurObj) Is TinSurface Then
                        CurTin = SurObj
                    ElseIf TypeOf (SurObj) Is GridSurface Then
                        CurGrd = SurObj
                    End If
                    Activate = True
                    Exit Function
                End If
            Next

    End Function

    Public Function Attach(ByVal FilNam As String) As Boolean

        Attach = False

        Dim SurNam As String = IO.Path.GetFileNameWithoutExtension(FilNam)

        ' Continues only when no surface already uses the file's base name. The dictionary from
        ' GetNameDict ignores case.
        If Not GetNameDict.ContainsKey(SurNam) Then
            Dim CurExt As String = IO.Path.GetExtension(FilNam).ToUpper
            Dim GrdExtTst As String = DS.GenSystem.ExtString(GridSupport.GrdImportFilters).ToUpper
            Dim TinExtTst As String = DS.GenSystem.ExtString(TinSupport.TinImportFilters).ToUpper
        End If

    End Function

    ''' <summary>
    ''' Finds the breakline group that contains the entity BrkOid and returns that group's
    ''' parameters under the keys MaxDis, MidOrd, WedAng and WedDis. The dictionary is empty when no
    ''' group contains the entity.
    ''' </summary>
    Public Function BreaklineData(ByVal TinObj As TinSurface, ByVal BrkOid As _
        ObjectId) As Dictionary(Of String, Double)

        Dim SurBrk As Object
        Dim AppBrk As Object
        Dim Bnd As Integer
        Dim Ent As Object
        Dim EntGrp As Object
        Dim EntOid As ObjectId
        Dim BrkPar As SurfaceOperationAddBreakline
        Dim BrkDat As New Dictionary(Of String, Double)

        ' Breaklines are walked through the COM object model because the COM group index Bnd is
        ' then used to pick the matching entry of the managed BreaklinesDefinition.
        SurBrk = TinObj.AcadObject.Breaklines
        For Bnd = 0 To SurBrk.Count - 1
            AppBrk = SurBrk(Bnd)
            EntGrp = AppBrk.BreaklineEntities
            For Each Ent In EntGrp
                ' Converts each COM entity back to an ObjectId so it can be compared with BrkOid.
                EntOid = DBObject.FromAcadObject(Ent)
                If EntOid.Equals(BrkOid) Then

                    ' Relies on the COM breakline order and BreaklinesDefinition sharing the same
                    ' index for the same group.
                    BrkPar = TinObj.BreaklinesDefinition.Item(Bnd)
                    BrkDat.Add("MaxDis", BrkPar.MaximumDistance)
                    BrkDat.Add("MidOrd", BrkPar.MidOrdinateDistance)
                    ' The weeding angle is stored exactly as BreaklinesDefinition reports it, with
                    ' no unit conversion, unlike BreaklineParms.
                    BrkDat.Add("WedAng", BrkPar.WeedingAngle)
                    BrkDat.Add("WedDis", BrkPar.WeedingDistance)

                    ' Leaves only the entity loop. The outer loop keeps scanning the remaining
                    ' breakline groups.
                    Exit For

                End If
            Next
        Next

        Return BrkDat

    End Function

    ''' <summary>
    ''' Flattens every entity of every breakline group into one list, in COM group order. An entity
    ''' used by two groups appears twice.
    ''' </summary>
    Public Function BreaklineIds(ByVal TinObj As TinSurface) As List(Of ObjectId)

        Dim SurBrk As Object
        Dim AppBrk As Object
        Dim Bnd As Integer
        Dim Ent As Object
        Dim EntGrp As Object
        Dim EntOid As ObjectId
        Dim BrkDat As New List(Of ObjectId)

        SurBrk = TinObj.AcadObject.Breaklines
        For Bnd = 0 To SurBrk.Count - 1
            AppBrk = SurBrk(Bnd)
            EntGrp = AppBrk.BreaklineEntities
            For Each Ent In EntGrp
                EntOid = DBObject.FromAcadObject(Ent)
                BrkDat.Add(EntOid)
            Next
        Next

        Return BrkDat

    End Function

    ''' <summary>
    ''' Reads the drawing's default add-breakline settings under the same four keys that
    ''' BreaklineData uses, so callers can compare defaults with a breakline's own values.
    ''' </summary>
    Public Function BreaklineParms() As Dictionary(Of String, Double)

        Dim SetBrk As SettingsCmdAddSurfaceBreaklines
        Dim BrkPar As New Dictionary(Of String, Double)

        SetBrk = CivilApplication.ActiveDocument.Settings.GetSettings _
            (Of SettingsCmdAddSurfaceBreaklines)()

        BrkPar.Add("MaxDis", SetBrk.DataOptions.SupplementingDistance.Value)
        BrkPar.Add("MidOrd", SetBrk.DataOptions.MidOrdinateDistance.Value)
        ' Only the weeding angle goes through DS.GenConvert.Rad2Deg. The three distances are
        ' stored as read.
        BrkPar.Add("WedAng", DS.GenConvert.Rad2Deg(SetBrk.DataOptions.WeedingAngle.Value))
        BrkPar.Add("WedDis", SetBrk.DataOptions.WeedingDistance.Value)

        Return BrkPar

    End Function

    ''' <summary>
    ''' Returns one point list per contour polyline extracted at ConElv. An invalid name or an
    ''' elevation outside the surface's minimum–maximum range gives an empty list, before any
    ''' transaction is started.
    ''' </summary>
    Public Function Contours(ByVal SurNam As String, ByVal ConElv As Double) As List(Of List(Of Point3d))

        Contours = New List(Of List(Of Point3d))

        If DS.GenStrings.IsValid(SurNam) Then

            ' Refreshes CurSur from SurNam so the extraction below runs on the requested surface
            ' rather than on whatever was current before.
            CheckSetCurrent(SurNam)
            Dim SurStp As GeneralSurfaceProperties = CurSur.GetGeneralProperties
            ' Exits early, so no extraction is attempted for a level the surface cannot reach. For
            ' example, with the surface between 100 and 150, a ConElv of 160 returns an empty
            ' list.
            If Not DS.GenDouble.Between(ConElv, SurStp.MinimumElevation, SurStp.MaximumElevation) Then Exit Function

            Using Tra As Transaction =
                SupExtDatabase.ActDbs.TransactionManager.StartTransaction()

                Dim ConOids As New ObjectIdCollection

                ' CurSur is read here, made current from SurNam above.
                If TypeOf (CurSur) Is TinSurface Then
                    Dim TinObj As TinSurface = CurSur
                    ConOids = TinObj.ExtractContoursAt(ConElv)
                ElseIf TypeOf (CurSur) Is GridSurface Then
                    Dim GrdObj As GridSurface = CurSur
                    ConOids = GrdObj.ExtractContoursAt(ConElv)
                End If

                If ConOids.Count > 0 Then
                    For Each ConOid As ObjectId In ConOids
                        Dim CurPoy As Polyline = ConOid.GetObject(OpenMode.ForRead)
                        ' Double.Equals is an exact comparison, so only polylines whose Elevation
                        ' is exactly ConElv are kept.
                        If CurPoy.Elevation.Equals(ConElv) Then
                            Contours.Add(SupExtTransform.GetPoints(CurPoy.ObjectId))
                        End If
                    Next
                End If

                ' Aborting rolls back the database changes made in this transaction, so the
                ' extracted polylines do not remain in the drawing. Only their point lists, copied
                ' above, survive.
                Tra.Abort()

            End Using

        End If

    End Function

    ''' <summary>
    ''' Clears the current-surface state. After this, GetTriangleAt and GetTriangles return empty
    ''' results until Activate is called again.
    ''' </summary>
    Public Sub Deactivate()

        CurTin = Nothing
        CurGrd = Nothing
        CurSur = Nothing
        CurNam = ""

    End Sub

    Public Function EditorSelect() As SurfaceInfo

        EditorSelect = New SurfaceInfo

        Dim ObjOid As ObjectId = ObjectId.Null

        ' With exactly one surface in the drawing, the user is not prompted and that surface is
        ' taken directly.
        If CivilApplication.ActiveDocument.GetSurfaceIds.Count = 1 Then
            ObjOid = CivilApplication.ActiveDocument.GetSurfaceIds(0)
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> One Surface Defined, Selection is Automatic", True)
        Else
            Dim SurOps As New PromptEntityOptions(ControlChars.Lf & "DS> Select Surface: ")
            SurOps.SetRejectMessage(ControlChars.Lf & "DS> Selection Error !")
            ' The second argument of AddAllowedClass is exactMatch. With True, only these two
            ' classes are accepted, not types derived from them.
            SurOps.AddAllowedClass(GetType(TinSurface), True)
            SurOps.AddAllowedClass(GetType(GridSurface), True)
            Dim SurRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(SurOps)
            If SurRes.Status = PromptStatus.OK Then
                ObjOid = SurRes.ObjectId
            End If
        End If

        ' ObjOid stays Null when the prompt is cancelled or fails. In that case the returned
        ' structure keeps its defaults and ValRes is False.
        If ObjOid.IsValid Then
            Dim ObjSur As Surface = ObjOid.GetObject(OpenMode.ForRead)
            EditorSelect.SurNam = ObjSur.Name
            EditorSelect.SurDes = ObjSur.Description
            EditorSelect.ExtBox = ObjSur.GeometricExtents
            EditorSelect.ObjOid = ObjOid
            If TypeOf (ObjSur) Is TinSurface Then
                EditorSelect.SurTyp = "TIN"
            ElseIf TypeOf (ObjSur) Is GridSurface Then
                EditorSelect.SurTyp = "GRD"
            End If
            EditorSelect.StoTyp = "DWG"
            EditorSelect.ValRes = True
        End If

    End Function

    ''' <summary>
    ''' Returns the surface elevation at the XY of ChkPnt. It returns -32767 when no surface has the
    ''' name or when the point lies off the surface.
    ''' </summary>
    Public Function ElevAtPoint(ByVal ChkPnt As Point3d, ByVal SurNam As String) As Double

        ElevAtPoint = -32767

        Try
            For Each SurOid As ObjectId In CivilApplication.ActiveDocument.GetSurfaceIds
                Dim SurObj As Surface = SurOid.GetObject(OpenMode.ForRead)
                If SurObj.Name.ToUpper = SurNam.ToUpper Then
                    ElevAtPoint = SurObj.FindElevationAtXY(ChkPnt.X, ChkPnt.Y)
                    Exit Function
                End If
            Next
        Catch Exc As PointNotOnEntityException
        End Try

    End Function

    ''' <summary>
    ''' Replaces the Z of each point with the named surface's elevation at its XY. Points off the
    ''' surface get NaN. Nothing is changed when SurNam is empty, invalid or matches no surface.
    ''' </summary>
    Public Sub ElevatePoints(ByRef PntLst As List(Of Point3d), Optional ByVal SurNam As String = "")

        If DS.GenStrings.IsValid(SurNam) Then

            Dim SurObj As Surface
            Dim SurOid As ObjectId
            Dim FocPnt As Point3d
            Dim PntPos As Integer
            Dim PntEle As Double

            For Each SurOid In CivilApplication.ActiveDocument.GetSurfaceIds
                SurObj = SurOid.GetObject(OpenMode.ForRead)
                If SurObj.Name.ToUpper = SurNam.ToUpper Then
                    For PntPos = 0 To PntLst.Count - 1
                        FocPnt = PntLst.Item(PntPos)
                        ' The try block wraps each point separately, so one point outside the
                        ' surface does not stop the remaining points from being processed.
                        Try
                            PntEle = SurObj.FindElevationAtXY(FocPnt.X, FocPnt.Y)
                            SupExtPoint3d.SetElevAbsolute(PntLst(PntPos), PntEle)
                        Catch Exc As PointNotOnEntityException
                            SupExtPoint3d.SetElevAbsolute(PntLst(PntPos), Double.NaN)
                        End Try
                    Next
                    ' Stops after the first matching surface, so later surfaces sharing the name,
                    ' ignoring case, are never used.
                    Exit Sub
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Writes the named surface to FilNam, with format choice OutOpt passed through to
    ''' ComSurFileIO. Lookup ignores case, and an unknown name returns False before any
    ''' transaction starts.
    ''' </summary>
    Public Function Export(ByVal SurNam As String, ByVal FilNam As String, _
        ByVal OutOpt As Integer) As Boolean

        Export = False

        Dim SurOid As ObjectId = GetObjectId(SurNam)
        If Not SurOid.IsValid Then Exit Function

        Using Tra As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            Dim SurObj As Surface = SurOid.GetObject(OpenMode.ForRead)

            If TypeOf (SurObj) Is TinSurface Then

                Dim TinObj As TinSurface = SurObj

                ' The TIN header is filled from the surface's general and TIN properties. Points
                ' are written in the sorted order built below, not in the surface's own vertex
                ' order.
                Dim TinHed As New TinSupport.OldHeader
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Obtaining Tin Surface Data ...", False)

                Dim CurSur As GeneralSurfaceProperties = TinObj.GetGeneralProperties
                Dim TinSta As TinSurfaceProperties = TinObj.GetTinProperties
                TinHed.HdrStr = ""
                TinHed.CreNam = "AlreMex Civil/Survey"
                TinHed.DesStr = TinObj.Description
                TinHed.EasMin = CurSur.MinimumCoordinateX
                TinHed.NorMin = CurSur.MinimumCoordinateY
                TinHed.EasMax = CurSur.MaximumCoordinateX
                TinHed.NorMax = CurSur.MaximumCoordinateY
                TinHed.ElvMin = CurSur.MinimumElevation
                TinHed.ElvMax = CurSur.MaximumElevation
                TinHed.NumPts = CurSur.NumberOfPoints
                TinHed.NumTri = TinSta.NumberOfTriangles

                Dim CurVrt As TinSurfaceVertex
                Dim VrtLst As New List(Of Point3d)
                For Each CurVrt In TinObj.Vertices
                    VrtLst.Add(CurVrt.Location)
                Next
                ' Sorting by XY lets the triangle loop find each vertex index by binary search.
                ' Compare3dByXY must order points the same way as Point3dByXY, otherwise
                ' BinarySearch can miss a vertex and return a negative index.
                VrtLst.Sort(AddressOf SupExtPoint3d.Point3dByXY)

                Dim CurCom As New Compare3dByXY

                Dim CurTin As TinSupport.TinTriangle
                Dim CurTri As TinSurfaceTriangle
                Dim TinTrs As New List(Of TinSupport.TinTriangle)
                For Each CurTri In TinObj.Triangles
                    CurTin = New TinSupport.TinTriangle
                    ' Each triangle corner becomes its index in the sorted VrtLst. BinarySearch
                    ' returns a negative number when the exact location is not found, and this
                    ' branch keeps that value as it is.
                    CurTin.Id1 = VrtLst.BinarySearch(CurTri.Vertex1.Location, CurCom)
                    CurTin.Id2 = VrtLst.BinarySearch(CurTri.Vertex2.Location, CurCom)
                    CurTin.Id3 = VrtLst.BinarySearch(CurTri.Vertex3.Location, CurCom)
                    TinTrs.Add(CurTin)
                Next

                Dim TinTra() As TinSupport.TinTriangle

                TinTra = TinTrs.ToArray
                Dim TinEdgs() As TinSupport.TinEdge = Nothing
                ' Derives the edge array from the header and triangle indices. The edges are then
                ' passed to WriteTinFile together with the sorted points.
                ComSurFileIO.TinEdgeSet(TinHed, TinEdgs, TinTra)
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Obtaining Tin Surface Data ... Done.", True)

                Export = ComSurFileIO.WriteTinFile(FilNam, OutOpt, TinHed, TinEdgs, TinTra, _
                                                VrtLst.ToArray, Nothing)

            ElseIf TypeOf (SurObj) Is GridSurface Then

                Dim GrdHed As New GridSupport.GridHeader

                Dim GrdObj As GridSurface = SurObj

                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Obtaining Grid Surface Data ...", False)

                Dim CurSur As GeneralSurfaceProperties = GrdObj.GetGeneralProperties
                Dim GridSta As GridSurfaceProperties = GrdObj.GetGridProperties
                GrdHed.CreNam = "AlreMex Civil/Survey"
                GrdHed.DesStr = GrdObj.Description
                GrdHed.EasMin = CurSur.MinimumCoordinateX
                GrdHed.NorMin = CurSur.MinimumCoordinateY
                GrdHed.EasMax = CurSur.MaximumCoordinateX
                GrdHed.NorMax = CurSur.MaximumCoordinateY
                GrdHed.ElvMin = CurSur.MinimumElevation
                GrdHed.ElvMax = CurSur.MaximumElevation
                GrdHed.CelWid = GridSta.SpacingX
                GrdHed.CelHgt = GridSta.SpacingY
                ' The row and column counts include both end lines of the grid. For example, a
                ' northing span of 100 with a cell height of 10 gives 100/10+1 = 11 rows.
                GrdHed.NumRow = CInt((GrdHed.NorMax - GrdHed.NorMin) / GrdHed.CelHgt + 1)
                GrdHed.NumCol = CInt((GrdHed.EasMax - GrdHed.EasMin) / GrdHed.CelWid + 1)
                ' This is the same value that ElevAtPoint uses as its not-found result. Every cell
                ' starts with it, so grid nodes without a vertex are written as this null value.
                GrdHed.NulVal = -32767
                GrdHed.Rotate = GridSta.Orientation

                Dim GrdDat(GrdHed.NumRow, GrdHed.NumCol) As Double

                Dim NumRow As Integer
                Dim NumCol As Integer
                For NumRow = 0 To GrdHed.NumRow - 1
                    For NumCol = 0 To GrdHed.NumCol - 1
                        GrdDat(NumRow, NumCol) = GrdHed.NulVal
                    Next
                Next

                Dim EasNor As Double
                Dim NorNor As Double
                Dim NumRos As Integer
                Dim NumCos As Integer

                Dim CurVtx As GridSurfaceVertex
                Dim CurLoc As Point3d
                Dim GrdVrt As GridSurfaceVertexCollection = GrdObj.GetVertices(False)
                For Each CurVtx In GrdVrt
                    CurLoc = CurVtx.Location
                    EasNor = CurLoc.X - GrdHed.EasMin
                    NorNor = CurLoc.Y - GrdHed.NorMin
                    ' Each vertex is mapped to a column and row by offset from the minimum corner
                    ' divided by the cell size. CInt rounds to the nearest integer, with halves
                    ' going to the even value, so an east offset of 29.9 with width 10 gives
                    ' column 3.
                    NumCos = CInt(EasNor / GrdHed.CelWid)
                    NumRos = CInt(NorNor / GrdHed.CelHgt)
                    GrdDat(NumRos, NumCos) = CurVtx.Location.Z
                Next

                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Obtaining Grid Surface Data ... Done.", True)

                Export = ComSurFileIO.WriteGridFile(FilNam, OutOpt, GrdHed, GrdDat)

            End If

            ' The transaction is committed even though the surface was only read.
            Tra.Commit()

        End Using

    End Function

    ''' <summary>
    ''' Name lookup ignores case through GetObjectId. An unknown name gives the empty Extents3d.
    ''' </summary>
    Public Function Extents(ByVal SurNam As String) As Extents3d

        ' The empty Extents3d is what is returned when GetObjectId finds no match.
        Extents = New Extents3d

        Dim SurOid As ObjectId = GetObjectId(SurNam)
        If Not SurOid.IsValid Then Exit Function
        Dim SurObj As Surface = SurOid.GetObject(OpenMode.ForRead)

        Extents = SurObj.GeometricExtents

    End Function

    ''' <summary>
    ''' Classifies a file by its extension against the concatenated grid and TIN import filter
    ''' extensions. It returns "GRID", "TIN", or an empty string when neither contains the
    ''' extension.
    ''' </summary>
    Public Function FileType(ByVal FilNam As String) As String

        FileType = ""
        Dim CurExt As String = IO.Path.GetExtension(FilNam).ToUpper

        Dim GrdExtTst As String = DS.GenSystem.ExtString(GridSupport.GrdImportFilters).ToUpper
        Dim TinExtTst As String = DS.GenSystem.ExtString(TinSupport.TinImportFilters).ToUpper

        ' Grid filters are tested first, so an extension listed in both filter sets is reported as
        ' "GRID".
        If GrdExtTst.Contains(CurExt) Then
            FileType = "GRID"
        ElseIf TinExtTst.Contains(CurExt) Then
            FileType = "TIN"
        End If

    End Function

    ''' <summary>
    ''' Name match ignoring case, as in Activate and ElevAtPoint. Returns ObjectId.Null when nothing
    ''' matches.
    ''' </summary>
    Public Function GetObjectId(ByVal SurNam As String) As ObjectId

        GetObjectId = ObjectId.Null

        For Each SurOid As ObjectId In CivilApplication.ActiveDocument.GetSurfaceIds
            Dim SurObj As Surface = SurOid.GetObject(OpenMode.ForRead)
            ' The first match wins. ObjectId.Null, set above, stays when nothing matches, which
            ' Export, Extents, Rename and Remove check with IsValid.
            If SurObj.Name.Equals(SurNam, StringComparison.OrdinalIgnoreCase) Then
                GetObjectId = SurObj.ObjectId
                Exit For
            End If
        Next

    End Function

    ''' <summary>
    ''' Maps each TIN or grid surface name to "TIN" or "GRID". Surfaces of any other type are left
    ''' out. Callers use ContainsKey on the result to test for name clashes ignoring case.
    ''' </summary>
    Public Function GetNameDict() As Dictionary(Of String, String)

        Dim SurLst As SortedDictionary(Of String, String) = _
            New SortedDictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        For Each CurOid As ObjectId In CivilApplication.ActiveDocument.GetSurfaceIds
            Dim CurSur As Surface = CurOid.GetObject(OpenMode.ForRead)
            If TypeOf (CurSur) Is TinSurface Then
                Call SurLst.Add(CurSur.Name, "TIN")
            ElseIf TypeOf (CurSur) Is GridSurface Then
                Call SurLst.Add(CurSur.Name, "GRID")
            End If
        Next

        ' The result is copied into a Dictionary whose key comparison ignores case under the
        ' current culture, so ContainsKey matches names regardless of case.
        Dim SurDic As New Dictionary(Of String, String)(StringComparer.CurrentCultureIgnoreCase)
        For Each KvpPai As KeyValuePair(Of String, String) In SurLst
            SurDic.Add(KvpPai.Key, KvpPai.Value)
        Next
        Return SurDic

    End Function

    ''' <summary>
    ''' Switches the current surface by name, ignoring case, then returns every vertex location of
    ''' that surface.
    ''' </summary>
    Public Function GetPoints(ByVal SurNam As String) As List(Of Point3d)

        CheckSetCurrent(SurNam)
        GetPoints = New List(Of Point3d)

        If TypeOf (CurSur) Is TinSurface Then

            Dim TinObj As TinSurface = CurSur
            For Each TinVtx As TinSurfaceVertex In TinObj.Vertices
                GetPoints.Add(TinVtx.Location)
            Next

        ElseIf TypeOf (CurSur) Is GridSurface Then

            Dim GrdObj As GridSurface = CurSur
            Dim GrdVrt As GridSurfaceVertexCollection = GrdObj.GetVertices(False)
            For Each GrdVtx As GridSurfaceVertex In GrdVrt
                GetPoints.Add(GrdVtx.Location)
            Next

        End If

    End Function

    ''' <summary>
    ''' Same as the single-argument overload, but keeps only vertices that SupExtExtents3d.Encloses
    ''' reports as inside BoxExt.
    ''' </summary>
    Public Function GetPoints(ByVal SurNam As String, ByVal BoxExt As Extents3d) As List(Of Point3d)

        CheckSetCurrent(SurNam)
        GetPoints = New List(Of Point3d)

        If TypeOf (CurSur) Is TinSurface Then

            Dim TinObj As TinSurface = CurSur
            For Each TinVtx As TinSurfaceVertex In TinObj.Vertices
                If (SupExtExtents3d.Encloses(BoxExt, TinVtx.Location, True)) Then
                    GetPoints.Add(TinVtx.Location)
                End If
            Next

        ElseIf TypeOf (CurSur) Is GridSurface Then

            Dim GrdObj As GridSurface = CurSur
            Dim GrdVrt As GridSurfaceVertexCollection = GrdObj.GetVertices(False)
            For Each GrdVtx As GridSurfaceVertex In GrdVrt
                If (SupExtExtents3d.Encloses(BoxExt, GrdVtx.Location, True)) Then
                    GetPoints.Add(GrdVtx.Location)
                End If
            Next

        End If

    End Function

    ''' <summary>
    ''' Builds a name-to-text table of statistics for any surface id. A TIN or grid type adds
    ''' type-specific rows, and a plain TinSurface or GridSurface also adds area and slope rows
    ''' computed from its triangles or cells.
    ''' </summary>
    Public Function GetStatDict(ByVal SurOid As ObjectId, Optional ByVal ExtSta As Boolean = False) As Dictionary(Of String, String)

        Dim CurDic As New Dictionary(Of String, String)

        Dim CurSur As Surface = SurOid.GetObject(OpenMode.ForRead)
        ' The type name, such as TinSurface or GridVolumeSurface, is what the Select Case below
        ' dispatches on.
        Dim SurTyp As String = DS.GenStrings.SplitLast(CurSur.GetType.ToString, "")
        Dim CurSta As GeneralSurfaceProperties = CurSur.GetGeneralProperties

        CurDic.Add("SurfaceName", CurSur.Name)
        CurDic.Add("SurfaceType", SurTyp)
        CurDic.Add("Description", CurSur.Description)
        ' The dictionary holds strings. Numeric values added without ToString, here and in the
        ' grid branch, are converted implicitly to text.
        CurDic.Add("RevisionNumber", CurSta.RevisionNumber)
        CurDic.Add("NumberOfPoints", CurSta.NumberOfPoints)
        CurDic.Add("MinNorthing", CurSta.MinimumCoordinateY.ToString("F4"))
        CurDic.Add("MinEasting", CurSta.MinimumCoordinateX.ToString("F4"))
        CurDic.Add("MaxEasting", CurSta.MaximumCoordinateX.ToString("F4"))
        CurDic.Add("MaxNorthing", CurSta.MaximumCoordinateY.ToString("F4"))
        CurDic.Add("MinElevation", CurSta.MinimumElevation.ToString("F4"))
        CurDic.Add("MaxElevation", CurSta.MaximumElevation.ToString("F4"))
        CurDic.Add("MeanElevation", CurSta.MeanElevation.ToString("F4"))

        Select Case SurTyp

            Case "TinSurface", "TinVolumeSurface"
                ' Calls GetTinProperties late-bound through CObj, so the same line serves both
                ' TinSurface and TinVolumeSurface.
                Dim TinSta As TinSurfaceProperties = CObj(CurSur).GetTinProperties
                CurDic.Add("Number of Triangles", TinSta.NumberOfTriangles)
                CurDic.Add("Maximum Triangle Area", TinSta.MaximumTriangleArea.ToString("F4"))
                CurDic.Add("Minimum Triangle Area", TinSta.MinimumTriangleArea.ToString("F4"))
                CurDic.Add("Maximum Triangle Length", TinSta.MaximumTriangleLength.ToString("F4"))
                CurDic.Add("Minimum Triangle Length", TinSta.MinimumTriangleLength.ToString("F4"))
                If SurTyp = "TinSurface" Then
                    Dim TinObj As TinSurface = CurSur
                    Dim S2dSum As Double = 0
                    Dim S3dSum As Double = 0
                    Dim SlpLst As New List(Of Double)
                    Dim S3dLst As New List(Of Double)
                    ' Sums the 2D and 3D area of every triangle and records each triangle's slope
                    ' and 3D area. The average slope below receives the 3D areas alongside the
                    ' slopes.
                    For Each TinTri As TinSurfaceTriangle In TinObj.Triangles
                        Dim TriVa1 As Point3d = TinTri.Vertex1.Location
                        Dim TriVa2 As Point3d = TinTri.Vertex2.Location
                        Dim TriVa3 As Point3d = TinTri.Vertex3.Location
                        Dim CurTri As New Triangle(TriVa1, TriVa2, TriVa3, 0)
                        S2dSum += CurTri.Area2D
                        S3dSum += CurTri.Area3D
                        S3dLst.Add(CurTri.Area3D)
                        SlpLst.Add(CurTri.Slope)
                    Next
                    CurDic.Add("2D Surface Area", S2dSum.ToString("F4"))
                    CurDic.Add("3D Surface Area", S3dSum.ToString("F4"))
                    ' TIN values are formatted with four decimals and use keys such as "2D Surface
                    ' Area". The grid branch writes unformatted values under different key
                    ' spellings, so callers must use the key of the branch that produced the
                    ' table.
                    CurDic.Add("Minimum Slope", DS.GenDouble.Minimum(SlpLst).ToString("F4"))
                    CurDic.Add("Maximum Slope", DS.GenDouble.Maximum(SlpLst).ToString("F4"))
                    CurDic.Add("Average Slope:", DS.GenDouble.Average(SlpLst, S3dLst).ToString("F4"))
                End If

            Case "GridSurface", "GridVolumeSurface"
                Dim GrdSta As GridSurfaceProperties = CObj(CurSur).GetGridProperties
                Dim CurWid As Double = CurSta.MaximumCoordinateX - CurSta.MinimumCoordinateX
                Dim CurHgt As Double = CurSta.MaximumCoordinateY - CurSta.MinimumCoordinateY
                ' Same row and column rule as Export. For example, a height of 50 with a spacing
                ' of 5 gives 11 rows.
                Dim NumRow As Integer = CInt(CurHgt / GrdSta.SpacingY + 1)
                Dim NumCol As Integer = CInt(CurWid / GrdSta.SpacingX + 1)
                CurDic.Add("CellHeight", GrdSta.SpacingY)
                CurDic.Add("CellWidth", GrdSta.SpacingX)
                CurDic.Add("Orientation", GrdSta.Orientation)
                CurDic.Add("NumberofRows", NumRow)
                CurDic.Add("NumberofColumns", NumCol)
                CurDic.Add("OverallHeight", CurHgt)
                CurDic.Add("OverallWidth", CurWid)
                If SurTyp = "GridSurface" Then
                    Dim GrdObj As GridSurface = CurSur
                    Dim SlpLst As New List(Of Double)
                    Dim S2dSum As Double = 0
                    Dim S3dSum As Double = 0
                    ' Each valid cell is split into two triangles along the bottom-left to
                    ' top-right diagonal, and both halves contribute area and an absolute slope.
                    ' Invalid cells add nothing.
                    For Each CurCel As GridSurfaceCell In GrdObj.Cells
                        If CurCel.IsValid Then
                            Dim VtxBlf As Point3d = CurCel.BottomLeftVertex.Location
                            Dim VtxTlf As Point3d = CurCel.TopLeftVertex.Location
                            Dim VtxTrg As Point3d = CurCel.TopRightVertex.Location
                            Dim VtxBrg As Point3d = CurCel.BottomRightVertex.Location
                            Dim TriAar As New Triangle(VtxBlf, VtxTlf, VtxTrg, 0)
                            Dim TriBar As New Triangle(VtxTrg, VtxBrg, VtxBlf, 0)
                            S2dSum += TriAar.Area2D
                            S2dSum += TriBar.Area2D
                            S3dSum += TriAar.Area3D
                            S3dSum += TriBar.Area3D
                            SlpLst.Add(Math.Abs(TriAar.Slope))
                            SlpLst.Add(Math.Abs(TriBar.Slope))
                        End If
                    Next
                    CurDic.Add("2dSurfaceArea", S2dSum.ToString)
                    CurDic.Add("3dSurface Area", S3dSum.ToString)
                    CurDic.Add("Minimum Slope", DS.GenDouble.Minimum(SlpLst).ToString)
                    CurDic.Add("Maximum Slope", DS.GenDouble.Maximum(SlpLst).ToString)
                    CurDic.Add("Average Slope", DS.GenDouble.Average(SlpLst).ToString)
                    CurDic.Add("Median Slope", DS.GenDouble.Median(SlpLst).ToString)
                End If

        End Select

        Return CurDic

    End Function

    ''' <summary>
    ''' Fills the ByRef outputs with a TIN surface's header, vertex array, triangle index array,
    ''' edge array and one border point chain. The name match here is case-sensitive.
    ''' </summary>
    Public Sub GetTinData(ByVal SurNam As String, ByRef TinHed As TinSupport.OldHeader, ByRef TinPts() As Point3d, _
ByRef TinTri() As TinSupport.TinTriangle, ByRef TinEdg() As TinSupport.TinEdge, _
ByRef BdrPts() As Point3d)

        Dim SurObj As Surface = Nothing
        For Each SurOid As ObjectId In CivilApplication.ActiveDocument.GetSurfaceIds
            Dim SurTmp As Surface = SurOid.GetObject(OpenMode.ForRead)
            If SurTmp.Name = SurNam Then
                SurObj = SurTmp
                Exit For
            End If
        Next

        Dim TinSur As TinSurface = SurObj
        Dim TinStp As GeneralSurfaceProperties = TinSur.GetGeneralProperties
        Dim TinSta As TinSurfaceProperties = CObj(SurObj).GetTinProperties

        TinHed.HdrStr = ""
        TinHed.CreNam = "AlreMex Civil/Survey"
        TinHed.DesStr = TinSur.Description
        TinHed.EasMin = TinStp.MinimumCoordinateX
        TinHed.NorMin = TinStp.MinimumCoordinateY
        TinHed.EasMax = TinStp.MaximumCoordinateX
        TinHed.NorMax = TinStp.MaximumCoordinateY
        TinHed.ElvMin = TinStp.MinimumElevation
        TinHed.ElvMax = TinStp.MaximumElevation
        TinHed.NumPts = TinStp.NumberOfPoints
        TinHed.NumTri = TinSta.NumberOfTriangles

        Dim TinPtL As New List(Of Point3d)
        For Each TinVtx As TinSurfaceVertex In TinSur.Vertices
            TinPtL.Add(TinVtx.Location)
        Next

        TinPts = TinPtL.ToArray

        Dim TinTrL As New List(Of TinSupport.TinTriangle)
        For Each TinTri1 As TinSurfaceTriangle In TinSur.Triangles
            Dim TinTri2 As New TinSupport.TinTriangle
            ' IndexOf compares full 3D locations and scans the whole list for each corner, so the
            ' cost grows with vertices times triangles. Indices refer to TinPts in the surface's
            ' own vertex order.
            TinTri2.Id1 = TinPtL.IndexOf(TinTri1.Vertex1.Location)
            TinTri2.Id2 = TinPtL.IndexOf(TinTri1.Vertex2.Location)
            TinTri2.Id3 = TinPtL.IndexOf(TinTri1.Vertex3.Location)
            TinTrL.Add(TinTri2)
        Next

        TinTri = TinTrL.ToArray

        ComSurFileIO.TinEdgeSet(TinHed, TinEdg, TinTri)

        Dim SegLst As New List(Of Segment)
        For EdgPos As Integer = 0 To TinEdg.Length - 1
            ' Edges whose Int flag is False are collected as border segments. Joining them below
            ' gives the outer outline.
            If Not TinEdg(EdgPos).Int Then
                Dim EdgV1 As Point3d = TinPtL(TinEdg(EdgPos).Id1)
                Dim EdgV2 As Point3d = TinPtL(TinEdg(EdgPos).Id2)
                SegLst.Add(New Segment(EdgV1, EdgV2, 0))
            End If
        Next

        ' Only the first chain returned by JoinVectors is kept, so any further separate border
        ' loops are dropped.
        BdrPts = SegmentList.JoinVectors(SegLst)(0).ToArray

        TinSur = Nothing

    End Sub

    ''' <summary>
    ''' Uses CurTin, which only Activate sets. It returns Nothing when no TIN is active or when the
    ''' point is outside the TIN, because every exception is swallowed.
    ''' </summary>
    Public Function GetTriangleAt(ByVal ChkPnt As Point3d, ByVal SurNam As String) As Triangle

        GetTriangleAt = Nothing

        If CurTin IsNot Nothing Then
            Try
                Dim CurTri As TinSurfaceTriangle = CurTin.FindTriangleAtXY(ChkPnt.X, ChkPnt.Y)
                GetTriangleAt = New Triangle(CurTri.Vertex1.Location, CurTri.Vertex2.Location, _
                    CurTri.Vertex3.Location, 0)
            Catch Exc As Exception
            End Try
        End If

    End Function

    ''' <summary>
    ''' Copies every triangle of CurTin into a Triangle list. The list is empty until Activate has
    ''' selected a TIN.
    ''' </summary>
    Public Function GetTriangles(ByVal SurNam As String) As List(Of Triangle)

        GetTriangles = New List(Of Triangle)

        If CurTin IsNot Nothing Then
            For Each CurTri As TinSurfaceTriangle In CurTin.Triangles
                GetTriangles.Add(New Triangle(CurTri.Vertex1.Location, _
                    CurTri.Vertex2.Location, CurTri.Vertex3.Location, 0))
            Next
        End If

    End Function

    Public Function Import(ByVal FilNam As String, Optional ByVal SurNam As String = "") As Boolean

        Import = False

        ' Without a name, the file's base name in upper case is used. For example, "ground.xml"
        ' becomes GROUND.
        If SurNam = "" Then SurNam = IO.Path.GetFileNameWithoutExtension(FilNam).ToUpper

        ' Refuses to import over an existing surface name, ignoring case, and reports this on the
        ' command line.
        If GetNameDict.ContainsKey(SurNam) Then
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Surface Import Error, [" & SurNam & "] Already Exists !!!", True)
            Exit Function
        End If

        ' An unrecognised extension matches neither case, so False is returned.
        Select Case FileType(FilNam)
            Case "GRID" : Import = Surfaces.ImportGrid(FilNam, SurNam)
            Case "TIN" : Import = Surfaces.ImportTin(FilNam, SurNam)
        End Select

    End Function

    ''' <summary>
    ''' Creates a grid surface from a file. An .ASC file goes through the built-in DEM import, and
    ''' every other format is read by ComSurFileIO and rebuilt point by point. Only the second path
    ''' returns True.
    ''' </summary>
    Public Function ImportGrid(ByVal FilNam As String, ByVal SurNam As String, _
                               Optional ByVal SurDes As String = "") As Boolean

        ImportGrid = False

        If IO.Path.GetExtension(FilNam).ToUpper = ".ASC" Then

            Dim ImpGrd As ObjectId = GridSurface.CreateFromDEM(SupExtDatabase.ActDbs, FilNam)

            Dim GrdSur As GridSurface = ImpGrd.GetObject(OpenMode.ForWrite)
            ' The snapshot is taken before the DEM file definitions are removed. RebuildSnapshot
            ' then restores the surface from the captured data rather than from the file.
            GrdSur.CreateSnapshot()
            For FilPos As Integer = 0 To GrdSur.DEMFilesDefinition.Count - 1
                GrdSur.DEMFilesDefinition.RemoveAt(FilPos)
            Next
            GrdSur.RebuildSnapshot()
            GrdSur.Name = SurNam
            If DS.GenStrings.IsValid(SurDes) Then
                GrdSur.Description = SurDes
            Else
                GrdSur.Description = "Created by AlreMex C3DTools"
            End If

        Else

            Dim GridHd1 As New GridSupport.GridHeader
            Dim GridDat(,) As Double = Nothing

            ' A failed file read returns False before any surface is created.
            If Not ComSurFileIO.ReadGridFile(FilNam, GridHd1, GridDat, False) Then Exit Function
            Dim TimBeg As DateTime = Now
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Importing Grid (Coordinate Mode) ... ", False)
            DS.GenSystem.DoEvents()

            Dim Civ1 As CivilDocument = CivilApplication.ActiveDocument
            ' Makes sure a surface style named "Border Only" exists, creating it if needed, so its
            ' id can be passed to GridSurface.Create.
            If Not Civ1.Styles.SurfaceStyles.Contains("Border Only") _
                Then Civ1.Styles.SurfaceStyles.Add("Border Only")
            Dim BndSty As ObjectId = Civ1.Styles.SurfaceStyles("Border Only")

            Dim GrdOid As ObjectId = GridSurface.Create _
                (SurNam, GridHd1.CelWid, GridHd1.CelHgt, GridHd1.Rotate, BndSty)
            Dim NewGrd As GridSurface = GrdOid.GetObject(OpenMode.ForWrite)
            NewGrd.Description = "Created by AlreMex C3DTools"
            NewGrd.CreateSnapshot()
            NewGrd.RebuildSnapshot()
            Dim NumRow As Integer
            Dim NumCol As Integer

            Dim PrcPct As Integer
            Dim Pre_Pct As Integer

            For NumRow = 0 To GridHd1.NumRow - 1
                For NumCol = 0 To GridHd1.NumCol - 1
                    ' Cells holding the header's null value are skipped, so they stay empty in the
                    ' new surface. GridLocation takes column then row, the reverse of the array's
                    ' index order.
                    If GridDat(NumRow, NumCol) <> GridHd1.NulVal Then
                        Dim GridLoc As New Autodesk.Civil.DatabaseServices.GridLocation(NumCol, NumRow)
                        NewGrd.AddPoint(GridLoc, GridDat(NumRow, NumCol))
                    End If
                Next
                ' The percentage is recalculated after each row, and the status bar is updated
                ' only when the whole number changes. For example, with 200 rows, row 50 gives
                ' CInt(50/200*100) = 25.
                PrcPct = CInt(NumRow / GridHd1.NumRow * 100)
                If PrcPct <> Pre_Pct Then
                    SupExtEditor.SetStatus(SupExtEditor.ActEdt, PrcPct & "% Complete")
                    DS.GenSystem.DoEvents()
                    Pre_Pct = PrcPct
                End If
            Next

            NewGrd.Rebuild()
            SupExtEditor.SetStatus(SupExtEditor.ActEdt, "")

            ' Points were added at grid indices. This displacement moves the whole surface to the
            ' file's minimum easting and northing.
            NewGrd.TransformBy(Autodesk.AutoCAD.Geometry.Matrix3d.Displacement _
                (New Autodesk.AutoCAD.Geometry.Vector3d(GridHd1.EasMin, GridHd1.NorMin, 0)))
            SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Importing Grid (Coordinate Mode) ... " & _
                Now.Subtract(TimBeg).TotalSeconds.ToString("0.000 Seconds"), True)
            DS.GenSystem.DoEvents()

            ImportGrid = True

        End If

    End Function

    ''' <summary>
    ''' Imports a LandXML file through the Civil 3D COM interface, then applies the basic style,
    ''' clears the surface's operations, snapshots it and renames it. It returns True only if a
    ''' surface with the imported name is found.
    ''' </summary>
    Public Function ImportTin(ByVal FilNam As String, ByVal SurNam As String, _
                              Optional ByVal SurDes As String = "") As Boolean

        Dim CurDoc As CivilDocument
        Dim CadApp As Object
        Dim CurApp As Object
        Dim CurSur As Object
        Dim SurObj As Object

        ImportTin = False

        If SurNam = "" Then SurNam = IO.Path.GetFileNameWithoutExtension(FilNam).ToUpper

        CurDoc = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
        If Not CurDoc.Styles.SurfaceStyles.Contains("Border Only") _
            Then CurDoc.Styles.SurfaceStyles.Add("Border Only")

        CadApp = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        ' CivCommon.CivAppStr selects the COM interface object whose ActiveDocument.Surfaces
        ' exposes ImportXML.
        CurApp = CadApp.GetInterfaceObject(CivCommon.CivAppStr)
        CurSur = CurApp.ActiveDocument.Surfaces
        SurObj = CurSur.ImportXML(FilNam)

        Dim SurOid As ObjectId
        Dim SurTin As TinSurface

        For Each SurOid In CurDoc.GetSurfaceIds
            Dim SurTmp As Surface = SurOid.GetObject(OpenMode.ForWrite)
            If SurTmp.Name = SurObj.Name Then
                SurTmp.StyleId = CivCommon.SurfaceStyleBasicId(CurDoc)
                SurTin = SurTmp
                ' Operations are removed from the last index down, so removing one does not shift
                ' the indices still to be visited.
                For OpnPos As Integer = SurTin.Operations.Count - 1 To 0 Step -1
                    SurTin.Operations.RemoveAt(OpnPos)
                Next
                ' The snapshot is taken after the operations are cleared, so the surface keeps its
                ' data without them.
                SurTmp.CreateSnapshot()
                SurTmp.Name = SurNam
                If DS.GenStrings.IsValid(SurDes) Then SurTmp.Description = SurDes
                ImportTin = True
            End If
        Next

    End Function

    ''' <summary>
    ''' Casts a ray from PriPnt toward SecPnt and returns the first hit on the named surface. It
    ''' returns the origin Point3d when there is no surface or no hit, or when the call throws.
    ''' </summary>
    Public Function Intersection(ByVal SurNam As String, _
        ByVal PriPnt As Point3d, ByVal SecPnt As Point3d) As Point3d

        Intersection = New Point3d

        ' Both the cache test and the name lookup are case-sensitive. Only CurSur and CurNam are
        ' updated, and CurTin and CurGrd keep their values.
        If Not SurNam = CurNam Then
            For Each SurOid As ObjectId In CivilApplication.ActiveDocument.GetSurfaceIds
                Dim SurObj As Surface = SurOid.GetObject(OpenMode.ForRead)
                If SurObj.Name = SurNam Then
                    CurNam = SurNam
                    CurSur = SurObj
                    Exit For
                End If
            Next
        End If

        If CurSur IsNot Nothing Then
            Try
                ' Only the direction from PriPnt to SecPnt is used. Its length is normalised away,
                ' so SecPnt just sets the aim.
                Dim CurVec As Vector3d = PriPnt.GetVectorTo(SecPnt).GetNormal
                Intersection = CurSur.GetIntersectionPoint(PriPnt, CurVec)
            Catch Exc As PointNotOnEntityException
            Catch Exc As ArgumentException
            End Try
        End If

    End Function

    ''' <summary>
    ''' Returns the plan border of a TIN or grid surface flattened to Z 0. The border polylines that
    ''' ExtractBorder adds to the drawing are erased once their points are read.
    ''' </summary>
    Public Function OuterBorder(ByVal SurOid As ObjectId) As List(Of Point3d)

        OuterBorder = New List(Of Point3d)

        Dim CurSur As Surface = SurOid.GetObject(OpenMode.ForRead)
        Dim BdrOid As ObjectIdCollection = Nothing

        If TypeOf (CurSur) Is TinSurface Then
            Dim TinObj As TinSurface = CurSur
            BdrOid = TinObj.ExtractBorder(SurfaceExtractionSettingsType.Plan)
        ElseIf TypeOf (CurSur) Is GridSurface Then
            Dim GrdObj As GridSurface = CurSur
            BdrOid = GrdObj.ExtractBorder(SurfaceExtractionSettingsType.Plan)
        End If

        If BdrOid.Count > 0 Then
            Dim BdrPoy As Autodesk.AutoCAD.DatabaseServices.Entity = BdrOid(0).GetObject(OpenMode.ForRead)
            ' Only the first extracted border entity is read. Points from any further entities are
            ' not returned, but those entities are erased too.
            OuterBorder = SupExtPoint3d.Flattened(SupExtEntity.Points(BdrPoy, 0), 0)
            SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, SupExtObjectId.ToList(BdrOid))
        End If

    End Function

    ''' <summary>
    ''' Reads points from point cloud, grid and TIN files into one list, picking the reader by
    ''' extension. Files with unmatched extensions are skipped.
    ''' </summary>
    Public Function QuickCollect(ByVal FilLst As List(Of String)) As List(Of Point3d)

        QuickCollect = New List(Of Point3d)

        If FilLst.Count > 0 Then

            For Each CurFil As String In FilLst
                ' Select Case True takes the first matching filter, so cloud filters win over grid
                ' filters, and grid filters win over TIN filters.
                Select Case True
                    Case DS.GenSystem.ExtContains(CloudSupport.CldImportFilters, IO.Path.GetExtension(CurFil))
                        Using PntCld As New CloudFile
                            PntCld.Import(CurFil, False)
                            QuickCollect.AddRange(PntCld.Points(1))
                        End Using
                    Case DS.GenSystem.ExtContains(GridSupport.GrdImportFilters, IO.Path.GetExtension(CurFil))
                        Dim GrdVur As New GridFile
                        GrdVur.Import(CurFil, False)
                        QuickCollect.AddRange(GrdVur.Points.ToArray)
                        GrdVur = Nothing
                    Case DS.GenSystem.ExtContains(TinSupport.TinImportFilters, IO.Path.GetExtension(CurFil))
                        Dim TinVur As New TinFile
                        TinVur.Import(CurFil, False)
                        QuickCollect.AddRange(TinVur.Points.ToArray)
                        TinVur = Nothing
                End Select
            Next CurFil

        End If

    End Function

    ''' <summary>
    ''' Builds a TIN named SurNam from raw points, removing duplicates first so repeated locations
    ''' do not reach AddVertices. The list passed in is changed by that purge.
    ''' </summary>
    Public Function QuickMakeTin(ByVal PntLst As List(Of Point3d), ByVal SurNam As String) As Boolean
        QuickMakeTin = False
        SupExtPoint3d.PurgeDups(PntLst, False)
        Dim ActDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim ActDbs As Database = Autodesk.AutoCAD.ApplicationServices.Core _
            .Application.DocumentManager.MdiActiveDocument.Database
        Using Tra As Transaction = ActDbs.TransactionManager.StartTransaction
            If Not (Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument _
                    .Styles.SurfaceStyles.Contains("Border Only")) Then
                Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument _
                    .Styles.SurfaceStyles.Add("Border Only")
            End If
            Dim SurStl As ObjectId = Autodesk.Civil.ApplicationServices.CivilApplication _
                                     .ActiveDocument.Styles.SurfaceStyles("Border Only")
            ' The "Border Only" style, created above if missing, is used for the new surface.
            Dim OutId As ObjectId = TinSurface.Create(SurNam, SurStl)
            Dim CilSur As TinSurface = OutId.GetObject(OpenMode.ForWrite)
            CilSur.Description = "Imported Using AlreMex Mass Points Processor"
            CilSur.AddVertices(SupExtPntCollection.ToCollection(PntLst))
            ' Rebuild runs before Commit so the surface is triangulated from the added vertices
            ' when the transaction ends.
            CilSur.Rebuild()
            Tra.Commit()
        End Using
        QuickMakeTin = True
    End Function

    ''' <summary>
    ''' Builds a TIN from triangles by writing them to a temporary LandXML file and importing it. It
    ''' succeeds only if exactly one new surface results, which is then renamed and described.
    ''' </summary>
    Public Function QuickMakeTin(ByVal TriLst As List(Of Triangle), ByVal SurNam As String) As Boolean

        QuickMakeTin = False

        Dim TmpFil As String = IO.Path.GetTempPath & "tempfile.xml"

        If TriangleList.WriteXML(TriLst, TmpFil, "") Then
            ' ImportXML returns the ids of surfaces whose names did not exist before the import. A
            ' count other than one leaves the result False.
            Dim TriOid As List(Of ObjectId) = ImportXML(TmpFil)
            If TriOid.Count = 1 Then
                Dim TriSur As Surface = TriOid.Item(0).GetObject(OpenMode.ForWrite)
                TriSur.Name = SurNam
                TriSur.Description = "Split Solid " & DS.GenDateTime.DateTimeKey(Nothing)
                QuickMakeTin = True
            End If
        End If

        ' The temporary file is deleted whether or not the write and import succeeded.
        IO.File.Delete(TmpFil)

        Return QuickMakeTin

    End Function

    ''' <summary>
    ''' Rejects a new name already used, ignoring case. The old name is matched ignoring case, and
    ''' an unknown old name gives False.
    ''' </summary>
    Public Function Rename(ByVal OldNam As String, ByVal NewNam As String) As Boolean

        Rename = False
        ' Checked before looking up the old name, so a rename onto any existing name, including
        ' the old name in different case, returns False.
        If GetNameDict.ContainsKey(NewNam) Then Exit Function

        Dim SurOid As ObjectId = GetObjectId(OldNam)
        If Not SurOid.IsValid Then Exit Function
        Dim SurObj As Surface = SurOid.GetObject(OpenMode.ForWrite)
        SurObj.Name = NewNam

        Rename = True

    End Function

    ''' <summary>
    ''' Erases the surface found by name, ignoring case. An unknown name gives False.
    ''' </summary>
    Public Function Remove(ByVal SurNam As String) As Boolean

        Remove = False

        Dim SurOid As ObjectId = GetObjectId(SurNam)
        If Not SurOid.IsValid Then Exit Function
        Dim SurObj As Surface = SurOid.GetObject(OpenMode.ForWrite)
        SurObj.Erase()

        Return True

    End Function

    ''' <summary>
    ''' Samples the named surface along the polyline through PntLst's XY points and returns the
    ''' sampled 3D points. The list is empty when no surface matches.
    ''' </summary>
    Public Function Samples(ByVal SurNam As String, ByVal PntLst As List(Of Point3d)) As List(Of Point3d)

        Samples = New List(Of Point3d)
        Dim ActDoc As CivilDocument = CivilApplication.ActiveDocument

        For Each SurOid As ObjectId In ActDoc.GetSurfaceIds
            Dim CurSur As Surface = SurOid.GetObject(OpenMode.ForRead)
            If CurSur.Name.ToUpper.Equals(SurNam.ToUpper) Then
                Dim IniOid As ObjectId = ObjectId.Null
                Using CurTra As Transaction = SupExtDatabase.ActDbs _
                                              .TransactionManager.StartTransaction
                    Dim Curspc As BlockTableRecord = SupExtDatabase.ModelSpace _
                                                     (SupExtDatabase.ActDbs, OpenMode.ForWrite)
                    ' A temporary polyline is added to model space because SampleElevations takes
                    ' an entity id, not a point list.
                    Dim CurPoy As New Polyline(PntLst.Count)
                    For PntPos As Integer = 0 To PntLst.Count - 1
                        CurPoy.AddVertexAt(PntPos, SupExtPoint3d.To2D(PntLst(PntPos)), 0, 0, 0)
                    Next
                    Curspc.AppendEntity(CurPoy)
                    CurTra.AddNewlyCreatedDBObject(CurPoy, True)
                    If TypeOf (CurSur) Is TinSurface Then
                        Dim TinSur As TinSurface = CurSur
                        Samples = SupExtPntCollection.ToList3D(TinSur.SampleElevations(CurPoy.ObjectId))
                    ElseIf TypeOf (CurSur) Is GridSurface Then
                        Dim GrdSur As GridSurface = CurSur
                        Samples = SupExtPntCollection.ToList3D(GrdSur.SampleElevations(CurPoy.ObjectId))
                    End If
                    ' The abort removes the temporary polyline. The sampled points have already
                    ' been copied into the result.
                    CurTra.Abort()
                End Using
            End If
        Next

    End Function

    ''' <summary>
    ''' Returns the slope at a surface slope label, scaled by 100. For example, a raw slope of
    ''' 0.0234 becomes 2.34, or 2.3 with NumDec 1. Label types other than the two handled here give
    ''' 0.
    ''' </summary>
    Public Function SlopeOf(ByRef SurObj As Surface, ByVal LabObj As SurfaceSlopeLabel, _
                            Optional ByVal NumDec As Integer = -1) As Double

        SlopeOf = 0

        If LabObj.SlopeLabelType = SurfaceSlopeLabelType.AtPoint Then
            SlopeOf = DS.GenDouble.MultiplyBy(SurObj.FindSlopeAtXY(LabObj.Location.X, LabObj.Location.Y), 100)
        ElseIf LabObj.SlopeLabelType = SurfaceSlopeLabelType.AtPointToPoint Then
            ' For a point-to-point label, both label locations take their elevations from the
            ' surface, and the slope is measured between those two 3D points.
            Dim PntFst As Point3d = SupExtPoint2d.To3D(LabObj.Location)
            Dim PntSec As Point3d = SupExtPoint2d.To3D(LabObj.Location2)
            SupExtPoint3d.SetElevAbsolute(PntFst, SurObj.FindElevationAtXY(PntFst.X, PntFst.Y))
            SupExtPoint3d.SetElevAbsolute(PntSec, SurObj.FindElevationAtXY(PntSec.X, PntSec.Y))
            SlopeOf = DS.GenDouble.MultiplyBy(SupExtPoint3d.SlopeTo(PntFst, PntSec), 100)
        End If

        ' Any NumDec below 0, including the default -1, leaves the value unrounded.
        If NumDec > -1 Then SlopeOf = Math.Round(SlopeOf, NumDec)

    End Function

    ''' <summary>
    ''' Compares names with exact case, and on a change reloads only CurSur and CurNam (looked up
    ''' ignoring case).
    ''' </summary>
    Private Sub CheckSetCurrent(ByVal SurNam As String)

        ' Because the comparison here is case-sensitive, a name differing only in case triggers a
        ' fresh lookup even though it finds the same surface.
        If Not SurNam.Equals(CurNam) Then
            Dim SurObj As Surface = GetObjectId(SurNam).GetObject(OpenMode.ForRead)
            CurSur = SurObj
            CurNam = SurNam
        End If

    End Sub

    ''' <summary>
    ''' Collects the points of entities carrying XData under AppNam. Each entry is paired with the
    ''' integer held in the second XData value. Entities can optionally be limited to a
    ''' comma-separated list of layer names, compared in upper case.
    ''' </summary>
    Public Function GetTaggedData(ByVal ObjLst As List(Of ObjectId), ByVal AppNam As String, _
                             Optional ByVal LayNam As String = "") _
                             As List(Of KeyValuePair(Of Integer, List(Of Point3d)))

        ' Make List of recognised Layer Names
        Dim LayLst As New List(Of String)
        ' Layer names are upper-cased here and entity layers are upper-cased below, so the layer
        ' filter ignores case.
        If DS.GenStrings.IsValid(LayNam) Then LayLst.AddRange(LayNam.ToUpper.Split(","c))

        ' Create Return Object
        Dim SamLst As New List(Of KeyValuePair(Of Integer, List(Of Point3d)))

        ' Check AppId in Database
        If SupExtDatabase.HasAppId(SupExtDatabase.ActDbs, AppNam) Then

            ' If Input List is Nothing, fill it with relevant objects
            Dim SamOid As New List(Of ObjectId)
            ' A list that is Nothing means "search the drawing", while an empty list yields no
            ' results at all.
            If ObjLst IsNot Nothing Then
                If ObjLst.Count > 0 Then
                    SamOid.AddRange(ObjLst.ToArray)
                End If
            Else

                ' Define XData Filter
                Dim VtpLst As New List(Of TypedValue)
                ' Group code 1001 holds the registered application name of an XData block, so this
                ' selects every entity with XData for AppNam.
                VtpLst.Add(New TypedValue(1001, AppNam))
                Dim CurSst As New SelectionFilter(VtpLst.ToArray)

                ' Run Selection and if Successful, Add to SamOid
                Dim CurSsr As PromptSelectionResult = SupExtEditor.ActEdt _
                                                      .SelectAll(New SelectionFilter(VtpLst.ToArray))

                If CurSsr.Value IsNot Nothing Then
                    SamOid.AddRange(CurSsr.Value.GetObjectIds)
                End If

            End If

            ' Run Through SamOid, Filter Records and Read Samples, Add to SamLst
            For Each SamEnt As ObjectId In SamOid
                Dim AppMod() As Short = Nothing
                Dim AppVlu() As Object = Nothing
                Dim CurEnt As Autodesk.AutoCAD.DatabaseServices.Entity = SamEnt.GetObject(OpenMode.ForRead)

                ' Do LayerNames first
                Dim LayOky As Boolean = True
                If DS.GenStrings.IsValid(LayNam) Then LayOky = LayLst.Contains(CurEnt.Layer.ToUpper)

                ' If Layer OK, Check Xdata for AppName and Obtain Points
                If LayOky Then
                    ' XdataGet must succeed before the points are read. AppVlu(1), the value after
                    ' the application name, is converted to the Integer key.
                    If SupExtEntity.XdataGet(CurEnt, AppNam, AppMod, AppVlu) Then
                        Dim EntPts As List(Of Point3d) = SupExtEntity.Points(CurEnt, 0)
                        SamLst.Add(New KeyValuePair(Of Integer, List(Of Point3d))(AppVlu(1), EntPts))
                    End If
                End If

            Next

        End If

        ' Return Results
        Return SamLst

    End Function

    ''' <summary>
    ''' Writes a TIN surface to FilNam in the format OutOpt, using the same steps as the TIN branch
    ''' of Export. It also reports elapsed time, and falls back to a linear search when the binary
    ''' search misses a vertex.
    ''' </summary>
    Public Function TinExport(ByVal TinObj As TinSurface, ByVal FilNam As String, ByVal OutOpt As Integer) As Boolean

        TinExport = False

        Dim TimStr As DateTime

        Dim TinHed As New TinSupport.OldHeader
        TimStr = Now

        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Obtaining Tin ...", False)

        Dim CurSur As GeneralSurfaceProperties = TinObj.GetGeneralProperties
        Dim TinSta As TinSurfaceProperties = TinObj.GetTinProperties
        TinHed.HdrStr = ""
        TinHed.CreNam = "AlreMex Civil/Survey"
        TinHed.DesStr = TinObj.Description
        TinHed.EasMin = CurSur.MinimumCoordinateX
        TinHed.NorMin = CurSur.MinimumCoordinateY
        TinHed.EasMax = CurSur.MaximumCoordinateX
        TinHed.NorMax = CurSur.MaximumCoordinateY
        TinHed.ElvMin = CurSur.MinimumElevation
        TinHed.ElvMax = CurSur.MaximumElevation
        TinHed.NumPts = CurSur.NumberOfPoints
        TinHed.NumTri = TinSta.NumberOfTriangles

        SupExtEditor.EchoString _
            (SupExtEditor.ActEdt, "DS> Obtaining Tin Points ...", False)

        Dim CurVrt As TinSurfaceVertex
        Dim VrtLst As New List(Of Point3d)
        For Each CurVrt In TinObj.Vertices
            VrtLst.Add(CurVrt.Location)
        Next

        SupExtEditor.EchoString _
            (SupExtEditor.ActEdt, "DS> Obtaining Tin Points, Sorting ...", False)

        VrtLst.Sort(AddressOf SupExtPoint3d.Point3dByXY)

        SupExtEditor.EchoString _
            (SupExtEditor.ActEdt, "DS> Obtaining Tin Points, Sorting, Triangles ...", False)

        Dim CurTin As TinSupport.TinTriangle
        Dim CurTri As TinSurfaceTriangle
        Dim TinTrs As New List(Of TinSupport.TinTriangle)

        Dim CurCom As New Compare3dByXY

        For Each CurTri In TinObj.Triangles
            CurTin = New TinSupport.TinTriangle
            CurTin.Id1 = VrtLst.BinarySearch(CurTri.Vertex1.Location, CurCom)
            CurTin.Id2 = VrtLst.BinarySearch(CurTri.Vertex2.Location, CurCom)
            CurTin.Id3 = VrtLst.BinarySearch(CurTri.Vertex3.Location, CurCom)
            ' A negative BinarySearch result means the sorted search missed this location. IndexOf
            ' then scans the list for an exact 3D match, so the index stays consistent with
            ' VrtLst.
            If CurTin.Id1 < 0 Then CurTin.Id1 = _
                VrtLst.IndexOf(CurTri.Vertex1.Location)
            If CurTin.Id2 < 0 Then CurTin.Id2 = _
                VrtLst.IndexOf(CurTri.Vertex2.Location)
            If CurTin.Id3 < 0 Then CurTin.Id3 = _
                VrtLst.IndexOf(CurTri.Vertex3.Location)
            TinTrs.Add(CurTin)
        Next
        CurCom = Nothing

        Dim TinTra() As TinSupport.TinTriangle
        TinTra = TinTrs.ToArray

        TinExport = True

        Dim TinEdgs() As TinSupport.TinEdge = Nothing
        ComSurFileIO.TinEdgeSet(TinHed, TinEdgs, TinTra)
        SupExtEditor.EchoString _
            (SupExtEditor.ActEdt, "DS> Obtaining Tin Points, Sorting, Triangles ... " & _
             Now.Subtract(TimStr).TotalSeconds.ToString("0.0000 Seconds"), True)
        DS.GenSystem.DoEvents()

        SupExtEditor.EchoString _
            (SupExtEditor.ActEdt, "DS> Writing Tin Export File ...", False)

        ' The True set above is overwritten by the writer's result, so the return value reflects
        ' the file write.
        TinExport = ComSurFileIO.WriteTinFile(FilNam, OutOpt, TinHed, TinEdgs, _
                                                       TinTra, VrtLst.ToArray, Nothing)
        SupExtEditor.EchoString _
            (SupExtEditor.ActEdt, "DS> Writing Tin Export File ... Done.", True)

    End Function

    ''' <summary>
    ''' Imports a LandXML file through the COM surfaces collection and prepares every surface whose
    ''' name did not exist before. The preparation sets the basic style, clears operations, takes a
    ''' snapshot and rebuilds it. It returns the ids of those surfaces.
    ''' </summary>
    Private Function ImportXML(ByVal XmlFil As String) As List(Of ObjectId)

        ImportXML = New List(Of ObjectId)
        Dim CurDbs As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim CurDoc As CivilDocument = CivilApplication.ActiveDocument

        ' Names are recorded before the import so that new surfaces can be told apart afterwards
        ' by exact-case name comparison.
        Dim SurLst As New List(Of String)
        For Each SurOid As ObjectId In CurDoc.GetSurfaceIds
            Dim CurSur As Surface = SurOid.GetObject(OpenMode.ForRead)
            SurLst.Add(CurSur.Name)
        Next

        Dim CurApp As Object = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        Dim GetApp As Object = CurApp.GetInterfaceObject(CivCommon.CivAppStr)
        Dim CivSur As Object = GetApp.ActiveDocument.Surfaces
        CivSur.ImportXML(XmlFil)

        For Each CurOid As ObjectId In CurDoc.GetSurfaceIds
            Dim RepSur As Surface = CurOid.GetObject(OpenMode.ForWrite)
            If Not SurLst.Contains(RepSur.Name) Then
                RepSur.StyleId = CivCommon.SurfaceStyleBasicId(CurDoc)
                RepSur.Rebuild()
                ' Each new surface is treated as a TinSurface to reach its operations list.
                Dim TinObj As TinSurface = RepSur
                For OpsPos As Integer = TinObj.Operations.Count - 1 To 0 Step -1
                    TinObj.Operations.RemoveAt(OpsPos)
                Next
                ' The snapshot is created after the operations are removed, so RebuildSnapshot
                ' restores the surface from the captured data.
                RepSur.CreateSnapshot()
                RepSur.RebuildSnapshot()
                ImportXML.Add(RepSur.ObjectId)
            End If
        Next

    End Function

End Module
