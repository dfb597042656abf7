' Handles the user events of a wizard-style publishing form. Option toggles enable or disable
' their dependent controls, dialogs fill in file names, colours and grid cells, and a back button
' steps through tab pages that have hidden headers. On load, each option is read from the registry
' under ObjKey with a default, the settings file named by KmlSet is loaded, and layer names fill
' GeoLay. On closing, the same keys are written back, so load and close must keep matching key
' names and value types. KML grid rows can be saved to a settings file in the format that LoadFile
' is given.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp.GenArray
Imports DotNetSupp.GenDebug
Imports DotNetSupp.GenFile
Imports DotNetSupp.GenForms
Imports DotNetSupp.GenRegistry
Imports DotNetSupp.GenString
Imports System.IO
Imports System.Text

Partial Public Class MapPublish
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Closing here still raises FormClosing, so the current options are saved to the registry even
    ''' when the user cancels.
    ''' </summary>
    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Close()
    End Sub

    ''' <summary>
    ''' One handler serves all six colour swatches, so each sender must be a Panel or DirectCast
    ''' throws. The chosen colour lives only in the panel's BackColor, which FormClosing saves as an
    ''' ARGB integer.
    ''' </summary>
    Private Sub ColChg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FtrBak.Click, FtrFor.Click, HdrBak.Click, HdrFor.Click, IndBak.Click, IndFor.Click

        Dim PnlCtl As Panel = DirectCast(sender, Panel)

        Using ColDlg As New ColorDialog

            ColDlg.FullOpen = True
            ' The dialog opens on the panel's current colour. A cancelled dialog leaves BackColor
            ' untouched because the assignment only runs on OK.
            ColDlg.Color = PnlCtl.BackColor
            If ColDlg.ShowDialog = Windows.Forms.DialogResult.OK Then PnlCtl.BackColor = ColDlg.Color

        End Using

    End Sub

    Private Sub FilSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FilSel.Click

        Using SavDlg As New SaveFileDialog

            ' The filter follows the output choice: KML with KmlAsc gives .kml and KML with KmlZip
            ' gives .kmz. Every other combination falls back to .htm.
            If OutKml.Checked And KmlAsc.Checked Then
                SavDlg.Filter = "Keyhole Markup Language Files (*.kml)|*.kml"
            ElseIf OutKml.Checked And KmlZip.Checked Then
                SavDlg.Filter = "Keyhole Markup Zipped Files (*.kmz)|*.kmz"
            Else
                SavDlg.Filter = "Hypertext Markup Language Files (*.htm)|*.htm"
            End If

            SavDlg.Title = "Specify Output File"
            ' The dialog is seeded with the current name, and FilNam only changes when the user
            ' confirms.
            SavDlg.FileName = FilNam.Text

            If SavDlg.ShowDialog = Windows.Forms.DialogResult.OK Then FilNam.Text = SavDlg.FileName

        End Using

    End Sub

    Private Sub GeoSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GeoSel.Click

        ' The form is hidden while the editor takes the selection and is shown again afterwards. A
        ' cancelled or failed pick empties OidLst rather than keeping the earlier set.
        FormHide(ActEdt(), Me, False)
        Dim GetRes As PromptSelectionResult = ActEdt.GetSelection()
        If GetRes.Status = PromptStatus.OK Then
            OidLst = New List(Of ObjectId)(GetRes.Value.GetObjectIds())
        Else
            OidLst.Clear()
        End If
        FormShow(ActEdt(), Me, False)

    End Sub

    Private Sub GeoFillChecksChanged(sender As Object, e As EventArgs) Handles GeoFno.CheckedChanged, GeoFal.CheckedChanged, GeoFda.CheckedChanged

        ' The value and its label are usable only when GeoFal is the checked fill option. All
        ' three fill options share this handler, so any switch refreshes them.
        GeoFpv.Enabled = GeoFal.Checked
        GeoFlb.Enabled = GeoFal.Checked

    End Sub

    Private Sub GeoOrganizeEvent(sender As Object, e As EventArgs) Handles GeoUsl.CheckedChanged, GeoUsd.CheckedChanged

        ' Choosing by layer enables the layer list, and choosing by selection enables the pick
        ' button.
        GeoLay.Enabled = GeoUsl.Checked
        GeoSel.Enabled = GeoUsd.Checked

    End Sub

    Private Sub GmpBro_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GmpBro.Click

        ' Opens the mapping API key guide in the default browser through the shell.
        System.Diagnostics.Process.Start("https://developers.google.com/maps/documentation/javascript/tutorial#api_key")

    End Sub

    Private Sub KmlBlk_Click(sender As Object, e As EventArgs) Handles KmlBlk.Click

        Dim BlkLst As New Dictionary(Of String, String)

        ' BlockList reads the drawing database, so it runs inside a transaction. Dictionary.Add
        ' requires the returned names to be unique.
        Using ActDbs.TransactionManager.StartTransaction

            For Each Nam As String In BlockList(ActDbs, False, False)
                BlkLst.Add(Nam, "")
            Next

        End Using

        Dim Res As String = SelectItem("Select Block", BlkLst, False)
        ' An empty result means no block was chosen, and the grid is left alone.
        If Res.Length > 0 Then
            ' With no current cell, a new row is added; Rows.Add returns that row's index, and its
            ' BlkNam cell becomes current. The name always goes into the BlkNam column of the
            ' current row, whichever column the cursor was in.
            If KmlGrd.CurrentCell Is Nothing Then KmlGrd.CurrentCell = KmlGrd.Item("BlkNam", KmlGrd.Rows.Add(1))
            KmlGrd.Item("BlkNam", KmlGrd.CurrentCell.RowIndex).Value = Res
            ' Marking the cell dirty makes the grid treat the programmatic value as a user edit.
            KmlGrd.NotifyCurrentCellDirty(True)
        End If

    End Sub

    Private Sub KmlBro_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles KmlBro.Click
        SupExtDataGrid.SendToBrowser(KmlGrd)
    End Sub

    Private Sub KmlExl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles KmlExl.Click
        SupExtDataGrid.SendToExcel(KmlGrd, False)
    End Sub

    Private Sub KmlImg_Click(sender As Object, e As EventArgs) Handles KmlImg.Click

        Using OpnDlg As New OpenFileDialog

            OpnDlg.Filter = "Portable Network Graphics Files (*.png)|*.png"
            OpnDlg.Title = "Select Image File"

            If OpnDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Same pattern as KmlBlk: a row is created if needed, and the chosen PNG path goes
                ' into the ImgFil column.
                If KmlGrd.CurrentCell Is Nothing Then KmlGrd.CurrentCell = KmlGrd.Item("ImgFil", KmlGrd.Rows.Add(1))
                KmlGrd.Item("ImgFil", KmlGrd.CurrentCell.RowIndex).Value = OpnDlg.FileName
                KmlGrd.NotifyCurrentCellDirty(True)
            End If

        End Using

    End Sub

    Private Sub KmlLinkOptionChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles KmlEmb.CheckedChanged, KmlLnk.CheckedChanged

        ' Width and height inputs apply only to embedded images, so they are enabled only while
        ' KmlEmb is checked.
        KmlWlb.Enabled = KmlEmb.Checked
        KmlWid.Enabled = KmlEmb.Checked
        KmlHlb.Enabled = KmlEmb.Checked
        KmlHgt.Enabled = KmlEmb.Checked

    End Sub

    Private Sub KmlOpn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles KmlOpn.Click

        Using OpnDlg As New OpenFileDialog

            OpnDlg.Filter = "KML Settings (*.mks)|*.mks"
            OpnDlg.Title = "Select Settings File"

            If OpnDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim Fil As String = OpnDlg.FileName
                ' KmlSet is updated only after LoadFile returns. FormClosing stores it as LstSet,
                ' so the next load reopens this file.
                LoadFile(Fil)
                KmlSet = Fil
            End If

        End Using

    End Sub

    Private Sub KmlSav_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles KmlSav.Click

        ' The last grid row is the new-row placeholder, so more than one row means at least one
        ' real entry.
        If KmlGrd.RowCount > 1 Then
            Using SavDlg As New SaveFileDialog

                SavDlg.Filter = "MapPublish KML Settings (*.mks)|*.mks"
                SavDlg.Title = "Specify Output File"
                ' An existing file is replaced without asking, since the writer is opened with
                ' append set to False.
                SavDlg.OverwritePrompt = False
                If SavDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Dim OutFil As String = SavDlg.FileName
                    ' The text is written in the system's default ANSI code page, so the byte
                    ' value of the ¦ separator depends on that code page.
                    Using SW As New StreamWriter(OutFil, False, Encoding.Default)
                        SW.WriteLine(FilKey & " 1.0")
                        ' The second line holds the entry count. For example, three filled rows
                        ' plus the placeholder give RowCount 4, so 3 is written and rows 0 to 2
                        ' follow.
                        SW.WriteLine(KmlGrd.RowCount - 1)
                        For R As Integer = 0 To KmlGrd.RowCount - 2
                            ' Each row becomes four cell values joined by ¦ in the order BlkNam,
                            ' ImgFil, ImgScl, ImgCol. An empty cell concatenates as an empty
                            ' string, so the field count stays four.
                            Dim Det As String = ""
                            Det &= KmlGrd.Item("BlkNam", R).Value
                            Det &= "¦"
                            Det &= KmlGrd.Item("ImgFil", R).Value
                            Det &= "¦"
                            Det &= KmlGrd.Item("ImgScl", R).Value
                            Det &= "¦"
                            Det &= KmlGrd.Item("ImgCol", R).Value
                            SW.WriteLine(Det)
                        Next
                        SW.Close()
                    End Using
                End If

            End Using
        Else
            ' Reached when only the placeholder row exists.
            MsgBox("Nothing To Process")
        End If

    End Sub

    Private Sub KmlTbl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles KmlTbl.Click
        SendToTable(KmlGrd)
    End Sub

    Private Sub KmlWrd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles KmlWrd.Click
        SupExtDataGrid.SendToWord(KmlGrd, False)
    End Sub

    Private Sub LayAllNonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LayAll.Click, LayNon.Click
        For I As Integer = 0 To GeoLay.Items.Count - 1
            ' The same handler selects every layer when LayAll raised the click and clears every
            ' layer for LayNon.
            GeoLay.SetSelected(I, sender Is LayAll)
        Next
    End Sub

    Private Sub LeaBak_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LeaBak.SelectedIndexChanged

        ' Changing the background runs the same two refreshes, in the same order, as moving the
        ' current overlay cell.
        UpdateCheck()
        UpdateRange()

    End Sub

    Private Sub LeaOvl_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LeaOvl.CurrentCellChanged

        UpdateCheck()
        UpdateRange()

    End Sub

    Private Sub LeaOvl_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LeaOvl.CurrentCellDirtyStateChanged

        ' A checkbox edit normally commits only when the cell is left. Committing as soon as it
        ' turns dirty applies the tick at once, while text cells keep their normal edit behaviour.
        If LeaOvl.IsCurrentCellDirty Then
            If LeaOvl.Columns(LeaOvl.CurrentCell.ColumnIndex).CellType.Equals(GetType(DataGridViewCheckBoxCell)) Then
                LeaOvl.CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If
        End If

    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Every key written here has a matching RegGetValue in MainForm_Load. Renaming one on a
        ' single side loses that setting.
        RegPutValue("C3DTools", ObjKey, "OutKml", OutKml.Checked)
        RegPutValue("C3DTools", ObjKey, "OutLea", OutLea.Checked)
        RegPutValue("C3DTools", ObjKey, "OutGmp", OutGmp.Checked)
        RegPutValue("C3DTools", ObjKey, "GmpKey", GmpKey.Text)
        RegPutValue("C3DTools", ObjKey, "GmpOpt", GmpOpt.SelectedIndex)
        RegPutValue("C3DTools", ObjKey, "GeoUsd", GeoUsd.Checked)
        RegPutValue("C3DTools", ObjKey, "GeoUsl", GeoUsl.Checked)
        RegPutValue("C3DTools", ObjKey, "GeoEdg", GeoEdg.Checked)
        RegPutValue("C3DTools", ObjKey, "GeoFno", GeoFno.Checked)
        RegPutValue("C3DTools", ObjKey, "GeoFal", GeoFal.Checked)
        RegPutValue("C3DTools", ObjKey, "GeoFda", GeoFda.Checked)
        RegPutValue("C3DTools", ObjKey, "GeoFpv", GeoFpv.Value)
        RegPutValue("C3DTools", ObjKey, "ColAdj", ColAdj.Value)
        RegPutValue("C3DTools", ObjKey, "LinWid", LinWid.Value)
        RegPutValue("C3DTools", ObjKey, "LeaBak", LeaBak.Text)
        RegPutValue("C3DTools", ObjKey, "FntNam", FntNam.Text)
        RegPutValue("C3DTools", ObjKey, "FntSiz", FntSiz.Text)
        ' Colours are stored as ARGB integers, and Load turns them back with Color.FromArgb.
        RegPutValue("C3DTools", ObjKey, "FtrBak", FtrBak.BackColor.ToArgb)
        RegPutValue("C3DTools", ObjKey, "FtrFor", FtrFor.BackColor.ToArgb)
        RegPutValue("C3DTools", ObjKey, "FtrHgt", FtrHgt.Value)
        RegPutValue("C3DTools", ObjKey, "FtrTxt", FtrTxt.Text)
        RegPutValue("C3DTools", ObjKey, "HdrBak", HdrBak.BackColor.ToArgb)
        RegPutValue("C3DTools", ObjKey, "HdrFor", HdrFor.BackColor.ToArgb)
        RegPutValue("C3DTools", ObjKey, "HdrHgt", HdrHgt.Value)
        RegPutValue("C3DTools", ObjKey, "HdrTxt", HdrTxt.Text)
        RegPutValue("C3DTools", ObjKey, "IndBak", IndBak.BackColor.ToArgb)
        RegPutValue("C3DTools", ObjKey, "IndFor", IndFor.BackColor.ToArgb)
        RegPutValue("C3DTools", ObjKey, "IndWid", IndWid.Value)
        RegPutValue("C3DTools", ObjKey, "IndZom", IndZom.Text)
        RegPutValue("C3DTools", ObjKey, "ShoNow", ShoNow.Checked)
        RegPutValue("C3DTools", ObjKey, "ZomIni", ZomIni.Text)
        RegPutValue("C3DTools", ObjKey, "KmlLnk", KmlLnk.Checked)
        RegPutValue("C3DTools", ObjKey, "KmlEmb", KmlEmb.Checked)
        RegPutValue("C3DTools", ObjKey, "KmlWid", KmlWid.Text)
        RegPutValue("C3DTools", ObjKey, "KmlHgt", KmlHgt.Text)
        RegPutValue("C3DTools", ObjKey, "KmlAsc", KmlAsc.Checked)
        RegPutValue("C3DTools", ObjKey, "KmlZip", KmlZip.Checked)
        RegPutValue("C3DTools", ObjKey, "KmlPrp", KmlPrp.Checked)
        RegPutValue("C3DTools", ObjKey, "KmlNod", KmlNod.Checked)
        RegPutValue("C3DTools", ObjKey, "LstSet", KmlSet)

    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' This works for whichever control has focus only because Load sets KeyPreview to True.
        If e.KeyCode = Keys.Escape Then Close()
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The theme is applied before any control is filled.
        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)

        If Not System.Diagnostics.Debugger.IsAttached Then Text = "C3DTools " & Text
        ' OrgCap holds the base caption. PrgBak appends the current tab's text to it, starting
        ' here with Begin.
        OrgCap = Text
        Text = OrgCap & " - Begin"

        ' Font names are added before FntNam.Text is restored, so a saved font name can match a
        ' listed item.
        For Each Fam As FontFamily In FontFamily.Families
            FntNam.Items.Add(Fam.Name)
        Next

        BuildAllLayers()
        ' A fixed one-pixel item size hides the tab headers, so pages change only through the
        ' wizard buttons.
        TabCon.ItemSize = New Size(0, 1)
        TabCon.SizeMode = TabSizeMode.Fixed

        ' Each read supplies a first-run default. Setting these checked states raises the
        ' CheckedChanged handlers, which also set FilNam and enable or disable dependent controls.
        OutKml.Checked = RegGetValue("C3DTools", ObjKey, "OutKml", False)
        OutLea.Checked = RegGetValue("C3DTools", ObjKey, "OutLea", True)
        OutGmp.Checked = RegGetValue("C3DTools", ObjKey, "OutGmp", False)
        GmpKey.Text = RegGetValue("C3DTools", ObjKey, "GmpKey", "")
        GmpOpt.SelectedIndex = RegGetValue("C3DTools", ObjKey, "GmpOpt", 0)
        GeoUsd.Checked = RegGetValue("C3DTools", ObjKey, "GeoUsd", False)
        GeoUsl.Checked = RegGetValue("C3DTools", ObjKey, "GeoUsl", True)
        GeoEdg.Checked = RegGetValue("C3DTools", ObjKey, "GeoEdg", False)
        GeoFno.Checked = RegGetValue("C3DTools", ObjKey, "GeoFno", True)
        GeoFal.Checked = RegGetValue("C3DTools", ObjKey, "GeoFal", False)
        GeoFda.Checked = RegGetValue("C3DTools", ObjKey, "GeoFda", False)
        GeoFpv.Value = RegGetValue("C3DTools", ObjKey, "GeoFpv", 50.0)
        ColAdj.Value = RegGetValue("C3DTools", ObjKey, "ColAdj", 1.0)
        LinWid.Value = RegGetValue("C3DTools", ObjKey, "LinWid", 1.0)
        LeaBak.Text = RegGetValue("C3DTools", ObjKey, "LeaBak", "<None>")
        FntNam.Text = RegGetValue("C3DTools", ObjKey, "FntNam", "Arial")
        FntSiz.Text = RegGetValue("C3DTools", ObjKey, "FntSiz", "12pt")
        ' The default is the panel's current colour, so a missing key leaves the designer colour
        ' unchanged.
        FtrBak.BackColor = Color.FromArgb(RegGetValue("C3DTools", ObjKey, "FtrBak", FtrBak.BackColor.ToArgb))
        FtrFor.BackColor = Color.FromArgb(RegGetValue("C3DTools", ObjKey, "FtrFor", FtrFor.BackColor.ToArgb))
        FtrHgt.Value = RegGetValue("C3DTools", ObjKey, "FtrHgt", 30)
        FtrTxt.Text = RegGetValue("C3DTools", ObjKey, "FtrTxt", "")
        HdrBak.BackColor = Color.FromArgb(RegGetValue("C3DTools", ObjKey, "HdrBak", HdrBak.BackColor.ToArgb))
        HdrFor.BackColor = Color.FromArgb(RegGetValue("C3DTools", ObjKey, "HdrFor", HdrFor.BackColor.ToArgb))
        HdrHgt.Value = RegGetValue("C3DTools", ObjKey, "HdrHgt", 50)
        HdrTxt.Text = RegGetValue("C3DTools", ObjKey, "HdrTxt", "<b>{FileName}</b><br>{LongDate}")
        IndBak.BackColor = Color.FromArgb(RegGetValue("C3DTools", ObjKey, "IndBak", IndBak.BackColor.ToArgb))
        IndFor.BackColor = Color.FromArgb(RegGetValue("C3DTools", ObjKey, "IndFor", IndFor.BackColor.ToArgb))
        IndWid.Value = RegGetValue("C3DTools", ObjKey, "IndWid", 10)
        IndZom.Text = RegGetValue("C3DTools", ObjKey, "IndZom", "18")
        ShoNow.Checked = RegGetValue("C3DTools", ObjKey, "ShoNow", True)
        ZomIni.Text = RegGetValue("C3DTools", ObjKey, "ZomIni", "16")
        KmlLnk.Checked = RegGetValue("C3DTools", ObjKey, "KmlLnk", True)
        KmlEmb.Checked = RegGetValue("C3DTools", ObjKey, "KmlEmb", False)
        KmlWid.Text = RegGetValue("C3DTools", ObjKey, "KmlWid", "640")
        KmlHgt.Text = RegGetValue("C3DTools", ObjKey, "KmlHgt", "480")
        KmlAsc.Checked = RegGetValue("C3DTools", ObjKey, "KmlAsc", True)
        KmlZip.Checked = RegGetValue("C3DTools", ObjKey, "KmlZip", False)
        KmlPrp.Checked = RegGetValue("C3DTools", ObjKey, "KmlPrp", True)
        KmlNod.Checked = RegGetValue("C3DTools", ObjKey, "KmlNod", False)
        ' The last-used settings file is reloaded, keeping the KML grid from the previous session.
        KmlSet = RegGetValue("C3DTools", ObjKey, "LstSet", "")
        LoadFile(KmlSet)

        ' Layer names are read inside a transaction, and each layer is added and selected
        ' according to its Boolean from LayerVisDictionary.
        Using ActDbs.TransactionManager.StartTransaction
            For Each Lay As KeyValuePair(Of String, Boolean) In LayerVisDictionary(ActDbs(), True)
                Dim Idx As Integer = GeoLay.Items.Add(Lay.Key)
                GeoLay.SetSelected(Idx, Lay.Value)
            Next
        End Using

        DwgCod = Project.DwgCodeGet

        KeyPreview = True
        ' IsInit is cleared only after every control has been filled.
        IsInit = False

    End Sub

    Private Sub OutOptionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OutKml.CheckedChanged, OutLea.CheckedChanged, OutGmp.CheckedChanged, KmlAsc.CheckedChanged, KmlZip.CheckedChanged

        ' The map API key and option controls are usable only while that output is chosen.
        GmpLb1.Enabled = OutGmp.Checked
        GmpKey.Enabled = OutGmp.Checked
        GmpBro.Enabled = OutGmp.Checked
        GmpLb2.Enabled = OutGmp.Checked
        GmpOpt.Enabled = OutGmp.Checked

        If OutKml.Checked Then
            ' The output name is the drawing's full path with its extension swapped. For example,
            ' Site.dwg with KmlAsc checked gives Site.kml, and with KmlZip checked gives Site.kmz.
            ' Any option change overwrites a name picked through FilSel.
            FilNam.Text = Path.ChangeExtension(DwgFull(ActEdt), "." & IIf(KmlAsc.Checked, "kml", "kmz"))
        Else
            FilNam.Text = Path.ChangeExtension(DwgFull(ActEdt), ".htm")
        End If

        ' Under a debugger, the name is replaced by a fixed test path that keeps the chosen
        ' extension.
        If Debugger.IsAttached Then FilNam.Text = "D:\Temp\Test" & Path.GetExtension(FilNam.Text)

    End Sub

    Private Sub PrgBak_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrgBak.Click

        ' Pages are matched by control name, so the case strings must equal the tab names. An
        ' unlisted page stays put, but the caption is still refreshed.
        Dim TxCh As String = TabCon.SelectedTab.Name

        Select Case TxCh

            Case "TabGeo"
                ' Begin is the first page, so Back is disabled once it is reached.
                TabCon.SelectedTab = TabBeg
                PrgBak.Enabled = False

            Case "TabLea"
                TabCon.SelectedTab = TabGeo

            Case "TabHtm"
                ' Back from the HTML page goes to the overlay page when that output is on,
                ' otherwise to geometry for the map output. With neither checked, the page does
                ' not change.
                If OutLea.Checked Then
                    TabCon.SelectedTab = TabLea
                ElseIf OutGmp.Checked Then
                    TabCon.SelectedTab = TabGeo
                End If

            Case "TabKml"
                TabCon.SelectedTab = TabGeo

            Case "TabFin"
                ' The final page returns to the HTML page for either HTML output, otherwise to the
                ' KML page. The forward button's caption is reset to Next.
                If OutLea.Checked OrElse OutGmp.Checked Then
                    TabCon.SelectedTab = TabHtm
                Else
                    TabCon.SelectedTab = TabKml
                End If
                PrgFor.Text = "Next >"

        End Select

        ' The caption always ends with the text of the page now shown.
        Text = OrgCap & " - " & TabCon.SelectedTab.Text

    End Sub

End Class
