Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.StandIn
Imports TorneTix
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>The General area, its file and report jobs: one test a job (what the command calls, behind the licence check), then the rules they rest on.</summary>
Public Class GeneralFileTests

    Private Shared Function R(ByVal P As Point3d) As String
        Return String.Format("{0:0.###},{1:0.###},{2:0.###}", P.X, P.Y, P.Z)
    End Function

    Private Shared Function TempFile(ByVal Name As String) As String
        Dim Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "drw-tests")
        IO.Directory.CreateDirectory(Dir)
        Return IO.Path.Combine(Dir, Name)
    End Function

    ' GenPntImp: an X,Y,Z file of two points and a line that is not three fields: two DBPoints at those coordinates.
    <Fact>
    Public Sub PointImportAddsPoints()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Fil As String = TempFile("pntimp.csv")
        IO.File.WriteAllLines(Fil, {"1,2,3", "4.5,6,7", "header,only"})
        FormDriver.AnswerNextFileDialog(Fil)
        GenCmdUtils.PointImport()
        Assert.Equal({"1,2,3", "4.5,6,7"}, FiguresTests.AllOf(Of DBPoint)(Doc).Select(Function(P) R(P.Position)).ToArray())
    End Sub

    ' GenPntExp: a line 0,0,0 -> 3,4,5 selected (ALL), X,Y,Z file: its two points, one a line.
    <Fact>
    Public Sub PointExportWritesPoints()
        Dim Doc As Document = TestHost.NewDrawing("ALL")
        CurvesTests.AddEnt(Doc, New Line(New Point3d(0, 0, 0), New Point3d(3, 4, 5)))
        Dim Fil As String = TempFile("pntexp.csv")
        IO.File.Delete(Fil)
        FormDriver.AnswerNextFileDialog(Fil)
        GenCmdUtils.PointExport()
        Assert.Equal({"0,0,0", "3,4,5"}, IO.File.ReadAllLines(Fil))
    End Sub

    ' GenPntExp onto an existing file: DBPoints (-1.5,2.25,0) and (30,40,50); the dialog's overwrite box takes its first
    ' button (OK), so the file holds the two points, one a line, and nothing of its old text.
    <Fact>
    Public Sub PointExportOverwritesFile()
        Dim Doc As Document = TestHost.NewDrawing("ALL")
        CurvesTests.AddEnt(Doc, New DBPoint(New Point3d(-1.5, 2.25, 0)))
        CurvesTests.AddEnt(Doc, New DBPoint(New Point3d(30, 40, 50)))
        Dim Fil As String = TempFile("old.csv")
        IO.File.WriteAllText(Fil, "old" & vbLf & "text" & vbLf & "kept")
        FormDriver.AnswerNextFileDialog(Fil)
        GenCmdUtils.PointExport()
        Assert.Contains("""" & Fil & """ already exists. Do you want to overwrite it? -> OK", FiguresTests.Out())
        Assert.Equal({"-1.5,2.25,0", "30,40,50"}, IO.File.ReadAllLines(Fil))
    End Sub

    ' TrmFxlCmd: a feature file with one layer (red), one symbol (circle + line) and one point code: the layer, the block
    ' and the description key exist, and the counts are echoed.
    <Fact>
    Public Sub TrimbleFxlImport()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Fil As String = TempFile("codes.fxl")
        IO.File.WriteAllText(Fil,
            "<FeatureDefinition>" &
            "<LayerDefinitions><LayerDefinition><Name>TREES</Name><Color>FF0000</Color><LineStyleName>Solid</LineStyleName></LayerDefinition></LayerDefinitions>" &
            "<SymbolDefinitions><SymbolDefinition Name=""TREE""><Component>" &
            "<Arc><Location X=""0"" Y=""0"" /><Radius>2</Radius><StartAngle>0</StartAngle><DeltaAngle>360</DeltaAngle></Arc>" &
            "<Line><Point X=""-1"" Y=""0"" /><Point X=""1"" Y=""0"" /></Line>" &
            "</Component></SymbolDefinition></SymbolDefinitions>" &
            "<PointFeatureDefinitions><PointFeatureDefinition Code=""TR"" Layer=""TREES"" /></PointFeatureDefinitions>" &
            "</FeatureDefinition>")
        FormDriver.AnswerNextFileDialog(Fil)
        GenCmdUtils.TrimbleFXL()
        Assert.Contains("DS> Imported 1 Layers, 1 Blocks, 1 Keys", FiguresTests.Out())
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Lt As LayerTable = CType(T.GetObject(Doc.Database.LayerTableId, OpenMode.ForRead), LayerTable)
            Assert.True(Lt.Has("TREES"))
            Dim Ltr As LayerTableRecord = CType(T.GetObject(Lt("TREES"), OpenMode.ForRead), LayerTableRecord)
            Assert.Equal(1, CInt(Ltr.Color.ColorIndex))
            Dim Bt As BlockTable = CType(T.GetObject(Doc.Database.BlockTableId, OpenMode.ForRead), BlockTable)
            Assert.True(Bt.Has("TREE"))
            Dim Btr As BlockTableRecord = CType(T.GetObject(Bt("TREE"), OpenMode.ForRead), BlockTableRecord)
            Dim Kinds As New List(Of String)
            For Each Oid As ObjectId In Btr
                Kinds.Add(T.GetObject(Oid, OpenMode.ForRead).GetType().Name)
            Next
            Assert.Equal({"Circle", "Line"}, Kinds.OrderBy(Function(K) K).ToArray())
            Dim Cir As Circle = (From Oid As ObjectId In Btr.Cast(Of ObjectId)() Let E = T.GetObject(Oid, OpenMode.ForRead) Where TypeOf E Is Circle Select CType(E, Circle)).Single()
            Assert.Equal(2.0, Cir.Radius, 6)
            Dim Ks = Autodesk.Civil.DatabaseServices.PointDescriptionKeySetCollection.GetPointDescriptionKeySets(Doc.Database)
            Assert.True(Ks.Contains("codes"))
            T.Commit()
        End Using
    End Sub

    ' TrmFxlCmd where the decimal separator is a comma (de-DE): a symbol arc at 1.5,0, radius 2.5, start 30 and delta 90
    ' is the quarter arc from 30° to 120° (0.5236 to 2.0944 rad) round 1.5,0 of radius 2.5 (not 25 round 15,0).
    <Fact>
    Public Sub TrimbleFxlArcByDelta()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Fil As String = TempFile("arc.fxl")
        IO.File.WriteAllText(Fil,
            "<FeatureDefinition><SymbolDefinitions><SymbolDefinition Name=""ARC""><Component>" &
            "<Arc><Location X=""1.5"" Y=""0"" /><Radius>2.5</Radius><StartAngle>30</StartAngle><DeltaAngle>90</DeltaAngle></Arc>" &
            "</Component></SymbolDefinition></SymbolDefinitions></FeatureDefinition>")
        Dim Was As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Try
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            FormDriver.AnswerNextFileDialog(Fil)
            GenCmdUtils.TrimbleFXL()
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Was
        End Try
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Bt As BlockTable = CType(T.GetObject(Doc.Database.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim Btr As BlockTableRecord = CType(T.GetObject(Bt("ARC"), OpenMode.ForRead), BlockTableRecord)
            Dim Arc As Arc = CType(T.GetObject(Btr.Cast(Of ObjectId)().Single(), OpenMode.ForRead), Arc)
            Assert.Equal("1.5,0,0", R(Arc.Center))
            Assert.Equal(2.5, Arc.Radius, 6)
            Assert.Equal(Math.PI / 6, Arc.StartAngle, 6)
            Assert.Equal(Math.PI * 2 / 3, Arc.EndAngle, 6)
            T.Commit()
        End Using
    End Sub

    ' TrmFxlCmd, a file name that does not exist given to the file dialog: echoed as not found, the dialog cancelled, and the
    ' command takes its Cancel path (nothing imported).
    <Fact>
    Public Sub TrimbleFxlMissingFileCancels()
        TestHost.NewDrawing()
        Dim Fil As String = TempFile(Guid.NewGuid().ToString("N") & ".fxl")
        FormDriver.AnswerNextFileDialog(Fil)
        GenCmdUtils.TrimbleFXL()
        Assert.Contains("[FileDialog] Select Definition File: " & Fil & " not found -> Cancel", FiguresTests.Out())
        Assert.DoesNotContain("DS> Imported", FiguresTests.Out())
    End Sub

    ' ObjCrdTrn, Helmert by three point pairs moved by (100,50): the selected line moves by (100,50); report listed.
    <Fact>
    Public Sub TransformByPointPairs()
        Dim Doc As Document = TestHost.NewDrawing("Helmert", "Points",
                                                  "0,0", "10,0", "0,10", "100,50", "110,50", "100,60",
                                                  "ALL", "List", "No")
        Dim Oid As ObjectId = CurvesTests.AddEnt(Doc, New Line(New Point3d(1, 2, 0), New Point3d(5, 5, 0)))
        Try
            GenCmdUtils.Transform()
            Dim Ln As Line = FiguresTests.AllOf(Of Line)(Doc).Single()
            Assert.Equal("101,52,0 105,55,0", R(Ln.StartPoint) & " " & R(Ln.EndPoint))
            Assert.Contains("Tranformation Report", FiguresTests.Out())
        Finally
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "ObjCrdTrn", "CanRec", False)
        End Try
    End Sub

    ' ObjCrdTrn, Sixparm (rigid) by three point pairs moved by (100,50): an MText of height 2.5 at 1,2 moves to 101,52 and
    ' keeps its height (no scale: the average XY scale is 1).
    <Fact>
    Public Sub TransformRigidKeepsTextHeight()
        Dim Doc As Document = TestHost.NewDrawing("Sixparm", "Points",
                                                  "0,0", "10,0", "0,10", "100,50", "110,50", "100,60",
                                                  "ALL", "List", "No")
        CurvesTests.AddEnt(Doc, New MText() With {.Location = New Point3d(1, 2, 0), .TextHeight = 2.5, .Contents = "A"})
        Try
            GenCmdUtils.Transform()
            Dim Txt As MText = FiguresTests.AllOf(Of MText)(Doc).Single()
            Assert.Equal("101,52,0", R(Txt.Location))
            Assert.Equal(2.5, Txt.TextHeight, 6)
        Finally
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "ObjCrdTrn", "CanRec", False)
        End Try
    End Sub

    ' ObjCrdTrn, Lines: only two lines where three are needed: the points are not set and nothing moves.
    <Fact>
    Public Sub TransformNeedsThreeLines()
        Dim Doc As Document = TestHost.NewDrawing("Affine", "Lines", "ALL")
        CurvesTests.AddEnt(Doc, New Line(New Point3d(0, 0, 0), New Point3d(1, 1, 0)))
        CurvesTests.AddEnt(Doc, New Line(New Point3d(5, 0, 0), New Point3d(6, 1, 0)))
        GenCmdUtils.Transform()
        Assert.Contains("DS> Points Not Set !!!", FiguresTests.Out())
        Assert.Equal("0,0,0", R(FiguresTests.AllOf(Of Line)(Doc)(0).StartPoint))
    End Sub

    ' A table in a new drawing: the title in row 0, then the given rows (header first).
    Private Shared Function AddTable(ByVal Title As String, ByVal ParamArray Rows()() As String) As ObjectId
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = CurvesTests.AddEnt(Doc, New Table())
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Tbl As Table = CType(T.GetObject(Oid, OpenMode.ForWrite), Table)
            Tbl.SetSize(Rows.Length + 1, Rows(0).Length)
            Tbl.Cells(0, 0).TextString = Title
            For Rw As Integer = 0 To Rows.Length - 1 : For Cl As Integer = 0 To Rows(Rw).Length - 1 : Tbl.Cells(Rw + 1, Cl).TextString = Rows(Rw)(Cl) : Next : Next
            T.Commit()
        End Using
        Return Oid
    End Function

    ' GenTblOut: a table (title, header A/B, one row 1/2) picked, List output: 2 columns, 1 row, listed under the title;
    ' the first column is as wide as its header "Name" (4 + 2).
    <Fact>
    Public Sub TableOutputLists()
        Dim Oid As ObjectId = AddTable("Stakes", {"Name", "Value"}, {"P1", "12.5"})
        HostIO.Feed({FiguresTests.H(Oid), "List"})
        GenCmdUtils.TableOutput()
        Dim O As String = FiguresTests.Out()
        Assert.Contains("DS> Found (2) Columns, (1) Rows.", O)
        Assert.Contains("Stakes", O)
        Assert.Contains("P1    12.5", O)
        ' The same header and row in a table whose style suppresses the title: row 0 is the header, and the row is found as before.
        Dim Doc As Document = TestHost.NewDrawing()
        Oid = CurvesTests.AddEnt(Doc, New Table())
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Tbl As Table = CType(T.GetObject(Oid, OpenMode.ForWrite), Table)
            Tbl.SetSize(2, 2)
            Tbl.Cells(0, 0).TextString = "Name" : Tbl.Cells(0, 1).TextString = "Value" : Tbl.Cells(1, 0).TextString = "P1" : Tbl.Cells(1, 1).TextString = "12.5"
            CType(T.GetObject(Tbl.TableStyle, OpenMode.ForWrite), TableStyle).IsTitleSuppressed = True
            T.Commit()
        End Using
        HostIO.Feed({FiguresTests.H(Oid), "List"})
        GenCmdUtils.TableOutput()
        O = FiguresTests.Out()
        Assert.Contains("DS> Found (2) Columns, (1) Rows.", O)
        Assert.Contains("P1    12.5", O)
    End Sub

    ' GenTblOut: a table (title, headers Lot / Area (sq m) / Owner name, rows A 12.5 Li and B 300 Ng) picked, Save as
    ' lots.csv and as lots.xlsx: the header line (row) is the headers shown, then the rows.
    <Fact>
    Public Sub TableOutputSavesHeaders()
        Dim Oid As ObjectId = AddTable("Lots", {"Lot", "Area (sq m)", "Owner name"}, {"A", "12.5", "Li"}, {"B", "300", "Ng"})
        Dim Fil As String = TempFile("lots.csv"), Xls As String = TempFile("lots.xlsx")
        IO.File.Delete(Fil) : IO.File.Delete(Xls)
        Dim OutOpt As String = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "AppGenSet", "TblOut", "List")
        Try
            For Each F As String In {Fil, Xls}
                HostIO.Feed({FiguresTests.H(Oid), "Save"})
                FormDriver.AnswerNextFileDialog(F)
                GenCmdUtils.TableOutput()
            Next
        Finally
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "AppGenSet", "TblOut", OutOpt)
        End Try
        Assert.Equal({"Lot,Area (sq m),Owner name", "A,12.5,Li", "B,300,Ng"}, IO.File.ReadAllLines(Fil))
        Dim Wbk As New System.Data.DataSet : DotNetSupp.GenDataTable.LoadXLSx(Wbk, Xls)
        Dim Tbl As System.Data.DataTable = Wbk.Tables(0)
        Assert.Equal({"Lot", "Area (sq m)", "Owner name"}, Tbl.Columns.Cast(Of System.Data.DataColumn).Select(Function(C) C.ColumnName))
        Assert.Equal({"A,12.5,Li", "B,300,Ng"}, Tbl.Rows.Cast(Of System.Data.DataRow).Select(Function(Rw) String.Join(",", Rw.ItemArray)))
    End Sub

    ' GenVueFrm: Ucs toggles the UCS setting (echoed in the status line), World resets the snap angle, eXit ends.
    <Fact>
    Public Sub ViewFrameViewsUcsAndWorld()
        Dim Doc As Document = TestHost.NewDrawing("Ucs", "World", "eXit")
        AcApp.SetSystemVariable("SNAPANG", 0.5)
        Dim Was As Boolean = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "GenFrmVue", "SetUcs", False)
        Try
            GenCmdUtils.ViewFrameViews()
            Dim O As String = FiguresTests.Out()
            Assert.Contains("Ucs:" & Was.ToString(), O)
            Assert.Contains("Ucs:" & (Not Was).ToString(), O)
            Assert.Equal(0.0, CDbl(AcApp.GetSystemVariable("SNAPANG")))
        Finally
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "GenFrmVue", "SetUcs", Was)
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "GenFrmVue", "PriOpt", "Set")
        End Try
    End Sub

    Private Shared Function Ctl(Of T)(ByVal Owner As Control, ByVal Name As String) As T
        Dim Prp As Reflection.PropertyInfo = Owner.GetType().GetProperty(Name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public)
        Return CType(Prp.GetValue(Owner), T)
    End Function

    ' MapFilExt: a 3 x 3 Surfer grid 0..20 x 0..20, z 10 to 14: a closed outline round 0,0-20,20 and a label
    ' with the file name, size and point count.
    <Fact>
    Public Sub FileExtentsDrawsOutline()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Fil As String = TempFile("extgrid.asc")
        Dim Hed As New GridSupport.GridHeader With {.DesStr = "test", .EasMin = 0, .NorMin = 0, .EasMax = 20, .NorMax = 20, .ElvMin = 10, .ElvMax = 14,
            .NumRow = 3, .NumCol = 3, .CelWid = 10, .CelHgt = 10, .NulVal = -32767}
        Dim Dat(2, 2) As Double
        For Rw As Integer = 0 To 2 : For Cl As Integer = 0 To 2 : Dat(Rw, Cl) = 10 + Rw + Cl : Next : Next
        ComSurFileIO.WriteGridFile(Fil, 0, Hed, Dat)
        FormDriver.AnswerNextFileDialog(Fil)
        GenCmdUtils.FileExtents()
        Dim Pl As Polyline = FiguresTests.AllOf(Of Polyline)(Doc).Single()
        Assert.True(Pl.Closed)
        ' the header-only read of this grid format gives no elevation range: the outline stays flat
        Assert.Equal(0.0, Pl.Thickness, 6)
        Dim Ext As Extents3d = Pl.GeometricExtents
        Assert.Equal("0,0 20,20", String.Format("{0:0.###},{1:0.###} {2:0.###},{3:0.###}", Ext.MinPoint.X, Ext.MinPoint.Y, Ext.MaxPoint.X, Ext.MaxPoint.Y))
        Dim Mt As MText = FiguresTests.AllOf(Of MText)(Doc).Single()
        Assert.Equal("extgrid\P(20.00w 20.00h)\P(9) Points", Mt.Contents)
    End Sub

    ' ImpMulFil: each chosen .dgn file goes to the Map importer as a DGN V7/V8 source (the stand-in's importer reads none).
    <Fact>
    Public Sub ImportFilesHandsDgnToMapImporter()
        TestHost.NewDrawing()
        Dim Fil As String = TempFile("plan.dgn")
        IO.File.WriteAllText(Fil, "")
        FormDriver.AnswerNextFileDialog(Fil)
        Dim Ex As Exception = Xunit.Record.Exception(Sub() GenCmdUtils.ImportFiles())
        Dim Imp = Autodesk.Gis.Map.HostMapApplicationServices.Application.Importer
        Assert.Equal("DGN_V7_V8", Imp.FormatName)
        Assert.Equal(Fil, Imp.FileName)
        Assert.IsType(Of NotSupportedException)(Ex)
    End Sub

    ' GenDmsDec: -33 30' 36", 151 12' 0" converted to decimal degrees: -33.51, 151.2.
    <Fact>
    Public Sub DmsToDecimalPalette()
        TestHost.NewDrawing()
        Using Frm As New Form, Dms As New GenDmsConv
            Frm.Controls.Add(Dms) : Frm.Show()
            Ctl(Of NumericUpDown)(Dms, "DmsLad").Value = -33D
            Ctl(Of NumericUpDown)(Dms, "DmsLam").Value = 30D
            Ctl(Of NumericUpDown)(Dms, "DmsLas").Value = 36D
            Ctl(Of NumericUpDown)(Dms, "DmsLod").Value = 151D
            Ctl(Of NumericUpDown)(Dms, "DmsLom").Value = 12D
            Ctl(Of NumericUpDown)(Dms, "DmsLos").Value = 0D
            Ctl(Of Button)(Dms, "DmsCnv").PerformClick()
            Assert.Equal((-33.51).ToString("n8"), Ctl(Of TextBox)(Dms, "DmsLat").Text)
            Assert.Equal((151.2).ToString("n8"), Ctl(Of TextBox)(Dms, "DmsLon").Text)
            'within one degree south and west the sign goes on the minutes or seconds: 0 -30' 36", 0 0' -36": -0.51, -0.01
            Ctl(Of NumericUpDown)(Dms, "DmsLad").Value = 0D
            Ctl(Of NumericUpDown)(Dms, "DmsLam").Value = -30D
            Ctl(Of NumericUpDown)(Dms, "DmsLod").Value = 0D
            Ctl(Of NumericUpDown)(Dms, "DmsLom").Value = 0D
            Ctl(Of NumericUpDown)(Dms, "DmsLos").Value = -36D
            Ctl(Of Button)(Dms, "DmsCnv").PerformClick()
            Assert.Equal((-0.51).ToString("n8"), Ctl(Of TextBox)(Dms, "DmsLat").Text)
            Assert.Equal((-0.01).ToString("n8"), Ctl(Of TextBox)(Dms, "DmsLon").Text)
            Ctl(Of TabControl)(Dms, "TabCon").SelectedTab = Ctl(Of TabPage)(Dms, "DecPag")
            'and back: the decimal page gives the degrees, minutes and seconds
            Ctl(Of NumericUpDown)(Dms, "DecLad").Value = -33.51D
            Ctl(Of NumericUpDown)(Dms, "DecLod").Value = 151.2D
            Ctl(Of Button)(Dms, "DecCnv").PerformClick()
            Assert.Equal(DotNetSupp.GenConvert.Dd2Dms(-33.51, 4), Ctl(Of TextBox)(Dms, "DecLat").Text)
            Assert.Equal(DotNetSupp.GenConvert.Dd2Dms(151.2, 4), Ctl(Of TextBox)(Dms, "DecLon").Text)
            Frm.Close()
        End Using
    End Sub

End Class
