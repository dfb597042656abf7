Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports DotNetSupp

''' <summary>
''' Form for bulk-editing contour polyline elevations. A red Elevation cell marks a pending change;
''' only those rows are written back on Save.
''' </summary>
Public Class PlcElevEdit
    '' Private Variable
    '' ============================================================
    Private ObjKey As String = "PlcEdtElv"

    '' Cell End Edit
    Private Sub CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles WrkGrd.CellEndEdit
        ' Red marks the cell as changed. Save writes only rows whose Elevation cell is red.
        sender.Item(e.ColumnIndex, e.RowIndex).Style.ForeColor = System.Drawing.Color.Red
    End Sub

    ' Set Theme Color & Change Titel Class
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '' Set Theme Color
        '' ====================================================================================================
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) = True Then GenForms.SetDark(Me, AppSupport.AppUseBlu)

        '' Change Titel Class
        '' ====================================================================================================
        If Diagnostics.Debugger.IsAttached = False Then Me.Text = "C3DTools " & Me.Text
    End Sub

    ' Select Polyline
    Private Sub TbrSel_Click(sender As Object, e As EventArgs) Handles TbrSel.Click
        ' Dim Variable
        Dim ObjIds As List(Of ObjectId)
        Dim ObjPol As Polyline
        Dim LatRow As Integer

        ' Form Hide Base On Modeless
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)

        'Select Polyline 
        SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Polylines ...")

        ' Get Filtered Selection For Only Polylines
        Dim Flt As List(Of TypedValue) = New List(Of TypedValue)
        ' DXF group 0 limits the pick to LWPOLYLINE, the entity the Polyline class wraps, so the
        ' cast below holds.
        Flt.Add(New TypedValue(CInt(DxfCode.Start), "LWPOLYLINE"))
        Dim FltSet = New SelectionFilter(Flt.ToArray)

        ' Get User Selection
        Dim UsrSet = SupExtEditor.ActEdt.GetSelection(FltSet)

        ' Jika Status OK
        If UsrSet.Status = PromptStatus.OK Then
            ' The IDs are copied into a list so the count can go on the status label.
            ObjIds = New List(Of ObjectId)(UsrSet.Value.GetObjectIds)

            '' Start Open Transaction Database
            Using TrsAct As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                '' Add To Grid
                For Each ObjId As ObjectId In ObjIds
                    ObjPol = ObjId.GetObject(OpenMode.ForRead)

                    ' Values go in column order: Handle, Area, Length, Elevation. Save and Apply
                    ' depend on Elevation being column 3.
                    LatRow = Me.WrkGrd.Rows.Add(ObjPol.Handle.ToString, ObjPol.Area, ObjPol.Length, ObjPol.Elevation)
                    ' The row keeps its ObjectId so Save and Zoom can reopen the polyline. Rows
                    ' are appended, so the label counts only this pick, not every row.
                    WrkGrd.Rows.Item(LatRow).Tag = ObjId
                Next

                '' Commit Transaction
                TrsAct.Commit()
            End Using

            '' Change StaLbl.Text
            StaLbl.Text = "(" & ObjIds.Count & ") " & "Objects Selected"
        End If

        '' Form Show Base On Modeless
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)

    End Sub

    ' Apply Command
    Private Sub TbrPrc_Click(sender As Object, e As EventArgs) Handles TbrPrc.Click
        ' Perform On Grid
        For Each Cel As DataGridViewCell In WrkGrd.SelectedCells
            ' Only the Elevation column is editable, so the operation skips any other selected
            ' cells.
            If Cel.ReadOnly = False Then
                ' Decide Operator
                Select Case TbrCmd.Text
                    Case "Add" : Cel.Value += GenStrings.ToDouble(TbrVal.Text)
                    Case "Divide" : Cel.Value /= GenStrings.ToDouble(TbrVal.Text)
                    Case "Multiply" : Cel.Value *= GenStrings.ToDouble(TbrVal.Text)
                    Case "Set" : Cel.Value = GenStrings.ToDouble(TbrVal.Text)
                    Case "Subtract" : Cel.Value -= GenStrings.ToDouble(TbrVal.Text)
                End Select
                ' Mark the cell so Save picks it up.
                Cel.Style.ForeColor = System.Drawing.Color.Red
            End If
        Next
    End Sub

    ' Save Button
    Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click
        '' Start Open Transaction Database
        Using TrsAct As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

            '' Loop Change Rows
            For Ix As Integer = 0 To WrkGrd.RowCount - 1

                '' If Color Scope Is Difference
                If WrkGrd.Item(3, Ix).Style.ForeColor = System.Drawing.Color.Red Then

                    '' Declare Variable
                    Dim ObjId As ObjectId = WrkGrd.Rows(Ix).Tag
                    Dim ObjPol As Polyline = ObjId.GetObject(OpenMode.ForWrite)
                    ' CDbl is used because a hand-edited cell may hold text instead of a Double.
                    ' A row whose text is not a number is skipped and stays red.
                    Dim NewVal As Double
                    Try
                        NewVal = CDbl(WrkGrd.Item(3, Ix).Value)
                    Catch ex As InvalidCastException
                        Continue For
                    Catch ex As OverflowException
                        Continue For
                    End Try

                    '' Proses Is Here
                    ObjPol.Elevation = NewVal

                End If

            Next

            '' Commit Transaction
            TrsAct.Commit()

        End Using

    End Sub

    ' Show Selected
    Private Sub TbrSho_Click(sender As Object, e As EventArgs) Handles TbrSho.Click
        '' Cek Item
        If WrkGrd.SelectedCells.Count = 1 Then

            '' Start Open Transaction Database
            Using TrsAct As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                '' Declare Variable
                Dim ObjId As ObjectId = WrkGrd.Rows(WrkGrd.CurrentCell.RowIndex).Tag
                ' The transaction stays open until after the prompt, so the polyline is still open
                ' while it is highlighted.
                Dim ObjPol As Polyline = ObjId.GetObject(OpenMode.ForWrite)
                Dim ObjEgt As Extents3d = ObjPol.GeometricExtents

                '' Form Hide
                SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)

                '' Zoom Extens Polylines
                SupExtEditor.ZoomWindow(SupExtEditor.ActEdt, ObjEgt.MinPoint, ObjEgt.MaxPoint, 0.05F)

                '' Highlight Polylines
                ObjPol.Highlight()

                '' User Prompt
                Dim PmtOpt = New PromptStringOptions(vbCrLf & "DS> Press ENTER to continue:")
                ' This waits for the user. The result is ignored, so cancelling also continues.
                Dim PmtRes = SupExtEditor.ActEdt.GetString(PmtOpt)

                '' DeHighlight Polylines
                ObjPol.Unhighlight()

                '' Form Show
                SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)

                '' Commit Transaction
                TrsAct.Commit()
            End Using

        Else : MsgBox("Select One Row!", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    ' Help
    Private Sub TbrHlp_Click(sender As Object, e As EventArgs) Handles TbrHlp.Click
        ' ObjKey selects this form's help topic.
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub
End Class
