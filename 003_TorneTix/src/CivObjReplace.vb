' Finds and replaces text in the names and descriptions of Civil 3D objects in the active drawing,
' and lists each change in PrcGrd before it is kept. Pressing PrcChg opens one write transaction,
' or reuses the open one, and walks each checked object category. Every name or description goes
' through ObjectCheckAdd, which rewrites matches and logs a grid row. Accept commits that
' transaction, while Cancel, Escape or closing the window leave it uncommitted, so FormClosing's
' dispose rolls it back. The category and name/description toggles are saved in the registry under
' ObjKey between sessions, and Option Compare Text makes Replace case-insensitive to match the
' upper-case Contains test.
Option Compare Text

Imports Autodesk.AutoCAD.DatabaseServices

Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.ApplicationServices

Public Class CivObjReplace
    ''' <summary>
    ''' Kept across PrcChg clicks so repeated runs collect their edits in one transaction; it is
    ''' Nothing until the first run, after a failed run, and after the form closes.
    ''' </summary>
    Dim TrnAct As Transaction = Nothing
    ''' <summary>
    ''' Used both as the registry subkey for the saved toggles and as the help topic key passed to
    ''' ShowHelp.
    ''' </summary>
    Dim ObjKey As String = "CivObjRep"
    ''' <summary>
    ''' Commits every edit made by all runs since the transaction began; the row check repeats the
    ''' condition under which PrcChg enabled this button.
    ''' </summary>
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        If PrcGrd.Rows.Count > 0 Then
            TrnAct.Commit()
            Close()
        Else
            MsgBox(Prompt:="No Rows To Change, Nothing To Do", Buttons:=MsgBoxStyle.Exclamation, Title:=Text)
        End If
    End Sub

    ''' <summary>
    ''' Abort undoes all pending renames; TrnAct is Nothing when no run happened or when a failed
    ''' run already rolled back and released it.
    ''' </summary>
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        If TrnAct IsNot Nothing Then TrnAct.Abort()
        Close()
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Runs on every close path (OK, Cancel, Escape, window close), so the toggles are always
        ' remembered. It also releases the transaction; one never committed is rolled back.
        If TrnAct IsNot Nothing Then
            TrnAct.Dispose()
            TrnAct = Nothing
        End If
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "PrcAli", PrcAli.Checked)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "PrcAss", PrcAss.Checked)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "PrcCor", PrcCor.Checked)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "PrcInt", PrcInt.Checked)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "PrcPip", PrcPip.Checked)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "PrcSit", PrcSit.Checked)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "PrcSub", PrcSub.Checked)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "PrcSur", PrcSur.Checked)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "PrcSuc", PrcSuc.Checked)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "IncNam", IncNam.Checked)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "IncDes", IncDes.Checked)
    End Sub

    ''' <summary>
    ''' Fires only because Load sets KeyPreview, so Escape reaches the form even when a child
    ''' control has focus; closing this way leaves the edits uncommitted, as Cancel does.
    ''' </summary>
    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Close()
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then DotNetSupp.GenForms.SetDark(Me, AppSupport.AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " + Me.Text
        ' Each toggle falls back to True on first use, except IncDes, which defaults to off so
        ' descriptions are left alone unless asked for.
        PrcAli.Checked = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "PrcAli", True)
        PrcAss.Checked = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "PrcAss", True)
        PrcCor.Checked = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "PrcCor", True)
        PrcInt.Checked = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "PrcInt", True)
        PrcPip.Checked = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "PrcPip", True)
        PrcSit.Checked = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "PrcSit", True)
        PrcSub.Checked = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "PrcSub", True)
        PrcSur.Checked = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "PrcSur", True)
        PrcSuc.Checked = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "PrcSuc", True)
        IncNam.Checked = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "IncNam", True)
        IncDes.Checked = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "IncDes", False)
        ' Under the debugger the search fields are prefilled and the title prefix above is
        ' skipped.
        If Debugger.IsAttached Then
            FndStr.Text = "Pile"
            RepStr.Text = "Stockpile"
        End If
        ' Accept stays disabled until a run records at least one change in PrcGrd.
        Accept.Enabled = False
        KeyPreview = True
    End Sub

    Private Sub PrcChg_Click(sender As Object, e As EventArgs) Handles PrcChg.Click

        Dim ActCivDoc As CivilDocument
        'Alignments
        Dim AliObjId As ObjectId
        Dim AliCurObj As Alignment
        'Assemblies
        Dim AssObjId As ObjectId
        Dim AssCurObj As Assembly
        'Corridors
        Dim CorObjId As ObjectId
        Dim CorCurObj As Corridor
        'Intersection
        Dim IntObjId As ObjectId
        Dim IntCurObj As Intersection
        'Sites
        Dim SitObjId As ObjectId
        Dim SitCurObj As Site
        'Pipe Networks
        Dim PipObjId As ObjectId
        Dim PipCurObj As Network
        'Subassemblies
        Dim SubObjId As ObjectId
        Dim SubCurObj As Subassembly
        'Surfaces
        Dim SurObjId As ObjectId

        ' With both toggles off ObjectCheckAdd can never match, so the run is refused before any
        ' transaction starts.
        If Not IncNam.Checked AndAlso Not IncDes.Checked Then
            MsgBox(Prompt:="Name/Description Toggles Off, Nothing To Do", Buttons:=MsgBoxStyle.Exclamation, Title:=Text)
        ElseIf DotNetSupp.GenStrings.IsValid(FndStr.Text) AndAlso DotNetSupp.GenStrings.IsValid(RepStr.Text) Then
            ' ObjectId.GetObject works through the database's top transaction, so this must be
            ' open before any object is opened for write; a second click reuses it, and rows from
            ' earlier runs stay in the grid.
            If TrnAct Is Nothing Then TrnAct = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Try
            ActCivDoc = CivilApplication.ActiveDocument
            If PrcAli.Checked Then
                For Each AliObjId In ActCivDoc.GetAlignmentIds
                    AliCurObj = AliObjId.GetObject(OpenMode.ForWrite)
                    ' Name and description are both reassigned on every object; ObjectCheckAdd
                    ' hands back the old string when its toggle is off or the text has no match,
                    ' so only matching objects get a new value.
                    AliCurObj.Name = ObjectCheckAdd(DotNetSupp.GenStrings.SplitLast(AliCurObj.GetType.ToString, ""), AliCurObj.Name, IncNam)
                    AliCurObj.Description = ObjectCheckAdd(DotNetSupp.GenStrings.SplitLast(AliCurObj.GetType.ToString, ""), AliCurObj.Description, IncDes)
                Next
            End If
            If PrcAss.Checked Then
                ' AssemblyCollection and CorridorCollection yield ObjectIds directly, just like
                ' the Get...Ids lists used for the other categories.
                For Each AssObjId In ActCivDoc.AssemblyCollection
                    AssCurObj = AssObjId.GetObject(OpenMode.ForWrite)
                    AssCurObj.Name = ObjectCheckAdd(DotNetSupp.GenStrings.SplitLast(AssCurObj.GetType.ToString, ""), AssCurObj.Name, IncNam)
                    AssCurObj.Description = ObjectCheckAdd(DotNetSupp.GenStrings.SplitLast(AssCurObj.GetType.ToString, ""), AssCurObj.Description, IncDes)
                Next
            End If
            If PrcCor.Checked Then
                For Each CorObjId In ActCivDoc.CorridorCollection
                    CorCurObj = CorObjId.GetObject(OpenMode.ForWrite)
                    CorCurObj.Name = ObjectCheckAdd(DotNetSupp.GenStrings.SplitLast(CorCurObj.GetType.ToString, ""), CorCurObj.Name, IncNam)
                    CorCurObj.Description = ObjectCheckAdd(DotNetSupp.GenStrings.SplitLast(CorCurObj.GetType.ToString, ""), CorCurObj.Description, IncDes)
                Next
            End If
            If PrcInt.Checked Then
                For Each IntObjId In ActCivDoc.GetIntersectionIds
                    IntCurObj = IntObjId.GetObject(OpenMode.ForWrite)
                    IntCurObj.Name = ObjectCheckAdd(DotNetSupp.GenStrings.SplitLast(IntCurObj.GetType.ToString, ""), IntCurObj.Name, IncNam)
                    IntCurObj.Description = ObjectCheckAdd(DotNetSupp.GenStrings.SplitLast(IntCurObj.GetType.ToString, ""), IntCurObj.Description, IncDes)
                Next
            End If
            If PrcPip.Checked Then
                For Each PipObjId In ActCivDoc.GetPipeNetworkIds
                    PipCurObj = PipObjId.GetObject(OpenMode.ForWrite)
                    PipCurObj.Name = ObjectCheckAdd(DotNetSupp.GenStrings.SplitLast(PipCurObj.GetType.ToString, ""), PipCurObj.Name, IncNam)
                    PipCurObj.Description = ObjectCheckAdd(DotNetSupp.GenStrings.SplitLast(PipCurObj.GetType.ToString, ""), PipCurObj.Description, IncDes)
                Next
            End If
            If PrcSit.Checked Then
                For Each SitObjId In ActCivDoc.GetSiteIds
                    SitCurObj = SitObjId.GetObject(OpenMode.ForWrite)
                    SitCurObj.Name = ObjectCheckAdd(DotNetSupp.GenStrings.SplitLast(SitCurObj.GetType.ToString, ""), SitCurObj.Name, IncNam)
                    SitCurObj.Description = ObjectCheckAdd(DotNetSupp.GenStrings.SplitLast(SitCurObj.GetType.ToString, ""), SitCurObj.Description, IncDes)
                Next
            End If
            If PrcSub.Checked Then
                For Each SubObjId In ActCivDoc.SubassemblyCollection
                    SubCurObj = SubObjId.GetObject(OpenMode.ForWrite)
                    SubCurObj.Name = ObjectCheckAdd(DotNetSupp.GenStrings.SplitLast(SubCurObj.GetType.ToString, ""), SubCurObj.Name, IncNam)
                    SubCurObj.Description = ObjectCheckAdd(DotNetSupp.GenStrings.SplitLast(SubCurObj.GetType.ToString, ""), SubCurObj.Description, IncDes)
                Next
            End If
            If PrcSur.Checked Then
                For Each SurObjId In ActCivDoc.GetSurfaceIds
                    ' Spelled out as the Civil Surface type because both imported namespaces
                    ' define a Surface.
                    Dim SurCurObj As Autodesk.Civil.DatabaseServices.Surface = SurObjId.GetObject(OpenMode.ForWrite)
                    SurCurObj.Name = ObjectCheckAdd(DotNetSupp.GenStrings.SplitLast(SurCurObj.GetType.ToString, ""), SurCurObj.Name, IncNam)
                    SurCurObj.Description = ObjectCheckAdd(DotNetSupp.GenStrings.SplitLast(SurCurObj.GetType.ToString, ""), SurCurObj.Description, IncDes)
                    ' Boundary and breakline definitions are only reached when PrcSur is also
                    ' checked, since this sits inside the surface loop.
                    If PrcSuc.Checked Then
                        If SurCurObj.BoundariesDefinition.Count > 0 Then
                            For ItemIdx = 0 To SurCurObj.BoundariesDefinition.Count - 1
                                ' Only boundary names are rewritten here, so IncDes has no effect
                                ' on boundaries.
                                Dim CurBdy As SurfaceOperationAddBoundary = SurCurObj.BoundariesDefinition.Item(ItemIdx)
                                CurBdy.Name = ObjectCheckAdd(DotNetSupp.GenStrings.SplitLast(CurBdy.GetType.ToString, ""), CurBdy.Name, IncNam)
                            Next
                        End If
                        ' Breaklines are read only from TIN surfaces, and only their descriptions
                        ' are rewritten, so IncNam has no effect on them.
                        If TypeOf SurCurObj Is TinSurface Then
                            Dim TinCurObj As TinSurface = SurCurObj
                            If TinCurObj.BreaklinesDefinition.Count > 0 Then
                                For ItemIdx = 0 To TinCurObj.BreaklinesDefinition.Count - 1
                                    Dim CurBrkLin As SurfaceOperationAddBreakline = TinCurObj.BreaklinesDefinition.Item(ItemIdx)
                                    CurBrkLin.Description = ObjectCheckAdd(DotNetSupp.GenStrings.SplitLast(CurBrkLin.GetType.ToString, ""), CurBrkLin.Description, IncDes)
                                Next
                            End If
                        End If
                    End If
                Next
            End If
            ' Because rows accumulate across runs, Accept is enabled whenever any run so far
            ' logged a change; clearing CurrentCell leaves no row selected.
            If PrcGrd.Rows.Count > 0 Then
                PrcGrd.CurrentCell = Nothing
                Accept.Enabled = True
            End If
            Catch ex As Exception
                ' Any failure, such as an object that cannot be opened for write or an assignment
                ' the object rejects, rolls back every run so far, not just this one, so the grid
                ' is emptied and Accept disabled to match.
                TrnAct.Abort()
                TrnAct.Dispose()
                TrnAct = Nothing
                PrcGrd.Rows.Clear()
                Accept.Enabled = False
                MsgBox(Prompt:=ex.Message, Buttons:=MsgBoxStyle.Exclamation, Title:=Text)
            End Try
        Else
            MsgBox(Prompt:="Find and/or Replace Fields Empty", Buttons:=MsgBoxStyle.Exclamation, Title:=Text)
        End If
    End Sub

    ''' <summary>
    ''' Opens help for the active editor under the ObjKey topic.
    ''' </summary>
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Example: with FndStr "pile" and RepStr "Heap", an alignment named "North Pile" passes the
    ''' upper-case Contains test, and Replace returns "North Heap"; the grid row holds the type
    ''' label, the first four characters of the toggle caption, "North Pile" and "North Heap".
    ''' Toggle captions need at least four characters or Substring throws, and a Nothing OldStr
    ''' throws at ToUpper; PrcChg's handler catches either and rolls back.
    ''' </summary>
    Private Function ObjectCheckAdd(ObjTyp As String, OldStr As String, ByRef IncTog As CheckBox) As String
        ObjectCheckAdd = OldStr
        If IncTog.Checked AndAlso OldStr.ToUpper.Contains(FndStr.Text.ToUpper) Then
            ObjectCheckAdd = Replace(OldStr, FndStr.Text, RepStr.Text)
            ' A row is added only when the text matched, and those rows are what PrcChg checks
            ' before enabling Accept.
            PrcGrd.Rows.Add(New String() {ObjTyp, IncTog.Text.Substring(0, 4), OldStr, ObjectCheckAdd})
        End If
    End Function

End Class
