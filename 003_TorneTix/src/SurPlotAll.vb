' Loads a grid or TIN surface file into form state and, on Accept, writes it into the active
' drawing's model space as points, 3D faces or one mesh entity, with an optional closed border
' polyline for TIN data. FilSel_Click reads the file into the Grd* or Tin* fields, fills the info
' grid and records the extents and the file's coordinate system. Accept_Click then builds every
' entity inside one transaction. Points are first reprojected from the source system to the
' drawing system when both are known, then pass through CheckPoint, which applies the null,
' boundary and elevation filters and the vertical exaggeration. The boundary comes from
' LimTyp_SelectedIndexChanged, and check box states are saved to the registry when the form closes
' and restored when it loads.
Imports DotNetSupp

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Class SurPlotAll

#Region "Data Structures"
    ''' <summary>
    ''' The kinds of mesh DsRectMesh.Type holds, named as the form calls them.
    ''' </summary>
    Private Class Math
        ''' <summary>
        ''' Because this nested class is named Math, an unqualified Math inside SurPlotAll refers to
        ''' it rather than System.Math. Its values are stored in DsRectMesh.Type, whose Byte default
        ''' of zero equals QuadSimpleMesh.
        ''' </summary>
        Public Enum PolyMeshType As Byte
            QuadSimpleMesh = 0
            PolyFaceMesh = 1
            SubDMesh = 2
        End Enum
    End Class
    ''' <summary>
    ''' Holds one rectangular mesh for PolyMeshAdd. Accept_Click fills Type, RowCnt, ColCnt and
    ''' PntArr, and PolyMeshAdd reads only those four.
    ''' </summary>
    Private Structure DsRectMesh
        Public Handle As Long
        ''' <summary>
        ''' Indexed (row, column), with row 0 at the grid's minimum northing and column 0 at its
        ''' minimum easting, and already reprojected. PolyMeshAdd walks it row-major, so vertex k is
        ''' at row k \ ColCnt, column k Mod ColCnt.
        ''' </summary>
        Public PntArr(,) As Point3d
        Public Layer As String
        Public Color As Integer
        Public Type As Byte
        Public RowCnt As Integer
        Public ColCnt As Integer
        Public TotCnt As Integer
        Public TopWid As Double
        Public BotWid As Double
        Public LftHgt As Double
        Public RgtHgt As Double
        Public AvgWid As Double
        Public AvgHgt As Double
        Public TopInt As Double
        Public BotInt As Double
        Public LftInt As Double
        Public RgtInt As Double
        Public XdaLst As List(Of String)
    End Structure
#End Region

#Region "Global Storage"
    ''' <summary>
    ''' Coordinate system code of the drawing, read once in MainForm_Load. When it is empty, the
    ''' source controls are disabled and neither Accept_Click nor ExtProcess reprojects anything.
    ''' </summary>
    Private DwgCod As String = ""
    ''' <summary>
    ''' Coordinate system the loaded file declares, taken from its EPSG code or else from
    ''' Project.FindProjection on the file name. FilSys is enabled only when this value is valid.
    ''' </summary>
    Private FilCod As String = ""

    ''' <summary>
    ''' Grid header and cell elevations from ComSurFileIO.ReadGridFile. GrdDat is indexed (row,
    ''' column) within NumRow by NumCol, and Accept_Click may overwrite null cells in place.
    ''' </summary>
    Private GrdHed As GridSupport.GridHeader
    Private GrdDat(,) As Double
    ''' <summary>
    ''' TIN header, vertices, triangles and edges from ComSurFileIO.ReadTinFile. Triangles and edges
    ''' hold indices into TinPts, and the edge list is built later by TinEdgeSet when the header
    ''' reports zero edges.
    ''' </summary>
    Private TinHed As TinSupport.OldHeader
    Private TinPts() As Point3d
    Private TinLnk() As TinSupport.TinTriangle
    Private TinEdg() As TinSupport.TinEdge

    ''' <summary>
    ''' Boundary polygon in drawing coordinates, plus the flag that makes CheckPoint test against
    ''' it. Both are set only by LimTyp_SelectedIndexChanged.
    ''' </summary>
    Private BndPts As New List(Of Point3d)
    Private BndAct As Boolean
    ''' <summary>
    ''' Elevation window and exaggeration settings, copied from the form by Accept_Click for
    ''' CheckPoint to read. ElvChk is true only when at least one limit box has text.
    ''' </summary>
    Private ElvChk As Boolean
    Private PrjAct As Boolean
    Private ElvMin As Double
    Private ElvMax As Double
    Private VerFac As Double
    Private VerBot As Double
    ''' <summary>
    ''' Surface extents from the file header, in source coordinates, used for zooming and the extent
    ''' rectangle. Accept_Click reprojects them in place, while ExtProcess reprojects copies.
    ''' </summary>
    Private MinPnt As Point3d
    Private MaxPnt As Point3d

    ''' <summary>
    ''' Registry sub key for the saved option states; it is also the topic passed to ShowHelp.
    ''' </summary>
    Private ObjKey As String = "SurPltAll"
#End Region

#Region "Subroutines"

    ''' <summary>
    ''' Runs the whole plot in order: it decides on reprojection, zooms, reads the elevation
    ''' settings and optionally replaces grid nulls. It then builds the chosen interior entities, an
    ''' optional group and an optional border in one transaction, commits, echoes the elapsed time
    ''' and closes the form.
    ''' </summary>
    Private Sub Accept_Click(sender As System.Object, e As System.EventArgs) Handles Accept.Click

        ' Reprojection is turned on only when both the source system text and the drawing code are
        ' valid. Otherwise every coordinate is used exactly as read from the file.
        PrjAct = False
        If (GenStrings.IsValid(SrcTxt.Text) AndAlso GenStrings.IsValid(DwgCod)) Then
            MinPnt = Project.TransformPoint(SrcTxt.Text, DwgCod, MinPnt)
            MaxPnt = Project.TransformPoint(SrcTxt.Text, DwgCod, MaxPnt)
            PrjAct = True
        End If

        ' Zooming comes after the extents are reprojected, so the window is in drawing
        ' coordinates.
        If (ZomRes.Checked) Then SupExtEditor.ZoomWindow(SupExtEditor.ActEdt(), MinPnt, MaxPnt, 0.1F)

        Dim Dts1 = Now()
        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Generating Geometry ... ", False)
        GenSystem.DoEvents()

        ' The ±32000 defaults matter only when one limit is given. A single filled box sets ElvChk
        ' and leaves the other side at its default; for example, only LimMax = 250 keeps points
        ' from -32000 up to 250.
        ElvChk = False
        ' VerBas is filled with the file's minimum elevation on load, so by default the
        ' exaggeration pivots on the lowest point of the surface.
        VerFac = VerExg.Text
        VerBot = VerBas.Text
        ElvMin = -32000
        ElvMax = 32000
        If (GenStrings.IsValid(LimMax.Text)) Then ElvMax = LimMax.Text : ElvChk = True
        If (GenStrings.IsValid(LimMin.Text)) Then ElvMin = LimMin.Text : ElvChk = True

        ' With PltNul on, every null grid cell is lowered to the base elevation VerBot before
        ' plotting. CheckPoint's null test then never rejects those cells, and the mesh modes,
        ' which force PltNul on, get a value for every vertex.
        If (PltNul.Checked And TypGrd.Checked) Then
            For RowLop As UInteger = 0 To GrdHed.NumRow - 1
                For ColLop As UInteger = 0 To GrdHed.NumCol - 1
                    If (GrdDat(RowLop, ColLop) = GrdHed.NulVal) Then
                        GrdDat(RowLop, ColLop) = VerBot
                    End If
                Next ColLop
            Next RowLop
        End If


        ' EntLst collects the points and faces created here so they can be grouped. Mesh entities
        ' and the TIN SubDMesh are not added to it.
        Dim EntLst As New List(Of ObjectId)
        ' When SysEvt is checked, DoEvents runs after each row or point to keep the interface
        ' responsive during long plots.
        Dim SysFlg As Boolean = SysEvt.Checked
        Dim TmpDbs As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

        Using TmpTrn As Transaction = TmpDbs.TransactionManager.StartTransaction()

            ' Every entity below is appended to model space, opened for write under TmpTrn.
            ' PolyMeshAdd relies on TmpTrn being the top transaction.
            Dim BrkRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs(), OpenMode.ForWrite)

            ' Draw Interior
            If (DrwInt.Checked) Then

                ' Draw Grid 
                If (TypGrd.Checked) Then

                    ' Draw 3D Points
                    If (DrwPts.Checked = True) Then

                        ' Row-by-row point plot: each row is built as a list and reprojected as a
                        ' whole. CheckPoint then filters and scales each point, and every survivor
                        ' becomes a DBPoint.
                        Dim EstVal As Double
                        Dim NorVal As Double = GrdHed.NorMin
                        Dim ElvVal As Double

                        SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Plotting: ", GrdHed.NumRow)
                        For RowLop = 0 To GrdHed.NumRow - 1
                            Dim NewLin As New List(Of Point3d)
                            ' EstVal starts one cell west of EasMin because it is advanced before
                            ' use, so column 0 lands exactly on EasMin. For example, EasMin 1000
                            ' and CelWid 5 give 1000, 1005, 1010. The header's Rotate value is not
                            ' applied.
                            EstVal = GrdHed.EasMin - GrdHed.CelWid
                            For ColLop = 0 To GrdHed.NumCol - 1
                                EstVal = EstVal + GrdHed.CelWid
                                ElvVal = GrdDat(RowLop, ColLop)

                                NewLin.Add(New Point3d(EstVal, NorVal, ElvVal))
                            Next ColLop
                            ' Perform Projection
                            If (PrjAct) Then NewLin = Project.TransformPoints(SrcTxt.Text, DwgCod, NewLin)

                            ' Check for valid point and add to drawing

                            For Each TmpPnt In NewLin
                                ' TmpPnt is a copy of the list entry, since Point3d is a
                                ' structure. CheckPoint's ByRef scaling therefore affects only the
                                ' point drawn here.
                                If (CheckPoint(TmpPnt) = True) Then
                                    Dim NewPnt As New DBPoint(New Point3d(TmpPnt.X, TmpPnt.Y, TmpPnt.Z))
                                    NewPnt.SetDatabaseDefaults(TmpDbs)
                                    BrkRec.AppendEntity(NewPnt)
                                    TmpTrn.AddNewlyCreatedDBObject(NewPnt, True)
                                    EntLst.Add(NewPnt.ObjectId)
                                End If
                            Next
                            ' Rows advance north from NorMin by CelHgt, so row 0 is the southern
                            ' edge of the grid.
                            NorVal = NorVal + GrdHed.CelHgt
                            If (SysFlg = True) Then GenSystem.DoEvents()
                            SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
                        Next RowLop
                        SupExtEditor.ProgressStop(SupExtEditor.ActEdt())

                    ElseIf (DrwFac.Checked = True) Then

                        ' Faces are built as strips between consecutive rows. PrvLin holds row 0
                        ' first; each later row in NewLin then forms NumCol - 1 quads with it,
                        ' giving (NumRow - 1) * (NumCol - 1) candidate faces.
                        Dim EstVal As Double
                        Dim NorVal As Double = GrdHed.NorMin
                        Dim ElvVal As Double

                        EstVal = GrdHed.EasMin - GrdHed.CelWid
                        Dim PrvLin As New List(Of Point3d)
                        For ColLop = 0 To GrdHed.NumCol - 1
                            EstVal = EstVal + GrdHed.CelWid
                            ElvVal = GrdDat(0, ColLop)

                            PrvLin.Add(New Point3d(EstVal, NorVal, ElvVal))
                        Next ColLop
                        If (PrjAct) Then PrvLin = Project.TransformPoints(SrcTxt.Text, DwgCod, PrvLin)

                        SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Plotting: ", GrdHed.NumRow)

                        For RowLop As Long = 1 To GrdHed.NumRow - 1
                            Dim NewLin As New List(Of Point3d)
                            NorVal = NorVal + GrdHed.CelHgt
                            EstVal = GrdHed.EasMin - GrdHed.CelWid
                            For ColLop = 0 To GrdHed.NumCol - 1
                                EstVal = EstVal + GrdHed.CelWid
                                ElvVal = GrdDat(RowLop, ColLop)

                                NewLin.Add(New Point3d(EstVal, NorVal, ElvVal))
                            Next ColLop
                            ' Perform Projection
                            If (PrjAct) Then NewLin = Project.TransformPoints(SrcTxt.Text, DwgCod, NewLin)

                            ' Check for valid point and add to drawing
                            For MshLop As UInt32 = 0 To GrdHed.NumCol - 2
                                ' Corners run previous-row c, new-row c, new-row c+1, previous-row
                                ' c+1, a closed loop around the cell. Because the corners are
                                ' copied out, CheckPoint scales each shared grid point afresh for
                                ' every cell instead of compounding the factor inside PrvLin or
                                ' NewLin.
                                Dim TmpPnt0 As Point3d = PrvLin(MshLop)
                                Dim TmpPnt1 As Point3d = NewLin(MshLop)
                                Dim TmpPnt2 As Point3d = NewLin(MshLop + 1)
                                Dim TmpPnt3 As Point3d = PrvLin(MshLop + 1)

                                ' A cell is drawn only if all four corners pass, so one null or
                                ' out-of-window corner drops the whole cell and leaves a hole.
                                If (CheckPoint(TmpPnt0) = True AndAlso
                                    CheckPoint(TmpPnt1) = True AndAlso
                                    CheckPoint(TmpPnt2) = True AndAlso
                                    CheckPoint(TmpPnt3) = True) Then

                                    Dim NewPnt0 As New Point3d(TmpPnt0.X, TmpPnt0.Y, TmpPnt0.Z)
                                    Dim NewPnt1 As New Point3d(TmpPnt1.X, TmpPnt1.Y, TmpPnt1.Z)
                                    Dim NewPnt2 As New Point3d(TmpPnt2.X, TmpPnt2.Y, TmpPnt2.Z)
                                    Dim NewPnt3 As New Point3d(TmpPnt3.X, TmpPnt3.Y, TmpPnt3.Z)

                                    Dim Fce1 As New Face(NewPnt0, NewPnt1, NewPnt2, NewPnt3, True, True, True, True)
                                    Fce1.ColorIndex = 256      ' Color index 256 = ByLayer
                                    BrkRec.AppendEntity(Fce1)
                                    TmpTrn.AddNewlyCreatedDBObject(Fce1, True)
                                    EntLst.Add(Fce1.ObjectId)
                                End If

                            Next MshLop
                            ' The reprojected new row becomes the previous row, so each row is
                            ' transformed only once.
                            PrvLin = NewLin
                            If (SysFlg = True) Then GenSystem.DoEvents()
                            SupExtEditor.ProgressBump(SupExtEditor.ActEdt())

                        Next RowLop
                        SupExtEditor.ProgressStop(SupExtEditor.ActEdt())

                    Else
                        ' Mesh modes copy every reprojected grid point into a DsRectMesh without
                        ' calling CheckPoint, so boundary, elevation limits and exaggeration are
                        ' not applied here. For these modes DrawOptionChange disables the limits
                        ' and forces PltNul on.
                        Dim EstVal As Double
                        Dim NorVal As Double = GrdHed.NorMin
                        Dim ElvVal As Double

                        Dim NewMsh As New DsRectMesh
                        ' If none of the three mesh options is checked, Type keeps its default 0,
                        ' which is QuadSimpleMesh.
                        If (DrwPgm.Checked = True) Then
                            NewMsh.Type = Math.PolyMeshType.QuadSimpleMesh
                        ElseIf (DrwPfm.Checked = True) Then
                            NewMsh.Type = Math.PolyMeshType.PolyFaceMesh
                        ElseIf (DrwSdm.Checked = True) Then
                            NewMsh.Type = Math.PolyMeshType.SubDMesh
                        End If
                        NewMsh.ColCnt = GrdHed.NumCol
                        NewMsh.RowCnt = GrdHed.NumRow
                        ReDim NewMsh.PntArr(GrdHed.NumRow - 1, GrdHed.NumCol - 1)

                        SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Preparing: ", GrdHed.NumRow)

                        For RowLop = 0 To GrdHed.NumRow - 1
                            Dim NewLin As New List(Of Point3d)
                            EstVal = GrdHed.EasMin - GrdHed.CelWid
                            For ColLop = 0 To GrdHed.NumCol - 1
                                EstVal = EstVal + GrdHed.CelWid
                                ElvVal = GrdDat(RowLop, ColLop)
                                NewLin.Add(New Point3d(EstVal, NorVal, ElvVal))
                            Next ColLop

                            ' Perform Projection

                            If (PrjAct = True) Then NewLin = Project.TransformPoints(SrcTxt.Text, DwgCod, NewLin)

                            Dim ColIdx As Integer = 0
                            For Each TmpPnt In NewLin
                                ' The column index follows list order, so the transformed list
                                ' must keep the order and count of the grid row.
                                NewMsh.PntArr(RowLop, ColIdx) = TmpPnt
                                ColIdx += 1
                            Next
                            NorVal = NorVal + GrdHed.CelHgt
                            If (SysFlg = True) Then GenSystem.DoEvents()
                            SupExtEditor.ProgressBump(SupExtEditor.ActEdt())

                        Next RowLop
                        SupExtEditor.ProgressStop(SupExtEditor.ActEdt())

                        ' PolyMeshAdd returns ObjectId.Null only when Type matches none of its
                        ' branches.
                        Dim MshPol As ObjectId = PolyMeshAdd(NewMsh)
                        If (MshPol.IsNull = True) Then
                            MsgBox("Mesh Creation Failed !!!", MsgBoxStyle.Exclamation, Me.Text)
                        End If

                    End If
                Else

                    If (DrwPts.Checked = True) Then

                        ' The vertex array is copied into a list so reprojection never changes
                        ' TinPts. Each point is then filtered and plotted the same way as grid
                        ' points.
                        Dim TmpLst As New List(Of Point3d)(TinPts)
                        If (PrjAct) Then TmpLst = Project.TransformPoints(SrcTxt.Text, DwgCod, TmpLst)
                        SupExtEditor.ProgressInit(SupExtEditor.ActEdt(), "Plotting: ", TmpLst.Count)
                        For Each TmpPnt In TmpLst
                            If (CheckPoint(TmpPnt) = True) Then
                                Dim NewPnt As New DBPoint(New Point3d(TmpPnt.X, TmpPnt.Y, TmpPnt.Z))
                                NewPnt.SetDatabaseDefaults(TmpDbs)
                                BrkRec.AppendEntity(NewPnt)
                                TmpTrn.AddNewlyCreatedDBObject(NewPnt, True)
                                EntLst.Add(NewPnt.ObjectId)
                            End If
                            If (SysFlg = True) Then GenSystem.DoEvents()
                            SupExtEditor.ProgressBump(SupExtEditor.ActEdt())
                        Next
                        SupExtEditor.ProgressStop(SupExtEditor.ActEdt())

                    ElseIf (DrwFac.Checked = True) Then

                        ' Each triangle becomes a 3D face whose fourth corner repeats the third,
                        ' which stores a triangle as a face. Shared vertices are reprojected once
                        ' for every triangle that uses them.
                        Dim Pt1 As Point3d
                        Dim Pt2 As Point3d
                        Dim Pt3 As Point3d
                        Dim Pt4 As Point3d

                        For TriLop As UInt32 = 0 To TinHed.NumTri - 1

                            Pt1 = TinPts(TinLnk(TriLop).Id1)
                            Pt2 = TinPts(TinLnk(TriLop).Id2)
                            Pt3 = TinPts(TinLnk(TriLop).Id3)

                            If (PrjAct = True) Then
                                Pt1 = Project.TransformPoint(SrcTxt.Text, DwgCod, Pt1)
                                Pt2 = Project.TransformPoint(SrcTxt.Text, DwgCod, Pt2)
                                Pt3 = Project.TransformPoint(SrcTxt.Text, DwgCod, Pt3)
                            End If

                            Pt4 = Pt3
                            ' Pt4 is copied before any CheckPoint call, so Pt3 and Pt4 are each
                            ' scaled once from the same value and stay equal.
                            If (CheckPoint(Pt1) = True AndAlso
                                CheckPoint(Pt2) = True AndAlso
                                CheckPoint(Pt3) = True AndAlso
                                CheckPoint(Pt4) = True) Then
                                Dim NewPnt1 As New Point3d(Pt1.X, Pt1.Y, Pt1.Z)
                                Dim NewPnt2 As New Point3d(Pt2.X, Pt2.Y, Pt2.Z)
                                Dim NewPnt3 As New Point3d(Pt3.X, Pt3.Y, Pt3.Z)
                                Dim NewPnt4 As New Point3d(Pt4.X, Pt4.Y, Pt4.Z)

                                Dim Fce2 As New Face(NewPnt1, NewPnt2, NewPnt3, NewPnt4, True, True, True, True)
                                Fce2.ColorIndex = 256      ' Color index 256 = ByLayer
                                BrkRec.AppendEntity(Fce2)
                                TmpTrn.AddNewlyCreatedDBObject(Fce2, True)
                                EntLst.Add(Fce2.ObjectId)
                            End If
                        Next

                    ElseIf (DrwSdm.Checked) Then

                        ' Builds a single SubDMesh from all passing triangles. Vertices are pooled
                        ' in MshPts, and the face list holds a count followed by three indices per
                        ' triangle, such as 3, 0, 1, 2 for the first one.
                        Dim Pnt1Id As Integer
                        Dim Pnt2Id As Integer
                        Dim Pnt3Id As Integer

                        Dim Pt1 As Autodesk.AutoCAD.Geometry.Point3d
                        Dim Pt2 As Autodesk.AutoCAD.Geometry.Point3d
                        Dim Pt3 As Autodesk.AutoCAD.Geometry.Point3d

                        Dim MshPts As New List(Of Autodesk.AutoCAD.Geometry.Point3d)
                        Dim MshTop As New Autodesk.AutoCAD.Geometry.Int32Collection
                        Dim MshSbd As Autodesk.AutoCAD.DatabaseServices.SubDMesh

                        For TriLop As UInt32 = 0 To TinHed.NumTri - 1

                            Pt1 = TinPts(TinLnk(TriLop).Id1)
                            Pt2 = TinPts(TinLnk(TriLop).Id2)
                            Pt3 = TinPts(TinLnk(TriLop).Id3)

                            If (PrjAct = True) Then
                                Pt1 = Project.TransformPoint(SrcTxt.Text, DwgCod, Pt1)
                                Pt2 = Project.TransformPoint(SrcTxt.Text, DwgCod, Pt2)
                                Pt3 = Project.TransformPoint(SrcTxt.Text, DwgCod, Pt3)
                            End If

                            If (CheckPoint(Pt1) = True AndAlso
                                CheckPoint(Pt2) = True AndAlso
                                CheckPoint(Pt3) = True) Then

                                ' Vertices go in through SupExtPoint3d.CheckAdd and are then
                                ' located with IndexOf, so the face list refers to positions in
                                ' MshPts. A triangle is recorded only when all three of its
                                ' vertices are found.
                                SupExtPoint3d.CheckAdd(MshPts, Pt1)
                                SupExtPoint3d.CheckAdd(MshPts, Pt2)
                                SupExtPoint3d.CheckAdd(MshPts, Pt3)

                                Pnt1Id = MshPts.IndexOf(Pt1)
                                Pnt2Id = MshPts.IndexOf(Pt2)
                                Pnt3Id = MshPts.IndexOf(Pt3)

                                If (Pnt1Id > -1 AndAlso
                                    Pnt2Id > -1 AndAlso
                                    Pnt3Id > -1) Then
                                    MshTop.Add(3)
                                    MshTop.Add(Pnt1Id)
                                    MshTop.Add(Pnt2Id)
                                    MshTop.Add(Pnt3Id)
                                End If

                            End If
                        Next TriLop

                        ' The mesh is created once, after the loop, with smoothing level 0. It is
                        ' not added to EntLst, so it is never grouped.
                        MshSbd = New Autodesk.AutoCAD.DatabaseServices.SubDMesh()
                        MshSbd.SetDatabaseDefaults()
                        MshSbd.SetSubDMesh(SupExtPntCollection.ToCollection(MshPts), MshTop, 0)
                        BrkRec.AppendEntity(MshSbd)
                        TmpTrn.AddNewlyCreatedDBObject(MshSbd, True)

                    End If

                End If

                ' Establish Group
                If (GrpRes.Checked And EntLst.Count > 0) Then
                    ' The group name carries a date-time key. If a group with that name already
                    ' exists, nothing is grouped in this run.
                    Dim GrpNam As String = "PLOTSURF_" & GenDateTime.DateTimeKey(Nothing)
                    ' The group is placed in the group dictionary and the transaction before
                    ' Append, because entities can only be appended to a group that is already in
                    ' the database.
                    Dim BrkDag As DBDictionary = TmpDbs.GroupDictionaryId.GetObject(OpenMode.ForWrite)
                    If (BrkDag.Contains(GrpNam) = False) Then
                        Dim NewGrp As New Group("Added: " & Format(Now(), ""), True)
                        BrkDag.SetAt(GrpNam, NewGrp)
                        TmpTrn.AddNewlyCreatedDBObject(NewGrp, True)
                        NewGrp.Append(SupExtObjectId.ToCollection(EntLst))
                    End If
                End If

            End If

            ' Draw Border
            If (DrwExt.Checked) Then
                ' Only TIN data gets a border; the grid branch draws nothing.
                If (TypGrd.Checked) Then
                Else

                    ' Expand Edges
                    If (TinHed.NumEdg = 0) Then
                        ' Boundary edges come from the edge list, so the list is built from the
                        ' triangles when the file held none.
                        ComSurFileIO.TinEdgeSet(TinHed, TinEdg, TinLnk)
                    End If

                    Dim TmpPts() As Point3d = Nothing
                    ' Border vertices come from a reprojected copy of TinPts in the same order, so
                    ' the edge indices still address the right points.
                    Dim BrdLst As New List(Of Point3d)(TinPts)
                    If (PrjAct) Then BrdLst = Project.TransformPoints(SrcTxt.Text, DwgCod, BrdLst)
                    TinGetBorder(TinHed, TinEdg, TinLnk, BrdLst.ToArray(), TmpPts)

                    ' The traced chain becomes the 2D vertices of a closed polyline. When the
                    ' chain ends on its start point, that point appears twice.
                    Dim Plyln As New Polyline(TmpPts.Length)
                    Plyln.SetDatabaseDefaults()
                    Plyln.ColorIndex = 256      ' Color index 256 = ByLayer
                    Plyln.Closed = True

                    For VrtLop As Integer = 0 To TmpPts.Length - 1
                        Plyln.AddVertexAt(VrtLop, SupExtPoint3d.To2D(TmpPts(VrtLop)), 0, 0, 0)
                    Next VrtLop

                    BrkRec.AppendEntity(Plyln)
                    TmpTrn.AddNewlyCreatedDBObject(Plyln, True)

                End If
            End If

            ' Commit makes all geometry, the group and the border permanent together. An exception
            ' before this line leaves the transaction uncommitted, and everything created in this
            ' run is discarded.
            TmpTrn.Commit()

        End Using

        SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Generating Geometry ... " &
                Now().Subtract(Dts1).TotalSeconds.ToString("0.000 Seconds"), True)
        GenSystem.DoEvents()

        ' The form closes after every plot, and MainForm_FormClosing saves the option states at
        ' that point.
        Me.Close()
    End Sub
    ''' <summary>
    ''' Decides whether a point is plotted and, if it is, applies vertical exaggeration through the
    ''' ByRef parameter. The tests run in order: grid null, boundary polygon, then elevation window,
    ''' and the limits are compared on the unexaggerated Z. The boundary test uses drawing
    ''' coordinates, which matches because callers reproject before calling. When VerFac is not 1,
    ''' the new elevation is VerBot + (Z - VerBot) * VerFac; for example, VerBot 100, Z 110 and
    ''' VerFac 3.2808 give 132.808.
    ''' </summary>
    Private Function CheckPoint(ByRef PrcPnt As Point3d) As Boolean
        CheckPoint = True

        ' Check for Null
        If (TypGrd.Checked And PrcPnt.Z = GrdHed.NulVal) Then CheckPoint = False

        ' Check for Boundary
        If (CheckPoint = True AndAlso BndAct = True) Then CheckPoint = SupExtMath.PntInPoly(PrcPnt, SupExtPoint3d.Extents(BndPts), BndPts, False)

        ' Check Elevations
        If (CheckPoint = True) Then
            If (ElvChk = True) Then
                ' Points exactly on ElvMin or ElvMax are kept, since only strict comparisons
                ' reject them.
                If (PrcPnt.Z < ElvMin OrElse PrcPnt.Z > ElvMax) Then CheckPoint = False
            End If
        End If
        If (CheckPoint = True) Then
            If (VerFac <> 1.0) Then SupExtPoint3d.SetElevAbsolute(PrcPnt, VerBot + (PrcPnt.Z - VerBot) * VerFac)
        End If

    End Function
    ''' <summary>
    ''' Mesh modes need every grid vertex, so they clear and lock the elevation limits, lock
    ''' grouping and force PltNul on. The points and faces modes unlock these controls and turn
    ''' PltNul off.
    ''' </summary>
    Private Sub DrawOptionChange(sender As System.Object, e As System.EventArgs) Handles DrwPgm.Click, DrwPts.Click, DrwFac.Click,
                            DrwPfm.Click, DrwSdm.Click

        If (DrwPgm.Checked Or DrwPfm.Checked Or DrwSdm.Checked) Then
            LimMin.Text = ""
            LimMax.Text = ""
            LimTyp.Text = ""
            LimFrm.Enabled = False
            GrpRes.Enabled = False
            PltNul.Checked = True
            PltNul.Enabled = False
        Else
            LimFrm.Enabled = True
            GrpRes.Enabled = True
            PltNul.Checked = False
            PltNul.Enabled = True
        End If

    End Sub
    ''' <summary>
    ''' The three extent buttons share ExtProcess: D draws the extents, S shows them temporarily and
    ''' Z zooms to them.
    ''' </summary>
    Private Sub ExtDrw_Click(sender As System.Object, e As System.EventArgs) Handles ExtDrw.Click

        ExtProcess("D")

    End Sub
    Private Sub ExtSho_Click(sender As System.Object, e As System.EventArgs) Handles ExtSho.Click

        ExtProcess("S")

    End Sub
    Private Sub ExtZom_Click(sender As System.Object, e As System.EventArgs) Handles ExtZom.Click

        ExtProcess("Z")

    End Sub
    ''' <summary>
    ''' Builds the dialog filter from the grid and TIN import filters and loads the chosen file into
    ''' the matching header and data fields. It also fills the info grid and extents and sets the
    ''' source coordinate system. The drawing buttons are enabled only on a successful read.
    ''' </summary>
    Private Sub FilSel_Click(sender As System.Object, e As System.EventArgs) Handles FilSel.Click

        Dim FilLst As New List(Of String)
        FilLst.AddRange(GridSupport.GrdImportFilters())
        FilLst.AddRange(TinSupport.TinImportFilters())
        FilLst.Sort()

        ' Each filter entry must carry its pattern in parentheses. For example, "Grid (*.grd)"
        ' yields the pair "Grid (*.grd)|*.grd", and pairs are joined by | with none after the last
        ' one.
        Dim FilFil As String = "All Supported Formats|" & GenSystem.ExtString(FilLst) & "|"
        For FilLop As Integer = 0 To FilLst.Count - 1
            Dim TmpOne As Integer = FilLst(FilLop).IndexOf("(")
            Dim TmpTwo As Integer = FilLst(FilLop).IndexOf(")")
            Dim TmpExt As String = FilLst(FilLop).Substring(TmpOne + 1, TmpTwo - TmpOne - 1)
            FilFil = FilFil & FilLst(FilLop) & "|" & TmpExt
            FilFil = FilFil & IIf(FilLop < FilLst.Count - 1, "|", "")
        Next FilLop

        Dim OpnDlg As New OpenFileDialog
        OpnDlg.Filter = FilFil
        OpnDlg.Title = "Select Data Source"
        If (OpnDlg.ShowDialog() = DialogResult.OK) Then

            FilCod = ""

            Dim FilNme As String = OpnDlg.FileName
            ' Any type other than GRD is read as a TIN.
            Dim FilTyp As String = ComSupport.ImportType(FilNme)
            TypGrd.Checked = IIf(FilTyp = "GRD", True, False)
            TypTin.Checked = IIf(FilTyp = "TIN", True, False)

            Dim ObjCnt As Long
            Dim OpnFlg As Boolean = False
            If (TypGrd.Checked) Then
                OpnFlg = ComSurFileIO.ReadGridFile(FilNme, GrdHed, GrdDat, False)
                If (OpnFlg = True) Then
                    ' A positive null value in the header is replaced by -32767 before it is
                    ' displayed and before CheckPoint compares against it.
                    If (GrdHed.NulVal > 0) Then GrdHed.NulVal = -32767
                    ObjCnt = GrdHed.NumRow * GrdHed.NumCol
                    VerBas.Text = Format(GrdHed.ElvMin, "0.000")
                    MinPnt = New Point3d(GrdHed.EasMin, GrdHed.NorMin, GrdHed.ElvMin)
                    MaxPnt = New Point3d(GrdHed.EasMax, GrdHed.NorMax, GrdHed.ElvMax)
                    ResGrd.Rows.Clear()
                    ResGrd.Rows.Add("LLX:", Format(GrdHed.EasMin, "0.0000"))
                    ResGrd.Rows.Add("LLY:", Format(GrdHed.NorMin, "0.0000"))
                    ResGrd.Rows.Add("URX:", Format(GrdHed.EasMax, "0.0000"))
                    ResGrd.Rows.Add("URY:", Format(GrdHed.NorMax, "0.0000"))
                    ResGrd.Rows.Add("MinElv:", Format(GrdHed.ElvMin, "0.0000"))
                    ResGrd.Rows.Add("MaxElv:", Format(GrdHed.ElvMax, "0.0000"))
                    ResGrd.Rows.Add("Rows:", Format(GrdHed.NumRow, "0"))
                    ResGrd.Rows.Add("Cols:", Format(GrdHed.NumCol, "0"))
                    ResGrd.Rows.Add("CelWid:", Format(GrdHed.CelWid, "0.0000"))
                    ResGrd.Rows.Add("CelHgt:", Format(GrdHed.CelHgt, "0.0000"))
                    ResGrd.Rows.Add("Rotate:", Format(GrdHed.Rotate, "0.0000"))
                    ResGrd.Rows.Add("Null:", Format(GrdHed.NulVal, ""))
                    ResGrd.Rows.Add("Desc:", GrdHed.DesStr)
                    ResGrd.Rows.Add("ProjCode:", GrdHed.PrjCod)
                    ResGrd.Rows.Add("Creator:", GrdHed.CreNam)
                    ResGrd.Rows.Add("Created:", Format(GrdHed.DatTim, ""))
                    ResGrd.CurrentCell = Nothing
                    ' A positive EPSG code in the header takes priority; otherwise the projection
                    ' is looked up from the file name. An empty result leaves reprojection off in
                    ' Accept_Click.
                    If (GrdHed.PrjCod > 0) Then
                        FilCod = Project.FindAliasFromEpsg(GrdHed.PrjCod)
                        SrcTxt.Text = FilCod
                    Else
                        FilCod = Project.FindProjection(FilNme)
                        SrcTxt.Text = FilCod
                    End If
                End If
                ' PolygonMesh is offered only below 32767 vertices. For example, 180 by 180
                ' (32400) qualifies, but 182 by 181 (32942) does not.
                DrwPgm.Enabled = CBool((GrdHed.NumCol * GrdHed.NumRow) < 32767)
                DrwPfm.Enabled = True
                DrwSdm.Enabled = True
            Else
                OpnFlg = ComSurFileIO.ReadTinFile(FilNme, TinHed, TinEdg, TinLnk, TinPts, False)
                If (OpnFlg = True) Then
                    ObjCnt = TinHed.NumPts
                    VerBas.Text = Format(TinHed.ElvMin, "0.000")
                    MinPnt = New Point3d(TinHed.EasMin, TinHed.NorMin, TinHed.ElvMin)
                    MaxPnt = New Point3d(TinHed.EasMax, TinHed.NorMax, TinHed.ElvMax)
                    ResGrd.Rows.Clear()
                    ResGrd.Rows.Add("LLX:", Format(TinHed.EasMin, "0.0000"))
                    ResGrd.Rows.Add("LLY:", Format(TinHed.NorMin, "0.0000"))
                    ResGrd.Rows.Add("URX:", Format(TinHed.EasMax, "0.0000"))
                    ResGrd.Rows.Add("URY:", Format(TinHed.NorMax, "0.0000"))
                    ResGrd.Rows.Add("MinElv:", Format(TinHed.ElvMin, "0.0000"))
                    ResGrd.Rows.Add("MaxElv:", Format(TinHed.ElvMax, "0.0000"))
                    ResGrd.Rows.Add("Edges:", Format(TinHed.NumEdg, "0"))
                    ResGrd.Rows.Add("Points:", Format(TinHed.NumPts, "0"))
                    ResGrd.Rows.Add("Triangles:", Format(TinHed.NumTri, "0"))
                    ResGrd.Rows.Add("Desc:", TinHed.DesStr)
                    ResGrd.Rows.Add("ProjCode:", Format(TinHed.PrjCod, "0"))
                    ResGrd.Rows.Add("Creator:", TinHed.CreNam)
                    ResGrd.Rows.Add("Created:", Format(TinHed.DatTim, ""))
                    ResGrd.CurrentCell = Nothing
                    If (TinHed.PrjCod > 0) Then
                        FilCod = Project.FindAliasFromEpsg(TinHed.PrjCod)
                        SrcTxt.Text = FilCod
                    Else
                        FilCod = Project.FindProjection(FilNme)
                        SrcTxt.Text = FilCod
                    End If
                End If
                ' TIN data has no row and column layout, so the two grid-only mesh modes are
                ' disabled and faces become the selected mode.
                DrwFac.Checked = True
                DrwPgm.Enabled = False
                DrwPfm.Enabled = False
                DrwSdm.Enabled = True
            End If

            ' A failed read leaves the file label and buttons as they were.
            If (OpnFlg = True) Then
                FilLbl.Text = FilNme

                Accept.Enabled = True
                ExtDrw.Enabled = True
                ExtSho.Enabled = True
                ExtZom.Enabled = True
                FilSys.Enabled = GenStrings.IsValid(FilCod)

            End If
        End If

    End Sub
    ''' <summary>
    ''' Shows the WKT description of the file's coordinate system; nothing appears when no WKT is
    ''' returned.
    ''' </summary>
    Private Sub FilSys_Click(sender As System.Object, e As System.EventArgs) Handles FilSys.Click

        Dim WktStr As String = Project.WktInfo(FilCod)
        If (GenStrings.IsValid(WktStr)) Then MsgBox(WktStr, MsgBoxStyle.Information, "MapWorks")

    End Sub
    ''' <summary>
    ''' Choosing None switches the boundary off. The other choices hide the form, prompt in the
    ''' editor for a rectangle or an entity, and store its points in BndPts. A cancelled prompt, or
    ''' an entity with fewer than three points, sets the choice back to None.
    ''' </summary>
    Private Sub LimTyp_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles LimTyp.SelectedIndexChanged

        If (LimTyp.Text = "None") Then
            BndAct = False
        Else
            Me.Hide()
            Select Case LimTyp.Text
                Case "Rectangle"
                    SupExtEditor.FormHide(SupExtEditor.ActEdt(), Me, False)
                    Dim PntOptBse As New PromptPointOptions(vbCrLf & "DS> Lower Left Corner:")
                    Dim PntCorBse As PromptPointResult = SupExtEditor.ActEdt().GetPoint(PntOptBse)
                    If (PntCorBse.Status = PromptStatus.OK) Then
                        ' The corner prompt rubber-bands from the first point. Both corners feed
                        ' an extents box whose 2D corners form the boundary, whichever corner is
                        ' picked first.
                        Dim PntOptNxt As New PromptCornerOptions(vbCrLf & "DS> Upper Right Corner:", PntCorBse.Value)
                        PntOptNxt.BasePoint = PntCorBse.Value
                        Dim PntCorNxt As PromptPointResult = SupExtEditor.ActEdt().GetCorner(PntOptNxt)
                        If (PntCorNxt.Status = PromptStatus.OK) Then
                            Dim ByrExt As New Extents3d
                            ByrExt.AddPoint(PntCorBse.Value)
                            ByrExt.AddPoint(PntCorNxt.Value)
                            BndPts = SupExtExtents3d.Points2D(ByrExt)
                            BndAct = True
                        Else
                            LimTyp.Text = "None"
                        End If
                    Else
                        LimTyp.Text = "None"
                    End If
                    SupExtEditor.FormShow(SupExtEditor.ActEdt(), Me, False)

                Case "Object"
                    Dim EntOpt As New PromptEntityOptions(vbLf & "DS> Select Boundary Object:")
                    EntOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
                    Dim EntRes As PromptEntityResult = SupExtEditor.ActEdt().GetEntity(EntOpt)
                    If (EntRes.Status = PromptStatus.OK) Then
                        Using TmpTrn As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
                            Dim CutEnt As Entity = EntRes.ObjectId.GetObject(OpenMode.ForRead)
                            ' The entity is read inside its own transaction. SupExtEntity.Points
                            ' supplies its vertices, and at least three are needed to form a
                            ' polygon.
                            Dim CutPts As List(Of Point3d) = SupExtEntity.Points(CutEnt, -1)
                            If (CutPts.Count > 2) Then
                                BndPts = CutPts
                                BndAct = True
                            Else
                                MsgBox("Invalid Selection", MsgBoxStyle.Exclamation, Me.Text)
                                LimTyp.Text = "None"
                            End If
                            TmpTrn.Commit()
                        End Using
                    Else
                        LimTyp.Text = "None"
                    End If
            End Select
            Me.Show()

        End If

    End Sub
    ''' <summary>
    ''' Saves each option state under the C3DTools key and ObjKey; MainForm_Load reads them back.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        GenRegistry.RegPutValue("C3DTools", ObjKey, "DrwPts", DrwPts.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "DrwFac", DrwFac.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "DrwPgm", DrwPgm.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "DrwPfm", DrwPfm.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "DrwSdm", DrwSdm.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "GrpRes", GrpRes.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "ZomRes", ZomRes.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "DrwInt", DrwInt.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "DrwExt", DrwExt.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "PltNul", PltNul.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "SysEvt", SysEvt.Checked)

    End Sub
    ''' <summary>
    ''' Applies the dark theme, restores saved options with their defaults (faces, zoom and interior
    ''' on), fills the limit and exaggeration lists, and reads the drawing's coordinate system.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        If (SupExtEditor.DarkTheme(SupExtEditor.ActEdt()) = True) Then
            Dim ForTmp As Control = Me
            GenForms.SetDark(ForTmp, AppSupport.AppUseBlu)
        End If
        If (Debugger.IsAttached = False) Then Me.Text = "C3DTools " & Me.Text

        ' Load Registry

        DrwPts.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "DrwPts", False)
        DrwFac.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "DrwFac", True)
        DrwPgm.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "DrwPgm", False)
        DrwPfm.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "DrwPfm", False)
        DrwSdm.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "DrwSdm", False)
        GrpRes.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "GrpRes", False)
        ZomRes.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "ZomRes", True)
        DrwInt.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "DrwInt", True)
        DrwExt.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "DrwExt", False)
        PltNul.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "PltNul", False)
        SysEvt.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "SysEvt", False)

        LimTyp.Items.Add("None")
        LimTyp.Items.Add("Object")
        LimTyp.Items.Add("Rectangle")
        LimTyp.SelectedIndex = 0

        ' The exaggeration choices are 1.0 and the reciprocal pair 12 / 39.37 (about 0.3048) and
        ' 39.37 / 12 (about 3.2808).
        VerExg.Items.Add("1.0")
        VerExg.Items.Add(Format(12 / 39.37, GenFormat.FormatStr(16, False)))
        VerExg.Items.Add(Format(39.37 / 12, GenFormat.FormatStr(16, False)))

        ' Import Configuration

        DwgCod = Project.DwgCodeGet()
        ' Without a drawing coordinate system the source controls are disabled, and Accept_Click
        ' and ExtProcess never reproject.
        If (GenStrings.IsValid(DwgCod) = False) Then
            SrcLbl.Enabled = False
            SrcTxt.Enabled = False
            SrcSel.Enabled = False
        End If

        ResGrd.CurrentCell = Nothing
        FilSys.Enabled = False

    End Sub
    Private Sub ShoHlp_Click(sender As System.Object, e As System.EventArgs) Handles ShoHlp.Click

        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), ObjKey)

    End Sub
    ''' <summary>
    ''' Opens the system picker preselected with the current code when the text is numeric, and with
    ''' -1 otherwise. A returned code above -1 replaces the text.
    ''' </summary>
    Private Sub SrcSel_Click(sender As System.Object, e As System.EventArgs) Handles SrcSel.Click

        Dim SrcCod As Integer = -1
        If (GenStrings.IsValid(SrcTxt.Text)) Then
            If (IsNumeric(SrcTxt.Text)) Then SrcCod = CLng(SrcTxt.Text)
        End If
        Dim ProCod As Integer = Project.SelectSystem(SrcCod)
        If (ProCod > -1) Then SrcTxt.Text = ProCod.ToString

    End Sub
#End Region

#Region "Functions"

    ''' <summary>
    ''' Works on reprojected copies of MinPnt and MaxPnt, so repeated calls never shift the stored
    ''' extents. Only the X and Y of the extents are used for D and S.
    ''' </summary>
    Private Sub ExtProcess(ProCmd As String)

        Dim ExtMin As Point3d = MinPnt
        Dim ExtMax As Point3d = MaxPnt

        If (GenStrings.IsValid(SrcTxt.Text) AndAlso GenStrings.IsValid(DwgCod)) Then
            ExtMin = Project.TransformPoint(SrcTxt.Text, DwgCod, ExtMin)
            ExtMax = Project.TransformPoint(SrcTxt.Text, DwgCod, ExtMax)
        End If

        Select Case ProCmd
            Case "D"
                ' D adds a permanent closed four-vertex polyline around the extents, in its own
                ' committed transaction.
                Using TmpTrn As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
                    Dim NewBtr As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs(), OpenMode.ForWrite)
                    Dim NewPln As New Polyline(4)
                    NewPln.SetDatabaseDefaults()
                    NewPln.ColorIndex = 256      ' Color index 256 = ByLayer
                    NewPln.Closed = True
                    NewPln.AddVertexAt(0, New Point2d(ExtMin.X, ExtMin.Y), 0, 0, 0)
                    NewPln.AddVertexAt(1, New Point2d(ExtMin.X, ExtMax.Y), 0, 0, 0)
                    NewPln.AddVertexAt(2, New Point2d(ExtMax.X, ExtMax.Y), 0, 0, 0)
                    NewPln.AddVertexAt(3, New Point2d(ExtMax.X, ExtMin.Y), 0, 0, 0)
                    NewBtr.AppendEntity(NewPln)
                    TmpTrn.AddNewlyCreatedDBObject(NewPln, True)
                    TmpTrn.Commit()
                End Using
            Case "S"
                ' S draws four temporary vectors around the extents at Z = 0 and then refreshes
                ' the screen; the vectors are not added to the drawing database.
                SupExtEditor.GrDraw(New Point3d(ExtMin.X, ExtMin.Y, 0),
                                    New Point3d(ExtMin.X, ExtMax.Y, 0), 1, True)
                SupExtEditor.GrDraw(New Point3d(ExtMin.X, ExtMax.Y, 0),
                                    New Point3d(ExtMax.X, ExtMax.Y, 0), 1, True)
                SupExtEditor.GrDraw(New Point3d(ExtMax.X, ExtMax.Y, 0),
                                    New Point3d(ExtMax.X, ExtMin.Y, 0), 1, True)
                SupExtEditor.GrDraw(New Point3d(ExtMax.X, ExtMin.Y, 0),
                                    New Point3d(ExtMin.X, ExtMin.Y, 0), 1, True)
                SupExtEditor.ActEdt.UpdateScreen()
            Case "Z"
                ' Z uses the same zoom call and 0.1 factor as Accept_Click.
                SupExtEditor.ZoomWindow(SupExtEditor.ActEdt(), ExtMin, ExtMax, 0.1F)
        End Select
    End Sub
    ''' <summary>
    ''' Writes a DsRectMesh to model space as a PolygonMesh, PolyFaceMesh or SubDMesh according to
    ''' Type, using the caller's top transaction, which must be open. Points are read row-major in
    ''' every branch. Returns the new ObjectId, or ObjectId.Null when Type matches none of the
    ''' branches.
    ''' </summary>
    Private Function PolyMeshAdd(WrkDat As DsRectMesh) As ObjectId

        PolyMeshAdd = ObjectId.Null
        Dim TmpTrn As Transaction = SupExtDatabase.ActDbs().TransactionManager.TopTransaction
        Dim BrkRec As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs(), OpenMode.ForWrite)

        If (WrkDat.Type = Math.PolyMeshType.QuadSimpleMesh) Then

            Dim ColLst As New Point3dCollection
            For RowLop As Integer = 0 To WrkDat.RowCnt - 1
                For ColLop As Integer = 0 To WrkDat.ColCnt - 1
                    ColLst.Add(WrkDat.PntArr(RowLop, ColLop))
                Next ColLop
            Next RowLop
            ' A simple mesh with RowCnt by ColCnt vertices, open in both directions, takes the
            ' row-major collection as it is.
            Dim NewMsh As New PolygonMesh(PolyMeshType.SimpleMesh, WrkDat.RowCnt, WrkDat.ColCnt, ColLst, False, False)
            NewMsh.SetDatabaseDefaults()

            BrkRec.AppendEntity(NewMsh)
            TmpTrn.AddNewlyCreatedDBObject(NewMsh, True)
            PolyMeshAdd = NewMsh.ObjectId

        ElseIf (WrkDat.Type = Math.PolyMeshType.PolyFaceMesh) Then

            Dim NewMsh As New PolyFaceMesh()

            NewMsh.SetDatabaseDefaults()
            ' The PolyFaceMesh is appended and registered before any vertex, because vertices and
            ' face records can only be appended to a mesh that is already in the database.
            BrkRec.AppendEntity(NewMsh)
            TmpTrn.AddNewlyCreatedDBObject(NewMsh, True)           '   Add Mesh to data base
            For RowLop As Integer = 0 To WrkDat.RowCnt - 1
                For ColLop As Integer = 0 To WrkDat.ColCnt - 1
                    Dim TmpPnt As Point3d = WrkDat.PntArr(RowLop, ColLop)
                    Dim NewPnt As New PolyFaceMeshVertex(TmpPnt)
                    NewMsh.AppendVertex(NewPnt)
                    TmpTrn.AddNewlyCreatedDBObject(NewPnt, True)
                Next ColLop
            Next RowLop
            ' Face records use 1-based vertex numbers: PntOne is the first vertex of the current
            ' row and PntTwo the first vertex of the next. With ColCnt 4, the first cell gives
            ' corners 1, 2, 6, 5, a loop around the cell.
            Dim PntOne As Integer = 1
            Dim PntTwo As Integer = WrkDat.ColCnt + 1
            For RowLop As Integer = 0 To WrkDat.RowCnt - 2
                For ColLop As Integer = 0 To WrkDat.ColCnt - 2
                    Dim Cor1 As Integer = PntOne + ColLop + 0
                    Dim Cor2 As Integer = PntOne + ColLop + 1
                    Dim Cor3 As Integer = PntTwo + ColLop + 0
                    Dim Cor4 As Integer = PntTwo + ColLop + 1
                    Dim NewFce As New FaceRecord(Cor1, Cor2, Cor4, Cor3)
                    NewMsh.AppendFaceRecord(NewFce)
                    TmpTrn.AddNewlyCreatedDBObject(NewFce, True)
                Next ColLop
                ' Both counters step by one row, so the next pass starts on the following pair of
                ' rows.
                PntOne = PntOne + WrkDat.ColCnt
                PntTwo = PntTwo + WrkDat.ColCnt
            Next RowLop
            PolyMeshAdd = NewMsh.ObjectId

        ElseIf (WrkDat.Type = Math.PolyMeshType.SubDMesh) Then

            Dim MshPts As New Point3dCollection
            For RowLop As Integer = 0 To WrkDat.RowCnt - 1
                For ColLop As Integer = 0 To WrkDat.ColCnt - 1
                    MshPts.Add(WrkDat.PntArr(RowLop, ColLop))
                Next ColLop
            Next RowLop

            ' SubDMesh indices are 0-based. Each face is written as 4 followed by the corners One,
            ' Two, For, Thr; with ColCnt 4, the first cell gives 0, 1, 5, 4, the same loop as the
            ' PolyFaceMesh branch.
            Dim MshTop As New Int32Collection
            Dim FceVrt As Integer = 0
            Dim FceNxt As Integer = WrkDat.ColCnt
            For RowLop As Integer = 0 To WrkDat.RowCnt - 2
                For ColLop As Integer = 0 To WrkDat.ColCnt - 2
                    Dim IdxOne As Integer = FceVrt + ColLop + 0
                    Dim IdxTwo As Integer = FceVrt + ColLop + 1
                    Dim IdxThr As Integer = FceNxt + ColLop + 0
                    Dim IdxFor As Integer = FceNxt + ColLop + 1
                    ' Point must be in counter clockwise direction

                    MshTop.Add(4)
                    MshTop.Add(IdxOne)
                    MshTop.Add(IdxTwo)
                    MshTop.Add(IdxFor)
                    MshTop.Add(IdxThr)
                Next ColLop
                FceVrt = FceVrt + WrkDat.ColCnt
                FceNxt = FceNxt + WrkDat.ColCnt
            Next RowLop
            Dim MshSbd As New Autodesk.AutoCAD.DatabaseServices.SubDMesh()
            MshSbd.SetDatabaseDefaults()
            MshSbd.SetSubDMesh(MshPts, MshTop, 0)
            BrkRec.AppendEntity(MshSbd)
            TmpTrn.AddNewlyCreatedDBObject(MshSbd, True)
            PolyMeshAdd = MshSbd.ObjectId

        End If

    End Function

    ''' <summary>
    ''' Traces the outer boundary of a TIN from its non-interior edges into PrcPts, taking
    ''' coordinates from TmpPts, which the caller has already reprojected. When two or fewer such
    ''' edges exist, PrcPts is left unchanged.
    ''' </summary>
    Private Sub TinGetBorder(ByRef PrcHed As TinSupport.OldHeader, ByRef PrcEdg() As TinSupport.TinEdge, ByRef PrcTri() As TinSupport.TinTriangle,
                             ByRef TmpPts() As Point3d,
                                ByRef PrcPts() As Point3d)

        Dim LnkTmp As New List(Of Point3d)
        Dim LnkSrt As New List(Of Point3d)
        ' Endpoints closer than Eps count as the same point when chaining edges.
        Dim Eps As Double = 0.00000001

        If (PrcHed.NumEdg = 0) Then ComSurFileIO.TinEdgeSet(PrcHed, PrcEdg, PrcTri)

        ' Create temporary lines to solve endpoints
        For EdgLop As UInt32 = 0 To PrcHed.NumEdg - 1
            ' Each edge not flagged interior is stored as a start point in LnkTmp and an end point
            ' in LnkSrt, at the same index.
            If (PrcEdg(EdgLop).Int = False) Then
                LnkTmp.Add(TmpPts(PrcEdg(EdgLop).Id1))
                LnkSrt.Add(TmpPts(PrcEdg(EdgLop).Id2))
            End If
        Next EdgLop

        ' Sort and connect all to find boundary lines
        If (LnkTmp.Count > 2) Then
            Dim VerDun As Boolean
            Dim VerTot As Long = LnkTmp.Count
            ' VerTck marks edges already in the chain; edge 0 seeds the chain with its two
            ' endpoints.
            Dim VerTck(VerTot) As Boolean
            Dim VerPrm As New List(Of Point3d)

            ' Add the first two points to the polyline
            VerPrm.Add(LnkTmp(0))
            VerPrm.Add(LnkSrt(0))
            VerTck(0) = True

            ' Keep getting points until run out
            Dim LnkDun As Boolean
            ' Each pass searches the unused edges for one that touches either end of the chain in
            ' either direction, attaches its far end and restarts; the loop ends after a pass that
            ' attaches nothing. For a square with edges P0-P1, P2-P1, P2-P3 and P3-P0, the chain
            ' grows P0 P1, then P2 through the reversed edge, then P3, then P0 again, closing on
            ' its start. Only edges connected to edge 0 are reached, so one outline is traced.
            Do
                LnkDun = False
                For LnkLop As UInt32 = 1 To VerTot - 1
                    If (VerTck(LnkLop) = False) Then      ' If have not been added yet 
                        ' The matching order is chain end to edge start, chain start to edge end,
                        ' chain end to edge end, then chain start to edge start. The first match
                        ' in index order wins.
                        If (SupExtMath.PntEqual(VerPrm(VerPrm.Count - 1), LnkTmp(LnkLop), True, Eps) = True) Then
                            VerPrm.Add(LnkSrt(LnkLop))
                            VerTck(LnkLop) = True
                            LnkDun = True
                            Exit For
                        ElseIf (SupExtMath.PntEqual(VerPrm(0), LnkSrt(LnkLop), True, Eps) = True) Then
                            VerPrm.Insert(0, LnkTmp(LnkLop))
                            VerTck(LnkLop) = True
                            LnkDun = True
                            Exit For
                        ElseIf (SupExtMath.PntEqual(VerPrm(VerPrm.Count - 1), LnkSrt(LnkLop), True, Eps) = True) Then
                            VerPrm.Add(LnkTmp(LnkLop))
                            VerTck(LnkLop) = True
                            LnkDun = True
                            Exit For
                        ElseIf (SupExtMath.PntEqual(VerPrm(0), LnkTmp(LnkLop), True, Eps) = True) Then
                            VerPrm.Insert(0, LnkSrt(LnkLop))
                            VerTck(LnkLop) = True
                            LnkDun = True

                            Exit For
                        End If
                    End If
                Next LnkLop
                If (LnkDun = False) Then VerDun = True
            Loop Until (VerDun = True)

            ' Copy Points over
            PrcPts = VerPrm.ToArray


        End If

    End Sub

#End Region

End Class
