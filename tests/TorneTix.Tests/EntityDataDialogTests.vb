Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.StandIn
Imports System.Windows.Forms
Imports TorneTix
Imports TorneTix.Tests.FiguresTests
Imports TorneTix.Tests.EntityDataTests

''' <summary>The dialogs of the Entity data and Civil object tools areas, opened as their commands open them and driven through their controls.</summary>
Public Class EntityDataDialogTests

    Private Shared Sub Drive(Of T As Form)(ByVal Dlg As T, ByVal Handler As Action(Of T))
        FormDriver.Clear()
        FormDriver.OnNextDialog(Sub(F As Form) Handler(CType(F, T)))
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(Dlg)
    End Sub

    ' EntDatLab: the template "Own: [Owner]" applied to a square carrying Owner=Smith puts an MText "Own: Smith" at its middle.
    <Fact>
    Public Sub LabelFromTemplate()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly(Doc, True, 0, 0, 10, 0, 10, 10, 0, 10)
        SetEntData(Doc, Oid, "Owner", "Smith")
        HostIOFeed(H(Oid))
        Drive(New EntDataLabel(), Sub(F)
                                      F.DelOld.Checked = False
                                      F.DatTpl.Text = "Own: [Owner]"
                                      F.Accept.PerformClick()
                                  End Sub)
        Dim Lab As MText = AllOf(Of MText)(Doc).Single()
        Assert.Equal("Own: Smith", Lab.Contents)
        Assert.Equal(New Point3d(5, 5, 0), R(Lab.Location))
    End Sub

    ' EntDatLab on an L lot (0,0)(30,0)(30,10)(10,10)(10,30)(0,30): its box centre (15,15) is outside, the ray west to (0,15)
    ' crosses x = 10 and ends on the x = 0 side, so the label is halfway, at (5,15). A dart (100,15)(130,0)(112,15)(130,30):
    ' centre (115,15) outside, the ray west meets the vertices (112,15) and (100,15), label at (106,15). At survey coordinates
    ' the L (503479.935,4180148.715)(503487.747,4180148.715)(503487.747,4180151.319)(503482.539,4180151.319)(503482.539,4180156.527)
    ' (503479.935,4180156.527): centre (503483.841,4180152.621) outside, west crossings x = 503482.539 and 503479.935, label at
    ' (503481.237,4180152.621); the L (557949.753,4185989.215)(558020.468,4185989.215)(558020.468,4186059.93)(557996.896,4186059.93)
    ' (557996.896,4186012.787)(557949.753,4186012.787): centre (557985.1105,4186024.5725) outside, nothing west, east crossings
    ' x = 557996.896 and 558020.468, label at (558008.682,4186024.5725).
    <Fact>
    Public Sub LabelInsideLShapedLot()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Ids As ObjectId() = {AddPoly(Doc, True, 0, 0, 30, 0, 30, 10, 10, 10, 10, 30, 0, 30), AddPoly(Doc, True, 100, 15, 130, 0, 112, 15, 130, 30),
                                 AddPoly(Doc, True, 503479.935, 4180148.715, 503487.747, 4180148.715, 503487.747, 4180151.319, 503482.539, 4180151.319, 503482.539, 4180156.527, 503479.935, 4180156.527),
                                 AddPoly(Doc, True, 557949.753, 4185989.215, 558020.468, 4185989.215, 558020.468, 4186059.93, 557996.896, 4186059.93, 557996.896, 4186012.787, 557949.753, 4186012.787)}
        Dim Nam As String() = {"Lot", "Dart", "Survey1", "Survey2"}
        For I As Integer = 0 To 3 : SetEntData(Doc, Ids(I), "Owner", Nam(I)) : Next
        HostIOFeed(String.Join(" ", Ids.Select(Function(I) H(I))))
        Drive(New EntDataLabel(), Sub(F)
                                      F.DelOld.Checked = False : F.DatTpl.Text = "[Owner]" : F.Accept.PerformClick()
                                  End Sub)
        Assert.Equal({New Point3d(5, 15, 0), New Point3d(106, 15, 0), New Point3d(503481.237, 4180152.621, 0), New Point3d(558008.682, 4186024.5725, 0)},
                     Nam.Select(Function(C) R(AllOf(Of MText)(Doc).Single(Function(M) M.Contents = C).Location)).ToArray())
    End Sub

    ' EntDatCon Layers: a text on layer ROAD and an MText "Housing" on layer USE inside a square whose table has ROAD and USE
    ' fields fill those fields with their texts.
    <Fact>
    Public Sub ContainedTextToData()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly(Doc, True, 0, 0, 100, 0, 100, 100, 0, 100)
        SetEntData(Doc, Oid, "ROAD", "", "USE", "")
        CurvesTests.AddEnt(Doc, New MText() With {.Location = New Point3d(40, 60, 0), .TextHeight = 1, .Contents = "Housing", .Layer = "USE"})
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Spc As BlockTableRecord = CType(T.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database), OpenMode.ForWrite), BlockTableRecord)
            Dim Txt As New DBText() With {.Position = New Point3d(20, 20, 0), .Height = 1, .TextString = "Main St", .Layer = "ROAD"}
            Spc.AppendEntity(Txt) : T.AddNewlyCreatedDBObject(Txt, True)
            Dim Out As New DBText() With {.Position = New Point3d(500, 5, 0), .Height = 1, .TextString = "Far Rd", .Layer = "ROAD"}
            Spc.AppendEntity(Out) : T.AddNewlyCreatedDBObject(Out, True)
            T.Commit()
        End Using
        HostIOFeed(H(Oid))
        Drive(New EntDataCont(), Sub(F)
                                     F.OptLay.Checked = True
                                     F.ObjSel.PerformClick()
                                     F.Accept.PerformClick()
                                 End Sub)
        Assert.Equal("Main St", GetEntData(Doc, Oid)("ROAD"))
        Assert.Equal("Housing", GetEntData(Doc, Oid)("USE"))
    End Sub

    ' EntDatPrp: the dialog offers the table's fields and the object properties to map; its Accept with an empty row changes nothing.
    <Fact>
    Public Sub PropertyMapOffersFields()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly(Doc, False, 0, 0, 10, 0)
        SetEntData(Doc, Oid, "ELEV", "7", "NAME", "A")
        Dim Flds As New List(Of String), Prps As New List(Of String)
        HostIOFeed(H(Oid))
        Drive(New EntDataProp(), Sub(F)
                                     For Each Itm As Object In CType(F.WrkGrd.Columns("DatFld"), DataGridViewComboBoxColumn).Items : Flds.Add(CStr(Itm)) : Next
                                     For Each Itm As Object In CType(F.WrkGrd.Columns("ObjPrp"), DataGridViewComboBoxColumn).Items : Prps.Add(CStr(Itm)) : Next
                                     F.SelObj.PerformClick()
                                     F.WrkGrd.Rows.Add()
                                     F.Accept.PerformClick()
                                 End Sub)
        Assert.Contains("ELEV", Flds)
        Assert.Contains("Elevation", Prps)
        Assert.Equal(0.0, AllOf(Of Polyline)(Doc)(0).Elevation)
    End Sub

    ' EntDatPrp Save with no rows writes a map of 0 rows; Load of that file, after a row was added, leaves the grid empty.
    <Fact>
    Public Sub PropertyMapEmptyFileLoads()
        TestHost.NewDrawing()
        Dim Fil As String = IO.Path.Combine(IO.Path.GetTempPath(), "entdatprp_empty.opx")
        Dim Cnt As Integer = -1
        FormDriver.AnswerNextFileDialog(Fil)
        FormDriver.AnswerNextFileDialog(Fil)
        Drive(New EntDataProp(), Sub(F)
                                     F.FilSav.PerformClick()
                                     F.WrkGrd.Rows.Add()
                                     F.FilLod.PerformClick()
                                     Cnt = F.WrkGrd.RowCount
                                     F.Cancel.PerformClick()
                                 End Sub)
        Assert.Equal("0", IO.File.ReadAllLines(Fil)(0))
        Assert.Equal(0, Cnt)
    End Sub

    ' EntDatPrp on the extended-data table: a line on layer ROADS with an empty LAY field, row LAY<->Layer, properties to data: LAY reads ROADS.
    <Fact>
    Public Sub PropertyToExtendedData()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = CurvesTests.AddEnt(Doc, New Line(New Point3d(0, 0, 0), New Point3d(10, 0, 0)) With {.Layer = "ROADS"})
        SetEntData(Doc, Oid, "LAY", "")
        HostIOFeed(H(Oid))
        Drive(New EntDataProp(), Sub(F)
                                     F.TblNam.SelectedItem = "XD¦DSMW_XDATA"
                                     F.WrkGrd.Rows.Add("LAY", "Layer")
                                     F.PrpDat.Checked = True
                                     F.SelObj.PerformClick()
                                     F.Accept.PerformClick()
                                 End Sub)
        Assert.Equal("ROADS", GetEntData(Doc, Oid)("LAY"))
    End Sub

    ' CivNamRep: "Pile" replaced by "Stockpile" in names renames the surface "Pile Ground" once Accept commits.
    <Fact>
    Public Sub ReplaceInCivilNames()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Sid As ObjectId = AddPlaneTin(Doc, 100, 0, 0)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            CType(T.GetObject(Sid, OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Surface).Name = "Pile Ground"
            T.Commit()
        End Using
        Dim Rows As Integer
        Drive(New CivObjReplace(), Sub(F)
                                       F.IncNam.Checked = True
                                       F.FndStr.Text = "Pile"
                                       F.RepStr.Text = "Stockpile"
                                       F.PrcChg.PerformClick()
                                       Rows = F.PrcGrd.Rows.Cast(Of DataGridViewRow).Count(Function(Rw) Not Rw.IsNewRow)
                                       F.Accept.PerformClick()
                                   End Sub)
        Assert.Equal(1, Rows)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Assert.Equal("Stockpile Ground", CType(T.GetObject(Sid, OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Surface).Name)
        End Using
    End Sub

    ' CivNamRep: Process finds "Pile Ground", then the window is closed (Escape, close button) instead of OK: the
    ' rename is rolled back and no transaction stays open on the drawing.
    <Fact>
    Public Sub ReplaceInCivilNamesClosedWithoutOk()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Sid As ObjectId = AddPlaneTin(Doc, 100, 0, 0)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            CType(T.GetObject(Sid, OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Surface).Name = "Pile Ground"
            T.Commit()
        End Using
        Drive(New CivObjReplace(), Sub(F)
                                       F.IncNam.Checked = True
                                       F.FndStr.Text = "Pile"
                                       F.RepStr.Text = "Stockpile"
                                       F.PrcChg.PerformClick()
                                       F.Close()
                                   End Sub)
        Assert.Equal(0, Doc.Database.TransactionManager.NumberOfActiveTransactions)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Assert.Equal("Pile Ground", CType(T.GetObject(Sid, OpenMode.ForRead), Autodesk.Civil.DatabaseServices.Surface).Name)
        End Using
    End Sub

    ' EntDatMan: the object's row in the grid editor, its Owner cell edited to Jones and OK: the object's data reads Jones.
    <Fact>
    Public Sub GridEditorWritesEditedCells()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly(Doc, False, 0, 0, 10, 0)
        SetEntData(Doc, Oid, "Owner", "Smith")
        Dim Seen As String = ""
        Drive(New EntDataGrid(), Sub(F)
                                     Dim Cel As DataGridViewCell = F.WrkGrd.Rows(0).Cells("Owner")
                                     Seen = CStr(Cel.Value)
                                     F.WrkGrd.CurrentCell = Cel
                                     F.WrkGrd.BeginEdit(True)
                                     F.WrkGrd.EditingControl.Text = "Jones"
                                     F.WrkGrd.EndEdit()
                                     F.Accept.PerformClick()
                                 End Sub)
        Assert.Equal("Smith", Seen)
        Assert.Equal("Jones", GetEntData(Doc, Oid)("Owner"))
    End Sub

    ' EntDatMan: the object's Owner cell (Smith) selected, the action Upper Case run and OK: the object's data reads SMITH.
    <Fact>
    Public Sub GridEditorWritesActionResults()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly(Doc, False, 0, 0, 10, 0)
        SetEntData(Doc, Oid, "Owner", "Smith")
        Drive(New EntDataGrid(), Sub(F)
                                     F.WrkGrd.ClearSelection()
                                     F.WrkGrd.Rows(0).Cells("Owner").Selected = True
                                     F.ActLst.SelectedItem = "Upper Case"
                                     F.CmdBeg.PerformClick()
                                     F.Accept.PerformClick()
                                 End Sub)
        Assert.Equal("SMITH", GetEntData(Doc, Oid)("Owner"))
    End Sub

    ' EntDatFlt: the palette as the command builds it follows the selection (the one selected object's Owner=Smith shows); edited to Jones and saved, the object's data reads Jones.
    <Fact>
    Public Sub FloatingEditorFollowsSelection()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Oid As ObjectId = AddPoly(Doc, False, 0, 0, 10, 0)
        SetEntData(Doc, Oid, "Owner", "Smith")
        Dim Pal As New Autodesk.AutoCAD.Windows.PaletteSet("EntDatFlt", "EntDatFlt", New Guid("196CBE4C-D1AE-4042-924A-693AC7542B5C"))
        Pal.Visible = True
        Dim Flt As New EntDataFloat()
        Pal.Add("EntDatFlt", Flt)
        Flt.Dock = DockStyle.Fill
        Try
            System.Windows.Forms.Application.DoEvents()
            Doc.Editor.SetImpliedSelection({Oid})
            Assert.Equal("(1) Objects Selected", Flt.StaLab.Text)
            Dim Row As DataGridViewRow = Flt.WrkGrd.Rows.Cast(Of DataGridViewRow).Single(Function(Rw) CStr(Rw.Cells(0).Value) = "Owner")
            Assert.Equal("Smith", CStr(Row.Cells(1).Value))
            Row.Cells(1).Value = "Jones"
            Flt.ObjSav.PerformClick()
            Assert.Equal("Jones", GetEntData(Doc, Oid)("Owner"))
        Finally
            Pal.Visible = False
            Flt.Dispose()
        End Try
    End Sub

    ' EntDatDrw: the rule "CLASS = A" with MTEXT "Class [CLASS]" draws "Class A" inside the square whose CLASS is A, nothing for the one whose CLASS is B.
    <Fact>
    Public Sub DrawFromRules()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim A As ObjectId = AddPoly(Doc, True, 0, 0, 10, 0, 10, 10, 0, 10)
        Dim B As ObjectId = AddPoly(Doc, True, 20, 0, 30, 0, 30, 10, 20, 10)
        SetEntData(Doc, A, "CLASS", "A")
        SetEntData(Doc, B, "CLASS", "B")
        HostIOFeed("ALL")
        Drive(New EntDataDraw(), Sub(F)
                                     F.DelOld.Checked = False
                                     F.PrcGrd.Rows.Add(True, "CLASS = A", "MTEXT", "Class [CLASS]", "", "", "", "", "", "")
                                     F.ObjSel.PerformClick()
                                     F.Accept.PerformClick()
                                 End Sub)
        Dim Txt As MText = AllOf(Of MText)(Doc).Single()
        Assert.Equal("Class A", Txt.Contents)
        Assert.Equal(New Point3d(5, 5, 0), R(Txt.Location))
    End Sub

    ' EntDatDrw Rotate in degrees, as for blocks: on the square 0,0 0,10 10,10 10,0 (first segment due north) the MTEXT rows
    ' rotated {ANGLE} and 90 both draw their text at a quarter turn, rotation pi/2.
    <Fact>
    Public Sub DrawMTextRotation()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim A As ObjectId = AddPoly(Doc, True, 0, 0, 0, 10, 10, 10, 10, 0)
        SetEntData(Doc, A, "CLASS", "A")
        HostIOFeed("ALL")
        Drive(New EntDataDraw(), Sub(F)
                                     F.DelOld.Checked = False
                                     F.PrcGrd.Rows.Add(True, "", "MTEXT", "[CLASS]1", "", "{ANGLE}", "", "", "", "")
                                     F.PrcGrd.Rows.Add(True, "", "MTEXT", "[CLASS]2", "", "90", "", "", "", "")
                                     F.ObjSel.PerformClick()
                                     F.Accept.PerformClick()
                                 End Sub)
        Dim Txs As List(Of MText) = AllOf(Of MText)(Doc)
        Assert.Equal(Math.PI / 2, Txs.Single(Function(M) M.Contents = "A1").Rotation, 9)
        Assert.Equal(Math.PI / 2, Txs.Single(Function(M) M.Contents = "A2").Rotation, 9)
    End Sub

    ' CivCmdUtils.NoteCommands (no command calls it): a multileader "Hello" converted Forward becomes a general note label with that text, and Reverse (Template) gives a multileader "Hello" back.
    <Fact>
    Public Sub NoteLabelsToAndFromMultileaders()
        Dim Doc As Document = TestHost.NewDrawing()
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Spc As BlockTableRecord = CType(T.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database), OpenMode.ForWrite), BlockTableRecord)
            SupExtBlockRec.AddMleader(Spc, New Point3d(0, 0, 0), New Point3d(10, 5, 0), "Hello")
            T.Commit()
        End Using
        HostIOFeed("Forward", "ALL")
        CivCmdUtils.NoteCommands()
        Assert.Empty(AllOf(Of MLeader)(Doc))
        Dim Nte As Autodesk.Civil.DatabaseServices.NoteLabel = AllOf(Of Autodesk.Civil.DatabaseServices.NoteLabel)(Doc).Single()
        Assert.Equal("Hello", Nte.GetTextComponentOverride(Nte.GetTextComponentIds()(0)))
        HostIOFeed("Reverse", "ALL", "Template")
        CivCmdUtils.NoteCommands()
        Assert.Empty(AllOf(Of Autodesk.Civil.DatabaseServices.NoteLabel)(Doc))
        Assert.Equal("Hello", AllOf(Of MLeader)(Doc).Single().MText.Text)
    End Sub

    ' LabTagCon Details: four general segment labels in tag mode (L7 at (60,0), L3 at (20,0), C2 at (80,0) on the guide
    ' (0,0)-(100,0), L9 off it at (50,40), from a drawing file as the host's tag numbering left them) and one in label mode
    ' (L5): the line tags report as 3, 7 and 9, the curve tag as 2, and the listed rows name the four tags only. Then, with
    ' Parameters 1/1/No, Follow on the guide numbers the tags on it in their order along it (L3 to L1, L7 to L2, C2 to C1)
    ' and lifts L9 above the old highest line tag 9 (L10), as a second Details lists.
    <Fact>
    Public Sub TagControlDetails()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Ids As ObjectId() = {AddPoly(Doc, False, 0, 0, 100, 0), AddPoly(Doc, False, 0, 15, 10, 15)}
        Dim Fil As String = IO.Path.Combine(IO.Path.GetTempPath(), "fig_" & Guid.NewGuid().ToString("N") & ".dwg")
        Doc.Database.SaveAs(Fil, DwgVersion.Current)
        Dim Txt As String = IO.File.ReadAllText(Fil)
        Dim Spc As String = SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database).Handle.ToString()
        Dim Last As String = Ids(1).Handle.ToString()
        Txt = Txt.Replace("  Entities[] = " & Last & vbLf, "  Entities[] = " & Last & vbLf & "  Entities[] = 100" & vbLf & "  Entities[] = 101" & vbLf & "  Entities[] = 102" & vbLf & "  Entities[] = 103" & vbLf & "  Entities[] = 104" & vbLf)
        Dim Tags As String() = {"L7", "L3", "C2", "L9", "L5"}, Anchors As String() = {"60,0", "20,0", "80,0", "50,40", "5,15"}
        For I As Integer = 0 To 4
            Txt &= "OBJECT " & (100 + I).ToString() & " Autodesk.Civil.DatabaseServices.GeneralSegmentLabel " & Spc & vbLf & "  FeatureId = " & Ids(I \ 4).Handle.ToString() & vbLf &
                   "  Anchor = " & Anchors(I) & ",0" & vbLf & "  TagText = """ & Tags(I) & """" & vbLf
        Next
        IO.File.WriteAllText(Fil, Txt)
        Dim Db As New Database(False, True)
        Db.ReadDwgFile(Fil, IO.FileShare.Read, True, "")
        Dim Doc2 As Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.AddDocument(Db, "Tags.dwg")
        ' The tag-mode line label style on the labels of the guide and L9; L5 keeps a style in label mode.
        Using T As Transaction = Db.TransactionManager.StartTransaction()
            Dim Sty As Autodesk.Civil.DatabaseServices.Styles.LabelStyleCollection = Autodesk.Civil.ApplicationServices.CivilDocument.GetCivilDocument(Db).Styles.LabelStyles.GeneralNoteLabelStyles
            Dim TagSty As ObjectId = Sty.Add("Tags"), LabSty As ObjectId = Sty.Add("Labels")
            CType(T.GetObject(TagSty, OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.Styles.LabelStyle).Properties.Label.DisplayMode.Value = Autodesk.Civil.DatabaseServices.Styles.LabelDisplayModeType.Tag
            Dim Lbls = AllOf(Of Autodesk.Civil.DatabaseServices.GeneralSegmentLabel)(Doc2)
            For Each L In Lbls
                CType(T.GetObject(L.ObjectId, OpenMode.ForWrite), Autodesk.Civil.DatabaseServices.GeneralSegmentLabel).LineLabelStyleId = If(L.FeatureId.Handle = Ids(1).Handle, LabSty, TagSty)
            Next
            T.Commit()
        End Using
        Dim OutOpt As String = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "AppGenSet", "TblOut", "List")
        HostIOFeed("Details", "List", "Parameters", "1", "1", "No", "Follow", Ids(0).Handle.ToString())
        Dim Out As String
        Try
            CivCmdUtils.TagControl()
            Out = TestHost.Output.ToString()
            HostIOFeed("Details", "List", "eXit")
            CivCmdUtils.TagControl()
        Finally
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "AppGenSet", "TblOut", OutOpt)
            IO.File.Delete(Fil)
        End Try
        Assert.Contains("DS> Line Tags: 3,7,9", Out)
        Assert.Contains("DS> Curve Tags: 2", Out)
        Assert.DoesNotContain("L5", Out)
        Assert.Matches("C2[^\n]*80\.00,0\.00", Out)
        Assert.Contains("DS> Select Linear Object:", Out)
        Assert.DoesNotContain("Invalid", Out)
        Dim Aft As String = TestHost.Output.ToString().Substring(Out.Length)
        Assert.Matches("C1 [^\n]*80\.00,0\.00", Aft)
        Assert.Matches("L1 [^\n]*20\.00,0\.00", Aft)
        Assert.Matches("L2 [^\n]*60\.00,0\.00", Aft)
        Assert.Matches("L10 [^\n]*50\.00,40\.00", Aft)
    End Sub

End Class
