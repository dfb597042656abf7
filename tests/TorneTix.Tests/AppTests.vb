Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.StandIn
Imports Microsoft.Win32
Imports TorneTix
Imports Application = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>The start: Initialize as the host calls it, the events it joins, the licence gate at the host prompt, the About box and every command once.</summary>
Public Class AppTests

    Private Shared ReadOnly Property DllPath As String
        Get
            Return IO.Path.GetDirectoryName(GetType(AppStartup).Assembly.Location) & "\TorneTix.dll"
        End Get
    End Property

    ' Initialize registered the plug-in for autoloading; a moved DLL gets its new LOADER path, and the menu and banner are there.
    <Fact>
    Public Sub InitializeRegistersForAutoloadAndFollowsAMovedDll()
        TestHost.NewDrawing()
        Dim KeyNam As String = SupExtEditor.ProductKeyFull(SupExtEditor.ActEdt) & "\Applications\C3DTools"
        Using Key As RegistryKey = Registry.CurrentUser.OpenSubKey(KeyNam, True)
            Assert.NotNull(Key)
            Assert.Equal(DllPath.ToUpper, Key.GetValue("LOADER").ToString.ToUpper)
            Assert.Equal(2, CInt(Key.GetValue("LOADCTRLS")))
            Assert.Equal(1, CInt(Key.GetValue("MANAGED")))
            Assert.NotNull(Key.GetValue("DESCRIPTION"))
            Key.SetValue("LOADER", "/elsewhere/TorneTix.dll")
        End Using

        Dim App As New AppStartup()
        App.Initialize()
        App.Terminate()
        Using Key As RegistryKey = Registry.CurrentUser.OpenSubKey(KeyNam)
            Assert.Equal(DllPath, Key.GetValue("LOADER").ToString)
        End Using
        Dim Out As String = TestHost.Output.ToString()
        Assert.Contains("*** C3DTools Autoloading Registration Updated ***", Out)
        Assert.Contains("DS> AlreMex C3DTools", Out)
        Assert.Contains(Application.LoadedMenus, Function(M) M.EndsWith("C3DTools.cuix"))
        Assert.True(IO.File.Exists(IO.Path.Combine(IO.Path.GetDirectoryName(DllPath), "C3DTools.cuix")))
    End Sub

    ' Loaded with no drawing open (the host's start page): Initialize still runs to its end without an editor, here
    ' refreshing the moved DLL's LOADER path, and throws nothing.
    <Fact>
    Public Sub InitializeRunsWithNoDrawingOpen()
        TestHost.NewDrawing()
        Dim KeyNam As String = SupExtEditor.ProductKeyFull(SupExtEditor.ActEdt) & "\Applications\C3DTools"
        Using Key As RegistryKey = Registry.CurrentUser.OpenSubKey(KeyNam, True)
            Key.SetValue("LOADER", "/elsewhere/TorneTix.dll")
        End Using
        For Each Doc As Document In Application.DocumentManager.Cast(Of Document)().ToList()
            Doc.CloseAndDiscard()
        Next
        Dim App As New AppStartup()
        App.Initialize()
        App.Terminate()
        Using Key As RegistryKey = Registry.CurrentUser.OpenSubKey(KeyNam)
            Assert.Equal(DllPath, Key.GetValue("LOADER").ToString)
        End Using
    End Sub

    Private Shared MovedTo As Point3d
    Private Shared MovedPnt As ObjectId

    ''' <summary>The test's own command: moves a COGO point the way a user's edit would.</summary>
    Public Shared Sub MovePointCommand()
        Using T As Transaction = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction()
            Dim P As CogoPoint = CType(T.GetObject(MovedPnt, OpenMode.ForWrite), CogoPoint)
            P.Easting = MovedTo.X : P.Northing = MovedTo.Y : P.Elevation = MovedTo.Z
            T.Commit()
        End Using
    End Sub

    ' A command that moves a COGO point linked (DSCS_LNKGEOUPD) to a line tagged PLG: CommandEnded runs ObjectUpdate and the line follows.
    <Fact>
    Public Sub CommandEndedUpdatesTheLinkedLine()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Db As Database = Doc.Database
        Dim PntA, PntB, LinId As ObjectId
        Using T As Transaction = Db.TransactionManager.StartTransaction()
            Dim Rat As RegAppTable = CType(T.GetObject(Db.RegAppTableId, OpenMode.ForWrite), RegAppTable)
            For Each Nam As String In {"DSCT_UPDATE", "DSCS_LNKGEOUPD"}
                If Not Rat.Has(Nam) Then Dim Rec As New RegAppTableRecord() With {.Name = Nam} : Rat.Add(Rec) : T.AddNewlyCreatedDBObject(Rec, True)
            Next
            PntA = CivilApplication.ActiveDocument.CogoPoints.Add(New Point3d(0, 0, 0), "A", False)
            PntB = CivilApplication.ActiveDocument.CogoPoints.Add(New Point3d(10, 0, 0), "B", False)
            Dim Ms As BlockTableRecord = CType(T.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Db), OpenMode.ForWrite), BlockTableRecord)
            Dim Lin As New Line(New Point3d(0, 0, 0), New Point3d(10, 0, 0))
            LinId = Ms.AppendEntity(Lin) : T.AddNewlyCreatedDBObject(Lin, True)
            Dim HndA As String = PntA.Handle.ToString, HndB As String = PntB.Handle.ToString
            Lin.XData = New ResultBuffer(New TypedValue(1001, "DSCT_UPDATE"), New TypedValue(1000, "PLG"), New TypedValue(1000, HndA), New TypedValue(1000, HndB))
            Dim Pa As CogoPoint = CType(T.GetObject(PntA, OpenMode.ForWrite), CogoPoint)
            Pa.XData = New ResultBuffer(New TypedValue(1001, "DSCS_LNKGEOUPD"), New TypedValue(1005, Lin.Handle))
            T.Commit()
        End Using

        Dim OldDyn As Boolean = AppSupport.AppDynUpd
        AppSupport.AppDynUpd = True
        MovedPnt = PntA : MovedTo = New Point3d(2, 3, 4)
        CommandRunner.Commands("TTXMOVEPNT") = New CommandRunner.CommandEntry With {.Name = "TTXMOVEPNT", .Method = GetType(AppTests).GetMethod("MovePointCommand")}
        Try
            CommandRunner.Execute("TTXMOVEPNT")
        Finally
            CommandRunner.Commands.Remove("TTXMOVEPNT")
            AppSupport.AppDynUpd = OldDyn
        End Try

        Using T As Transaction = Db.TransactionManager.StartTransaction()
            Dim Lin As Line = CType(T.GetObject(LinId, OpenMode.ForRead), Line)
            Assert.Equal(New Point3d(2, 3, 4), Lin.StartPoint)
            Assert.Equal(New Point3d(10, 0, 0), Lin.EndPoint)
        End Using
        Assert.Empty(AppSupport.AppUpdLst)
        Assert.False(AppSupport.AppUpdAct)
    End Sub

    ' FLO link: a source queued twice in one batch (the DSCS_LNKGEOUPD handler adds without a check) regenerates its
    ' target once: polyline (0,0)-(100,0), "L" 5 gives the offset 5 to the right, (0,-5)-(100,-5), under the target's id.
    <Fact>
    Public Sub ObjectUpdateRegeneratesALinkTwiceQueuedOnce()
        Dim Db As Database = TestHost.NewDrawing().Database
        Dim SrcId, TarId As ObjectId
        Using T As Transaction = Db.TransactionManager.StartTransaction()
            Dim Rat As RegAppTable = CType(T.GetObject(Db.RegAppTableId, OpenMode.ForWrite), RegAppTable)
            For Each Nam As String In {"DSCT_UPDATE", "DSCT_FEALNKOFS"}
                If Not Rat.Has(Nam) Then Dim Rec As New RegAppTableRecord() With {.Name = Nam} : Rat.Add(Rec) : T.AddNewlyCreatedDBObject(Rec, True)
            Next
            Dim Ms As BlockTableRecord = CType(T.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Db), OpenMode.ForWrite), BlockTableRecord)
            Dim Tar As New Line(New Point3d(0, 9, 0), New Point3d(100, 9, 0))
            TarId = Ms.AppendEntity(Tar) : T.AddNewlyCreatedDBObject(Tar, True)
            Dim Src As New Polyline()
            Src.AddVertexAt(0, New Point2d(0, 0), 0, 0, 0) : Src.AddVertexAt(1, New Point2d(100, 0), 0, 0, 0)
            SrcId = Ms.AppendEntity(Src) : T.AddNewlyCreatedDBObject(Src, True)
            Src.XData = New ResultBuffer(New TypedValue(1001, "DSCT_UPDATE"), New TypedValue(1000, "FLO"))
            Src.XData = New ResultBuffer(New TypedValue(1001, "DSCT_FEALNKOFS"), New TypedValue(1000, "1.0"), New TypedValue(1000, "L"),
                                         New TypedValue(1070, 1), New TypedValue(1040, 5.0), New TypedValue(1040, 0.0), New TypedValue(1000, Tar.Handle.ToString))
            T.Commit()
        End Using
        AppCommand.ObjectUpdate(New List(Of ObjectId) From {SrcId, SrcId})
        Using T As Transaction = Db.TransactionManager.StartTransaction()
            Dim Tar As Polyline = CType(T.GetObject(TarId, OpenMode.ForRead), Polyline)
            Assert.Equal({New Point3d(0, -5, 0), New Point3d(100, -5, 0)}, {Tar.StartPoint, Tar.EndPoint})
        End Using
    End Sub

    ' At the host prompt an Always command runs its job and a licensed one refuses.
    <Fact>
    Public Sub TheHostAppliesTheLicenceGate()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Hnd As String
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Ms As BlockTableRecord = CType(T.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database), OpenMode.ForWrite), BlockTableRecord)
            Dim Lin As New Line(New Point3d(0, 0, 0), New Point3d(5, 5, 0))
            Ms.AppendEntity(Lin) : T.AddNewlyCreatedDBObject(Lin, True)
            Hnd = Lin.Handle.ToString
            T.Commit()
        End Using
        HostIO.Feed({Hnd})
        CommandRunner.Execute("PickTest")
        CommandRunner.Execute("UpdSelLnk")
        CommandRunner.Execute("AliCnvEnt")
        CommandRunner.Execute("DrwBufZon")
        Dim Out As String = TestHost.Output.ToString()
        Assert.Contains("""AcDbLine"",""LINE""", Out)
        Assert.Contains("DS> No Updateable Objects Found !!!", Out)
        Assert.Contains("not licensed (module Alignment)", Out)
        Assert.Contains("not licensed (module NumShot)", Out)
        Assert.DoesNotContain("Error in", Out)
    End Sub

    ' GMGETKEY at the host prompt: the key its message box names (the MAC address) is on the clipboard.
    <Fact>
    Public Sub GetKeyPutsTheKeyOnTheClipboard()
        TestHost.NewDrawing()
        Clipboard.SetText("before")
        CommandRunner.Execute("GMGETKEY")
        Dim Key As String = DotNetSupp.GenSystem.GetMacAddress()
        Assert.Equal(12, Key.Length)
        Assert.Contains("[MsgBox] " & Key & ": Key Copied To Clipboard", TestHost.Output.ToString())
        Assert.Equal(Key, Clipboard.GetText())
    End Sub

    ' The About box: version, MAC address, the module list; a wrong-length code is refused, a 24-character one is stored and licenses nothing.
    <Fact>
    Public Sub AboutBoxTakesTheLicenceCode()
        TestHost.NewDrawing()
        FormDriver.Clear()
        ' The licence code's InputBox takes each code queued for it.
        For Each Code As String In {"SHORT", "ABCDEFGHIJKLMNOPQRSTUVWX"}
            FormDriver.OnNextDialog(Sub(Box As Form)
                                        AllControls(Box).OfType(Of TextBox)().First().Text = Code
                                        Box.DialogResult = DialogResult.OK
                                    End Sub)
        Next
        Dim Items As New List(Of String), Checked As Integer = -1, Mac As String = "", Ver As String = ""
        FormDriver.Drive(New AppAbout(), Sub(F As AppAbout)
                                             Ver = F.Controls.Find("PrdVer", True)(0).Text
                                             Mac = F.Controls.Find("PriMac", True)(0).Text
                                             Dim Lic As Button = CType(F.Controls.Find("ModLic", True)(0), Button)
                                             Lic.PerformClick()
                                             Assert.Contains("not 24 characters", TestHost.Output.ToString())
                                             Lic.PerformClick()
                                             Dim Lst As CheckedListBox = CType(F.Controls.Find("ModLst", True)(0), CheckedListBox)
                                             For Each It As Object In Lst.Items : Items.Add(It.ToString) : Next
                                             Checked = Lst.CheckedItems.Count
                                         End Sub)
        Assert.StartsWith("Version ", Ver)
        Assert.Equal(DotNetSupp.GenSystem.GetMacAddress, Mac)
        Assert.Equal({"Alignments", "Base", "GeoTech", "Parcels", "Points", "Sections", "Surfaces"}, Items)
        Assert.Equal(0, Checked)
        Assert.Equal("ABCDEFGHIJKLMNOPQRSTUVWX", CStr(DotNetSupp.GenRegistry.RegGetValue("C3DTools", "License", "Code", "")))
        Assert.Equal(0, AppLicense.SysLicValue)
        Assert.False(AppLicense.SysLicValidate(AppLicense.LicFlags.Surface))
    End Sub

    Private Shared Iterator Function AllControls(ByVal Parent As Control) As IEnumerable(Of Control)
        For Each C As Control In Parent.Controls
            Yield C
            For Each D As Control In AllControls(C) : Yield D : Next
        Next
    End Function

    ''' <summary>The TIN surfaces of the drawing by name, with their vertices.</summary>
    Private Shared Function SurfaceVertices(ByVal Db As Database) As Dictionary(Of String, List(Of Point3d))
        Dim Res As New Dictionary(Of String, List(Of Point3d))
        Using T As Transaction = Db.TransactionManager.StartTransaction()
            For Each Id As ObjectId In CivilApplication.ActiveDocument.GetSurfaceIds
                Dim Sur As Autodesk.Civil.DatabaseServices.TinSurface = TryCast(T.GetObject(Id, OpenMode.ForRead), Autodesk.Civil.DatabaseServices.TinSurface)
                If Sur IsNot Nothing Then Res(Sur.Name) = Sur.Vertices.Select(Function(V) V.Location).ToList()
            Next
        End Using
        Return Res
    End Function

    ' (dsmw_maketin '(file …) name min max) at the host prompt: an XYZ file of 6 points makes TIN "EG" of all six (no window,
    ' nil corners) and "EGW" of the 3 inside the window (4,4)-(11,11); a missing file answers nil, a short call reports an error.
    <Fact>
    Public Sub LispMakeTinAnswersAtThePrompt()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "tt-app2-" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(Dir)
        Dim Fil As String = IO.Path.Combine(Dir, "pts.xyz")
        IO.File.WriteAllLines(Fil, {"0 0 1", "10 0 2", "10 10 3", "0 10 4", "5 5 9", "6 8 7"})
        Try
            Assert.True(CommandRunner.Execute("(dsmw_maketin '(""" & Fil & """) ""EG"" nil nil)"))
            Assert.True(CommandRunner.Execute("(dsmw_maketin (list """ & Fil & """ """ & Dir & "/none.xyz"") ""EGW"" '(4 4 0) '(11.0 11.0 0))"))
            Assert.True(CommandRunner.Execute("(dsmw_maketin '(""" & Dir & "/none.xyz"") ""EGN"" '(0 0 0) '(1 1 0))"))
            Assert.True(CommandRunner.Execute("(dsmw_maketin ""EG"")"))
            Assert.True(CommandRunner.Execute("(dsmw_maketin '(""" & Fil & """"))
        Finally
            IO.Directory.Delete(Dir, True)
        End Try
        Dim Lines As String() = TestHost.Output.ToString().Split(ChrW(10)).Select(Function(L) L.Trim()).Where(Function(L) L <> "").ToArray()
        Assert.Equal({"T", "T", "nil", "; error: Index was outside the bounds of the array.", "; error: malformed list on input"}, Lines)
        Dim Surs As Dictionary(Of String, List(Of Point3d)) = SurfaceVertices(Doc.Database)
        Assert.Equal({"EG", "EGW"}, Surs.Keys.OrderBy(Function(K) K).ToArray())
        Assert.Equal(6, Surs("EG").Count)
        Assert.Equal({3.0, 7.0, 9.0}, Surs("EGW").Select(Function(P) P.Z).OrderBy(Function(Z) Z).ToArray())
    End Sub

    ' dsmw_maketin on three files of the points (0,0,1) (10,0,2) (10,10,3) (0,10,4): a LAS 1.4 file of point format 7
    ' (36-byte records, the colour after the GPS time), a LAS 1.2 file of format 2 with full 16-bit white (65535), and a
    ' tab-separated XYZ file: each makes a TIN of those four points.
    <Fact>
    Public Sub LispMakeTinReadsLasFormatsAndTabbedXyz()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "tt-app3-" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(Dir)
        Dim Pts As Double()() = {New Double() {0, 0, 1}, New Double() {10, 0, 2}, New Double() {10, 10, 3}, New Double() {0, 10, 4}}
        For Each Fmt As Byte In {7, 2}
            Dim Las As New LASzip.Net.laszip
            Las.clean()
            Las.header.version_minor = If(Fmt = 7, CByte(4), CByte(2))
            Las.header.point_data_format = Fmt
            Las.header.number_of_point_records = If(Fmt = 7, 0UI, 4UI)
            Las.header.extended_number_of_point_records = 4UL
            Assert.Equal(0, Las.open_writer(IO.Path.Combine(Dir, "f" & Fmt & ".las"), False))
            For Each P As Double() In Pts
                Las.set_coordinates(P)
                Las.point.rgb(0) = 65535 : Las.point.rgb(1) = 65535 : Las.point.rgb(2) = 65535
                Las.write_point()
            Next
            Las.close_writer()
        Next
        IO.File.WriteAllLines(IO.Path.Combine(Dir, "tab.xyz"), Pts.Select(Function(P) String.Join(vbTab, P)).ToArray())
        Try
            For Each Nam As String In {"f7.las", "f2.las", "tab.xyz"}
                Assert.True(CommandRunner.Execute("(dsmw_maketin '(""" & IO.Path.Combine(Dir, Nam) & """) """ & Nam.Replace(".", "") & """ nil nil)"))
            Next
        Finally
            IO.Directory.Delete(Dir, True)
        End Try
        Dim Surs As Dictionary(Of String, List(Of Point3d)) = SurfaceVertices(Doc.Database)
        For Each Nam As String In {"f7las", "f2las", "tabxyz"}
            Assert.True(Surs.ContainsKey(Nam), TestHost.Output.ToString())
            Assert.Equal({"0,0,1", "0,10,4", "10,0,2", "10,10,3"}, Surs(Nam).Select(Function(P) String.Format(Globalization.CultureInfo.InvariantCulture, "{0:0.##},{1:0.##},{2:0.##}", P.X, P.Y, P.Z)).OrderBy(Function(S) S).ToArray())
        Next
    End Sub

    ' A transparent command typed inside another command's prompt runs there (here UC, which the licence check refuses) and
    ' the outer command resumes with the next answer; a command not marked transparent is refused inside a prompt.
    <Fact>
    Public Sub TransparentCommandRunsInsideAPrompt()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Hnd As String
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Ms As BlockTableRecord = CType(T.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Doc.Database), OpenMode.ForWrite), BlockTableRecord)
            Dim Lin As New Line(New Point3d(0, 0, 0), New Point3d(5, 5, 0))
            Ms.AppendEntity(Lin) : T.AddNewlyCreatedDBObject(Lin, True)
            Hnd = Lin.Handle.ToString
            T.Commit()
        End Using
        HostIO.Feed({"'UC", "'AliCnvEnt", Hnd})
        CommandRunner.Execute("PickTest")
        Dim Out As String = TestHost.Output.ToString()
        Dim Ran As Integer = Out.IndexOf("not licensed (module NumShot)")
        Assert.True(Ran > 0, Out)
        Assert.True(Out.IndexOf(">>") < Ran)
        Assert.True(Out.IndexOf("Resuming PICKTEST command.") > Ran)
        Assert.Contains("** That command may not be invoked transparently **", Out)
        Assert.True(Out.IndexOf("""AcDbLine"",""LINE""") > Out.IndexOf("Resuming PICKTEST command."))
        Assert.DoesNotContain("Error in", Out)
    End Sub

    ' SurCatRep at the host prompt in a drawing without catchments: the dialog opens, says so, writes its report (title,
    ' drawing header, the Name column and no rows) into the browser's page and closes: the wait on the browser ends.
    <Fact>
    Public Sub CatchmentReportFinishes()
        Dim Doc As Document = TestHost.NewDrawing()
        FormDriver.Clear()
        Dim HtmFil As String = IO.Path.GetTempPath + "tempfile.htm"
        If IO.File.Exists(HtmFil) Then IO.File.Delete(HtmFil)
        Dim Title As String = ""
        FormDriver.OnNextDialog(Sub(F As Form) Title = F.Text)
        CommandRunner.Execute("SurCatRep")
        Dim Out As String = TestHost.Output.ToString()
        Assert.Contains("DS> No Catchment Objects Found !!!", Out)
        Assert.DoesNotContain("Error in", Out)
        Assert.Equal("C3DTools Catchment Report", Title)
        Dim Htm As String = IO.File.ReadAllText(HtmFil)
        Assert.Contains("<title>Catchment Detail Report</title>", Htm)
        Assert.Contains("Drawing:", Htm)
        Assert.Contains("&nbsp;Name&nbsp;", Htm)
        Assert.DoesNotContain("<td>", Htm.Substring(Htm.IndexOf("&nbsp;Name&nbsp;")))
        Assert.EndsWith("</body></html>", Htm)
    End Sub

    ' The options dialog shows the C3DTools tab (CivOptions); its OK saves the settings through MapDefault.
    <Fact>
    Public Sub OptionsTabSavesThroughMapDefault()
        TestHost.NewDrawing()
        FormDriver.Clear()
        Dim Tpl As String = "STA " & Now.Ticks.ToString
        FormDriver.OnNextDialog(Sub(F As Form)
                                    Dim Opt As Control = AllControls(F).First(Function(C) TypeOf C Is CivOptions)
                                    AllControls(Opt).First(Function(C) C.Name = "StaTxt").Text = Tpl
                                    CType(AllControls(Opt).First(Function(C) C.Name = "DynUpd"), CheckBox).Checked = True
                                    CType(AllControls(F).First(Function(C) C.Name = "OK"), Button).PerformClick()
                                End Sub)
        Dim OldTpl As String = MapDefault.AliStaTpl, OldDyn As Boolean = MapDefault.GenDynUpd, OldApp As Boolean = AppSupport.AppDynUpd
        Try
            Assert.Equal(DialogResult.OK, Application.ShowOptionsDialog())
            Assert.Equal(Tpl, MapDefault.AliStaTpl)
            Assert.True(MapDefault.GenDynUpd)
            Assert.True(AppSupport.AppDynUpd)
        Finally
            MapDefault.AliStaTpl = OldTpl : MapDefault.GenDynUpd = OldDyn : AppSupport.AppDynUpd = OldApp
        End Try
    End Sub

    ' Each form whose designer reads image keys from its .resx opens (and closes) without failing for want of a resource.
    <Fact>
    Public Sub FormsWithResxKeysOpen()
        TestHost.NewDrawing()
        FormDriver.Clear()
        Dim Failed As New List(Of String)
        For Each Make As Func(Of Form) In New Func(Of Form)() {Function() New CrvCalcDia(), Function() New DisOrdByLayer(), Function() New ParObjData(), Function() New PntDwgImport(),
                                                         Function() New AppAbout(), Function() New GeoBoreEditor(), Function() New PntEditTransform(), Function() New SurReview(), Function() New SurVolumeIncr()}
            Try
                FormDriver.Drive(Make(), Sub(F As Form) F.Close())
            Catch Ex As Exception
                Failed.Add(Ex.ToString)
            End Try
        Next
        Assert.Empty(Failed)
    End Sub

    ''' <summary>Commands whose job waits on what the stand-in can't answer, left out of the run below: none.</summary>
    Private Shared ReadOnly Waits As String() = {}

    ' Every registered command once at the host prompt with its first prompts cancelled: none throws out of the host.
    <Fact>
    Public Sub EveryCommandAnswersAtThePrompt()
        Dim Thrown As New List(Of String)
        ' A window the program shows itself (a common file or folder dialog, a form's own ShowDialog) is cancelled after a second, as a user would.
        Dim Seen As New Dictionary(Of Form, Integer)
        Dim Closer As New Timer With {.Interval = 5}
        AddHandler Closer.Tick, Sub()
                                    For Each F As Form In Windows.Forms.Application.OpenForms.Cast(Of Form)().ToList()
                                        If F.GetType.Name.Contains("MessageBox") OrElse Not F.Visible Then Continue For
                                        If Not F.Modal Then Seen(F) = 0 : Continue For
                                        Seen(F) = If(Seen.ContainsKey(F), Seen(F), 0) + 1
                                        If Seen(F) > 200 Then F.DialogResult = DialogResult.Cancel
                                    Next
                                End Sub
        Closer.Start()
        For Each Nam As String In CommandRunner.Commands.Keys.ToList()
            If Waits.Contains(Nam, StringComparer.OrdinalIgnoreCase) Then Continue For
            TestHost.NewDrawing()
            FormDriver.Clear()
            CommandRunner.Execute(Nam)
            ' The forms the command left open or undisposed are disposed here, on the window thread, not later by the finalizer.
            For Each F As Form In Seen.Keys.ToList() : If Not F.IsDisposed Then F.Dispose()
            Next : Seen.Clear()
            Dim Out As String = TestHost.Output.ToString()
            If Out.Contains("Error in " & Nam) Then Thrown.Add(Nam & ": " & Out.Substring(Out.IndexOf("Error in ")).Split(ChrW(10))(0))
        Next
        Closer.Stop()
        ' The forms the commands left undisposed are finalized now, while the display is up, the window thread answering their calls.
        GC.Collect()
        Dim Finals As Threading.Tasks.Task = Threading.Tasks.Task.Run(Sub() GC.WaitForPendingFinalizers())
        Dim Until As Date = Now.AddSeconds(60)
        While Not Finals.IsCompleted AndAlso Now < Until
            Windows.Forms.Application.DoEvents() : Threading.Thread.Sleep(10)
        End While
        Assert.True(Thrown.Count = 0, String.Join(vbLf, Thrown))
    End Sub

    Private Shared HovAt As Point3d

    ''' <summary>The test's own stand-in for the host's PLINE: the cursor hovers at HovAt twice while it runs.</summary>
    Public Shared Sub HoverCommand()
        Dim Edt As Autodesk.AutoCAD.EditorInput.Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Edt.MoveCursor(HovAt)
        Edt.MoveCursor(HovAt)
    End Sub

    ''' <summary>The transient graphics the host shows now.</summary>
    Private Shared Function Transients() As Integer
        Return Autodesk.AutoCAD.GraphicsInterface.TransientManager.CurrentTransientManager.Transients.Count
    End Function

    ' Point pump on (what HPP sets): hovering twice over COGO point 5,6,7 during PLINE sends "5,6" to the command line once and remembers the point.
    <Fact>
    Public Sub HoverPumpsTheCogoPointIntoPline()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim PntId As ObjectId
        Using T As Transaction = Doc.Database.TransactionManager.StartTransaction()
            PntId = CivilApplication.ActiveDocument.CogoPoints.Add(New Point3d(5, 6, 7), "HOV", False)
            T.Commit()
        End Using
        Dim OldHov As Boolean = AppSupport.AppHovPnt
        AppSupport.AppHovPnt = True : AppSupport.AppLstOid = Nothing
        HovAt = New Point3d(5, 6, 0)
        CommandRunner.Commands("PLINE") = New CommandRunner.CommandEntry With {.Name = "PLINE", .Method = GetType(AppTests).GetMethod("HoverCommand")}
        Try
            CommandRunner.Execute("PLINE")
        Finally
            CommandRunner.Commands.Remove("PLINE")
            AppSupport.AppHovPnt = OldHov
        End Try
        Dim Out As String = TestHost.Output.ToString()
        Assert.Equal(1, Out.Split({vbLf}, StringSplitOptions.None).Count(Function(L) L.TrimEnd() = "Command: 5,6"))
        Assert.Equal(PntId, AppSupport.AppLstOid)
        AppSupport.AppLstOid = Nothing
    End Sub

    ' Hover triangle on (AppHovTri, surface HOVTIN z = 100 + y): at 2,2 the tip reads "SimpleTin: 102.00" and the triangle is drawn; off the surface the drawing is cleared.
    <Fact>
    Public Sub HoverShowsTheTinTriangle()
        Dim Doc As Document = TestHost.NewDrawing()
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Dim Sur As TinSurface = CType(Tr.GetObject(TinSurface.Create(Doc.Database, "HOVTIN"), OpenMode.ForWrite), TinSurface)
            Sur.AddVertices(New Point3dCollection({New Point3d(0, 0, 100), New Point3d(10, 0, 100), New Point3d(0, 10, 110)}))
            Tr.Commit()
        End Using
        Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
            Surfaces.Activate("HOVTIN")
            Tr.Commit()
        End Using
        Dim Tips As New List(Of String)
        Dim Tip As Autodesk.AutoCAD.EditorInput.PointMonitorEventHandler = Sub(S, E) Tips.Add(E.ToolTipText)
        AddHandler Doc.Editor.PointMonitor, Tip
        Dim Before As Integer = Transients()
        AppSupport.AppHovTri = True : AppSupport.AppHovSur = "HOVTIN"
        Try
            Doc.Editor.MoveCursor(New Point3d(2, 2, 0))
            Assert.True(Transients() >= Before + 4)
            Doc.Editor.MoveCursor(New Point3d(50, 50, 0))
        Finally
            AppSupport.AppHovTri = False : AppSupport.AppHovSur = ""
            RemoveHandler Doc.Editor.PointMonitor, Tip
        End Try
        Assert.Equal("SimpleTin: 102.00", Tips(0))
        Assert.Equal(0, Transients())
    End Sub

    ''' <summary>The test's own command that does nothing (stands for REGENALL and other host commands).</summary>
    Public Shared Sub NoCommand()
    End Sub

    ' CommandWillStart: REGENALL clears the transient line; another command with dynamic updates on empties the update list.
    <Fact>
    Public Sub CommandStartClearsGraphicsAndUpdates()
        Dim Doc As Document = TestHost.NewDrawing()
        SupExtEditor.DrawLine(SupExtEditor.ActEdt, New Point3d(0, 0, 0), New Point3d(1, 1, 0), 1)
        Assert.True(Transients() > 0)
        Dim OldDyn As Boolean = AppSupport.AppDynUpd
        For Each Nam As String In {"REGENALL", "TTXNOCMD"}
            CommandRunner.Commands(Nam) = New CommandRunner.CommandEntry With {.Name = Nam, .Method = GetType(AppTests).GetMethod("NoCommand")}
        Next
        Try
            CommandRunner.Execute("REGENALL")
            Assert.Equal(0, Transients())
            AppSupport.AppDynUpd = True
            AppSupport.AppUpdLst.Add(Doc.Database.BlockTableId)
            CommandRunner.Execute("TTXNOCMD")
            Assert.Empty(AppSupport.AppUpdLst)
        Finally
            CommandRunner.Commands.Remove("REGENALL") : CommandRunner.Commands.Remove("TTXNOCMD")
            AppSupport.AppDynUpd = OldDyn : AppSupport.AppUpdLst.Clear()
        End Try
    End Sub

    ' DocumentToBeDestroyed: closing the drawing clears the transient line, and edits of its tagged line are no longer queued.
    <Fact>
    Public Sub ClosingTheDrawingUnhooksIt()
        Dim Doc As Document = TestHost.NewDrawing()
        Dim Db As Database = Doc.Database
        Dim LinId As ObjectId
        Using T As Transaction = Db.TransactionManager.StartTransaction()
            Dim Rat As RegAppTable = CType(T.GetObject(Db.RegAppTableId, OpenMode.ForWrite), RegAppTable)
            Dim Rec As New RegAppTableRecord() With {.Name = "DSCT_UPDATE"} : Rat.Add(Rec) : T.AddNewlyCreatedDBObject(Rec, True)
            Dim Ms As BlockTableRecord = CType(T.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(Db), OpenMode.ForWrite), BlockTableRecord)
            Dim Lin As New Line(New Point3d(0, 0, 0), New Point3d(10, 0, 0))
            LinId = Ms.AppendEntity(Lin) : T.AddNewlyCreatedDBObject(Lin, True)
            Lin.XData = New ResultBuffer(New TypedValue(1001, "DSCT_UPDATE"), New TypedValue(1000, "PLG"))
            T.Commit()
        End Using
        Dim Touch As Action = Sub()
                                  Using T As Transaction = Db.TransactionManager.StartTransaction()
                                      T.GetObject(LinId, OpenMode.ForWrite)
                                      T.Commit()
                                  End Using
                              End Sub
        SupExtEditor.DrawLine(SupExtEditor.ActEdt, New Point3d(0, 0, 0), New Point3d(1, 1, 0), 1)
        Dim OldDyn As Boolean = AppSupport.AppDynUpd
        AppSupport.AppDynUpd = True
        Try
            Touch()
            Assert.Equal({LinId}, AppSupport.AppUpdLst.ToArray())
            AppSupport.AppUpdLst.Clear()
            Doc.CloseAndDiscard()
            Assert.Equal(0, Transients())
            Touch()
            Assert.Empty(AppSupport.AppUpdLst)
        Finally
            AppSupport.AppDynUpd = OldDyn : AppSupport.AppUpdLst.Clear()
        End Try
    End Sub

    ' Terminate: the temporary files queued in AppDelLst are deleted at unload.
    <Fact>
    Public Sub TerminateDeletesTheQueuedFiles()
        TestHost.NewDrawing()
        Dim Tmp As String = IO.Path.GetTempFileName()
        AppSupport.AppDelLst.Add(Tmp)
        Try
            Dim App As New AppStartup()
            App.Terminate()
        Finally
            AppSupport.AppDelLst.Remove(Tmp)
        End Try
        Assert.False(IO.File.Exists(Tmp))
    End Sub

End Class
