' Lets the user edit the point groups of the active drawing from a dialog that lists every point
' in a grid, with a row's selection meaning membership in the group picked in GrpLst. Load starts
' one transaction and keeps it open: Accept commits it, Cancel or Escape aborts it, and
' FormClosing disposes it. Group changes reach the Points calls by three paths: clicking grid
' rows, editing the points text box, or running a bulk command from CmdLst. The GrdRea and TxtRea
' flags stop these paths from feeding back into each other while the code changes the selection or
' text itself.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports DotNetSupp.GenApplication
Imports DotNetSupp.GenFiles
Imports DotNetSupp.GenForms
Imports DotNetSupp.GenRegistry
Imports DotNetSupp.GenStrings
Imports DotNetSupp.GenSystem
Imports System.ComponentModel
Imports System.IO
Imports SupExt.SupExtAcaMgd.SupExtDatabase
Imports SupExt.SupExtAcaMgd.SupExtEditor
Imports SupExt.SupExtAcaMgd.SupExtEntity
Imports SupExt.SupExtAcaMgd.SupExtPoint2d
Imports SupExt.SupExtAcaMgd.SupExtPoint3d
Imports SupExt.SupExtAcaMgd.SupExtMath

Public Class PntGroupMgr

#Region "Declarations"

  ''' <summary>
  ''' When True, grid row-state and selection events write to the current group and rebuild the
  ''' points text. Code that selects rows itself clears it first, so those changes are not written
  ''' one row at a time.
  ''' </summary>
  Private GrdRea As Boolean = False
  ''' <summary>
  ''' When True, validating the points text box reselects grid rows and replaces the group's point
  ''' list. It starts False and is first set at the end of WrkGrd_SelectionChanged.
  ''' </summary>
  Private TxtRea As Boolean = False

  ''' <summary>
  ''' Held open for the form's whole life. A close that skips Accept leaves it uncommitted, so
  ''' disposing it in FormClosing discards the changes.
  ''' </summary>
  Private TrnAct As Autodesk.AutoCAD.DatabaseServices.Transaction = Nothing
  ''' <summary>
  ''' Serves as the registry key for saved layout settings and as the help topic key.
  ''' </summary>
  Private ObjKey As String = "PntGrpMgr"

#End Region

