' Places an MText label at the location of each entity the user selects; each label's text is a
' template in which every "[key]" is replaced by that key's value from EntityData.GetDataDict for
' the entity and the table named in TblNam. When the form is shown, TblNam is filled with the
' drawing's table names. Picking a table lists its column names in FldLst, and FldAdd pastes those
' names into the template as placeholders. Accept_Click hides the form, prompts for a selection,
' builds all labels in one transaction and commits it. Load restores the options from the registry
' under ObjKey, and FormClosing writes them back.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

Public Class EntDataLabel
    ''' <summary>
    ''' Used as the registry subkey for saved settings and as the help topic key.
    ''' </summary>
    Dim ObjKey As String = "EntDatLab"
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click

        Dim ModSpc As BlockTableRecord
        Dim Progress As Integer = 0
        Dim ProgMark As Integer
        Dim ProgLast As Integer

        ' Every label is tagged with xdata under this application name, so the DelOld pass can
        ' find labels from earlier runs.
        Dim AplNam As String = "DSGM_OBJDATLAB"

        Dim TypVal As System.Collections.Generic.List(Of TypedValue)
        Dim SelFlt As SelectionFilter
        Dim PmtRes As PromptSelectionResult
        Dim EntObj As Entity
        Dim DatLst As System.Collections.Generic.Dictionary(Of String, String)

        Dim ObjLst As System.Collections.Generic.List(Of ObjectId)
        Dim ObjAls As ObjectId

        Dim PntCol As System.Collections.Generic.List(Of Point3d)
        Dim PntLoc As Point3d

        Dim ObjDat As String
        Dim ObjTpl As String

        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)

        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Objects ...")

        TypVal = New System.Collections.Generic.List(Of TypedValue)
        ' A Start code of "*" matches every entity type, so the user may pick anything.
        TypVal.Add(New TypedValue(DxfCode.Start, "*"))
        SelFlt = New SelectionFilter(TypVal.ToArray)
        PmtRes = SupExtEditor.ActEdt.GetSelection(SelFlt)

        If PmtRes.Status() = PromptStatus.OK Then

            ObjLst = New System.Collections.Generic.List(Of ObjectId)(PmtRes.Value.GetObjectIds)

            Using DwgTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                ModSpc = SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs, OpenMode.ForWrite)

                ' SelectAll searches the whole drawing for entities carrying this app's xdata.
                ' Their ids are also removed from ObjLst, so an old label caught in the new
                ' selection is not itself labelled.
                If DelOld.Checked Then

                    TypVal = New System.Collections.Generic.List(Of TypedValue)
                    TypVal.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AplNam))
                    SelFlt = New SelectionFilter(TypVal.ToArray)
                    PmtRes = SupExtEditor.ActEdt.SelectAll(New SelectionFilter(TypVal.ToArray))

                    ' When nothing matches, SelectAll leaves Value as Nothing.
                    If Not (PmtRes.Value Is Nothing) Then
                        SupExtDatabase.ObjectErase(SupExtDatabase.ActDbs, PmtRes.Value.GetObjectIds)
                        For Each DelObj As ObjectId In PmtRes.Value.GetObjectIds
                            ObjLst.Remove(DelObj)
                        Next
                    End If

                End If

                ' The application name must be registered in the drawing before xdata using it can
                ' be assigned to the labels.
                SupExtDatabase.RegAppAdd(SupExtDatabase.ActDbs, AplNam)

                ' "\P" is the MText paragraph break, so each template line becomes its own
                ' paragraph.
                ObjTpl = DatTpl.Text.Replace(vbNewLine, "\P")
                ' The limit is 100 because ProgressBump is called once for each change in the
                ' whole-number percentage, not once per object.
                SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing:", 100L)

                For Each ObjAls In ObjLst

                    EntObj = ObjAls.GetObject(OpenMode.ForRead)

                    PntCol = SupExtEntity.Points(EntObj, 0.0)
                    ' An entity that yields no points keeps the default Point3d. Only a location
                    ' accepted by IsValid gets a label.
                    PntLoc = Nothing
                    If PntCol.Count = 1 Then
                        PntLoc = PntCol.Item(0)
                    ElseIf PntCol.Count > 1 Then
                        PntLoc = SupExtPoint3d.Centroid(PntCol, SupExtPoint3d.CentroidMethod.AlwaysInside)
                    End If

                    If SupExtPoint3d.IsValid(PntLoc) Then

                        ObjDat = ObjTpl
                        DatLst = EntityData.GetDataDict(ObjAls, TblNam.Text)
                        ' Replace is case-sensitive and literal, and a placeholder with no
                        ' matching key stays in the text. For example, "Id: [Id]" with {Id:
                        ' "MH-7"} becomes "Id: MH-7".
                        For Each KvpDat As System.Collections.Generic.KeyValuePair(Of String, String) In DatLst
                            ObjDat = ObjDat.Replace("[" & KvpDat.Key & "]", KvpDat.Value)
                        Next ' Each KvpDat As KeyValuePair(Of String, String) In DatLst

                        Using LabTxt As New MText

                            LabTxt.SetDatabaseDefaults()
                            LabTxt.Location = SupExtPoint3d.Flattened(PntLoc, 0.0)
                            ' MiddleCenter centres the text block on the chosen point.
                            LabTxt.Attachment = AttachmentPoint.MiddleCenter
                            LabTxt.Contents = ObjDat
                            ModSpc.AppendEntity(LabTxt)
                            ' Registering the new MText with the transaction makes it part of the
                            ' commit. Without this it would not be managed by the transaction.
                            DwgTrn.AddNewlyCreatedDBObject(LabTxt, True)

                            Using RbfDat As New ResultBuffer
                                RbfDat.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AplNam))
                                ' The source entity's handle links the label back to its entity
                                ' and stays stable across drawing sessions.
                                RbfDat.Add(New TypedValue(DxfCode.ExtendedDataHandle, ObjAls.Handle))
                                LabTxt.XData = RbfDat
                            End Using

                        End Using ' LabTxt As New MText

                    End If ' If SupExtPoint3d.IsValid(PntLoc) Then

                    Progress += 1
                    ' With 400 objects the percentage steps up every 4 objects, giving 100 bumps.
                    ' With 50 objects it jumps by 2 each time, giving only 50 bumps. An empty
                    ' ObjLst never enters the loop, so no division by zero occurs.
                    ProgMark = CInt((Progress / ObjLst.Count) * 100)

                    If ProgMark <> ProgLast Then
                        SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
                        ProgLast = ProgMark
                        DotNetSupp.GenSystem.DoEvents()
                    End If ' If ProgMark <> ProgLast Then

                Next ' For Each ObjAls In ObjLst

                SupExtEditor.ProgressStop(SupExtEditor.ActEdt)
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Committing Transaction ... ", False)
                DotNetSupp.GenSystem.DoEvents()
                ' No erasures or labels reach the drawing until this commit. Leaving the Using
                ' block without committing aborts them all.
                DwgTrn.Commit()
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Committing Transaction ... Done.", True)
                DotNetSupp.GenSystem.DoEvents()

            End Using

            ' A cancelled or failed selection skips all work and brings the form back instead.
            Me.Close()
        Else
            SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
        End If

    End Sub

    ''' <summary>
    ''' Closing raises FormClosing, which saves the current settings.
    ''' </summary>
    Private Sub Cancel_Click(sender As Object, e As EventArgs)

        Me.Close()

    End Sub

    Private Sub FldAdd_Click(sender As Object, e As EventArgs) Handles FldAdd.Click

        Dim TxtTmp As String = ""

        For Each ItmLst As String In FldLst.SelectedItems
            ' With LstFld checked, fields A and B give "A: [A]B: [B]". Unchecked, they give " [A]
            ' [B]".
            TxtTmp = TxtTmp & IIf(LstFld.Checked, ItmLst & ": ", " ") & "[" & ItmLst & "]"
        Next ' For Each ItmLst In FldLst.SelectedItems

        ' A newline is added only when the template already has text. Paste replaces the current
        ' selection, or inserts at the caret.
        TxtTmp = TxtTmp & IIf(DotNetSupp.GenStrings.IsValid(DatTpl.Text), vbNewLine, "")
        DatTpl.Paste(TxtTmp)

    End Sub

    Private Sub LstSrt_CheckedChanged(sender As Object, e As EventArgs) Handles LstSrt.CheckedChanged

        FldLst.Sorted = LstSrt.Checked

    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' Each value saved here is read back in MainForm_Load under the same key and name.
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "SplCon", SplCon.Panel1.Width)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "DatTpl", DatTpl.Text)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "DelOld", DelOld.Checked)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "LstFld", LstFld.Checked)
        DotNetSupp.GenRegistry.RegPutValue("C3DTools", ObjKey, "LstSrt", LstSrt.Checked)

    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If

    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then
            DotNetSupp.GenForms.SetDark(Me, AppSupport.AppUseBlu)
        End If ' If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then

        If System.Diagnostics.Debugger.IsAttached Then
        Else
            Text = "C3DTools " & Text
        End If ' If System.Diagnostics.Debugger.IsAttached Then

        ' The fallbacks used when nothing is stored are the panel's current width, all three
        ' checkboxes on, and an empty template.
        SplCon.SplitterDistance = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "SplCon", SplCon.Panel1.Width)
        DelOld.Checked = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "DelOld", True)
        LstFld.Checked = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "LstFld", True)
        LstSrt.Checked = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "LstSrt", True)
        DatTpl.Text = DotNetSupp.GenRegistry.RegGetValue("C3DTools", ObjKey, "DatTpl", "")
        ' The stored template is passed through StripEndingChars with vbNewLine before use.
        DatTpl.Text = DotNetSupp.GenStrings.StripEndingChars(DatTpl.Text, vbNewLine)

        ' KeyPreview lets the form see Escape before the focused control does, so MainForm_KeyDown
        ' can close the form.
        KeyPreview = True

    End Sub

    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        'fill the data tables combo box using the values (if any) in the active DWG. Use the first value if 1 or more

        Using DwgTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            Dim TblLst As System.Collections.Generic.List(Of String)

            ' The first table found, if any, becomes the default name that the field list and
            ' Accept use.
            TblLst = EntityData.TableList(ObjectId.Null)
            TblNam.Items.AddRange(TblLst.ToArray)

            DwgTrn.Commit()

        End Using ' Using DwgTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

        If TblNam.Items.Count > 0 Then
            TblNam.Text = TblNam.Items.Item(0)
        End If

    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click

        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)

    End Sub

    Private Sub TblNam_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TblNam.SelectedIndexChanged

        'popular the field list box using the fields of the selected table in the combo box.
        Dim DteSrt As DateTime

        FldLst.Items.Clear()

        DteSrt = Now()
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Determining All Fields ... ", False)
        DotNetSupp.GenSystem.DoEvents()

        Using DwgTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            ' This local list shadows the FldLst list box, which is why the list box is reached
            ' through Me.
            Dim FldLst As System.Collections.Generic.List(Of System.Data.DataColumn)

            FldLst = EntityData.FieldList(TblNam.Text)
            For Each DtaCol As System.Data.DataColumn In FldLst
                Me.FldLst.Items.Add(DtaCol.ColumnName)
            Next

            DwgTrn.Commit()

        End Using ' Using DwgTrn As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

        ' Reports the elapsed time in seconds to four decimal places.
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Determining All Fields ... " & Now.Subtract(DteSrt).TotalSeconds.ToString("0.0000 Seconds"), True)
        DotNetSupp.GenSystem.DoEvents()

    End Sub

    Private Sub TbrNew_Click(sender As Object, e As EventArgs) Handles TbrNew.Click

        DatTpl.Clear()

    End Sub

    Private Sub TbrLod_Click(sender As Object, e As EventArgs) Handles TbrLod.Click

        Using OpnFle As New OpenFileDialog
            OpnFle.Filter = "Text Files (*.txt)|*.txt"
            OpnFle.Title = "Select Text File"
            If OpnFle.ShowDialog() = DialogResult.OK Then
                ' Loading replaces the whole template, while saving writes the text with plain
                ' newlines, since the "\P" conversion only happens in Accept.
                DatTpl.Text = IO.File.ReadAllText(OpnFle.FileName)
            End If
        End Using

    End Sub

    Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click

        Using SavFle As New SaveFileDialog
            SavFle.Filter = "Text Files (*.txt)|*.txt"
            SavFle.Title = "Designate Text File"
            If SavFle.ShowDialog() = DialogResult.OK Then
                IO.File.WriteAllText(SavFle.FileName, DatTpl.Text)
            End If
        End Using

    End Sub

End Class
