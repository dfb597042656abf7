Imports System.Reflection
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.StandIn
Imports TorneTix
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>
''' The Geology area: boreholes (collar blocks carrying their header in XData and their layers in the extension
''' dictionary) imported from core log files, edited, drawn as columns, cylinders and points, exported and zoomed to,
''' and the strata table. Each dialog is opened as its command opens it (behind the licence check) and driven through
''' its controls.
''' </summary>
Public Class GeologyTests

#Region "Helpers"

    ''' <summary>A control (or tool-strip item) of a form by its field name.</summary>
    Private Shared Function Ctl(Of T)(ByVal Frm As Form, ByVal Name As String) As T
        Dim Prp As PropertyInfo = Frm.GetType().GetProperty(Name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
        Return CType(Prp.GetValue(Frm), T)
    End Function

    Private Shared Sub Click(ByVal Frm As Form, ByVal Name As String)
        Dim Itm As Object = Ctl(Of Object)(Frm, Name)
        If TypeOf Itm Is ToolStripItem Then CType(Itm, ToolStripItem).PerformClick() Else CType(Itm, Button).PerformClick()
    End Sub

    Private Shared Function NewFolder() As String
        Dim Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "tt-geo-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(Dir)
        Return Dir
    End Function

    ''' <summary>A core log file of version 3.0 (text): header items, then one row a layer (code, thickness, strata).</summary>
    Private Shared Function CoreFile(ByVal Dir As String, ByVal Name As String, ByVal East As Double, ByVal North As Double, ByVal Collar As Double, ParamArray Layers As String()) As String
        Dim FilNam As String = IO.Path.Combine(Dir, Name & ".log")
        Dim Lines As New List(Of String) From {"VERSION:", "3.0", "5", "Name¦" & Name, "North¦" & North, "East¦" & East, "Collar¦" & Collar, "Driller¦Smith",
                                              CStr(Layers.Length), "4", "Code¦Description¦Thick¦Strata"}
        Lines.AddRange(Layers)
        IO.File.WriteAllLines(FilNam, Lines, System.Text.Encoding.Default)
        Return FilNam
    End Function

    ''' <summary>Imports core log files through the GeoBorImp dialog.</summary>
    Private Shared Sub Import(ByVal Update As Boolean, ParamArray Files As String())
        FormDriver.OnNextDialog(Sub(F)
                                    Dim Lst As ListBox = Ctl(Of ListBox)(F, "FilLst")
                                    For Each FilNam As String In Files : Lst.Items.Add(FilNam) : Next
                                    Ctl(Of CheckBox)(F, "ImpUpd").Checked = Update
                                    Click(F, "Accept")
                                End Sub)
        AcApp.ShowModalDialog(New GeoBoreImport())
    End Sub

    ''' <summary>Two boreholes: BH1 at 100,200 collar 50 (TS 1.5 Top, CL 2 Clay, SD 2.5 Clay), BH2 at 300,200 collar 48 (TS 1 Top, CL 4 Clay).</summary>
    Private Shared Sub TwoHoles(ByVal Dir As String)
        Import(False, CoreFile(Dir, "BH1", 100, 200, 50, "TS¦Topsoil¦1.5¦Top", "CL¦Clay¦2¦Clay", "SD¦Sand¦2.5¦Clay"),
                      CoreFile(Dir, "BH2", 300, 200, 48, "TS¦Topsoil¦1¦Top", "CL¦Clay¦4¦Clay"))
    End Sub

    ''' <summary>The drawing's boreholes by name, as the dialogs find them.</summary>
    Private Shared Function Holes() As Dictionary(Of String, ObjectId)
        Using Tr As Transaction = AcApp.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            Return GeoBoreSupport.CoresInDrawing()
        End Using
    End Function

    Private Shared Function Layers(ByVal Id As ObjectId) As DataTable
        Using Tr As Transaction = Id.Database.TransactionManager.StartTransaction
            Return GeoBoreSupport.GetBoreData(Id)
        End Using
    End Function

    Private Shared Function Position(ByVal Id As ObjectId) As Point3d
        Using Tr As Transaction = Id.Database.TransactionManager.StartTransaction
            Return CType(Tr.GetObject(Id, OpenMode.ForRead), BlockReference).Position
        End Using
    End Function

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

    ''' <summary>Runs Body with the strata table file setting pointed at FilNam, restoring the setting after.</summary>
    Private Shared Sub WithStrataTable(ByVal FilNam As String, ByVal Body As Action)
        Dim Old As String = MapDefault.GeoCstFil
        MapDefault.GeoCstFil = FilNam
        Try
            Body()
        Finally
            MapDefault.GeoCstFil = Old
        End Try
    End Sub

#End Region

#Region "Jobs"

    ' GeoBorImp: two core log files give two collar blocks at east,north,collar with the header in XData and the layers attached.
    <Fact>
    Public Sub ImportCoreLogsMakesBoreholes()
        Dim Doc As Document = TestHost.NewDrawing()
        TwoHoles(NewFolder())
        Dim Hol As Dictionary(Of String, ObjectId) = Holes()
        Assert.True(Hol.Count = 2, TestHost.Output.ToString())
        Assert.Equal({"BH1", "BH2"}, Hol.Keys.ToArray())
        Assert.Equal(New Point3d(100, 200, 50), Position(Hol("BH1")))
        Dim Dat As DataTable = Layers(Hol("BH1"))
        Assert.Equal(3, Dat.Rows.Count)
        Assert.Equal({"TS", "CL", "SD"}, Dat.Rows.Cast(Of DataRow).Select(Function(R) CStr(R("Code"))).ToArray())
        Assert.Equal(2.5, CDbl(Dat.Rows(2)("Thick")))
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
            Assert.Equal("Smith", GeoBoreSupport.GetBoreHead(Hol("BH2"))("Driller"))
        End Using
        Assert.Contains("Boreholes Imported (2), Updated (0), Skipped (0)", TestHost.Output.ToString())
    End Sub

    ' GeoBorEdt: a new borehole typed in with two layers; Recalc fills depths and elevations from the collar; Save puts it in the drawing.
    <Fact>
    Public Sub EditorSavesANewBorehole()
        Dim Doc As Document = TestHost.NewDrawing()
        FormDriver.OnNextDialog(Sub(F)
                                    Ctl(Of TextBox)(F, "BorNam").Text = "BH9"
                                    Ctl(Of TextBox)(F, "BorEas").Text = "10"
                                    Ctl(Of TextBox)(F, "BorNor").Text = "20"
                                    Ctl(Of TextBox)(F, "BorCol").Text = "100"
                                    Dim Grd As DataGridView = Ctl(Of DataGridView)(F, "BorGrd")
                                    Grd.Rows.Add("TS", "Topsoil", 2.0)
                                    Grd.Rows.Add("CL", "Clay", 3.0)
                                    Click(F, "BorCal")
                                    Click(F, "BorSav")
                                End Sub)
        AcApp.ShowModalDialog(New GeoBoreEditor())
        Dim Hol As Dictionary(Of String, ObjectId) = Holes()
        Assert.Equal({"BH9"}, Hol.Keys.ToArray())
        Assert.Equal(New Point3d(10, 20, 100), Position(Hol("BH9")))
        Dim Dat As DataTable = Layers(Hol("BH9"))
        Assert.Equal({2.0, 5.0}, Dat.Rows.Cast(Of DataRow).Select(Function(R) CDbl(R("Depth"))).ToArray())
        Assert.Equal({98.0, 95.0}, Dat.Rows.Cast(Of DataRow).Select(Function(R) CDbl(R("Elevation"))).ToArray())
    End Sub

    ' GeoBorCol: both holes drawn as columns 10 wide, 20 apart, from base 0,0 at scale 1: one box a layer from the collar down.
    <Fact>
    Public Sub ColumnsStackLayersFromTheCollar()
        Dim Doc As Document = TestHost.NewDrawing()
        TwoHoles(NewFolder())
        HostIO.Feed({"0,0"})
        FormDriver.OnNextDialog(Sub(F)
                                    Ctl(Of TextBox)(F, "DrwWid").Text = "10"
                                    Ctl(Of TextBox)(F, "DrwGap").Text = "20"
                                    Ctl(Of TextBox)(F, "DrwScl").Text = "1"
                                    Ctl(Of CheckBox)(F, "DrwLab").Checked = False
                                    Click(F, "Accept")
                                End Sub)
        WithStrataTable("", Sub() AcApp.ShowModalDialog(New GeoBoreColumns()))
        Dim Box As List(Of Polyline) = ModelEntities(Of Polyline)(Doc.Database)
        Assert.Equal(5, Box.Count)
        Dim Ext As String() = Box.Select(Function(P) String.Format("{0:0.##},{1:0.##}-{2:0.##},{3:0.##}", P.GeometricExtents.MinPoint.X, P.GeometricExtents.MinPoint.Y, P.GeometricExtents.MaxPoint.X, P.GeometricExtents.MaxPoint.Y)).ToArray()
        Assert.Equal({"0,48.5-10,50", "0,46.5-10,48.5", "0,44-10,46.5", "30,47-40,48", "30,43-40,47"}, Ext)
        Assert.True(Box.All(Function(P) P.Closed AndAlso P.Layer = "Columns"))
    End Sub

    ' GeoBorCyl: circles of radius 5 at each hole, one a layer, centred at the layer's bottom with the layer's thickness.
    <Fact>
    Public Sub CylindersAsThickCircles()
        Dim Doc As Document = TestHost.NewDrawing()
        TwoHoles(NewFolder())
        FormDriver.OnNextDialog(Sub(F)
                                    Ctl(Of RadioButton)(F, "DrwCir").Checked = True
                                    Ctl(Of TextBox)(F, "DrwRad").Text = "5"
                                    Click(F, "Accept")
                                End Sub)
        WithStrataTable("", Sub() AcApp.ShowModalDialog(New GeoBoreCylinders()))
        Dim Cir As List(Of Circle) = ModelEntities(Of Circle)(Doc.Database)
        Assert.Equal(5, Cir.Count)
        Assert.True(Cir.All(Function(C) C.Radius = 5.0))
        Assert.Equal({"100,200,48.5/1.5", "100,200,46.5/2", "100,200,44/2.5", "300,200,47/1", "300,200,43/4"},
                     Cir.Select(Function(C) String.Format("{0:0.##},{1:0.##},{2:0.##}/{3:0.##}", C.Center.X, C.Center.Y, C.Center.Z, C.Thickness)).ToArray())
    End Sub

    ' GeoBorPts: by strata with the field Thick: one point a stratum and hole at the collar, Z the stratum's summed thickness, on layer <strata>_Thick.
    <Fact>
    Public Sub PointsByStrataSumThickness()
        Dim Doc As Document = TestHost.NewDrawing()
        TwoHoles(NewFolder())
        FormDriver.OnNextDialog(Sub(F)
                                    Ctl(Of RadioButton)(F, "ConStr").Checked = True
                                    Click(F, "CorAll")
                                    Dim Fld As ListBox = Ctl(Of ListBox)(F, "FldLst")
                                    Fld.SetSelected(Fld.Items.IndexOf("Thick"), True)
                                    Click(F, "Accept")
                                End Sub)
        AcApp.ShowModalDialog(New GeoBorePoints())
        Dim Pts As List(Of DBPoint) = ModelEntities(Of DBPoint)(Doc.Database)
        Assert.Equal({"Top_Thick 100,200,1.5", "Clay_Thick 100,200,4.5", "Top_Thick 300,200,1", "Clay_Thick 300,200,4"},
                     Pts.Select(Function(P) String.Format("{0} {1:0.##},{2:0.##},{3:0.##}", P.Layer, P.Position.X, P.Position.Y, P.Position.Z)).ToArray())
    End Sub

    ' GeoBorExp: both holes with every header and layer field to CSV: header.csv one line a hole, borehole.csv one a layer.
    <Fact>
    Public Sub ExportWritesHeaderAndLayerFiles()
        TestHost.NewDrawing()
        TwoHoles(NewFolder())
        Dim OutDir As String = NewFolder() & IO.Path.DirectorySeparatorChar
        FormDriver.OnNextDialog(Sub(F)
                                    Ctl(Of RadioButton)(F, "OptExl").Checked = False
                                    Ctl(Of TextBox)(F, "FolVal").Text = OutDir
                                    Ctl(Of ComboBox)(F, "FmtLst").SelectedIndex = 0
                                    Click(F, "SelAll")
                                    Click(F, "Accept")
                                End Sub)
        AcApp.ShowModalDialog(New GeoBoreExport())
        Dim Hdr As String() = IO.File.ReadAllLines(OutDir & "header.csv")
        Dim Bor As String() = IO.File.ReadAllLines(OutDir & "borehole.csv")
        Assert.Equal(3, Hdr.Length)
        Assert.StartsWith("BorNam", Hdr(0))
        Assert.Contains("BH1", Hdr(1))
        Assert.Contains("200", Hdr(1))
        Assert.Equal(6, Bor.Length)
        Assert.Contains("SD", Bor(3))
    End Sub

    ' GeoBorZom: the modeless list holds the holes sorted; picking BH2 centres the view on its collar.
    <Fact>
    Public Sub ZoomListCentresOnTheChosenHole()
        TestHost.NewDrawing()
        TwoHoles(NewFolder())
        Using Frm As New GeoBoreZoom()
            AcApp.ShowModelessDialog(Frm)
            Dim Lst As ListBox = Ctl(Of ListBox)(Frm, "CorLst")
            Assert.Equal({"BH1", "BH2"}, Lst.Items.Cast(Of String).ToArray())
            Lst.SelectedIndex = 1
            Dim Ctr As Point3d = CType(AcApp.GetSystemVariable("VIEWCTR"), Point3d)
            Assert.Equal(300.0, Ctr.X, 6)
            Assert.Equal(200.0, Ctr.Y, 6)
            Frm.Close()
        End Using
    End Sub

    ' GeoStrEdt: a CorePro strata table loaded (its scale read at ten times) and listed, Clay's name edited in the grid to
    ' "Silty Clay", saved as a MapWorks table, and kept as the table in use.
    <Fact>
    Public Sub StrataEditorLoadsAndSavesATable()
        TestHost.NewDrawing()
        Dim Dir As String = NewFolder()
        Dim Src As String = IO.Path.Combine(Dir, "in.cst")
        Dim Dst As String = IO.Path.Combine(Dir, "out.cst")
        IO.File.WriteAllLines(Src, {"CorePro Strata 2.0", "2", "TS¦Topsoil¦SOLID¦3¦2.5¦0¦GEO-TS¦¦", "CL¦Clay¦ANSI31¦5¦1¦45¦GEO-CL¦¦"}, System.Text.Encoding.Default)
        WithStrataTable("", Sub()
                                FormDriver.AnswerNextFileDialog(Src)
                                FormDriver.AnswerNextFileDialog(Dst)
                                FormDriver.OnNextDialog(Sub(F)
                                                            Click(F, "FilLod")
                                                            Dim Grd As DataGridView = Ctl(Of DataGridView)(F, "PrcGrd")
                                                            Assert.Equal({"TS", "CL"}, Grd.Rows.Cast(Of DataGridViewRow).Where(Function(R) Not R.IsNewRow).Select(Function(R) CStr(R.Cells("Code").Value)).ToArray())
                                                            Grd.Rows(1).Cells("Strata").Value = "Silty Clay"
                                                            Click(F, "FilSav")
                                                        End Sub)
                                AcApp.ShowModalDialog(New GeoStrataEditor())
                                Assert.Equal(Dst, MapDefault.GeoCstFil)
                            End Sub)
        Dim Out As String() = IO.File.ReadAllLines(Dst, System.Text.Encoding.Default)
        Assert.Equal("MapWorks Strata Table 3.0", Out(0))
        Assert.Equal("2", Out(1))
        Assert.StartsWith("TS¦Topsoil¦SOLID¦3¦25¦0¦GEO-TS", Out(2))
        Assert.StartsWith("CL¦Silty Clay¦ANSI31¦5¦10¦45¦GEO-CL", Out(3))
    End Sub

#End Region

#Region "Rules"

    ' Import: a file that is no core log and one with a blank name are skipped; a hole already in the drawing is skipped, or moved and refilled with Update.
    <Fact>
    Public Sub ImportSkipsBadFilesAndUpdatesExistingHoles()
        TestHost.NewDrawing()
        Dim Dir As String = NewFolder()
        Dim NotLog As String = IO.Path.Combine(Dir, "notes.txt")
        IO.File.WriteAllLines(NotLog, {"just text"})
        Import(False, CoreFile(Dir, "BH1", 100, 200, 50, "TS¦Topsoil¦1.5¦Top"), NotLog, CoreFile(Dir, "", 1, 2, 3, "TS¦Topsoil¦1¦Top"))
        Assert.Contains("Boreholes Imported (1), Updated (0), Skipped (2)", TestHost.Output.ToString())
        Import(False, CoreFile(Dir, "BH1", 110, 210, 55, "CL¦Clay¦4¦Clay"))
        Assert.Equal(New Point3d(100, 200, 50), Position(Holes()("BH1")))
        Import(True, CoreFile(Dir, "BH1", 110, 210, 55, "CL¦Clay¦4¦Clay", "SD¦Sand¦1¦Clay"))
        Dim Hol As Dictionary(Of String, ObjectId) = Holes()
        Assert.Single(Hol)
        Assert.Equal(New Point3d(110, 210, 55), Position(Hol("BH1")))
        Assert.Equal({"CL", "SD"}, Layers(Hol("BH1")).Rows.Cast(Of DataRow).Select(Function(R) CStr(R("Code"))).ToArray())
    End Sub

    ' Editor: a borehole loaded from the drawing and saved again moves its own block (east 100 -> 150); no second block is made.
    <Fact>
    Public Sub EditorSavesALoadedBoreholeInPlace()
        Dim Doc As Document = TestHost.NewDrawing()
        TwoHoles(NewFolder())
        HostIO.Feed({Holes()("BH1").Handle.ToString()})
        FormDriver.OnNextDialog(Sub(F)
                                    Click(F, "BorLod")
                                    Ctl(Of TextBox)(F, "BorEas").Text = "150"
                                    Click(F, "BorSav")
                                End Sub)
        AcApp.ShowModalDialog(New GeoBoreEditor())
        Assert.Equal(2, ModelEntities(Of BlockReference)(Doc.Database).Count)
        Assert.Equal(New Point3d(150, 200, 50), Position(Holes()("BH1")))
    End Sub

    ' Strata table: a layer whose code the table lists takes its colour and layer for cylinders; other codes keep the dialog layer's defaults.
    <Fact>
    Public Sub StrataTableColoursCylinders()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Dir As String = NewFolder()
        TwoHoles(Dir)
        Dim Cst As String = IO.Path.Combine(Dir, "strata.cst")
        IO.File.WriteAllLines(Cst, {"MapWorks Strata Table 3.0", "1", "CL¦Clay¦SOLID¦3¦1¦0¦GEO-CL¦¦"}, System.Text.Encoding.Default)
        FormDriver.OnNextDialog(Sub(F)
                                    Ctl(Of RadioButton)(F, "DrwCir").Checked = True
                                    Ctl(Of TextBox)(F, "DrwRad").Text = "5"
                                    Click(F, "Accept")
                                End Sub)
        WithStrataTable(Cst, Sub() AcApp.ShowModalDialog(New GeoBoreCylinders()))
        Dim Cir As List(Of Circle) = ModelEntities(Of Circle)(Doc.Database)
        Assert.Equal(2, Cir.Where(Function(C) C.Layer = "GEO-CL" AndAlso C.ColorIndex = 3).Count())
        Assert.Equal(3, Cir.Where(Function(C) C.Layer <> "GEO-CL").Count())
    End Sub

    ' Strata table: a CorePro table row with an empty Scale is kept without a scale; the next row's 1 still reads as 10.
    <Fact>
    Public Sub StrataTableKeepsARowWithoutScale()
        TestHost.NewDrawing()
        Dim Cst As String = IO.Path.Combine(NewFolder(), "old.cst")
        IO.File.WriteAllLines(Cst, {"CorePro Strata 2.0", "2", "TS¦Topsoil¦SOLID¦3¦¦0¦GEO-TS¦¦", "CL¦Clay¦ANSI31¦5¦1¦45¦GEO-CL¦¦"}, System.Text.Encoding.Default)
        Dim Tbl As DataTable = GeoBoreSupport.StrataTableGet(Cst)
        Assert.Equal({"TS", "CL"}, Tbl.Rows.Cast(Of DataRow).Select(Function(R) CStr(R("Code"))).ToArray())
        Assert.True(IsDBNull(Tbl.Rows(0)("Scale")))
        Assert.Equal(10.0F, CSng(Tbl.Rows(1)("Scale")))
    End Sub

    ' With no hole selected the drawing dialogs do nothing but say so.
    <Fact>
    Public Sub NothingSelectedDrawsNothing()
        Dim Doc As Document = TestHost.NewDrawing()
        TwoHoles(NewFolder())
        FormDriver.OnNextDialog(Sub(F)
                                    Click(F, "SelNon")
                                    Click(F, "Accept")
                                End Sub)
        AcApp.ShowModalDialog(New GeoBoreColumns())
        Assert.Contains("Nothing to Do!", TestHost.Output.ToString())
        Assert.Empty(ModelEntities(Of Polyline)(Doc.Database))
    End Sub

#End Region

End Class
