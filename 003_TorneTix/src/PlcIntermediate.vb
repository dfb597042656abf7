Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports DotNetSupp.GenForms
Imports DotNetSupp.GenRegistry

''' <summary>
''' Delete the intermediate contours (command PlcDelInt): of the selected contour polylines, those
''' whose elevation is not a multiple of the index interval are erased; the index contours stay.
''' </summary>
Public Class PlcIntermediate
    ''' <summary>
    ''' IsInit guards SelLay_SelectedIndexChanged until MainForm_Load has filled the layer combo.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' OidLst is replaced by each layer or interactive selection and read by Accept_Click.
    ''' </summary>
    Private OidLst As New List(Of ObjectId)
    ''' <summary>
    ''' ObjKey is both the registry subkey for the interval and the help topic.
    ''' </summary>
    Private ObjKey As String = "PlcDelInt"

    Private Sub Accept_Click(ByVal sender As Object,
                             ByVal e As System.EventArgs) Handles Accept.Click
        ' When nothing is selected, the drawing is left unchanged and the dialog still closes.
        If OidLst.Count > 0 Then
            ' The Decimal value of the control is converted to Double to match Polyline.Elevation.
            Dim IdxVal As Double = CDbl(IdxInt.Value)
            Dim DelCnt As Integer = 0
            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                For Each Oid As ObjectId In OidLst
                    ' Ids captured earlier may point to objects erased since the selection was
                    ' made, so those are skipped.
                    If Not Oid.IsErased Then
                        ' Each polyline is opened for read and upgraded only when it is about to
                        ' be erased, so index contours are never opened for write.
                        Dim Obj As Polyline = Trans.GetObject(Oid, OpenMode.ForRead)
                        ' This uses the same IsIndex test as PlcLayInd, so both commands agree on
                        ' which contours are index contours.
                        If Not PlcIndexLayer.IsIndex(Obj.Elevation, IdxVal) Then
                            Obj.UpgradeOpen()
                            Obj.Erase()
                            DelCnt += 1
                        End If
                    End If
                Next
                ' The erasures take effect only on commit, and disposing without it would roll
                ' them back.
                Trans.Commit()
            End Using
            ' DelCnt counts only the polylines actually erased.
            EchoString(ActEdt, "DS> (" & DelCnt & ") Intermediate Contours Deleted", True)
        End If
        ActEdt.UpdateScreen()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As Object,
                             ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub MainForm_FormClosing(ByVal sender As Object,
                                     ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only the interval is stored, because this dialog has no target layers. The handler runs
        ' on Accept and on Cancel, since both close the form.
        RegPutValue("C3DTools", ObjKey, NameOf(IdxInt), IdxInt.Value.ToString)
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object,
                              ByVal e As System.EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text

        ' The stored text is read back with a default of 10 and converted to Decimal for the
        ' control.
        IdxInt.Value = CDec(RegGetValue("C3DTools", ObjKey, NameOf(IdxInt), 10.0))
        Using acTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            ' Only the source-layer combo is filled here.
            SelLay.Items.AddRange(LayerList(ActDbs, False).ToArray)
            acTrans.Commit()
        End Using
        ' Selection changes on SelLay take effect from this point on.
        Me.IsInit = False
    End Sub

    Private Sub SelLay_SelectedIndexChanged(ByVal sender As System.Object,
                                            ByVal e As System.EventArgs) Handles SelLay.SelectedIndexChanged
        If IsInit Then Exit Sub
        Dim FilLst As New List(Of TypedValue)
        FilLst.Add(New TypedValue(DxfCode.Start, "LWPOLYLINE"))
        ' SelectAll with this filter takes every LWPOLYLINE on the chosen layer without prompting.
        FilLst.Add(New TypedValue(DxfCode.LayerName, SelLay.Text))
        Dim PlcRes As PromptSelectionResult = ActEdt.SelectAll(New SelectionFilter(FilLst.ToArray))
        If PlcRes.Status = PromptStatus.OK Then
            OidLst = New List(Of ObjectId)(PlcRes.Value.GetObjectIds())
        Else
            ' An empty result clears the list, so that a previous selection is not processed.
            OidLst = New List(Of ObjectId)
        End If
        SelLab.Text = "(" & OidLst.Count & ") Objects Selected"
    End Sub

    Private Sub SelPol_Click(ByVal sender As Object,
                             ByVal e As System.EventArgs) Handles SelPol.Click
        ' The dialog is hidden while the user picks objects in the drawing.
        FormHide(ActEdt, Me, False)
        Dim FilLst As New List(Of TypedValue)
        FilLst.Add(New TypedValue(DxfCode.Start, "LWPOLYLINE"))
        EchoString(ActEdt, "DS> Select Objects ...", True)
        Dim PlcRes As PromptSelectionResult = ActEdt.GetSelection(New SelectionFilter(FilLst.ToArray))
        ' A cancelled pick keeps the previous list and label.
        If PlcRes.Status = PromptStatus.OK Then
            OidLst = New List(Of ObjectId)(PlcRes.Value.GetObjectIds())
            SelLab.Text = "(" & OidLst.Count & ") Objects Selected"
        End If
        FormShow(ActEdt, Me, False)
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object,
                             ByVal e As System.EventArgs) Handles ShoHlp.Click
        ' The help topic is chosen by ObjKey.
        ShowHelp(ActEdt, ObjKey)
    End Sub
End Class
