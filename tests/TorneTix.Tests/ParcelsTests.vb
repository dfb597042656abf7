Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.StandIn
Imports TorneTix
Imports CivDbs = Autodesk.Civil.DatabaseServices

''' <summary>Parcels: one test a job (what the command calls, behind the licence check), then the rules they rest on.</summary>
Public Class ParcelsTests

    ''' <summary>Appends a lightweight polyline through the X,Y pairs to model space.</summary>
    Friend Shared Function AddPoly(ByVal Doc As Document, ByVal Closed As Boolean, ParamArray XY As Double()) As ObjectId
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Spc As BlockTableRecord = CType(T.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database), OpenMode.ForWrite), BlockTableRecord)
            Dim Pln As New Polyline()
            For I As Integer = 0 To XY.Length - 1 Step 2
                Pln.AddVertexAt(I \ 2, New Point2d(XY(I), XY(I + 1)), 0, 0, 0)
            Next
            Pln.Closed = Closed
            Dim Oid As ObjectId = Spc.AppendEntity(Pln)
            T.AddNewlyCreatedDBObject(Pln, True)
            T.Commit()
            Return Oid
        End Using
    End Function

    ''' <summary>Appends any entity to model space.</summary>
    Friend Shared Function AddEnt(ByVal Doc As Document, ByVal Ent As Entity) As ObjectId
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Spc As BlockTableRecord = CType(T.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database), OpenMode.ForWrite), BlockTableRecord)
            Dim Oid As ObjectId = Spc.AppendEntity(Ent)
            T.AddNewlyCreatedDBObject(Ent, True)
            T.Commit()
            Return Oid
        End Using
    End Function

    ''' <summary>A parcel "Site|Name" made by the program from a closed polyline through the X,Y pairs.</summary>
    Friend Shared Function AddParcel(ByVal Doc As Document, ByVal SitPar As String, ParamArray XY As Double()) As ObjectId
        Dim Pid As ObjectId = AddPoly(Doc, True, XY)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Oid As ObjectId = Parcels.AddPolyline(SitPar, Pid)
            T.Commit()
            Return Oid
        End Using
    End Function

    ''' <summary>Every live parcel of the drawing as "Site|Name" → area.</summary>
    Friend Shared Function ParcelAreas(ByVal Doc As Document) As SortedDictionary(Of String, Double)
        Dim Res As New SortedDictionary(Of String, Double)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            For Each Sid As ObjectId In CivilApplication.ActiveDocument.GetSiteIds()
                Dim Sit As CivDbs.Site = CType(T.GetObject(Sid, OpenMode.ForRead), CivDbs.Site)
                For Each Pid As ObjectId In Sit.GetParcelIds()
                    Dim Par As CivDbs.Parcel = CType(T.GetObject(Pid, OpenMode.ForRead), CivDbs.Parcel)
                    If Not Par.IsErased Then Res(Sit.Name & "|" & Par.Name) = Math.Round(Par.Area, 6)
                Next
            Next
            T.Commit()
        End Using
        Return Res
    End Function

    ''' <summary>The live entities of model space of one type.</summary>
    Friend Shared Function Ents(Of T As Entity)(ByVal Doc As Document) As List(Of T)
        Dim Lst As New List(Of T)
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Spc As BlockTableRecord = CType(Tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database), OpenMode.ForRead), BlockTableRecord)
            For Each Oid As ObjectId In Spc
                Dim E As T = TryCast(Tr.GetObject(Oid, OpenMode.ForRead), T)
                If E IsNot Nothing AndAlso Not E.IsErased Then Lst.Add(E)
            Next
            Tr.Commit()
        End Using
        Return Lst
    End Function

    Friend Shared Function H(ByVal Oid As ObjectId) As String
        Return Oid.Handle.ToString()
    End Function

    ' ParCnvObj: a closed 10 x 10 polyline with the text "LOT7" inside becomes parcel Common|LOT7 of area 100; the polyline and text go.
    <Fact>
    Public Sub ConvertPolylineToParcel()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Pid As ObjectId = AddPoly(Doc, True, 0, 0, 10, 0, 10, 10, 0, 10)
        Dim Tid As ObjectId = AddEnt(Doc, New DBText() With {.TextString = "LOT7", .Position = New Point3d(5, 5, 0), .Height = 1})
        HostIO.Feed(H(Pid) & " " & H(Tid))
        ParCmdUtils.Convert()
        Assert.Equal(New Dictionary(Of String, Double) From {{"Common|LOT7", 100.0}}, ParcelAreas(Doc).ToDictionary(Function(K) K.Key, Function(K) K.Value))
        Assert.Empty(Ents(Of Polyline)(Doc))
        Assert.Empty(Ents(Of DBText)(Doc))
    End Sub

    ' ParCnvObj on an open polyline 0,0 -> 10,0 -> 10,10 in a drawing with no parcels: it forms no parcel, so it stays, turned
    ' red (color 1), and is listed as failed.
    <Fact>
    Public Sub ConvertOpenPolylineFails()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Pid As ObjectId = AddPoly(Doc, False, 0, 0, 10, 0, 10, 10)
        HostIO.Feed(H(Pid))
        ParCmdUtils.Convert()
        Assert.Empty(ParcelAreas(Doc))
        Assert.Equal(1, Ents(Of Polyline)(Doc).Single().ColorIndex)
        Assert.Contains("Failed To Produce Parcel !!!", TestHost.Output.ToString())
    End Sub

    ' A one-part name "Lot9" is site and parcel at once (AddPolyline makes parcel Lot9 in site Lot9): the lookups by that name
    ' find the 10 x 10 parcel, area 100, instead of failing on the missing second part.
    <Fact>
    Public Sub LookupByOnePartName()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim P1 As ObjectId = AddParcel(Doc, "Lot9", 0, 0, 10, 0, 10, 10, 0, 10)
        Assert.Equal({"Lot9|Lot9"}, ParcelAreas(Doc).Keys.ToArray())
        Assert.Equal(P1, Parcels.GetObjectId("Lot9"))
        Assert.Equal(100.0, Math.Round(Parcels.GetData("Lot9").AreVal, 6))
    End Sub

    ' ParRenMul: parcels "Lot 1" and "Lot 2", find "Lot", replace with "Unit".
    <Fact>
    Public Sub RenameParcels()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim P1 As ObjectId = AddParcel(Doc, "S1|Lot 1", 0, 0, 10, 0, 10, 10, 0, 10)
        Dim P2 As ObjectId = AddParcel(Doc, "S1|Lot 2", 10, 0, 20, 0, 20, 10, 10, 10)
        HostIO.Feed(H(P1) & " " & H(P2), "Lot", "Unit")
        ParCmdUtils.RenameMulti()
        Assert.Equal({"S1|Unit 1", "S1|Unit 2"}, ParcelAreas(Doc).Keys.ToArray())
        ' Enter at the find prompt (empty find text) leaves parcel "Lot 1" as it is, without an error; "Unit" is never asked for.
        Doc = TestHost.NewDrawing()
        P1 = AddParcel(Doc, "S1|Lot 1", 0, 0, 10, 0, 10, 10, 0, 10)
        HostIO.Feed(H(P1), "", "Unit")
        ParCmdUtils.RenameMulti()
        Assert.Equal({"S1|Lot 1"}, ParcelAreas(Doc).Keys.ToArray())
    End Sub

    ' ParSelMul: of parcels of area 100 and 400, Area between 50 and 150 selects one.
    <Fact>
    Public Sub SelectParcelsByArea()
        Dim Doc As Document = TestHost.NewDrawing()
        AddParcel(Doc, "S1|A", 0, 0, 10, 0, 10, 10, 0, 10)
        AddParcel(Doc, "S1|B", 20, 0, 40, 0, 40, 20, 20, 20)
        HostIO.Feed("Area", "50", "150")
        ParCmdUtils.SelectMulti()
        Assert.Contains("Total of (1) Parcels Selected", TestHost.Output.ToString())
    End Sub

    ' ParDelMul: both parcels selected are erased and counted.
    <Fact>
    Public Sub DeleteParcels()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim P1 As ObjectId = AddParcel(Doc, "S1|A", 0, 0, 10, 0, 10, 10, 0, 10)
        Dim P2 As ObjectId = AddParcel(Doc, "S1|B", 20, 0, 40, 0, 40, 20, 20, 20)
        AddParcel(Doc, "S1|C", 50, 0, 60, 0, 60, 10, 50, 10)
        HostIO.Feed(H(P1) & " " & H(P2))
        ParCmdUtils.DeleteMulti()
        Assert.Contains("Total of (2) Parcels Deleted", TestHost.Output.ToString())
        Assert.Equal({"S1|C"}, ParcelAreas(Doc).Keys.ToArray())
    End Sub

    ' ParDrwPol: a 10 x 10 parcel with offset 0 is drawn as a closed polyline of area 100.
    <Fact>
    Public Sub DrawParcelPolyline()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim P1 As ObjectId = AddParcel(Doc, "S1|A", 0, 0, 10, 0, 10, 10, 0, 10)
        Dim Before As Integer = Ents(Of Polyline)(Doc).Count
        HostIO.Feed(H(P1), "0")
        ParCmdUtils.DrawPolylines()
        Dim Plns As List(Of Polyline) = Ents(Of Polyline)(Doc)
        Assert.Equal(Before + 1, Plns.Count)
        Assert.Equal(4, Plns.Last().NumberOfVertices)
        Assert.True(Plns.Last().Closed)
        Assert.Equal(100.0, Math.Round(Plns.Last().Area, 6))
    End Sub

    ' ParSitRep: site S1 with parcels A (100) and B (400), listed on the command line.
    <Fact>
    Public Sub SiteReportList()
        Dim Doc As Document = TestHost.NewDrawing()
        AddParcel(Doc, "S1|A", 0, 0, 10, 0, 10, 10, 0, 10)
        AddParcel(Doc, "S1|B", 20, 0, 40, 0, 40, 20, 20, 20)
        HostIO.Feed("List")
        ParCmdUtils.SiteReport()
        Dim Out As String = TestHost.Output.ToString()
        Assert.Contains("Site Area Report", Out)
        Assert.Matches("S1", Out)
        Assert.Matches("A\s+100", Out)
        Assert.Matches("B\s+400", Out)
    End Sub

    ' ParBrkAll: two crossing lines break into four pieces; a single line, which meets nothing, stays whole; a line drawn
    ' twice over the same ends (once reversed) keeps one copy, and only that one is counted.
    <Fact>
    Public Sub BreakAllAtCrossings()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim L1 As ObjectId = AddEnt(Doc, New Line(New Point3d(0, 5, 0), New Point3d(10, 5, 0)))
        Dim L2 As ObjectId = AddEnt(Doc, New Line(New Point3d(5, 0, 0), New Point3d(5, 10, 0)))
        HostIO.Feed(H(L1) & " " & H(L2))
        ParCmdUtils.BreakAll()
        Assert.Contains("Total of (4) Objects Remain", TestHost.Output.ToString())
        Assert.Equal(4, Ents(Of Line)(Doc).Count)
        Doc = TestHost.NewDrawing()
        HostIO.Feed(H(AddEnt(Doc, New Line(New Point3d(0, 5, 0), New Point3d(10, 5, 0)))))
        ParCmdUtils.BreakAll()
        Assert.Contains("Total of (1) Objects Remain", TestHost.Output.ToString())
        Assert.Equal(1, Ents(Of Line)(Doc).Count)
        Doc = TestHost.NewDrawing()
        HostIO.Feed(H(AddEnt(Doc, New Line(New Point3d(0, 5, 0), New Point3d(10, 5, 0)))) & " " & H(AddEnt(Doc, New Line(New Point3d(10, 5, 0), New Point3d(0, 5, 0)))))
        ParCmdUtils.BreakAll()
        Assert.Contains("Total of (1) Objects Remain", TestHost.Output.ToString())
        Assert.Equal(1, Ents(Of Line)(Doc).Count)
    End Sub

    ' ParDedInp: from 0,0 bearing N90E 100 then N0E 100, End: two lines drawn, closure reported, script written.
    <Fact>
    Public Sub DeedEntryDrawsCalls()
        Dim Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "pardeed")
        IO.Directory.CreateDirectory(Dir)
        Dim Doc As Document = TestHost.NewDrawing("LOT9", "0,0", "190", "100", "100", "100", "End")
        Application.SetSystemVariable("DWGPREFIX", Dir & IO.Path.DirectorySeparatorChar)
        ParCmdUtils.DeedEntry()
        Dim Lins As List(Of Line) = Ents(Of Line)(Doc)
        Assert.Equal(2, Lins.Count)
        Assert.True(Lins(1).EndPoint.IsEqualTo(New Point3d(100, 100, 0), New Tolerance(0.000001, 0.000001)), Lins(1).EndPoint.ToString())
        Assert.Contains("CloDis: 141.4214", TestHost.Output.ToString())
        Dim Scr As String() = IO.File.ReadAllLines(IO.Path.Combine(Dir, "LOT9.scr"))
        Assert.Equal({"ParDedInp", "LOT9", "0,0", "190", "100", "100", "100", "E"}, Scr.Take(8).ToArray())
    End Sub

    ' ParDedInp Undo: from 1000,1000 N45E 100, S45E 100, S60W 50, Undo, End: the third line erased, total 200.
    <Fact>
    Public Sub DeedEntryUndoRemovesSegment()
        Dim Doc As Document = TestHost.NewDrawing("LOT8", "1000,1000", "145", "100", "245", "100", "360", "50", "Undo", "End")
        Application.SetSystemVariable("DWGPREFIX", IO.Path.GetTempPath())
        ParCmdUtils.DeedEntry()
        Assert.Equal(2, Ents(Of Line)(Doc).Count)
        Assert.Contains("TotDis: 200.0000", TestHost.Output.ToString())
    End Sub

    ' ParDedInp right curve: from 0,0 N 30, E 40, curve right L 15.708 R 10 (90 degrees, centre 40,20) ends at 50,20; S 20 to 50,0; closure 50 due west.
    <Fact>
    Public Sub DeedEntryRightCurveContinuesFromArcEnd()
        Dim Doc As Document = TestHost.NewDrawing("LOT7", "0,0", "100", "30", "190", "40", "Curve", "Right", "LR", "15.708", "10", "200", "20", "End")
        Application.SetSystemVariable("DWGPREFIX", IO.Path.GetTempPath())
        ParCmdUtils.DeedEntry()
        Dim Lin As Line = Ents(Of Line)(Doc)(2)
        Dim Tol As New Tolerance(0.001, 0.001)
        Assert.True(Lin.StartPoint.IsEqualTo(New Point3d(50, 20, 0), Tol) AndAlso Lin.EndPoint.IsEqualTo(New Point3d(50, 0, 0), Tol), Lin.StartPoint.ToString() & Lin.EndPoint.ToString())
        Assert.Contains("CloAzi: 270", TestHost.Output.ToString())
        Assert.Contains("CloDis: 50.0000", TestHost.Output.ToString())
    End Sub

    ' ParDedInp curve by delta and tangent: from 0,0 N 30, curve right DT delta 90 tangent 10: R = T / tan(45) = 10, centre 10,30,
    ' L = 10 pi/2 = 15.7080, ends at 10,40; total 30 + 15.7080 = 45.7080.
    <Fact>
    Public Sub DeedEntryCurveByDeltaTangent()
        Dim Doc As Document = TestHost.NewDrawing("LOT5", "0,0", "100", "30", "Curve", "Right", "DT", "90", "10", "End")
        Application.SetSystemVariable("DWGPREFIX", IO.Path.GetTempPath())
        ParCmdUtils.DeedEntry()
        Dim Arc As Arc = Ents(Of Arc)(Doc).Single()
        Assert.True(Arc.Center.IsEqualTo(New Point3d(10, 30, 0), New Tolerance(0.0001, 0.0001)), Arc.Center.ToString())
        Assert.Equal(10, Arc.Radius, 4)
        Assert.Contains("TotDis: 45.7080", TestHost.Output.ToString())
    End Sub

    ' ParDedInp script replay: LOT21 from 500,500 N 40, curve left DT 45.3 (45°30') tangent 25, N45°30'W 30, End: R = 25 / tan(22.75°) = 59.6182,
    ' closure 159°15'05" 110.7317; the .scr holds the delta as typed, and its lines fed back draw the same deed.
    <Fact>
    Public Sub DeedEntryScriptReplaysSameDeed()
        Dim Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "i45b" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(Dir)
        Dim Lines As String() = {"LOT21", "500,500", "100", "40", "Curve", "Left", "DT", "45.3", "25", "445.3", "30", "End"}
        For Run As Integer = 1 To 2
            Dim Doc As Document = TestHost.NewDrawing(Lines)
            Application.SetSystemVariable("DWGPREFIX", Dir & IO.Path.DirectorySeparatorChar)
            ParCmdUtils.DeedEntry()
            Assert.Equal(59.6182, Ents(Of Arc)(Doc).Single().Radius, 4)
            Assert.Contains("CloAzi: 159°15'05"" CloDis: 110.7317", TestHost.Output.ToString())
            Lines = IO.File.ReadAllLines(IO.Path.Combine(Dir, "LOT21.scr")).Skip(1).ToArray()
            Assert.Contains("45.3", Lines)
        Next
    End Sub

    ' ParDedInp deed that closes: LOT34 from 0,0 N 50, curve right DR delta 90 R 20 (centre 20,50, L = 10 pi = 31.4159, ends 20,70),
    ' E 30, S 70, W 50 back to 0,0: misclosure 0, total 50 + 31.4159 + 30 + 70 + 50 = 231.4159; the .scr is written and replays the same.
    <Fact>
    Public Sub DeedEntryClosedDeedEchoesClosure()
        Dim Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "i48b" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(Dir)
        Dim Lines As String() = {"LOT34", "0,0", "100", "50", "Curve", "Right", "DR", "90", "20", "190", "30", "200", "70", "390", "50", "End"}
        For Run As Integer = 1 To 2
            Dim Doc As Document = TestHost.NewDrawing(Lines)
            Application.SetSystemVariable("DWGPREFIX", Dir & IO.Path.DirectorySeparatorChar)
            ParCmdUtils.DeedEntry()
            Assert.True(Ents(Of Arc)(Doc).Single().Center.IsEqualTo(New Point3d(20, 50, 0), New Tolerance(0.0001, 0.0001)))
            Assert.Contains("CloDis: 0.0000", TestHost.Output.ToString())
            Assert.Contains("TotDis: 231.4159 CloRat: 1/Infinity", TestHost.Output.ToString())
            Lines = IO.File.ReadAllLines(IO.Path.Combine(Dir, "LOT34.scr")).Skip(1).ToArray()
        Next
    End Sub

    ' ParDedInp reverse curve: from 0,0 N 30, E 40, curve right L 15.7079633 R 10 (centre 40,20, ends 50,20 heading south),
    ' a second curve right then Undo, curve left L 15.7079633 R 10 (centre 60,20, ends 60,10 heading east), E 10 to 70,10:
    ' closure from 70,10 to 0,0 azimuth 270 - atan(10/70) = 261°52'12", distance sqrt(5000) = 70.7107.
    <Fact>
    Public Sub DeedEntryCurveAfterCurveTurnsFromArcEnd()
        Dim Doc As Document = TestHost.NewDrawing("LOT6", "0,0", "100", "30", "190", "40", "Curve", "Right", "LR", "15.7079633", "10",
                                                  "Curve", "Right", "LR", "15.7079633", "10", "Undo", "Curve", "Left", "LR", "15.7079633", "10", "190", "10", "End")
        Application.SetSystemVariable("DWGPREFIX", IO.Path.GetTempPath())
        ParCmdUtils.DeedEntry()
        Dim Arc As Arc = Ents(Of Arc)(Doc)(1)
        Assert.True(Arc.Center.IsEqualTo(New Point3d(60, 20, 0), New Tolerance(0.001, 0.001)), Arc.Center.ToString())
        Assert.Contains("CloAzi: 261°52'12"" CloDis: 70.7107", TestHost.Output.ToString())
    End Sub

    ''' <summary>Shows a program dialog as its command does, with the handler run once it is up.</summary>
    Private Shared Sub ShowDialog(Of T As System.Windows.Forms.Form)(ByVal Dlg As T, ByVal Handler As Action(Of T))
        FormDriver.Clear()
        FormDriver.OnNextDialog(Sub(F As System.Windows.Forms.Form) Handler(CType(F, T)))
        Application.ShowModalDialog(Dlg)
    End Sub

    ' ParSumRep: parcels A (10 x 10) and B (20 x 20) all reported on opening; exported to CSV: one row each with area and perimeter, and the sums row.
    <Fact>
    Public Sub SummaryReportExported()
        Dim Doc As Document = TestHost.NewDrawing()
        AddParcel(Doc, "S1|A", 0, 0, 10, 0, 10, 10, 0, 10)
        AddParcel(Doc, "S1|B", 20, 0, 40, 0, 40, 20, 20, 20)
        Dim Csv As String = IO.Path.Combine(IO.Path.GetTempPath(), "par_" & Guid.NewGuid().ToString("N") & ".csv")
        ShowDialog(New ParSumReport(), Sub(F As ParSumReport)
                                           FormDriver.ClearFileDialogs()
                                           FormDriver.AnswerNextFileDialog(Csv)
                                           F.TbrExp.PerformClick()
                                       End Sub)
        Dim Lns As String() = IO.File.ReadAllLines(Csv)
        IO.File.Delete(Csv)
        Assert.Equal(4, Lns.Length)
        Assert.Matches("Name.*Area.*Perimeter", Lns(0))
        Assert.Matches("A.*100.*40", Lns(1))
        Assert.Matches("B.*400.*80", Lns(2))
        Assert.Matches("500.*120", Lns(3))
    End Sub

    ' ParDetRep: the first parcel is reported on opening: its vertices with northing/easting, each side's bearing and distance,
    ' and the perimeter 40 + 25 + 47.170 = 112.170 in the footer.
    <Fact>
    Public Sub DetailReportOfParcel()
        Dim Doc As Document = TestHost.NewDrawing()
        AddParcel(Doc, "S1|A", 1000, 2000, 1040, 2000, 1040, 2025)
        ShowDialog(New ParDetReport(), Sub(F As ParDetReport) Assert.Equal("S1 | A", F.ParLst.Text))
        Dim Htm As String = IO.File.ReadAllText(IO.Path.GetTempPath() + "tempfile.htm")
        Assert.Contains("S1 | A", Htm)
        Assert.Contains("2025", Htm)
        Assert.Contains("1040", Htm)
        Assert.Contains("25.00", Htm)
        Assert.Contains("40.00", Htm)
        Assert.Matches("Perimeter:.*112\.1699", Htm)
    End Sub

    ' ParDetRep with the Easting field's header typed as "Northing" too: the report is still built, with the one Northing
    ' column (2000, 2025); the later field of that header is left out (no easting 1040) and unticked.
    <Fact>
    Public Sub DetailReportSameHeaderTwice()
        Dim Doc As Document = TestHost.NewDrawing()
        AddParcel(Doc, "S1|A", 1000, 2000, 1040, 2000, 1040, 2025)
        Dim Htm As String = "", EasChk As Boolean = True
        ShowDialog(New ParDetReport(), Sub(F As ParDetReport)
                                           Dim Eas As System.Windows.Forms.DataGridViewRow = F.FldGrd.Rows.Cast(Of System.Windows.Forms.DataGridViewRow).First(Function(R) CStr(R.Cells(0).Value) = "ParPntEas:")
                                           IO.File.Delete(IO.Path.GetTempPath() + "tempfile.htm")
                                           Eas.Cells(2).Value = "Northing"
                                           F.ParLst.SelectedIndex = -1
                                           F.ParLst.SelectedIndex = 0
                                           Htm = IO.File.ReadAllText(IO.Path.GetTempPath() + "tempfile.htm")
                                           EasChk = CBool(Eas.Cells(1).Value)
                                           Eas.Cells(2).Value = "Easting"
                                           Eas.Cells(1).Value = True
                                       End Sub)
        Assert.Contains("2025", Htm)
        Assert.DoesNotContain("1040", Htm)
        Assert.False(EasChk)
    End Sub

    ' ParDrwSet: a 100 x 100 parcel, front 10 / side 5 / rear 20, front picked from 100,0 to 0,0 and rear from 0,100 to 100,100: one closed setback outline 90 x 70.
    <Fact>
    Public Sub SetbackOutline()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim P1 As ObjectId = AddParcel(Doc, "S1|A", 0, 0, 100, 0, 100, 100, 0, 100)
        Dim Before As Integer = Ents(Of Polyline)(Doc).Count
        HostIO.Feed("Front", "10", "Side", "5", "Rear", "20", H(P1), "100,0", "0,0", "0,100", "100,100")
        ParCmdUtils.SetbackOffsets()
        Dim Plns As List(Of Polyline) = Ents(Of Polyline)(Doc)
        Assert.Equal(Before + 1, Plns.Count)
        Dim Pln As Polyline = Plns.Last()
        Assert.True(Pln.Closed)
        Assert.Equal(6300.0, Math.Round(Pln.Area, 6))
        Assert.Equal(New Extents3d(New Point3d(5, 10, 0), New Point3d(95, 80, 0)).ToString(), Pln.GeometricExtents.ToString())
    End Sub

    ' ParTagOpt: Mode switches Curve to Line; eXit ends the loop and the mode is kept for the next run.
    <Fact>
    Public Sub TagOptionsModeKept()
        TestHost.NewDrawing("Mode", "eXit")
        Dim Old As Object = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "ParTagOpt", "ActMod", "Curve")
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", "ParTagOpt", "ActMod", "Curve")
        Try
            ParCmdUtils.TagOptions()
            Assert.Equal("Line", CStr(DotNetSupp.GenRegistry.RegGetValue("C3DTools", "ParTagOpt", "ActMod", "")))
            TestHost.Output.GetStringBuilder().Clear()
            HostIO.Feed("eXit")
            ParCmdUtils.TagOptions()
            Assert.Contains("(Line Mode) Option", TestHost.Output.ToString())
        Finally
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "ParTagOpt", "ActMod", Old)
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "ParTagOpt", "PriOpt", "Set")
        End Try
    End Sub

    ' ParShpWrt then ParShpRed: parcels S1|A (100) and S2|B (400) written with the name, description, area, site and perimeter fields
    ' to a polygon shapefile (the .dbf's Area values read 100 and 400, Perim 40 and 80); read into a new drawing with the names from
    ' the "Parcel" field and the sites from the "Site" field (the file picked twice), they come back as S1|A and S2|B, same areas.
    <Fact>
    Public Sub ShapefileWriteThenRead()
        Dim Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "par_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(Dir)
        Dim Shp As String = IO.Path.Combine(Dir, "LOTS.shp")
        Dim Doc As Document = TestHost.NewDrawing()
        AddParcel(Doc, "S1|A", 0, 0, 10, 0, 10, 10, 0, 10)
        AddParcel(Doc, "S2|B", 20, 0, 40, 0, 40, 20, 20, 20)
        ShowDialog(New ParShapeWrite(), Sub(F As ParShapeWrite)
                                            FormDriver.ClearFileDialogs()
                                            FormDriver.AnswerNextFileDialog(Shp)
                                            F.ShpSel.PerformClick()
                                            F.ParAll.PerformClick()
                                            F.FldGrd.Item("FldInc", 3).Value = True
                                            F.FldGrd.Item("FldInc", 4).Value = True
                                            F.Accept.PerformClick()
                                        End Sub)
        Assert.True(IO.File.Exists(Shp))
        Using ShpFil As New ShapeFile
            ShpFil.Open(Shp)
            Assert.Equal({100.0, 400.0}, {0, 1}.Select(Function(I) Double.Parse(ShpFil.ReadData(I)("Area"), Globalization.CultureInfo.InvariantCulture)).ToArray())
            Assert.Equal({40.0, 80.0}, {0, 1}.Select(Function(I) Double.Parse(ShpFil.ReadData(I)("Perim"), Globalization.CultureInfo.InvariantCulture)).ToArray())
        End Using
        Dim Doc2 As Document = TestHost.NewDrawing()
        ShowDialog(New ParShapeRead(), Sub(F As ParShapeRead)
                                           FormDriver.ClearFileDialogs()
                                           FormDriver.AnswerNextFileDialog(Shp)
                                           FormDriver.AnswerNextFileDialog(Shp)
                                           F.ShpSel.PerformClick()
                                           F.ShpSel.PerformClick()
                                           F.NamLst.Text = "Parcel"
                                           F.SitLst.Text = "Site"
                                           F.Accept.PerformClick()
                                       End Sub)
        IO.Directory.Delete(Dir, True)
        Assert.Equal(New Dictionary(Of String, Double) From {{"S1|A", 100.0}, {"S2|B", 400.0}}, ParcelAreas(Doc2).ToDictionary(Function(K) K.Key, Function(K) K.Value))
    End Sub

    ' ParShpRed with the extra field OWNER ticked (two 10 x 10 polygons, NAME A / OWNER SMITH and B / JONES, site S1), then
    ' ParDetRep: parcel S1 | A reports its extended field Unclassified|OWNER as SMITH (each field defined once).
    <Fact>
    Public Sub ShapefileFieldInDetailReport()
        Dim Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "par_" & Guid.NewGuid().ToString("N"))
        Dim Shp As String = IO.Path.Combine(IO.Directory.CreateDirectory(Dir).FullName, "LOTS.shp")
        Using ShpFil As New ShapeFile
            ShpFil.Create(Shp, ShapeSupport.ShapeType.Polygon)
            ShpFil.AddField("NAME", "C", 10, 0)
            ShpFil.AddField("OWNER", "C", 10, 0)
            ShpFil.WritePoints(New List(Of List(Of Point3d)) From {New List(Of Point3d) From {New Point3d(0, 0, 0), New Point3d(10, 0, 0), New Point3d(10, 10, 0), New Point3d(0, 10, 0), New Point3d(0, 0, 0)}})
            ShpFil.WriteData(New Dictionary(Of String, String) From {{"NAME", "A"}, {"OWNER", "SMITH"}})
            ShpFil.WritePoints(New List(Of List(Of Point3d)) From {New List(Of Point3d) From {New Point3d(20, 0, 0), New Point3d(30, 0, 0), New Point3d(30, 10, 0), New Point3d(20, 10, 0), New Point3d(20, 0, 0)}})
            ShpFil.WriteData(New Dictionary(Of String, String) From {{"NAME", "B"}, {"OWNER", "JONES"}})
        End Using
        TestHost.NewDrawing()
        ShowDialog(New ParShapeRead(), Sub(F As ParShapeRead)
                                           FormDriver.ClearFileDialogs()
                                           FormDriver.AnswerNextFileDialog(Shp)
                                           F.ShpSel.PerformClick()
                                           F.NamLst.Text = "NAME"
                                           F.SitLst.Text = "S1"
                                           F.FldGrd(0, 0).Value = False
                                           F.Accept.PerformClick()
                                       End Sub)
        IO.Directory.Delete(Dir, True)
        ShowDialog(New ParDetReport(), Sub(F As ParDetReport) Assert.Equal("S1 | A", F.ParLst.Text))
        Assert.Matches("Unclassified\|OWNER:.*SMITH", IO.File.ReadAllText(IO.Path.GetTempPath() + "tempfile.htm"))
    End Sub

    ' ParObjDat (parcels to polylines): site S1 with parcel A (10 x 10); all parcels and every field as offered, table PARCELS on
    ' layer PARPOL: one closed polyline of area 100 on PARPOL carrying an object-data record of 8 columns (the 5 basics, then
    ' Address, Number and TaxId; the extended Site is the basic Site's column) with the site, name, area and perimeter.
    <Fact>
    Public Sub ParcelsToObjectData()
        Dim Doc As Document = TestHost.NewDrawing()
        AddParcel(Doc, "S1|A", 0, 0, 10, 0, 10, 10, 0, 10)
        ShowDialog(New ParObjData(), Sub(F As ParObjData)
                                         F.TblNam.Text = "PARCELS"
                                         F.LayLst.Text = "PARPOL"
                                         F.ParAll.PerformClick()
                                         F.Accept.PerformClick()
                                     End Sub)
        Dim Pln As Polyline = Ents(Of Polyline)(Doc).Single(Function(P) P.Layer = "PARPOL")
        Assert.True(Pln.Closed)
        Assert.Equal(100.0, Math.Round(Pln.Area, 6))
        Dim Vals As New List(Of String)
        Dim Tbl As Autodesk.Gis.Map.ObjectData.Table = Autodesk.Gis.Map.HostMapApplicationServices.Application.ActiveProject.ODTables("PARCELS")
        Using Recs As Autodesk.Gis.Map.ObjectData.Records = Tbl.GetObjectTableRecords(0, Pln.ObjectId, Autodesk.Gis.Map.Constants.OpenMode.OpenForRead, False)
            For Each Rec As Autodesk.Gis.Map.ObjectData.Record In Recs
                For J As Integer = 0 To Rec.Count - 1
                    Vals.Add(Rec.Item(J).StrValue)
                Next
            Next
        End Using
        Assert.Equal(8, Vals.Count)
        Assert.Contains("S1", Vals)
        Assert.Contains("A", Vals)
        Assert.Contains("100", Vals)
        Assert.Contains("40", Vals)
    End Sub

    ' ParManDia: parcels A and B of site S1 listed in the manager's grid; A's row made current: its properties (site, number) shown.
    <Fact>
    Public Sub ManagerListsParcels()
        Dim Doc As Document = TestHost.NewDrawing()
        AddParcel(Doc, "S1|A", 0, 0, 10, 0, 10, 10, 0, 10)
        AddParcel(Doc, "S1|B", 20, 0, 40, 0, 40, 20, 20, 20)
        Dim Listed As New List(Of String), Props As New Dictionary(Of String, String)
        ShowDialog(New ParManager(), Sub(F As ParManager)
                                         For Each Row As System.Windows.Forms.DataGridViewRow In F.ParGrd.Rows
                                             Listed.Add(CStr(Row.Cells(0).Value))
                                         Next
                                         F.ParGrd.ClearSelection()
                                         F.ParGrd.CurrentCell = F.ParGrd(0, 0)
                                         F.ParGrd.Rows(0).Selected = True
                                         F.ParGrd.CurrentCell = F.ParGrd(1, 0)
                                         For Each Row As System.Windows.Forms.DataGridViewRow In F.PrpGrd.Rows
                                             If Not Row.IsNewRow Then Props(CStr(Row.Cells(0).Value)) = CStr(Row.Cells(1).Value)
                                         Next
                                     End Sub)
        Assert.Equal({"S1 | A", "S1 | B"}, Listed.ToArray())
        Assert.Equal("S1", Props("Site"))
        Assert.True(Props.ContainsKey("Number"))
    End Sub

    ' Setback rules: Front 12, Side 6, Rear 30 typed at the parcel prompt, then cancelled: nothing drawn, and the next run starts from
    ' the distances kept (registry values put back afterwards).
    <Fact>
    Public Sub SetbackDistancesKept()
        Dim Doc As Document = TestHost.NewDrawing("Front", "12", "Side", "6", "Rear", "30")
        Dim Old As Object() = {"FrtOfs", "SidOfs", "BakOfs"}.Select(Function(K) DotNetSupp.GenRegistry.RegGetValue("C3DTools", "ParSetBak", K, Nothing)).ToArray()
        Try
            ParCmdUtils.SetbackOffsets()
            Assert.Empty(Ents(Of Polyline)(Doc))
            TestHost.Output.GetStringBuilder().Clear()
            ParCmdUtils.SetbackOffsets()
            Assert.Contains("DS> Front:12.0, Side:6.0, Rear:30.0", TestHost.Output.ToString())
        Finally
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "ParSetBak", "FrtOfs", If(Old(0), 15.0))
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "ParSetBak", "SidOfs", If(Old(1), 5.0))
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "ParSetBak", "BakOfs", If(Old(2), 25.0))
        End Try
    End Sub

    ' Dialog guards: shapefile write with no output file, or a name longer than 8 characters (OK turns off); shapefile read of a
    ' point-type file (OK stays off); parcels to object data with no parcel selected: each says why and writes nothing.
    <Fact>
    Public Sub DialogGuards()
        Dim Doc As Document = TestHost.NewDrawing()
        AddParcel(Doc, "S1|A", 0, 0, 10, 0, 10, 10, 0, 10)
        Dim Shp As String = IO.Path.Combine(IO.Path.GetTempPath(), "PARCELS01.shp")
        Dim OkAfter As Boolean = True
        ShowDialog(New ParShapeWrite(), Sub(F As ParShapeWrite)
                                            F.ParAll.PerformClick()
                                            F.Accept.PerformClick()
                                            FormDriver.ClearFileDialogs()
                                            FormDriver.AnswerNextFileDialog(Shp)
                                            F.ShpSel.PerformClick()
                                            OkAfter = F.Accept.Enabled
                                        End Sub)
        ' A shapefile header of point type (file code 9994 big-endian, shape type 1 at byte 32).
        Dim Pnt As String = IO.Path.Combine(IO.Path.GetTempPath(), "parpnt.shp")
        Dim Hdr(99) As Byte
        Hdr(2) = &H27 : Hdr(3) = &HA : Hdr(32) = 1
        IO.File.WriteAllBytes(Pnt, Hdr)
        Dim ReadOk As Boolean = True
        ShowDialog(New ParShapeRead(), Sub(F As ParShapeRead)
                                           FormDriver.ClearFileDialogs()
                                           FormDriver.AnswerNextFileDialog(Pnt)
                                           F.ShpSel.PerformClick()
                                           ReadOk = F.Accept.Enabled
                                       End Sub)
        IO.File.Delete(Pnt)
        ShowDialog(New ParObjData(), Sub(F As ParObjData)
                                         F.ParNon.PerformClick()
                                         F.Accept.PerformClick()
                                     End Sub)
        Dim Out As String = TestHost.Output.ToString()
        Assert.Contains("No Output File Specified", Out)
        Assert.Contains("8.3 File Name Error !!!", Out)
        Assert.False(OkAfter)
        Assert.False(IO.File.Exists(Shp))
        Assert.Contains("Selected File Not Polygon Type !!!", Out)
        Assert.False(ReadOk)
        Assert.Contains("No Parcels Selected", Out)
        Assert.Empty(Ents(Of Polyline)(Doc).Where(Function(P) P.Layer <> "0"))
    End Sub

    ''' <summary>Parcel A (0,0 to 100,50, drawn counter-clockwise) labelled by ParLabMul clockwise: its segment labels, in order made.</summary>
    Private Shared Function LabelledParcel(ByRef Doc As Document) As List(Of CivDbs.GeneralSegmentLabel)
        Doc = TestHost.NewDrawing()
        Dim Pid As ObjectId = AddParcel(Doc, "S|A", 0, 0, 100, 0, 100, 50, 0, 50)
        Dim Old As Object = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "ParMulCmd", "LblDir", "CLockwise")
        HostIO.Feed("ALL", "CLockwise")
        Try
            ParCmdUtils.LabelMulti()
        Finally
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "ParMulCmd", "LblDir", Old)
        End Try
        Return Ents(Of CivDbs.GeneralSegmentLabel)(Doc)
    End Function

    ' ParLabMul: one segment label on each of the parcel's four sides, at their middles, going round clockwise.
    <Fact>
    Public Sub LabelMultiLabelsEachSegment()
        Dim Doc As Document = Nothing
        Dim Lbls As List(Of CivDbs.GeneralSegmentLabel) = LabelledParcel(Doc)
        Dim Par As ObjectId = Ents(Of CivDbs.Parcel)(Doc).Single().ObjectId
        Assert.Equal(4, Lbls.Count)
        Assert.All(Lbls, Sub(L) Assert.Equal(Par, L.FeatureId))
        Assert.Equal("(0,25,0) (50,50,0) (100,25,0) (50,0,0)", String.Join(" ", Lbls.Select(Function(L) L.AnchorInfo.Location.ToString())))
    End Sub

    ' ParTagOpt Set: the four labels of ParLabMul, shown as tags (style in tag mode, "Table Tag" overridden with "L"), are
    ' renumbered L5 to L8 from the starting number typed.
    <Fact>
    Public Sub TagOptionsSetRenumbers()
        Dim Doc As Document = Nothing
        Dim Lbls As List(Of CivDbs.GeneralSegmentLabel) = LabelledParcel(Doc)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Sid As ObjectId = CivilDocument.GetCivilDocument(Doc.Database).Styles.LabelStyles.GeneralNoteLabelStyles.Add("Tags")
            Dim Sty As CivDbs.Styles.LabelStyle = CType(T.GetObject(Sid, OpenMode.ForWrite), CivDbs.Styles.LabelStyle)
            Sty.Properties.Label.DisplayMode.Value = CivDbs.Styles.LabelDisplayModeType.Tag
            Dim Cid As ObjectId = Sty.GetComponents(0)(0)
            CType(T.GetObject(Cid, OpenMode.ForWrite), CivDbs.Styles.LabelStyleTextComponent).Name = "Table Tag"
            For Each L As CivDbs.GeneralSegmentLabel In Lbls
                Dim W As CivDbs.GeneralSegmentLabel = CType(T.GetObject(L.ObjectId, OpenMode.ForWrite), CivDbs.GeneralSegmentLabel)
                W.StyleId = Sid : W.LineLabelStyleId = Sid
                W.SetTextComponentOverride(Cid, "L")
            Next
            T.Commit()
        End Using
        Dim Old As Object = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "ParTagOpt", "ActMod", "Curve")
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", "ParTagOpt", "ActMod", "Line")
        HostIO.Feed("Set", "ALL", "5", "eXit")
        Try
            ParCmdUtils.TagOptions()
        Finally
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "ParTagOpt", "ActMod", Old)
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "ParTagOpt", "PriOpt", "Set")
        End Try
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Assert.Equal("L5 L6 L7 L8", String.Join(" ", Ents(Of CivDbs.GeneralSegmentLabel)(Doc).Select(Function(L) CivCommon.AeccLabelText(L))))
            T.Commit()
        End Using
    End Sub

End Class
