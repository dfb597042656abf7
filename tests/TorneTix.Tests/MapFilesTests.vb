Imports System.Reflection
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.StandIn
Imports TorneTix
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>
''' The Map/GIS files area: objects exported to a shapefile, GIS files imported on a layer each, file extents drawn.
''' Each dialog is opened as its command opens it (behind the licence check) and driven through its controls.
''' </summary>
Public Class MapFilesTests

    Private Shared Function Ctl(Of T)(ByVal Frm As Object, ByVal Name As String) As T
        Dim Prp As PropertyInfo = Frm.GetType().GetProperty(Name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
        Return CType(Prp.GetValue(Frm), T)
    End Function

    Private Shared Sub Click(ByVal Frm As Object, ByVal Name As String)
        Dim Itm As Object = Ctl(Of Object)(Frm, Name)
        If TypeOf Itm Is ToolStripItem Then CType(Itm, ToolStripItem).PerformClick() Else CType(Itm, Button).PerformClick()
    End Sub

    Private Shared Function NewFolder() As String
        Dim Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "tt-map-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(Dir)
        Return Dir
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

    Private Shared Function AddPolyline(ByVal Db As Database, ByVal Closed As Boolean, ParamArray Xy As Double()) As ObjectId
        Dim Pl As New Polyline()
        For I As Integer = 0 To Xy.Length - 1 Step 2
            Pl.AddVertexAt(I \ 2, New Point2d(Xy(I), Xy(I + 1)), 0, 0, 0)
        Next
        Pl.Closed = Closed
        Using Tr As Transaction = Db.TransactionManager.StartTransaction
            Dim Ms As BlockTableRecord = Tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Db), OpenMode.ForWrite)
            Dim Id As ObjectId = Ms.AppendEntity(Pl)
            Tr.AddNewlyCreatedDBObject(Pl, True)
            Tr.Commit()
            Return Id
        End Using
    End Function

    Private Shared Function Vertices(ByVal Pl As Polyline) As String
        Return String.Join(" ", Enumerable.Range(0, Pl.NumberOfVertices).Select(Function(I) String.Format(Globalization.CultureInfo.InvariantCulture, "{0:0.###},{1:0.###}", Pl.GetPoint2dAt(I).X, Pl.GetPoint2dAt(I).Y)))
    End Function

    ' MapFilExp: two open polylines selected and written to the shapefile base parcels: one file a geometry group (parcels_L2.shp, flat lines); read back they give the same vertices.
    <Fact>
    Public Sub ExportSelectedObjectsToShapefile()
        Dim Doc As Document = TestHost.NewDrawing("ALL")
        AddPolyline(Doc.Database, False, 0, 0, 10, 0, 10, 5)
        AddPolyline(Doc.Database, False, 20, 20, 30, 25)
        Dim Dir As String = NewFolder()
        FormDriver.OnNextDialog(Sub(F)
                                    Click(F, "ObjSel")
                                    Ctl(Of RadioButton)(F, "OptShp").Checked = True
                                    Ctl(Of TextBox)(F, "ShpPth").Text = Dir
                                    Ctl(Of TextBox)(F, "ShpBas").Text = "parcels"
                                    Click(F, "Accept")
                                End Sub)
        AcApp.ShowModalDialog(New MapExport())
        Dim ShpFil As String = IO.Path.Combine(Dir, "parcels_L2.shp")
        Assert.True(IO.File.Exists(ShpFil), TestHost.Output.ToString())
        Dim Back As New MapFile()
        Back.Import(ShpFil)
        Assert.True(Back.IsValid)
        Dim Pls As List(Of Polyline) = Back.Entities.OfType(Of Polyline).ToList()
        Assert.Equal({"0,0 10,0 10,5", "20,20 30,25"}, Pls.Select(Function(P) Vertices(P)).ToArray())
    End Sub

    ' MapFilImp: a Surfer boundary file with two lines is opened in the list and imported: two polylines on the layer named after the file.
    <Fact>
    Public Sub ImportGisFileOnItsLayer()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim FilNam As String = IO.Path.Combine(NewFolder(), "roads.bln")
        IO.File.WriteAllLines(FilNam, {"3,0", "0,0,5", "100,0,5", "100,50,5", "2,0", "10,10,0", "20,30,0"})
        FormDriver.AnswerNextFileDialog(FilNam)
        FormDriver.OnNextDialog(Sub(F)
                                    Click(F, "TbrOpn")
                                    Dim Grd As DataGridView = Ctl(Of DataGridView)(F, "PrcGrd")
                                    Assert.Equal(1, Grd.RowCount)
                                    Assert.Equal("roads", CStr(Grd.Item(1, 0).Value))
                                    Click(F, "Accept")
                                End Sub)
        AcApp.ShowModalDialog(New MapImport())
        Dim Pls As List(Of Polyline) = ModelEntities(Of Polyline)(Doc.Database)
        Assert.Equal({"0,0 100,0 100,50", "10,10 20,30"}, Pls.Select(Function(P) Vertices(P)).ToArray())
        Assert.True(Pls.All(Function(P) P.Layer = "roads"))
        Assert.Equal(5.0, Pls(0).Elevation, 6)
    End Sub

    ' MapFilExt: a LAS file of three points gives its extents as a closed outline at the top elevation, walls down to the lowest, and a label.
    <Fact>
    Public Sub FileExtentsOutlineAndLabel()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim FilNam As String = IO.Path.Combine(NewFolder(), "scan.las")
        Using LidWrt As New LidarWriter
            LidWrt.SetPoint(100, 200, 10) : LidWrt.SetClass(2) : LidWrt.AddPoint()
            LidWrt.SetPoint(150, 230, 25) : LidWrt.SetClass(2) : LidWrt.AddPoint()
            LidWrt.SetPoint(120, 260, 12) : LidWrt.SetClass(2) : LidWrt.AddPoint()
            Assert.True(LidWrt.SaveAs(FilNam))
        End Using
        FormDriver.AnswerNextFileDialog(FilNam)
        GenCmdUtils.FileExtents()
        Dim Pl As Polyline = Assert.Single(ModelEntities(Of Polyline)(Doc.Database))
        Assert.True(Pl.Closed)
        Dim Xs As Double() = Enumerable.Range(0, 4).Select(Function(I) Pl.GetPoint2dAt(I).X).ToArray()
        Dim Ys As Double() = Enumerable.Range(0, 4).Select(Function(I) Pl.GetPoint2dAt(I).Y).ToArray()
        Assert.Equal(100.0, Xs.Min(), 2) : Assert.Equal(150.0, Xs.Max(), 2)
        Assert.Equal(200.0, Ys.Min(), 2) : Assert.Equal(260.0, Ys.Max(), 2)
        Assert.Equal(25.0, Pl.Elevation, 2)
        Assert.Equal(-15.0, Pl.Thickness, 2)
        Dim Txt As String = String.Join("|", ModelEntities(Of MText)(Doc.Database).Select(Function(M) M.Contents))
        Assert.Contains("scan", Txt)
        Assert.Contains("(3) Points", Txt)
    End Sub

End Class
