' A Windows Forms dialog that finds and replaces text in the names and descriptions of Civil 3D
' objects in the active drawing, with the object categories chosen by checkboxes. PrcChg_Click
' opens one transaction in TrnAct on its first run and reuses it on later runs, then opens every
' object of each checked category for write. For each name or description, ObjectCheckAdd swaps
' the text and logs the change as a row in PrcGrd. Accept commits the transaction only once the
' preview has filled rows, Cancel aborts it, and closing the form disposes it. Load restores the
' checkbox states from the registry and FormClosing saves them back.
Option Compare Text
Imports System.Windows.Forms
Imports DotNetSupp
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Public Class CivObjReplace
    ''' <summary>
    ''' Holds all edits from every preview click until Accept or Cancel, so a second click works on
    ''' already-changed text: replacing "Pile" with "Stockpile" twice turns "Pile" into
    ''' "StockStockpile", because "Stockpile" still contains "pile".
    ''' </summary>
    Dim TrnAct As Transaction = Nothing
    ''' <summary>
    ''' Serves as both the registry subkey under C3DTools and the help topic key.
    ''' </summary>
    Dim ObjKey As String = "CivObjRep"
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click
        ' Rows exist only if ObjectCheckAdd ran, and that needs the transaction to have been
        ' started, so Commit is never reached on a null TrnAct.
        If PrcGrd.Rows.Count > 0 Then
            TrnAct.Commit()
            ' Closing runs FormClosing, which disposes the transaction that was just committed.
            Close()
        Else
            MsgBox("No Rows To Change, Nothing To Do", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub
    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        ' TrnAct is still Nothing if no preview was run, so there may be nothing to abort.
        If TrnAct IsNot Nothing Then TrnAct.Abort()
        Close()
    End Sub
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Disposing a transaction that was not committed aborts its pending edits.
        If TrnAct IsNot Nothing Then TrnAct.Dispose()
        ' Cleared so that a later Cancel or preview never touches a disposed transaction.
        TrnAct = Nothing
        ' Every toggle is saved on each close, including Escape and the window's close button, not
        ' just after Accept.
        GenRegistry.RegPutValue("C3DTools", ObjKey, "PrcAli", PrcAli.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "PrcAss", PrcAss.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "PrcCor", PrcCor.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "PrcInt", PrcInt.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "PrcPip", PrcPip.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "PrcSit", PrcSit.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "PrcSub", PrcSub.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "PrcSur", PrcSur.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "PrcSuc", PrcSuc.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "IncNam", IncNam.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "IncDes", IncDes.Checked)
    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' This fires ahead of the focused control only because Load sets KeyPreview; the form
        ' closes without Abort, so FormClosing's Dispose discards the pending edits.
        If e.KeyCode = Keys.Escape Then Close()
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If DarkTheme(ActEdt) = True Then SetDark(Me, AppUseBlu)
        ' The product prefix is added to the caption only outside the debugger.
        If Debugger.IsAttached = False Then Me.Text = "C3DTools " & Me.Text
        PrcAli.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "PrcAli", True)
        PrcAss.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "PrcAss", True)
        PrcCor.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "PrcCor", True)
        PrcInt.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "PrcInt", True)
        PrcPip.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "PrcPip", True)
        PrcSit.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "PrcSit", True)
        PrcSub.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "PrcSub", True)
        PrcSur.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "PrcSur", True)
        PrcSuc.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "PrcSuc", True)
        IncNam.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "IncNam", True)
        IncDes.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "IncDes", False)
        ' Under the debugger, the find and replace boxes are filled with sample text for testing.
        If System.Diagnostics.Debugger.IsAttached = True Then
            FndStr.Text = "Pile"
            RepStr.Text = "Stockpile"
        End If
        ' Accept stays disabled until a preview produces at least one grid row.
        Accept.Enabled = False
        KeyPreview = True
    End Sub

    Private Sub PrcChg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrcChg.Click
        Dim CivDoc As Autodesk.Civil.ApplicationServices.CivilDocument
        Dim ThsAli As Autodesk.Civil.DatabaseServices.Alignment
        Dim ObjID As ObjectId
        Dim ThsAss As Autodesk.Civil.DatabaseServices.Assembly
        Dim ThsCor As Autodesk.Civil.DatabaseServices.Corridor
        Dim ThsInt As Autodesk.Civil.DatabaseServices.Intersection
        Dim ThsPip As Autodesk.Civil.DatabaseServices.Network
        Dim ThsSit As Autodesk.Civil.DatabaseServices.Site
        Dim ThsSub As Autodesk.Civil.DatabaseServices.Subassembly
        Dim ThsSur As Autodesk.Civil.DatabaseServices.Surface
        ' Unless at least one of the two toggles is on, ObjectCheckAdd would change nothing.
        If IncNam.Checked OrElse IncDes.Checked Then
            If IsValid(FndStr.Text) AndAlso IsValid(RepStr.Text) Then
                ' Started only once, so repeated previews add to the same uncommitted edits.
                If TrnAct Is Nothing Then TrnAct = ActDbs.TransactionManager.StartTransaction()
                CivDoc = Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument
                If PrcAli.Checked Then
                    For Each AliId As ObjectId In CivDoc.GetAlignmentIds
                        ObjID = AliId
                        ThsAli = ObjID.GetObject(OpenMode.ForWrite)
                        ' The first argument comes from the object's runtime type name and becomes
                        ' the grid's type column; the same toggle test and replacement apply to
                        ' every category below.
                        ThsAli.Name = ObjectCheckAdd(SplitLast(ThsAli.GetType.ToString, ""), ThsAli.Name, IncNam)
                        ThsAli.Description = ObjectCheckAdd(SplitLast(ThsAli.GetType.ToString, ""), ThsAli.Description, IncDes)
                    Next
                End If
                If PrcAss.Checked Then
                    For Each AssId As ObjectId In CivDoc.AssemblyCollection
                        ObjID = AssId
                        ThsAss = ObjID.GetObject(OpenMode.ForWrite)
                        ThsAss.Name = ObjectCheckAdd(SplitLast(ThsAss.GetType.ToString, ""), ThsAss.Name, IncNam)
                        ThsAss.Description = ObjectCheckAdd(SplitLast(ThsAss.GetType.ToString, ""), ThsAss.Description, IncDes)
                    Next
                End If
                If PrcCor.Checked Then
                    For Each CorId As ObjectId In CivDoc.CorridorCollection
                        ObjID = CorId
                        ThsCor = ObjID.GetObject(OpenMode.ForWrite)
                        ThsCor.Name = ObjectCheckAdd(SplitLast(ThsCor.GetType.ToString, ""), ThsCor.Name, IncNam)
                        ThsCor.Description = ObjectCheckAdd(SplitLast(ThsCor.GetType.ToString, ""), ThsCor.Description, IncDes)
                    Next
                End If
                If PrcInt.Checked Then
                    For Each IntId As ObjectId In CivDoc.GetIntersectionIds
                        ObjID = IntId
                        ThsInt = ObjID.GetObject(OpenMode.ForWrite)
                        ThsInt.Name = ObjectCheckAdd(SplitLast(ThsInt.GetType.ToString, ""), ThsInt.Name, IncNam)
                        ThsInt.Description = ObjectCheckAdd(SplitLast(ThsInt.GetType.ToString, ""), ThsInt.Description, IncDes)
                    Next
                End If
                If PrcPip.Checked Then
                    For Each PipId As ObjectId In CivDoc.GetPipeNetworkIds
                        ObjID = PipId
                        ThsPip = ObjID.GetObject(OpenMode.ForWrite)
                        ThsPip.Name = ObjectCheckAdd(SplitLast(ThsPip.GetType.ToString, ""), ThsPip.Name, IncNam)
                        ThsPip.Description = ObjectCheckAdd(SplitLast(ThsPip.GetType.ToString, ""), ThsPip.Description, IncDes)
                    Next
                End If
                If PrcSit.Checked Then
                    For Each SitId As ObjectId In CivDoc.GetSiteIds
                        ObjID = SitId
                        ThsSit = ObjID.GetObject(OpenMode.ForWrite)
                        ThsSit.Name = ObjectCheckAdd(SplitLast(ThsSit.GetType.ToString, ""), ThsSit.Name, IncNam)
                        ThsSit.Description = ObjectCheckAdd(SplitLast(ThsSit.GetType.ToString, ""), ThsSit.Description, IncDes)
                    Next
                End If
                If PrcSub.Checked Then
                    For Each SubId As ObjectId In CivDoc.SubassemblyCollection
                        ObjID = SubId
                        ThsSub = ObjID.GetObject(OpenMode.ForWrite)
                        ThsSub.Name = ObjectCheckAdd(SplitLast(ThsSub.GetType.ToString, ""), ThsSub.Name, IncNam)
                        ThsSub.Description = ObjectCheckAdd(SplitLast(ThsSub.GetType.ToString, ""), ThsSub.Description, IncDes)
                    Next
                End If
                If PrcSur.Checked Then
                    For Each SurId As ObjectId In CivDoc.GetSurfaceIds
                        ObjID = SurId
                        ThsSur = ObjID.GetObject(OpenMode.ForWrite)
                        ThsSur.Name = ObjectCheckAdd(SplitLast(ThsSur.GetType.ToString, ""), ThsSur.Name, IncNam)
                        ThsSur.Description = ObjectCheckAdd(SplitLast(ThsSur.GetType.ToString, ""), ThsSur.Description, IncDes)
                        ' Surface children are handled only when the Surfaces category is also
                        ' checked, since this test sits inside that loop.
                        If PrcSuc.Checked Then
                            ' Boundaries are renamed by name only; their descriptions are not
                            ' touched.
                            If ThsSur.BoundariesDefinition.Count > 0 Then
                                For SubInt As Integer = 0 To ThsSur.BoundariesDefinition.Count - 1
                                    Dim ThsSBe = ThsSur.BoundariesDefinition.Item(SubInt)
                                    ThsSBe.Name = ObjectCheckAdd(SplitLast(ThsSBe.GetType.ToString, ""), ThsSBe.Name, IncNam)
                                Next
                            End If
                            'Single Level Children Only, No Specifics To Modify, No Such Thing As Subsurfaces At this Level
                            If TypeOf ThsSur Is Autodesk.Civil.DatabaseServices.TinSurface Then
                                ' Only TIN surfaces expose breaklines here, and only their
                                ' descriptions are processed, so IncNam has no effect on them.
                                Dim ThsSTi As Autodesk.Civil.DatabaseServices.TinSurface = ThsSur
                                If ThsSTi.BreaklinesDefinition.Count > 0 Then
                                    For SubInt As Integer = 0 To ThsSTi.BreaklinesDefinition.Count - 1
                                        Dim ThsBrk = ThsSTi.BreaklinesDefinition.Item(SubInt)
                                        ThsBrk.Description = ObjectCheckAdd(SplitLast(ThsBrk.GetType.ToString, ""), ThsBrk.Description, IncDes)
                                    Next
                                End If
                            End If
                        End If
                    Next
                End If
                ' The grid is never cleared between clicks, so rows from earlier previews stay
                ' listed next to new ones.
                If PrcGrd.Rows.Count > 0 Then
                    ' Clearing the current cell leaves no row selected after the grid is filled.
                    PrcGrd.CurrentCell = Nothing
                    Accept.Enabled = True
                End If
            Else
                MsgBox("Find and/or Replace Fields Empty", MsgBoxStyle.Exclamation, Me.Text)
            End If
        Else
            MsgBox("Name/Description Toggles Off, Nothing To Do", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' The help lookup uses the same key as the registry settings.
        ShowHelp(ActEdt, ObjKey)
    End Sub
    ''' <summary>
    ''' Returns OldStr unchanged unless IncTog is checked and the text contains FndStr, a test made
    ''' case-insensitive by upper-casing both sides. On a match, every occurrence is replaced and
    ''' one grid row is logged with the type, the first four characters of the toggle's caption, the
    ''' old text and the new text. The caption must therefore be at least four characters long.
    ''' </summary>
    Private Function ObjectCheckAdd(ByVal ObjTyp As String, ByVal OldStr As String, ByRef IncTog As CheckBox) As String
        ObjectCheckAdd = OldStr
        If IncTog.Checked AndAlso OldStr.ToUpper.Contains(FndStr.Text.ToUpper) Then
            ' Under Option Compare Text, Replace matches without regard to case, so with a find
            ' text of "pile" the name "PILE Road" becomes "Stockpile Road", in agreement with the
            ' upper-cased Contains test.
            ObjectCheckAdd = Replace(OldStr, FndStr.Text, (RepStr.Text))
            PrcGrd.Rows.Add(ObjTyp, IncTog.Text.Substring(0, 4), OldStr, ObjectCheckAdd)
        End If
    End Function
End Class
