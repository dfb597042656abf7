' Provides a dialog for managing parcels, which are named groups of drawing objects kept through
' the Parcels module, from inside AutoCAD. ListUpdate rebuilds the parcel grid from Parcels.List.
' Most buttons act on the selected grid rows, open a database transaction around their Parcels
' calls, and then refresh either the whole grid or just the count cell. Commands that need picks
' in the drawing hide the form with FormHide, prompt through the active editor, then bring the
' form back with FormShow. Polylines gathered by the select button stay in PlnLst until the
' process button turns each one into a parcel and clears the list. Layout and option settings are
' read from the registry on load and written back on close.
Imports System.ComponentModel
Imports cad = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports acad = Autodesk.AutoCAD.ApplicationServices
Imports geo = Autodesk.AutoCAD.Geometry
Imports ace = Autodesk.AutoCAD.EditorInput
Imports acd = Autodesk.AutoCAD.DatabaseServices
Imports DotNetSupp

''' <summary>
''' ParGrd holds one row per parcel: the name in column 0, the object count in column 1 and the
''' description in column 2. PrpGrd holds key/value pairs for the parcel on the current row.
''' Handlers find a parcel by reading column 0 of the current or selected row.
''' </summary>
Public Class ParManager

#Region " Class Wide Variables "
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Object ids picked by PlnSel_Click, waiting for PlnPrc_Click, which processes them in order
    ''' and then empties the list.
    ''' </summary>
    Private PlnLst As New List(Of acd.ObjectId)
    ''' <summary>
    ''' Registry subkey under C3DTools for the saved settings, and also the topic key passed to
    ''' ShowHelp.
    ''' </summary>
    Private ObjKey As String = "ParManDia"
#End Region

    ''' <summary>
    ''' Rebuilds every row of ParGrd from Parcels.List, with layout suspended so the grid redraws
    ''' once. GetData is called for each name inside one transaction, and the count is stored in the
    ''' cell as text. A Nothing or empty list leaves the grid empty.
    ''' </summary>
    Private Sub ListUpdate()
        ParGrd.SuspendLayout()
        ParGrd.Rows.Clear()
        Using Tm As acd.Transaction = ActDbs.TransactionManager.StartTransaction
            Dim Lst As List(Of String) = Parcels.List
            If Lst IsNot Nothing AndAlso Lst.Count > 0 Then
                For Each Nme As String In Lst
                    Dim Inf As Parcels.ParcelInfo = Parcels.GetData(Nme, False)
                    ParGrd.Rows.Add(Nme, Inf.ObjCnt.ToString, Inf.DesVal)
                Next
            End If
            Tm.Commit()
        End Using
        ParGrd.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Writes back the same registry values that MainForm_Load reads, so the splitter position, the
    ''' prefix text and the check boxes carry over between sessions.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        GenRegistry.RegPutValue("C3DTools", ObjKey, "HorSpl", HorSpl.SplitterDistance)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "PlnPre", PlnPre.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "PlnPad", PlnPad.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "PlnLbl", PlnLbl.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "PlnNum", PlnNum.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "PlnTxt", PlnTxt.Checked)
    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        If DarkTheme(ActEdt) Then GenForms.SetDark(CType(Me, Control), AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text
        ' Each RegGetValue supplies a default for the first run; the splitter starts at half the
        ' panel height, so a panel 400 pixels high gives 200.
        HorSpl.SplitterDistance = GenRegistry.RegGetValue("C3DTools", ObjKey, "HorSpl", HorSpl.Height * 0.5)
        PlnPre.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "PlnPre", "")
        PlnPad.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "PlnPad", True)
        PlnLbl.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "PlnLbl", True)
        PlnNum.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "PlnNum", True)
        PlnTxt.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "PlnTxt", False)
        ' The grid is filled first so the forced CurrentCellChanged call can load PrpGrd for
        ' whichever row is current; passing Nothing works because the handler never reads its
        ' arguments.
        Call ListUpdate()
        Call ParGrd_CurrentCellChanged(Nothing, Nothing)
        ' KeyPreview lets the form's KeyDown see Escape even while a grid or text box has focus,
        ' so Escape closes the dialog from anywhere in it.
        Me.KeyPreview = True
    End Sub

    ''' <summary>
    ''' Adds picked drawing objects to the single selected parcel. The parcel name is taken from the
    ''' current cell's row, so the current cell is expected to sit on the selected row. The filter
    ''' accepts lines, arcs, lightweight polylines, block references and MText by DXF type name.
    ''' Each picked id goes to Parcels.ObjectAdd, and the count cell is then refreshed from GetData.
    ''' </summary>
    Private Sub ObjAdd_Click(sender As Object, e As EventArgs) Handles ObjAdd.Click
        If ParGrd.SelectedRows.Count = 1 Then
            ' The form is hidden so the user can pick in the drawing; it is shown again whether or
            ' not the selection was cancelled.
            FormHide(ActEdt, Me, False)
            Dim Fls As New List(Of acd.TypedValue)
            Fls.Add(New acd.TypedValue(CInt(acd.DxfCode.Start), "LINE,ARC,LWPOLYLINE,INSERT,MTEXT"))
            Dim PNme As String = ParGrd(0, ParGrd.CurrentCell.RowIndex).Value
            EchoString(ActEdt, "DS> Select Geometry to Add to [" & PNme & "] ...", True)
            Dim Fil As New ace.SelectionFilter(Fls.ToArray)
            Dim Prp As ace.PromptSelectionResult = ActEdt.GetSelection(Fil)
            If Prp.Status = ace.PromptStatus.OK Then
                Using Tm As acd.Transaction = ActDbs.TransactionManager.StartTransaction
                    For Each Obj As acd.ObjectId In Prp.Value.GetObjectIds
                        Call Parcels.ObjectAdd(PNme, Obj)
                    Next
                    Dim Inf As Parcels.ParcelInfo = Parcels.GetData(PNme, False)
                    ParGrd(1, ParGrd.CurrentCell.RowIndex).Value = Inf.ObjCnt
                    Tm.Commit()
                End Using
            End If
            FormShow(ActEdt, Me, False)
        Else
            MsgBox("Select Only One Parcel!", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    ''' <summary>
    ''' Works like ObjAdd_Click but passes each picked id to Parcels.ObjectRemove; its filter lists
    ''' the same types except MTEXT. Only the count cell of the current row is updated afterwards.
    ''' </summary>
    Private Sub ObjRem_Click(sender As Object, e As EventArgs) Handles ObjRem.Click
        If ParGrd.SelectedRows.Count = 1 Then
            FormHide(ActEdt, Me, False)
            Dim Fls As New List(Of acd.TypedValue)
            Fls.Add(New acd.TypedValue(CInt(acd.DxfCode.Start), "LINE,ARC,LWPOLYLINE,INSERT"))
            Dim PNme As String = ParGrd(0, ParGrd.CurrentCell.RowIndex).Value
            EchoString(ActEdt, "DS> Select Geometry to Add to [" & PNme & "] ...", True)
            Dim Fil As New ace.SelectionFilter(Fls.ToArray)
            Dim Prp As ace.PromptSelectionResult = ActEdt.GetSelection(Fil)
            If Prp.Status = ace.PromptStatus.OK Then
                Using Tm As acd.Transaction = ActDbs.TransactionManager.StartTransaction
                    For Each Obj As acd.ObjectId In Prp.Value.GetObjectIds
                        Call Parcels.ObjectRemove(PNme, Obj)
                    Next
                    Dim Inf As Parcels.ParcelInfo = Parcels.GetData(PNme, False)
                    ParGrd(1, ParGrd.CurrentCell.RowIndex).Value = Inf.ObjCnt
                    Tm.Commit()
                End Using
            End If
            FormShow(ActEdt, Me, False)
        Else
            MsgBox("Select Only One Parcel!", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    ''' <summary>
    ''' Checks each selected parcel's make-up by counting the type names returned by
    ''' Parcels.ObjectList and echoes any problems to the command line. Names other than ARC, LINE,
    ''' LOTPOINT and POLYLINE are not counted. Parcels with no problems print nothing under the
    ''' header.
    ''' </summary>
    Private Sub ParAud_Click(sender As Object, e As EventArgs) Handles ParAud.Click
        EchoString(ActEdt, StrDup(50, "-"), True)
        EchoString(ActEdt, "Problems Found:", True)
        EchoString(ActEdt, StrDup(50, "-"), True)
        Using Tm As acd.Transaction = ActDbs.TransactionManager.StartTransaction
            For R As Integer = 0 To ParGrd.RowCount - 1
                If ParGrd.Rows(R).Selected Then
                    Dim CntPlnum As Integer = 0
                    Dim CntLotPtr As Integer = 0
                    Dim CntOther As Integer = 0
                    Dim IsValid As Boolean = False
                    Dim PrbLst As New List(Of String)
                    Dim PntNme As String = ParGrd(0, R).Value
                    Dim ObjLst As List(Of String) = Parcels.ObjectList(PntNme)
                    For Each ObjTyp As String In ObjLst
                        Select Case ObjTyp.ToUpper
                            Case "ARC", "LINE"
                                CntOther += 1
                            Case "LOTPOINT"
                                CntLotPtr += 1
                            Case "POLYLINE"
                                CntPlnum += 1
                        End Select
                    Next
                    ' With no polyline, a parcel needs exactly one lot pointer and at least four
                    ' line or arc segments. With one polyline, any loose segment is reported and
                    ' the pointer count is not checked. More than one polyline is always reported.
                    ' For example, 0 polylines, 1 LOTPOINT and 3 lines give a single message about
                    ' 3 segments.
                    If CntPlnum = 0 Then
                        If CntLotPtr <> 1 Then PrbLst.Add(PntNme & " has " & CntLotPtr.ToString & " lot pointers in the group!")
                        If CntOther < 4 Then PrbLst.Add(PntNme & " has " & CntOther.ToString & " only segments which could indicate a problem!")
                    ElseIf CntPlnum = 1 Then
                        If CntOther > 0 Then PrbLst.Add(PntNme & " has " & CntOther.ToString & " undesireable line/arc segments with a polyline!")
                    Else
                        PrbLst.Add(PntNme & " has " & CntPlnum.ToString & " polylines, only one allowed!")
                    End If
                    ' A separator follows each parcel's messages so the output for several parcels
                    ' stays apart.
                    If PrbLst.Count > 0 Then
                        For Each Prb As String In PrbLst
                            EchoString(ActEdt, Prb, True)
                        Next
                        EchoString(ActEdt, StrDup(50, "-"), True)
                    End If
                End If
            Next
            Tm.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Creates a parcel under a name the user enters, offering a key from DateTimeKey as the
    ''' default text. InputBox returns an empty string on Cancel, and GenStrings.IsValid decides
    ''' whether anything happens.
    ''' </summary>
    Private Sub ParCre_Click(sender As Object, e As EventArgs) Handles ParCre.Click
        Dim NewPar As String = DateTimeKey(Nothing)
        NewPar = InputBox("Enter a name for the new parcel.", "Create Parcel", NewPar)
        If GenStrings.IsValid(NewPar) Then
            Using Tm As acd.Transaction = ActDbs.TransactionManager.StartTransaction
                ' Duplicates are rejected against Parcels.List before AddByName is tried.
                If Not Parcels.List.Contains(NewPar) Then
                    If Parcels.AddByName(NewPar, "") Then
                        Call ListUpdate()
                        ' After the rebuild, only the new parcel's row is selected and the current
                        ' cell moves to its description column, which also fires
                        ' CurrentCellChanged and reloads PrpGrd.
                        For R As Integer = 0 To ParGrd.RowCount - 1
                            If ParGrd.Item(0, R).Value.ToString = NewPar Then
                                ParGrd.Rows(R).Selected = True
                                ParGrd.CurrentCell = ParGrd.Item(2, R)
                            Else
                                ParGrd.Rows(R).Selected = False
                            End If
                        Next
                    Else
                        MsgBox("Parcel Creation Failed!", MsgBoxStyle.Exclamation, Me.Text)
                    End If
                Else
                    MsgBox("Parcel Name Already Exists!", MsgBoxStyle.Exclamation, Me.Text)
                End If
                Tm.Commit()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Deletes every selected parcel. Yes also deletes the parcel's objects, No passes False so
    ''' only the parcel goes, and Cancel does nothing.
    ''' </summary>
    Private Sub ParDel_Click(sender As Object, e As EventArgs) Handles ParDel.Click
        Dim Rsp As MsgBoxResult = MsgBox("Delete Parcel Objects?", MsgBoxStyle.YesNoCancel, Me.Text)
        If Rsp <> MsgBoxResult.Cancel Then
            Dim doObj As Boolean = CBool(IIf(Rsp = MsgBoxResult.Yes, True, False))
            Using Tm As acd.Transaction = ActDbs.TransactionManager.StartTransaction
                ' Rows are read while the grid still holds the old list. The grid is rebuilt once,
                ' after the transaction commits, so deletions never shift the rows being looped
                ' over. A failed Delete is echoed and the loop moves on.
                For R As Integer = 0 To ParGrd.RowCount - 1
                    If ParGrd.Rows(R).Selected Then
                        Dim PNme As String = ParGrd(0, R).Value
                        If Not Parcels.Delete(PNme, doObj) Then
                            EchoString(ActEdt, "DS> Error(s) Deleting Parcel [" & PNme & "]", True)
                        End If
                    End If
                Next
                Tm.Commit()
            End Using
            Call ListUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Stores the current row's description in the parcel. The row comes from CurrentCell rather
    ''' than the event arguments, and column 2 is written whichever column was edited.
    ''' </summary>
    Private Sub ParGrd_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles ParGrd.CellEndEdit
        Dim PNme As String = ParGrd(0, ParGrd.CurrentCell.RowIndex).Value
        Dim NewDes As String = ParGrd(2, ParGrd.CurrentCell.RowIndex).Value
        Using Tm As acd.Transaction = ActDbs.TransactionManager.StartTransaction
            Parcels.DescPut(PNme, NewDes)
            Tm.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Reloads PrpGrd with the extended key/value data of the current parcel, but only when exactly
    ''' one row is selected; with none or several selected, PrpGrd keeps its previous rows.
    ''' </summary>
    Private Sub ParGrd_CurrentCellChanged(sender As Object, e As EventArgs) Handles ParGrd.CurrentCellChanged
        If Me.ParGrd.SelectedRows.Count = 1 Then
            Me.PrpGrd.Rows.Clear()
            Dim PNme As String = Me.ParGrd(0, Me.ParGrd.CurrentCell.RowIndex).Value
            Using Tm As acd.Transaction = ActDbs.TransactionManager.StartTransaction
                Dim LinLst As Dictionary(Of String, String) = Parcels.GetExtended(PNme)
                For Each Kvp As KeyValuePair(Of String, String) In LinLst
                    Me.PrpGrd.Rows.Add(Kvp.Key, Kvp.Value)
                Next
                Tm.Commit()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Commits a pending edit as soon as the cell turns dirty, so the cell's Value holds the edited
    ''' content without waiting for the user to leave the cell.
    ''' </summary>
    Private Sub ParGrd_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles ParGrd.CurrentCellDirtyStateChanged
        If ParGrd.IsCurrentCellDirty Then ParGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub

    ''' <summary>
    ''' Prompts for a new name for each selected row in turn, so three selected rows bring up three
    ''' input boxes. The grid is not rebuilt until the loop ends, so each OldNme is read from the
    ''' unchanged list. A name already in Parcels.List is refused, and an invalid answer skips that
    ''' row.
    ''' </summary>
    Private Sub ParRen_Click(sender As Object, e As EventArgs) Handles ParRen.Click
        For R As Integer = 0 To ParGrd.RowCount - 1
            If ParGrd.Rows(R).Selected Then
                Dim OldNme As String = ParGrd(0, R).Value
                Dim NewNme As String = InputBox("Enter a new name for this parcel.", "Rename Parcel", OldNme)
                If GenStrings.IsValid(NewNme) Then
                    Using Tm As acd.Transaction = ActDbs.TransactionManager.StartTransaction
                        If Not Parcels.List.Contains(NewNme) Then
                            If Not Parcels.Rename(OldNme, NewNme) Then
                                MsgBox("Parcel Rename Failed!", MsgBoxStyle.Exclamation, Me.Text)
                            End If
                        Else
                            MsgBox("Designated Name Already Exists!", MsgBoxStyle.Exclamation, Me.Text)
                        End If
                        Tm.Commit()
                    End Using
                End If
            End If
        Next
        Call ListUpdate()
    End Sub

    ''' <summary>
    ''' Zooms to the single selected parcel, highlights its objects and waits at the command line
    ''' for an answer, then removes the highlight and shows the form again.
    ''' </summary>
    Private Sub ParSho_Click(sender As Object, e As EventArgs) Handles ParSho.Click
        If ParGrd.SelectedRows.Count = 1 Then
            Using Tm As acd.Transaction = ActDbs.TransactionManager.StartTransaction
                Dim PNme As String = ParGrd(0, ParGrd.CurrentCell.RowIndex).Value
                Dim Ext As acd.Extents3d = Parcels.Extents(PNme)
                ' An Extents3d equal to a freshly constructed one is treated as no extents, and
                ' then nothing is zoomed or highlighted.
                If Not Ext.IsEqualTo(New acd.Extents3d) Then
                    FormHide(ActEdt, Me, False)
                    Call ZoomWindow(ActEdt, Ext.MinPoint, Ext.MaxPoint, 0.05)
                    Call Parcels.HighLight(PNme, True)
                    Dim Nil As New ace.PromptStringOptions(vbCrLf & "DS> Press ENTER to continue:")
                    Dim Rtn As ace.PromptResult = ActEdt.GetString(Nil)
                    Call Parcels.HighLight(PNme, False)
                    FormShow(ActEdt, Me, False)
                End If
                Tm.Commit()
            End Using
        Else
            MsgBox("Select Only One Parcel!", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    ''' <summary>
    ''' Turns each polyline in PlnLst into its own parcel. The name is either a running number
    ''' starting from PlnBeg or the text of the first TEXT or MText found inside the polyline, with
    ''' PlnPre put in front. The polyline is added to the parcel, along with its text object when
    ''' there is one. Afterwards PlnLst is emptied and the parcel grid is rebuilt.
    ''' </summary>
    Private Sub PlnPrc_Click(sender As Object, e As EventArgs) Handles PlnPrc.Click
        If PlnLst.Count > 0 Then
            ' Cwn is the running number. It increases for every polyline, named or not, so a
            ' skipped polyline still uses up a number.
            Dim Cwn As Integer = GenStrings.ToInteger(PlnBeg.Text)
            Using Tm As acd.Transaction = ActDbs.TransactionManager.StartTransaction
                Dim msp As acd.BlockTableRecord = ModelSpace(ActDbs, acd.OpenMode.ForWrite)
                For Each Pid As acd.ObjectId In PlnLst
                    Dim PntNme As String = ""
                    ' A default ObjectId is the null id, so IsValid stays false unless a text is
                    ' found or a label is created below.
                    Dim TxtObj As New acd.ObjectId
                    Dim NewPly As acd.Polyline = Pid.GetObject(acd.OpenMode.ForRead)
                    Dim NewVtx As List(Of geo.Point3d) = NewPly.Points(-1.0#)
                    If PlnNum.Checked Then
                        ' With padding on, the format string is 0000, so Cwn = 7 gives 0007;
                        ' without padding it stays 7.
                        PntNme = Format(Cwn, CStr(IIf(PlnPad.Checked, "0000", "0")))
                    Else
                        ' A window polygon needs at least three vertices, so a two-point polyline
                        ' cannot be named from text and is reported as unnamed.
                        If NewVtx.Count > 2 Then
                            Dim Fls As New List(Of acd.TypedValue)
                            Fls.Add(New acd.TypedValue(CInt(acd.DxfCode.Start), "TEXT,MTEXT"))
                            Dim Fil As New ace.SelectionFilter(Fls.ToArray)
                            Dim Prp As ace.PromptSelectionResult = ActEdt.SelectWindowPolygon(NewVtx.ToCollection, Fil)
                            If Prp.Status = ace.PromptStatus.OK Then
                                ' Only the first selected id is used, so when several texts lie
                                ' inside, selection order decides which one names the parcel.
                                ' Anything that is not MText is cast to DBText, and the TEXT,MTEXT
                                ' filter leaves no other type.
                                TxtObj = Prp.Value.GetObjectIds(0)
                                Dim ObjTxt As acd.Entity = TxtObj.GetObject(acd.OpenMode.ForRead)
                                If TypeOf ObjTxt Is acd.MText Then
                                    Dim oTxt As acd.MText = ObjTxt
                                    PntNme = oTxt.Text
                                Else
                                    Dim oTxt As acd.DBText = ObjTxt
                                    PntNme = oTxt.TextString
                                End If
                            End If
                        End If
                    End If
                    If GenStrings.IsValid(PntNme) Then
                        ' With prefix LOT- and name 0007, the parcel is named LOT-0007.
                        PntNme = PlnPre.Text & PntNme
                        ' ObjectAdd runs whatever AddByName returns.
                        Call Parcels.AddByName(PntNme, "")
                        Call Parcels.ObjectAdd(PntNme, Pid)
                        ' A label is created only when numbering is on, because otherwise an
                        ' existing text already names the parcel. It is centred on a centroid
                        ' computed inside the vertex outline, and its id joins the parcel through
                        ' the TxtObj check below.
                        If PlnNum.Checked Then
                            If PlnLbl.Checked Then
                                Dim LotLab As New acd.MText
                                LotLab.SetDatabaseDefaults()
                                LotLab.Attachment = acd.AttachmentPoint.MiddleCenter
                                LotLab.Location = SupExtPoint3d.Centroid(NewVtx, SupExtPoint3d.CentroidMethod.AlwaysInside)
                                LotLab.Contents = PntNme
                                msp.AppendEntity(LotLab)
                                Tm.AddNewlyCreatedDBObject(LotLab, True)
                                TxtObj = LotLab.ObjectId
                            End If
                        End If
                        If TxtObj.IsValid Then Call Parcels.ObjectAdd(PntNme, TxtObj)
                    Else
                        EchoString(ActEdt, "DS> Unnamed Polyline [" & Pid.ToString & "] was not processed!", True)
                    End If
                    Cwn += 1
                Next
                ' Clearing here means a second press of the process button reports no polylines
                ' until a new selection is made.
                PlnLst.Clear()
                PlnRes.Text = "(0) Objects"
                Call ListUpdate()
                Tm.Commit()
            End Using
        Else
            MsgBox("No Polylines Selected", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    ''' <summary>
    ''' Replaces PlnLst with the picked lightweight polylines and shows their count; if the prompt
    ''' is cancelled, the previous list and count are kept.
    ''' </summary>
    Private Sub PlnSel_Click(sender As Object, e As EventArgs) Handles PlnSel.Click
        FormHide(ActEdt, Me, False)
        Dim Fls As New List(Of acd.TypedValue)
        EchoString(ActEdt, "DS> Select Polylines ...", True)
        Fls.Add(New acd.TypedValue(CInt(acd.DxfCode.Start), "LWPOLYLINE"))
        Dim Fil As New ace.SelectionFilter(Fls.ToArray)
        Dim Prp As ace.PromptSelectionResult = ActEdt.GetSelection(Fil)
        If Prp.Status = ace.PromptStatus.OK Then
            PlnLst = New List(Of acd.ObjectId)(Prp.Value.GetObjectIds)
            PlnRes.Text = "(" & CStr(PlnLst.Count) & ") Objects"
        End If
        FormShow(ActEdt, Me, False)
    End Sub

    ''' <summary>
    ''' This button and the PrpGrd buttons below it pass the grid to SupExtDataGrid helpers.
    ''' </summary>
    Private Sub PrpAdd_Click(sender As Object, e As EventArgs) Handles PrpAdd.Click
        SupExtDataGrid.RowAdd(Me.PrpGrd)
    End Sub

    Private Sub PrpCpy_Click(sender As Object, e As EventArgs) Handles PrpCpy.Click
        SupExtDataGrid.SendToClipboard(Me.PrpGrd)
    End Sub

    Private Sub PrpFil_Click(sender As Object, e As EventArgs) Handles PrpFil.Click
        SupExtDataGrid.SendToFile(Me.PrpGrd)
    End Sub

    Private Sub PrpDel_Click(sender As Object, e As EventArgs) Handles PrpDel.Click
        SupExtDataGrid.RowDelete(Me.PrpGrd)
    End Sub

    ''' <summary>
    ''' Sorts on column 0 with the mode string A.
    ''' </summary>
    Private Sub PrpSrt_Click(sender As Object, e As EventArgs) Handles PrpSrt.Click
        SupExtDataGrid.Sort(Me.PrpGrd, 0, "A")
    End Sub

    ''' <summary>
    ''' Collects PrpGrd into a dictionary keyed by column 0. The loop stops at RowCount - 2, which
    ''' leaves out the grid's last row, the empty new row a DataGridView keeps when users may add
    ''' rows. Dictionary.Add throws on a repeated or Nothing field name.
    ''' </summary>
    Private Sub PrpSav_Click(sender As Object, e As EventArgs) Handles PrpSav.Click
        ' Commits any open cell edit first so a value still being typed is included.
        Me.PrpGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
        Dim LinDic As New Dictionary(Of String, String)
        For R As Integer = 0 To Me.PrpGrd.RowCount - 2
            Dim Fld As String = Me.PrpGrd(0, R).Value
            Dim Val As String = Me.PrpGrd(1, R).Value
            LinDic.Add(Fld, Val)
        Next
        Dim PNme As String = Me.ParGrd(0, Me.ParGrd.CurrentCell.RowIndex).Value
        Using Tm As acd.Transaction = ActDbs.TransactionManager.StartTransaction
            Tm.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Places a LOTPOINT block reference for the single selected parcel, creating the block
    ''' definition on first use, and adds the reference to the parcel. A parcel whose object list
    ''' already contains a LOTPOINT is refused.
    ''' </summary>
    Private Sub PtrAdd_Click(sender As Object, e As EventArgs) Handles PtrAdd.Click
        If ParGrd.SelectedRows.Count = 1 Then
            Using Tm As acd.Transaction = ActDbs.TransactionManager.StartTransaction
                Dim bt As acd.BlockTable = ActDbs.BlockTableId.GetObject(acd.OpenMode.ForWrite)
                Dim msp As acd.BlockTableRecord = ModelSpace(ActDbs, acd.OpenMode.ForWrite)
                Dim PntNme As String = ParGrd(0, ParGrd.CurrentCell.RowIndex).Value
                Dim TypPolCnt As Integer = 0, TypLotCnt As Integer = 0, TypOthCnt As Integer = 0
                Dim ObjLst As List(Of String) = Parcels.ObjectList(PntNme)
                For Each ObjTyp As String In ObjLst
                    Select Case ObjTyp.ToUpper
                        Case "ARC", "LINE"
                            TypOthCnt += 1
                        Case "LOTPOINT"
                            TypLotCnt += 1
                        Case "POLYLINE"
                            TypPolCnt += 1
                    End Select
                Next
                If TypLotCnt = 0 Then
                    Dim LotTyp As String = "LOTPOINT"
                    ' The definition is built only when it is missing from both BlockList and the
                    ' block table itself.
                    If Not BlockList(ActDbs, False, False).Contains(LotTyp) Then
                        If Not bt.Has(LotTyp) Then
                            Using btr As New acd.BlockTableRecord()
                                btr.Name = LotTyp
                                bt.Add(btr)
                                Tm.AddNewlyCreatedDBObject(btr, True)
                                ' The definition holds a radius-1 circle at the origin and two
                                ' lines from (5,0,0) whose other ends mirror each other across the
                                ' X axis. All three are on layer 0 with colour index 256, which is
                                ' ByLayer, so each insert takes the colour of its own layer.
                                Using acCirc As New acd.Circle()
                                    acCirc.SetDatabaseDefaults()
                                    acCirc.Radius = 1.0
                                    acCirc.LayerId = ActDbs.LayerZero
                                    acCirc.ColorIndex = 256
                                    btr.AppendEntity(acCirc)
                                    Tm.AddNewlyCreatedDBObject(acCirc, True)
                                End Using
                                Using acLine As New acd.Line()
                                    acLine.SetDatabaseDefaults()
                                    acLine.StartPoint = New geo.Point3d(5.0, 0, 0)
                                    acLine.EndPoint = New geo.Point3d((2.5 / 12.5), 0.9797959, 0)
                                    acLine.LayerId = ActDbs.LayerZero
                                    acLine.ColorIndex = 256
                                    btr.AppendEntity(acLine)
                                    Tm.AddNewlyCreatedDBObject(acLine, True)
                                End Using
                                Using acLine As New acd.Line()
                                    acLine.SetDatabaseDefaults()
                                    acLine.StartPoint = New geo.Point3d(5.0, 0, 0)
                                    acLine.EndPoint = New geo.Point3d((2.5 / 12.5), -0.9797959, 0)
                                    acLine.LayerId = ActDbs.LayerZero
                                    acLine.ColorIndex = 256
                                    btr.AppendEntity(acLine)
                                    Tm.AddNewlyCreatedDBObject(acLine, True)
                                End Using
                            End Using
                        End If
                    End If
                    FormHide(ActEdt, Me, False)
                    ' The user's object snap mode is saved here and restored after the picks,
                    ' whether they succeed or are cancelled.
                    Dim Otr As Integer = CInt(cad.GetSystemVariable("OSMODE"))
                    cad.SetSystemVariable("OSMODE", 1)
                    Dim InsNil As New ace.PromptPointOptions(vbCrLf & "DS> Pick Origin Point of Legal Description:")
                    Dim InsRes As ace.PromptPointResult = ActEdt.GetPoint(InsNil)
                    If InsRes.Status = ace.PromptStatus.OK Then
                        cad.SetSystemVariable("OSMODE", 513)
                        Dim RotNil As New ace.PromptPointOptions(vbCrLf & "DS> Pick Second Point to Define Direction:")
                        RotNil.UseBasePoint = True
                        RotNil.BasePoint = InsRes.Value
                        Dim RotRes As ace.PromptPointResult = ActEdt.GetPoint(RotNil)
                        If RotRes.Status = ace.PromptStatus.OK Then
                            ' The scale is 1.0 when the drawing units are meters and 2.5 for any
                            ' other unit, applied on all three axes.
                            Dim SclFac As Double = CDbl(IIf(ActDbs.Insunits = acd.UnitsValue.Meters, 1.0, 2.5))
                            Using acBlkRef As New acd.BlockReference(InsRes.Value, bt(LotTyp))
                                acBlkRef.SetDatabaseDefaults()
                                acBlkRef.ScaleFactors = New geo.Scale3d(SclFac, SclFac, SclFac)
                                ' The rotation is derived from the origin and the second picked
                                ' point through SupExtMath.AngleMath.
                                acBlkRef.Rotation = SupExtMath.AngleMath(InsRes.Value, RotRes.Value)
                                ' The reference goes on a DEFPOINTS layer obtained through
                                ' LayerAdd.
                                acBlkRef.LayerId = LayerAdd(ActDbs, "DEFPOINTS", -1)
                                msp.AppendEntity(acBlkRef)
                                Tm.AddNewlyCreatedDBObject(acBlkRef, True)
                                Call Parcels.ObjectAdd(PntNme, acBlkRef.ObjectId)
                            End Using
                            ' The count cell is increased in place rather than rebuilt. If it
                            ' still holds text from ListUpdate, VB's late-bound addition turns 2
                            ' into 3.
                            ParGrd(1, ParGrd.CurrentCell.RowIndex).Value += 1
                        End If
                    End If
                    cad.SetSystemVariable("OSMODE", Otr)
                    FormShow(ActEdt, Me, False)
                Else
                    MsgBox("Selected Parcel Already Has Pointer", MsgBoxStyle.Exclamation, Me.Text)
                End If
                Tm.Commit()
            End Using
        Else
            MsgBox("Select Only One Parcel!", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub SelAll_Click(sender As Object, e As EventArgs) Handles SelAll.Click
        For R As Integer = 0 To Me.ParGrd.RowCount - 1
            Me.ParGrd.Rows(R).Selected = True
        Next
    End Sub

    Private Sub SelNon_Click(sender As Object, e As EventArgs) Handles SelNon.Click
        For R As Integer = 0 To Me.ParGrd.RowCount - 1
            Me.ParGrd.Rows(R).Selected = False
        Next
    End Sub

    ''' <summary>
    ''' Selects only the rows whose count is zero. The count cell holds text from ListUpdate, but
    ''' VB's late-bound comparison converts it to a number, so "0" still matches.
    ''' </summary>
    Private Sub SelEmp_Click(sender As Object, e As EventArgs) Handles SelEmp.Click
        For R As Integer = 0 To Me.ParGrd.RowCount - 1
            If Me.ParGrd(1, R).Value = 0 Then
                Me.ParGrd.Rows(R).Selected = True
            Else
                Me.ParGrd.Rows(R).Selected = False
            End If
        Next
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ' ObjKey also serves as the help topic key.
        ShowHelp(ActEdt, Me.ObjKey)
    End Sub

End Class
