' Sets up the AutoCAD/Civil 3D extension when the assembly loads. It registers the assembly for
' autoloading under the current user's product key, loads the partial menu if it is missing, and
' hooks application, document, system-variable and options-dialog events. During a command, the
' per-document handlers queue modified objects in AppSupport.AppUpdLst through ObjOpenForMod;
' CmdStarted empties that list first, and CmdEnded passes it to ObjectUpdate. The PointMonitor
' handler draws hover feedback for Cogo points and surface triangles, and keeps the last hovered
' object or triangle in AppSupport so repeated mouse moves over the same item are skipped. Options
' are stored in MapDefault and copied into and out of one shared options control.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.Civil.DatabaseServices
Imports DotNetSupp
Imports Microsoft.Win32
Imports System.IO
Imports System.Runtime.InteropServices

<Assembly: ExtensionApplication(GetType(TorneTix.AppStartup))>
Public Class AppStartup
    Implements IExtensionApplication

    ''' <summary>
    ''' Single options control shared by every display of the Options dialog: AppOptionDialogSub
    ''' reloads its values each time, and OptAcc reads them back.
    ''' </summary>
    Private Shared ReadOnly AppOptDia As New CivOptions

    Public Sub Initialize() Implements IExtensionApplication.Initialize
        Dim AppPath As String = My.Application.Info.DirectoryPath & "\"
        Dim LoaDesc As String = My.Application.Info.Description
        Dim LoaComm As String = AppPath & My.Application.Info.AssemblyName & ".dll"
        Dim AppName, AppExt, ThsKey, AppChk As String
        Dim KeyOk As Boolean, NumBit As Integer
        '
        ThsKey = ActEdt.ProductKeyFull & "\Applications\C3DTools"
        ' A missing Description value returns the Nothing default and triggers a first-time
        ' registration; registry value names are case-insensitive, so "DESCRIPTION" written below
        ' satisfies this check on later loads.
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & ThsKey, "Description", Nothing) = Nothing Then
            Dim ThsReg As RegistryKey = Nothing
            ThsReg = Registry.CurrentUser.CreateSubKey(ThsKey)
            ThsReg.SetValue("DESCRIPTION", LoaDesc, RegistryValueKind.String)
            ThsReg.SetValue("LOADER", LoaComm, RegistryValueKind.String)
            ' LOADCTRLS 2 asks AutoCAD to load the assembly at startup, and MANAGED 1 marks it as
            ' a .NET assembly.
            ThsReg.SetValue("LOADCTRLS", 2, RegistryValueKind.DWord)
            ThsReg.SetValue("MANAGED", 1, RegistryValueKind.DWord)
            ThsReg.Close()
            Dim msgd As String = vbCr & "*** C3DTools Registered for Autoloading ***" & vbCrLf
            Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(msgd)
        Else
            Dim ThsReg As RegistryKey = Registry.CurrentUser.OpenSubKey(ThsKey, True)
            ' Compared case-insensitively, so only a real change of assembly location rewrites
            ' LOADER; a matching path leaves the registry untouched.
            If ThsReg.GetValue("LOADER").ToString.ToUpper = LoaComm.ToUpper Then
            Else
                ThsReg.SetValue("LOADER", LoaComm, RegistryValueKind.String)
                Dim msgd As String = vbCr & "*** C3DTools Autoloading Registration Updated ***" & vbCrLf
                Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(msgd)
            End If
            ThsReg.Close()
        End If
        '
        AppChk = "C3DTools"
        KeyOk = False
        ' Major version 17 uses the older .cui menu format; every other version gets .cuix.
        AppExt = IIf(Core.Application.Version.Major = 17, ".cui", ".cuix")
        For Each obj In Application.AcadApplication.MenuGroups
            If obj.Name.ToUpper = AppChk.ToUpper Then
                KeyOk = True
                Exit For
            End If
        Next
        ' The menu is loaded only when no loaded menu group already has this name, so reloading
        ' the assembly does not add the menu twice.
        If Not KeyOk Then
            Application.LoadPartialMenu(AppPath & AppChk & AppExt)
        End If
        AddHandler Application.DisplayingOptionDialog, AddressOf AppOptionDialogSub
        AddHandler Core.Application.DocumentManager.DocumentCreated, AddressOf DocCreated
        AddHandler Core.Application.DocumentManager.DocumentBecameCurrent, AddressOf DocActivated
        AddHandler Core.Application.DocumentManager.DocumentToBeDestroyed, AddressOf DocDestroyed
        AppSupport.AppOvrObj = New RegenOverrule
        AddHandler Core.Application.SystemVariableChanged, AddressOf SysVarChanged
        AppSupport.AppUseBlu = VersionNum(ActEdt) >= 23.1 ' AutoCAD 2023
        ' The document that is already active gets its handlers here; documents opened later get
        ' them through DocCreated.
        AddDocEvents(Core.Application.DocumentManager.MdiActiveDocument)
        AppName = IIf("C3DTools".StartsWith("C3D"), "Civil3D", ProductName(ActEdt))
        ' Pointer size in bits, e.g. an 8-byte IntPtr gives 64 and a 4-byte one gives 32.
        NumBit = Marshal.SizeOf(GetType(IntPtr)) * 8
        '
        EchoString(ActEdt,
                   "DS> AlreMex C3DTools " & My.Application.Info.Version.Major.ToString & "." & My.Application.Info.Version.Minor.ToString & " (" & NumBit.ToString & "bit) for " & AppName & " Loaded.", True)
        SetHelpFile(ActEdt, "Combined")
    End Sub

    Public Sub Terminate() Implements IExtensionApplication.Terminate
        RemoveHandler Application.DisplayingOptionDialog, AddressOf AppOptionDialogSub
        ' File.Delete does not throw for a file that no longer exists, so entries already removed
        ' are harmless.
        If AppSupport.AppDelLst.Count > 0 Then
            For Each FilDel In AppSupport.AppDelLst
                File.Delete(FilDel)
            Next
        End If
    End Sub

    Private Sub AddDocEvents(ByVal UseDoc As Autodesk.AutoCAD.ApplicationServices.Document)
        ' Attaches the command, modify and hover handlers that the rest of this class relies on,
        ' so every document passed here takes part in the update queue and hover feedback.
        Dim DwgBas As Point3d, AppIcn As TrayItem, TheWin As TrayItemBubbleWindow, DwnNam As String
        If Not UseDoc.Database Is Nothing Then
            AddHandler UseDoc.CommandWillStart, AddressOf CmdStarted
            AddHandler UseDoc.CommandEnded, AddressOf CmdEnded
            AddHandler UseDoc.Database.ObjectOpenedForModify, AddressOf ObjOpenForMod
            AddHandler UseDoc.Editor.PointMonitor, AddressOf HovCallBack
            DwgBas = Core.Application.GetSystemVariable("INSBASE")
            ' When the DisDwgWrn option is on, a tray icon and bubble report the drawing name and
            ' its INSBASE point.
            If DwgBas.IsValid AndAlso MapDefault.DisDwgWrn Then
                DwnNam = Core.Application.GetSystemVariable("DWGNAME")
                AppIcn = New TrayItem
                AppIcn.Icon = My.Resources.Information
                AppIcn.ToolTipText = "AlreMex C3DTools"
                Application.StatusBar.TrayItems.Add(AppIcn)
                TheWin = New TrayItemBubbleWindow
                TheWin.Title = "AlreMex C3DTools Notification"
                TheWin.HyperText = "Base Point has NonZero Values !!!"
                TheWin.HyperLink = "https://duckduckgo.com/?t=ffsb&q=autocad+base+command&ia=web"
                TheWin.Text = "Drawing: " & DwnNam
                TheWin.Text2 = "BasePoint: " & DwgBas.ToString
                TheWin.IconType = IconType.Information
                AppIcn.ShowBubbleWindow(TheWin)
                Application.StatusBar.Update()
            End If
        End If
    End Sub

    Private Sub CmdStarted(ByVal sender As Object, ByVal e As CommandEventArgs)
        ' REGENALL and U only call DrawClear; they leave the update list and AppUpdAct as they
        ' are.
        If e.GlobalCommandName.ToUpper = "REGENALL" Then
            DrawClear(ActEdt)
        ElseIf e.GlobalCommandName.ToUpper = "U" Then
            DrawClear(ActEdt)
        ElseIf AppSupport.AppDynUpd Then
            AppSupport.AppUpdAct = False
            AppSupport.AppUpdLst.Clear()
        End If
    End Sub

    Private Sub CmdEnded(ByVal sender As Object, ByVal e As CommandEventArgs)
        ' Runs only if something was queued and no update is already active; while AppUpdAct is
        ' True, ObjOpenForMod queues nothing either.
        If AppSupport.AppDynUpd AndAlso Not AppSupport.AppUpdAct AndAlso AppSupport.AppUpdLst.Count > 0 Then
            ObjectUpdate(AppSupport.AppUpdLst)
        End If
    End Sub

    Private Sub DocActivated(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
    End Sub

    Private Sub DocCreated(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
        AddDocEvents(e.Document)
    End Sub

    Private Sub DocDestroyed(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
        ' Detaches the command and modify handlers that AddDocEvents attached, after calling
        ' DrawClear.
        If Not e.Document.Database Is Nothing Then
            DrawClear(ActEdt)
            RemoveHandler e.Document.CommandWillStart, AddressOf CmdStarted
            RemoveHandler e.Document.CommandEnded, AddressOf CmdEnded
            RemoveHandler e.Document.Database.ObjectOpenedForModify, AddressOf ObjOpenForMod
        End If
    End Sub

    Private Sub HovCallBack(ByVal sender As Object, ByVal e As PointMonitorEventArgs)
        If AppSupport.AppHovPnt Then
            ' For each picked entity other than the one last reported, tries to show its point
            ' string, and stops at the first one PumpPntString accepts.
            Dim PikObj As FullSubentityPath() = e.Context.GetPickedEntities
            If PikObj.Length > 0 Then
                ' The transaction is only read from and is never committed, so disposing it ends
                ' it without changes.
                Using ActEdt.Document.TransactionManager.StartTransaction
                    For I As Integer = 0 To PikObj.Length - 1
                        Dim PikOne As FullSubentityPath = PikObj(I)
                        Dim PikOId As ObjectId = PikOne.GetObjectIds(0)
                        If Not PikOId.Equals(AppSupport.AppLstOid) Then
                            Dim PikThs As Autodesk.AutoCAD.DatabaseServices.Entity = PikOId.GetObject(OpenMode.ForRead)
                            ' Entities that are not CogoPoints keep this default origin point as
                            ' their location.
                            Dim MovLoc As New Point3d
                            If SplitLast(PikThs.GetType.Name, "") = "CogoPoint" Then
                                Dim PikPnt As CogoPoint = PikThs
                                MovLoc = PikPnt.Location
                            End If
                            If PumpPntString(ActEdt, MovLoc) Then
                                AppSupport.AppLstOid = PikOId
                                Exit For
                            End If
                        End If
                    Next
                End Using
            End If
        End If
        ' Surface hover: shows the elevation in the tooltip and redraws only when the cursor
        ' enters a different triangle, identified by its PointC.
        If AppSupport.AppHovTri Then
            Dim StaTxt As String, HitVal As Double, AziVal As Double, SloVal As Double, ThsTri As Triangle,
                PntDwg As Point3d, DifZ1 As Double, AziTmp As Double, DszSca As Double, ThsPnt As Point3d
            StaTxt = ""
            DszSca = SupExtDatabase.ActDbs.Textsize
            PntDwg = e.Context.RawPoint
            Using CurATc As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                HitVal = Surfaces.ElevAtPoint(PntDwg, AppSupport.AppHovSur)
                StaTxt = "SimpleTin: " & HitVal.ToString("0.00")
                ThsTri = Surfaces.GetTriangleAt(PntDwg, AppSupport.AppHovSur)
                If Not ThsTri Is Nothing Then
                    ThsPnt = ThsTri.PointC
                    If Not ThsPnt.Equals(AppSupport.AppHovCen) Then
                        ' Holding Shift skips DrawClear, so triangles drawn earlier stay on screen
                        ' and accumulate.
                        If Not My.Computer.Keyboard.ShiftKeyDown Then DrawClear(ActEdt)
                        DrawLine(ActEdt, ThsTri.PointA, ThsTri.PointB, 7)
                        DrawLine(ActEdt, ThsTri.PointB, ThsTri.PointC, 7)
                        DrawLine(ActEdt, ThsTri.PointC, ThsTri.PointA, 7)
                        For Each ConSeg In ThsTri.Contours(2)
                            ' Contours at multiples of 10 are labelled: Z = 120 gives 0 and is
                            ' drawn in colour 5 with text "120", while Z = 122 gives 2 and is
                            ' drawn unlabelled in colour 9.
                            DifZ1 = ConSeg.BegPnt.Z Mod 10
                            If DifZ1.Equals(0) Then
                                AziTmp = Azimuth(ConSeg.BegPnt, ConSeg.EndPnt)
                                ' Folds the label direction into the 0–180 range, e.g. 250 becomes
                                ' 70.
                                If AziTmp > 180 Then AziTmp -= 180
                                DrawLine(ActEdt, ConSeg.BegPnt, ConSeg.EndPnt, 5)
                                DrawText(ActEdt, ConSeg.MidPnt, ConSeg.BegPnt.Z.ToString("0"), DszSca * 0.6, Azimuth2Math(AziTmp), 5)
                            Else
                                DrawLine(ActEdt, ConSeg.BegPnt, ConSeg.EndPnt, 9)
                            End If
                        Next
                        AziVal = ThsTri.Aspect
                        SloVal = ThsTri.Slope
                        ' In the format, "<" is a literal, so a slope of -3.46 is shown as "<3.5"
                        ' at the triangle's PointC.
                        DrawText(ActEdt, ThsPnt, Math.Abs(SloVal).ToString("<0.0"), DszSca, Azimuth2Math(Math.Abs(AziVal)), 1)
                        AppSupport.AppHovCen = ThsPnt
                    End If
                Else
                    DrawClear(ActEdt)
                    ' Resetting the stored point ensures the next triangle the cursor enters is
                    ' drawn even if it is the one just left.
                    AppSupport.AppHovCen = Nothing
                End If
                CurATc.Commit()
            End Using
            If StaTxt.IsValid Then e.AppendToolTipText(StaTxt)
        End If
    End Sub

    Private Sub ObjOpenForMod(ByVal o As Object, ByVal e As ObjectEventArgs)
        Dim ObjId As ObjectId, XrcUpd As ResultBuffer, ThsXrc As TypedValue, ThsId As ObjectId
        ' Nothing is queued while an update is running, when dynamic update is off, or for erased
        ' objects.
        If Not AppSupport.AppUpdAct AndAlso AppSupport.AppDynUpd AndAlso Not e.DBObject.IsErased Then
            ObjId = e.DBObject.ObjectId
            XrcUpd = e.DBObject.GetXDataForApplication("DSCT_UPDATE")
            ' Objects tagged with DSCT_UPDATE xdata are queued once each, thanks to the Contains
            ' check.
            If Not XrcUpd Is Nothing AndAlso Not AppSupport.AppUpdLst.Contains(ObjId) Then
                AppSupport.AppUpdLst.Add(ObjId)
            End If
            If Not XrcUpd Is Nothing Then XrcUpd.Dispose()
            XrcUpd = e.DBObject.GetXDataForApplication("DSCS_LNKGEOUPD")
            ' The first lookup only tests for DSCS_LNKGEOUPD; the list is fetched again to walk
            ' its entries.
            If Not XrcUpd Is Nothing Then
                XrcUpd.Dispose()
                Using XrcLst As ResultBuffer = e.DBObject.GetXDataForApplication("DSCS_LNKGEOUPD")
                    For Each ThsXrc In XrcLst
                        ' Group code 1005 holds a database handle; each one is converted to an
                        ' ObjectId and queued as a linked object.
                        If ThsXrc.TypeCode = 1005 Then
                            ThsId = ObjMix2Oid(ThsXrc.Value)
                            AppSupport.AppUpdLst.Add(ThsId)
                        End If
                    Next
                End Using
            End If
        End If
    End Sub

    Private Sub SysVarChanged(ByVal sender As Object, ByVal e As SystemVariableChangedEventArgs)
        ' Reacts only when TEXTSIZE is changed through SETVAR, not through other commands.
        If e.Name.ToUpper = "TEXTSIZE" And Core.Application.GetSystemVariable("CMDNAMES").ToUpper = "SETVAR" Then
            TextSizeChange()
        End If
    End Sub

    Private Sub TextSizeChange()
    End Sub

    ''' <summary>
    ''' Called by the options tab when the dialog is accepted; it writes every control back to
    ''' MapDefault.
    ''' </summary>
    Private Sub OptAcc()
        MapDefault.GenDynUpd = AppOptDia.DynUpd.Checked
        MapDefault.GenUseAzi = AppOptDia.UseAzi.Checked
        MapDefault.DisPlnLtp = AppOptDia.PlnLtp.Checked
        MapDefault.PntUseNam = AppOptDia.UseNam.Checked
        MapDefault.DisDwgWrn = AppOptDia.DwgWrn.Checked
        MapDefault.AliOfsTpl = AppOptDia.OfsTxt.Text
        MapDefault.AliStaTpl = AppOptDia.StaTxt.Text
        MapDefault.AliStaFmt = AppOptDia.FmtTxt.Text
        MapDefault.GenMidOrd = Convert.ToDouble(AppOptDia.MidOrd.Value)
        MapDefault.PntDecTol = Convert.ToInt32(AppOptDia.DecTol.Value)
        MapDefault.GenSymFol = AppOptDia.SymFol.Text
        MapDefault.GenWebFol = AppOptDia.WebFol.Text
        MapDefault.SurTinMth = AppOptDia.TinMth.Text
        ' MidOrd and DynUpd are also copied into AppSupport so they take effect at once; AppDynUpd
        ' gates the command and modify handlers above.
        AppSupport.AppMidOrd = Convert.ToDouble(AppOptDia.MidOrd.Value)
        AppSupport.AppDynUpd = AppOptDia.DynUpd.Checked
    End Sub

    Private Sub AppOptionDialogSub(ByVal sender As Object, ByVal e As TabbedDialogEventArgs)
        ' Runs each time the Options dialog opens: the tab is added with OptAcc as its accept
        ' action, and the shared control is refilled from MapDefault so edits that were not
        ' accepted are discarded.
        e.AddTab("C3DTools", New TabbedDialogExtension(AppOptDia, New TabbedDialogAction(AddressOf OptAcc)))
        AppOptDia.DynUpd.Checked = MapDefault.GenDynUpd
        AppOptDia.UseAzi.Checked = MapDefault.GenUseAzi
        AppOptDia.PlnLtp.Checked = MapDefault.DisPlnLtp
        AppOptDia.UseNam.Checked = MapDefault.PntUseNam
        AppOptDia.DwgWrn.Checked = MapDefault.DisDwgWrn
        AppOptDia.StaTxt.Text = MapDefault.AliStaTpl
        AppOptDia.OfsTxt.Text = MapDefault.AliOfsTpl
        AppOptDia.FmtTxt.Text = MapDefault.AliStaFmt
        AppOptDia.MidOrd.Value = MapDefault.GenMidOrd
        AppOptDia.DecTol.Value = MapDefault.PntDecTol
        AppOptDia.SymFol.Text = MapDefault.GenSymFol
        AppOptDia.WebFol.Text = MapDefault.GenWebFol
        AppOptDia.TinMth.Text = MapDefault.SurTinMth
    End Sub

End Class
