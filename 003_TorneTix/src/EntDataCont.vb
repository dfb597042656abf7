' Gathers block attributes, text or surface slope labels lying inside chosen closed boundaries and
' writes their values into entity data fields attached to each boundary. ObjSel_Click fills the
' boundary list, the option buttons choose what is gathered, and Accept_Click does all the work in
' one transaction: it selects by polygon inside each boundary, turns what it finds into name/value
' records, then copies matching names into data table fields. In station mode the checked field
' list, in its on-screen order, names the texts from top to bottom, which is why the list has move
' and check-all buttons. Two-point slope labels also produce tab-separated detail rows copied to
' the clipboard, and the mode options persist in the registry.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports System.Text
Imports DotNetSupp

Public Class EntDataCont

  ''' <summary>
  ''' Serves as both the registry subkey for the saved options and the help topic key.
  ''' </summary>
  Private ObjKey As String = "EntDatCon"
  ''' <summary>
  ''' Filled by ObjSel_Click and empty until then; Accept_Click refuses to run while it is empty.
  ''' </summary>
  Private BndLst As New List(Of ObjectId)
  ''' <summary>
  ''' One value bound for a data field. VerPos is the source text's Y, used only to order records
  ''' top-down in station mode (attributes and the slope average use 0). FldNam may stay Nothing,
  ''' and such records are skipped when writing.
  ''' </summary>
  Private Structure TxtRec
    Public VerPos As Double
    Public FldNam As String
    Public FldVal As String
  End Structure

  Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

    If BndLst.Count > 0 Then
      SupExtEditor.ProgressInit(SupExtEditor.ActEdt, "Processing:", BndLst.Count)
      Dim RecCnt As Integer = 0
      Dim TxtBld As New StringBuilder
      ' Header row for the clipboard report; it is copied out only if at least one detail row
      ' follows.
      TxtBld.AppendLine("Name" & vbTab & "Slope" & vbTab & "Distance")
      Using TR As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
        For Each BndId As ObjectId In BndLst
          ' A single structure variable is refilled for each object. Because it is a value type,
          ' each Add stores a copy, but fields not set on a pass keep the earlier object's values.
          ' Creating it anew per boundary stops names carrying across boundaries.
          Dim TxtRec As New TxtRec
          Dim TxtRecLst As New List(Of TxtRec)
          Dim SlpLst As New List(Of Double)
          Dim MajLst As New List(Of Double)
          Dim BndEnt As Autodesk.AutoCAD.DatabaseServices.Entity = BndId.GetObject(OpenMode.ForWrite)
          ' The boundary's vertices become the selection polygon. With fewer than three points no
          ' area is enclosed, so selection is skipped and the empty lists write nothing.
          Dim PolPts As List(Of Point3d) = SupExtEntity.Points(BndEnt, 0.0)
          Dim BndNam As String = GenFigures.GetNameDesc(BndEnt).Item1
          If PolPts.Count > 2 Then
            'Select Objects ...
            Dim TypVals As New List(Of TypedValue)
            ' The option picks the DXF type filter. Layer and station modes both gather TEXT and
            ' MTEXT and differ only in how field names are assigned later.
            If OptAtt.Checked Then
              TypVals.Add(New TypedValue(CInt(DxfCode.Start), "INSERT"))
            ElseIf OptLay.Checked Then
              TypVals.Add(New TypedValue(CInt(DxfCode.Start), "TEXT,MTEXT"))
            ElseIf OptSlp.Checked Then
              TypVals.Add(New TypedValue(CInt(DxfCode.Start), "AECC_SURFACE_SLOPE_LABEL"))
            ElseIf OptSta.Checked Then
              TypVals.Add(New TypedValue(CInt(DxfCode.Start), "TEXT,MTEXT"))
            End If
            Dim SelFlt As New SelectionFilter(TypVals.ToArray)
            ' Window-polygon selection works on what is visible in the current view, hence the
            ' prompts to zoom to the boundaries' extents.
            Dim SelRes As PromptSelectionResult = SupExtEditor.ActEdt.SelectWindowPolygon(SupExtPntCollection.ToCollection(PolPts), SelFlt)
            If SelRes.Status = PromptStatus.OK Then
              SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Processing [" & BndNam & "], (" & SelRes.Value.GetObjectIds.Length & ") Objects.", True)
              'Process Objects ...
              For Each ObjId As ObjectId In SelRes.Value.GetObjectIds
                Dim ObjTyp As String = ObjId.ObjectClass.Name
                Select Case ObjTyp
                  Case "AcDbBlockReference"
                    Dim BlkRef As BlockReference = ObjId.GetObject(OpenMode.ForRead)
                    Dim AttDic As Dictionary(Of String, String) = SupExtBlockRef.GetAttributes(BlkRef)
                    ' Each attribute tag becomes the field name, so a tag must match a field name
                    ' exactly to be written.
                    For Each KvpStr As KeyValuePair(Of String, String) In AttDic
                      TxtRec.VerPos = 0D
                      TxtRec.FldNam = KvpStr.Key
                      TxtRec.FldVal = KvpStr.Value
                      TxtRecLst.Add(TxtRec)
                    Next KvpStr
                  Case "AcDbMText"
                    Dim TxtObj As MText = ObjId.GetObject(OpenMode.ForRead)
                    TxtRec.VerPos = TxtObj.Location.Y
                    ' In layer mode the text's layer names the field. Otherwise the name stays
                    ' unset here, and station mode assigns it after sorting.
                    If OptLay.Checked Then TxtRec.FldNam = TxtObj.Layer
                    TxtRec.FldVal = TxtObj.Text
                    TxtRecLst.Add(TxtRec)
                  Case "AcDbText"
                    Dim DbtObj As DBText = ObjId.GetObject(OpenMode.ForRead)
                    TxtRec.VerPos = CDbl(DbtObj.Position.Y.ToString)
                    If OptLay.Checked Then TxtRec.FldNam = DbtObj.Layer
                    TxtRec.FldVal = DbtObj.TextString
                    TxtRecLst.Add(TxtRec)
                  Case "AeccDbSurfaceSlopeLabel"
                    Dim SlpLbl As SurfaceSlopeLabel = ObjId.GetObject(OpenMode.ForRead)
                    Dim SlpSrf As Autodesk.Civil.DatabaseServices.Surface = SlpLbl.FeatureId.GetObject(OpenMode.ForRead)
                    Dim SlpVal As Double = Surfaces.SlopeOf(SlpSrf, SlpLbl, -1)
                    ' One-point labels get a zero distance so the later Contains(0) test can tell
                    ' that not every label had two points.
                    If SlpLbl.SlopeLabelType = SurfaceSlopeLabelType.OnePoint Then
                      SlpLst.Add(SlpVal)
                      MajLst.Add(0.0)
                    ElseIf SlpLbl.SlopeLabelType = SurfaceSlopeLabelType.TwoPoints Then
                      SlpLst.Add(SlpVal)
                      ' The span between the label's two points is kept alongside the slope for
                      ' the two-list average and the detail rows.
                      MajLst.Add(SupExtMath.Distance(SupExtPoint2d.To3D(SlpLbl.Location), SupExtPoint2d.To3D(SlpLbl.Location2), False))
                    End If
                End Select
              Next
            ElseIf SelRes.Status = PromptStatus.Error Then
              SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> No Qualifying Items Found, Zoom Object Extents?", True)
            End If
          End If
          'Post Processing ...
          If SlpLst.Count > 0 Then
            ' Example: slopes of 2, 4 and 6 give 4 here. The two-argument overload replaces this
            ' only when every distance is non-zero. A single one-point label, or a two-point label
            ' with zero span, keeps this plain average and suppresses the detail rows for this
            ' boundary.
            Dim SlpAvg As Double = GenDouble.Average(SlpLst)
            'Add Detail records to Clipboard if MajorList
            If MajLst.Count > 0 Then
              If Not MajLst.Contains(0) Then
                SlpAvg = GenDouble.Average(SlpLst, MajLst)
                For I As Int32 = 0 To (SlpLst.Count - 1)
                  ' Each row matches the header's Name, Slope and Distance columns.
                  TxtBld.AppendLine(BndNam & vbTab & SlpLst(I) & vbTab & MajLst(I))
                  RecCnt += 1
                Next
              End If
            End If
            ' The field named by the list box's current text receives the average, formatted by
            ' CStr in the current culture.
            If GenStrings.IsValid(FldLst.Text) Then
              TxtRec.VerPos = 0D
              TxtRec.FldNam = FldLst.Text
              TxtRec.FldVal = CStr(SlpAvg)
              TxtRecLst.Add(TxtRec)
            End If
          End If
          'Updated Entities ...
          If TxtRecLst.Count > 0 Then
            ' Records are sorted by Y, then reversed so the topmost text comes first, and the
            ' checked fields are handed out in list order. Example: texts at Y 30, 20 and 10 with
            ' fields A and B checked become A, B and a third record with no name, which the write
            ' loop skips.
            If OptSta.Checked And FldLst.CheckedIndices.Count > 0 Then
              TxtRecLst.Sort(AddressOf CompareVerPos)
              TxtRecLst.Reverse()
              'Reorder the Records to match the Table Field List
              Dim NamZee As Int32 = 0
              Dim NewLst As New List(Of TxtRec)
              ' TxtRec doubles as the loop copy here. Changing it leaves the original list
              ' untouched, so the renamed copies are collected into NewLst.
              For Each TxtRec In TxtRecLst
                If NamZee < FldLst.CheckedIndices.Count Then
                  TxtRec.FldNam = FldLst.CheckedItems(NamZee)
                End If
                NewLst.Add(TxtRec)
                NamZee = (NamZee + 1)
              Next
              TxtRecLst = NewLst
            End If
            ' Writes into every entity data table in the drawing, not only the one shown in the
            ' combo box. A record lands wherever a table has a field of exactly that name.
            Dim TblLst As List(Of String) = EntityData.TableList(ObjectId.Null)
            For Each TblNam As String In TblLst
              Dim HasDat As Boolean = False
              EntityData.Initialize(BndId, TblNam)
              Dim DatDic As Dictionary(Of String, String) = EntityData.GetDataDict(BndId, TblNam)
              For Each DatRec As TxtRec In TxtRecLst
                If DatRec.FldNam IsNot Nothing AndAlso DatDic.ContainsKey(DatRec.FldNam) Then
                  DatDic.Item(DatRec.FldNam) = DatRec.FldVal
                  HasDat = True
                End If
              Next DatRec
              ' Tables with no matching field are left unwritten.
              If HasDat Then EntityData.SetDataDict(BndId, TblNam, DatDic)
            Next TblNam
          End If
          SupExtEditor.ProgressBump(SupExtEditor.ActEdt)
        Next BndId
        ' One commit covers all boundaries. If an exception escapes the loop, disposing the
        ' uncommitted transaction applies none of the edits.
        TR.Commit()
      End Using
      ' The clipboard is replaced only when detail rows exist, so the other modes leave it alone.
      If RecCnt > 0 Then
        Clipboard.Clear()
        Clipboard.SetText(TxtBld.ToString)
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Copied (" & RecCnt & ") Detail Records to Clipboard", True)
      End If
      SupExtEditor.ProgressStop(SupExtEditor.ActEdt)

      Me.Close()
    Else
      MsgBox("No Objects Selected !!!", MsgBoxStyle.Exclamation, Me.Text)
    End If

  End Sub

  Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
    Me.Close()
  End Sub

  Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Help.Click
    SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
  End Sub

  ''' <summary>
  ''' Swaps the selected entry with the one above. A copy of the upper item is inserted below the
  ''' selection, then the original is removed, which moves the selection up with its item. The copy
  ''' gets back the upper item's check state, since a newly inserted entry starts unchecked.
  ''' </summary>
  Private Sub MovUpp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MovUpp.Click
    If FldLst.SelectedIndex > 0 Then
      Dim Checked As Boolean = FldLst.GetItemChecked(FldLst.SelectedIndex - 1)
      FldLst.Items.Insert(FldLst.SelectedIndex + 1, FldLst.Items(FldLst.SelectedIndex - 1))
      FldLst.Items.RemoveAt(FldLst.SelectedIndex - 1)
      FldLst.SetItemChecked(FldLst.SelectedIndex + 1, Checked)
    End If
  End Sub

  ''' <summary>
  ''' Mirror of MovUpp_Click. The item below is copied above the selection, pushing the selection
  ''' down one, then the original is removed and the copy's check state restored. Order matters
  ''' because station mode follows the list order.
  ''' </summary>
  Private Sub MovDnn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MovDnn.Click
    If FldLst.SelectedIndex >= 0 AndAlso FldLst.SelectedIndex < FldLst.Items.Count - 1 Then
      Dim Checked As Boolean = FldLst.GetItemChecked(FldLst.SelectedIndex + 1)
      FldLst.Items.Insert(FldLst.SelectedIndex, FldLst.Items(FldLst.SelectedIndex + 1))
      FldLst.Items.RemoveAt(FldLst.SelectedIndex + 1)
      FldLst.SetItemChecked(FldLst.SelectedIndex - 1, Checked)
    End If
  End Sub

  ''' <summary>
  ''' Saves the mode options under the same key MainForm_Load reads.
  ''' </summary>
  Private Sub MainForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
    GenRegistry.RegPutValue("C3DTools", ObjKey, "OptAtt", OptAtt.Checked)
    GenRegistry.RegPutValue("C3DTools", ObjKey, "OptLay", OptLay.Checked)
    GenRegistry.RegPutValue("C3DTools", ObjKey, "OptSlp", OptSlp.Checked)
    GenRegistry.RegPutValue("C3DTools", ObjKey, "OptSta", OptSta.Checked)
  End Sub

  Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)
    If Not Debugger.IsAttached Then Me.Text = "C3DTools " + Me.Text
    'Restore Original Selections
    OptAtt.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "OptAtt", True)
    OptLay.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "OptLay", False)
    OptSlp.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "OptSlp", False)
    OptSta.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "OptSta", False)

    Using TR As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
      Dim TblLst As List(Of String) = EntityData.TableList(ObjectId.Null)
      TblNam.Items.AddRange(TblLst.ToArray)
      TR.Commit()
    End Using

    If TblNam.Items.Count > 0 Then
      ' Selecting the first table fires TblNam_SelectedIndexChanged, which fills the field list.
      TblNam.SelectedIndex = 0
      FldLst.Enabled = True
      TooStr.Enabled = True
    End If

    KeyPreview = True

  End Sub

  ''' <summary>
  ''' The form is hidden while the user picks in the drawing. Any entity type is accepted, and a
  ''' cancelled pick keeps the previous list and Accept state.
  ''' </summary>
  Private Sub ObjSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObjSel.Click
    SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
    SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Zoom to show the full extents of boundaries first !!!")
    SupExtEditor.ActEdt.WriteMessage(vbLf & "DS> Select Linear Closed Objects ...")
    Dim TypVals As New List(Of TypedValue)
    TypVals.Add(New TypedValue(CInt(DxfCode.Start), "*"))
    Dim SelFlt As New SelectionFilter(TypVals.ToArray)
    Dim SelRes As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(SelFlt)
    If SelRes.Status = PromptStatus.OK Then
      BndLst = New List(Of ObjectId)(SelRes.Value.GetObjectIds)
      ObjRes.Text = "(" & Format(BndLst.Count, "") & ") Objects Selected"
      Accept.Enabled = True
    End If
    SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
  End Sub

  ''' <summary>
  ''' Any change to these options re-applies DoGray.
  ''' </summary>
  Private Sub OptChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptAtt.CheckedChanged, OptSta.CheckedChanged, OptLay.CheckedChanged
    DoGray()
  End Sub

  Private Sub SelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelAll.Click
    For RowIdx As Int32 = 0 To (FldLst.Items.Count - 1)
      FldLst.SetItemChecked(RowIdx, True)
    Next RowIdx
  End Sub

  Private Sub SelNon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelNon.Click
    For RowIdx As Int32 = 0 To (FldLst.Items.Count - 1)
      FldLst.SetItemChecked(RowIdx, False)
    Next RowIdx
  End Sub

  Private Sub TblNam_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TblNam.SelectedIndexChanged
    ' Rebuilding the list from the chosen table drops all check marks.
    FldLst.Items.Clear()
    Using TR As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
      ' This local FldLst shadows the form's list box, hence the Me qualifier below.
      Dim FldLst As List(Of DataColumn) = EntityData.FieldList(TblNam.Text)
      Dim NamLst As List(Of String) = DotNetSupp.GenDataTable.Names(FldLst)
      Me.FldLst.Items.AddRange(NamLst.ToArray)
      Me.FldLst.Enabled = True
      TR.Commit()
    End Using
  End Sub

  ''' <summary>
  ''' Sorts in ascending VerPos order, so lower text comes first. Accept_Click reverses the sorted
  ''' list to get top-down order.
  ''' </summary>
  Private Function CompareVerPos(ByVal RecOne As TxtRec, ByVal RecTwo As TxtRec) As Int32
    If RecOne.VerPos = RecTwo.VerPos Then
      Return 0
    ElseIf RecOne.VerPos < RecTwo.VerPos Then
      Return -1
    Else
      Return 1
    End If
  End Function

  ''' <summary>
  ''' Station mode needs the field list, so it is enabled with every field checked. Other modes
  ''' clear every check and disable the list, since the checks only drive station naming.
  ''' </summary>
  Private Sub DoGray()
    If OptSta.Checked() Then
      FldLst.Enabled = True
      FldLst.SelectedIndex = -1
      TooStr.Enabled = True
      For RowIdx As Int32 = 0 To (FldLst.Items.Count - 1)
        FldLst.SetItemChecked(RowIdx, True)
      Next RowIdx
    Else
      For RowIdx As Int32 = 0 To (FldLst.Items.Count - 1)
        FldLst.SetItemChecked(RowIdx, False)
      Next RowIdx
      FldLst.Enabled = False
      FldLst.SelectedIndex = -1
      TooStr.Enabled = False
    End If
  End Sub

End Class
