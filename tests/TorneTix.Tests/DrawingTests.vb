Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.StandIn
Imports TorneTix
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>The Drawing utilities area: one test a job (what the command calls, behind the licence check), then the rules they rest on.</summary>
Public Class DrawingTests

    Private Shared Function AddEnt(ByVal Doc As Document, ByVal Ent As Entity) As ObjectId
        Return CurvesTests.AddEnt(Doc, Ent)
    End Function

    Private Shared Function Poly(ByVal Doc As Document, ByVal Closed As Boolean, ParamArray XY As Double()) As ObjectId
        Return FiguresTests.AddPoly(Doc, Closed, XY)
    End Function

    Private Shared Function Model(Of T As Entity)(ByVal Doc As Document) As List(Of T)
        Return FiguresTests.AllOf(Of T)(Doc)
    End Function

    Private Shared Function H(ByVal Oid As ObjectId) As String
        Return Oid.Handle.ToString()
    End Function

    Private Shared Function R(ByVal P As Point3d) As String
        Return String.Format("{0:0.###},{1:0.###}", P.X, P.Y)
    End Function

    Private Shared Function R(ByVal P As Point2d) As String
        Return String.Format("{0:0.###},{1:0.###}", P.X, P.Y)
    End Function

    ' DrwFitLin: the vertices of a polyline on y = 2x + 1 and a line on it give one best-fit line from x 0 to x 4 on that line.
    <Fact>
    Public Sub BestFitLineThroughVertices()
        Dim Doc As Document = TestHost.NewDrawing("ALL")
        Poly(Doc, False, 0, 1, 1, 3, 2, 5)
        AddEnt(Doc, New Line(New Point3d(3, 7, 0), New Point3d(4, 9, 0)))
        DrwCmdUtils.BestFitLine()
        Dim Lst As List(Of Polyline) = Model(Of Polyline)(Doc)
        Assert.Equal(2, Lst.Count)
        Dim Fit As Polyline = Lst(1)
        Assert.Equal(2, Fit.NumberOfVertices)
        For I As Integer = 0 To 1
            Dim P As Point2d = Fit.GetPoint2dAt(I)
            Assert.Equal(2 * P.X + 1, P.Y, 6)
        Next
        Assert.Equal(4.0, Math.Abs(Fit.GetPoint2dAt(1).X - Fit.GetPoint2dAt(0).X), 6)
    End Sub

    ' DrwBufZon: a point at 5,5 buffered by 2 becomes one outline round it (back to its start) of area 4 pi; the point stays.
    <Fact>
    Public Sub BufferZoneAroundPoint()
        Dim Doc As Document = TestHost.NewDrawing("ALL", "2")
        AddEnt(Doc, New DBPoint(New Point3d(5, 5, 0)))
        DrwCmdUtils.BufferZone()
        Dim Lst As List(Of Polyline) = Model(Of Polyline)(Doc)
        Assert.Single(Lst)
        Assert.True(Lst(0).StartPoint.IsEqualTo(Lst(0).EndPoint))
        Assert.Equal(4 * Math.PI, Lst(0).Area, 6)
        Assert.Equal(3.0, Lst(0).GeometricExtents.MinPoint.X, 6)
        Assert.Single(Model(Of DBPoint)(Doc))
    End Sub

    ' DrwPlnMid Sampling: polylines along y = 0 and y = 10 (one drawn the other way), 4 divisions: the midway polyline on y = 5.
    <Fact>
    Public Sub PolylineMidwaySampling()
        Dim Doc As Document = TestHost.NewDrawing("ALL", "Sampling", "4")
        Poly(Doc, False, 0, 0, 20, 0)
        Poly(Doc, False, 20, 10, 0, 10)
        DrwCmdUtils.PolylineMidway()
        Dim Mid As Polyline = Model(Of Polyline)(Doc)(2)
        Assert.Equal({"0,5", "5,5", "10,5", "15,5", "20,5"}, Enumerable.Range(0, Mid.NumberOfVertices).Select(Function(I) R(Mid.GetPoint2dAt(I))).ToArray())
    End Sub

    ' DrwPlnMid Triangulation: the same two polylines give a midway line made of points on y = 5.
    <Fact>
    Public Sub PolylineMidwayTriangulation()
        Dim Doc As Document = TestHost.NewDrawing("ALL", "Triangulation")
        Poly(Doc, False, 0, 0, 10, 0, 20, 0)
        Poly(Doc, False, 0, 10, 10, 10, 20, 10)
        DrwCmdUtils.PolylineMidway()
        Dim Lst As List(Of Polyline) = Model(Of Polyline)(Doc)
        Assert.True(Lst.Count > 2)
        For Each Mid As Polyline In Lst.Skip(2)
            For I As Integer = 0 To Mid.NumberOfVertices - 1
                Assert.Equal(5.0, Mid.GetPoint2dAt(I).Y, 6)
            Next
        Next
    End Sub

    ' DrwPlnMid with one polyline selected: the user is told and nothing is drawn.
    <Fact>
    Public Sub PolylineMidwayNeedsTwo()
        Dim Doc As Document = TestHost.NewDrawing("ALL")
        Poly(Doc, False, 0, 0, 20, 0)
        DrwCmdUtils.PolylineMidway()
        Assert.Single(Model(Of Polyline)(Doc))
        Assert.Contains("Incorrect Number Selected!", FiguresTests.Out())
    End Sub

    ' DrwThiPol: two survey points at 5,10 and 15,10 inside the square 0..20: the cell border is the line x = 10.
    <Fact>
    Public Sub ThiessenPolygonsSplitBoundary()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Bnd As ObjectId = Poly(Doc, True, 0, 0, 20, 0, 20, 20, 0, 20)
        FiguresTests.AddCogo(5, 10, 0, "A")
        FiguresTests.AddCogo(15, 10, 0, "B")
        FiguresTests.AddCogo(10, 30, 0, "C")
        HostIO.Feed(H(Bnd), "All")
        DrwCmdUtils.ThiessenPolygons()
        Dim Lns As List(Of Line) = Model(Of Line)(Doc)
        Assert.Contains(Lns, Function(L) Math.Abs(L.StartPoint.X - 10) < 0.000001 AndAlso Math.Abs(L.EndPoint.X - 10) < 0.000001)
    End Sub

    ' DrwThiPol with Polygons and Report on: five points (3,4) (9,1) (17,3) (15,8) (7,8) in the 20 x 10 boundary (three acute
    ' triangles, their circumcentres inside) give five cells, traced from the cell lines and the boundary. The cells are the
    ' boundary cut by the half-planes nearer each point: 2255/48, 30725/924, 35201/880, 126059/3080, 2175/56 (together 200).
    ' The report lists them under the headers, the Point column as wide as its header (5 + 2).
    <Fact>
    Public Sub ThiessenPolygonsTraceOneCellAPoint()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Bnd As ObjectId = Poly(Doc, True, 0, 0, 20, 0, 20, 10, 0, 10)
        Dim XY As Double() = {3, 4, 9, 1, 17, 3, 15, 8, 7, 8}
        For I As Integer = 0 To XY.Length - 1 Step 2
            FiguresTests.AddCogo(XY(I), XY(I + 1), 0, "P")
        Next
        HostIO.Feed("Polygons", "Report", H(Bnd), "All", "List")
        Try
            DrwCmdUtils.ThiessenPolygons()
        Finally
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "DrwThePol", "DrwPol", "No")
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "DrwThePol", "GenRep", "No")
        End Try
        Dim Cells As List(Of Polyline) = Model(Of Polyline)(Doc).Where(Function(P) P.ObjectId <> Bnd).ToList()
        Dim Areas As Double() = {2255 / 48, 30725 / 924, 35201 / 880, 126059 / 3080, 2175 / 56}
        Assert.Equal(5, Cells.Count)
        For I As Integer = 0 To 4
            Dim Own As Point3d = New Point3d(XY(2 * I), XY(2 * I + 1), 0)
            Dim Cell As Polyline = Cells.Single(Function(P) SupExtEntity.GetExtended(P, "DSMW_XDATA")("Location") = SupExtPoint3d.ToStringXYZ(Own, "0.00"))
            Assert.Equal(Areas(I), Cell.Area, 6)
        Next
        Assert.Contains("1      46.9791666666667  23.4895833333333  P", TestHost.Output.ToString())
    End Sub

    ' DrwPrkGeo: an aisle edge 0,0 -> 26,0, stalls 90 degrees, 2.6 wide, 5.5 deep on the left: 11 stall lines and a back line on y = 5.5.
    <Fact>
    Public Sub ParkingRowAlongEdge()
        Dim Side As String = CStr(DotNetSupp.GenRegistry.RegGetValue("C3DTools", "DrwPrkGeo", "PrkSid", "Left"))
        Dim Lines As New List(Of String) From {"Angle", "90", "Width", "2.6", "Depth", "5.5"}
        If Side <> "Left" Then Lines.Add("Side")
        Lines.AddRange({"0,0", "26,0"})
        Dim Doc As Document = TestHost.NewDrawing(Lines.ToArray())
        DrwParkMod.Parking()
        Dim Lns As List(Of Line) = Model(Of Line)(Doc)
        Assert.Equal(12, Lns.Count)
        Assert.Equal(11, Lns.Where(Function(L) Math.Abs(L.StartPoint.X - L.EndPoint.X) < 0.000001 AndAlso Math.Abs(L.EndPoint.Y - 5.5) < 0.000001).Count())
        Assert.Equal("0,5.5 26,5.5", R(Lns.Last().StartPoint) & " " & R(Lns.Last().EndPoint))
        Assert.Contains("10 Stalls Drawn", FiguresTests.Out())
    End Sub

    ' DrwPrkGeo: an edge shorter than one stall draws nothing and says so.
    <Fact>
    Public Sub ParkingEdgeTooShort()
        Dim Doc As Document = TestHost.NewDrawing("Width", "2.6", "0,0", "1,0")
        DrwParkMod.Parking()
        Assert.Empty(Model(Of Line)(Doc))
        Assert.Contains("Edge too short for one stall!", FiguresTests.Out())
    End Sub

    ' DrwMapGrd: window 0,0 - 250,150, lines every 100 without labels: a frame and grid lines x = 0, 100, 200 and y = 0, 100 on MAPGRID.
    <Fact>
    Public Sub MapGridLines()
        Dim Doc As Document = TestHost.NewDrawing("0,0", "250,150")
        FormDriver.OnNextDialog(Sub(F)
                                    Dim Frm As DrwMapGrid = CType(F, DrwMapGrid)
                                    Frm.SelWin.PerformClick()
                                    Frm.GrdInt.Value = 100
                                    Frm.GrdTyp.Text = "Lines"
                                    Frm.LabGrd.Checked = False
                                    Frm.LayNam.Text = "MAPGRID"
                                    Frm.Accept.PerformClick()
                                End Sub)
        AcApp.ShowModalDialog(New DrwMapGrid())
        Dim Lns As List(Of Line) = Model(Of Line)(Doc)
        Assert.Equal({"0,0 0,150", "100,0 100,150", "200,0 200,150", "0,0 250,0", "0,100 250,100"}, Lns.Select(Function(L) R(L.StartPoint) & " " & R(L.EndPoint)).ToArray())
        Assert.All(Lns, Sub(L) Assert.Equal("MAPGRID", L.Layer))
        Assert.Equal(250.0 * 150.0, Model(Of Polyline)(Doc).Single().Area, 6)
    End Sub

    ' DrwMapGrd: Accept before a window is picked only warns; nothing is drawn.
    <Fact>
    Public Sub MapGridNeedsWindow()
        Dim Doc As Document = TestHost.NewDrawing()
        FormDriver.OnNextDialog(Sub(F)
                                    FormDriver.AnswerNextMessageBox(DialogResult.OK)
                                    CType(F, DrwMapGrid).Accept.PerformClick()
                                    F.Close()
                                End Sub)
        AcApp.ShowModalDialog(New DrwMapGrid())
        Assert.Empty(Model(Of Entity)(Doc))
    End Sub

    ' DrwSlpLin: top 0,10 -> 10,10, bottom 0,0 -> 10,0, every 2 with short ratio 0.5: six lines, long ones 10, short ones 5.
    <Fact>
    Public Sub SlopeLinesBetweenTopAndBottom()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Top As ObjectId = AddEnt(Doc, New Line(New Point3d(0, 10, 0), New Point3d(10, 10, 0)))
        Dim Bot As ObjectId = AddEnt(Doc, New Line(New Point3d(0, 0, 0), New Point3d(10, 0, 0)))
        HostIO.Feed(H(Top), H(Bot))
        FormDriver.OnNextDialog(Sub(F)
                                    Dim Frm As DrwSlopeLines = CType(F, DrwSlopeLines)
                                    Frm.SelTop.PerformClick()
                                    Frm.SelBot.PerformClick()
                                    Frm.SlpInt.Value = 2
                                    Frm.ShoRat.Value = 0.5D
                                    Frm.LayNam.Text = "SLOPE"
                                    Frm.Accept.PerformClick()
                                End Sub)
        AcApp.ShowModalDialog(New DrwSlopeLines())
        Dim Lns As List(Of Line) = Model(Of Line)(Doc).Skip(2).ToList()
        Assert.Equal({10.0, 5.0, 10.0, 5.0, 10.0, 5.0}, Lns.Select(Function(L) Math.Round(L.Length, 6)).ToArray())
        Assert.Equal({0.0, 2.0, 4.0, 6.0, 8.0, 10.0}, Lns.Select(Function(L) Math.Round(L.StartPoint.X, 6)).ToArray())
    End Sub

    ''' <summary>The texts inside the block a block reference shows.</summary>
    Private Shared Function BlockTexts(ByVal Doc As Document, ByVal Ref As BlockReference) As List(Of DBText)
        Dim Lst As New List(Of DBText)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Btr As BlockTableRecord = CType(T.GetObject(Ref.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
            For Each Oid As ObjectId In Btr
                Dim Txt As DBText = TryCast(T.GetObject(Oid, OpenMode.ForRead), DBText)
                If Txt IsNot Nothing Then Lst.Add(Txt)
            Next
            T.Commit()
        End Using
        Return Lst
    End Function

    ''' <summary>DrwTxtAlo on the line 0,0 -> 100,0 from 10,0 with the given string (height 2, spacing 0.05, offset 0.5, above).</summary>
    Private Shared Function TextAlong(ByVal Doc As Document, ByVal Str As String) As BlockReference
        Dim Lin As ObjectId = AddEnt(Doc, New Line(New Point3d(0, 0, 0), New Point3d(100, 0, 0)))
        HostIO.Feed(H(Lin) & " 50,0", "10,0")
        FormDriver.OnNextDialog(Sub(F)
                                    Dim Frm As DrwTxtAlongForm = CType(F, DrwTxtAlongForm)
                                    Frm.TxtStr.Text = Str
                                    Frm.TxtHgt.Value = 2
                                    Frm.SpcFac.Value = 0.05D
                                    Frm.VerOfs.Value = 0.5D
                                    Frm.LinPos.SelectedIndex = 0
                                    Frm.TxtRev.Checked = False
                                    Frm.Accept.PerformClick()
                                End Sub)
        DrwTxtAlong.ObjectText()
        Return Model(Of BlockReference)(Doc).Single()
    End Function

    ' DrwTxtAlo: "AB C" along the line from 10,0: a block at 10,0 tagged TAO with the characters A, B, C, each 1.6 wide plus 0.05.
    <Fact>
    Public Sub TextAlongObject()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Ref As BlockReference = TextAlong(Doc, "AB C")
        Assert.Equal("10,0", R(Ref.Position))
        Dim Xd As TypedValue() = Ref.GetXDataForApplication("DSCT_UPDATE").AsArray()
        Assert.Equal("TAO", CStr(Xd(1).Value))
        Assert.Equal("AB C", CStr(Xd(2).Value))
        Dim Txs As List(Of DBText) = BlockTexts(Doc, Ref)
        Assert.Equal({"A", "B", "C"}, Txs.Select(Function(T) T.TextString).ToArray())
        ' Block coordinates: A starts at 0, B at 1.65, C after the space at 4.95; all 0.5 above the line.
        Assert.Equal({"0,0.5", "1.65,0.5", "4.95,0.5"}, Txs.Select(Function(T) R(T.Position)).ToArray())
    End Sub

    ' TAO update: the block's stored string changed to "XYZW" and ObjectUpdate run: the block is rebuilt with four characters.
    <Fact>
    Public Sub TextAlongUpdate()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Ref As BlockReference = TextAlong(Doc, "AB")
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Blk As BlockReference = CType(T.GetObject(Ref.ObjectId, OpenMode.ForWrite), BlockReference)
            Dim Xd As TypedValue() = Blk.GetXDataForApplication("DSCT_UPDATE").AsArray()
            Xd(2) = New TypedValue(Xd(2).TypeCode, "XYZW")
            Blk.XData = New ResultBuffer(Xd)
            T.Commit()
        End Using
        AppCommand.ObjectUpdate(New List(Of ObjectId) From {Ref.ObjectId})
        Assert.Equal({"X", "Y", "Z", "W"}, BlockTexts(Doc, Ref).Select(Function(T) T.TextString).ToArray())
    End Sub

    ' ObjOrdLay: an order "O1" with layers A and B checked, then reversed to B, A: applying it puts B's line over A's, and the order is kept in the drawing.
    <Fact>
    Public Sub OrderByLayer()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Ids As New List(Of ObjectId)
        For Each Lay As String In {"A", "B"}
            Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
                SupExtDatabase.LayerAdd(Doc.Database, Lay, -1)
                T.Commit()
            End Using
        Next
        Dim LinA As New Line(New Point3d(0, 0, 0), New Point3d(1, 0, 0)) With {.Layer = "A"}
        Dim LinB As New Line(New Point3d(0, 0, 0), New Point3d(1, 1, 0)) With {.Layer = "B"}
        Dim IdA As ObjectId = AddEnt(Doc, LinA), IdB As ObjectId = AddEnt(Doc, LinB)
        FormDriver.OnNextDialog(Sub(F)
                                    Dim Frm As DisOrdByLayer = CType(F, DisOrdByLayer)
                                    Frm.AddNam.Text = "O1"
                                    Frm.OrdAdd.PerformClick()
                                    Frm.OrdLst.SelectedIndex = 0
                                    Frm.LayLst.SetItemChecked(Frm.LayLst.Items.IndexOf("A"), True)
                                    Frm.LayLst.SetItemChecked(Frm.LayLst.Items.IndexOf("B"), True)
                                    Frm.LayRev.PerformClick()
                                    Frm.OrdSav.PerformClick()
                                    Frm.Accept.PerformClick()
                                End Sub)
        AcApp.ShowModalDialog(New DisOrdByLayer())
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Ms As BlockTableRecord = CType(T.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database), OpenMode.ForRead), BlockTableRecord)
            Dim Dot As DrawOrderTable = CType(T.GetObject(Ms.DrawOrderTableId, OpenMode.ForRead), DrawOrderTable)
            Dim Ord As List(Of ObjectId) = Dot.GetFullDrawOrder(0).Cast(Of ObjectId)().ToList()
            ' The last drawn is on top: B first checked is topmost.
            Assert.True(Ord.IndexOf(IdB) > Ord.IndexOf(IdA))
            T.Commit()
        End Using
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Buf As ResultBuffer = SupExtDatabase.XRecordGet(Doc.Database, "DSDOBYLAYER", "O1")
            Assert.Equal({"B", "A"}, Buf.AsArray().Select(Function(V) CStr(V.Value)).Take(2).ToArray())
            T.Commit()
        End Using
    End Sub

    ' ObjOrdLay Convert, then Cancel: the old record DSDOBYLAY10 (300 O1, 301 A, 301 B, 302), which the convert removes, leaves
    ' the order O1 = A, B stored under DSDOBYLAYER.
    <Fact>
    Public Sub OrderByLayerConvertKeptOnCancel()
        Dim Doc As Document = TestHost.NewDrawing()
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Nod As DBDictionary = CType(T.GetObject(Doc.Database.NamedObjectsDictionaryId, OpenMode.ForWrite), DBDictionary)
            Dim Old As New Xrecord() With {.Data = New ResultBuffer(New TypedValue(300, "O1"), New TypedValue(301, "A"), New TypedValue(301, "B"), New TypedValue(302, ""))}
            Nod.SetAt("DSDOBYLAY10", Old) : T.AddNewlyCreatedDBObject(Old, True)
            T.Commit()
        End Using
        FormDriver.OnNextDialog(Sub(F)
                                    Dim Frm As DisOrdByLayer = CType(F, DisOrdByLayer)
                                    Frm.CnvOld.PerformClick()
                                    Frm.Cancel.PerformClick()
                                End Sub)
        AcApp.ShowModalDialog(New DisOrdByLayer())
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Buf As ResultBuffer = SupExtDatabase.XRecordGet(Doc.Database, "DSDOBYLAYER", "O1")
            Assert.NotNull(Buf)
            Assert.Equal({"A", "B"}, Buf.AsArray().Select(Function(V) CStr(V.Value)).ToArray())
            T.Commit()
        End Using
    End Sub

End Class
