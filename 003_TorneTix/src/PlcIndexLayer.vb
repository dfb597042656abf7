Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports DotNetSupp.GenForms
Imports DotNetSupp.GenRegistry

''' <summary>
''' Index contour layers (command PlcLayInd): of the selected contour polylines, those whose
''' elevation is a multiple of the index interval go on the index layer, the others on the
''' intermediate layer; both take their colour from the layer.
''' </summary>
Public Class PlcIndexLayer
    ''' <summary>
    ''' IsInit stays True until MainForm_Load has filled the combos and restored the settings, so
    ''' SelLay_SelectedIndexChanged does nothing while the form is being set up.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' OidLst holds the polylines to process. SelLay_SelectedIndexChanged and SelPol_Click each
    ''' replace it with a new list, and Accept_Click reads it.
    ''' </summary>
    Private OidLst As New List(Of ObjectId)
    ''' <summary>
    ''' ObjKey is both the registry subkey for this dialog's settings and the help topic passed to
    ''' ShowHelp.
    ''' </summary>
    Private ObjKey As String = "PlcLayInd"

    ''' <summary>
    ''' True when the elevation is a whole multiple of the index interval (within 0.0001). With
    ''' interval 10, 100 and -20 are index contours, 102 is not.
    ''' </summary>
    Public Shared Function IsIndex(ByVal ElvVal As Double, ByVal IdxVal As Double) As Boolean
        ' A zero or negative interval would make the division below meaningless, so no elevation
        ' counts as index then.
        If IdxVal <= 0 Then Return False
        ' The elevation is rounded to the nearest multiple and the gap is tested. With interval 5
        ' and elevation 99.99995, 99.99995/5 rounds to 20, giving 100 and a gap of 0.00005, so the
        ' contour counts as index despite the small offset.
        Return Math.Abs(ElvVal - Math.Round(ElvVal / IdxVal) * IdxVal) < 0.0001
    End Function

    Private Sub Accept_Click(ByVal sender As Object,
                             ByVal e As System.EventArgs) Handles Accept.Click
        ' With no selection or a blank layer name the drawing is untouched, but the dialog still
        ' closes with OK.
        If OidLst.Count > 0 AndAlso LayMaj.Text.Trim <> "" AndAlso LayMin.Text.Trim <> "" Then
            ' The interval control holds a Decimal, so it is converted to Double to match
            ' Polyline.Elevation.
            Dim IdxVal As Double = CDbl(IdxInt.Value)
            Dim MajCnt As Integer = 0
            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                ' Both layer ids are fetched inside the transaction before the loop, because every
                ' polyline is given one of them.
                Dim MajOid As ObjectId = LayerAdd(ActDbs, LayMaj.Text.Trim, -1)
                Dim MinOid As ObjectId = LayerAdd(ActDbs, LayMin.Text.Trim, -1)
                For Each Oid As ObjectId In OidLst
                    ' The ids were captured when the selection was made, so objects erased since
                    ' then are skipped.
                    If Not Oid.IsErased Then
                        ' Both selection filters admit only LWPOLYLINE, which is why the result
                        ' can be held as a Polyline.
                        Dim Obj As Polyline = Trans.GetObject(Oid, OpenMode.ForWrite)
                        If IsIndex(Obj.Elevation, IdxVal) Then
                            Obj.LayerId = MajOid : MajCnt += 1
                        Else
                            Obj.LayerId = MinOid
                        End If
                        ' Colour 256 is ByLayer.
                        Obj.ColorIndex = 256
                    End If
                Next
                ' Without the commit, disposing the transaction would roll back the layer and
                ' colour changes.
                Trans.Commit()
            End Using
            ' The intermediate count is the selection size minus MajCnt, not a separate tally.
            EchoString(ActEdt, "DS> (" & MajCnt & ") Index, (" & (OidLst.Count - MajCnt) & ") Intermediate Contours", True)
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
        ' Accept_Click also calls Close, so this handler saves the interval and layer names on
        ' both Accept and Cancel.
        RegPutValue("C3DTools", ObjKey, NameOf(IdxInt), IdxInt.Value.ToString)
        RegPutValue("C3DTools", ObjKey, NameOf(LayMaj), LayMaj.Text)
        RegPutValue("C3DTools", ObjKey, NameOf(LayMin), LayMin.Text)
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object,
                              ByVal e As System.EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text

        ' The interval is saved as text and read back here with a default of 10, then converted to
        ' Decimal for the control.
        IdxInt.Value = CDec(RegGetValue("C3DTools", ObjKey, NameOf(IdxInt), 10.0))
        Using acTrans As Transaction = ActDbs.TransactionManager.StartTransaction
            ' A single layer array fills the source combo and both target combos.
            Dim LayArr() As String = LayerList(ActDbs, False).ToArray
            SelLay.Items.AddRange(LayArr)
            LayMaj.Items.AddRange(LayArr)
            LayMin.Items.AddRange(LayArr)
            acTrans.Commit()
        End Using
        ' The same default names as the contour elevation command (PlcSetElv).
        LayMaj.Text = RegGetValue("C3DTools", ObjKey, NameOf(LayMaj), "CONTMAJ")
        LayMin.Text = RegGetValue("C3DTools", ObjKey, NameOf(LayMin), "CONTMIN")
        ' From this point on, choosing a layer in SelLay runs a selection.
        Me.IsInit = False
    End Sub

    Private Sub SelLay_SelectedIndexChanged(ByVal sender As System.Object,
                                            ByVal e As System.EventArgs) Handles SelLay.SelectedIndexChanged
        If IsInit Then Exit Sub
        Dim FilLst As New List(Of TypedValue)
        ' The filter matches both the object type and the chosen layer, and SelectAll searches the
        ' whole drawing without prompting.
        FilLst.Add(New TypedValue(DxfCode.Start, "LWPOLYLINE"))
        FilLst.Add(New TypedValue(DxfCode.LayerName, SelLay.Text))
        Dim PlcRes As PromptSelectionResult = ActEdt.SelectAll(New SelectionFilter(FilLst.ToArray))
        If PlcRes.Status = PromptStatus.OK Then
            OidLst = New List(Of ObjectId)(PlcRes.Value.GetObjectIds())
        Else
            ' A failed search, such as a layer with no polylines, empties the list so that an
            ' earlier selection is not processed.
            OidLst = New List(Of ObjectId)
        End If
        SelLab.Text = "(" & OidLst.Count & ") Objects Selected"
    End Sub

    Private Sub SelPol_Click(ByVal sender As Object,
                             ByVal e As System.EventArgs) Handles SelPol.Click
        FormHide(ActEdt, Me, False)
        Dim FilLst As New List(Of TypedValue)
        FilLst.Add(New TypedValue(DxfCode.Start, "LWPOLYLINE"))
        EchoString(ActEdt, "DS> Select Objects ...", True)
        Dim PlcRes As PromptSelectionResult = ActEdt.GetSelection(New SelectionFilter(FilLst.ToArray))
        ' A cancelled pick leaves the previous list and label as they were.
        If PlcRes.Status = PromptStatus.OK Then
            OidLst = New List(Of ObjectId)(PlcRes.Value.GetObjectIds())
            SelLab.Text = "(" & OidLst.Count & ") Objects Selected"
        End If
        ' The dialog comes back whether or not the pick succeeded.
        FormShow(ActEdt, Me, False)
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object,
                             ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub
End Class
