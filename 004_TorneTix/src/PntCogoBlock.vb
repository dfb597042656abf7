' Inserts a chosen block at each point of a survey point group and fills the block's attributes
' from the point's data. Load fills the group, layer and block lists and restores rotation and
' scale. Choosing a group loads its points into PntLst and lists their fields in FldGrd. Choosing
' a block rebuilds the attribute column and guesses a tag for each field. Accept then walks
' PntLst, builds a tag-to-value dictionary per point from the grid, and inserts every block inside
' one transaction, so a group must be chosen first.
Imports DotNetSupp
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Public Class PntCogoBlock
    ''' <summary>
    ''' Stays True until MainForm_Load has finished, so BlkNam_SelectedIndexChanged does not rebuild
    ''' the grid while the form's lists are being filled.
    ''' </summary>
    Private IsInit As Boolean = True
    Private PntLst As List(Of SurveyPoint)
    ''' <summary>
    ''' Serves both as the registry section for the saved rotation and scale and as the help topic
    ''' key.
    ''' </summary>
    Private ObjKey As String = "PntCogBlk"
    Private Sub Accept_Click(sender As System.Object, e As System.EventArgs) Handles Accept.Click
        '''''''' VALIDATE INPUTS '''''''''''
        Dim ErrCod As Integer = 0  'OK

        If ErrCod = 0 Then
            ' PntLst stays Nothing until a group is picked in GrpLst, and then this message is
            ' shown instead.
            If PntLst IsNot Nothing AndAlso PntLst.Count > 0 Then
                ' With 3 decimals the format is "F3", so a northing of 1234.5 is written as
                ' "1234.500".
                Dim fmt As String = "F" & SupExtEditor.Decimals(ActEdt)

                ' The bar's length is the point count; it is bumped once per inserted block and
                ' stopped on both the missing-block exit and the normal finish.
                SupExtEditor.ProgressInit(ActEdt, "Processing:", PntLst.Count)
                Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                    '----------------------------------- Get The Insertion Block '-------------------------------'
                    Dim mSpace As BlockTableRecord = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)
                    Dim sBtr As BlockTableRecord = SupExtDatabase.BlockRecByName(SupExtDatabase.ActDbs, BlkNam.Text, OpenMode.ForRead)
                    ' Exit Sub leaves the Using block without Commit, so the transaction is
                    ' disposed and nothing is inserted; the form stays open.
                    If sBtr Is Nothing Then
                        SupExtEditor.ProgressStop(ActEdt)
                        MsgBox("Block Not Found", MsgBoxStyle.Exclamation, Me.Text)
                        Exit Sub
                    End If

                    For Each CpPnt As SurveyPoint In PntLst
                        '------------------------- Create The Attribute List ----------------------------'
                        Dim DctPnt As Dictionary(Of String, String) = CpPnt.Extended
                        Dim AutLst As New Dictionary(Of String, String)

                        ' Each grid row pairs one point field with one attribute tag in column
                        ' AttNam; rows with no tag chosen are skipped.
                        For RowIdx As Integer = 0 To FldGrd.RowCount - 1
                            If FldGrd.Item("AttNam", RowIdx).Value IsNot Nothing Then
                                Dim AttNam As String = FldGrd.Item("AttNam", RowIdx).Value.ToString.ToUpper

                                ' The tag is upper-cased first, so a block tag "elev" takes the
                                ' same branch as "ELEV".
                                Select Case AttNam
                                    Case "POINT"

                                        ' A tag mapped in several rows takes the value of the
                                        ' last of them.
                                        AutLst(AttNam) = CpPnt.Point
                                    Case "NORTHING"
                                        AutLst(AttNam) = CpPnt.Northing.ToString(fmt)
                                    Case "EASTING"
                                        AutLst(AttNam) = CpPnt.Easting.ToString(fmt)
                                    Case "ELEVATION", "ELEV"
                                        AutLst(AttNam) = CpPnt.Elevation.ToString(fmt)
                                    Case "DESCRIPTION", "DESC"
                                        AutLst(AttNam) = CpPnt.FullDescription
                                    ' Other tags are matched against the point's extended fields
                                    ' by the text after the last "|", so a field "GEO|SCALE" feeds
                                    ' a tag "SCALE"; if several keys share that ending, the last
                                    ' one in the dictionary wins.
                                    Case Else
                                        Dim Match As Boolean = False
                                        For Each kvp As KeyValuePair(Of String, String) In DctPnt
                                            Dim AttFld As String = kvp.Key.ToUpper

                                            '-------- Don't Care about Prefix -------'
                                            If AttFld.Contains("|") Then AttFld = GenStrings.SplitLast(AttFld, "|")

                                            If AttFld = AttNam Then
                                                AutLst(AttNam) = kvp.Value
                                                Match = True
                                            End If
                                        Next
                                End Select
                            End If
                        Next RowIdx

                        '------------------------------------- Do Alignment Commands --------------------------------------'
                        Dim NewRef As BlockReference = SupExtBlockRec.AddInsert(mSpace, sBtr, CpPnt.Location, Convert.ToDouble(InsScl.Value), Convert.ToDouble(InsRot.Value), AutLst)
                        NewRef.Layer = LayNam.Text
                        ' GeoScl only lists fields containing "|". When the point has the chosen
                        ' field and its value is numeric, that value replaces the uniform scale;
                        ' otherwise InsScl stays.
                        If (GeoScl.SelectedIndex > -1) AndAlso (DctPnt.ContainsKey(GeoScl.Text)) Then
                            Dim GeoFlt As String = DctPnt(GeoScl.Text)
                            If IsNumeric(GeoFlt) Then NewRef.ScaleFactors = New Autodesk.AutoCAD.Geometry.Scale3d(GenStrings.ToDouble(GeoFlt))
                        End If
                        SupExtEditor.ProgressBump(ActEdt)
                    Next
                    ' A single commit covers all points, so either the whole group is inserted or
                    ' none of it is.
                    tr.Commit()
                End Using
                SupExtEditor.ProgressStop(ActEdt)
                ' The form closes only after a successful run; its closing handler then saves
                ' rotation and scale.
                Me.Close()
            Else
                MsgBox("Point Group Empty", MsgBoxStyle.Exclamation, Me.Text)
            End If

        Else
            Dim msg As String = ""

            If ErrCod = 1 Then msg = "Duplicate Column Name Detected"
            If ErrCod = 2 Then msg = "Column Name(s) Exceed 10 Characters"
            MsgBox(msg, MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    ''' <summary>
    ''' The handler rebuilds the AttNam combo column from the block's tags, because a combo cell
    ''' only accepts values in its item list. It then guesses a tag for each row: first the field
    ''' name's text after the last "|", matched exactly; otherwise any tag found inside the full
    ''' field name that no earlier row has claimed this way.
    ''' </summary>
    Private Sub BlkNam_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles BlkNam.SelectedIndexChanged
        If IsInit = False Then
            Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim BtrRec As BlockTableRecord = SupExtDatabase.BlockRecByName(SupExtDatabase.ActDbs, BlkNam.Text, OpenMode.ForRead)
                Dim TagLst As List(Of String) = SupExtBlockRec.TagList(BtrRec)


                Dim AttNam As New DataGridViewComboBoxColumn
                AttNam.HeaderText = "Attribute"
                AttNam.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                AttNam.Name = "AttNam"

                For Each tg As String In TagLst
                    AttNam.Items.Add(tg)
                Next

                FldGrd.SuspendLayout()
                ' Removing and re-adding the column drops any mapping chosen for the previous
                ' block.
                FldGrd.Columns.Remove("AttNam")
                FldGrd.Columns.Add(AttNam)
                ' This is a copy of TagLst, so removing a matched tag leaves the exact-match test
                ' for later rows whole.
                Dim TagPsl As New List(Of String)(TagLst)
                For RowIdx As Integer = 0 To FldGrd.RowCount - 1
                    Dim Test As String = FldGrd.Item("FldNam", RowIdx).Value.ToString.ToUpper
                    If Test.Contains("|") Then Test = GenStrings.SplitLast(Test, "|")
                    ' On an exact match the tag is not taken out of TagPsl, so a later row can
                    ' still claim it by containment.
                    If TagLst.Contains(Test.ToUpper) Then
                        FldGrd.Item("AttNam", RowIdx).Value = Test
                    Else
                        Dim MatAtt As String = ""
                        Dim FldNam As String = FldGrd.Item("FldNam", RowIdx).Value.ToString.ToUpper
                        For Each Tag As String In TagLst
                            ' Every containing tag overwrites the cell, so the last match in
                            ' TagLst order wins. For example, "ELEVATION2" gets "ELEVATION" if
                            ' that tag exists.
                            If FldNam.StartsWith(Tag) Or FldNam.Contains(Tag) Then
                                If TagPsl.Contains(Tag) Then
                                    FldGrd.Item("AttNam", RowIdx).Value = Tag
                                    MatAtt = Tag
                                End If
                            End If
                        Next
                        ' Only the tag that finally won is removed. Later rows can still receive
                        ' the same tag through an exact match.
                        If GenStrings.IsValid(MatAtt) Then TagPsl.Remove(MatAtt)
                    End If
                Next
                FldGrd.ResumeLayout()
            End Using
        End If
    End Sub

    Private Sub Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Cell errors, such as a value missing from the combo's items, are echoed to the command line
    ''' rather than raising the grid's default error dialog.
    ''' </summary>
    Private Sub FldGrd_DataError(sender As Object, e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles FldGrd.DataError
        SupExtEditor.EchoString(ActEdt, e.Exception.Message, True)
    End Sub

    ''' <summary>
    ''' Reloads PntLst, which is the list Accept iterates. The grid gets one row per field, with new
    ''' empty AttNam cells, so the tag mapping has to be set again.
    ''' </summary>
    Private Sub GrpLst_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles GrpLst.SelectedIndexChanged
        Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            PntLst = Points.GetGroup(GrpLst.Text)
            Dim FldLst As List(Of String) = PointList.FieldList(PntLst, False)


            FldGrd.Rows.Clear()
            GeoScl.Items.Clear()
            For Each FldNam As String In FldLst
                FldGrd.Rows.Add(FldNam)
                If FldNam.Contains("|") Then GeoScl.Items.Add(FldNam)
            Next
            ' Clearing the current cell leaves no row selected after the refill.
            FldGrd.CurrentCell = Nothing
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Hides the form so the user can work in the drawing. If a temporary group is made, it is
    ''' added to GrpLst once and selected by name.
    ''' </summary>
    Private Sub GrpTmp_Click(sender As System.Object, e As System.EventArgs) Handles GrpTmp.Click
        FormHide(ActEdt, Me, False)
        Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            If Points.GroupMakeTemp Then
                GenForms.CheckAdd(GrpLst, "TempPointGroup")
                GrpLst.Text = "TempPointGroup"
            End If
            tr.Commit()
        End Using
        FormShow(ActEdt, Me, False)
    End Sub

    ''' <summary>
    ''' These values are read back in MainForm_Load, with 0 and 1 as the defaults.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        RegPutValue("C3DTools", ObjKey, "InsRot", InsRot.Value)
        RegPutValue("C3DTools", ObjKey, "InsScl", InsScl.Value)
    End Sub

    Private Sub MainForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        If SupExtEditor.DarkTheme(ActEdt) Then SetDark(Me, AppSupport.AppUseBlu)
        If Not Debugger.IsAttached Then Text = "C3DTools " & Text
        InsRot.Value = CDec(RegGetValue("C3DTools", ObjKey, "InsRot", 0.0))
        InsScl.Value = CDec(RegGetValue("C3DTools", ObjKey, "InsScl", 1.0))
        Using tr As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            Dim GrpLst As List(Of String) = Points.GroupNames
            If GrpLst.Count > 0 Then
                Me.GrpLst.Items.AddRange(GrpLst.ToArray)
                Accept.Enabled = True
            End If

            Dim LayLst As List(Of String) = SupExtDatabase.LayerList(SupExtDatabase.ActDbs, False)
            Me.LayNam.Items.AddRange(LayLst.ToArray)
            ' The layer defaults to the drawing's current layer, from the CLAYER system variable.
            LayNam.Text = CStr(Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("CLAYER"))


            Dim BlkLst As List(Of String) = SupExtDatabase.BlockList(SupExtDatabase.ActDbs, False, True)
            Me.BlkNam.Items.AddRange(BlkLst.ToArray)


        End Using
        ' Set last, so block changes update the grid only once every list is filled.
        IsInit = False
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' Each toolbar button sends the field and tag grid to a different target: clipboard, Excel,
    ''' browser, file, table or Word.
    ''' </summary>
    Private Sub TbrCpy_Click(sender As System.Object, e As System.EventArgs) Handles TbrCpy.Click
        SupExtDataGrid.SendToClipboard(FldGrd)
    End Sub

    Private Sub TbrExl_Click(sender As System.Object, e As System.EventArgs) Handles TbrExl.Click
        SupExtDataGrid.SendToExcel(FldGrd, True)
    End Sub

    ''' <summary>
    ''' This handler is wired to the TbrBro button and sends the grid to the browser.
    ''' </summary>
    Private Sub TbrPrt_Click(sender As System.Object, e As System.EventArgs) Handles TbrBro.Click
        SupExtDataGrid.SendToBrowser(FldGrd)
    End Sub

    Private Sub TbrSav_Click(sender As System.Object, e As System.EventArgs) Handles TbrSav.Click
        SupExtDataGrid.SendToFile(FldGrd)
    End Sub

    Private Sub TbrTbl_Click(sender As System.Object, e As System.EventArgs) Handles TbrTbl.Click
        SupExtDataGrid.SendToTable(FldGrd)
    End Sub

    Private Sub TbrWrd_Click(sender As System.Object, e As System.EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(FldGrd, True)
    End Sub

End Class
