Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.StandIn
Imports System.Windows.Forms
Imports TorneTix
Imports TorneTix.Tests.FiguresTests

''' <summary>The dialogs of the Figures area, opened as their commands open them and driven through their controls.</summary>
Public Class FigureDialogTests

    ''' <summary>Shows the dialog the way the command does (Application.ShowModalDialog) with the handler run once it is up.</summary>
    Private Shared Sub Drive(Of T As Form)(ByVal Dlg As T, ByVal Handler As Action(Of T))
        FormDriver.Clear()
        FormDriver.OnNextDialog(Sub(F As Form) Handler(CType(F, T)))
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(Dlg)
    End Sub

    Private Shared Function Report() As String
        Return IO.File.ReadAllText(IO.Path.GetTempPath + "tempfile.htm")
    End Function

    ' FigSumRep: the one figure of the drawing, a 3D polyline 0,0,0 → 30,0,40 picked in the list, gives a report row with its
    ' 2D length 30 (the 3D length is 50).
    <Fact>
    Public Sub SummaryReport()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly3d(Doc, False, 0, 0, 0, 30, 0, 40)
        Drive(New FigSumReport(), Sub(F) F.FigLst.SetSelected(0, True))
        Dim Htm As String = Report()
        Assert.Contains("Figure Summary", Htm)
        Assert.Contains(Oid.Handle.ToString(), Htm)
        Assert.Matches("Total Length:&nbsp;</font></td><td[^>]*><font[^>]*>&nbsp;30\.000&nbsp;", Htm)
    End Sub

    ' FigDetRep: the picked figure's report lists its vertices.
    <Fact>
    Public Sub DetailReport()
        Dim Doc As Document = TestHost.NewDrawing()
        AddPoly3d(Doc, False, 0, 0, 101.25, 30, 40, 99.5)
        Drive(New FigDetReport(), Sub(F) F.FigLst.SetSelected(0, True))
        Dim Htm As String = Report()
        Assert.Contains("101.25", Htm)
        Assert.Contains("99.5", Htm)
    End Sub

    ' FigConCnt: a closed square with two COGO points inside and one outside counts 2 points.
    <Fact>
    Public Sub ContentCount()
        Dim Doc As Document = TestHost.NewDrawing()
        AddPoly(Doc, True, 0, 0, 10, 0, 10, 10, 0, 10)
        AddCogo(2, 2, 0, "A") : AddCogo(8, 5, 0, "B") : AddCogo(20, 5, 0, "C")
        Dim Rows As New List(Of String)
        Drive(New FigContentCount(), Sub(F)
                                         F.CntPnt.Checked = True
                                         F.FigAll.PerformClick()
                                         F.CntGen.PerformClick()
                                         For Each Row As DataGridViewRow In F.ResGrd.Rows
                                             If Not Row.IsNewRow Then Rows.Add(CStr(Row.Cells(1).Value) & "=" & CStr(Row.Cells(2).Value))
                                         Next
                                     End Sub)
        Assert.Equal({"Points=2"}, Rows.ToArray())
    End Sub

    ' FigLnkOfs: a base 3D polyline offset 5 to the left: one new figure 5 away, and the base carries the FLO link to it.
    <Fact>
    Public Sub LinkedOffsets()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly3d(Doc, False, 0, 0, 10, 100, 0, 10)
        HostIOFeed(H(Oid))
        Drive(New FigLinkOffsets(), Sub(F)
                                        F.BasSel.PerformClick()
                                        F.OfsDir.Text = "Left"
                                        F.OfsGrd.Rows.Add(5.0, 0.0)
                                        F.Accept.PerformClick()
                                    End Sub)
        Dim News = AllOf(Of Curve)(Doc).Where(Function(C) C.ObjectId <> Oid).ToList()
        Assert.Single(News)
        Assert.Equal(5.0, Math.Round(Math.Abs(News(0).StartPoint.Y), 6))
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Bas As Entity = CType(T.GetObject(Oid, OpenMode.ForRead), Entity)
            Dim Lnk As TypedValue() = Bas.GetXDataForApplication(AppSupport.AidFigOfs).AsArray()
            Assert.Equal(News(0).Handle.ToString(), CStr(Lnk(6).Value))
            Assert.Equal("FLO", CStr(Bas.GetXDataForApplication(AppSupport.AidUpdSig).AsArray()(1).Value))
        End Using
    End Sub

    ''' <summary>A base 3D polyline 0,0,10 → 100,0,10 linked by FigLnkOfs to one offset 5 to its left; returns the base and the offset.</summary>
    Private Shared Function LinkOffset(ByVal Doc As Document) As ObjectId()
        Dim Oid As ObjectId = AddPoly3d(Doc, False, 0, 0, 10, 100, 0, 10)
        HostIOFeed(H(Oid))
        Drive(New FigLinkOffsets(), Sub(F)
                                        F.BasSel.PerformClick()
                                        F.OfsDir.Text = "Left"
                                        F.OfsGrd.Rows.Add(5.0, 0.0)
                                        F.Accept.PerformClick()
                                    End Sub)
        Return {Oid, AllOf(Of Curve)(Doc).Single(Function(C) C.ObjectId <> Oid).ObjectId}
    End Function

    ''' <summary>Moves the base's last vertex to 200,0,10, as an edit of the figure would.</summary>
    Private Shared Sub StretchBase(ByVal Doc As Document, ByVal Oid As ObjectId)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Pl As Polyline3d = CType(T.GetObject(Oid, OpenMode.ForRead), Polyline3d)
            Dim Last As ObjectId = Pl.Cast(Of ObjectId).Last()
            CType(T.GetObject(Last, OpenMode.ForWrite), PolylineVertex3d).Position = New Point3d(200, 0, 10)
            T.Commit()
        End Using
    End Sub

    ' Update FLO: the base of a linked offset stretched to 200 long; the update rebuilds the offset under its old handle, now 200 long, 5 away.
    <Fact>
    Public Sub LinkedOffsetFollowsItsBase()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Ids As ObjectId() = LinkOffset(Doc)
        Dim OfsHan As Handle = Ids(1).Handle
        StretchBase(Doc, Ids(0))
        AppCommand.ObjectUpdate(New List(Of ObjectId) From {Ids(0)})
        Dim Ofs As Curve = AllOf(Of Curve)(Doc).Single(Function(C) C.ObjectId <> Ids(0))
        Assert.Equal(OfsHan, Ofs.Handle)
        Assert.Equal(200.0, Math.Round(Math.Max(Ofs.StartPoint.X, Ofs.EndPoint.X), 6))
        Assert.Equal(5.0, Math.Round(Math.Abs(Ofs.EndPoint.Y), 6))
    End Sub

    ' Update FL1: an object whose update data points at the linked base hands the update on to it.
    <Fact>
    Public Sub FieldObjectUpdateHandsOn()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Ids As ObjectId() = LinkOffset(Doc)
        StretchBase(Doc, Ids(0))
        Dim Ptr As ObjectId = AddPoly(Doc, False, 0, 50, 10, 50)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            CType(T.GetObject(Ptr, OpenMode.ForWrite), Entity).XData = New ResultBuffer(New TypedValue(1001, AppSupport.AidUpdSig), New TypedValue(1000, "FL1"), New TypedValue(1000, Ids(0).Handle.ToString()))
            T.Commit()
        End Using
        AppCommand.ObjectUpdate(New List(Of ObjectId) From {Ptr})
        Dim Ofs As Curve = AllOf(Of Curve)(Doc).Single(Function(C) C.ObjectId <> Ids(0) AndAlso C.ObjectId <> Ptr)
        Assert.Equal(200.0, Math.Round(Math.Max(Ofs.StartPoint.X, Ofs.EndPoint.X), 6))
    End Sub

    ' Update FU1: a text whose field shows the drawing's file name (set while it was First.dwg) shows Second.dwg once the
    ' drawing is saved under that name and the text's update runs.
    <Fact>
    Public Sub FieldUpdateRefreshesTextFields()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "fig_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(Dir)
        Doc.Database.SaveAs(IO.Path.Combine(Dir, "First.dwg"), DwgVersion.Current)
        Dim Oid As ObjectId
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Spc As BlockTableRecord = CType(T.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database), OpenMode.ForWrite), BlockTableRecord)
            Dim Txt As New MText() With {.Location = New Point3d(0, 0, 0)}
            Oid = Spc.AppendEntity(Txt) : T.AddNewlyCreatedDBObject(Txt, True)
            SupExtText.SetTextAsField(Txt, "%<\AcVar Filename>%")
            Txt.XData = New ResultBuffer(New TypedValue(1001, AppSupport.AidUpdSig), New TypedValue(1000, "FU1"))
            T.Commit()
        End Using
        Assert.Equal("First.dwg", TextOf(Doc, Oid))
        Doc.Database.SaveAs(IO.Path.Combine(Dir, "Second.dwg"), DwgVersion.Current)
        AppCommand.ObjectUpdate(New List(Of ObjectId) From {Oid})
        Assert.Equal("Second.dwg", TextOf(Doc, Oid))
        IO.Directory.Delete(Dir, True)
    End Sub

    Private Shared Function TextOf(ByVal Doc As Document, ByVal Oid As ObjectId) As String
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Res As String = CType(T.GetObject(Oid, OpenMode.ForRead), MText).Contents
            T.Commit()
            Return Res
        End Using
    End Function

    ' FigSubDiv: a 100 x 100 square divided in 4 against a line along X: three dividing lines, parts of 2500 each.
    <Fact>
    Public Sub SubdivideEqualAreas()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Fig As ObjectId = AddPoly(Doc, True, 0, 0, 100, 0, 100, 100, 0, 100)
        Dim Ref As ObjectId
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Spc As BlockTableRecord = CType(T.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database), OpenMode.ForWrite), BlockTableRecord)
            Dim Ln As New Line(New Point3d(0, -10, 0), New Point3d(100, -10, 0))
            Ref = Spc.AppendEntity(Ln) : T.AddNewlyCreatedDBObject(Ln, True) : T.Commit()
        End Using
        HostIOFeed(H(Fig), H(Ref))
        Dim Parts As New List(Of Double)
        Drive(New FigSubdivide(), Sub(F)
                                      F.DivCnt.Value = 4
                                      F.FigSel.PerformClick()
                                      F.RefSel.PerformClick()
                                      F.Accept.PerformClick()
                                      For Each Row As DataGridViewRow In F.ResGrd.Rows
                                          If Not Row.IsNewRow Then Parts.Add(CDbl(Row.Cells(1).Value))
                                      Next
                                  End Sub)
        Assert.Equal({2500.0, 2500.0, 2500.0, 2500.0}, Parts.Select(Function(A) Math.Round(A, 1)).ToArray())
        Assert.Equal(4, AllOf(Of Line)(Doc).Count)
    End Sub

    ' FigLabInf: with lines checked in FigLabelOpt and OK, the overrule turns on for lines with the default slope colours 0.0 .. 1.0 by 0.1; run again, it turns off.
    <Fact>
    Public Sub LabelOverruleToggles()
        TestHost.NewDrawing()
        ' The program's start (AppStartup.Initialize) makes the overrule object.
        If AppSupport.AppOvrObj Is Nothing Then AppSupport.AppOvrObj = New RegenOverrule()
        AppSupport.AppOvrObj.PrcActTog = False
        FormDriver.Clear()
        FormDriver.OnNextDialog(Sub(F As Form)
                                    CType(F, FigLabelOpt).LabLin.Checked = True
                                    CType(F, FigLabelOpt).Accept.PerformClick()
                                End Sub)
        FigCmdUtils.Overrules()
        Assert.True(AppSupport.AppOvrObj.PrcActTog)
        Assert.True(AppSupport.AppOvrObj.PrcLinObj)
        Assert.Equal(11, AppSupport.AppOvrObj.DrwSlpDic.Count)
        FigCmdUtils.Overrules()
        Assert.False(AppSupport.AppOvrObj.PrcActTog)
        Assert.Contains("Overrule Labels Turned Off", FiguresTests.Out())
    End Sub

    ' FeaEdtCmd eXport then Import: feature lines CURB-N "north curb" through 0,0,0 / 80,60,20 and DITCH 2 "ditch at toe"
    ' through 0,10,5 / 50,10,5, written to a .fef file, come back in a new drawing with the same names, descriptions and points.
    <Fact>
    Public Sub FeatureLinesExportImport()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Plns As ObjectId() = {AddPoly3d(Doc, False, 0, 0, 0, 80, 60, 20), AddPoly3d(Doc, False, 0, 10, 5, 50, 10, 5)}
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            For I As Integer = 0 To 1
                With CType(T.GetObject(CivFeature.FeatureAdd(Plns(I), "", "Standard", Nothing), OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.FeatureLine)
                    .Name = {"CURB-N", "DITCH 2"}(I) : .Description = {"north curb", "ditch at toe"}(I)
                End With
            Next
            T.Commit()
        End Using
        Dim Fil As String = IO.Path.Combine(IO.Path.GetTempPath(), "fig_" & Guid.NewGuid().ToString("N") & ".fef")
        FormDriver.ClearFileDialogs()
        FormDriver.AnswerNextFileDialog(Fil)
        HostIOFeed("eXport", "ALL")
        FeaCmdUtils.EditCommands()
        Dim Lns As String() = IO.File.ReadAllLines(Fil)
        Assert.Equal("1.0", Lns(0))
        Assert.Contains("80,60,20,0", Lns)
        Dim Doc2 As Document = TestHost.NewDrawing()
        FormDriver.AnswerNextFileDialog(Fil)
        HostIOFeed("Import")
        FeaCmdUtils.EditCommands()
        Dim Fls As Autodesk.Civil.DatabaseServices.FeatureLine() = AllOf(Of Autodesk.Civil.DatabaseServices.FeatureLine)(Doc2).ToArray()
        Assert.Equal({"CURB-N north curb", "DITCH 2 ditch at toe"}, Fls.Select(Function(F) F.Name & " " & F.Description).ToArray())
        Assert.Equal({New Point3d(0, 0, 0), New Point3d(80, 60, 20)}, Fls(0).GetPoints(Autodesk.Civil.FeatureLinePointType.AllPoints).Cast(Of Point3d).Select(Function(P) R(P)).ToArray())
        Assert.Equal({New Point3d(0, 10, 5), New Point3d(50, 10, 5)}, Fls(1).GetPoints(Autodesk.Civil.FeatureLinePointType.AllPoints).Cast(Of Point3d).Select(Function(P) R(P)).ToArray())
        IO.File.Delete(Fil)
    End Sub

    ' FeaEdtCmd eXport then Import under a comma-decimal culture (de-DE): feature line 0,0,0 / 12.5,7.25,3.5 is written as
    ' "12.5,7.25,3.5,0" and comes back with the same points.
    <Fact>
    Public Sub FeatureLinesExportImportCommaCulture()
        Dim Cul As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Dim Fil As String = IO.Path.Combine(IO.Path.GetTempPath(), "fig_" & Guid.NewGuid().ToString("N") & ".fef")
        Try
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            Dim Doc As Document = TestHost.NewDrawing()
            Dim Pln As ObjectId = AddPoly3d(Doc, False, 0, 0, 0, 12.5, 7.25, 3.5)
            Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
                CivFeature.FeatureAdd(Pln, "", "Standard", Nothing)
                T.Commit()
            End Using
            FormDriver.ClearFileDialogs()
            FormDriver.AnswerNextFileDialog(Fil)
            HostIOFeed("eXport", "ALL")
            FeaCmdUtils.EditCommands()
            Assert.Contains("12.5,7.25,3.5,0", IO.File.ReadAllLines(Fil))
            Dim Doc2 As Document = TestHost.NewDrawing()
            FormDriver.AnswerNextFileDialog(Fil)
            HostIOFeed("Import")
            FeaCmdUtils.EditCommands()
            Assert.Equal({New Point3d(0, 0, 0), New Point3d(12.5, 7.25, 3.5)}, AllOf(Of Autodesk.Civil.DatabaseServices.FeatureLine)(Doc2).Single().GetPoints(Autodesk.Civil.FeatureLinePointType.AllPoints).Cast(Of Point3d).Select(Function(P) R(P)).ToArray())
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Cul
            IO.File.Delete(Fil)
        End Try
    End Sub

    ' FeaEdtCmd Elevation Add Surface: feature line 0,0,50 → 0,80,58, surface z = 100 + 0.1y, interval 20: elevation points
    ' 0,20,102 / 0,40,104 / 0,60,106 (the surface's elevations at the stations' plan positions).
    <Fact>
    Public Sub FeatureLineSurfacePoints()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Pln As ObjectId = AddPoly3d(Doc, False, 0, 0, 50, 0, 80, 58)
        Dim Sur As ObjectId = AddPlaneTin(Doc, 100, 0, 0.1)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            CivFeature.FeatureAdd(Pln, "", "Standard", Nothing)
            T.Commit()
        End Using
        Dim Fl As Autodesk.Civil.DatabaseServices.FeatureLine = AllOf(Of Autodesk.Civil.DatabaseServices.FeatureLine)(Doc).Single()
        HostIOFeed("Elevation", "Add", "Surface", H(Fl.ObjectId), "20", H(Sur))
        FeaCmdUtils.EditCommands()
        Assert.Equal({New Point3d(0, 20, 102), New Point3d(0, 40, 104), New Point3d(0, 60, 106)}, Fl.GetPoints(Autodesk.Civil.FeatureLinePointType.ElevationPoint).Cast(Of Point3d).Select(Function(P) R(P)).ToArray())
    End Sub

    ' FeaEdtCmd Elevation Add Crossing: feature lines 45,-10,5 → 45,40,5 and 0,30,0 → 60,0,60 (y = 30 − x/2) cross at 45,7.5,
    ' and a line at y 5 crosses the first at 45,5: each gets an elevation point at each crossing at its own elevation,
    ' 5 and 0.75·60 = 45. Feature line 0,0,0 → 100,0,50 crossed by lines at x 10 and 90 gets 10,0,5 and 90,0,45.
    <Fact>
    Public Sub FeatureLineCrossingPoints()
        Dim ElvPts = Function(Doc As Document, Pls As ObjectId()) As Point3d()()
                         Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
                             For Each Pln As ObjectId In Pls : CivFeature.FeatureAdd(Pln, "", "Standard", Nothing) : Next
                             T.Commit()
                         End Using
                         Dim Fls As List(Of Autodesk.Civil.DatabaseServices.FeatureLine) = AllOf(Of Autodesk.Civil.DatabaseServices.FeatureLine)(Doc)
                         HostIOFeed("Elevation", "Add", "Crossing", String.Join(" ", Fls.Select(Function(F) H(F.ObjectId))))
                         FeaCmdUtils.EditCommands()
                         Return Fls.Select(Function(F) F.GetPoints(Autodesk.Civil.FeatureLinePointType.ElevationPoint).Cast(Of Point3d).Select(Function(P) R(P)).ToArray()).ToArray()
                     End Function
        Dim Doc1 As Document = TestHost.NewDrawing()
        CurvesTests.AddEnt(Doc1, New Line(New Point3d(40, 5, 0), New Point3d(48, 5, 0)))
        Assert.Equal({({New Point3d(45, 5, 5), New Point3d(45, 7.5, 5)}), ({New Point3d(45, 7.5, 45)})}, ElvPts(Doc1, {AddPoly3d(Doc1, False, 45, -10, 5, 45, 40, 5), AddPoly3d(Doc1, False, 0, 30, 0, 60, 0, 60)}))
        Dim Doc2 As Document = TestHost.NewDrawing()
        CurvesTests.AddEnt(Doc2, New Line(New Point3d(10, -10, 0), New Point3d(10, 10, 0)))
        CurvesTests.AddEnt(Doc2, New Line(New Point3d(90, -10, 0), New Point3d(90, 10, 0)))
        Assert.Equal({({New Point3d(10, 0, 5), New Point3d(90, 0, 45)})}, ElvPts(Doc2, {AddPoly3d(Doc2, False, 0, 0, 0, 100, 0, 50)}))
    End Sub

    ' FigSitCmd: a feature line in site A is backed up, moved to site B (picked in the list), then restored to A.
    <Fact>
    Public Sub SiteBackupMoveRestore()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim SitA, SitB As ObjectId
        Dim Pln As ObjectId = AddPoly3d(Doc, False, 0, 0, 10, 30, 40, 12)
        Dim Fid As ObjectId
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            SitA = Autodesk.Civil.DatabaseServices.Site.Create(Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument, "Site A")
            SitB = Autodesk.Civil.DatabaseServices.Site.Create(Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument, "Site B")
            Fid = CivFeature.FeatureAdd(Pln, "Site A", "Standard", Nothing)
            T.Commit()
        End Using
        Dim SiteOf = Function() As ObjectId
                         Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
                             Return CType(T.GetObject(Fid, OpenMode.ForRead), Autodesk.Civil.DatabaseServices.FeatureLine).SiteId
                         End Using
                     End Function
        Assert.Equal(SitA, SiteOf())
        HostIOFeed(H(Fid), "Backup")
        FigCmdUtils.Site()
        FormDriver.Clear()
        FormDriver.OnNextDialog(Sub(F As Form)
                                    Dim Lst As DotNetSupp.GenSelectCls = CType(F, DotNetSupp.GenSelectCls)
                                    Lst.LstBox.SelectedItem = "Site B"
                                    Lst.OkBtn.PerformClick()
                                End Sub)
        HostIOFeed(H(Fid), "Move")
        FigCmdUtils.Site()
        Assert.Equal(SitB, SiteOf())
        HostIOFeed(H(Fid), "Restore", "No")
        FigCmdUtils.Site()
        Assert.Equal(SitA, SiteOf())
        Assert.Contains("Restore method complete, 1 objects processed.", FiguresTests.Out())
    End Sub

    ' Update PLG: a line tied to two COGO points (its update data names their handles) follows them when one moves.
    <Fact>
    Public Sub ParcelLineFollowsItsPoints()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim P1, P2, Lid As ObjectId
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Cogo = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument.CogoPoints
            P1 = Cogo.Add(New Point3d(0, 0, 5), "A", False)
            P2 = Cogo.Add(New Point3d(10, 0, 5), "B", False)
            Dim Spc As BlockTableRecord = CType(T.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database), OpenMode.ForWrite), BlockTableRecord)
            Dim Ln As New Line(New Point3d(0, 0, 0), New Point3d(10, 0, 0))
            Lid = Spc.AppendEntity(Ln) : T.AddNewlyCreatedDBObject(Ln, True)
            Ln.XData = New ResultBuffer(New TypedValue(1001, AppSupport.AidUpdSig), New TypedValue(1000, "PLG"), New TypedValue(1005, P1.Handle), New TypedValue(1005, P2.Handle))
            T.Commit()
        End Using
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            CType(T.GetObject(P2, OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.CogoPoint).Easting = 30
            T.Commit()
        End Using
        AppCommand.ObjectUpdate(New List(Of ObjectId) From {Lid})
        Dim L As Line = AllOf(Of Line)(Doc).Single()
        Assert.Equal(New Point3d(30, 0, 5), R(L.EndPoint))
    End Sub

    ' FigAcqPrp: parcels P1 (0..10), P2 (20..30), P3 (40..50) square, TREE blocks at (5,5), (2,8), (25,5), (22,2), POLE blocks
    ' at (5,2), (25,8), (45,5), (42,8), and two TIN surfaces on x 0..50 step 10: FLAT at z 5 on y 0 and 5, RAMP at z 5 + x/4 on
    ' y 0 and 10: the rows "BlkInsCnt / TREE", "BlkInsCnt / POLE", "SurFltAre / FLAT" and "SurSlpAvg / RAMP" added through the
    ' dialog's own controls write TREE-BlkInsCnt 2/2/0, POLE-BlkInsCnt 1/1/2, FLAT-SurFltAre 50 (10 x 5) and RAMP-SurSlpAvg 25
    ' (a grade of 1 in 4, in percent) to each parcel's new property set PS¦FigureExtended; both surfaces keep their whole 2D
    ' area afterwards (FLAT 50 x 5 = 250, RAMP 50 x 10 = 500).
    <Fact>
    Public Sub AcquirePropsBlocksAndSurfacesInParcels()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Pars As ObjectId() = Enumerable.Range(0, 3).Select(Function(I) ParcelsTests.AddParcel(Doc, "S1|P" & (I + 1), 20 * I, 0, 20 * I + 10, 0, 20 * I + 10, 10, 20 * I, 10)).ToArray()
        For Each Blk In {New With {.Nam = "TREE", .XY = {5, 5, 2, 8, 25, 5, 22, 2}}, New With {.Nam = "POLE", .XY = {5, 2, 25, 8, 45, 5, 42, 8}}}
            Dim BlkId As ObjectId
            Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
                Dim Bt As BlockTable = CType(Tr.GetObject(Doc.Database.BlockTableId, OpenMode.ForWrite), BlockTable)
                Dim BlkDef As New BlockTableRecord() With {.Name = Blk.Nam}
                BlkId = Bt.Add(BlkDef)
                Tr.AddNewlyCreatedDBObject(BlkDef, True)
                Tr.Commit()
            End Using
            For I As Integer = 0 To 6 Step 2
                ParcelsTests.AddEnt(Doc, New BlockReference(New Point3d(Blk.XY(I), Blk.XY(I + 1), 0), BlkId))
            Next
        Next
        Dim Surs As New List(Of ObjectId)
        For Each Sur In {New With {.Nam = "FLAT", .Y = 5.0, .G = 0.0}, New With {.Nam = "RAMP", .Y = 10.0, .G = 0.25}}
            Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction
                Dim Tin As Autodesk.Civil.DatabaseServices.TinSurface = CType(Tr.GetObject(Autodesk.Civil.DatabaseServices.TinSurface.Create(Doc.Database, Sur.Nam), OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.TinSurface)
                Tin.AddVertices(New Point3dCollection(Enumerable.Range(0, 12).Select(Function(K) New Point3d(10 * (K \ 2), Sur.Y * (K Mod 2), 5 + Sur.G * 10 * (K \ 2))).ToArray()))
                Surs.Add(Tin.ObjectId)
                Tr.Commit()
            End Using
        Next
        Dim Dlg As New FigAcquireProps()
        Drive(Dlg, Sub(F)
                       Assert.Equal({"P1", "P2", "P3"}, F.ParLst.SelectedItems.Cast(Of String)().ToArray())
                       For Each Row As String() In {({"BlkInsCnt", "TREE"}), ({"BlkInsCnt", "POLE"}), ({"SurFltAre", "FLAT"}), ({"SurSlpAvg", "RAMP"})}
                           F.ProLst.SelectedItem = Row(0)
                           F.ObjLst.SelectedItem = Row(1)
                           F.OutAdd.PerformClick()
                       Next
                       F.Accept.PerformClick()
                   End Sub)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Dics = Pars.Select(Function(P) EntityData.GetDataDict(P, "PS¦FigureExtended")).ToArray()
            Assert.Equal({250.0, 500.0}, Surs.Select(Function(S) CType(T.GetObject(S, OpenMode.ForRead), Autodesk.Civil.DatabaseServices.TinSurface).GetTerrainProperties().SurfaceArea2D))
            T.Commit()
            Assert.Equal({"2/1 50/25", "2/1 50/25", "0/2 50/25"}, Dics.Select(Function(D) D("TREE-BlkInsCnt") & "/" & D("POLE-BlkInsCnt") & " " & D("FLAT-SurFltAre") & "/" & D("RAMP-SurSlpAvg")))
        End Using
    End Sub

End Class
