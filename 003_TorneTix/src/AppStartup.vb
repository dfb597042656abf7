' Loads the add-in into Civil 3D. Initialize registers the assembly for autoloading, loads its
' partial menu once, and hooks application, document and Options-dialog events. A dynamic-update
' cycle runs across three handlers: CmdStarted empties AppSupport.AppUpdLst when a command begins,
' ObjOpenForMod queues objects carrying update XData while they are modified, and CmdEnded hands
' the queue to AppCommand.ObjectUpdate. The point monitor draws transient hover feedback for COGO
' points and surface triangles. The Options tab copies settings between the shared CivOptions
' instance and MapDefault.
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.Civil.DatabaseServices
Imports DotNetSupp.GenMath
Imports DotNetSupp.GenStrings
Imports Microsoft.Win32

''' <summary>
''' Implements IExtensionApplication, so AutoCAD calls Initialize when the assembly loads and
''' Terminate when the host shuts down.
''' </summary>
Public Class AppStartup : Implements IExtensionApplication
    ''' <summary>
    ''' One shared dialog instance is reused each time the Options dialog opens, so its controls are
    ''' refilled from MapDefault in AppOptionDialogSub rather than recreated.
    ''' </summary>
    Private Shared AppOptDia As New CivOptions : ' CivDb Options Dialog
    Public Sub Initialize() Implements IExtensionApplication.Initialize
        Dim AppLodDir As String = My.Application.Info.DirectoryPath & "\"
        Dim AppLodDsc As String = My.Application.Info.Description
        ' With no drawing open (a load at host start) there is no editor: messages are skipped, and
        ' a drawing opened later gets its events through DocCreated.
        Dim AppLodEdt As Editor = If(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument Is Nothing, Nothing, SupExtEditor.ActEdt)

        ' Applications //
        Dim AppLodDll As String = AppLodDir & My.Application.Info.AssemblyName & ".dll"
        ' The autoload key sits under the running product's registry key, so each product and
        ' release the add-in loads into gets its own registration.
        Dim AppLodCok As String = SupExtEditor.ProductKeyFull(AppLodEdt) & "\Applications\C3DTools"
        ' A missing DESCRIPTION value is taken as not yet registered; an existing registration
        ' only has its LOADER path checked.
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & AppLodCok, "DESCRIPTION", Nothing) = Nothing Then
            Dim AppLodCky As RegistryKey = Nothing : AppLodCky = Registry.CurrentUser.CreateSubKey(AppLodCok)
            AppLodCky.SetValue("DESCRIPTION", AppLodDsc, RegistryValueKind.String)
            AppLodCky.SetValue("LOADER", AppLodDll, RegistryValueKind.String)
            ' LOADCTRLS 2 makes AutoCAD load the application at startup, and MANAGED 1 marks the
            ' loader as a .NET assembly.
            AppLodCky.SetValue("LOADCTRLS", 2, RegistryValueKind.DWord)
            AppLodCky.SetValue("MANAGED", 1, RegistryValueKind.DWord)
            AppLodCky.Close()
            Dim AppLodMsg As String = vbCr & "*** C3DTools Registered for Autoloading ***" & vbCrLf
            If AppLodEdt IsNot Nothing Then AppLodEdt.WriteMessage(AppLodMsg)
        Else
            Dim AppLodSWr As RegistryKey = Registry.CurrentUser.OpenSubKey(AppLodCok, True)
            ' Paths are compared upper-cased, so a change only in letter case leaves the key
            ' alone, while a DLL loaded from another folder repoints LOADER to the new location.
            If AppLodSWr.GetValue("LOADER").ToString.ToUpper <> AppLodDll.ToUpper Then
                AppLodSWr.SetValue("LOADER", AppLodDll, RegistryValueKind.String)
                Dim AppRegMsg As String = vbCr & "*** C3DTools Autoloading Registration Updated ***" & vbCrLf
                If AppLodEdt IsNot Nothing Then AppLodEdt.WriteMessage(AppRegMsg)
            End If
            AppLodSWr.Close()
        End If

        Dim AppMenuNam As String = "C3DTools"
        Dim AppMenuUse As Boolean = False
        ' Release major version 17 takes the .cui menu file and every other release the .cuix
        ' file, both looked up next to the DLL.
        Dim AppMenuExt As String = IIf(Autodesk.AutoCAD.ApplicationServices.Core.Application.Version.Major = 17, ".cui", ".cuix")
        ' Menu groups come from the COM application object and are read late-bound; the partial
        ' menu is loaded only when no group of the same name, compared case-insensitively, is
        ' present, which avoids loading it twice.
        For Each AppCmgGrp As Object In Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication.MenuGroups
            If AppCmgGrp.Name.ToUpper = AppMenuNam.ToUpper Then AppMenuUse = True : Exit For
        Next : If AppMenuUse = False Then : Autodesk.AutoCAD.ApplicationServices.Application.LoadPartialMenu(AppLodDir & AppMenuNam & AppMenuExt)
        End If

        AddHandler Autodesk.AutoCAD.ApplicationServices.Application.DisplayingOptionDialog, AddressOf AppOptionDialogSub
        AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.DocumentCreated, AddressOf DocCreated
        AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.DocumentBecameCurrent, AddressOf DocActivated
        AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.DocumentToBeDestroyed, AddressOf DocDestroyed
        AppSupport.AppOvrObj = New RegenOverrule : ' Overrule Object //

        AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.SystemVariableChanged, AddressOf SysVarChanged
        ' Set for product versions 23.1 and above, as reported by SupExtEditor.VersionNum.
        AppSupport.AppUseBlu = SupExtEditor.VersionNum(AppLodEdt) >= 23.1
        ' When no drawing is open this passes Nothing, and AddDocEvents then attaches nothing.
        AddDocEvents(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)

        Dim AppLodDiv As String = IIf("C3DTools".StartsWith("C3D"), "Civil3D", SupExtEditor.ProductName(AppLodEdt))
        ' Pointer size in bytes times eight gives the process bitness, e.g. 8 × 8 = 64 in a 64-bit
        ' host, shown in the load banner.
        Dim AppDvrBit As Integer = Marshal.SizeOf(GetType(IntPtr)) * 8 : SupExtEditor.EchoString(AppLodEdt, "DS> AlreMex C3DTools " & My.Application.Info.Version.Major.ToString & "." & My.Application.Info.Version.Minor.ToString & " (" & AppDvrBit.ToString & "bit) for " & AppLodDiv & " Loaded.", True)

        SupExtEditor.SetHelpFile(AppLodEdt, "Combined") ' Set Combined Help File //
    End Sub

    Public Sub Terminate() Implements IExtensionApplication.Terminate
        RemoveHandler Autodesk.AutoCAD.ApplicationServices.Application.DisplayingOptionDialog, AddressOf AppOptionDialogSub
        ' Files queued in AppSupport.AppDelLst during the session are deleted here, at host
        ' shutdown.
        If AppSupport.AppDelLst.Count > 0 Then : For Each AppDelFil As String In AppSupport.AppDelLst : File.Delete(AppDelFil) : Next
        End If
    End Sub

    ''' <summary>
    ''' Attaches command, modify and point-monitor handlers to one drawing; called for the drawing
    ''' active at load and for each drawing created later.
    ''' </summary>
    Private Sub AddDocEvents(ByVal UseDoc As Document) ' Let's add document events //
        If UseDoc IsNot Nothing AndAlso Not UseDoc.Database Is Nothing Then : AddHandler UseDoc.CommandWillStart, AddressOf CmdStarted : AddHandler UseDoc.CommandEnded, AddressOf CmdEnded
            AddHandler UseDoc.Database.ObjectOpenedForModify, AddressOf ObjOpenForMod
            AddHandler UseDoc.Editor.PointMonitor, AddressOf HovCallBack

            ' INSBASE is read from the current document; when SupExtPoint3d.IsValid accepts it and
            ' the DisDwgWrn option is on, a tray icon and bubble show the drawing name and base
            ' point.
            Dim DbsBasePnt As Point3d = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("INSBASE") : If SupExtPoint3d.IsValid(DbsBasePnt) Then : If MapDefault.DisDwgWrn = True Then : Dim DrwNam As String = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("DWGNAME") : Dim DrwTry As New TrayItem : DrwTry.Icon = My.Resources.information : DrwTry.ToolTipText = "AlreMex C3DTools" : Autodesk.AutoCAD.ApplicationServices.Application.StatusBar.TrayItems.Add(DrwTry) : Dim DrwBub As New TrayItemBubbleWindow() : DrwBub.Title = "AlreMex C3DTools Notification" : DrwBub.HyperText = "Base Point has NonZero Values !!!" : DrwBub.HyperLink = "https://duckduckgo.com/?t=ffsb&q=autocad+base+command&ia=web" : DrwBub.Text = "Drawing: " & DrwNam : DrwBub.Text2 = "BasePoint: " & DbsBasePnt.ToString : DrwBub.IconType = Autodesk.AutoCAD.Windows.IconType.Information : DrwTry.ShowBubbleWindow(DrwBub) : Autodesk.AutoCAD.ApplicationServices.Application.StatusBar.Update()
                End If
            End If
        End If
    End Sub

    Private Sub CmdStarted(ByVal sender As Object, ByVal e As CommandEventArgs) ' When (new) command is started //
        ' REGENALL and U clear the transient drawings; any other command, with dynamic update on,
        ' resets AppUpdAct and empties the queue so it collects only what this command modifies.
        If e.GlobalCommandName.ToUpper = "REGENALL" Then : SupExtEditor.DrawClear(SupExtEditor.ActEdt)
        ElseIf e.GlobalCommandName.ToUpper = "U" Then
            SupExtEditor.DrawClear(SupExtEditor.ActEdt)
        Else : If AppSupport.AppDynUpd = True Then : AppSupport.AppUpdAct = False : AppSupport.AppUpdLst.Clear()
            End If
        End If ' If e.GlobalCommandName.ToUpper = "REGENALL" Then
    End Sub

    ''' <summary>
    ''' The queue is processed only when dynamic update is on, AppUpdAct is False and at least one
    ''' object was queued during the command.
    ''' </summary>
    Private Sub CmdEnded(ByVal sender As Object, ByVal e As CommandEventArgs) ' When (new) command is terminated //
        If AppSupport.AppDynUpd = True Then : If AppSupport.AppUpdAct = False Then : If AppSupport.AppUpdLst.Count > 0 Then : AppCommand.ObjectUpdate(AppSupport.AppUpdLst)
                End If : End If : End If
    End Sub

    Private Sub DocActivated(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
    End Sub

    Private Sub DocCreated(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs) ' Add event to created document //
        AddDocEvents(e.Document)
    End Sub

    ''' <summary>
    ''' Runs only while the drawing still has a database: transient graphics are cleared and the
    ''' command and modify handlers removed before it closes.
    ''' </summary>
    Private Sub DocDestroyed(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs) ' When we destroy document we remove event handler //
        If Not e.Document.Database Is Nothing Then
            SupExtEditor.DrawClear(SupExtEditor.ActEdt)
            RemoveHandler e.Document.CommandWillStart, AddressOf CmdStarted : RemoveHandler e.Document.CommandEnded, AddressOf CmdEnded
            RemoveHandler e.Document.Database.ObjectOpenedForModify, AddressOf ObjOpenForMod
        End If
    End Sub

    ''' <summary>
    ''' Called on each cursor move; each of its two parts runs only when its AppSupport switch,
    ''' AppHovPnt or AppHovTri, is on.
    ''' </summary>
    Private Sub HovCallBack(ByVal sender As Object, ByVal e As PointMonitorEventArgs)
        If AppSupport.AppHovPnt = True Then : Dim HovSlc() As FullSubentityPath = e.Context.GetPickedEntities()
            If HovSlc.Length > 0 Then : Using Cmd As Transaction = SupExtEditor.ActEdt.Document.TransactionManager.StartTransaction
                    ' Only the first object of each picked path is used, and the object last
                    ' reported (AppLstOid) is skipped, so hovering on the same point does not
                    ' repeat its output.
                    For H As Integer = 0 To HovSlc.Length - 1 : Dim HovEnt As FullSubentityPath = HovSlc(H) : Dim HovOid As ObjectId = HovEnt.GetObjectIds()(0) : If HovOid.Equals(AppSupport.AppLstOid) = False Then : Dim HovObj As Entity = HovOid.GetObject(OpenMode.ForRead) : Dim HovLoc As New Point3d()
                            ' Non-COGO entities keep the default origin location passed to
                            ' PumpPntString; the first entity for which it returns True becomes
                            ' AppLstOid and ends the loop.
                            If SplitLast(HovObj.GetType.Name, "") = "CogoPoint" Then : Dim HovCgp As CogoPoint = HovObj : HovLoc = HovCgp.Location
                            End If : If SupExtEditor.PumpPntString(SupExtEditor.ActEdt, HovLoc) = True Then : AppSupport.AppLstOid = HovOid : Exit For
                            End If
                        End If
                    Next H
                End Using
            End If ' If HovSlc.Length > 0 Then
        End If

        ' Hover Triangle //
        If AppSupport.AppHovTri = True Then : Dim HovInf As String = ""
            ' Drawing text size sets label height: contour labels use 0.6 of it, the slope label
            ' full size.
            Dim StdTex As Double = SupExtDatabase.ActDbs.Textsize

            Dim HovLoc As Point3d = e.Context.RawPoint
            ' Elevation under the raw cursor point on AppSupport.AppHovSur goes into the tooltip
            ' with two decimals, e.g. 123.456 becomes "SimpleTin: 123.46".
            Using CmdTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction : Dim HovElv As Double = Surfaces.ElevAtPoint(HovLoc, AppSupport.AppHovSur) : HovInf = "SimpleTin: " & HovElv.ToString("0.00")
                ' Graphics are redrawn only when the cursor enters a triangle with a different
                ' centroid; holding Shift skips the clear so earlier triangles stay on screen.
                Dim HovTri As Triangle = Surfaces.GetTriangleAt(HovLoc, AppSupport.AppHovSur) : If HovTri IsNot Nothing Then : Dim TriCen As Point3d = HovTri.Centroid(2) : If TriCen.Equals(AppSupport.AppHovCen) = False Then : If My.Computer.Keyboard.ShiftKeyDown = False Then
                            SupExtEditor.DrawClear(SupExtEditor.ActEdt)
                        End If

                        ' The triangle outline is drawn in color 7, one line per edge.
                        SupExtEditor.DrawLine(SupExtEditor.ActEdt(), HovTri.PointA, HovTri.PointB, 7)
                        SupExtEditor.DrawLine(SupExtEditor.ActEdt(), HovTri.PointB, HovTri.PointC, 7)
                        SupExtEditor.DrawLine(SupExtEditor.ActEdt(), HovTri.PointC, HovTri.PointA, 7)

                        Dim TriCon As List(Of Segment) = HovTri.Contours(2)
                        ' A segment whose start Z is an exact multiple of 10 is drawn in color 5
                        ' with its elevation as label, others in color 9; azimuths above 180 lose
                        ' 180, e.g. 250 becomes 70, keeping the label rotation within a half-turn.
                        For Each TriSeg As Segment In TriCon : Dim SegMod As Double = TriSeg.BegPnt.Z Mod 10 : If SegMod.Equals(0.0) Then : Dim SegAzi As Double = SupExtMath.Azimuth(TriSeg.BegPnt, TriSeg.EndPnt) : If SegAzi > 180 Then : SegAzi -= 180
                                End If : SupExtEditor.DrawLine(SupExtEditor.ActEdt(), TriSeg.BegPnt, TriSeg.EndPnt, 5) : SupExtEditor.DrawText(SupExtEditor.ActEdt(), TriSeg.MidPnt, TriSeg.BegPnt.Z.ToString("0"), StdTex * 0.6, Azimuth2Math(SegAzi), 5)
                            Else : SupExtEditor.DrawLine(SupExtEditor.ActEdt(), TriSeg.BegPnt, TriSeg.EndPnt, 9)
                            End If
                        Next

                        ' "<" is a literal in the format, so a slope of -2.34 shows as "<2.3" at
                        ' the centroid, rotated by the converted aspect; the centroid is then kept
                        ' in AppHovCen for the next move.
                        Dim CenAzi As Double = HovTri.Aspect : Dim Gradient As Double = HovTri.Slope : SupExtEditor.DrawText(SupExtEditor.ActEdt(), TriCen, Math.Abs(Gradient).ToString("<0.0"), StdTex, Azimuth2Math(Math.Abs(CenAzi)), 1) : AppSupport.AppHovCen = TriCen
                    End If
                Else : SupExtEditor.DrawClear(SupExtEditor.ActEdt) : AppSupport.AppHovCen = New Point3d
                End If

                ' When no triangle is under the cursor the graphics are cleared and AppHovCen
                ' reset to the origin, so the next triangle found is redrawn.
                CmdTrn.Commit()
            End Using

            ' The elevation text is appended to the cursor tooltip only when GenStrings.IsValid
            ' accepts it.
            If GenStrings.IsValid(HovInf) Then : e.AppendToolTipText(HovInf)
            End If
        End If ' If AppSupport.AppHovTri = True Then
    End Sub

    Private Sub ObjOpenForMod(ByVal o As Object, ByVal e As ObjectEventArgs) ' Add changed object to update list //
        ' Objects are queued only while dynamic update is on and AppUpdAct is False, and erased
        ' objects are ignored.
        If AppSupport.AppUpdAct = False And AppSupport.AppDynUpd = True Then : If e.DBObject.IsErased = False Then
                Dim UpdOid As ObjectId = e.DBObject.ObjectId

                ' If XData Knows Update Set this Object for Update //
                Using UpdBuf As ResultBuffer = e.DBObject.GetXDataForApplication("DSCT_UPDATE")
                    If Not UpdBuf Is Nothing Then
                        ' An object carrying any DSCT_UPDATE XData queues itself, at most once per
                        ' command cycle.
                        If AppSupport.AppUpdLst.Contains(UpdOid) = False Then : AppSupport.AppUpdLst.Add(UpdOid) : End If
                    End If
                End Using

                ' Check for DSCS_LNKGEOUPD XData //
                Using RetBuf As ResultBuffer = e.DBObject.GetXDataForApplication("DSCS_LNKGEOUPD")
                    If Not RetBuf Is Nothing Then
                        ' Each handle entry in DSCS_LNKGEOUPD XData names a linked object that is
                        ' converted through SupExtObjectId.ObjMix2Oid and queued; entries of other
                        ' types are passed over.
                        Dim BufDat As ResultBufferEnumerator = RetBuf.GetEnumerator : Do While BufDat.MoveNext
                            Dim CurVal As TypedValue = BufDat.Current : If CurVal.TypeCode = DxfCode.ExtendedDataHandle Then : Dim VisGeoOid As ObjectId = SupExtObjectId.ObjMix2Oid(CurVal.Value) : AppSupport.AppUpdLst.Add(VisGeoOid)
                            End If
                        Loop
                    End If
                End Using
            End If
        End If
    End Sub

    Private Sub SysVarChanged(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.SystemVariableChangedEventArgs) ' When a system variable is changed //
        ' Reacts only when TEXTSIZE changes while SETVAR is the running command.
        If e.Name.ToUpper = "TEXTSIZE" And Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("CMDNAMES").ToUpper = "SETVAR" Then : Call TextSizeChange()
        End If
    End Sub

    Private Sub TextSizeChange()
    End Sub

    ''' <summary>
    ''' Callback handed to the TabbedDialogExtension; it copies control values into MapDefault when
    ''' the Options dialog is accepted.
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
        MapDefault.GenMidOrd = AppOptDia.MidOrd.Value
        MapDefault.PntDecTol = AppOptDia.DecTol.Value
        MapDefault.GenSymFol = AppOptDia.SymFol.Text
        MapDefault.GenWebFol = AppOptDia.WebFol.Text
        MapDefault.SurTinMth = AppOptDia.TinMth.Text

        ' Import To App -> //
        AppSupport.AppMidOrd = AppOptDia.MidOrd.Value
        ' AppDynUpd is what CmdStarted, CmdEnded and ObjOpenForMod test, so turning it off here
        ' stops the update cycle from the next command on.
        AppSupport.AppDynUpd = AppOptDia.DynUpd.Checked
    End Sub

    ''' <summary>
    ''' Raised each time the Options dialog opens: the tab is added anew and the shared controls
    ''' reloaded from MapDefault, so edits from a cancelled session, which never reached OptAcc, are
    ''' discarded.
    ''' </summary>
    Private Sub AppOptionDialogSub(ByVal sender As Object, ByVal e As TabbedDialogEventArgs)
        e.AddTab("C3DTools", New TabbedDialogExtension(AppOptDia, AddressOf OptAcc))

        ' Export From App -> //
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
End Class ' Class AppStartup : Implements IExtensionApplication
