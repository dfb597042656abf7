' Event handlers for the MapPublish form. They close the form, pick colours into panels, choose
' output and settings files, and switch option controls on or off from the state of other
' controls. Geometry selection hides the form, reads an AutoCAD selection into the shared OidLst,
' then shows the form again. The KmlGrd block grid is filled from a block picker and an image
' dialog, exported through SupExtDataGrid helpers, and saved to or loaded from a settings file
' whose path is kept in KmlSet. Changes to LeaBak or LeaOvl call UpdateCheck and then UpdateRange.
Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Partial Public Class MapPublish
    Inherits System.Windows.Forms.Form

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Six colour panels share this handler, and sender is treated as a Panel. The dialog opens on
    ''' the panel's current colour, and a cancel leaves the panel unchanged.
    ''' </summary>
    Private Sub ColChg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FtrBak.Click, FtrFor.Click, HdrBak.Click, HdrFor.Click, IndBak.Click, IndFor.Click
        Dim PnlObj As Panel = sender
        Using ColDlg As New ColorDialog
            ColDlg.FullOpen = True
            ColDlg.Color = PnlObj.BackColor
            If ColDlg.ShowDialog = Windows.Forms.DialogResult.OK Then PnlObj.BackColor = ColDlg.Color
        End Using
    End Sub
    ''' <summary>
    ''' The filter follows the output choice: KML with KmlAsc gives .kml, KML with KmlZip gives
    ''' .kmz, and anything else gives .htm. The dialog is seeded from FilNam, and FilNam is only
    ''' overwritten on OK.
    ''' </summary>
    Private Sub FilSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilSel.Click
        Using SavDlg As New SaveFileDialog
            If OutKml.Checked And KmlAsc.Checked Then
                SavDlg.Filter = "Keyhole Markup Language Files (*.kml)|*.kml"
            ElseIf OutKml.Checked And KmlZip.Checked Then
                SavDlg.Filter = "Keyhole Markup Zipped Files (*.kmz)|*.kmz"
            Else
                SavDlg.Filter = "Hypertext Markup Language Files (*.htm)|*.htm"
            End If
            SavDlg.Title = "Specify Output File"
            SavDlg.FileName = FilNam.Text
            If SavDlg.ShowDialog = Windows.Forms.DialogResult.OK Then FilNam.Text = SavDlg.FileName
        End Using
    End Sub
    Private Sub GeoSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GeoSel.Click
        ' The form is hidden so the user can pick in the drawing, and it is shown again whatever
        ' the selection status.
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        Dim OurRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection
        ' When the prompt does not return OK, the list is emptied, so no earlier selection carries
        ' over.
        If OurRes.Status = PromptStatus.OK Then
            OidLst = New List(Of ObjectId)(OurRes.Value.GetObjectIds)
        Else
            OidLst.Clear()
        End If
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
    End Sub
    ''' <summary>
    ''' All three fill options share this handler, and only GeoFal enables GeoFpv and GeoFlb.
    ''' </summary>
    Private Sub GeoFillChecksChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GeoFal.CheckedChanged, GeoFda.CheckedChanged, GeoFno.CheckedChanged
        GeoFpv.Enabled = GeoFal.Checked
        GeoFlb.Enabled = GeoFal.Checked
    End Sub
    ''' <summary>
    ''' GeoUsl enables the layer list and GeoUsd enables the selection button. Either radio change
    ''' re-evaluates both.
    ''' </summary>
    Private Sub GeoOrganizeEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GeoUsd.CheckedChanged, GeoUsl.CheckedChanged
        GeoLay.Enabled = GeoUsl.Checked
        GeoSel.Enabled = GeoUsd.Checked
    End Sub
    Private Sub GmpBro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GmpBro.Click
        System.Diagnostics.Process.Start("https://developers.google.com/maps/documentation/javascript/tutorial#api_key")
    End Sub
    Private Sub KmlBlk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KmlBlk.Click
        ' Block names become keys with empty values for the picker. Dictionary.Add throws if a
        ' name appears twice.
        Dim NamLst As New Dictionary(Of String, String)
        ' The transaction only surrounds the block-table read and is disposed without a commit.
        Using AcadTran As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            For Each BlkNam As String In SupExtDatabase.BlockList(SupExtDatabase.ActDbs, False, False)
                NamLst.Add(BlkNam, "")
            Next
        End Using
        Dim UsrSel As String = AppSupport.SelectItem("Select Block", NamLst, False)
        ' An empty string from the picker means nothing was chosen.
        If UsrSel.Length > 0 Then
            ' When no cell is current, a row is added before the name goes into BlkNam of the
            ' current row.
            If KmlGrd.CurrentCell Is Nothing Then KmlGrd.Rows.Add(1)
            KmlGrd.Item("BlkNam", KmlGrd.CurrentCell.RowIndex).Value = UsrSel
            ' Flagging the cell dirty makes the grid treat the code-set value as a pending user
            ' edit.
            KmlGrd.NotifyCurrentCellDirty(True)
        End If
    End Sub
    Private Sub KmlBro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KmlBro.Click
        SupExtDataGrid.SendToBrowser(KmlGrd)
    End Sub
    Private Sub KmlExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KmlExl.Click
        SupExtDataGrid.SendToExcel(KmlGrd, False)
    End Sub
    Private Sub KmlImg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KmlImg.Click
        Using UsrOpn As New OpenFileDialog
            UsrOpn.Filter = "Portable Network Graphics Files (*.png)|*.png"
            UsrOpn.Title = "Select Image File"
            If UsrOpn.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                ' The chosen path goes into ImgFil of the row holding the current cell.
                KmlGrd.Item("ImgFil", KmlGrd.CurrentCell.RowIndex).Value = UsrOpn.FileName
                KmlGrd.NotifyCurrentCellDirty(True)
            End If
        End Using
    End Sub
    Private Sub KmlLinkOptionChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KmlEmb.CheckedChanged, KmlLnk.CheckedChanged
        ' Only the embed option enables the width and height fields and their labels. The link
        ' option disables them.
        KmlWlb.Enabled = KmlEmb.Checked
        KmlWid.Enabled = KmlEmb.Checked
        KmlHlb.Enabled = KmlEmb.Checked
        KmlHgt.Enabled = KmlEmb.Checked
    End Sub
    Private Sub KmlOpn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KmlOpn.Click
        Using Opn As New OpenFileDialog
            Opn.Filter = "KML Settings (*.mks)|*.mks"
            Opn.Title = "Select Settings File"
            If Opn.ShowDialog = DialogResult.OK Then
                Dim UsrFil As String = Opn.FileName
                LoadFile(UsrFil)
                ' KmlSet is updated only after LoadFile returns without throwing.
                KmlSet = UsrFil
            End If
        End Using
    End Sub
    Private Sub KmlSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KmlSav.Click
        ' The grid's last row is the new-row placeholder, so more than one row means at least one
        ' data row. For example, RowCount 3 writes a count of 2 and rows 0 and 1.
        If KmlGrd.RowCount > 1 Then
            Using Sav As New SaveFileDialog
                Sav.Filter = "MapPublish KML Settings (*.mks)|*.mks"
                Sav.Title = "Specify Output File"
                ' There is no overwrite prompt, and the writer opens with append False, so an
                ' existing file is replaced without warning.
                Sav.OverwritePrompt = False
                If Sav.ShowDialog = DialogResult.OK Then
                    Dim UsrFil As String = Sav.FileName
                    ' Encoding.Default is the system ANSI code page, so the ¦ separator is written
                    ' in that code page.
                    Using UsrSet As New StreamWriter(UsrFil, False, System.Text.Encoding.Default)
                        ' The layout is a header of FilKey plus version 1.0, then the row count,
                        ' then one line per row. Each row line holds BlkNam, ImgFil, ImgScl and
                        ' ImgCol separated by ¦, and empty cells add nothing between separators.
                        UsrSet.WriteLine(FilKey & " 1.0")
                        UsrSet.WriteLine(KmlGrd.RowCount - 1)
                        For KmlRow As Integer = 0 To KmlGrd.RowCount - 2
                            Dim OutStr As String = ""
                            OutStr &= KmlGrd.Item("BlkNam", KmlRow).Value
                            OutStr &= "¦"
                            OutStr &= KmlGrd.Item("ImgFil", KmlRow).Value
                            OutStr &= "¦"
                            OutStr &= KmlGrd.Item("ImgScl", KmlRow).Value
                            OutStr &= "¦"
                            OutStr &= KmlGrd.Item("ImgCol", KmlRow).Value
                            UsrSet.WriteLine(OutStr)
                        Next
                        UsrSet.Close()
                    End Using
                End If
            End Using
        Else
            MsgBox("Nothing To Process")
        End If

    End Sub
    Private Sub KmlTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KmlTbl.Click
        SupExtDataGrid.SendToTable(KmlGrd)
    End Sub
    Private Sub KmlWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KmlWrd.Click
        SupExtDataGrid.SendToWord(KmlGrd, False)
    End Sub
    Private Sub LayAllNonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LayAll.Click, LayNon.Click
        For LayIdx As Integer = 0 To GeoLay.Items.Count - 1
            ' Every list item is selected when LayAll raised the event and deselected when LayNon
            ' did.
            GeoLay.SetSelected(LayIdx, (sender Is LayAll))
        Next
    End Sub
    Private Sub LeaBak_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LeaBak.SelectedIndexChanged
        UpdateCheck()
        UpdateRange()
    End Sub
    Private Sub LeaOvl_CurrentCellChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LeaOvl.CurrentCellChanged
        UpdateCheck()
        UpdateRange()
    End Sub
    Private Sub LeaOvl_CurrentCellDirtyStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LeaOvl.CurrentCellDirtyStateChanged
        ' Checkbox edits are committed at once, so the new value takes effect without leaving the
        ' cell. Other cell types keep the grid's normal commit timing.
        If LeaOvl.IsCurrentCellDirty Then
            If LeaOvl.Columns(LeaOvl.CurrentCell.ColumnIndex).CellType.Equals(GetType(DataGridViewCheckBoxCell)) Then LeaOvl.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub
End Class