#Region "Buttons"

  ''' <summary>
  ''' Commit must come before Close, because Close runs FormClosing, which disposes the transaction.
  ''' </summary>
  Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click

    TrnAct.Commit()
    Me.Close()

  End Sub

  Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click

    ' Closing validates the points box again, which must not write the group after the abort.
    TxtRea = False
    TrnAct.Abort()
    Me.Close()

  End Sub

  ''' <summary>
  ''' Runs the chosen bulk command. "Add" entries select the matching rows and "Remove" entries
  ''' deselect them; rows that don't match keep their state.
  ''' </summary>
  Private Sub CmdBeg_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdBeg.Click

    ' Clears GrdRea so each row change in the loops below is not written to the group
    ' individually.
    GrdRea = False

    ' For example, "Remove Inside Window" gives False, so the rows inside the window are
    ' deselected.
    Dim CmdSel As Boolean = CmdLst.Text.StartsWith("Add")

    Select Case CmdLst.Text

      Case "Add All", "Remove All"

        For I As Integer = 0 To WrkGrd.RowCount - 1
          WrkGrd.Rows(I).Selected = CmdSel
        Next

      Case "Add Description Match", "Remove Description Match"

        For R As Integer = 0 To WrkGrd.RowCount - 1

          ' Column 4 holds the description. A row matches if it contains the field's text
          ' literally or fits it as a Like pattern. For example, "TREE*" matches "TREE 12" by
          ' Like, and the default "*" matches every row.
          Dim TxtVal As String = WrkGrd(4, R).Value.ToString

          If TxtVal.Contains(FldOne.Text) OrElse TxtVal Like FldOne.Text Then
            WrkGrd.Rows(R).Selected = CmdSel
          End If

        Next

      Case "Add Elevation Range", "Remove Elevation Range"

        ' Column 3 is tested against Min and Max; if either field is blank or not numeric, nothing
        ' changes.
        If FldOne.Text.IsValid AndAlso FldTwo.Text.IsValid Then
          If IsNumeric(FldOne.Text) AndAlso IsNumeric(FldTwo.Text) Then

            Dim DouOne As Double = FldOne.Text.ToDouble
            Dim DouTwo As Double = FldTwo.Text.ToDouble

            For R As Integer = 0 To WrkGrd.RowCount - 1
              If CDbl(WrkGrd(3, R).Value).Between(DouOne, DouTwo) Then
                WrkGrd.Rows(R).Selected = CmdSel
              End If
            Next

          End If
        End If

      Case "Add Inside Object", "Remove Inside Object"

        ' Disabled while the user picks in the drawing, so the grid can't be edited during the
        ' prompt.
        Me.Enabled = False

        Dim ObjPEO As New PromptEntityOptions(vbLf & "DS> Boundary Object: ")
        ObjPEO.SetRejectMessage(vbLf & "DS> Selection Error !")
        Dim ObjPER As PromptEntityResult = ActEdt.GetEntity(ObjPEO)

        If ObjPER.Status = PromptStatus.OK Then

          Dim ObjEnt As Entity = ObjPER.ObjectId.GetObject(OpenMode.ForRead)
          ' Fewer than three vertices can't enclose an area, so such objects are rejected. The
          ' test point takes column 2 as X and column 1 as Y, at Z 0.
          Dim ObjPts As List(Of Point3d) = SupExtEntity.Points(ObjEnt, -1)

          If ObjPts.Count > 2 Then

            For I As Integer = 0 To WrkGrd.RowCount - 1

              Dim ObjPnt As New Point3d(CDbl(WrkGrd.Item(2, I).Value), _
                                        CDbl(WrkGrd.Item(1, I).Value), 0)

              If SupExtMath.PntInPoly(ObjPnt, SupExtPoint3d.Extents(ObjPts), ObjPts, False) Then
                WrkGrd.Rows(I).Selected = CmdSel
              End If

            Next

          Else
            MsgBox("Invalid Linear Object!", vbExclamation, Me.Text)
          End If

        End If

        Me.Enabled = True

      Case "Add Inside Window", "Remove Inside Window"

        Me.Enabled = False

        Dim LLC As New PromptPointOptions(vbCrLf & "DS> Lower Left Corner:")
        Dim LLR As PromptPointResult = ActEdt.GetPoint(LLC)

        If LLR.Status = PromptStatus.OK Then

          Dim URC As New PromptCornerOptions(vbCrLf & "DS> Upper Right Corner:", LLR.Value)
          Dim URR As PromptPointResult = ActEdt.GetCorner(URC)

          If URR.Status = PromptStatus.OK Then
            For I As Integer = 0 To WrkGrd.RowCount - 1
              ' The test is inclusive on both axes. If the second corner is left of or below the
              ' first, the range is empty and no row changes.
              If WrkGrd.Item(2, I).Value >= LLR.Value.X AndAlso WrkGrd.Item(2, I).Value <= URR.Value.X Then
                If WrkGrd.Item(1, I).Value >= LLR.Value.Y AndAlso WrkGrd.Item(1, I).Value <= URR.Value.Y Then
                  WrkGrd.Rows(I).Selected = CmdSel
                End If
              End If
            Next
          End If

        End If

        Me.Enabled = True

      Case "Add Selected", "Remove Selected"

        ' The form is hidden while points are picked in the drawing. Rows are matched on the point
        ' number in column 0.
        FormHide(ActEdt, Me, False)

        Dim LstPts As List(Of SurveyPoint) = Points.SelectPoints("")

        For I As Integer = 0 To WrkGrd.RowCount - 1

          Dim BlnFnd As Boolean = False

          For Each PntPnt As SurveyPoint In LstPts

            If PntPnt.Point = WrkGrd(0, I).Value.ToString Then
              BlnFnd = True
              Exit For
            End If

          Next

          If BlnFnd Then
            WrkGrd.Rows(I).Selected = CmdSel
          End If

        Next

        FormShow(ActEdt, Me, False)

            Case "Add Number Range", "Remove Number Range"

                If FldOne.Text.IsValid AndAlso FldTwo.Text.IsValid Then
                    If IsNumeric(FldOne.Text) AndAlso IsNumeric(FldTwo.Text) Then

                        Dim IntOne As Integer = FldOne.Text.ToInteger
                        Dim IntTwo As Integer = FldTwo.Text.ToInteger

                        For R As Integer = 0 To WrkGrd.RowCount - 1
                            ' Column 0 text is converted to an integer before the range test.
                            If WrkGrd(0, R).Value.ToString.ToInteger.Between(IntOne, IntTwo) Then
                                WrkGrd.Rows(R).Selected = CmdSel
                            End If
                        Next

                    End If
                End If

        End Select

    ' Turns syncing back on, then rebuilds the text from the final selection. SelectionChanged
    ' leaves TxtRea True, so the validating call writes the whole list to the group once.
    GrdRea = True
        WrkGrd_SelectionChanged(Nothing, Nothing)
        GrpPts_Validating(Nothing, Nothing)

  End Sub

  ''' <summary>
  ''' Shows only the inputs the chosen command uses and fills in defaults. Elevation uses -32000 to
  ''' 32000, number uses 1 to 32000, and description uses "*". Other commands hide both fields.
  ''' </summary>
  Private Sub CmdLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CmdLst.SelectedIndexChanged

    Select Case CmdLst.Text

      Case "Add Elevation Range", "Remove Elevation Range"

        LabOne.Visible = True
        LabOne.Text = "Min:"
        FldOne.Visible = True
        FldOne.Text = "-32000"

        LabTwo.Visible = True
        LabTwo.Text = "Max:"
        FldTwo.Visible = True
        FldTwo.Text = "32000"

            Case "Add Number Range", "Remove Number Range"

                LabOne.Visible = True
                LabOne.Text = "Min:"
                FldOne.Visible = True
                FldOne.Text = "1"

                LabTwo.Visible = True
                LabTwo.Text = "Max:"
                FldTwo.Visible = True
                FldTwo.Text = "32000"

            Case "Add Description Match", "Remove Description Match"

                LabOne.Visible = True
                LabOne.Text = "Like:"
                FldOne.Visible = True
                FldOne.Text = "*"

                LabTwo.Visible = False
                FldTwo.Visible = False

            Case Else

                LabOne.Visible = False
                FldOne.Visible = False
                LabTwo.Visible = False
                FldTwo.Visible = False

        End Select

    End Sub

    ''' <summary>
    ''' Writes an HTML table of each group's name, description and point range to one fixed temp
    ''' file, which each run overwrites, then opens it with the shell's default handler. Nothing
    ''' happens when no groups exist.
    ''' </summary>
    Private Sub GrpBro_Click(ByVal sender As Object, ByVal e As EventArgs) Handles GrpBro.Click

        Dim LstGrp As List(Of String) = Points.GroupNames

        If LstGrp.Count > 0 Then

            Dim StrTml As String = ""

            StrTml += "<html><body>"

            StrTml += "<font face='Arial' size='2'>"
            StrTml += "<b>Drawing: " & ActEdt.DwgFull & "</b><hr><br>"

            StrTml += "<table style='font-family: Arial; font-size: 10pt; border-collapse: collapse' border='1' bordercolor='#000000' cellpadding='5'>"

            StrTml += "<tr><td><b>Name</b></td>"
            StrTml += "<td><b>Description</b></td>"
            StrTml += "<td><b>Points</b></td></tr>"

            For Each StrNam As String In LstGrp
                Dim StrPnt As String = Points.GroupRange(StrNam)
                Dim StrDes As String = Points.GroupDescGet(StrNam)
                StrTml += "<tr>"
                StrTml += "<td>" & StrNam & "</td>"
                StrTml += "<td>" & StrDes & "</td>"
                StrTml += "<td>" & StrPnt & "</td>"
                StrTml += "</tr>"
            Next

            StrTml += "</table></font>"
            StrTml += "</body></html>"

            Dim StrFil As String = Path.GetTempPath() & "tempfile.htm"
            File.WriteAllText(StrFil, StrTml)
            Process.Start(StrFil)

        End If

    End Sub

    Private Sub GrpCpy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles GrpCpy.Click

        Dim StrOld As String = GrpLst.Text
        ' The new name defaults to the old name with "-COPY" appended.
        Dim StrNew As String = InputBox("New Name:", "Group Copy", StrOld & "-COPY").Trim

        If StrNew.IsValid Then
            If Not Points.GroupCopy(StrOld, StrNew) Then
                MsgBox("Error Copying Group", vbExclamation, Me.Text)
            Else
                ' The name is listed only when GroupCopy reports success. Toggling Sorted off and
                ' on re-sorts the list so it includes the new entry.
                GrpLst.Items.Add(StrNew)
                GrpLst.Sorted = False
                GrpLst.Sorted = True
            End If
        End If

    End Sub

  Private Sub GrpDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpDel.Click

    Dim StrSel As String = GrpLst.Text

    If Points.GroupDelete(StrSel) Then
      GrpLst.Items.Remove(StrSel)
      ' Selecting the first remaining group reloads the grid selection through
      ' SelectedIndexChanged. If no groups remain, the grid keeps its last selection.
      If GrpLst.Items.Count > 0 Then GrpLst.SelectedIndex = 0
    Else
      MsgBox("Error Deleting Group", vbExclamation, Me.Text)
    End If

  End Sub

  Private Sub GrpDes_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpDes.TextChanged

    ' The description is saved on every keystroke to whichever group is currently selected.
    Points.GroupDescSet(GrpLst.Text, GrpDes.Text)

  End Sub

  ''' <summary>
  ''' Loads a group: it shows the group's range text and description, then selects exactly the rows
  ''' whose column-0 number is in that range. GrdRea is off while this happens, so loading writes
  ''' nothing back to the group.
  ''' </summary>
  Private Sub GrpLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpLst.SelectedIndexChanged

    GrdRea = False

    If GrpLst.SelectedIndex > -1 Then

      Dim StrSel As String = GrpLst.Text

      GrpPts.Text = Points.GroupRange(StrSel)
      GrpDes.Text = Points.GroupDescGet(StrSel)

      Dim LstPnt As List(Of String) = Points.RangeList(GrpPts.Text)

      WrkGrd.CurrentCell() = Nothing

      For I As Integer = 0 To WrkGrd.RowCount - 1
        Dim PntStr As String = WrkGrd.Item(0, I).Value
        WrkGrd.Rows(I).Selected = LstPnt.Contains(PntStr)
        ' With RowHid checked, only member rows stay visible.
        If RowHid.Checked Then WrkGrd.Rows(I).Visible = WrkGrd.Rows(I).Selected
      Next

    End If

    GrdRea = True

  End Sub

  Private Sub GrpNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpNew.Click

    Dim StrGrp As String = InputBox("Group Name:", "Group New").Trim

    If StrGrp.IsValid Then
      If Points.GroupAdd(StrGrp) Then
        GrpLst.Items.Add(StrGrp)
        ' Setting Text selects the new item, which fires SelectedIndexChanged and loads its
        ' membership into the grid.
        GrpLst.Text = StrGrp
      Else
        MsgBox("Error Adding Group", vbExclamation, Me.Text)
      End If
    End If

  End Sub

  Private Sub GrpPts_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles GrpPts.KeyPress

    ' Enter applies the text at once without leaving the box. Handled stops the control's own
    ' handling of the key.
    If e.KeyChar = Chr(Keys.Enter) Then
      GrpPts_Validating(Nothing, Nothing)
      e.Handled = True
    End If

  End Sub

  Private Sub GrpPts_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpPts.TextChanged

    ' Measures the wrapped text; a vertical scrollbar is shown only when it is taller than the
    ' box.
    Dim Siz As System.Drawing.Size = TextRenderer.MeasureText(GrpPts.Text, GrpPts.Font, New Size(GrpPts.Width, Int32.MaxValue), TextFormatFlags.WordBreak Or TextFormatFlags.TextBoxControl)

    If Siz.Height > GrpPts.Height Then
      GrpPts.ScrollBars = ScrollBars.Vertical
    Else
      GrpPts.ScrollBars = ScrollBars.None
    End If

  End Sub

  ''' <summary>
  ''' Parses the text into point numbers, selects exactly those rows and hands the full parsed list
  ''' to GroupPointsSet. Numbers with no matching row are passed along as well.
  ''' </summary>
  Private Sub GrpPts_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles GrpPts.Validating

    If TxtRea Then

      GrdRea = False

      Dim LstPnt As List(Of String) = Points.RangeList(GrpPts.Text)

      For I As Integer = 0 To WrkGrd.RowCount - 1
        Dim PntStr As String = WrkGrd.Item(0, I).Value
        WrkGrd.Rows(I).Selected = LstPnt.Contains(PntStr)
      Next

      Points.GroupPointsSet(GrpLst.Text, LstPnt)

      GrdRea = True

    End If

  End Sub

  Private Sub GrpRen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles GrpRen.Click

    Dim StrOld As String = GrpLst.Text
    Dim StrNew As String = InputBox("New Name:", "Group Rename", StrOld).Trim

    If StrNew.IsValid Then
      If Not Points.GroupRename(StrOld, StrNew) Then
        MsgBox("Error Renaming Group", vbExclamation, Me.Text)
      Else
        ' Replaces the entry at the selected index, then re-sorts the list the same way copy does.
        GrpLst.Items(GrpLst.SelectedIndex) = StrNew
        GrpLst.Sorted = False
        GrpLst.Sorted = True
      End If
    End If

  End Sub

  Private Sub RowHid_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RowHid.Click

    ' Unchecking shows every row again; checking hides nothing until the next group is loaded.
    If Not RowHid.Checked Then
      For I As Integer = 0 To WrkGrd.RowCount - 1
        WrkGrd.Rows(I).Visible = True
      Next
    End If

  End Sub

  Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShoHlp.Click

    ShowHelp(ActEdt, ObjKey)

  End Sub

#End Region

#Region "WrkGrd"

  ''' <summary>
  ''' Handles user clicks: each row that gains or loses selection adds or removes its column-0
  ''' number in the current group. Setting Selected in GrpLst_SelectedIndexChanged and CmdBeg_Click
  ''' also raises this event, but only writes while GrdRea is True.
  ''' </summary>
  Private Sub WrkGrd_RowStateChanged(ByVal sender As Object, ByVal e As DataGridViewRowStateChangedEventArgs) Handles WrkGrd.RowStateChanged

    If GrdRea Then
      If e.StateChanged = DataGridViewElementStates.Selected Then

        Dim RowIdx As Integer = e.Row.Index
        Dim PntStr As String = WrkGrd.Item(0, RowIdx).Value

        If WrkGrd.Rows(RowIdx).Selected Then
          Points.GroupPointsAdd(GrpLst.Text, New List(Of String)({PntStr}))
        Else
          Points.GroupPointsDelete(GrpLst.Text, New List(Of String)({PntStr}))
        End If

      End If
    End If

  End Sub

  ''' <summary>
  ''' Collects the selected rows' numbers, sorts them and compacts them with RangeString into the
  ''' text box. TxtRea is cleared during the write and set True afterwards.
  ''' </summary>
  Private Sub WrkGrd_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles WrkGrd.SelectionChanged

    If GrdRea Then
            Dim LstGrd As List(Of String) = New List(Of String)
            For Each Row As DataGridViewRow In WrkGrd.SelectedRows
                LstGrd.Add(Row.Cells(0).Value)
            Next

            TxtRea = False
      SortNumericAlpha(LstGrd)
      GrpPts.Text = Points.RangeString(LstGrd)
      TxtRea = True
    End If

  End Sub

  ''' <summary>
  ''' Compares column 0 as integers. A value that won't convert throws, leaves Handled False and
  ''' falls back to the default comparison; equal numbers give 1.
  ''' </summary>
  Private Sub WrkGrd_SortCompare(ByVal sender As Object, ByVal e As DataGridViewSortCompareEventArgs) Handles WrkGrd.SortCompare

    If e.Column.Index = 0 Then
      Try
        e.SortResult = IIf(CInt(e.CellValue1) < CInt(e.CellValue2), -1, 1)
        e.Handled = True
      Catch
      End Try
    End If

  End Sub

