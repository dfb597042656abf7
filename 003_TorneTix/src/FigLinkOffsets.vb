Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports DotNetSupp

''' <summary>
''' Figure linked offsets (FigLnkOfs): offsets a base figure by the horizontal and vertical
''' distances of the grid (SupExtCurve.Offsets) and links the results to it. The base carries
''' DSCT_UPDATE "FLO" and DSCT_FEALNKOFS xdata (version "1.0", direction, count, then horizontal,
''' vertical and hex handle per offset), which ObjectUpdate reads to rebuild the offsets when the
''' base changes. A base that already has links shows them, and Create replaces them.
''' </summary>
Public Class FigLinkOffsets

    Private ObjKey As String = "FigLnkOfs"
    ''' <summary>
    ''' Stays Null until SetBase runs, and Accept stays disabled until then, so Accept_Click always
    ''' has a base to open.
    ''' </summary>
    Private BasOid As ObjectId = ObjectId.Null

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text
        ' Restores the last direction used, with "Left" when none is saved; text that matches no
        ' list item leaves SelectedIndex at -1, which the next line turns into the first item.
        OfsDir.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "OfsDir", "Left")
        If OfsDir.SelectedIndex < 0 Then OfsDir.SelectedIndex = 0
        Accept.Enabled = False
    End Sub

    Private Sub BasSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BasSel.Click
        ' The form is hidden for the pick and shown again whatever the prompt status, so a
        ' cancelled pick keeps the earlier base.
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        Dim EntOpt As New PromptEntityOptions(vbLf & "DS> Select Base Figure:")
        EntOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        EntOpt.AddAllowedClass(GetType(Polyline), True)
        EntOpt.AddAllowedClass(GetType(Polyline3d), True)
        EntOpt.AddAllowedClass(GetType(Autodesk.Civil.DatabaseServices.FeatureLine), True)
        Dim EntRes As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(EntOpt)
        If EntRes.Status = PromptStatus.OK Then SetBase(EntRes.ObjectId)
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
    End Sub

    ''' <summary>
    ''' Takes a base figure and shows the links it already has.
    ''' </summary>
    Friend Sub SetBase(ByVal FigOid As ObjectId)
        BasOid = FigOid
        BasRes.Text = "Figure " & FigOid.Handle.ToString
        ' Clears the rows of any earlier base before the links of this one are loaded.
        OfsGrd.Rows.Clear()
        Using CurTrs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim FigEnt As Entity = CurTrs.GetObject(FigOid, OpenMode.ForRead)
            Dim LnkDat As ResultBuffer = FigEnt.GetXDataForApplication(AppSupport.AidFigOfs)
            If LnkDat IsNot Nothing Then
                Dim LnkArr() As TypedValue = LnkDat.AsArray
                ' Layout: item 0 is the application name, 1 the version, 2 the direction, 3 the
                ' count, then a triple per offset from item 4; with a count of 2 the triples are
                ' items 4 to 6 and 7 to 9.
                If LnkArr.Length > 3 AndAlso CStr(LnkArr(1).Value) = "1.0" Then
                    OfsDir.Text = CStr(LnkArr(2).Value)
                    For LnkInd As Integer = 0 To CInt(LnkArr(3).Value) - 1
                        OfsGrd.Rows.Add(LnkArr(4 + LnkInd * 3).Value, LnkArr(5 + LnkInd * 3).Value, LnkArr(6 + LnkInd * 3).Value)
                    Next
                End If
            End If
        End Using
        ' Enabled even when the base has no links yet, so new links can be made.
        Accept.Enabled = True
    End Sub

    ''' <summary>
    ''' Erases the figures of the old links, makes one offset per grid row and writes the links.
    ''' A row whose offset does not give exactly one curve is kept with handle 0 (no target).
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click
        Dim OfsLst As New List(Of Double())
        For Each GrdRow As DataGridViewRow In OfsGrd.Rows
            If GrdRow.IsNewRow Then Continue For
            Dim HorVal, VerVal As Double
            ' The horizontal distance is required and must be above zero, while an empty vertical
            ' cell counts as 0; a row of "2.5" and blank gives {2.5, 0}. The first bad row stops
            ' the whole command before anything in the drawing changes.
            If Not Double.TryParse(CStr(GrdRow.Cells(0).Value), HorVal) Or Not Double.TryParse(CStr(If(GrdRow.Cells(1).Value, "0")), VerVal) OrElse HorVal <= 0.0# Then
                MsgBox("Invalid Offset In Row " & CStr(GrdRow.Index + 1), MsgBoxStyle.Exclamation, Me.Text)
                Exit Sub
            End If
            OfsLst.Add({HorVal, VerVal})
        Next
        ' A grid holding only the new-entry row ends here.
        If OfsLst.Count = 0 Then
            MsgBox("No Offsets Given", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If
        GenRegistry.RegPutValue("C3DTools", ObjKey, "OfsDir", OfsDir.Text)

        ' Raised for the whole write and lowered in Finally, even when an exception leaves the
        ' transaction uncommitted.
        AppSupport.AppUpdAct = True
        Try
            Using CurTrs As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                ' Opened for write because its xdata is replaced below, and typed as Curve for
                ' SupExtCurve.Offsets.
                Dim BasEnt As Curve = CurTrs.GetObject(BasOid, OpenMode.ForWrite)
                ' The figures of the previous links go; their rows are made again below.
                For Each GrdRow As DataGridViewRow In OfsGrd.Rows
                    If GrdRow.IsNewRow Then Continue For
                    Dim OldHan As Long = 0
                    ' The handle column holds hex text: "2A3F" parses to 10815. Empty, "0" or
                    ' non-hex cells have no figure to erase.
                    If GrdRow.Cells(2).Value IsNot Nothing AndAlso Long.TryParse(CStr(GrdRow.Cells(2).Value), Globalization.NumberStyles.HexNumber, Nothing, OldHan) AndAlso OldHan > 0 Then
                        ' Ids that are not valid or already erased are skipped, so a linked figure
                        ' deleted by hand does no harm.
                        Dim OldOid As ObjectId = SupExtDatabase.ActDbs.GetObjectId(False, New Handle(OldHan), 0)
                        If OldOid.IsValid AndAlso Not OldOid.IsErased Then CurTrs.GetObject(OldOid, OpenMode.ForWrite).Erase()
                    End If
                Next
                Dim LnkBuf As New ResultBuffer
                LnkBuf.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AppSupport.AidFigOfs))
                LnkBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "1.0"))
                LnkBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, OfsDir.Text))
                LnkBuf.Add(New TypedValue(DxfCode.ExtendedDataInteger32, OfsLst.Count))
                For RowInd As Integer = 0 To OfsLst.Count - 1
                    ' Offsets may return no curve or several.
                    Dim NewLst As List(Of ObjectId) = SupExtCurve.Offsets(BasEnt, OfsDir.Text, OfsLst(RowInd)(0), OfsLst(RowInd)(1))
                    Dim NewHan As String = "0"
                    ' Only a single result is linked; any other result is erased and stored as
                    ' handle "0".
                    If NewLst.Count = 1 Then
                        NewHan = NewLst(0).Handle.ToString
                    Else
                        For Each NewOid As ObjectId In NewLst
                            CurTrs.GetObject(NewOid, OpenMode.ForWrite).Erase()
                        Next
                    End If
                    LnkBuf.Add(New TypedValue(DxfCode.ExtendedDataReal, OfsLst(RowInd)(0)))
                    LnkBuf.Add(New TypedValue(DxfCode.ExtendedDataReal, OfsLst(RowInd)(1)))
                    LnkBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, NewHan))
                    ' RowInd also indexes the grid, since validation stops at the first bad row
                    ' and skips only the new-entry row, which is always last.
                    OfsGrd.Rows(RowInd).Cells(2).Value = NewHan
                Next
                ' Both application names are registered before xdata naming them is assigned.
                SupExtDatabase.RegAppAdd(SupExtDatabase.ActDbs, AppSupport.AidFigOfs)
                SupExtDatabase.RegAppAdd(SupExtDatabase.ActDbs, AppSupport.AidUpdSig)
                BasEnt.XData = LnkBuf
                ' Assigning xdata replaces only the applications named in the buffer, so this adds
                ' the update signal without removing the links written just above.
                BasEnt.XData = New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, AppSupport.AidUpdSig), New TypedValue(DxfCode.ExtendedDataAsciiString, "FLO"))
                ' Without the commit, the erasures, new offsets and xdata are all rolled back.
                CurTrs.Commit()
            End Using
        Finally
            AppSupport.AppUpdAct = False
        End Try
    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

End Class
