Imports System.Reflection
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.StandIn
Imports TorneTix
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports CivDbs = Autodesk.Civil.DatabaseServices

''' <summary>
''' The Surfaces dialog commands: each dialog opened as its command opens it (behind the licence check), driven
''' through its controls, with the drawing or the files checked afterwards.
''' </summary>

Public Class SurfaceDialogTests

    ' A dialog that failed to open leaves no script behind for the next test.
    Public Sub New()
        FormDriver.Clear()
    End Sub

#Region "Helpers"

    ''' <summary>A control (or tool-strip item) of a form by its field name.</summary>
    Private Shared Function Ctl(Of T)(ByVal Frm As Form, ByVal Name As String) As T
        Dim Prp As PropertyInfo = Frm.GetType().GetProperty(Name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
        Return CType(Prp.GetValue(Frm), T)
    End Function

    ''' <summary>Calls a member of the form the way one of its file dialogs would have.</summary>
    Private Shared Sub Invoke(ByVal Frm As Form, ByVal Name As String, ParamArray Args As Object())
        Frm.GetType().GetMethod(Name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(Frm, Args)
    End Sub

    Private Shared Sub Click(ByVal Frm As Form, ByVal Name As String)
        Ctl(Of Button)(Frm, Name).PerformClick()
    End Sub

    ''' <summary>A Civil TIN surface made of the given points.</summary>
    Private Shared Function AddTin(ByVal Db As Database, ByVal Name As String, ByVal Pts As IEnumerable(Of Point3d)) As ObjectId
        Using Tr As Transaction = Db.TransactionManager.StartTransaction
            Dim Id As ObjectId = CivDbs.TinSurface.Create(Db, Name)
            Dim Sur As CivDbs.TinSurface = Tr.GetObject(Id, OpenMode.ForWrite)
            Sur.AddVertices(New Point3dCollection(Pts.ToArray))
            Tr.Commit()
            Return Id
        End Using
    End Function

    ''' <summary>The points of a plane z = Z0 + Sx·x + Sy·y on a Step grid over [X0, X1] × [Y0, Y1].</summary>
    Private Shared Function Plane(ByVal X0 As Double, ByVal X1 As Double, ByVal Y0 As Double, ByVal Y1 As Double, ByVal StpVal As Double, ByVal Z0 As Double, ByVal Sx As Double, ByVal Sy As Double) As List(Of Point3d)
        Dim Pts As New List(Of Point3d)
        For X As Double = X0 To X1 + 0.000001 Step StpVal
            For Y As Double = Y0 To Y1 + 0.000001 Step StpVal
                Pts.Add(New Point3d(X, Y, Z0 + Sx * X + Sy * Y))
            Next
        Next
        Return Pts
    End Function

    Private Shared Function AddEntity(ByVal Db As Database, ByVal Ent As Entity) As ObjectId
        Using Tr As Transaction = Db.TransactionManager.StartTransaction
            Dim Ms As BlockTableRecord = Tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Db), OpenMode.ForWrite)
            Dim Id As ObjectId = Ms.AppendEntity(Ent)
            Tr.AddNewlyCreatedDBObject(Ent, True)
            Tr.Commit()
            Return Id
        End Using
    End Function

    ''' <summary>The model-space entities of a type, read in a transaction of their own.</summary>
    Private Shared Function ModelEntities(Of T As Entity)(ByVal Db As Database) As List(Of T)
        Dim Res As New List(Of T)
        Using Tr As Transaction = Db.TransactionManager.StartTransaction
            Dim Ms As BlockTableRecord = Tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Db), OpenMode.ForRead)
            For Each Id As ObjectId In Ms
                Dim Ent As T = TryCast(Tr.GetObject(Id, OpenMode.ForRead), T)
                If Ent IsNot Nothing Then Res.Add(Ent)
            Next
            Tr.Commit()
        End Using
        Return Res
    End Function

    Private Shared Function LayerOf(ByVal Ent As Entity) As String
        Return Ent.Layer
    End Function

    Private Shared Function TempFile(ByVal Ext As String) As String
        Return IO.Path.Combine(IO.Path.GetTempPath, "tt-surd-" & Guid.NewGuid.ToString("N") & Ext)
    End Function

#End Region

#Region "Jobs"

    ' SurGrdVec: a plane rising 0.1 a unit eastward, vectors every 50 units 5 long: 9 vectors, each 5 west and 0.5 down.
    <Fact>
    Public Sub GradeVectorsPointDownhill()
        Dim Doc = TestHost.NewDrawing()
        AddTin(Doc.Database, "Ground", Plane(0, 100, 0, 100, 10, 100, 0.1, 0))
        FormDriver.OnNextDialog(Sub(F)
                                    Ctl(Of NumericUpDown)(F, "GrdInt").Value = 50
                                    Ctl(Of NumericUpDown)(F, "VecLen").Value = 5
                                    Ctl(Of CheckBox)(F, "GrdLab").Checked = False
                                    Ctl(Of ComboBox)(F, "LayNam").Text = "GV"
                                    Click(F, "Accept")
                                End Sub)
        AcApp.ShowModalDialog(New SurGradeVecs())
        Dim Lns As List(Of Line) = ModelEntities(Of Line)(Doc.Database)
        Assert.Equal(9, Lns.Count)
        For Each Ln As Line In Lns
            Assert.Equal("GV", Ln.Layer)
            Assert.Equal(-5.0, Ln.EndPoint.X - Ln.StartPoint.X, 6)
            Assert.Equal(0.0, Ln.EndPoint.Y - Ln.StartPoint.Y, 6)
            Assert.Equal(-0.5, Ln.EndPoint.Z - Ln.StartPoint.Z, 6)
            Assert.Equal(100 + 0.1 * Ln.StartPoint.X, Ln.StartPoint.Z, 6)
        Next
    End Sub

    ' SurMulPrc: A (z 100 over 0–100) and B (z 110 over 50–150), Highest every 25: 15 nodes of the shared 50–100 strip, all 110.
    <Fact>
    Public Sub MultiSurfaceHighest()
        Dim Doc = TestHost.NewDrawing()
        AddTin(Doc.Database, "A", Plane(0, 100, 0, 100, 25, 100, 0, 0))
        AddTin(Doc.Database, "B", Plane(50, 150, 0, 100, 25, 110, 0, 0))
        FormDriver.OnNextDialog(Sub(F)
                                    Dim Lst As CheckedListBox = Ctl(Of CheckedListBox)(F, "SurLst")
                                    Lst.SetItemChecked(0, True) : Lst.SetItemChecked(1, True)
                                    Ctl(Of ComboBox)(F, "OpeLst").SelectedIndex = 0
                                    Ctl(Of NumericUpDown)(F, "GrdInt").Value = 25
                                    Ctl(Of TextBox)(F, "NewNam").Text = "Top"
                                    Click(F, "Accept")
                                End Sub)
        AcApp.ShowModalDialog(New SurMultiProc())
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
            Dim Sur As CivDbs.TinSurface = Tr.GetObject(Surfaces.GetObjectId("Top"), OpenMode.ForRead)
            Dim Prp As CivDbs.GeneralSurfaceProperties = Sur.GetGeneralProperties
            Assert.Equal(15, Prp.NumberOfPoints)
            Assert.Equal(50.0, Prp.MinimumCoordinateX, 6)
            Assert.Equal(100.0, Prp.MaximumCoordinateX, 6)
            Assert.Equal(110.0, Prp.MinimumElevation, 6)
            Assert.Equal(110.0, Prp.MaximumElevation, 6)
            Tr.Commit()
        End Using
    End Sub

    ' SurSolMak: a 2-triangle surface at z 100–110, solids to fixed elevation 90: one solid a triangle on layer SOL, bottoms at 90.
    <Fact>
    Public Sub MakeSolidsToElevation()
        Dim Doc = TestHost.NewDrawing()
        AddTin(Doc.Database, "Pad", {New Point3d(0, 0, 100), New Point3d(10, 0, 105), New Point3d(10, 10, 110), New Point3d(0, 10, 105)})
        FormDriver.OnNextDialog(Sub(F)
                                    Ctl(Of RadioButton)(F, "BotElv").Checked = True
                                    Ctl(Of NumericUpDown)(F, "BotVal").Value = 90
                                    Ctl(Of ComboBox)(F, "LayNam").Text = "SOL"
                                    Click(F, "Accept")
                                End Sub)
        AcApp.ShowModalDialog(New SurMakeSolid())
        Dim Sols As List(Of Solid3d) = ModelEntities(Of Solid3d)(Doc.Database)
        Assert.Equal(2, Sols.Count)
        For Each Sol As Solid3d In Sols
            Assert.Equal("SOL", Sol.Layer)
            Assert.Equal(90.0, Sol.GeometricExtents.MinPoint.Z, 6)
            Assert.True(Sol.GeometricExtents.MaxPoint.Z >= 105)
        Next
    End Sub

    ' SurTinRec: two 3D faces sharing an edge, selected with ALL, written as a VTP TIN: 4 points, 2 triangles.
    <Fact>
    Public Sub TinReconstructFromFaces()
        Dim Doc = TestHost.NewDrawing("ALL")
        Dim P1 As New Point3d(0, 0, 10), P2 As New Point3d(10, 0, 11), P3 As New Point3d(10, 10, 12), P4 As New Point3d(0, 10, 11)
        AddEntity(Doc.Database, New Face(P1, P2, P3, True, True, True, True))
        AddEntity(Doc.Database, New Face(P1, P3, P4, True, True, True, True))
        Dim Fil As String = TempFile(".itf")
        Try
            FormDriver.OnNextDialog(Sub(F)
                                        Ctl(Of CheckBox)(F, "IgnZer").Checked = True
                                        Click(F, "ObjSel")
                                        Ctl(Of TextBox)(F, "TarFil").Text = Fil
                                        Click(F, "Accept")
                                    End Sub)
            Assert.Equal(DialogResult.OK, AcApp.ShowModalDialog(New SurTinRecon()))
            Dim Tin As New TinFile
            Tin.Import(Fil, False)
            Assert.Equal(4, Tin.Points.Count)
            Assert.Equal(2, Tin.Triangles.Count)
            Assert.Contains(P3, Tin.Points)
        Finally
            IO.File.Delete(Fil)
        End Try
    End Sub

    ' SurGrdEdt: a 3 x 3 grid at z 10 (Surfer ASCII), raised by 2.5 inside a closed square round the centre node only.
    <Fact>
    Public Sub GridEditRaisesInsideBoundary()
        Dim Src As String = TempFile(".asc"), Tar As String = TempFile(".asc")
        Dim Hed As New GridSupport.GridHeader With {.DesStr = "test", .EasMin = 0, .NorMin = 0, .EasMax = 20, .NorMax = 20, .ElvMin = 10, .ElvMax = 10,
            .NumRow = 3, .NumCol = 3, .CelWid = 10, .CelHgt = 10, .NulVal = -32767}
        Dim Dat(2, 2) As Double
        For R As Integer = 0 To 2 : For C As Integer = 0 To 2 : Dat(R, C) = 10 : Next : Next
        ComSurFileIO.WriteGridFile(Src, 0, Hed, Dat)
        Dim Pln As New Polyline()
        Pln.AddVertexAt(0, New Point2d(5, 5), 0, 0, 0) : Pln.AddVertexAt(1, New Point2d(15, 5), 0, 0, 0)
        Pln.AddVertexAt(2, New Point2d(15, 15), 0, 0, 0) : Pln.AddVertexAt(3, New Point2d(5, 15), 0, 0, 0)
        Pln.Closed = True
        Dim Doc = TestHost.NewDrawing()
        Dim PlnId As ObjectId = AddEntity(Doc.Database, Pln)
        HostIO.Feed(PlnId.Handle.ToString)
        Try
            FormDriver.OnNextDialog(Sub(F)
                                        Invoke(F, "OpenGrid", Src)
                                        Click(F, "AreSel")
                                        Ctl(Of ComboBox)(F, "OpeLst").SelectedIndex = 1
                                        Ctl(Of NumericUpDown)(F, "OpeVal").Value = 2.5D
                                        Ctl(Of TextBox)(F, "TarFil").Text = Tar
                                        Click(F, "Accept")
                                    End Sub)
            Assert.Equal(DialogResult.OK, AcApp.ShowModalDialog(New SurGridEdit()))
            Dim Grd As New GridFile
            Grd.Import(Tar, False)
            Assert.True(Grd.IsValid)
            Assert.Equal(12.5, Grd.GridNodePnt(1, 1).Z, 6)
            Assert.Equal(10.0, Grd.GridNodePnt(0, 0).Z, 6)
            Assert.Equal(10.0, Grd.GridNodePnt(2, 1).Z, 6)
        Finally
            IO.File.Delete(Src) : IO.File.Delete(Tar)
        End Try
    End Sub

    ' SurGrdRec: points on a lattice (z = 100 + 10 row + col), cell typed as given: a grid file of that size with each
    ' node's z. 9 points 10 apart, cell 10: 3 x 3. 2 x 4 points 1/3 apart, cell typed to eight decimals (0.33333333):
    ' the node at column 3, row 1 (x 0.99999999 vs 1, y 0.33333333 vs 1/3) still takes its point, z 113, not the null value.
    ' OK before a target file is chosen warns and leaves the dialog open for the file.
    <Theory>
    <InlineData(10.0, "10", 3, 3)>
    <InlineData(1.0 / 3, "0.33333333", 2, 4)>
    Public Sub GridReconFromPoints(ByVal Stp As Double, ByVal Cel As String, ByVal Rows As Integer, ByVal Cols As Integer)
        Dim Doc = TestHost.NewDrawing("ALL")
        For R As Integer = 0 To Rows - 1
            For C As Integer = 0 To Cols - 1
                AddEntity(Doc.Database, New DBPoint(New Point3d(C * Stp, R * Stp, 100 + 10 * R + C)))
            Next
        Next
        Dim Fil As String = TempFile(".asc")
        Try
            FormDriver.OnNextDialog(Sub(F)
                                        Click(F, "ObjSel")
                                        Ctl(Of TextBox)(F, "CelWid").Text = Cel
                                        Ctl(Of TextBox)(F, "CelHgt").Text = Cel
                                        Ctl(Of Label)(F, "NumRow").Text = CStr(Rows)
                                        Ctl(Of Label)(F, "NumCol").Text = CStr(Cols)
                                        Click(F, "Accept")
                                        Ctl(Of TextBox)(F, "TarFil").Text = Fil
                                        Click(F, "Accept")
                                    End Sub)
            AcApp.ShowModalDialog(New SurGridRecon())
            Dim Grd As New GridFile
            Grd.Import(Fil, False)
            Assert.True(Grd.IsValid)
            Assert.Equal(Rows, Grd.RowCount)
            Assert.Equal(Cols, Grd.ColumnCount)
            Assert.Equal(100.0 + 10 * (Rows - 1) + Cols - 1, Grd.GridNodePnt(Rows - 1, Cols - 1).Z, 6)
            Assert.Equal(101.0, Grd.GridNodePnt(0, 1).Z, 6)
        Finally
            IO.File.Delete(Fil)
        End Try
    End Sub

    ' SurMasPts: an XYZ file of 5 points (z 5, 12, 15, 20, 31), elevation filter 10–20, drawn as points: 3 points on MP.
    <Fact>
    Public Sub MassPointsElevationFilterToPoints()
        Dim Dir As String = IO.Path.GetTempPath.TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar & "tt-surd-" & Guid.NewGuid.ToString("N")
        ' The dialog joins folder and file with a backslash, as on the host's system.
        Dim Fil As String = Dir & "\" & "pts.xyz"
        IO.Directory.CreateDirectory(Dir)
        IO.File.WriteAllLines(Fil, {"1 1 5", "2 2 12", "3 3 15", "4 4 20", "5 5 31"})
        Dim Doc = TestHost.NewDrawing()
        Try
            FormDriver.OnNextDialog(Sub(F)
                                        Ctl(Of DataGridView)(F, "PrcGrd").Rows.Add("pts.xyz", Dir, "", "")
                                        Ctl(Of CheckBox)(F, "BndApp").Checked = False
                                        Ctl(Of CheckBox)(F, "DisApp").Checked = False
                                        Ctl(Of CheckBox)(F, "FacApp").Checked = False
                                        Ctl(Of CheckBox)(F, "IntApp").Checked = False
                                        Ctl(Of CheckBox)(F, "ElvApp").Checked = True
                                        Ctl(Of NumericUpDown)(F, "ElvMin").Value = 10
                                        Ctl(Of NumericUpDown)(F, "ElvMax").Value = 20
                                        Ctl(Of RadioButton)(F, "OutPts").Checked = True
                                        Ctl(Of TextBox)(F, "PntLay").Text = "MP"
                                        Click(F, "PrcTog")
                                        F.Close()
                                    End Sub)
            AcApp.ShowModalDialog(New SurMassPoints())
            Dim Pts As List(Of DBPoint) = ModelEntities(Of DBPoint)(Doc.Database)
            Assert.Equal(3, Pts.Count)
            Assert.All(Pts, Sub(P) Assert.Equal("MP", P.Layer))
            Assert.Equal({12.0, 15.0, 20.0}, Pts.Select(Function(P) P.Position.Z).OrderBy(Function(Z) Z).ToArray)
        Finally
            IO.Directory.Delete(Dir, True)
        End Try
    End Sub


    ' SurExtObj: a 9-point TIN "G", points only, layer "<Surface>-Points": 9 points on layer G-Points.
    <Fact>
    Public Sub ExtractSurfacePoints()
        Dim Doc = TestHost.NewDrawing()
        AddTin(Doc.Database, "G", Plane(0, 20, 0, 20, 10, 50, 0, 0))
        FormDriver.OnNextDialog(Sub(F)
                                    Ctl(Of ListBox)(F, "SurLst").SetSelected(0, True)
                                    For Each Tog As String In {"BdrTog", "FacTog", "MajTog", "MinTog"}
                                        Ctl(Of CheckBox)(F, Tog).Checked = False
                                    Next
                                    Ctl(Of CheckBox)(F, "PntTog").Checked = True
                                    Ctl(Of TextBox)(F, "PntLay").Text = "<Surface>-Points"
                                    Click(F, "Accept")
                                End Sub)
        AcApp.ShowModalDialog(New SurExtractObjs())
        Dim Pts As List(Of DBPoint) = ModelEntities(Of DBPoint)(Doc.Database)
        Assert.Equal(9, Pts.Count)
        Assert.All(Pts, Sub(P) Assert.Equal("G-Points", P.Layer))
        Assert.All(Pts, Sub(P) Assert.Equal(50.0, P.Position.Z, 6))
    End Sub

    ' SurExtObj: TINs "G" (over 0–20) and "H" (over 100–120), border only, one layer "Border" for both (no <Surface>
    ' token) with Empty ticked: the layer is emptied once, before the first surface, so both outlines stay on it.
    <Fact>
    Public Sub ExtractBordersOfTwoSurfacesToOneLayer()
        Dim Doc = TestHost.NewDrawing()
        AddTin(Doc.Database, "G", Plane(0, 20, 0, 20, 10, 50, 0, 0))
        AddTin(Doc.Database, "H", Plane(100, 120, 0, 20, 10, 60, 0, 0))
        FormDriver.OnNextDialog(Sub(F)
                                    Ctl(Of ListBox)(F, "SurLst").SetSelected(0, True)
                                    Ctl(Of ListBox)(F, "SurLst").SetSelected(1, True)
                                    For Each Tog As String In {"FacTog", "PntTog", "MajTog", "MinTog"}
                                        Ctl(Of CheckBox)(F, Tog).Checked = False
                                    Next
                                    Ctl(Of CheckBox)(F, "BdrTog").Checked = True
                                    Ctl(Of TextBox)(F, "BdrLay").Text = "Border"
                                    Ctl(Of CheckBox)(F, "BdrEmp").Checked = True
                                    Click(F, "Accept")
                                End Sub)
        AcApp.ShowModalDialog(New SurExtractObjs())
        Dim Bdrs As List(Of Curve) = ModelEntities(Of Curve)(Doc.Database).Where(Function(C) C.Layer = "Border").ToList
        Assert.Equal(2, Bdrs.Count)
        Assert.Single(Bdrs, Function(C) C.GeometricExtents.MinPoint.X >= 100)
        ' TIN "G" and volume surface "V" (G against TIN "H"), layer "<Surface>-Border": G's outline stays on G-Border, and
        ' V (neither TIN nor grid) puts nothing on V-Border.
        Doc = TestHost.NewDrawing()
        Dim G As ObjectId = AddTin(Doc.Database, "G", Plane(0, 20, 0, 20, 10, 50, 0, 0))
        Dim H As ObjectId = AddTin(Doc.Database, "H", Plane(0, 20, 0, 20, 10, 60, 0, 0))
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
            CivDbs.TinVolumeSurface.Create("V", G, H, ObjectId.Null)
            Tr.Commit()
        End Using
        FormDriver.OnNextDialog(Sub(F)
                                    Dim Lst As ListBox = Ctl(Of ListBox)(F, "SurLst")
                                    Lst.ClearSelected()
                                    Lst.SetSelected(Lst.FindStringExact("G"), True)
                                    Lst.SetSelected(Lst.FindStringExact("V"), True)
                                    For Each Tog As String In {"FacTog", "PntTog", "MajTog", "MinTog"}
                                        Ctl(Of CheckBox)(F, Tog).Checked = False
                                    Next
                                    Ctl(Of CheckBox)(F, "BdrTog").Checked = True
                                    Ctl(Of TextBox)(F, "BdrLay").Text = "<Surface>-Border"
                                    Click(F, "Accept")
                                End Sub)
        AcApp.ShowModalDialog(New SurExtractObjs())
        Bdrs = ModelEntities(Of Curve)(Doc.Database)
        Assert.Single(Bdrs, Function(C) C.Layer = "G-Border")
        Assert.DoesNotContain(Bdrs, Function(C) C.Layer = "V-Border")
    End Sub

    ''' <summary>SurFilExp: the drawing's first TIN (Kind "Grd": grid) exported in the format Fmt into a new folder (returned).</summary>
    Private Shared Function ExportTin(ByVal Fmt As String, Optional ByVal Kind As String = "Tin") As String
        Dim Dir As String = IO.Path.Combine(IO.Path.GetTempPath, "tt-surd-" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(Dir)
        FormDriver.OnNextDialog(Sub(F)
                                    Ctl(Of ListBox)(F, Kind & "Lst").SetSelected(0, True)
                                    Dim Lst As ComboBox = Ctl(Of ComboBox)(F, Kind & "Fmt")
                                    Lst.SelectedIndex = Lst.Items.IndexOf(Fmt)
                                    Ctl(Of TextBox)(F, "FolNam").Text = Dir
                                    Click(F, "Accept")
                                End Sub)
        AcApp.ShowModalDialog(New SurFileExport())
        Return Dir
    End Function

    ' SurFilExp: TIN "G" exported as LandXML into a folder: the folder holds G.xml naming the surface.
    <Fact>
    Public Sub ExportSurfaceToFolder()
        Dim Doc = TestHost.NewDrawing()
        AddTin(Doc.Database, "G", Plane(0, 20, 0, 20, 10, 50, 0.1, 0))
        Dim Dir As String = ExportTin("LandXML Single Surface (*.xml)")
        Try
            Dim Fil As String = IO.Path.Combine(Dir, "G.xml")
            Assert.True(IO.File.Exists(Fil), TestHost.Output.ToString)
            Assert.Contains("G", IO.File.ReadAllText(Fil))
        Finally
            IO.Directory.Delete(Dir, True)
        End Try
    End Sub

    ''' <summary>
    ''' SurFilExp of the valley A(200,100,30) B(230,92,50) C(260,100,30) D(230,108,50), faces ABC and ACD, in the format Fmt,
    ''' then SurFilImp of the file written (valley.Ext) in a new drawing: z(230,95) = 50 - 20 * 3/8 = 42.5 (B to the middle
    ''' of AC, 3 of 8 along) and z(230,100) = 30 on AC. Returns the file written.
    ''' </summary>
    Private Shared Function ReadsValleyBack(ByVal Fmt As String, ByVal Ext As String) As String
        TestHost.NewDrawing()
        Dim A As New Point3d(200, 100, 30), B As New Point3d(230, 92, 50), C As New Point3d(260, 100, 30), D As New Point3d(230, 108, 50)
        Surfaces.QuickMakeTin(New List(Of Triangle) From {New Triangle(A, B, C, 0), New Triangle(A, C, D, 0)}, "valley")
        Dim Fil As String = IO.Path.Combine(ExportTin(Fmt), "valley" & Ext)
        Assert.True(IO.File.Exists(Fil), TestHost.Output.ToString)
        Dim Doc = TestHost.NewDrawing()
        FormDriver.AnswerNextFileDialog(Fil)
        SurCmdUtils.Import()
        Dim Sur As CivDbs.Surface = Assert.Single(SurfaceTests.Surfaces(Doc.Database))
        Assert.Equal(42.5, Sur.FindElevationAtXY(230, 95), 6)
        Assert.Equal(30.0, Sur.FindElevationAtXY(230, 100), 6)
        Return Fil
    End Function

    ' SurFilExp GoCAD: the valley written as valley.ts (the extension up to the ")"), which SurFilImp reads back.
    <Fact>
    Public Sub SurFilExp_WritesGoCadTs()
        ReadsValleyBack("GoCAD Tsurf Format (*.ts)", ".ts")
    End Sub

    ' SurFilExp ESRI: the valley written as valley.net with 1-based ids (as the reader and a hand-written file take them),
    ' which SurFilImp reads back; SurPltAll of valley.net draws the border ABCD: area AC 60 x BD 16 / 2 = 480.
    <Fact>
    Public Sub SurFilExp_WritesNetItsImportReads()
        FormDriver.AnswerNextFileDialog(ReadsValleyBack("ESRI ArcInfo UnGenTin (*.net)", ".net"))
        FormDriver.OnNextDialog(Sub(F)
                                    Click(F, "FilSel")
                                    Ctl(Of CheckBox)(F, "DrwInt").Checked = False
                                    Ctl(Of CheckBox)(F, "DrwExt").Checked = True
                                    Click(F, "Accept")
                                End Sub)
        Using Dlg As New SurPlotAll() : AcApp.ShowModalDialog(Dlg) : End Using
        Assert.Equal(480.0, Assert.Single(ModelEntities(Of Polyline)(AcApp.DocumentManager.MdiActiveDocument.Database)).Area, 6)
    End Sub

    ''' <summary>
    ''' SurFilExp of the grid G, 3 x 4 nodes every 5 from (600,900) (a hand-written DEM), z = 20 + 0.4(x - 600) - 0.2(y - 900):
    ''' rows from the south 20 22 24 / 19 21 23 / 18 20 22 / 17 19 21, in the format Fmt into a new folder: G's file (G.Ext).
    ''' </summary>
    Private Shared Function ExportGrid(ByVal Fmt As String, ByVal Ext As String) As String
        Dim Dem As String = TempFile(".asc")
        IO.File.WriteAllText(Dem, "ncols 3" & vbLf & "nrows 4" & vbLf & "xllcenter 600" & vbLf & "yllcenter 900" & vbLf & "cellsize 5" & vbLf & "17 19 21" & vbLf & "18 20 22" & vbLf & "19 21 23" & vbLf & "20 22 24")
        Dim Doc = TestHost.NewDrawing()
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            CType(Tr.GetObject(CivDbs.GridSurface.CreateFromDEM(Doc.Database, Dem), OpenMode.ForWrite), CivDbs.GridSurface).Name = "G"
            Tr.Commit()
        End Using
        Return IO.Path.Combine(ExportTin(Fmt, "Grd"), "G" & Ext)
    End Function

    ' SurFilExp MapWorks: the grid G written as G.msg holds its 12 nodes, read back z 17 to 24, mean
    ' 20 + (0 + 2 + 4) / 3 - (0 + 1 + 2 + 3) / 4 = 20.5.
    <Fact>
    Public Sub SurFilExp_WritesMsgOfTheGridsNodes()
        Dim Got As New GridFile
        Got.Import(ExportGrid("MapWorks Surface Grid (*.msg)", ".msg"))
        Dim Zs As Double() = Got.Elevations.Cast(Of Double).ToArray
        Assert.Equal(12, Zs.Length)
        Assert.Equal(17.0, Zs.Min, 6) : Assert.Equal(24.0, Zs.Max, 6) : Assert.Equal(20.5, Zs.Average, 6)
    End Sub

    ' SurFilImp of the grid G written by SurFilExp, in a new drawing: the grid lies where G lay, 600..610 x 900..915,
    ' and z(605,910) = 20 + 0.4 * 5 - 0.2 * 10 = 20.
    <Theory>
    <InlineData("ESRI ArcView Grid Float (*.flt)", ".flt")>
    <InlineData("MapWorks Surface Grid (*.msg)", ".msg")>
    <InlineData("Surfer Ascii/Binary Grid (*.grd)", ".grd")>
    Public Sub SurFilImp_PutsExportedGridInPlace(ByVal Fmt As String, ByVal Ext As String)
        Dim Fil As String = ExportGrid(Fmt, Ext)
        Assert.True(IO.File.Exists(Fil), TestHost.Output.ToString)
        Dim Doc = TestHost.NewDrawing()
        FormDriver.AnswerNextFileDialog(Fil)
        SurCmdUtils.Import()
        Dim Sur As CivDbs.Surface = Assert.Single(SurfaceTests.Surfaces(Doc.Database))
        Dim Box As Extents3d = Sur.GeometricExtents
        Assert.Equal({600.0, 900.0, 610.0, 915.0}, {Box.MinPoint.X, Box.MinPoint.Y, Box.MaxPoint.X, Box.MaxPoint.Y})
        Assert.Equal(20.0, Sur.FindElevationAtXY(605, 910), 6)
    End Sub

    ' SurFilCvt: a 3 x 3 ASCII grid converted to CSV points: 9 lines, the north-east node 10 + 4.
    <Fact>
    Public Sub ConvertGridToCsv()
        TestHost.NewDrawing()
        Dim Src As String = TempFile(".asc"), Tar As String = TempFile(".csv")
        Dim Hed As New GridSupport.GridHeader With {.DesStr = "test", .EasMin = 0, .NorMin = 0, .EasMax = 20, .NorMax = 20, .ElvMin = 10, .ElvMax = 14,
            .NumRow = 3, .NumCol = 3, .CelWid = 10, .CelHgt = 10, .NulVal = -32767}
        Dim Dat(2, 2) As Double
        For R As Integer = 0 To 2 : For C As Integer = 0 To 2 : Dat(R, C) = 10 + R + C : Next : Next
        ComSurFileIO.WriteGridFile(Src, 0, Hed, Dat)
        Try
            FormDriver.OnNextDialog(Sub(F)
                                        Ctl(Of TabControl)(F, "TabCon").SelectedIndex = 0
                                        Ctl(Of RadioButton)(F, "SrcGrd").Checked = True
                                        Ctl(Of RadioButton)(F, "SrcGrd").PerformClick()
                                        Ctl(Of RadioButton)(F, "TarCsv").Checked = True
                                        Ctl(Of TextBox)(F, "SrcFil").Text = Src
                                        Ctl(Of TextBox)(F, "TarFil").Text = Tar
                                        Click(F, "Accept")
                                    End Sub)
            AcApp.ShowModalDialog(New SurConvert())
            Dim Lns As String() = IO.File.ReadAllLines(Tar).Where(Function(L) L.Trim.Length > 0).ToArray
            Assert.Equal(9, Lns.Length)
            Assert.Contains(Lns, Function(L) L.Replace(" ", "").StartsWith("20,20,14"))
        Finally
            IO.File.Delete(Src) : IO.File.Delete(Tar)
        End Try
    End Sub

    ' SurFilCvt, Multiple tab: the same 3 x 3 grid listed, an output folder chosen and the default format (CSV points):
    ' the 9 points in grid.csv in that folder, nothing beside the source.
    <Fact>
    Public Sub ConvertBatchToCsvInOutputFolder()
        TestHost.NewDrawing()
        Dim SrcDir As String = IO.Path.GetDirectoryName(TempFile("")), OutDir As String = TempFile("")
        Dim Src As String = TempFile(".asc")
        IO.Directory.CreateDirectory(OutDir)
        Dim Hed As New GridSupport.GridHeader With {.DesStr = "test", .EasMin = 0, .NorMin = 0, .EasMax = 20, .NorMax = 20, .ElvMin = 10, .ElvMax = 14,
            .NumRow = 3, .NumCol = 3, .CelWid = 10, .CelHgt = 10, .NulVal = -32767}
        Dim Dat(2, 2) As Double
        For R As Integer = 0 To 2 : For C As Integer = 0 To 2 : Dat(R, C) = 10 + R + C : Next : Next
        ComSurFileIO.WriteGridFile(Src, 0, Hed, Dat)
        Try
            FormDriver.OnNextDialog(Sub(F)
                                        Ctl(Of TabControl)(F, "TabCon").SelectedTab = Ctl(Of TabPage)(F, "CnvMul")
                                        Ctl(Of DataGridView)(F, "MulGrd").Rows.Add(IO.Path.GetFileName(Src), SrcDir & IO.Path.DirectorySeparatorChar)
                                        Ctl(Of TextBox)(F, "OutFol").Text = OutDir
                                        Click(F, "Accept")
                                    End Sub)
            AcApp.ShowModalDialog(New SurConvert())
            Assert.False(IO.File.Exists(IO.Path.ChangeExtension(Src, ".csv")))
            Dim Lns As String() = IO.File.ReadAllLines(IO.Path.Combine(OutDir, IO.Path.GetFileNameWithoutExtension(Src) & ".csv")).Where(Function(L) L.Trim.Length > 0).ToArray
            Assert.Equal(9, Lns.Length)
            Assert.Contains(Lns, Function(L) L.Replace(" ", "").StartsWith("20,20,14"))
        Finally
            IO.File.Delete(Src) : IO.File.Delete(IO.Path.ChangeExtension(Src, ".csv")) : IO.Directory.Delete(OutDir, True)
        End Try
    End Sub

    ' SurGrdPth (TIN method): a plane rising 10 % eastward, path at 5 % from (55,55) picked northward: a feature line
    ' whose every leg climbs 5 %.
    <Fact>
    Public Sub GradePathOnTin()
        Dim Doc = TestHost.NewDrawing("55,55", "55,100")
        AddTin(Doc.Database, "G", Plane(0, 100, 0, 100, 10, 100, 0.1, 0))
        FormDriver.OnNextDialog(Sub(F)
                                    Ctl(Of RadioButton)(F, "MthTin").Checked = True
                                    Ctl(Of ComboBox)(F, "SurNam").Text = "G"
                                    Ctl(Of NumericUpDown)(F, "PerGrd").Value = 5
                                    Click(F, "Accept")
                                End Sub)
        AcApp.ShowModalDialog(New SurGradePath())
        ' The path's 3D polyline becomes a feature line.
        Dim Fls As List(Of CivDbs.FeatureLine) = ModelEntities(Of CivDbs.FeatureLine)(Doc.Database)
        Assert.Single(Fls)
        Dim Vts As List(Of Point3d) = Fls(0).GetPoints(Autodesk.Civil.FeatureLinePointType.AllPoints).Cast(Of Point3d).ToList
        Assert.True(Vts.Count >= 2, TestHost.Output.ToString)
        For I As Integer = 1 To Vts.Count - 1
            Dim Run As Double = New Point2d(Vts(I).X, Vts(I).Y).GetDistanceTo(New Point2d(Vts(I - 1).X, Vts(I - 1).Y))
            Assert.Equal(0.05, Math.Abs(Vts(I).Z - Vts(I - 1).Z) / Run, 2)
        Next
    End Sub

    ' SurGrdPth (polyline method): a plane rising 5 % toward azimuth 357, a 5 % path from (55,55) in steps of 5 up to a
    ' length of 18. The sweep offers headings 321–360 and 0–33; the pick at (56,100) (azimuth 1.3) takes heading 1, and
    ' the best heading from there is -3, up the plane: 4 steps along it (20 > 18), ending at
    ' (55 - 20 sin 3°, 55 + 20 cos 3°) = (53.953, 74.973), without a second direction prompt.
    <Fact>
    Public Sub GradePathFollowsHeadingWestOfNorth()
        Dim Doc = TestHost.NewDrawing("55,55", "56,100", "")
        Dim Azm As Double = 357 * Math.PI / 180
        AddTin(Doc.Database, "G", Plane(0, 100, 0, 100, 10, 100, 0.05 * Math.Sin(Azm), 0.05 * Math.Cos(Azm)))
        FormDriver.OnNextDialog(Sub(F)
                                    Ctl(Of RadioButton)(F, "MthPol").Checked = True
                                    Ctl(Of ComboBox)(F, "SurNam").Text = "G"
                                    Ctl(Of NumericUpDown)(F, "PerGrd").Value = 5
                                    Ctl(Of NumericUpDown)(F, "HorVal").Value = 5
                                    Ctl(Of NumericUpDown)(F, "TolVal").Value = 0.99D
                                    Ctl(Of NumericUpDown)(F, "MaxVal").Value = 18
                                    Click(F, "Accept")
                                End Sub)
        AcApp.ShowModalDialog(New SurGradePath())
        Dim Fl As CivDbs.FeatureLine = Assert.Single(ModelEntities(Of CivDbs.FeatureLine)(Doc.Database))
        Dim Vts As List(Of Point3d) = Fl.GetPoints(Autodesk.Civil.FeatureLinePointType.AllPoints).Cast(Of Point3d).ToList
        Assert.Equal(5, Vts.Count)
        Assert.Equal(53.953, Vts(4).X, 2)
        Assert.Equal(74.973, Vts(4).Y, 2)
    End Sub

    ' SurIncVol (one surface): a flat 10 x 10 surface at 10, elevations 0 to 10 every 5: cut 1000, 500, 0 between the
    ' surface and a plane raised to each elevation.
    <Fact>
    Public Sub IncrementalVolumesAgainstPlanes()
        Dim Doc = TestHost.NewDrawing()
        AddTin(Doc.Database, "G", Plane(0, 10, 0, 10, 10, 10, 0, 0))
        FormDriver.OnNextDialog(Sub(F)
                                    Ctl(Of CheckBox)(F, "SecTog").Checked = False
                                    Ctl(Of ComboBox)(F, "PriNam").Text = "G"
                                    Ctl(Of NumericUpDown)(F, "BegElv").Value = 0
                                    Ctl(Of NumericUpDown)(F, "EndElv").Value = 10
                                    Ctl(Of NumericUpDown)(F, "IntVal").Value = 5
                                    Click(F, "AddInt")
                                    Assert.Equal(3, Ctl(Of ListBox)(F, "ElvLst").Items.Count)
                                    Ctl(Of ToolStripButton)(F, "PrcLst").PerformClick()
                                    Dim Grd As DataGridView = Ctl(Of DataGridView)(F, "ResGrd")
                                    Assert.Equal(3, Grd.RowCount)
                                    Assert.Equal({1000.0, 500.0, 0.0}, Enumerable.Range(0, 3).Select(Function(I) Math.Round(CDbl(Grd(3, I).Value), 3)).ToArray)
                                    Assert.Equal({0.0, 5.0, 10.0}, Enumerable.Range(0, 3).Select(Function(I) CDbl(Grd(1, I).Value)).ToArray)
                                End Sub)
        AcApp.ShowModalDialog(New SurVolumeIncr())
        ' The work surfaces are gone again: only G is left.
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
            Assert.Equal({"G"}, Surfaces.GetNameDict().Keys.ToArray)
            Tr.Commit()
        End Using
    End Sub

    ' SurIncVol (one surface), base: the same surface at 10, elevations 5 and 10: the base box shows the first
    ' elevation, 5.00, and the base button takes it off the elevation column, 5 and 10 becoming 0 and 5.
    <Fact>
    Public Sub IncrementalVolumesBaseElevation()
        Dim Doc = TestHost.NewDrawing()
        AddTin(Doc.Database, "G", Plane(0, 10, 0, 10, 10, 10, 0, 0))
        FormDriver.OnNextDialog(Sub(F)
                                    Ctl(Of CheckBox)(F, "SecTog").Checked = False
                                    Ctl(Of ComboBox)(F, "PriNam").Text = "G"
                                    Ctl(Of NumericUpDown)(F, "BegElv").Value = 5
                                    Ctl(Of NumericUpDown)(F, "EndElv").Value = 10
                                    Ctl(Of NumericUpDown)(F, "IntVal").Value = 5
                                    Click(F, "AddInt")
                                    Ctl(Of ToolStripButton)(F, "BasUse").Checked = False
                                    Ctl(Of ToolStripButton)(F, "PrcLst").PerformClick()
                                    Assert.Equal("5.00", Ctl(Of ToolStripTextBox)(F, "BasElv").Text)
                                    Ctl(Of ToolStripButton)(F, "BasUse").PerformClick()
                                    Dim Grd As DataGridView = Ctl(Of DataGridView)(F, "ResGrd")
                                    Assert.Equal({0.0, 5.0}, Enumerable.Range(0, 2).Select(Function(I) CDbl(Grd(0, I).Value)).ToArray)
                                End Sub)
        AcApp.ShowModalDialog(New SurVolumeIncr())
    End Sub

    ' SurVolCal: base plane at 0 and comparison plane at 2 over 10 x 10, fill factor 1.5: unadjusted fill 200, adjusted 300,
    ' in cubic feet (200 / 27 cubic yards) or, in a drawing in meters, cubic meters (200 / 0.764554857984 cubic yards).
    <Theory>
    <InlineData("Feet", "CuFt", 27.0)>
    <InlineData("Meters", "CuM", 0.764554857984)>
    Public Sub VolumesBetweenPlanes(ByVal Units As String, ByVal VolUni As String, ByVal CuYd As Double)
        TestHost.NewDrawing()
        FormDriver.OnNextDialog(Sub(F)
                                    Dim Bas As TabControl = Ctl(Of TabControl)(F, "BasCon"), Cmp As TabControl = Ctl(Of TabControl)(F, "CmpCon")
                                    Bas.SelectedTab = Ctl(Of TabPage)(F, "BasPg3")
                                    Cmp.SelectedTab = Ctl(Of TabPage)(F, "CmpPg3")
                                    For Each Nam As String In {"Bas", "Cmp"}
                                        Ctl(Of TextBox)(F, Nam & "Llx").Text = "0" : Ctl(Of TextBox)(F, Nam & "Lly").Text = "0"
                                        Ctl(Of TextBox)(F, Nam & "Urx").Text = "10" : Ctl(Of TextBox)(F, Nam & "Ury").Text = "10"
                                    Next
                                    Ctl(Of NumericUpDown)(F, "BasElv").Value = 0
                                    Ctl(Of NumericUpDown)(F, "CmpElv").Value = 2
                                    Ctl(Of TextBox)(F, "CutFac").Text = "1"
                                    Ctl(Of TextBox)(F, "FilFac").Text = "1.5"
                                    Ctl(Of ComboBox)(F, "LinUni").Text = Units
                                    Ctl(Of ToolStripButton)(F, "CalVol").PerformClick()
                                    Dim Res As DataGridView = Ctl(Of DataGridView)(F, "ResGrd")
                                    Dim Val = Function(Fld As String) CDbl(Res.Rows.Cast(Of DataGridViewRow).First(Function(R) CStr(R.Cells(0).Value) = Fld).Cells(1).Value)
                                    Assert.Equal(200.0, Val("Unadjusted Fill:"), 6)
                                    Assert.Equal(0.0, Val("Unadjusted Cut:"), 6)
                                    Assert.Equal(300.0, Val("Adjusted Fill:"), 6)
                                    Dim Fil As DataGridViewRow = Res.Rows.Cast(Of DataGridViewRow).First(Function(R) CStr(R.Cells(0).Value) = "Unadjusted Fill:")
                                    Assert.Equal(VolUni, CStr(Fil.Cells(2).Value))
                                    Assert.Equal(200.0 / CuYd, CDbl(Fil.Cells(3).Value), 6)
                                End Sub)
        AcApp.ShowModalDialog(New SurVolumes())
    End Sub

    ' SurManDia: two surfaces listed; choosing "Old" shows its details, Delete removes it from the drawing and the list. Then
    ' Remove of the gone "Old" gives False and its Extents the empty box, and Rename of "keep" (case differs) to "Kept" renames Keep.
    <Fact>
    Public Sub ManagerDeletesSurface()
        Dim Doc = TestHost.NewDrawing()
        AddTin(Doc.Database, "Keep", Plane(0, 10, 0, 10, 10, 1, 0, 0))
        AddTin(Doc.Database, "Old", Plane(0, 10, 0, 10, 10, 2, 0, 0))
        FormDriver.OnNextDialog(Sub(F)
                                    Dim Grd As DataGridView = Ctl(Of DataGridView)(F, "SurGrd")
                                    Assert.Equal(2, Grd.RowCount)
                                    Dim Idx As Integer = Grd.Rows.Cast(Of DataGridViewRow).First(Function(R) CStr(R.Cells(0).Value) = "Old").Index
                                    Grd.CurrentCell = Grd(0, Idx)
                                    Grd.Rows(Idx).Selected = True
                                    Assert.True(Ctl(Of DataGridView)(F, "RepGrd").RowCount > 0)
                                    Ctl(Of ToolStripButton)(F, "SurDel").PerformClick()
                                    Assert.Equal(1, Grd.RowCount)
                                End Sub)
        AcApp.ShowModalDialog(New SurManager())
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
            Assert.Equal({"Keep"}, Surfaces.GetNameDict().Keys.ToArray)
            Assert.False(Surfaces.Remove("Old"))
            Assert.Equal(New Extents3d(), Surfaces.Extents("Old"))
            Assert.True(Surfaces.Rename("keep", "Kept"))
            Assert.Equal({"Kept"}, Surfaces.GetNameDict().Keys.ToArray)
            Tr.Commit()
        End Using
    End Sub

    ' SurWebElv (grid method, USGS, points): a UTM drawing, a 60 x 60 window every 30 from the elevation responder
    ' started as the README says (terrain file at 1234.5 over -118..-116, 33..35): 9 points at 1234.5 on layer WEB.
    <Fact>
    Public Sub WebElevationsToPoints()
        Dim Doc = TestHost.NewDrawing("500000,3762000", "500060,3762060")
        Project.DwgCodeSet("UTM84-11N")
        Using Rsp As New Responder("WebElev", "TORNETIX_WEBELEV", Responder.Terrain(-118, 33, 2, 2, 2, Function(Lon As Double, Lat As Double) 1234.5))
            FormDriver.OnNextDialog(Sub(F)
                                        Ctl(Of ComboBox)(F, "GrdSrv").SelectedIndex = 3
                                        Ctl(Of RadioButton)(F, "GrdMth").Checked = True
                                        Ctl(Of NumericUpDown)(F, "GrdInt").Value = 30
                                        Click(F, "GrdPik")
                                        Ctl(Of RadioButton)(F, "OutPts").Checked = True
                                        Ctl(Of TextBox)(F, "PntLay").Text = "WEB"
                                        Click(F, "Accept")
                                    End Sub)
            AcApp.ShowModalDialog(New SurWebElev())
        End Using
        Dim Pts As List(Of DBPoint) = ModelEntities(Of DBPoint)(Doc.Database)
        Assert.Equal(9, Pts.Count)
        Assert.All(Pts, Sub(P) Assert.Equal(1234.5, P.Position.Z, 6))
        Assert.All(Pts, Sub(P) Assert.Equal("WEB", P.Layer))
        Assert.Contains(Pts, Function(P) Math.Abs(P.Position.X - 500060) < 0.01 AndAlso Math.Abs(P.Position.Y - 3762060) < 0.01)
    End Sub

    ' SurTplDes: template block TPL (edges 5 out 1 down, centre labelled CL) swept every 10 along a 50-long path at 100:
    ' 6 sections and the CL line become feature lines; section edges at 99, the CL line at 100.
    ' Block DITCH (-4,2)(-2,0)(2,0)(4,2) every 20 along FC graded ((0,0)(40,0), left quarter arc about (40,30), (70,30)(70,60) at
    ' 100, 102, 108, 110) over a TIN at 90: the plan path is its base curve, whose arc is 18 chords of 60 sin 2.5 deg, 117.1089 long
    ' in all, so stations 0 to 117.1089 step 117.1089 / 6. Each section sits on FC seen from above its station: (0,0), (19.5182,0),
    ' (39.0363,0) at 100 + 2 s / 40; on chords 8 and 15 at 35.447 and 72.737 deg round the arc, (57.3986,5.5605) and (68.6485,21.0970)
    ' at 102 + 6 a / 90; (70,40.4818) at 108 + 2 x 10.4818 / 30; the end (70,60) at 110. Bottoms there, ends 2 higher.
    <Fact>
    Public Sub TemplateSweepAlongPath()
        Dim Doc = TestHost.NewDrawing()
        AddTin(Doc.Database, "G", Plane(-20, 70, -20, 20, 10, 100, 0, 0))
        AddTin(Doc.Database, "W", Plane(-10, 80, -10, 70, 10, 90, 0, 0))
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
            Dim Bt As BlockTable = Tr.GetObject(Doc.Database.BlockTableId, OpenMode.ForWrite)
            Dim Blk As New BlockTableRecord With {.Name = "TPL"}
            Bt.Add(Blk)
            Tr.AddNewlyCreatedDBObject(Blk, True)
            Dim Tpl As New Polyline()
            Tpl.AddVertexAt(0, New Point2d(-5, -1), 0, 0, 0) : Tpl.AddVertexAt(1, New Point2d(0, 0), 0, 0, 0) : Tpl.AddVertexAt(2, New Point2d(5, -1), 0, 0, 0)
            Blk.AppendEntity(Tpl) : Tr.AddNewlyCreatedDBObject(Tpl, True)
            Dim Lab As New MText With {.Contents = "CL", .Location = New Point3d(0, 0, 0)}
            Blk.AppendEntity(Lab) : Tr.AddNewlyCreatedDBObject(Lab, True)
            Dim Dch As New BlockTableRecord With {.Name = "DITCH"}
            Bt.Add(Dch) : Tr.AddNewlyCreatedDBObject(Dch, True)
            Dim Dit As New Polyline()
            Dit.AddVertexAt(0, New Point2d(-4, 2), 0, 0, 0) : Dit.AddVertexAt(1, New Point2d(-2, 0), 0, 0, 0) : Dit.AddVertexAt(2, New Point2d(2, 0), 0, 0, 0) : Dit.AddVertexAt(3, New Point2d(4, 2), 0, 0, 0)
            Dch.AppendEntity(Dit) : Tr.AddNewlyCreatedDBObject(Dit, True)
            Tr.Commit()
        End Using
        Dim Sweep = Sub(PthId As ObjectId, Sur As String, Blk As String, Stp As Integer)
                        HostIO.Feed(PthId.Handle.ToString)
                        FormDriver.OnNextDialog(Sub(F)
                                                    Ctl(Of ComboBox)(F, "SurNam").Text = Sur
                                                    Dim Lst As ListBox = Ctl(Of ListBox)(F, "BlkLst")
                                                    Lst.SelectedIndex = Lst.Items.IndexOf(Blk)
                                                    Ctl(Of NumericUpDown)(F, "TarInt").Value = Stp
                                                    Ctl(Of CheckBox)(F, "GrpRes").Checked = False
                                                    Click(F, "Accept")
                                                End Sub)
                        AcApp.ShowModalDialog(New SurTplDesign())
                    End Sub
        Sweep(AddEntity(Doc.Database, New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection({New Point3d(0, 0, 100), New Point3d(50, 0, 100)}), False)), "G", "TPL", 10)
        Dim Fls As List(Of CivDbs.FeatureLine) = ModelEntities(Of CivDbs.FeatureLine)(Doc.Database)
        Assert.Equal(7, Fls.Count)
        Dim Pts = Fls.Select(Function(L) L.GetPoints(Autodesk.Civil.FeatureLinePointType.AllPoints).Cast(Of Point3d).ToList).ToList
        Assert.Equal(6, Pts.Where(Function(L) L.Count = 3).Count)
        Assert.All(Pts.Where(Function(L) L.Count = 3), Sub(L) Assert.Equal(99.0, L(0).Z, 6))
        Assert.Contains(Pts, Function(L) L.Count = 6 AndAlso L.All(Function(P) Math.Abs(P.Z - 100) < 0.000001))
        Dim Fc As ObjectId = FiguresTests.GradedFeature(Doc, False, {0, 0, 40, 0, 70, 30, 70, 60}, 1, Math.Tan(Math.PI / 8), {100, 102, 108, 110})
        Sweep(Fc, "W", "DITCH", 20)
        Pts = ModelEntities(Of CivDbs.FeatureLine)(Doc.Database).Skip(8).Select(Function(L) L.GetPoints(Autodesk.Civil.FeatureLinePointType.AllPoints).Cast(Of Point3d).ToList).ToList
        Assert.Equal({100.0, 100.976, 101.952, 104.363, 106.849, 108.699, 110.0}, Pts.Select(Function(L) Math.Round(L(1).Z, 3)))
        Assert.All(Pts, Sub(L) Assert.Equal({L(1).Z + 2, L(1).Z, L(1).Z + 2}, {L(0).Z, L(2).Z, L(3).Z}))
        Dim Mid As Point2d() = {New Point2d(0, 0), New Point2d(19.5182, 0), New Point2d(39.0363, 0), New Point2d(57.3986, 5.5605), New Point2d(68.6485, 21.097), New Point2d(70, 40.4818), New Point2d(70, 60)}
        Assert.All(Mid.Zip(Pts, Function(M, L) M.GetDistanceTo(New Point2d((L(1).X + L(2).X) / 2, (L(1).Y + L(2).Y) / 2))), Sub(D) Assert.InRange(D, 0, 0.0001))
        ' Input T: block SLOPES (the DITCH outline, then its left ray 1 down per 2, then its right ray 1 down per 3) swept at
        ' interval 10 along a level path 97 long running east, over a TIN at 90.
        AddTin(Doc.Database, "F", Plane(-10, 110, -50, 40, 10, 90, 0, 0))
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
            Dim Bt As BlockTable = Tr.GetObject(Doc.Database.BlockTableId, OpenMode.ForWrite)
            Dim Slp As New BlockTableRecord With {.Name = "SLOPES"}
            Bt.Add(Slp) : Tr.AddNewlyCreatedDBObject(Slp, True)
            Dim Dit As New Polyline()
            Dit.AddVertexAt(0, New Point2d(-4, 2), 0, 0, 0) : Dit.AddVertexAt(1, New Point2d(-2, 0), 0, 0, 0) : Dit.AddVertexAt(2, New Point2d(2, 0), 0, 0, 0) : Dit.AddVertexAt(3, New Point2d(4, 2), 0, 0, 0)
            For Each Ent As Entity In {Dit, New Ray With {.BasePoint = New Point3d(-4, 2, 0), .SecondPoint = New Point3d(-6, 1, 0)}, New Ray With {.BasePoint = New Point3d(4, 2, 0), .SecondPoint = New Point3d(7, 1, 0)}}
                Slp.AppendEntity(Ent) : Tr.AddNewlyCreatedDBObject(Ent, True)
            Next
            Tr.Commit()
        End Using
        Dim Skp As Integer = ModelEntities(Of CivDbs.FeatureLine)(Doc.Database).Count
        Sweep(AddEntity(Doc.Database, New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection({New Point3d(0, 0, 100), New Point3d(97, 0, 100)}), False)), "F", "SLOPES", 10)
        Pts = ModelEntities(Of CivDbs.FeatureLine)(Doc.Database).Skip(Skp).Select(Function(L) L.GetPoints(Autodesk.Civil.FeatureLinePointType.AllPoints).Cast(Of Point3d).ToList).ToList
        ' As by hand, each section runs (x,28,90) (x,4,102) (x,2,100) (x,-2,100) (x,-4,102) (x,-40,90): 24 beyond (-4,2) where 102
        ' falls 12 at 1:2, 36 beyond (4,2) at 1:3, in order across the path (north to south or the reverse). 10 steps of 9.7 reach
        ' the path's end: 11 sections, the last at x 97, then LFT and RGT with a point a section, to x 97 at y 28 and -40.
        Assert.Equal(13, Pts.Count)
        For I As Integer = 0 To 10
            Dim Sec As IEnumerable(Of Point3d) = If(Pts(I)(0).Y > 0, Pts(I), Enumerable.Reverse(Pts(I)))
            Assert.Equal({28.0, 90, 4, 102, 2, 100, -2, 100, -4, 102, -40, 90}, Sec.SelectMany(Function(P) {Math.Round(P.Y, 6), Math.Round(P.Z, 6)}))
            Assert.All(Sec, Sub(P) Assert.Equal(I * 9.7, P.X, 6))
        Next
        Assert.Equal({11.0, 97, 28, 11, 97, -40}, Pts.Skip(11).SelectMany(Function(L) {L.Count, Math.Round(L.Last.X, 6), Math.Round(L.Last.Y, 6)}))
        ' SLOPES swept north along x 285 over TIN "E" (at 90, east edge 300): the left ray meets 90 at x 257, the right one would
        ' at 325, off the surface, so it adds nothing: 5 sections (257,y,90) (281,y,102) (283,y,100) (287,y,100) (289,y,102), LFT.
        AddTin(Doc.Database, "E", Plane(-100, 300, -100, 300, 50, 90, 0, 0))
        Skp = ModelEntities(Of CivDbs.FeatureLine)(Doc.Database).Count
        Sweep(AddEntity(Doc.Database, New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection({New Point3d(285, 0, 100), New Point3d(285, 40, 100)}), False)), "E", "SLOPES", 10)
        Pts = ModelEntities(Of CivDbs.FeatureLine)(Doc.Database).Skip(Skp).Select(Function(L) L.GetPoints(Autodesk.Civil.FeatureLinePointType.AllPoints).Cast(Of Point3d).ToList).ToList
        Assert.Equal(6, Pts.Count)
        For I As Integer = 0 To 4
            Assert.Equal({257.0, I * 10, 90, 281, I * 10, 102, 283, I * 10, 100, 287, I * 10, 100, 289, I * 10, 102}, Pts(I).SelectMany(Function(P) {Math.Round(P.X, 6), Math.Round(P.Y, 6), Math.Round(P.Z, 6)}))
        Next
        Assert.Equal({257.0, 0, 90, 257, 10, 90, 257, 20, 90, 257, 30, 90, 257, 40, 90}, Pts(5).SelectMany(Function(P) {Math.Round(P.X, 6), Math.Round(P.Y, 6), Math.Round(P.Z, 6)}))
    End Sub

    ' SurFilRev: a folder holding one 3 x 3 grid (cells 10, 0–20): listed, its header shown (3 rows, URX 20), and
    ' Draw puts its extents in the drawing as a closed 20 x 20 polyline.
    <Fact>
    Public Sub ReviewGridFileAndDrawExtents()
        Dim Doc = TestHost.NewDrawing()
        Dim Dir As String = IO.Path.Combine(IO.Path.GetTempPath, "tt-surd-" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(Dir)
        Dim Hed As New GridSupport.GridHeader With {.DesStr = "test", .EasMin = 0, .NorMin = 0, .EasMax = 20, .NorMax = 20, .ElvMin = 10, .ElvMax = 14,
            .NumRow = 3, .NumCol = 3, .CelWid = 10, .CelHgt = 10, .NulVal = -32767}
        Dim Dat(2, 2) As Double
        For R As Integer = 0 To 2 : For C As Integer = 0 To 2 : Dat(R, C) = 10 + R + C : Next : Next
        ComSurFileIO.WriteGridFile(IO.Path.Combine(Dir, "g.asc"), 0, Hed, Dat)
        Try
            FormDriver.OnNextDialog(Sub(F)
                                        ' The folder as the tree hands it on when chosen.
                                        F.GetType().GetField("CurPth", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(F, Dir)
                                        Invoke(F, "FileListFill")
                                        Dim Lst As DataGridView = Ctl(Of DataGridView)(F, "FilLst")
                                        Assert.Equal(1, Lst.RowCount)
                                        Assert.Equal("g.asc", Lst(0, 0).Value)
                                        Lst.CurrentCell = Lst(0, 0)
                                        Invoke(F, "FilLst_Click", Lst, EventArgs.Empty)
                                        Dim Res As DataGridView = Ctl(Of DataGridView)(F, "ResGrd")
                                        Dim Val = Function(Fld As String) CStr(Res.Rows.Cast(Of DataGridViewRow).First(Function(R) CStr(R.Cells(0).Value) = Fld).Cells(1).Value)
                                        Assert.Equal("3", Val("Rows:"))
                                        Assert.Equal(20.0, CDbl(Val("URX:")), 3)
                                        Click(F, "ExtDrw")
                                    End Sub)
            AcApp.ShowModalDialog(New SurReview())
            Dim Pls As List(Of Polyline) = ModelEntities(Of Polyline)(Doc.Database)
            Assert.Single(Pls)
            Assert.True(Pls(0).Closed)
            Assert.Equal(400.0, Pls(0).Area, 3)
        Finally
            IO.Directory.Delete(Dir, True)
        End Try
    End Sub

    ' SurPadDes (faces, no jig): a 50 x 50 pad outline at 105 over flat ground at 100, vectors 20 long, fill 100 %:
    ' the pad's finish faces on the outline's layer, as many ground faces on G-FACES all at 100, and the volumes echoed.
    <Fact>
    Public Sub PadDesignDrawsFacesWithoutJig()
        Dim Doc = TestHost.NewDrawing()
        AddTin(Doc.Database, "G", Plane(-100, 200, -100, 200, 25, 100, 0, 0))
        Dim PadId As ObjectId = AddEntity(Doc.Database, New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection({New Point3d(0, 0, 105), New Point3d(50, 0, 105), New Point3d(50, 50, 105), New Point3d(0, 50, 105)}), True) With {.Layer = "0"})
        HostIO.Feed(PadId.Handle.ToString)
        FormDriver.OnNextDialog(Sub(F)
                                    Ctl(Of ComboBox)(F, "SurNam").Text = "G"
                                    Ctl(Of TextBox)(F, "VecLen").Text = "20"
                                    Ctl(Of TextBox)(F, "LinSpc").Text = "10"
                                    Ctl(Of TextBox)(F, "AngSpc").Text = "30"
                                    Ctl(Of CheckBox)(F, "IntMod").Checked = False
                                    Ctl(Of CheckBox)(F, "CalVol").Checked = True
                                    Ctl(Of CheckBox)(F, "GrpRes").Checked = False
                                    Ctl(Of RadioButton)(F, "DrwFac").Checked = True
                                    Ctl(Of CheckBox)(F, "DrwSur").Checked = True
                                    Click(F, "Accept")
                                End Sub)
        Using Dlg As New SurPadDesign() : AcApp.ShowModalDialog(Dlg) : End Using
        Dim Fcs As List(Of Face) = ModelEntities(Of Face)(Doc.Database)
        Dim Fin As List(Of Face) = Fcs.Where(Function(Fc) Fc.Layer = "0").ToList
        Dim Grd As List(Of Face) = Fcs.Where(Function(Fc) Fc.Layer = "G-FACES").ToList
        Assert.NotEmpty(Fin)
        Assert.Equal(Fin.Count, Grd.Count)
        Assert.All(Grd, Sub(Fc) Assert.Equal(100.0, Fc.GetVertexAt(0).Z, 6))
        Assert.Contains(Fin, Function(Fc) Math.Abs(Fc.GetVertexAt(0).Z - 105) < 0.000001)
        Assert.Contains("CutVol: 0.0", TestHost.Output.ToString)
        Assert.Matches("FilVol: 1[2-9]\d{3}\.\d", TestHost.Output.ToString)
    End Sub

    ' SurShpRed: a point shapefile of 4 points with an ELEV field (10, 11, 12, 13), picked through the dialog's own file
    ' button (which selects the first field): a TIN "spots" of 4 points from 10 to 13. Picked a second time, its 2
    ' fields are listed once.
    <Fact>
    Public Sub ShapeReadMakesTin()
        Dim Doc = TestHost.NewDrawing()
        Dim Dir As String = IO.Path.Combine(IO.Path.GetTempPath, "tt-surd-" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(Dir)
        Dim Fil As String = IO.Path.Combine(Dir, "spots.shp")
        Using Shp As New ShapeFile
            Shp.Create(Fil, ShapeSupport.ShapeType.Point)
            Shp.AddField("ELEV", "N", 10, 2)
            Shp.AddField("NAME", "C", 10, 0)
            Dim Pts As Point3d() = {New Point3d(0, 0, 0), New Point3d(10, 0, 0), New Point3d(10, 10, 0), New Point3d(0, 10, 0)}
            For I As Integer = 0 To 3
                Shp.WritePoint(Pts(I))
                Shp.WriteData(New Dictionary(Of String, String) From {{"ELEV", (10 + I).ToString}, {"NAME", "P" & I}})
            Next
        End Using
        Try
            FormDriver.AnswerNextFileDialog(Fil)
            FormDriver.AnswerNextFileDialog(Fil)
            FormDriver.OnNextDialog(Sub(F)
                                        Click(F, "ShpSel")
                                        Click(F, "ShpSel")
                                        Assert.Equal(2, Ctl(Of ListBox)(F, "FldLst").Items.Count)
                                        Assert.Equal("ELEV", Ctl(Of ListBox)(F, "FldLst").Text)
                                        Assert.Equal("Numeric", Ctl(Of Label)(F, "FldTyp").Text)
                                        Assert.Equal("4", Ctl(Of Label)(F, "PntCnt").Text)
                                        Assert.Equal("spots", Ctl(Of TextBox)(F, "SurNam").Text)
                                        Click(F, "Accept")
                                    End Sub)
            Using Dlg As New SurShapeRead() : AcApp.ShowModalDialog(Dlg) : End Using
            Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
                Dim Sur As CivDbs.TinSurface = Tr.GetObject(Surfaces.GetObjectId("spots"), OpenMode.ForRead)
                Dim Prp As CivDbs.GeneralSurfaceProperties = Sur.GetGeneralProperties
                Assert.Equal(4, Prp.NumberOfPoints)
                Assert.Equal(10.0, Prp.MinimumElevation, 6)
                Assert.Equal(13.0, Prp.MaximumElevation, 6)
                Tr.Commit()
            End Using
        Finally
            IO.Directory.Delete(Dir, True)
        End Try
    End Sub

    ' SurPltAll (grid, points): a 3 x 3 grid file (z = 10 + row + col) opened through the file dialog, drawn as points:
    ' its header listed, 9 points with the north-east one at (20, 20, 14).
    <Fact>
    Public Sub PlotAllGridAsPoints()
        Dim Doc = TestHost.NewDrawing()
        Dim Src As String = TempFile(".asc")
        Dim Hed As New GridSupport.GridHeader With {.DesStr = "test", .EasMin = 0, .NorMin = 0, .EasMax = 20, .NorMax = 20, .ElvMin = 10, .ElvMax = 14,
            .NumRow = 3, .NumCol = 3, .CelWid = 10, .CelHgt = 10, .NulVal = -32767}
        Dim Dat(2, 2) As Double
        For R As Integer = 0 To 2 : For C As Integer = 0 To 2 : Dat(R, C) = 10 + R + C : Next : Next
        ComSurFileIO.WriteGridFile(Src, 0, Hed, Dat)
        Try
            FormDriver.AnswerNextFileDialog(Src)
            FormDriver.OnNextDialog(Sub(F)
                                        Click(F, "FilSel")
                                        Assert.True(Ctl(Of RadioButton)(F, "TypGrd").Checked)
                                        Dim Res As DataGridView = Ctl(Of DataGridView)(F, "ResGrd")
                                        Assert.Equal("3", CStr(Res.Rows.Cast(Of DataGridViewRow).First(Function(R) CStr(R.Cells(0).Value) = "Rows:").Cells(1).Value))
                                        Ctl(Of RadioButton)(F, "DrwPts").Checked = True
                                        Ctl(Of CheckBox)(F, "DrwInt").Checked = True
                                        Ctl(Of CheckBox)(F, "DrwExt").Checked = False
                                        Click(F, "Accept")
                                    End Sub)
            Using Dlg As New SurPlotAll() : AcApp.ShowModalDialog(Dlg) : End Using
            Dim Pts As List(Of DBPoint) = ModelEntities(Of DBPoint)(Doc.Database)
            Assert.Equal(9, Pts.Count)
            Assert.Contains(Pts, Function(P) P.Position.IsEqualTo(New Point3d(20, 20, 14)))
            Assert.Contains(Pts, Function(P) P.Position.IsEqualTo(New Point3d(0, 0, 10)))
        Finally
            IO.File.Delete(Src)
        End Try
    End Sub

    ' SurPltAll (TIN, subdivision mesh): one triangle (0,0,10) (10,0,12) (0,10,14) in a .net file, vertical scale 2 from
    ' base 0: one face on the corners at 20, 24 and 28.
    <Fact>
    Public Sub PlotAllTinAsScaledMesh()
        Dim Doc = TestHost.NewDrawing()
        Dim Src As String = TempFile(".net")
        Dim Tin As New SurfaceModel.TinSurface With {.IsValid = True}
        Tin.SetPoints(New List(Of Point3d) From {New Point3d(0, 0, 10), New Point3d(10, 0, 12), New Point3d(0, 10, 14)})
        Tin.SetTriangleIds(New List(Of TinSupport.TinTriangle) From {New TinSupport.TinTriangle With {.Id1 = 0, .Id2 = 1, .Id3 = 2}})
        Assert.True(Tin.SaveFile(Src))
        Try
            FormDriver.AnswerNextFileDialog(Src)
            FormDriver.OnNextDialog(Sub(F)
                                        Click(F, "FilSel")
                                        Ctl(Of RadioButton)(F, "DrwSdm").Checked = True
                                        Ctl(Of CheckBox)(F, "DrwInt").Checked = True
                                        Ctl(Of CheckBox)(F, "DrwExt").Checked = False
                                        Ctl(Of ComboBox)(F, "VerExg").Text = "2"
                                        Ctl(Of TextBox)(F, "VerBas").Text = "0"
                                        Click(F, "Accept")
                                    End Sub)
            Using Dlg As New SurPlotAll() : AcApp.ShowModalDialog(Dlg) : End Using
            Dim Msh As SubDMesh = Assert.Single(ModelEntities(Of SubDMesh)(Doc.Database))
            Assert.Equal(1, Msh.NumberOfFaces)
            Assert.Equal({20.0, 24.0, 28.0}, Msh.Vertices.Cast(Of Point3d).Select(Function(P) P.Z).OrderBy(Function(Z) Z).ToArray)
        Finally
            IO.File.Delete(Src)
        End Try
    End Sub

#End Region

#Region "Rules and error paths"

    ' SurMasPts filters: throw-out keeps z within 0.1 of a multiple of 5; the distance filter (2D, any) drops the
    ' point 0.5 from a kept one; the factor (Multiply 2) doubles the elevations written to a CLD-less XYZ file.
    <Fact>
    Public Sub MassPointsFilters()
        Dim Dir As String = IO.Path.GetTempPath.TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar & "tt-surd-" & Guid.NewGuid.ToString("N")
        Dim Fil As String = Dir & "\" & "pts.xyz"
        IO.Directory.CreateDirectory(Dir)
        IO.File.WriteAllLines(Fil, {"0 0 10", "0.5 0 10.05", "10 0 12", "20 0 15", "30 0 14.95"})
        Dim Doc = TestHost.NewDrawing()
        Try
            FormDriver.OnNextDialog(Sub(F)
                                        Ctl(Of DataGridView)(F, "PrcGrd").Rows.Add("pts.xyz", Dir, "", "")
                                        Ctl(Of CheckBox)(F, "BndApp").Checked = False
                                        Ctl(Of CheckBox)(F, "ElvApp").Checked = False
                                        Ctl(Of CheckBox)(F, "IntApp").Checked = True
                                        Ctl(Of NumericUpDown)(F, "IntVal").Value = 5
                                        Ctl(Of NumericUpDown)(F, "IntTol").Value = 0.1D
                                        Ctl(Of CheckBox)(F, "DisApp").Checked = True
                                        Ctl(Of NumericUpDown)(F, "DisTol").Value = 1
                                        Ctl(Of ComboBox)(F, "DisRel").SelectedIndex = 0
                                        Ctl(Of ComboBox)(F, "DisMod").SelectedIndex = 0
                                        Ctl(Of CheckBox)(F, "FacApp").Checked = True
                                        Ctl(Of ComboBox)(F, "FacOpt").SelectedIndex = 3
                                        Ctl(Of NumericUpDown)(F, "FacVal").Value = 2
                                        Ctl(Of RadioButton)(F, "OutPts").Checked = True
                                        Ctl(Of TextBox)(F, "PntLay").Text = "MP"
                                        Click(F, "PrcTog")
                                        F.Close()
                                    End Sub)
            AcApp.ShowModalDialog(New SurMassPoints())
            ' Distance drops (0.5,0); elevation factor doubles; throw-out (after factor) keeps multiples of 5 ± 0.1.
            Dim Zs As Double() = ModelEntities(Of DBPoint)(Doc.Database).Select(Function(P) P.Position.Z).OrderBy(Function(Z) Z).ToArray
            Assert.Equal({20.0, 30.0}, Zs.Select(Function(Z) Math.Round(Z, 6)).ToArray)
        Finally
            IO.Directory.Delete(Dir, True)
        End Try
    End Sub

    ' SurMasPts: Start with no files asks for them and draws nothing.
    <Fact>
    Public Sub MassPointsNeedFiles()
        Dim Doc = TestHost.NewDrawing()
        FormDriver.OnNextDialog(Sub(F)
                                    Click(F, "PrcTog")
                                    Assert.Equal("Start", Ctl(Of Button)(F, "PrcTog").Text)
                                End Sub)
        AcApp.ShowModalDialog(New SurMassPoints())
        Assert.Contains("No Files Specified!", TestHost.Output.ToString)
        Assert.Empty(ModelEntities(Of DBPoint)(Doc.Database))
    End Sub

    ' SurMasPts: the class toolbar checks all, none, or inverts the class rows; Reset Defaults lists codes 0–18 in order.
    <Fact>
    Public Sub MassPointsClassButtons()
        TestHost.NewDrawing()
        FormDriver.OnNextDialog(Sub(F)
                                    Dim Grd As DataGridView = Ctl(Of DataGridView)(F, "ClaGrd")
                                    Assert.Equal(19, Grd.RowCount)
                                    Assert.Equal("Ground", Grd(1, 2).Value)
                                    Ctl(Of ToolStripButton)(F, "ClaNon").PerformClick()
                                    Assert.All(Grd.Rows.Cast(Of DataGridViewRow), Sub(R) Assert.False(CBool(R.Cells(0).Value)))
                                    Grd(0, 2).Value = True
                                    Ctl(Of ToolStripButton)(F, "ClaInv").PerformClick()
                                    Assert.False(CBool(Grd(0, 2).Value))
                                    Assert.True(CBool(Grd(0, 3).Value))
                                    Ctl(Of ToolStripButton)(F, "ClaAll").PerformClick()
                                    Assert.All(Grd.Rows.Cast(Of DataGridViewRow), Sub(R) Assert.True(CBool(R.Cells(0).Value)))
                                    ' A filter's inputs follow its check box.
                                    Ctl(Of CheckBox)(F, "ElvApp").Checked = False
                                    Assert.False(Ctl(Of NumericUpDown)(F, "ElvMin").Enabled)
                                    Ctl(Of CheckBox)(F, "ElvApp").Checked = True
                                    Assert.True(Ctl(Of NumericUpDown)(F, "ElvMin").Enabled)
                                    Ctl(Of RadioButton)(F, "OutFil").Checked = True
                                    Assert.True(Ctl(Of Button)(F, "ExtSel").Enabled)
                                    Assert.False(Ctl(Of TextBox)(F, "PntLay").Enabled)
                                End Sub)
        AcApp.ShowModalDialog(New SurMassPoints())
    End Sub

    ' SurMulPrc: Difference takes exactly two surfaces; with three it says so and makes no surface.
    <Fact>
    Public Sub MultiSurfaceDifferenceNeedsTwo()
        Dim Doc = TestHost.NewDrawing()
        For Each Nam As String In {"A", "B", "C"}
            AddTin(Doc.Database, Nam, Plane(0, 10, 0, 10, 10, 1, 0, 0))
        Next
        FormDriver.OnNextDialog(Sub(F)
                                    Dim Lst As CheckedListBox = Ctl(Of CheckedListBox)(F, "SurLst")
                                    For I As Integer = 0 To 2 : Lst.SetItemChecked(I, True) : Next
                                    Ctl(Of ComboBox)(F, "OpeLst").SelectedIndex = 3
                                    Ctl(Of TextBox)(F, "NewNam").Text = "Diff"
                                    Click(F, "Accept")
                                End Sub)
        AcApp.ShowModalDialog(New SurMultiProc())
        Assert.Contains("Difference Takes Two Surfaces!", TestHost.Output.ToString)
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
            Assert.True(Surfaces.GetObjectId("Diff").IsNull)
            Tr.Commit()
        End Using
    End Sub

    ' SurMulPrc.Combine: Difference of two planes is first minus second at every shared node; Average the mean.
    <Fact>
    Public Sub MultiSurfaceCombineRules()
        Dim Doc = TestHost.NewDrawing()
        AddTin(Doc.Database, "A", Plane(0, 20, 0, 20, 10, 50, 0, 0))
        AddTin(Doc.Database, "B", Plane(0, 20, 0, 20, 10, 40, 0.5, 0))
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
            Dim Lst As New List(Of CivDbs.Surface) From {Tr.GetObject(Surfaces.GetObjectId("A"), OpenMode.ForRead), Tr.GetObject(Surfaces.GetObjectId("B"), OpenMode.ForRead)}
            Dim Dif As List(Of Point3d) = SurMultiProc.Combine(Lst, 3, 10)
            Assert.Equal(9, Dif.Count)
            Assert.All(Dif, Sub(P) Assert.Equal(10 - 0.5 * P.X, P.Z, 6))
            Dim Avg As List(Of Point3d) = SurMultiProc.Combine(Lst, 2, 10)
            Assert.All(Avg, Sub(P) Assert.Equal(45 + 0.25 * P.X, P.Z, 6))
            Tr.Commit()
        End Using
    End Sub

    ' SurSolMak: a depth of zero is refused; no solid is made.
    <Fact>
    Public Sub MakeSolidNeedsDepth()
        Dim Doc = TestHost.NewDrawing()
        AddTin(Doc.Database, "Pad", Plane(0, 10, 0, 10, 10, 100, 0, 0))
        FormDriver.OnNextDialog(Sub(F)
                                    Ctl(Of RadioButton)(F, "BotDep").Checked = True
                                    Ctl(Of NumericUpDown)(F, "BotVal").Value = 0
                                    Click(F, "Accept")
                                End Sub)
        AcApp.ShowModalDialog(New SurMakeSolid())
        Assert.Contains("The Depth Must be Above Zero!", TestHost.Output.ToString)
        Assert.Empty(ModelEntities(Of Solid3d)(Doc.Database))
    End Sub

    ' SurTinRec: fewer than three points (nothing selected) is refused and no file is written.
    <Fact>
    Public Sub TinReconNeedsPoints()
        TestHost.NewDrawing()
        Dim Fil As String = TempFile(".itf")
        FormDriver.OnNextDialog(Sub(F)
                                    Ctl(Of TextBox)(F, "TarFil").Text = Fil
                                    Click(F, "Accept")
                                End Sub)
        Assert.Equal(DialogResult.Cancel, AcApp.ShowModalDialog(New SurTinRecon()))
        Assert.Contains("Select at Least Three Points!", TestHost.Output.ToString)
        Assert.False(IO.File.Exists(Fil))
    End Sub

    ' SurGrdEdt.EditNodes: with no boundary every node changes; Clear to Null leaves null nodes alone.
    <Fact>
    Public Sub GridEditRules()
        Dim Src As String = TempFile(".asc")
        Dim Hed As New GridSupport.GridHeader With {.DesStr = "test", .EasMin = 0, .NorMin = 0, .EasMax = 10, .NorMax = 10, .ElvMin = 1, .ElvMax = 1,
            .NumRow = 2, .NumCol = 2, .CelWid = 10, .CelHgt = 10, .NulVal = -32767}
        Dim Dat(,) As Double = {{1, 1}, {1, -32767}}
        Try
            ComSurFileIO.WriteGridFile(Src, 0, Hed, Dat)
            TestHost.NewDrawing()
            Dim Grd As New GridFile
            Grd.Import(Src, False)
            Assert.Equal(4, SurGridEdit.EditNodes(Grd, New List(Of Point3d), 0, 7))
            Assert.Equal(7.0, Grd.GridNodePnt(1, 1).Z, 6)
            Grd.Import(Src, False)
            Assert.Equal(3, SurGridEdit.EditNodes(Grd, New List(Of Point3d), 2, 0))
        Finally
            IO.File.Delete(Src)
        End Try
    End Sub

    ' SurGrdEdt: OK without a grid asks for one.
    <Fact>
    Public Sub GridEditNeedsGrid()
        TestHost.NewDrawing()
        FormDriver.OnNextDialog(Sub(F) Click(F, "Accept"))
        Assert.Equal(DialogResult.Cancel, AcApp.ShowModalDialog(New SurGridEdit()))
        Assert.Contains("Open a Source Grid!", TestHost.Output.ToString)
    End Sub

    ''' <summary>A feature line named Name along a closed (or open) 2D polyline through the given corners.</summary>
    Private Shared Function AddFeature(ByVal Db As Database, ByVal Name As String, ByVal Closed As Boolean, ParamArray Pts As Point2d()) As ObjectId
        Dim Pln As New Polyline()
        For I As Integer = 0 To Pts.Length - 1 : Pln.AddVertexAt(I, Pts(I), 0, 0, 0) : Next
        Pln.Closed = Closed
        Dim PlnId As ObjectId = AddEntity(Db, Pln)
        Using Tr As Transaction = Db.TransactionManager.StartTransaction
            Dim Id As ObjectId = CivDbs.FeatureLine.Create(Name, PlnId)
            Tr.Commit()
            Return Id
        End Using
    End Function

    ' SurPadDes (lines): the same flat pad drawn as lines: the new pad, 32 slope vectors and the daylight boundary
    ' become 34 feature lines, and the picked outline is gone. An L-shaped pad (0,0 50,0 50,20 20,20 20,50 0,50 at 105),
    ' vectors 20 long every 10 along the sides, fans every 30 degrees: 26 side vectors and two fan vectors at each of the
    ' 5 outer corners; the inner corner's fan is dropped and its two side vectors merge into one, so 35 vectors, with the
    ' pad and the daylight boundary 37 feature lines.
    <Fact>
    Public Sub PadDesignDrawsLines()
        For Each Pad As Tuple(Of Double(), Integer) In {Tuple.Create({0.0, 0, 50, 0, 50, 50, 0, 50}, 34), Tuple.Create({0.0, 0, 50, 0, 50, 20, 20, 20, 20, 50, 0, 50}, 37)}
            Dim Doc = TestHost.NewDrawing()
            AddTin(Doc.Database, "G", Plane(-100, 200, -100, 200, 25, 100, 0, 0))
            Dim Xy As Double() = Pad.Item1
            Dim PadId As ObjectId = AddEntity(Doc.Database, New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection(Enumerable.Range(0, Xy.Length \ 2).Select(Function(K) New Point3d(Xy(2 * K), Xy(2 * K + 1), 105)).ToArray()), True))
            HostIO.Feed(PadId.Handle.ToString)
            FormDriver.OnNextDialog(Sub(F)
                                        Ctl(Of ComboBox)(F, "SurNam").Text = "G"
                                        Ctl(Of TextBox)(F, "VecLen").Text = "20"
                                        Ctl(Of TextBox)(F, "LinSpc").Text = "10"
                                        Ctl(Of TextBox)(F, "AngSpc").Text = "30"
                                        Ctl(Of CheckBox)(F, "IntMod").Checked = False
                                        Ctl(Of CheckBox)(F, "CalVol").Checked = False
                                        Ctl(Of CheckBox)(F, "GrpRes").Checked = False
                                        Ctl(Of RadioButton)(F, "DrwLin").Checked = True
                                        Click(F, "Accept")
                                    End Sub)
            Using Dlg As New SurPadDesign() : AcApp.ShowModalDialog(Dlg) : End Using
            Assert.Equal(Pad.Item2, ModelEntities(Of CivDbs.FeatureLine)(Doc.Database).Count)
            Assert.Empty(ModelEntities(Of Polyline3d)(Doc.Database))
        Next
    End Sub

    ' SurPadDes: an open outline is refused and nothing is drawn.
    <Fact>
    Public Sub PadDesignNeedsClosedOutline()
        Dim Doc = TestHost.NewDrawing()
        AddTin(Doc.Database, "G", Plane(0, 100, 0, 100, 25, 100, 0, 0))
        Dim PadId As ObjectId = AddEntity(Doc.Database, New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection({New Point3d(10, 10, 105), New Point3d(50, 10, 105), New Point3d(50, 50, 105)}), False))
        HostIO.Feed(PadId.Handle.ToString)
        FormDriver.OnNextDialog(Sub(F)
                                    Ctl(Of ComboBox)(F, "SurNam").Text = "G"
                                    Click(F, "Accept")
                                End Sub)
        Using Dlg As New SurPadDesign() : AcApp.ShowModalDialog(Dlg) : End Using
        Assert.Contains("Selected Pad Object Is Not Closed", TestHost.Output.ToString)
        Assert.Single(ModelEntities(Of Polyline3d)(Doc.Database))
        Assert.Empty(ModelEntities(Of CivDbs.FeatureLine)(Doc.Database))
    End Sub

    ' SurShpRed: a blank surface name is refused with a message and no surface is made.
    <Fact>
    Public Sub ShapeReadNeedsName()
        Dim Doc = TestHost.NewDrawing()
        FormDriver.OnNextDialog(Sub(F)
                                    Ctl(Of TextBox)(F, "SurNam").Text = ""
                                    Ctl(Of Button)(F, "Accept").Enabled = True
                                    Click(F, "Accept")
                                End Sub)
        Using Dlg As New SurShapeRead() : AcApp.ShowModalDialog(Dlg) : End Using
        Assert.Contains("Surface Name Cannot Be Blank", TestHost.Output.ToString)
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
            Assert.Empty(Surfaces.GetNameDict())
            Tr.Commit()
        End Using
    End Sub

    ' SurPltAll: elevation limits 12–13 keep only the 5 nodes within them (z = 10 + row + col on 3 x 3).
    <Fact>
    Public Sub PlotAllElevationLimits()
        Dim Doc = TestHost.NewDrawing()
        Dim Src As String = TempFile(".asc")
        Dim Hed As New GridSupport.GridHeader With {.DesStr = "test", .EasMin = 0, .NorMin = 0, .EasMax = 20, .NorMax = 20, .ElvMin = 10, .ElvMax = 14,
            .NumRow = 3, .NumCol = 3, .CelWid = 10, .CelHgt = 10, .NulVal = -32767}
        Dim Dat(2, 2) As Double
        For R As Integer = 0 To 2 : For C As Integer = 0 To 2 : Dat(R, C) = 10 + R + C : Next : Next
        ComSurFileIO.WriteGridFile(Src, 0, Hed, Dat)
        Try
            FormDriver.AnswerNextFileDialog(Src)
            FormDriver.OnNextDialog(Sub(F)
                                        Click(F, "FilSel")
                                        Ctl(Of RadioButton)(F, "DrwPts").Checked = True
                                        Ctl(Of CheckBox)(F, "DrwInt").Checked = True
                                        Ctl(Of CheckBox)(F, "DrwExt").Checked = False
                                        Ctl(Of TextBox)(F, "LimMin").Text = "12"
                                        Ctl(Of TextBox)(F, "LimMax").Text = "13"
                                        Click(F, "Accept")
                                    End Sub)
            Using Dlg As New SurPlotAll() : AcApp.ShowModalDialog(Dlg) : End Using
            Dim Zs As Double() = ModelEntities(Of DBPoint)(Doc.Database).Select(Function(P) P.Position.Z).OrderBy(Function(Z) Z).ToArray
            Assert.Equal({12.0, 12.0, 12.0, 13.0, 13.0}, Zs)
        Finally
            IO.File.Delete(Src)
        End Try
    End Sub

    ' SurPndDes (the pick, before the offset that needs the host's command line): an open feature line is refused;
    ' a closed 20 x 10 one fills its area and a target of ten times it, and a target below the area is refused.
    <Fact>
    Public Sub PondDesignPickRules()
        Dim Doc = TestHost.NewDrawing()
        Dim OpnId As ObjectId = AddFeature(Doc.Database, "Open", False, New Point2d(0, 0), New Point2d(20, 0), New Point2d(20, 10))
        Dim ClsId As ObjectId = AddFeature(Doc.Database, "Pond", True, New Point2d(0, 0), New Point2d(20, 0), New Point2d(20, 10), New Point2d(0, 10))
        HostIO.Feed(OpnId.Handle.ToString, ClsId.Handle.ToString)
        FormDriver.OnNextDialog(Sub(F)
                                    Click(F, "FeaPik")
                                    Assert.False(Ctl(Of Button)(F, "Accept").Enabled)
                                    Click(F, "FeaPik")
                                    Assert.True(Ctl(Of Button)(F, "Accept").Enabled)
                                    Assert.Equal("200.00", Ctl(Of TextBox)(F, "FeaAre").Text)
                                    Assert.Equal("Pond", Ctl(Of TextBox)(F, "PndNam").Text)
                                    Assert.Equal(2000D, Ctl(Of NumericUpDown)(F, "TarVol").Value)
                                    Ctl(Of NumericUpDown)(F, "TarVol").Value = 100
                                    Click(F, "Accept")
                                End Sub)
        Using Dlg As New SurPondDesign() : AcApp.ShowModalDialog(Dlg) : End Using
        Dim Out As String = TestHost.Output.ToString
        Assert.Contains("FeatureLine must be closed!", Out)
        Assert.Contains("Target Volume Appears Too Small", Out)
    End Sub

#End Region

End Class