#End Region

#Region "Form"

  Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    ' Panel1's width is saved here and restored on load as the splitter distance.
    RegPutValue("C3DTools", ObjKey, "SplCon", SplCon.Panel1.Width)
    RegPutValue("C3DTools", ObjKey, "RowHid", RowHid.Checked)

    TrnAct.Dispose()

  End Sub

  ''' <summary>
  ''' Escape reaches this handler because load sets KeyPreview, and it behaves the same as Cancel.
  ''' </summary>
  Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

    If e.KeyCode = Keys.Escape Then
      Cancel_Click(Nothing, Nothing)
    End If

  End Sub

  ''' <summary>
  ''' Starts the transaction, restores the saved settings, fills the grid with all points sorted by
  ''' number and selects the first group. That selection loads the group's membership inside
  ''' GrpLst_SelectedIndexChanged, which turns GrdRea on when it finishes.
  ''' </summary>
  Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    If ActEdt.DarkTheme Then SetDark(Me, AppSupport.AppUseBlu)
    If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text

    TrnAct = ActDbs.TransactionManager.StartTransaction

    SplCon.SplitterDistance = CType(RegGetValue("C3DTools", ObjKey, "SplCon", SplCon.Panel1.Width), Integer)
    RowHid.Checked = CType(RegGetValue("C3DTools", ObjKey, "RowHid", False), Boolean)

    ActEdt.EchoString("DS> Obtaining, Sorting & Displaying Points ... ", False) : DoEvents()

    AddHandler WrkGrd.SortCompare, AddressOf Me.WrkGrd_SortCompare
    Points.FillGrid(WrkGrd, Points.GetAll)

    If WrkGrd.RowCount > 0 Then
      WrkGrd.Sort(WrkGrd.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
    End If

    ActEdt.EchoString("DS> Obtaining, Sorting & Displaying Points ... Done.", True) : DoEvents()

    If WrkGrd.RowCount > 0 Then

      Dim LstNam As List(Of String) = Points.GroupNames
      If LstNam.Count > 0 Then GrpLst.Items.AddRange(LstNam.ToArray) : GrpLst.SelectedIndex = 0

      Me.KeyPreview = True

      GrdRea = True

    Else

      ' With no points, the form is made invisible before closing. The close still runs
      ' FormClosing, which saves settings and disposes the transaction; the message is shown
      ' afterwards.
      Me.Opacity = 0
      Me.Close()

      MsgBox("No Points in Drawing", vbExclamation, Me.Text)

    End If


  End Sub


#End Region

End Class
