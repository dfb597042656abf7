Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.StandIn
Imports TorneTix
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>The General area, its linetype and symbol jobs (GenLtpMan, GenSymMan): one test a job, then the rules they rest on.</summary>
Public Class GeneralDialogTests

    Private Shared Function Linetype(ByVal Doc As Document, ByVal Name As String) As LinetypeTableRecord
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Ltt As LinetypeTable = CType(T.GetObject(Doc.Database.LinetypeTableId, OpenMode.ForRead), LinetypeTable)
            Dim Rec As LinetypeTableRecord = If(Ltt.Has(Name), CType(T.GetObject(Ltt(Name), OpenMode.ForRead), LinetypeTableRecord), Nothing)
            T.Commit()
            Return Rec
        End Using
    End Function

    Private Shared Sub TextLinetype(ByVal Txt As String)
        FormDriver.OnNextDialog(Sub(F)
                                    Dim Frm As GenLtpMan = CType(F, GenLtpMan)
                                    Frm.UseTxt.Checked = True
                                    Frm.TxtStr.Text = Txt
                                    Frm.Accept.PerformClick()
                                    Frm.Close()
                                End Sub)
        Using Dlg As New GenLtpMan()
            AcApp.ShowModalDialog(Dlg)
        End Using
    End Sub

    ' GenLtpMan from typed text: "GAS" in style Standard gives linetype GAS, a 3.0 dash and a gap of 0.185 a letter
    ' carrying the text; the pattern is their absolute sum, 3.0 + 0.555 = 3.555.
    <Fact>
    Public Sub TextLinetypeCreated()
        Dim Doc As Document = TestHost.NewDrawing()
        TextLinetype("GAS")
        Dim Rec As LinetypeTableRecord = Linetype(Doc, "GAS")
        Assert.NotNull(Rec)
        Assert.Equal(2, Rec.NumDashes)
        Assert.Equal(3.0, Rec.DashLengthAt(0), 9)
        Assert.Equal(-0.555, Rec.DashLengthAt(1), 9)
        Assert.Equal("GAS", Rec.TextAt(0))
        Assert.Equal(3.555, Rec.PatternLength, 9)
    End Sub

    ' GenLtpMan: the same text again says the linetype exists; a slash is stored as FS in the name, and "W/S" a second
    ' time finds WFSS, the name the first made.
    <Fact>
    Public Sub TextLinetypeRules()
        Dim Doc As Document = TestHost.NewDrawing()
        TextLinetype("W/S")
        TextLinetype("W/S")
        Assert.NotNull(Linetype(Doc, "WFSS"))
        TextLinetype("GAS")
        TextLinetype("GAS")
        Assert.Contains("Text Linetype Exists", FiguresTests.Out())
        TextLinetype("  ")
        Assert.Contains("No Text Specified", FiguresTests.Out())
    End Sub

    ' GenLtpMan from the symbol catalogue: Bomb checked gives linetype Bomb, three dashes, its Wingdings character "M" on
    ' the middle one, in a new WINGDINGS text style (the font file is missing here, which is said).
    <Fact>
    Public Sub SymbolLinetypeCreated()
        Dim Doc As Document = TestHost.NewDrawing()
        FormDriver.OnNextDialog(Sub(F)
                                    Dim Frm As GenLtpMan = CType(F, GenLtpMan)
                                    Frm.UseSym.Checked = True
                                    Frm.SymLst.SetItemChecked(Frm.SymLst.Items.IndexOf("Bomb"), True)
                                    Frm.Accept.PerformClick()
                                End Sub)
        Using Dlg As New GenLtpMan()
            AcApp.ShowModalDialog(Dlg)
        End Using
        Dim Rec As LinetypeTableRecord = Linetype(Doc, "Bomb")
        Assert.NotNull(Rec)
        Assert.Equal(3, Rec.NumDashes)
        Assert.Equal("M", Rec.TextAt(1))
        Assert.Equal({0.5, -0.1, -0.1}, {Rec.DashLengthAt(0), Rec.DashLengthAt(1), Rec.DashLengthAt(2)})
        Assert.Equal(0.7, Rec.PatternLength, 9)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Assert.True(CType(T.GetObject(Doc.Database.TextStyleTableId, OpenMode.ForRead), TextStyleTable).Has("WINGDINGS"))
            T.Commit()
        End Using
        Assert.Contains("Font File [", FiguresTests.Out())
    End Sub

    ' GenSymMan: a library served by the symbol library responder started as the README says (TORNETIX_SYMLIB) holding Trees/oak.dwg, downloaded
    ' into an empty symbol folder: the folder gets Trees/oak.dwg, the list shows Trees and the grid oak.
    <Fact>
    Public Sub SymbolLibraryDownload()
        TestHost.NewDrawing()
        Dim Root As String = IO.Path.Combine(IO.Path.GetTempPath(), "drw-sym-" & Guid.NewGuid().ToString("N"))
        Dim LibDir As String = IO.Path.Combine(Root, "lib")
        Dim Sym As String = IO.Path.Combine(Root, "sym")
        IO.Directory.CreateDirectory(IO.Path.Combine(LibDir, "Trees"))
        IO.Directory.CreateDirectory(Sym)
        Using Db As New Database(True, True)
            Db.SaveAs(IO.Path.Combine(LibDir, "Trees", "oak.dwg"), DwgVersion.Current)
        End Using
        Dim Old As Object = DotNetSupp.GenRegistry.RegGetValue("C3DTools", "GenSymMan", "SymFol", "")
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", "GenSymMan", "SymFol", Sym)
        Try
            Using Srv As New Responder("SymbolLibrary", "TORNETIX_SYMLIB", LibDir), Frm As New Form, Pal As New GenSymMan
                Frm.Controls.Add(Pal) : Frm.Show()
                FormDriver.AnswerNextMessageBox(DialogResult.OK)
                Pal.WebLod.PerformClick()
                Assert.True(IO.File.Exists(IO.Path.Combine(Sym, "Trees", "oak.dwg")))
                Assert.Equal({"Trees"}, Pal.FolLst.Items.Cast(Of String)().ToArray())
                Assert.Equal("oak", CStr(Pal.FilGrd(1, 0).Value))
                Frm.Close()
                Srv.Dispose()
                Assert.Contains("GET /patches/symbols.zip", Srv.Requests)
            End Using
        Finally
            DotNetSupp.GenRegistry.RegPutValue("C3DTools", "GenSymMan", "SymFol", Old)
        End Try
    End Sub

    ' GenDwgSearch (no command opens it): a folder with a drawing holding alignment "Main Street", an empty one and a bad.dwg
    ' that is no drawing, searched for alignment names containing "main" in *.dwg files: bad.dwg is said to be skipped and
    ' the search goes on, one result row, the first drawing, naming the match.
    <Fact>
    Public Sub DrawingSearchFindsAlignment()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "drw-dwg-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(Dir)
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Autodesk.Civil.DatabaseServices.Alignment.Create(Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument, "Main Street", "", "0", "Standard", "Standard")
            T.Commit()
        End Using
        Doc.Database.SaveAs(IO.Path.Combine(Dir, "roads.dwg"), DwgVersion.Current)
        Using Db As New Database(True, True)
            Db.SaveAs(IO.Path.Combine(Dir, "empty.dwg"), DwgVersion.Current)
        End Using
        IO.File.WriteAllText(IO.Path.Combine(Dir, "bad.dwg"), "not a drawing")
        Dim Rows As New List(Of String)
        FormDriver.OnNextDialog(Sub(F)
                                    Dim Frm As GenDwgSearch = CType(F, GenDwgSearch)
                                    Frm.SrcTab.SelectedIndex = 0
                                    Frm.TopFol.Text = Dir
                                    For I As Integer = 0 To Frm.ExtLst.Items.Count - 1
                                        Frm.ExtLst.SetItemChecked(I, CStr(Frm.ExtLst.Items(I)).EndsWith("(*.dwg)"))
                                    Next
                                    Frm.AliTxt.Text = "main"
                                    Frm.AliNam.Checked = True
                                    Frm.Accept.PerformClick()
                                    For Each R As DataGridViewRow In Frm.ResGrd.Rows
                                        If Not R.IsNewRow Then Rows.Add(CStr(R.Cells(0).Value) & ": " & CStr(R.Cells(1).Value))
                                    Next
                                    Frm.Close()
                                End Sub)
        Using Dlg As New GenDwgSearch()
            AcApp.ShowModalDialog(Dlg)
        End Using
        Assert.Equal({"roads: Alignment Name [Main Street] Match"}, Rows.ToArray())
        Assert.Contains("DS> Skipped, ", FiguresTests.Out())
    End Sub

    ' GenDwgSearch with no extension checked: "No File Extensions Checked" and no rows.
    <Fact>
    Public Sub DrawingSearchNeedsExtension()
        TestHost.NewDrawing()
        FormDriver.OnNextDialog(Sub(F)
                                    Dim Frm As GenDwgSearch = CType(F, GenDwgSearch)
                                    Frm.SrcTab.SelectedIndex = 0
                                    For I As Integer = 0 To Frm.ExtLst.Items.Count - 1
                                        Frm.ExtLst.SetItemChecked(I, False)
                                    Next
                                    Frm.Accept.PerformClick()
                                    Assert.Equal(0, Frm.ResGrd.Rows.Cast(Of DataGridViewRow)().Count(Function(R) Not R.IsNewRow))
                                    Frm.Close()
                                End Sub)
        Using Dlg As New GenDwgSearch()
            AcApp.ShowModalDialog(Dlg)
        End Using
        Assert.Contains("No File Extensions Checked", FiguresTests.Out())
    End Sub

End Class
