' Manages the Civil surfaces of the active drawing by name: lookup, elevation and slope queries,
' contours, intersections, statistics, import and export in the program's grid and TIN file
' formats, and creation of TIN surfaces from points or triangles. A small cache of module fields
' (CurNam, CurSur, CurTin, CurGrd) holds a current surface between calls; Activate,
' CheckSetCurrent and Intersection each fill part of it, and Deactivate clears all of it.
' GetTriangleAt and GetTriangles read only CurTin, so Activate must run first for them to return
' anything. Imports go through FileType to ImportGrid or ImportTin. A TIN file that is not XML
' becomes a triangle list that the triangle overload of QuickMakeTin writes to a temporary XML
' file and brings in through ImportXML.
Imports System.Runtime.InteropServices.Marshal
Imports System.Math
Imports System.Double
Imports Autodesk
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.Settings
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Public Module Surfaces

#Region "Structures"
    ''' <summary>
    ''' Description of one surface as returned by EditorSelect; a default instance, with ValRes
    ''' False and empty strings, means nothing was picked.
    ''' </summary>
    Public Structure SurfaceInfo
        Public SurNam As String
        Public SurDes As String
        ''' <summary>
        ''' World-space bounding box of the surface, taken from its GeometricExtents.
        ''' </summary>
        Public ExtBox As Extents3d
        Public KeyNam As String
        ''' <summary>
        ''' "TIN" or "GRD" as filled by EditorSelect; note that FileType and GetNameDict use "GRID"
        ''' for the grid case.
        ''' </summary>
        Public SurTyp As String
        ''' <summary>
        ''' EditorSelect always sets "DWG" here, because the surface it describes lives in the
        ''' drawing.
        ''' </summary>
        Public StoTyp As String
        Public ObjOid As ObjectId
        ''' <summary>
        ''' True only when EditorSelect obtained a valid surface id and filled the other fields.
        ''' </summary>
        Public ValRes As Boolean
    End Structure

#End Region

