Imports WF = System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.StandIn
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Inv = System.Globalization.CultureInfo

' Jobs whose results are checked by hand: each job run as its command runs it, behind the licence check, on input
' made by hand, asserting the value worked out by hand. Two alignments for the list dialogs: "Avenue" runs 100 east
' from (0,0) in site S1, "North" runs 100 east from (0,100) in site S2; "North" is listed second ("S2 | North").
Public Class HandCheckedResultTests

    ''' <summary>A control or tool strip item of the form, by its designer name.</summary>
    Private Shared Function Ctl(Of T)(ByVal Frm As Object, ByVal Name As String) As T
        Dim Flg As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public
        Dim Prp As Reflection.PropertyInfo = Frm.GetType().GetProperty(Name, Flg)
        Return CType(If(Prp IsNot Nothing, Prp.GetValue(Frm), Frm.GetType().GetField(Name, Flg).GetValue(Frm)), T)
    End Function

    Private Shared Sub Click(ByVal Frm As Object, ByVal Name As String)
        Dim Itm As Object = Ctl(Of Object)(Frm, Name)
        If TypeOf Itm Is WF.ToolStripItem Then CType(Itm, WF.ToolStripItem).PerformClick() Else CType(Itm, WF.Button).PerformClick()
    End Sub

    ''' <summary>A new drawing with "Avenue" (site S1, y = 0) and "North" (site S2, y = 100); returns North's id.</summary>
    Private Shared Function TwoAlignments() As ObjectId
        Dim Doc As Document = TestHost.NewDrawing()
        FormDriver.Clear()
        Dim NorOid As ObjectId
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
            Dim CivDoc As CivilDocument = CivilApplication.ActiveDocument
            For Each Ali As Tuple(Of String, String, Double) In {Tuple.Create("Avenue", "S1", 0.0), Tuple.Create("North", "S2", 100.0)}
                Autodesk.Civil.DatabaseServices.Site.Create(CivDoc, Ali.Item2)
                NorOid = Autodesk.Civil.DatabaseServices.Alignment.Create(CivDoc, Ali.Item1, Ali.Item2, "0", "Standard", "Standard")
                CType(Tr.GetObject(NorOid, OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Alignment).Entities.AddFixedLine(New Point3d(0, Ali.Item3, 0), New Point3d(100, Ali.Item3, 0))
            Next
            Tr.Commit()
        End Using
        Return NorOid
    End Function

    ' AliBlkPlc: "North" picked; block MK at station 50, offset 10 (right) goes to (50, 90), not onto "Avenue" (50, -10).
    <Fact>
    Public Sub AliBlkPlcPlacesOnThePickedAlignment()
        Dim NorOid As ObjectId = TwoAlignments()
        AlignmentTests.AddBlockDef(NorOid.Database, "MK")
        HostIO.Feed({NorOid.Handle.ToString()})
        FormDriver.OnNextDialog(Sub(F As WF.Form)
                                    Click(F, "AliPik")
                                    Ctl(Of WF.DataGridView)(F, "WrkGrd").Rows.Add("MK", "50", "10", "1", "0", "SIGNS", "")
                                    Click(F, "Accept")
                                End Sub)
        AcApp.ShowModalDialog(New TorneTix.AliBlkPlace())
        Assert.Equal(New Point3d(50, 90, 0), Assert.Single(ImagesTests.ModelEntities(Of BlockReference)(NorOid.Database)).Position)
    End Sub

    ' AliSmpFig: "North" picked; figure EP of its site S2 runs at y = 104 from z 5 to 7: at station 50 it lies 4 left, elevation 6.
    <Fact>
    Public Sub AliSmpFigSamplesThePickedAlignment()
        Dim NorOid As ObjectId = TwoAlignments()
        Dim PlyOid As ObjectId = ImagesTests.AddEntity(NorOid.Database, New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection({New Point3d(0, 104, 5), New Point3d(100, 104, 7)}), False))
        Using Tr As Transaction = NorOid.Database.TransactionManager.StartTransaction
            FeatureLine.Create("EP", PlyOid, CType(Tr.GetObject(NorOid, OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Alignment).SiteId)
            Tr.Commit()
        End Using
        HostIO.Feed({NorOid.Handle.ToString()})
        Dim OfsElv As String = ""
        FormDriver.OnNextDialog(Sub(F As WF.Form)
                                    Click(F, "AliPik")
                                    Ctl(Of WF.ToolStripTextBox)(F, "SrcDis").Text = "50"
                                    Dim Grd As WF.DataGridView = Ctl(Of WF.DataGridView)(F, "StaGrd")
                                    Grd.Rows.Add("50")
                                    Click(F, "StaPrc")
                                    OfsElv = CStr(Grd("_EP_Ofs", 0).Value) & "|" & CStr(Grd("_EP_Elv", 0).Value)
                                End Sub)
        AcApp.ShowModalDialog(New TorneTix.AliSample())
        Assert.Equal("4.000|6.000", OfsElv)
    End Sub

    ''' <summary>COGO points (x, y, z, description) in the active drawing.</summary>
    Private Shared Sub AddCogos(ParamArray Pts As Object()())
        Using Tr As Transaction = AcApp.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction
            For Each P As Object() In Pts
                CivilApplication.ActiveDocument.CogoPoints.Add(New Point3d(CDbl(P(0)), CDbl(P(1)), CDbl(P(2))), CStr(P(3)), False)
            Next
            Tr.Commit()
        End Using
    End Sub

    ' PntAddDif: "North" picked; over EG (flat at 100) point 1 at (50, 104, 97) lies at station 50, offset 4 left (-4) of North.
    <Fact>
    Public Sub PntAddDifStationsOnThePickedAlignment()
        Dim NorOid As ObjectId = TwoAlignments()
        Using Tr As Transaction = NorOid.Database.TransactionManager.StartTransaction
            Dim Sur As TinSurface = Tr.GetObject(TinSurface.Create(NorOid.Database, "EG"), OpenMode.ForWrite)
            Sur.AddVertices(New Point3dCollection({New Point3d(0, 0, 100), New Point3d(100, 0, 100), New Point3d(100, 200, 100), New Point3d(0, 200, 100)}))
            Tr.Commit()
        End Using
        AddCogos({50, 104, 97, "MH"})
        HostIO.Feed({NorOid.Handle.ToString()})
        Dim StaOfs As String = ""
        FormDriver.OnNextDialog(Sub(F As WF.Form)
                                    Ctl(Of WF.ComboBox)(F, "SurNam").Text = "EG"
                                    Ctl(Of WF.ComboBox)(F, "GrpLst").Text = "_All Points"
                                    Click(F, "AliPik")
                                    Click(F, "CalGrd")
                                    Dim Grd As WF.DataGridView = Ctl(Of WF.DataGridView)(F, "WrkGrd")
                                    StaOfs = Grd.Columns("ColSta").Visible & "|" & CDbl(Grd("ColSta", 0).Value).ToString("0.000", Inv.InvariantCulture) & "|" & CDbl(Grd("ColOfs", 0).Value).ToString("0.000", Inv.InvariantCulture)
                                End Sub)
        AcApp.ShowModalDialog(New TorneTix.PntAddDiff())
        Assert.Equal("True|50.000|-4.000", StaOfs)
    End Sub

    ' PntInqCmp: "North" picked; point 1 at (50, 104) and point 2 at (50.3, 104.4) within radius 1 are listed by station and offset
    ' on North: 50.000, -4.000 and 50.300, -4.400.
    <Fact>
    Public Sub PntInqCmpStationsOnThePickedAlignment()
        Dim NorOid As ObjectId = TwoAlignments()
        AddCogos({50, 104, 1, "A"}, {50.3, 104.4, 1.5, "B"})
        HostIO.Feed({NorOid.Handle.ToString()})
        Dim Rows As New List(Of String)
        FormDriver.OnNextDialog(Sub(F As WF.Form)
                                    Ctl(Of WF.TextBox)(F, "FndRad").Text = "1"
                                    Ctl(Of WF.ComboBox)(F, "GrpLst").Text = "_All Points"
                                    Click(F, "AliPik")
                                    Click(F, "GenRep")
                                    Dim Grd As WF.DataGridView = Ctl(Of WF.DataGridView)(F, "WrkGrd")
                                    Rows = Grd.Rows.Cast(Of WF.DataGridViewRow).Where(Function(R) Not R.IsNewRow).Select(Function(R) CStr(R.Cells(1).Value) & "|" & CStr(R.Cells(2).Value)).ToList()
                                End Sub)
        AcApp.ShowModalDialog(New TorneTix.PntInqCompare())
        Assert.Equal({"50.000|-4.000", "50.300|-4.400"}, Rows.ToArray())
    End Sub

    ' AliSetPrp: "Avenue" renamed to "north" while "North" exists: refused (Name Already Exists), the name stays Avenue.
    <Fact>
    Public Sub AliSetPrpRefusesAnExistingName()
        Dim NorOid As ObjectId = TwoAlignments()
        Dim AveOid As ObjectId = CivilApplication.ActiveDocument.GetAlignmentIds().Cast(Of ObjectId).First(Function(I) I <> NorOid)
        HostIO.Feed({AveOid.Handle.ToString()})
        FormDriver.OnNextDialog(Sub(F As WF.Form)
                                    Ctl(Of WF.TextBox)(F, "AliNam").Text = "north"
                                    Click(F, "Accept")
                                End Sub)
        AcApp.ShowModalDialog(New TorneTix.AliProperties())
        Assert.Contains("Name Already Exists", TestHost.Output.ToString())
        Using Tr As Transaction = AveOid.Database.TransactionManager.StartTransaction
            Assert.Equal("Avenue", CType(Tr.GetObject(AveOid, OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Alignment).Name)
        End Using
    End Sub

    ' MapFilExp in a UTM84-11N drawing writes a line from (500000, 3762155.978) to (500100, 3762155.978) with its .prj (WGS 84
    ' / UTM zone 11N); MapFilImp in an LL84 drawing reads the .prj as UTM84-11N (its EPSG code, 32611, in Projections.dat), not
    ' LL84, and the line starts at 117 W, 34 N.
    <Fact>
    Public Sub MapFilImpReadsAProjectedPrjAsItsSystem()
        Dim Doc As Document = TestHost.NewDrawing("ALL")
        TorneTix.Project.DwgCodeSet("UTM84-11N")
        Dim Pl As New Polyline()
        Pl.AddVertexAt(0, New Point2d(500000, 3762155.978), 0, 0, 0)
        Pl.AddVertexAt(1, New Point2d(500100, 3762155.978), 0, 0, 0)
        ImagesTests.AddEntity(Doc.Database, Pl)
        Dim Dir As String = ImagesTests.NewFolder()
        FormDriver.OnNextDialog(Sub(F As WF.Form)
                                    Click(F, "ObjSel")
                                    Ctl(Of WF.RadioButton)(F, "OptShp").Checked = True
                                    Ctl(Of WF.TextBox)(F, "ShpPth").Text = Dir
                                    Ctl(Of WF.TextBox)(F, "ShpBas").Text = "lines"
                                    Click(F, "Accept")
                                End Sub)
        AcApp.ShowModalDialog(New TorneTix.MapExport())
        Dim Doc2 As Document = TestHost.NewDrawing()
        TorneTix.Project.DwgCodeSet("LL84")
        Dim SysNam As String = ""
        FormDriver.AnswerNextFileDialog(IO.Path.Combine(Dir, "lines_L2.shp"))
        FormDriver.OnNextDialog(Sub(F As WF.Form)
                                    Click(F, "TbrOpn")
                                    SysNam = CStr(Ctl(Of WF.DataGridView)(F, "PrcGrd").Item(2, 0).Value)
                                    Click(F, "Accept")
                                End Sub)
        AcApp.ShowModalDialog(New TorneTix.MapImport())
        Assert.Equal("UTM84-11N", SysNam)
        Dim Back As Polyline = Assert.Single(ImagesTests.ModelEntities(Of Polyline)(Doc2.Database))
        Assert.Equal(New Point2d(-117, 34).ToString(), New Point2d(Math.Round(Back.GetPoint2dAt(0).X, 6), Math.Round(Back.GetPoint2dAt(0).Y, 6)).ToString())
    End Sub

    ' MapShpMan: roads.shp (two lines, NAME) imported with groups gives collection "roads (03)" and table "PS¦roads"; Collections
    ' on the export page matches them: "roads (03)" lists its Object Data (NAME), no mismatch is reported and nothing goes under
    ' extra tables.
    <Fact>
    Public Sub MapShpManMatchesCollectionsToTheirTables()
        TestHost.NewDrawing()
        Dim Dir As String = ImagesTests.NewFolder()
        Using Shp As New TorneTix.ShapeFile
            Shp.Create(IO.Path.Combine(Dir, "roads.shp"), TorneTix.ShapeSupport.ShapeType.Polyline)
            Shp.AddField("NAME", "C", 20, 0)
            For Each Nam As String In {"First", "Second"}
                Shp.WritePoints(New List(Of List(Of Point3d)) From {New List(Of Point3d) From {New Point3d(0, 0, 0), New Point3d(10, If(Nam = "First", 0, 5), 0)}})
                Shp.WriteData(New Dictionary(Of String, String) From {{"NAME", Nam}})
            Next
        End Using
        Dim OldFol As Object = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "MapShpMan", "ImpFol", "")
        Dim DatNod As New List(Of String), XtrNod As Integer = -1
        Try
            FormDriver.OnNextDialog(Sub(F As WF.Form)
                                        Ctl(Of WF.TextBox)(F, "ImpFol").Text = Dir
                                        Click(F, "ImpFil")
                                        Ctl(Of WF.ToolStripButton)(F, "ImpGrp").Checked = True
                                        Click(F, "ImpPrc")
                                        CType(Ctl(Of WF.TabPage)(F, "TabExp").Parent, WF.TabControl).SelectedTab = Ctl(Of WF.TabPage)(F, "TabExp")
                                        Ctl(Of WF.ToolStripComboBox)(F, "ExpCbo").SelectedIndex = -1
                                        Ctl(Of WF.ToolStripComboBox)(F, "ExpCbo").SelectedItem = "Group Name"
                                        Click(F, "ExpCol")
                                        Dim ColNod As WF.TreeNode = Ctl(Of WF.TreeView)(F, "ExpTre").Nodes(0).Nodes("roads (03)")
                                        DatNod = ColNod.Nodes("roads (03)_DATA").Nodes.Cast(Of WF.TreeNode).Select(Function(N) N.Text).ToList()
                                        XtrNod = ColNod.Nodes.Cast(Of WF.TreeNode).Count(Function(N) N.Name.EndsWith("_XTRA"))
                                    End Sub)
            AcApp.ShowModalDialog(New TorneTix.MapShapeMan())
        Finally
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "MapShpMan", "ImpFol", OldFol)
        End Try
        Assert.DoesNotContain("Does Not Match Any Collection", TestHost.Output.ToString())
        Assert.Contains("NAME", DatNod)
        Assert.Equal(0, XtrNod)
    End Sub

    ' SurGrdPth (polyline method): on a plane rising 10 % eastward a 5 % path from (55,55) can head about 30 or 150 degrees, so
    ' "Pick Direction (Enter to End)" is asked; Esc there ends the path: the prompt comes once (the Enter typed next is not taken
    ' by a second one).
    <Fact>
    Public Sub SurGrdPthEndsOnEscape()
        Dim Doc As Document = TestHost.NewDrawing("55,55", "*Cancel*", "")
        Dim Pts As New Point3dCollection()
        For X As Double = 0 To 100 Step 10
            For Y As Double = 0 To 100 Step 10
                Pts.Add(New Point3d(X, Y, 100 + 0.1 * X))
            Next
        Next
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
            CType(Tr.GetObject(TinSurface.Create(Doc.Database, "G"), OpenMode.ForWrite), TinSurface).AddVertices(Pts)
            Tr.Commit()
        End Using
        FormDriver.OnNextDialog(Sub(F As WF.Form)
                                    Ctl(Of WF.RadioButton)(F, "MthPol").Checked = True
                                    Ctl(Of WF.ComboBox)(F, "SurNam").Text = "G"
                                    Ctl(Of WF.NumericUpDown)(F, "PerGrd").Value = 5
                                    Ctl(Of WF.NumericUpDown)(F, "HorVal").Value = 5
                                    Ctl(Of WF.NumericUpDown)(F, "TolVal").Value = 0.99D
                                    Click(F, "Accept")
                                End Sub)
        AcApp.ShowModalDialog(New TorneTix.SurGradePath())
        Assert.Equal(1, Text.RegularExpressions.Regex.Matches(TestHost.Output.ToString(), "Pick Direction \(Enter to End\)").Count)
    End Sub

    Private Shared Function LasPoints(ByVal FilNam As String) As List(Of Point3d)
        Using LidRdr As New TorneTix.LidarReader
            Assert.True(LidRdr.Open(FilNam), TestHost.Output.ToString())
            Return LidRdr.AllPointCoords
        End Using
    End Function

    ' SurLidPrj: (500000, 4000000, 10) in UTM84-10N sent to LL84 lies on the zone's central meridian, longitude -123 (kept to 1e-7
    ' degree), and sent back to UTM84-10N it is (500000, 4000000, 10) again to the centimetre.
    <Fact>
    Public Sub SurLidPrjKeepsDegreesPrecision()
        TestHost.NewDrawing()
        Dim Dir As String = ImagesTests.NewFolder()
        Dim Fil1 As String = IO.Path.Combine(Dir, "scan.las")
        Using LidWrt As New TorneTix.LidarWriter
            LidWrt.SetPoint(500000, 4000000, 10) : LidWrt.SetClass(2) : LidWrt.AddPoint()
            Assert.True(LidWrt.SaveAs(Fil1))
        End Using
        FormDriver.AnswerNextFileDialog(Fil1)
        HostIO.Feed({"UTM84-10N", "LL84"})
        TorneTix.SurLidarUtils.ProjectTo()
        Dim Fil2 As String = IO.Path.Combine(Dir, "scan (LL84).laz")
        Assert.Equal(-123.0, Assert.Single(LasPoints(Fil2)).X, 7)
        FormDriver.AnswerNextFileDialog(Fil2)
        HostIO.Feed({"LL84", "UTM84-10N"})
        TorneTix.SurLidarUtils.ProjectTo()
        Dim Back As Point3d = Assert.Single(LasPoints(IO.Path.Combine(Dir, "scan (UTM84-10N).laz")))
        Assert.True(Back.DistanceTo(New Point3d(500000, 4000000, 10)) < 0.01, Back.ToString())
    End Sub

    ' FigDrwMir: a 3D polyline (0,0,1)-(10,10,1) mirrored about the line (0,0)-(0,10), source kept: the copy ends at (-10,10,1),
    ' elevations kept.
    <Fact>
    Public Sub FigDrwMirKeepsElevations()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = ImagesTests.AddEntity(Doc.Database, New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection({New Point3d(0, 0, 1), New Point3d(10, 10, 1)}), False))
        HostIO.Feed({Oid.Handle.ToString(), "0,0", "0,10", "No"})
        TorneTix.FigCmdUtils.Mirror()
        Dim Cpy As Polyline3d = ImagesTests.ModelEntities(Of Polyline3d)(Doc.Database).Single(Function(P) P.ObjectId <> Oid)
        Assert.Equal(New Point3d(0, 0, 1), Cpy.StartPoint)
        Assert.Equal(New Point3d(-10, 10, 1), New Point3d(Math.Round(Cpy.EndPoint.X, 9), Math.Round(Cpy.EndPoint.Y, 9), Math.Round(Cpy.EndPoint.Z, 9)))
    End Sub

    ' ImgSymPlc: a photo taken looking at azimuth 60 (EXIF image direction 60) gives its symbol the rotation 90 - 60 = 30 degrees
    ' (azimuth clockwise from north to the drawing's angle counter-clockwise from east), pi/6.
    <Fact>
    Public Sub ImgSymPlcRotatesByTheImageDirection()
        Dim Doc As Document = TestHost.NewDrawing()
        TorneTix.Project.DwgCodeSet("UTM84-11N")
        Dim FilNam As String = ImagesTests.GeoJpeg(IO.Path.Combine(ImagesTests.NewFolder(), "site.jpg"), 34, -117, 60)
        FormDriver.OnNextDialog(Sub(F As WF.Form)
                                    Ctl(Of WF.ListBox)(F, "ImgLst").Items.Add(FilNam)
                                    Ctl(Of WF.ComboBox)(F, "SymBlk").Text = "GpsCamera"
                                    Ctl(Of WF.CheckBox)(F, "SymRot").Checked = True
                                    Click(F, "Accept")
                                End Sub)
        AcApp.ShowModalDialog(New TorneTix.ImgSymbols())
        Assert.Equal(Math.PI / 6, Assert.Single(ImagesTests.ModelEntities(Of BlockReference)(Doc.Database)).Rotation, 9)
    End Sub
End Class