#Region "Globals"
    ''' <summary>
    ''' Name key of the cached surface, compared case-sensitively by CheckSetCurrent and
    ''' Intersection; Activate does not set it.
    ''' </summary>
    Private CurNam As String = ""
    ''' <summary>
    ''' Set by Activate when the matched surface is a TinSurface; GetTriangleAt and GetTriangles
    ''' read only this field.
    ''' </summary>
    Private CurTin As TinSurface = Nothing
    ''' <summary>
    ''' Set by Activate when the matched surface is a GridSurface.
    ''' </summary>
    Private CurGrd As GridSurface = Nothing
    ''' <summary>
    ''' The surface used by Contours, GetPoints and Intersection; it is filled by Activate,
    ''' CheckSetCurrent or Intersection, whichever ran last.
    ''' </summary>
    Private CurSur As Autodesk.Civil.DatabaseServices.Surface = Nothing
#End Region

#Region "Functions"
    ''' <summary>
    ''' Makes the first surface whose name matches SurNam, ignoring case, current. CurSur and CurTin
    ''' or CurGrd are set, but CurNam is not, so a later CheckSetCurrent with the same name still
    ''' looks the surface up again. Returns False and leaves the cache unchanged when no name
    ''' matches.
    ''' </summary>
    Public Function Activate(ByVal SurNam As String) As Boolean
        Dim Stat As Boolean = False
        ' The search ignores case.
            For Each TrgOid As ObjectId In CivilApplication.ActiveDocument.GetSurfaceIds
                Dim TrgSur As Civil.DatabaseServices.Surface = TrgOid.GetObject(OpenMode.ForRead)
                ' ToUpper folds case with the current culture, which is unlike the ordinal
                ' comparison GetObjectId uses.
                If TrgSur.Name.ToUpper = SurNam.ToUpper Then
                    CurSur = TrgSur
                    ' A surface of neither type still becomes CurSur, but neither typed field is
                    ' touched.
                    If TypeOf CurSur Is TinSurface Then
                        CurTin = TrgSur
                    ElseIf TypeOf CurSur Is GridSurface Then
                        CurGrd = TrgSur
                    End If
                    Stat = True
                    Exit For
                End If
            Next
        Return Stat
    End Function
    Public Function Attach(FilNam As String) As Boolean
        Dim Stat As Boolean = False
        Dim SurNam As String = IO.Path.GetFileNameWithoutExtension(FilNam)
        If Not GetNameDict.ContainsKey(SurNam) Then
            Dim FilExt As String = IO.Path.GetExtension(FilNam).ToUpper
            Dim GrdLst As String = GenSystem.ExtString(TorneTix.GridSupport.GrdImportFilters).ToUpper
            Dim TinLst As String = GenSystem.ExtString(TorneTix.TinSupport.TinImportFilters).ToUpper
        End If
        Return Stat
    End Function
    ''' <summary>
    ''' Returns the MaxDis, MidOrd, WedAng and WedDis settings of the breakline group that contains
    ''' the entity BrkOid. The result is empty when BrkOid is in no group.
    ''' </summary>
    Public Function BreaklineData(TinObj As Civil.DatabaseServices.TinSurface, BrkOid As ObjectId) As Dictionary(Of String, Double)
        Dim DatDic As New Dictionary(Of String, Double)
        ' Breaklines are enumerated through the COM object, because that collection exposes the
        ' source entities of each group; the same index then picks the matching managed
        ' BreaklinesDefinition entry.
        Dim BrkCol = TinObj.AcadObject.Breaklines
        For BrkIdx As Integer = 0 To BrkCol.Count - 1
            Dim BrkDat = BrkCol(BrkIdx)
            Dim BrkObj = BrkDat.BreaklineEntities
            For Each BrkEnt In BrkObj
                ' Each COM entity is turned back into an ObjectId, so it can be compared with
                ' BrkOid.
                Dim BrcOid As ObjectId = DBObject.FromAcadObject(BrkEnt)
                If BrcOid.Equals(BrkOid) Then
                    Dim BrkDef = TinObj.BreaklinesDefinition(BrkIdx)
                    DatDic.Add("MaxDis", BrkDef.MaximumDistance)
                    DatDic.Add("MidOrd", BrkDef.MidOrdinateDistance)
                    DatDic.Add("WedAng", BrkDef.WeedingAngle)
                    DatDic.Add("WedDis", BrkDef.WeedingDistance)
                    ' This leaves only the inner entity loop. The outer loop goes on, so if a
                    ' second group also held BrkOid, its Add calls would hit keys that already
                    ' exist.
                    Exit For
                End If
            Next
        Next
        Return DatDic
    End Function
    ''' <summary>
    ''' Flattens every breakline group of the surface into one list of source entity ids, group by
    ''' group in collection order.
    ''' </summary>
    Public Function BreaklineIds(TinObj As Civil.DatabaseServices.TinSurface) As List(Of ObjectId)
        Dim BrkLst As New List(Of ObjectId)
        Dim BrkCol = TinObj.AcadObject.Breaklines
        For BrkIdx As Integer = 0 To BrkCol.Count - 1
            Dim BrkDat = BrkCol(BrkIdx)
            Dim BrkObj = BrkDat.BreaklineEntities
            For Each BrdOid In BrkObj
                Dim BrkEnt As ObjectId = DBObject.FromAcadObject(BrdOid)
                BrkLst.Add(BrkEnt)
            Next
        Next
        Return BrkLst
    End Function
    ''' <summary>
    ''' Reads the drawing's default settings for the add-breaklines command under the same four keys
    ''' BreaklineData uses. The settings keep the weeding angle in radians, so it is converted to
    ''' degrees here.
    ''' </summary>
    Public Function BreaklineParms() As Dictionary(Of String, Double)
        Dim PrmDic As New Dictionary(Of String, Double)
        Dim BrkSet = CivilApplication.ActiveDocument.Settings.GetSettings(Of SettingsCmdAddSurfaceBreaklines)
        PrmDic.Add("MaxDis", BrkSet.DataOptions.SupplementingDistance.Value)
        PrmDic.Add("MidOrd", BrkSet.DataOptions.MidOrdinateDistance.Value)
        ' For example, a stored value of 0.0698 radians becomes about 4 degrees.
        PrmDic.Add("WedAng", GenConvert.Rad2Deg(BrkSet.DataOptions.WeedingAngle.Value))
        PrmDic.Add("WedDis", BrkSet.DataOptions.WeedingDistance.Value)
        Return PrmDic
    End Function
    ''' <summary>
    ''' The contours come from CurSur, made current from SurNam.
    ''' </summary>
    Public Function Contours(ByVal SurNam As String, ByVal ConElv As Double) As List(Of List(Of Point3d))
        ' Stays empty when SurNam is invalid, when ConElv lies outside the surface's elevation
        ' range, or when no polyline at exactly ConElv is extracted.
        Dim ConLst As New List(Of List(Of Point3d))
        If GenStrings.IsValid(SurNam) Then
            ' The name must match an existing surface. CheckSetCurrent reads the surface without
            ' checking that it was found.
            CheckSetCurrent(SurNam)
            Dim SurInf As GeneralSurfaceProperties = CurSur.GetGeneralProperties
            ' This skips the extraction cost for an elevation the surface cannot reach. Whether
            ' the bounds themselves count depends on GenDouble.Between.
            If GenDouble.Between(ConElv, SurInf.MinimumElevation, SurInf.MaximumElevation) Then
                ' ExtractContoursAt adds polylines to the drawing. Running it inside a transaction
                ' that is aborted discards them, after their points have been copied out.
                Using ExtTrn As Transaction = ActDbs.TransactionManager.StartTransaction()
                    Dim ConOids As New ObjectIdCollection
                    If TypeOf CurSur Is TinSurface Then
                        Dim TinSur As TinSurface = CurSur
                        ConOids = TinSur.ExtractContoursAt(ConElv)
                    ElseIf TypeOf CurSur Is GridSurface Then
                        Dim GrdSur As GridSurface = CurSur
                        ConOids = GrdSur.ExtractContoursAt(ConElv)
                    End If
                    If ConOids.Count > 0 Then
                        For Each ConOid As ObjectId In ConOids
                            Dim TrgPlo As Polyline = ConOid.GetObject(OpenMode.ForRead)
                            ' Only polylines whose Elevation equals ConElv exactly are kept, with
                            ' no tolerance.
                            If TrgPlo.Elevation.Equals(ConElv) Then
                                ConLst.Add(SupExtTransform.GetPoints(TrgPlo.ObjectId))
                            End If
                        Next
                    End If
                    ExtTrn.Abort()
                End Using
            End If
        End If
        Return ConLst
    End Function
    ''' <summary>
    ''' Clears the whole cache, including CurNam, so the next CheckSetCurrent or Intersection looks
    ''' the surface up again.
    ''' </summary>
    Public Sub Deactivate()
        CurTin = Nothing
        CurGrd = Nothing
        CurSur = Nothing
        CurNam = ""
    End Sub
    ''' <summary>
    ''' Picks a surface without a prompt when the drawing holds exactly one; otherwise it asks the
    ''' user to pick. A cancelled prompt, or a drawing with no surfaces, leaves SurOid Null, and a
    ''' default SurfaceInfo with ValRes False is returned.
    ''' </summary>
    Public Function EditorSelect() As SurfaceInfo
        Dim SurInf As New SurfaceInfo
        Dim SurOid As ObjectId = ObjectId.Null
        If CivilApplication.ActiveDocument.GetSurfaceIds.Count = 1 Then
            SurOid = CivilApplication.ActiveDocument.GetSurfaceIds(0)
            EchoString(ActEdt, "DS> One Surface Defined, Selection is Automatic", True)
        Else
            Dim PsoOid As New PromptEntityOptions(vbLf & "DS> Select Surface: ")
            PsoOid.SetRejectMessage(vbLf & "DS> Selection Error !")
            ' The True argument asks for an exact class match, so only TinSurface and GridSurface
            ' themselves are accepted, not classes derived from them.
            PsoOid.AddAllowedClass(GetType(TinSurface), True)
            PsoOid.AddAllowedClass(GetType(GridSurface), True)
            Dim PsrOid As PromptEntityResult = ActEdt.GetEntity(PsoOid)
            If PsrOid.Status = PromptStatus.OK Then
                SurOid = PsrOid.ObjectId
            End If
        End If
        If SurOid.IsValid Then
            Dim SurObj As Autodesk.Civil.DatabaseServices.Surface = SurOid.GetObject(OpenMode.ForRead)
            SurInf.SurNam = SurObj.Name
            SurInf.SurDes = SurObj.Description
            SurInf.ExtBox = SurObj.GeometricExtents
            SurInf.ObjOid = SurOid
            ' The automatic path with a single surface can return a surface of another type.
            ' SurTyp then stays Nothing.
            If TypeOf SurObj Is TinSurface Then
                SurInf.SurTyp = "TIN"
            ElseIf TypeOf SurObj Is GridSurface Then
                SurInf.SurTyp = "GRD"
            End If
            SurInf.StoTyp = "DWG"
            SurInf.ValRes = True
        End If
        Return SurInf
    End Function
    ''' <summary>
    ''' Returns -32767.0 both when no surface is named SurNam, ignoring case, and when the point
    ''' lies outside it. Callers cannot tell the two cases apart.
    ''' </summary>
    Public Function ElevAtPoint(ByVal ChkPnt As Point3d, ByVal SurNam As String) As Double
        Dim Res As Double = -32767.0
        Try
            For Each TrgOid As ObjectId In CivilApplication.ActiveDocument.GetSurfaceIds
                Dim TrgSur As Civil.DatabaseServices.Surface = TrgOid.GetObject(OpenMode.ForRead)
                If TrgSur.Name.ToUpper = SurNam.ToUpper Then
                    Res = TrgSur.FindElevationAtXY(ChkPnt.X, ChkPnt.Y)
                    Exit For
                End If
            Next
        Catch ex As Autodesk.Civil.PointNotOnEntityException
            '> Ignore Point Not On Entity
        End Try
        Return Res
    End Function
    ''' <summary>
    ''' Sets each point's Z to the named surface's elevation at its XY. Nothing happens when SurNam
    ''' is empty or invalid, or when no surface matches.
    ''' </summary>
    Public Sub ElevatePoints(ByRef PntLst As List(Of Point3d), Optional ByVal SurNam As String = "")
        If GenStrings.IsValid(SurNam) Then
            For Each TrgOid As ObjectId In CivilApplication.ActiveDocument.GetSurfaceIds
                Dim TrgSur As Civil.DatabaseServices.Surface = TrgOid.GetObject(OpenMode.ForRead)
                If TrgSur.Name.ToUpper = SurNam.ToUpper Then
                    For I As Integer = 0 To PntLst.Count - 1
                        Dim SrcLoc As Point3d = PntLst(I)
                        Try
                            Dim SrcElv As Double = TrgSur.FindElevationAtXY(SrcLoc.X, SrcLoc.Y)
                            SetElevAbsolute(PntLst(I), SrcElv)
                        Catch ex As Autodesk.Civil.PointNotOnEntityException
                            ' Points off the surface get NaN rather than being removed, so the
                            ' list keeps its length and order.
                            SetElevAbsolute(PntLst(I), Double.NaN)
                        End Try
                    Next
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Writes the named surface to FilNam in the program's TIN or grid format, with OutOpt handed
    ''' on to the writer. Returns False when the name is unknown or the surface is of neither type.
    ''' Otherwise the writer's result is returned.
    ''' </summary>
    Public Function Export(ByVal SurNam As String, ByVal FilNam As String, ByVal OutOpt As Integer) As Boolean
        Dim Stat As Boolean = False
        Dim SurOid As ObjectId = GetObjectId(SurNam)
        If SurOid.IsValid Then
            Using PntTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim SurObj As Civil.DatabaseServices.Surface = SurOid.GetObject(OpenMode.ForRead)
                If TypeOf SurObj Is TinSurface Then
                    Dim TinSur As TinSurface = SurObj
                    Dim TinHed As New TinSupport.OldHeader
                    EchoString(ActEdt, "DS> Obtaining Tin Surface Data ...")
                    Dim GenInf As GeneralSurfaceProperties = TinSur.GetGeneralProperties
                    Dim TinInf As TinSurfaceProperties = TinSur.GetTinProperties()
                    TinHed.HdrStr = ""
                    TinHed.CreNam = "AlreMex Civil/Survey"
                    TinHed.DesStr = TinSur.Description
                    TinHed.EasMin = GenInf.MinimumCoordinateX
                    TinHed.NorMin = GenInf.MinimumCoordinateY
                    TinHed.EasMax = GenInf.MaximumCoordinateX
                    TinHed.NorMax = GenInf.MaximumCoordinateY
                    TinHed.ElvMin = GenInf.MinimumElevation
                    TinHed.ElvMax = GenInf.MaximumElevation
                    TinHed.NumPts = GenInf.NumberOfPoints
                    TinHed.NumTri = TinInf.NumberOfTriangles
                    Dim PntLst As New List(Of Point3d)
                    ' Vertex locations are gathered first. Triangles then refer to them by index
                    ' in this list.
                    For Each SurVrt As Civil.DatabaseServices.TinSurfaceVertex In TinSur.Vertices
                        PntLst.Add(SurVrt.Location)
                    Next
                    ' The sort orders the points by XY. The indices stored in the triangles are
                    ' positions in this sorted list, which is also the point order that is written
                    ' out.
                    PntLst.Sort(AddressOf SupExtPoint3d.Point3dByXY)
                    Dim CmpObj As New Compare3dByXY
                    Dim TriLst As New List(Of TinSupport.TinTriangle)
                    For Each SurTri As Civil.DatabaseServices.TinSurfaceTriangle In TinSur.Triangles
                        Dim NewTri As New TinSupport.TinTriangle
                        ' BinarySearch depends on Compare3dByXY ordering points the same way as
                        ' Point3dByXY. A location it cannot find gives a negative index.
                        NewTri.Id1 = PntLst.BinarySearch(SurTri.Vertex1.Location, CmpObj)
                        NewTri.Id2 = PntLst.BinarySearch(SurTri.Vertex2.Location, CmpObj)
                        NewTri.Id3 = PntLst.BinarySearch(SurTri.Vertex3.Location, CmpObj)
                        TriLst.Add(NewTri)
                    Next
                    Dim TinTri() As TinSupport.TinTriangle = TriLst.ToArray
                    Dim TinEdg() As TinSupport.TinEdge = Nothing
                    ' TinEdgeSet fills TinEdg from the triangles; the header, edges, triangles and
                    ' points are then written together.
                    ComSurFileIO.TinEdgeSet(TinHed, TinEdg, TinTri)
                    EchoString(ActEdt, "DS> Obtaining Tin Surface Data ... Done.", True)
                    Stat = ComSurFileIO.WriteTinFile(FilNam, OutOpt, TinHed, TinEdg, TinTri, PntLst.ToArray, Nothing)
                ElseIf TypeOf SurObj Is GridSurface Then
                    Dim GrdHed As New GridSupport.GridHeader
                    Dim GrdSur As GridSurface = SurObj
                    EchoString(ActEdt, "DS> Obtaining Grid Surface Data ...")
                    Dim GenInf As GeneralSurfaceProperties = GrdSur.GetGeneralProperties
                    Dim GrdInf As GridSurfaceProperties = GrdSur.GetGridProperties()
                    GrdHed.CreNam = "AlreMex Civil/Survey"
                    GrdHed.DesStr = GrdSur.Description
                    GrdHed.EasMin = GenInf.MinimumCoordinateX
                    GrdHed.NorMin = GenInf.MinimumCoordinateY
                    GrdHed.EasMax = GenInf.MaximumCoordinateX
                    GrdHed.NorMax = GenInf.MaximumCoordinateY
                    GrdHed.ElvMin = GenInf.MinimumElevation
                    GrdHed.ElvMax = GenInf.MaximumElevation
                    GrdHed.CelWid = GrdInf.SpacingX
                    GrdHed.CelHgt = GrdInf.SpacingY
                    ' For example, NorMin 1000, NorMax 1050 and CelHgt 5 give (50 / 5) + 1 = 11
                    ' rows, one per grid line including both edges.
                    GrdHed.NumRow = ((GrdHed.NorMax - GrdHed.NorMin) / GrdHed.CelHgt) + 1
                    GrdHed.NumCol = ((GrdHed.EasMax - GrdHed.EasMin) / GrdHed.CelWid) + 1
                    ' Every cell starts at this null marker, so a grid position with no vertex is
                    ' written as a null.
                    GrdHed.NulVal = -32767.0
                    GrdHed.Rotate = GrdInf.Orientation
                    ' VB array bounds are upper indices, so this array has NumRow rows and NumCol
                    ' columns. The fill loop presets indices 0 to NumRow-1 and 0 to NumCol-1.
                    Dim GrdVal(GrdHed.NumRow - 1, GrdHed.NumCol - 1) As Double
                    For RowIdx As Integer = 0 To GrdHed.NumRow - 1
                        For ColIdx As Integer = 0 To GrdHed.NumCol - 1
                            GrdVal(RowIdx, ColIdx) = GrdHed.NulVal
                        Next
                    Next
                    ' GetVertices(False) is used here as in GetPoints and GetStatDict.
                    Dim GrdPts As GridSurfaceVertexCollection = GrdSur.GetVertices(False)
                    For Each GrdPnt As GridSurfaceVertex In GrdPts
                        Dim SrcLoc As Point3d = GrdPnt.Location
                        Dim DifXvl = SrcLoc.X - GrdHed.EasMin
                        Dim DifYvl = SrcLoc.Y - GrdHed.NorMin
                        ' A vertex is placed by its offset from the minimum corner in cells. For
                        ' example, X 1012.5 with EasMin 1000 and CelWid 2.5 gives column 5. CInt
                        ' rounds to the nearest integer, with halves going to the even integer.
                        Dim ColIdx = CInt(DifXvl / GrdHed.CelWid)
                        Dim RowIdx = CInt(DifYvl / GrdHed.CelHgt)
                        GrdVal(RowIdx, ColIdx) = GrdPnt.Location.Z
                    Next
                    EchoString(ActEdt, "DS> Obtaining Grid Surface Data ... Done.", True)
                    Stat = ComSurFileIO.WriteGridFile(FilNam, OutOpt, GrdHed, GrdVal)
                End If
                PntTrn.Commit()
            End Using
        End If
        Return Stat
    End Function
    ''' <summary>
    ''' SurNam is matched ignoring case. An unknown name gives the empty Extents3d.
    ''' </summary>
    Public Function Extents(ByVal SurNam As String) As Extents3d
        Dim ExtBox As New Extents3d
        Dim SurOid As ObjectId = GetObjectId(SurNam)
        If SurOid.IsValid Then
            Dim SurObj As Civil.DatabaseServices.Surface = SurOid.GetObject(OpenMode.ForRead)
            ExtBox = SurObj.GeometricExtents
        End If
        Return ExtBox
    End Function
    ''' <summary>
    ''' Classifies a file by extension against the grid and TIN import filter strings. The grid list
    ''' is checked first, so an extension in both lists gives "GRID"; an extension in neither gives
    ''' "".
    ''' </summary>
    Public Function FileType(ByVal FilNam As String) As String
        Dim SurTyp As String = ""
        Dim FilExt As String = IO.Path.GetExtension(FilNam).ToUpper
        Dim GrdLst As String = GenSystem.ExtString(TorneTix.GridSupport.GrdImportFilters).ToUpper
        Dim TinLst As String = GenSystem.ExtString(TorneTix.TinSupport.TinImportFilters).ToUpper
        ' Contains is a substring test. An extension that is only part of a listed extension also
        ' matches, and an empty extension is contained in any string.
        If GrdLst.Contains(FilExt) Then
            SurTyp = "GRID"
        ElseIf TinLst.Contains(FilExt) Then
            SurTyp = "TIN"
        End If
        Return SurTyp
    End Function
    ''' <summary>
    ''' The match ignores case, as in Activate and ElevAtPoint. ObjectId.Null is returned when no
    ''' surface matches.
    ''' </summary>
    Public Function GetObjectId(ByVal SurNam As String) As ObjectId
        Dim RtnOid As ObjectId = ObjectId.Null
        For Each SurOid As ObjectId In CivilApplication.ActiveDocument.GetSurfaceIds
            Dim SurObj As Civil.DatabaseServices.Surface = SurOid.GetObject(OpenMode.ForRead)
            ' OrdinalIgnoreCase compares the code units after case folding, with no culture rules.
            If SurObj.Name.Equals(SurNam, StringComparison.OrdinalIgnoreCase) Then
                RtnOid = SurObj.ObjectId
                Exit For
            End If
        Next
        Return RtnOid
    End Function
    ''' <summary>
    ''' Maps each TIN or grid surface name to "TIN" or "GRID". Surfaces of other types get no entry.
    ''' Lookups on the result ignore case, which is what Import and Rename rely on for their
    ''' existence checks.
    ''' </summary>
    Public Function GetNameDict() As Dictionary(Of String, String)
        ' The sorted dictionary orders the names case-insensitively before they are copied on.
        Dim SrtDic As New SortedDictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each TrgOid As ObjectId In CivilApplication.ActiveDocument.GetSurfaceIds
            Dim TrgSur As Civil.DatabaseServices.Surface = TrgOid.GetObject(OpenMode.ForRead)
            If TypeOf TrgSur Is Autodesk.Civil.DatabaseServices.TinSurface Then
                SrtDic.Add(TrgSur.Name, "TIN")
            ElseIf TypeOf TrgSur Is Autodesk.Civil.DatabaseServices.GridSurface Then
                SrtDic.Add(TrgSur.Name, "GRID")
            End If
        Next
        ' The copy is a plain Dictionary, so ContainsKey keeps the case-insensitive behaviour, now
        ' under the current culture's rules.
        Dim NxtDic As New Dictionary(Of String, String)(StringComparer.CurrentCultureIgnoreCase)
        For Each TrgKyp As KeyValuePair(Of String, String) In SrtDic
            NxtDic.Add(TrgKyp.Key, TrgKyp.Value)
        Next
        Return NxtDic
    End Function
    ''' <summary>
    ''' SurNam must name an existing surface, and the match ignores case.
    ''' </summary>
    Public Function GetPoints(ByVal SurNam As String) As List(Of Point3d)
        ' Returns every vertex of a TIN, or every vertex from GetVertices(False) of a grid. Other
        ' surface types give an empty list.
        CheckSetCurrent(SurNam)
        Dim SrcLst As New List(Of Point3d)
        If TypeOf CurSur Is TinSurface Then
            Dim TinSur As TinSurface = CurSur
            For Each SurVrt As TinSurfaceVertex In TinSur.Vertices
                SrcLst.Add(SurVrt.Location)
            Next
        ElseIf TypeOf CurSur Is GridSurface Then
            Dim GrdSur As GridSurface = CurSur
            Dim GrdVrt As GridSurfaceVertexCollection = GrdSur.GetVertices(False)
            For Each SurVrt As GridSurfaceVertex In GrdVrt
                SrcLst.Add(SurVrt.Location)
            Next
        End If
        Return SrcLst
    End Function
    ''' <summary>
    ''' Same as the one-argument overload, but it keeps only vertices that Encloses reports inside
    ''' BoxExt. The True argument is passed on unchanged to that helper.
    ''' </summary>
    Public Function GetPoints(ByVal SurNam As String, ByVal BoxExt As Extents3d) As List(Of Point3d)
        CheckSetCurrent(SurNam)
        Dim SrcLst As New List(Of Point3d)
        If TypeOf CurSur Is TinSurface Then
            Dim TinSur As TinSurface = CurSur
            For Each SurVrt As TinSurfaceVertex In TinSur.Vertices
                If SupExtExtents3d.Encloses(BoxExt, SurVrt.Location, True) Then
                    SrcLst.Add(SurVrt.Location)
                End If
            Next
        ElseIf TypeOf CurSur Is GridSurface Then
            Dim GrdSur As GridSurface = CurSur
            Dim GrdVrt As GridSurfaceVertexCollection = GrdSur.GetVertices(False)
            For Each SurVrt As GridSurfaceVertex In GrdVrt
                If SupExtExtents3d.Encloses(BoxExt, SurVrt.Location, True) Then
                    SrcLst.Add(SurVrt.Location)
                End If
            Next
        End If
        Return SrcLst
    End Function
    ''' <summary>
    ''' Builds a name-to-text table of general statistics for any surface, then adds TIN or grid
    ''' details chosen by the runtime type name. Triangle-based areas and slopes are added only for
    ''' plain TinSurface and GridSurface, not for the volume types.
    ''' </summary>
    Public Function GetStatDict(ByVal SurOid As ObjectId, Optional ExtSta As Boolean = False) As Dictionary(Of String, String)
        Dim StatDict As New Dictionary(Of String, String)
        Dim SurObj As Autodesk.Civil.DatabaseServices.Surface = SurOid.GetObject(OpenMode.ForRead)
        Dim SurTyp As String = GenStrings.SplitLast(SurObj.GetType.ToString, "")
        Dim SurInf As GeneralSurfaceProperties = SurObj.GetGeneralProperties
        StatDict.Add("SurfaceName", SurObj.Name)
        StatDict.Add("SurfaceType", SurTyp)
        StatDict.Add("Description", SurObj.Description)
        StatDict.Add("RevisionNumber", SurInf.RevisionNumber)
        StatDict.Add("NumberOfPoints", SurInf.NumberOfPoints)
        StatDict.Add("MinNorthing", SurInf.MinimumCoordinateY.ToString("F4"))
        StatDict.Add("MinEasting", SurInf.MinimumCoordinateX.ToString("F4"))
        StatDict.Add("MaxEasting", SurInf.MaximumCoordinateX.ToString("F4"))
        StatDict.Add("MaxNorthing", SurInf.MaximumCoordinateY.ToString("F4"))
        StatDict.Add("MinElevation", SurInf.MinimumElevation.ToString("F4"))
        StatDict.Add("MaxElevation", SurInf.MaximumElevation.ToString("F4"))
        StatDict.Add("MeanElevation", SurInf.MeanElevation.ToString("F4"))
        ' The case is chosen on the class name as text, so the volume surface classes get the
        ' property rows without the per-triangle loops below.
        Select Case SurTyp
            Case Is = "TinSurface", "TinVolumeSurface"
                ' Late binding through CObj calls GetTinProperties on whichever TIN class the
                ' object is.
                Dim TinInf As TinSurfaceProperties = CObj(SurObj).GetTinProperties
                StatDict.Add("Number of Triangles", TinInf.NumberOfTriangles)
                StatDict.Add("Maximum Triangle Area", TinInf.MaximumTriangleArea.ToString("F4"))
                StatDict.Add("Minimum Triangle Area", TinInf.MinimumTriangleArea.ToString("F4"))
                StatDict.Add("Maximum Triangle Length", TinInf.MaximumTriangleLength.ToString("F4"))
                StatDict.Add("Minimum Triangle Length", TinInf.MinimumTriangleLength.ToString("F4"))
                If SurTyp = "TinSurface" Then
                    Dim TinSur As TinSurface = SurObj
                    Dim SlpLst As New List(Of Double)
                    Dim AreLst As New List(Of Double)
                    Dim Srf2Dlen As Double = 0.0
                    Dim Srf3Dlen As Double = 0.0
                    For Each TrgTri As TinSurfaceTriangle In TinSur.Triangles
                        Dim Pnt1 As Point3d = TrgTri.Vertex1.Location
                        Dim Pnt2 As Point3d = TrgTri.Vertex2.Location
                        Dim Pnt3 As Point3d = TrgTri.Vertex3.Location
                        ' Each triangle adds its plan and sloped areas to the running totals; its
                        ' slope joins the list for the minimum, maximum and average.
                        Dim Trng As New Triangle(Pnt1, Pnt2, Pnt3, 0)
                        Srf2Dlen += Trng.Area2D
                        Srf3Dlen += Trng.Area3D
                        AreLst.Add(Trng.Area3D)
                        SlpLst.Add(Trng.Slope)
                    Next
                    StatDict.Add("2D Surface Area", Srf2Dlen.ToString("F4"))
                    StatDict.Add("3D Surface Area", Srf3Dlen.ToString("F4"))
                    StatDict.Add("Minimum Slope", GenDouble.Minimum(SlpLst).ToString("F4"))
                    StatDict.Add("Maximum Slope", GenDouble.Maximum(SlpLst).ToString("F4"))
                    ' The average is weighted by each triangle's 3D area through AreLst, so large
                    ' triangles count more than slivers.
                    StatDict.Add("Average Slope:", GenDouble.Average(SlpLst, AreLst).ToString("F4"))
                End If
            Case Is = "GridSurface", "GridVolumeSurface"
                Dim GrdInf As GridSurfaceProperties = CObj(SurObj).GetGridProperties
                Dim Width As Double = SurInf.MaximumCoordinateX - SurInf.MinimumCoordinateX
                Dim Height As Double = SurInf.MaximumCoordinateY - SurInf.MinimumCoordinateY
                ' A row count is the number of grid lines. For example, a height of 100 with
                ' SpacingY 10 gives 11, and CInt rounds a fractional result to the nearest
                ' integer.
                Dim NumRow As Integer = CInt(Height / GrdInf.SpacingY + 1)
                Dim NumCol As Integer = CInt(Width / GrdInf.SpacingX + 1)
                StatDict.Add("CellHeight", GrdInf.SpacingY)
                StatDict.Add("CellWidth", GrdInf.SpacingX)
                StatDict.Add("Orientation", GrdInf.Orientation)
                StatDict.Add("NumberofRows", NumRow)
                StatDict.Add("NumberofColumns", NumCol)
                StatDict.Add("OverallHeight", Height)
                StatDict.Add("OverallWidth", Width)
                If SurTyp = "GridSurface" Then
                    Dim GrdSur As GridSurface = SurObj
                    Dim SlpLst As New List(Of Double)
                    Dim Srf2Dlen As Double = 0.0
                    Dim Srf3Dlen As Double = 0.0
                    ' Cells for which IsValid is False are left out of both the areas and the
                    ' slopes.
                    For Each GrdCel As GridSurfaceCell In GrdSur.Cells
                        If GrdCel.IsValid Then
                            Dim Pnt1 As Point3d = GrdCel.BottomLeftVertex.Location
                            Dim Pnt2 As Point3d = GrdCel.TopLeftVertex.Location
                            Dim Pnt3 As Point3d = GrdCel.TopRightVertex.Location
                            Dim Pnt4 As Point3d = GrdCel.BottomRightVertex.Location
                            ' Each cell is split along its bottom-left to top-right diagonal into
                            ' two triangles that share Pnt1 and Pnt3, so the pair covers the cell
                            ' exactly once.
                            Dim Trng1 As New Triangle(Pnt1, Pnt2, Pnt3, 0)
                            Dim Trng2 As New Triangle(Pnt3, Pnt4, Pnt1, 0)
                            Srf2Dlen += Trng1.Area2D
                            Srf2Dlen += Trng2.Area2D
                            Srf3Dlen += Trng1.Area3D
                            Srf3Dlen += Trng2.Area3D
                            ' Grid slopes are stored as absolute values, so the minimum, average
                            ' and median ignore sign. This differs from the TIN branch.
                            SlpLst.Add(Abs(Trng1.Slope))
                            SlpLst.Add(Abs(Trng2.Slope))
                        End If
                    Next
                    StatDict.Add("2dSurfaceArea", Srf2Dlen.ToString)
                    StatDict.Add("3dSurface Area", Srf3Dlen.ToString)
                    StatDict.Add("Minimum Slope", GenDouble.Minimum(SlpLst).ToString)
                    StatDict.Add("Maximum Slope", GenDouble.Maximum(SlpLst).ToString)
                    StatDict.Add("Average Slope", GenDouble.Average(SlpLst).ToString)
                    StatDict.Add("Median Slope", GenDouble.Median(SlpLst).ToString)
                End If
        End Select
        Return StatDict
    End Function
    ''' <summary>
    ''' Fills the header, points, triangles, edges and border of a TIN through ByRef arguments, in
    ''' the same layout Export writes. The name must match exactly, and the surface must be a
    ''' TinSurface.
    ''' </summary>
    Public Sub GetTinData(ByVal SurNam As String, ByRef TinHed As TinSupport.OldHeader,
                      ByRef TinPts() As Point3d, ByRef TinTri() As TinSupport.TinTriangle,
                      ByRef TinEdg() As TinSupport.TinEdge, ByRef BdrPts() As Point3d)
        Dim SurObj As Civil.DatabaseServices.Surface = Nothing
        For Each SurOid As ObjectId In CivilApplication.ActiveDocument.GetSurfaceIds
            Dim TrgSur As Civil.DatabaseServices.Surface = SurOid.GetObject(OpenMode.ForRead)
            ' Unlike the other lookups, this match is case-sensitive.
            If TrgSur.Name = SurNam Then
                SurObj = TrgSur
                Exit For
            End If
        Next
        Dim TinSur As TinSurface = SurObj
        Dim GenInf As GeneralSurfaceProperties = TinSur.GetGeneralProperties
        Dim TinInf As TinSurfaceProperties = CObj(SurObj).GetTinProperties()
        TinHed.HdrStr = ""
        TinHed.CreNam = "AlreMex Civil/Survey"
        TinHed.DesStr = TinSur.Description
        TinHed.EasMin = GenInf.MinimumCoordinateX
        TinHed.NorMin = GenInf.MinimumCoordinateY
        TinHed.EasMax = GenInf.MaximumCoordinateX
        TinHed.NorMax = GenInf.MaximumCoordinateY
        TinHed.ElvMin = GenInf.MinimumElevation
        TinHed.ElvMax = GenInf.MaximumElevation
        TinHed.NumPts = GenInf.NumberOfPoints
        TinHed.NumTri = TinInf.NumberOfTriangles
        Dim PntLst As New List(Of Point3d)
        For Each SurVrt As Civil.DatabaseServices.TinSurfaceVertex In TinSur.Vertices
            PntLst.Add(SurVrt.Location)
        Next
        TinPts = PntLst.ToArray
        Dim TriLst As New List(Of TinSupport.TinTriangle)
        For Each SurTri As Civil.DatabaseServices.TinSurfaceTriangle In TinSur.Triangles
            Dim NewTri As New TinSupport.TinTriangle
            ' IndexOf searches the unsorted point list linearly for an equal location, which costs
            ' one pass per vertex over all points.
            NewTri.Id1 = PntLst.IndexOf(SurTri.Vertex1.Location)
            NewTri.Id2 = PntLst.IndexOf(SurTri.Vertex2.Location)
            NewTri.Id3 = PntLst.IndexOf(SurTri.Vertex3.Location)
            TriLst.Add(NewTri)
        Next
        TinTri = TriLst.ToArray
        ' The edge array built here is used again just below to find the border.
        ComSurFileIO.TinEdgeSet(TinHed, TinEdg, TinTri)
        '> Get Border
        Dim EdgLst As New List(Of Segment)
        ' Edges whose Int flag is False are gathered as separate segments; JoinVectors then chains
        ' them.
        For I As Integer = 0 To TinEdg.Length - 1
            If Not TinEdg(I).Int Then
                Dim Pnt1 As Point3d = PntLst(TinEdg(I).Id1)
                Dim Pnt2 As Point3d = PntLst(TinEdg(I).Id2)
                EdgLst.Add(New Segment(Pnt1, Pnt2, 0.0))
            End If
        Next
        ' Only the first chain from JoinVectors becomes BdrPts; any further chains are dropped.
        BdrPts = SegmentList.JoinVectors(EdgLst)(0).ToArray
        TinSur = Nothing
    End Sub
    ''' <summary>
    ''' The triangle comes from CurTin, so Activate must have made a TIN current. With no TIN
    ''' cached, or with the point off the surface, Nothing is returned.
    ''' </summary>
    Public Function GetTriangleAt(ByVal ChkPnt As Point3d, ByVal SurNam As String) As Triangle
        Dim TrgTri As Triangle = Nothing
        If CurTin IsNot Nothing Then
            Try
                Dim TinTri As TinSurfaceTriangle = CurTin.FindTriangleAtXY(ChkPnt.X, ChkPnt.Y)
                TrgTri = New Triangle(TinTri.Vertex1.Location, TinTri.Vertex2.Location, TinTri.Vertex3.Location, 0)
            Catch ex As Exception
                '> Ignore Point Not On Entity
            End Try
        End If
        Return TrgTri
    End Function
    ''' <summary>
    ''' Converts every triangle of CurTin, as set by Activate, into a Triangle. The list is empty
    ''' when no TIN is cached.
    ''' </summary>
    Public Function GetTriangles(ByVal SurNam As String) As List(Of Triangle)
        Dim TriLst As New List(Of Triangle)
        If CurTin IsNot Nothing Then
            For Each TinTri As TinSurfaceTriangle In CurTin.Triangles
                Dim TrgTri As New Triangle(TinTri.Vertex1.Location, TinTri.Vertex2.Location, TinTri.Vertex3.Location, 0)
                TriLst.Add(TrgTri)
            Next
        End If
        Return TriLst
    End Function
    ''' <summary>
    ''' Imports a grid or TIN file as a new surface. When SurNam is empty, the name is the file name
    ''' in upper case. Returns False if the name already exists, ignoring case, or if FileType does
    ''' not recognise the extension.
    ''' </summary>
    Public Function Import(ByVal FilNam As String, Optional ByVal SurNam As String = "") As Boolean
        Dim Stat As Boolean = False
        If SurNam = "" Then
            SurNam = IO.Path.GetFileNameWithoutExtension(FilNam).ToUpper
        End If
        ' This check runs before the file is read, so an existing surface is never overwritten.
        If Not GetNameDict.ContainsKey(SurNam) Then
            If FileType(FilNam) = "GRID" Then
                Return ImportGrid(FilNam, SurNam)
            ElseIf FileType(FilNam) = "TIN" Then
                Return ImportTin(FilNam, SurNam)
            End If
        Else
            EchoString(ActEdt, "DS> Surface Import Error, [" & SurNam & "] Already Exists !!!", True)
            Return False
        End If
        Return Stat
    End Function
    ''' <summary>
    ''' Creates a grid surface from FilNam. An .ASC file goes through the host's DEM import; any
    ''' other file is read by ReadGridFile and its cells are added point by point. SurDes is used
    ''' only on the .ASC path.
    ''' </summary>
    Public Function ImportGrid(ByVal FilNam As String, ByVal SurNam As String, Optional ByVal SurDes As String = "") As Boolean
        Dim Stat As Boolean = False
        If IO.Path.GetExtension(FilNam).ToUpper = ".ASC" Then
            Dim GrpOid As ObjectId = GridSurface.CreateFromDEM(ActDbs, FilNam)
            Dim GrdSur As GridSurface = GrpOid.GetObject(OpenMode.ForWrite)
            ' Creating and rebuilding a snapshot keeps the imported elevations in the surface
            ' after its DEM file definitions are removed.
            GrdSur.CreateSnapshot()
            For Cnt As Integer = 0 To GrdSur.DEMFilesDefinition.Count - 1
                GrdSur.DEMFilesDefinition.RemoveAt(Cnt)
            Next
            GrdSur.RebuildSnapshot()
            GrdSur.Name = SurNam
            If GenStrings.IsValid(SurDes) Then
                GrdSur.Description = SurDes
            Else
                GrdSur.Description = "Created by AlreMex C3DTools"
            End If
        Else
            Dim GrdHed As New GridSupport.GridHeader
            Dim GrdVal(,) As Double = Nothing
            If ComSurFileIO.ReadGridFile(FilNam, GrdHed, GrdVal, False) Then
                Dim StrDat As DateTime = Now
                EchoString(ActEdt, "DS> Importing Grid (Coordinate Mode) ... ")
                GenSystem.DoEvents()
                Dim ActDoc As CivilDocument = CivilApplication.ActiveDocument
                ' The "Border Only" style is created on first use, so the new surface can be given
                ' it by name.
                If Not ActDoc.Styles.SurfaceStyles.Contains("Border Only") Then
                    ActDoc.Styles.SurfaceStyles.Add("Border Only")
                End If
                Dim StlOid = ActDoc.Styles.SurfaceStyles("Border Only")
                ' The surface is created at the origin with the file's cell sizes and rotation; it
                ' is moved to its real position after filling.
                Dim GrdOid As ObjectId = GridSurface.Create(SurNam, GrdHed.CelWid, GrdHed.CelHgt, GrdHed.Rotate, StlOid)
                Dim GrdSur As GridSurface = GrdOid.GetObject(OpenMode.ForWrite)
                GrdSur.Description = "Created by AlreMex C3DTools"
                GrdSur.CreateSnapshot()
                GrdSur.RebuildSnapshot()
                Dim PrcVal As Integer = 0
                For RowIdx As Integer = 0 To GrdHed.NumRow - 1
                    For ColIdx As Integer = 0 To GrdHed.NumCol - 1
                        ' Cells equal to the file's null value are skipped, which leaves holes in
                        ' the grid.
                        If GrdVal(RowIdx, ColIdx) <> GrdHed.NulVal Then
                            ' GridLocation takes the column first and then the row, so ColIdx is
                            ' the X index and RowIdx is the Y index.
                            Dim GLoc As New Autodesk.Civil.DatabaseServices.GridLocation(ColIdx, RowIdx)
                            GrdSur.AddPoint(GLoc, GrdVal(RowIdx, ColIdx))
                        End If
                    Next
                    ' The status line changes only when the whole percentage changes. For example,
                    ' with 200 rows, row 50 gives 25%, and rows 50 and 51 both give 25 (from 25.0
                    ' and 25.5), so only one update is shown.
                    Dim Percent As Integer = CInt((RowIdx / GrdHed.NumRow) * 100)
                    If Percent <> PrcVal Then
                        SetStatus(ActEdt, Percent & "% Complete")
                        GenSystem.DoEvents()
                        PrcVal = Percent
                    End If
                Next
                GrdSur.Rebuild()
                SetStatus(ActEdt, "")
                ' The displacement moves the grid from the origin so that cell (0,0) lands at
                ' EasMin, NorMin.
                GrdSur.TransformBy(Matrix3d.Displacement(New Vector3d(GrdHed.EasMin, GrdHed.NorMin, 0.0)))
                EchoString(ActEdt, "DS> Importing Grid (Coordinate Mode) ... " & Now.Subtract(StrDat).TotalSeconds.ToString("0.000 Seconds"), True)
                GenSystem.DoEvents()
                Stat = True
            End If
        End If
        Return Stat
    End Function
    ''' <summary>
    ''' Creates a TIN surface from FilNam and returns True when it was made. When SurNam is empty,
    ''' the name is the file name in upper case.
    ''' </summary>
    Public Function ImportTin(ByVal FilNam As String, ByVal SurNam As String, Optional ByVal SurDes As String = "") As Boolean
        Dim Stat As Boolean = False
        If SurNam = "" Then
            SurNam = IO.Path.GetFileNameWithoutExtension(FilNam).ToUpper
        End If
        ' The host's XML import reads LandXML only: the program's own TIN formats are read here.
        If IO.Path.GetExtension(FilNam).ToUpper <> ".XML" Then
            ' The file's triangles refer to its points by index. Each becomes a Triangle built
            ' from the three indexed points before QuickMakeTin creates the surface.
            Dim TinFil As New TinFile
            TinFil.Import(FilNam)
            Dim Pts As List(Of Point3d) = TinFil.Points
            Stat = QuickMakeTin(TinFil.Triangles.Select(Function(T) New Triangle(Pts(T.Id1), Pts(T.Id2), Pts(T.Id3), 0)).ToList(), SurNam)
            ' QuickMakeTin stamps its own description: the surface takes SurDes, or else the file's own.
            If Stat Then CType(GetObjectId(SurNam).GetObject(OpenMode.ForWrite), Civil.DatabaseServices.Surface).Description = If(GenStrings.IsValid(SurDes), SurDes, TinFil.Description)
            Return Stat
        End If
        Dim ActDoc As CivilDocument = CivilApplication.ActiveDocument
        If Not ActDoc.Styles.SurfaceStyles.Contains("Border Only") Then
            ActDoc.Styles.SurfaceStyles.Add("Border Only")
        End If
        ' The XML import is reached through the COM interface of the Civil application, which
        ' returns the new surface object.
        Dim Aco As Object = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        Dim Cdo As Object = Aco.GetInterfaceObject(CivCommon.CivAppStr)
        Dim Tso As Object = Cdo.ActiveDocument.Surfaces
        Dim Nso As Object = Tso.ImportXML(FilNam)
        For Each SurOid As ObjectId In ActDoc.GetSurfaceIds
            Dim TrgSur As Civil.DatabaseServices.Surface = SurOid.GetObject(OpenMode.ForWrite)
            ' The surface is found by the name the import gave it, before it is renamed to SurNam.
            If TrgSur.Name = Nso.Name Then
                TrgSur.StyleId = CivCommon.SurfaceStyleBasicId(ActDoc)
                Dim TinSur As TinSurface = TrgSur
                ' Operations are removed from the last index down, so each removal leaves the
                ' indices still to visit unchanged. The snapshot taken afterwards keeps the
                ' triangles once the operations are gone.
                For I As Integer = TinSur.Operations.Count - 1 To 0 Step -1
                    TinSur.Operations.RemoveAt(I)
                Next
                TrgSur.CreateSnapshot()
                TrgSur.Name = SurNam
                If GenStrings.IsValid(SurDes) Then
                    TrgSur.Description = SurDes
                End If
                Stat = True
            End If
        Next
        Return Stat
    End Function
    ''' <summary>
    ''' The cache is keyed on the exact name. If no surface matches, CurSur and CurNam are
    ''' cleared and the origin is returned. CurTin and CurGrd are not updated.
    ''' </summary>
    Public Function Intersection(ByVal SurNam As String, ByVal PriPnt As Point3d, ByVal SecPnt As Point3d) As Point3d
        Dim IntPnt As New Point3d
        ' The lookup runs only when the name differs from the cached one. Here the name match is
        ' case-sensitive.
        If SurNam <> CurNam Then
            CurNam = ""
            CurSur = Nothing
            For Each SurOid As ObjectId In CivilApplication.ActiveDocument.GetSurfaceIds
                Dim TstSur As Civil.DatabaseServices.Surface = SurOid.GetObject(OpenMode.ForRead)
                If TstSur.Name = SurNam Then
                    CurNam = SurNam
                    CurSur = TstSur
                    Exit For
                End If
            Next
        End If
        If CurSur IsNot Nothing Then
            Try
                ' The ray starts at PriPnt and points toward SecPnt. Only the direction is used,
                ' so the intersection can lie beyond SecPnt.
                Dim LinVec As Vector3d = PriPnt.GetVectorTo(SecPnt).GetNormal
                IntPnt = CurSur.GetIntersectionPoint(PriPnt, LinVec)
            Catch ex As Autodesk.Civil.PointNotOnEntityException
            Catch ex As ArgumentException
            End Try
        End If
        Return IntPnt
    End Function
    ''' <summary>
    ''' Returns the surface's outer border as points with Z set to 0 by Flattened(…, 0). The
    ''' temporary border entities that ExtractBorder adds to the drawing are erased before
    ''' returning.
    ''' </summary>
    Public Function OuterBorder(ByVal SurOid As ObjectId) As List(Of Point3d)
        Dim BdrLst As New List(Of Point3d)
        Dim TmpSur As Civil.DatabaseServices.Surface = SurOid.GetObject(OpenMode.ForRead)
        Dim BdrCol As ObjectIdCollection = Nothing
        If TypeOf TmpSur Is TinSurface Then
            Dim TrgSur As TinSurface = TmpSur
            BdrCol = TrgSur.ExtractBorder(Civil.SurfaceExtractionSettingsType.Model)
        ElseIf TypeOf TmpSur Is GridSurface Then
            Dim TrgSur As GridSurface = TmpSur
            BdrCol = TrgSur.ExtractBorder(Civil.SurfaceExtractionSettingsType.Model)
        End If
        ' When several border entities come back, only the first is read, but all of them are
        ' erased.
        If BdrCol.Count > 0 Then
            Dim BdrEnt As Autodesk.AutoCAD.DatabaseServices.Entity = BdrCol(0).GetObject(OpenMode.ForRead)
            BdrLst = SupExtPoint3d.Flattened(SupExtEntity.Points(BdrEnt, 0.0), 0)
            SupExtDatabase.ObjectErase(ActDbs, SupExtObjectId.ToList(BdrCol))
        End If
        Return BdrLst
    End Function
    ''' <summary>
    ''' Gathers points from a list of cloud, grid and TIN files, choosing the reader by extension.
    ''' Files matching no filter are skipped, and an empty list gives an empty result.
    ''' </summary>
    Public Function QuickCollect(ByVal FilLst As List(Of String)) As List(Of Point3d)
        Dim SrcLst As New List(Of Point3d)
        If FilLst.Count > 0 Then
            For Each ImpFil As String In FilLst
                ' Cloud filters are tested first, then grid, then TIN. An extension in more than
                ' one list is read by the first reader that lists it.
                If GenSystem.ExtContains(TorneTix.CloudSupport.CldImportFilters, IO.Path.GetExtension(ImpFil)) Then
                    Using CudFil As New CloudFile
                        CudFil.Import(ImpFil)
                        SrcLst.AddRange(CudFil.Points(1))
                    End Using
                ElseIf GenSystem.ExtContains(TorneTix.GridSupport.GrdImportFilters, IO.Path.GetExtension(ImpFil)) Then
                    Dim GrdFil As New GridFile
                    GrdFil.Import(ImpFil)
                    SrcLst.AddRange(GrdFil.Points(1).ToArray)
                    GrdFil = Nothing
                ElseIf GenSystem.ExtContains(TorneTix.TinSupport.TinImportFilters, IO.Path.GetExtension(ImpFil)) Then
                    Dim TinFil As New TinFile
                    TinFil.Import(ImpFil)
                    SrcLst.AddRange(TinFil.Points.ToArray)
                    TinFil = Nothing
                End If
            Next
        End If
        Return SrcLst
    End Function
    ''' <summary>
    ''' Builds a TIN surface from mass points in one transaction and returns True once it commits.
    ''' </summary>
    Public Function QuickMakeTin(ByVal PntLst As List(Of Point3d), ByVal SurNam As String) As Boolean
        Dim Stat As Boolean = False
        ' Duplicate points are purged from the caller's list before the points are added.
        SupExtPoint3d.PurgeDups(PntLst, False)
        Dim ActDoc As CivilDocument = CivilApplication.ActiveDocument
        Dim ActDtb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Using ActTrn As Transaction = ActDtb.TransactionManager.StartTransaction
            If Not CivilApplication.ActiveDocument.Styles.SurfaceStyles.Contains("Border Only") Then
                CivilApplication.ActiveDocument.Styles.SurfaceStyles.Add("Border Only")
            End If
            Dim StlOid = CivilApplication.ActiveDocument.Styles.SurfaceStyles("Border Only")
            Dim NewOid As ObjectId = TinSurface.Create(SurNam, StlOid)
            Dim TinSur As TinSurface = NewOid.GetObject(OpenMode.ForWrite)
            TinSur.Description = "Imported Using AlreMex Mass Points Processor"
            ' Rebuild runs after all the vertices are in, so the triangulation is built once.
            TinSur.AddVertices(SupExtPntCollection.ToCollection(PntLst))
            TinSur.Rebuild()
            ActTrn.Commit()
        End Using
        Stat = True
        Return Stat
    End Function
    ''' <summary>
    ''' Creates a TIN surface from explicit triangles by writing them to an XML file in the temp
    ''' folder and importing that file. It succeeds only when the import yields exactly one new
    ''' surface, which is then renamed to SurNam.
    ''' </summary>
    Public Function QuickMakeTin(ByVal TriLst As List(Of Triangle), ByVal SurNam As String) As Boolean
        Dim Stat As Boolean = False
        ' The file name is fixed, so every call writes and then deletes the same path.
        Dim XmlFil As String = IO.Path.GetTempPath() & "tempfile.xml"
        If TriangleList.WriteXML(TriLst, XmlFil, "") Then
            Dim NewOid = ImportXML(XmlFil)
            If NewOid.Count = 1 Then
                Dim TinSur As Civil.DatabaseServices.Surface = NewOid(0).GetObject(OpenMode.ForWrite)
                TinSur.Name = SurNam
                ' The description gets a date-time key; ImportTin overwrites it afterwards.
                TinSur.Description = "Split Solid " & GenDateTime.DateTimeKey(Nothing)
                Stat = True
            End If
        End If
        ' The temp file is deleted whether or not the write and import succeeded.
        IO.File.Delete(XmlFil)
        Return Stat
    End Function
    ''' <summary>
    ''' A change of case only is refused, because the existing-name check ignores case. OldNam is
    ''' matched ignoring case, and an unknown OldNam gives False.
    ''' </summary>
    Public Function Rename(ByVal OldNam As String, ByVal NewNam As String) As Boolean
        Dim Stat As Boolean = False
        If Not GetNameDict.ContainsKey(NewNam) Then
            Dim SurOid As ObjectId = GetObjectId(OldNam)
            If SurOid.IsValid Then
                Dim TmpSur As Civil.DatabaseServices.Surface = SurOid.GetObject(OpenMode.ForWrite)
                TmpSur.Name = NewNam
                Stat = True
            End If
        End If
        Return Stat
    End Function
    ''' <summary>
    ''' SurNam is matched ignoring case. The surface is erased from the drawing; an unknown name
    ''' gives False.
    ''' </summary>
    Public Function Remove(ByVal SurNam As String) As Boolean
        Dim Stat As Boolean = False
        Dim SurOid As ObjectId = GetObjectId(SurNam)
        If SurOid.IsValid Then
            Dim TmpSur As Civil.DatabaseServices.Surface = SurOid.GetObject(OpenMode.ForWrite)
            TmpSur.Erase()
            Stat = True
        End If
        Return Stat
    End Function
    ''' <summary>
    ''' Returns elevations sampled along a path through PntLst on the named surface, matched
    ''' ignoring case. The list is empty when the name is unknown or the surface is of neither type.
    ''' </summary>
    Public Function Samples(ByVal SurNam As String, ByVal PntLst As List(Of Point3d)) As List(Of Point3d)
        Dim SrcLst As New List(Of Point3d)
        Dim SurDoc As CivilDocument = CivilApplication.ActiveDocument
        For Each TrgOid As ObjectId In SurDoc.GetSurfaceIds
            Dim TrgSur As Civil.DatabaseServices.Surface = TrgOid.GetObject(OpenMode.ForRead)
            If TrgSur.Name.ToUpper = SurNam.ToUpper Then
                Dim JigOid As ObjectId = ObjectId.Null
                ' SampleElevations needs a polyline entity in the drawing, so a temporary one is
                ' added to model space.
                Using JigTrn As Transaction = ActDbs.TransactionManager.StartTransaction
                    Dim BtdJig As BlockTableRecord = ModelSpace(ActDbs, OpenMode.ForWrite)
                    Dim JigPln As New Autodesk.AutoCAD.DatabaseServices.Polyline(PntLst.Count)
                    For I As Integer = 0 To PntLst.Count - 1
                        ' Only X and Y of each point are kept; the polyline is planar and the
                        ' surface supplies the Z values.
                        JigPln.AddVertexAt(I, SupExtPoint3d.To2D(PntLst(I)), 0, 0, 0)
                    Next
                    BtdJig.AppendEntity(JigPln)
                    JigTrn.AddNewlyCreatedDBObject(JigPln, True)
                    If TypeOf TrgSur Is Autodesk.Civil.DatabaseServices.TinSurface Then
                        Dim TinSur As Autodesk.Civil.DatabaseServices.TinSurface = TrgSur
                        SrcLst = SupExtPntCollection.ToList3D(TinSur.SampleElevations(JigPln.ObjectId))
                    ElseIf TypeOf TrgSur Is Autodesk.Civil.DatabaseServices.GridSurface Then
                        Dim GrdSur As Autodesk.Civil.DatabaseServices.GridSurface = TrgSur
                        SrcLst = SupExtPntCollection.ToList3D(GrdSur.SampleElevations(JigPln.ObjectId))
                    End If
                    ' Aborting discards the temporary polyline after the sampled points have been
                    ' copied out.
                    JigTrn.Abort()
                End Using
            End If
        Next
        Return SrcLst
    End Function
    ''' <summary>
    ''' Returns the slope at a slope label in percent, multiplied by 100. For example, a rise of 2
    ''' over a run of 100 gives 0.02, which becomes 2.0. Label types other than one-point and
    ''' two-point give 0.
    ''' </summary>
    Public Function SlopeOf(ByRef SurObj As Civil.DatabaseServices.Surface, LabObj As Civil.DatabaseServices.SurfaceSlopeLabel, Optional NumDec As Integer = -1) As Double
        Dim SlpVal As Double = 0.0
        If LabObj.SlopeLabelType = Autodesk.Civil.DatabaseServices.SurfaceSlopeLabelType.OnePoint Then
            SlpVal = GenDouble.MultiplyBy(SurObj.FindSlopeAtXY(LabObj.Location.X, LabObj.Location.Y), 100)
        ElseIf LabObj.SlopeLabelType = Autodesk.Civil.DatabaseServices.SurfaceSlopeLabelType.TwoPoint Then
            Dim BegPnt As Point3d = SupExtPoint2d.To3D(LabObj.Location)
            ' For a two-point label, the surface elevation is set at both label locations, and the
            ' slope is measured between them.
            Dim EndPnt As Point3d = SupExtPoint2d.To3D(LabObj.Location2)
            SupExtPoint3d.SetElevAbsolute(BegPnt, SurObj.FindElevationAtXY(BegPnt.X, BegPnt.Y))
            SupExtPoint3d.SetElevAbsolute(EndPnt, SurObj.FindElevationAtXY(EndPnt.X, EndPnt.Y))
            SlpVal = GenDouble.MultiplyBy(SupExtPoint3d.SlopeTo(BegPnt, EndPnt), 100)
        End If
        ' The default NumDec of -1 skips rounding. Math.Round rounds halves to the even digit.
        If NumDec > -1 Then
            SlpVal = Math.Round(SlpVal, NumDec)
        End If
        Return SlpVal
    End Function
#End Region
#Region "Privates"
    ''' <summary>
    ''' The cache is keyed on the exact name, and the lookup ignores case. Only CurSur and CurNam
    ''' change, and CurTin and CurGrd are left as they were.
    ''' </summary>
    Private Sub CheckSetCurrent(ByVal SurNam As String)
        ' The comparison is case-sensitive, so the same surface given with different case is
        ' looked up again.
        If Not SurNam.Equals(CurNam) Then
            Dim CurSid As ObjectId = GetObjectId(SurNam)
            CurSur = CurSid.GetObject(OpenMode.ForRead)
            CurNam = SurNam
        End If
    End Sub
    ''' <summary>
    ''' Collects the points of entities that carry extended data for AppNam, keyed by the second
    ''' value of that data converted to Integer. Entities can be limited to a comma-separated list
    ''' of layers. An unregistered AppNam gives an empty result.
    ''' </summary>
    Public Function GetTaggedData(ByVal ObjLst As List(Of ObjectId), ByVal AppNam As String, Optional ByVal LayNam As String = "") As List(Of KeyValuePair(Of Integer, List(Of Point3d)))
        Dim TagLst As New List(Of KeyValuePair(Of Integer, List(Of Point3d)))
        Dim LayLst As New List(Of String)
        If GenStrings.IsValid(LayNam) Then
            ' The layer names are upper-cased and split on bare commas with no trimming, so "A, B"
            ' yields " B" with a leading space.
            LayLst.AddRange(LayNam.ToUpper.Split(","c))
        End If
        Dim ActDtb As Database = SupExtDatabase.ActDbs
        If SupExtDatabase.HasAppId(ActDtb, AppNam) Then
            Dim TagOid As New List(Of ObjectId)
            ' Nothing means every entity with xdata for AppNam is selected. An empty list,
            ' however, selects nothing.
            If ObjLst IsNot Nothing Then
                If ObjLst.Count > 0 Then
                    TagOid.AddRange(ObjLst.ToArray)
                End If
            Else
                Dim FilLst As New List(Of TypedValue)
                FilLst.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AppNam))
                Dim SetFlt As New SelectionFilter(FilLst.ToArray)
                Dim SelSet As PromptSelectionResult = SupExtEditor.ActEdt.SelectAll(SetFlt)
                If SelSet.Value IsNot Nothing Then
                    TagOid.AddRange(SelSet.Value.GetObjectIds)
                End If
            End If
            For Each TagId As ObjectId In TagOid
                Dim ValLst() As Short = Nothing, ValObj() As Object = Nothing
                Dim TagEnt As Autodesk.AutoCAD.DatabaseServices.Entity = TagId.GetObject(OpenMode.ForRead)
                Dim FnbVal As Boolean = True
                If GenStrings.IsValid(LayNam) Then
                    FnbVal = LayLst.Contains(TagEnt.Layer.ToUpper)
                End If
                If FnbVal Then
                    ' Entities whose xdata cannot be read for AppNam are skipped.
                    If SupExtEntity.XdataGet(TagEnt, AppNam, ValLst, ValObj) Then
                        Dim TagPts As List(Of Point3d) = SupExtEntity.Points(TagEnt, 0.0)
                        TagLst.Add(New KeyValuePair(Of Integer, List(Of Point3d))(CInt(ValObj(1)), TagPts))
                    End If
                End If
            Next
        End If
        Return TagLst
    End Function
#End Region
#Region "Civil Surface File I/O"
    ''' <summary>
    ''' Writes a TIN surface to FilNam in the program's TIN format, as Export does, and echoes the
    ''' elapsed time. It returns the writer's result.
    ''' </summary>
    Public Function TinExport(ByVal TinObj As Civil.DatabaseServices.TinSurface, ByVal FilNam As String, ByVal OutOpt As Integer) As Boolean
        Dim Stat As Boolean = False
        Dim TinHed As New TinSupport.OldHeader
        Dim StrDat As DateTime = Now
        EchoString(ActEdt, "DS> Obtaining Tin ...")
        Dim GenInn As GeneralSurfaceProperties = TinObj.GetGeneralProperties
        Dim TinInn As TinSurfaceProperties = TinObj.GetTinProperties
        TinHed.HdrStr = ""
        TinHed.CreNam = "AlreMex Civil/Survey"
        TinHed.DesStr = TinObj.Description
        TinHed.EasMin = GenInn.MinimumCoordinateX
        TinHed.NorMin = GenInn.MinimumCoordinateY
        TinHed.EasMax = GenInn.MaximumCoordinateX
        TinHed.NorMax = GenInn.MaximumCoordinateY
        TinHed.ElvMin = GenInn.MinimumElevation
        TinHed.ElvMax = GenInn.MaximumElevation
        TinHed.NumPts = GenInn.NumberOfPoints
        TinHed.NumTri = TinInn.NumberOfTriangles
        EchoString(ActEdt, "DS> Obtaining Tin Points ...")
        Dim PntLst As New List(Of Point3d)
        For Each SurVrt As Civil.DatabaseServices.TinSurfaceVertex In TinObj.Vertices
            PntLst.Add(SurVrt.Location)
        Next
        EchoString(ActEdt, "DS> Obtaining Tin Points, Sorting ...")
        ' Sorting lets most vertex lookups use BinarySearch, and the triangle indices refer to
        ' this sorted order.
        PntLst.Sort(AddressOf SupExtPoint3d.Point3dByXY)
        EchoString(ActEdt, "DS> Obtaining Tin Points, Sorting, Triangles ...")
        Dim TriLst As New List(Of TinSupport.TinTriangle)
        Dim CmpObj As New Compare3dByXY
        For Each SurTri As Civil.DatabaseServices.TinSurfaceTriangle In TinObj.Triangles
            Dim NewTri As New TinSupport.TinTriangle
            NewTri.Id1 = PntLst.BinarySearch(SurTri.Vertex1.Location, CmpObj)
            NewTri.Id2 = PntLst.BinarySearch(SurTri.Vertex2.Location, CmpObj)
            NewTri.Id3 = PntLst.BinarySearch(SurTri.Vertex3.Location, CmpObj)
            ' A negative BinarySearch result means the comparer found no match. IndexOf then falls
            ' back to a linear search for an equal location.
            If NewTri.Id1 < 0 Then NewTri.Id1 = PntLst.IndexOf(SurTri.Vertex1.Location)
            If NewTri.Id2 < 0 Then NewTri.Id2 = PntLst.IndexOf(SurTri.Vertex2.Location)
            If NewTri.Id3 < 0 Then NewTri.Id3 = PntLst.IndexOf(SurTri.Vertex3.Location)
            TriLst.Add(NewTri)
        Next
        CmpObj = Nothing
        Dim TinTri As TinSupport.TinTriangle() = TriLst.ToArray
        Stat = True
        Dim TinEdg() As TinSupport.TinEdge = Nothing
        ComSurFileIO.TinEdgeSet(TinHed, TinEdg, TinTri)
        EchoString(ActEdt, "DS> Obtaining Tin Points, Sorting, Triangles ... " & Now.Subtract(StrDat).TotalSeconds.ToString("0.0000 Seconds"), True)
        GenSystem.DoEvents()
        EchoString(ActEdt, "DS> Writing Tin Export File ...")
        Stat = ComSurFileIO.WriteTinFile(FilNam, OutOpt, TinHed, TinEdg, TinTri, PntLst.ToArray, Nothing)
        EchoString(ActEdt, "DS> Writing Tin Export File ... Done.", True)
        Return Stat
    End Function
    ''' <summary>
    ''' Imports an XML surface file through the COM interface and returns the ids of surfaces that
    ''' did not exist before the import. New surfaces are found by name, against a list taken first.
    ''' </summary>
    Private Function ImportXML(ByVal XmlFil As String) As List(Of ObjectId)
        Dim RslOid As New List(Of ObjectId)
        Dim ActDtb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim ActDoc As CivilDocument = CivilApplication.ActiveDocument
        ' Names are recorded before the import. Any surface whose name is missing from this list
        ' afterwards is counted as new.
        Dim SurLst As New List(Of String)
        For Each SurOid As ObjectId In ActDoc.GetSurfaceIds
            Dim TrgSur As Civil.DatabaseServices.Surface = SurOid.GetObject(OpenMode.ForRead)
            SurLst.Add(TrgSur.Name)
        Next
        Dim Aco As Object = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        Dim Cdo As Object = Aco.GetInterfaceObject(CivCommon.CivAppStr)
        Dim Tso As Object = Cdo.ActiveDocument.Surfaces
        Tso.ImportXML(XmlFil)
        For Each SurOid As ObjectId In ActDoc.GetSurfaceIds
            Dim TrgSur As Civil.DatabaseServices.Surface = SurOid.GetObject(OpenMode.ForRead)
            If Not SurLst.Contains(TrgSur.Name) Then
                ' The surface was opened for read during the scan; UpgradeOpen allows its style
                ' and operations to change.
                TrgSur.UpgradeOpen()
                TrgSur.StyleId = CivCommon.SurfaceStyleBasicId(ActDoc)
                TrgSur.Rebuild()
                Dim TinSur As TinSurface = TrgSur
                ' Removing from the last index down keeps the indices still to visit valid. The
                ' snapshot taken next keeps the triangulation once the operations are gone.
                For I As Integer = TinSur.Operations.Count - 1 To 0 Step -1
                    TinSur.Operations.RemoveAt(I)
                Next
                TrgSur.CreateSnapshot()
                TrgSur.RebuildSnapshot()
                RslOid.Add(TrgSur.ObjectId)
            End If
        Next
        Return RslOid
    End Function
#End Region
End Module
