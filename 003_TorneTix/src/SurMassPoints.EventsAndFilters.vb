Imports DotNetSupp

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' The mass points form's control events and the filter steps DoProcess calls. Every filter reads the temp file
''' of 25-byte records (class byte, X, Y, Z), keeps what passes and writes the kept records back,
''' leaving OutTot at the new record count.
''' </summary>
Partial Public Class SurMassPoints

#Region "Form Events"

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then GenForms.SetDark(Me, AppSupport.AppUseBlu)
        If Not System.Diagnostics.Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text
        Me.KeyPreview = True

        ' The drawing's coordinate code is the target system of every file; without one no file
        ' is reprojected and the system button stays off.
        DwgCod = Project.DwgCodeGet()
        TbrSys.Enabled = GenStrings.IsValid(DwgCod)

        FacOpt.SelectedIndex = 0
        DisRel.SelectedIndex = GenRegistry.RegGetValue("C3DTools", ObjKey, "DisRel", 0)
        DisMod.SelectedIndex = GenRegistry.RegGetValue("C3DTools", ObjKey, "DisMod", 0)
        BndApp.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "BndApp", False)
        DisApp.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "DisApp", False)
        ElvApp.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "ElvApp", False)
        FacApp.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "FacApp", False)
        IntApp.Checked = GenRegistry.RegGetValue("C3DTools", ObjKey, "IntApp", False)
        PntLay.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "PntLay", "MASSPOINTS")
        TinNam.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "TinNam", "MassPoints")
        GrdNam.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "GrdNam", "MassGrid")
        OutPts.Checked = True

        ClaRes_Click(Nothing, Nothing)
        BndApp_CheckedChanged(Nothing, Nothing)
        DisApp_CheckedChanged(Nothing, Nothing)
        ElvApp_CheckedChanged(Nothing, Nothing)
        FacApp_CheckedChanged(Nothing, Nothing)
        IntApp_CheckedChanged(Nothing, Nothing)
        OutOpt_CheckedChanged(Nothing, Nothing)
        IsInit = False
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' A running process is stopped first; the form closes on the next request.
        If PrcAct Then
            PrcAct = False
            e.Cancel = True
            Exit Sub
        End If
        GenRegistry.RegPutValue("C3DTools", ObjKey, "DisRel", DisRel.SelectedIndex)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "DisMod", DisMod.SelectedIndex)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "BndApp", BndApp.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "DisApp", DisApp.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "ElvApp", ElvApp.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "FacApp", FacApp.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "IntApp", IntApp.Checked)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "PntLay", PntLay.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "TinNam", TinNam.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "GrdNam", GrdNam.Text)
    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Escape stops a running process, else closes the form.
        If e.KeyCode = Keys.Escape Then
            If PrcAct Then PrcAct = False Else Me.Close()
        End If
    End Sub

#End Region

#Region "Control Events"

    Private Sub PrcTog_Click(sender As Object, e As EventArgs) Handles PrcTog.Click
        If PrcAct Then
            ' DoProcess checks PrcAct once per file and stops reading after the current one.
            PrcAct = False
            Exit Sub
        End If
        Dim Errs As String = ""
        If PrcGrd.RowCount = 0 Then Errs = "No Files Specified!"
        If OutFil.Checked AndAlso GenStrings.IsInvalid(ExtFil.Text) Then Errs = "No Output File Specified!"
        If OutTin.Checked AndAlso GenStrings.IsInvalid(TinNam.Text) Then Errs = "No Surface Name Specified!"
        If OutGrd.Checked AndAlso GenStrings.IsInvalid(GrdNam.Text) Then Errs = "No Surface Name Specified!"
        If Errs = "" Then
            PrcAct = True
            PrcTog.Text = "Stop"
            GenForms.SetValue(OvrPro, 0)
            GenForms.SetValue(CurPro, 0)
            GenForms.SetValue(OutPro, 0)
            DoProcess()
        Else
            MsgBox(Errs, MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub

    Private Sub BndApp_CheckedChanged(sender As Object, e As EventArgs) Handles BndApp.CheckedChanged
        BndLbl.Enabled = BndApp.Checked
        BndSel.Enabled = BndApp.Checked
        IntLb1.Enabled = BndApp.Checked
        BndSeg.Enabled = BndApp.Checked
    End Sub

    Private Sub DisApp_CheckedChanged(sender As Object, e As EventArgs) Handles DisApp.CheckedChanged
        DisLb1.Enabled = DisApp.Checked
        DisTol.Enabled = DisApp.Checked
        DisLb2.Enabled = DisApp.Checked
        DisRel.Enabled = DisApp.Checked
        DisMod.Enabled = DisApp.Checked
    End Sub

    Private Sub ElvApp_CheckedChanged(sender As Object, e As EventArgs) Handles ElvApp.CheckedChanged
        MinLbl.Enabled = ElvApp.Checked
        ElvMin.Enabled = ElvApp.Checked
        MaxLbl.Enabled = ElvApp.Checked
        ElvMax.Enabled = ElvApp.Checked
    End Sub

    Private Sub FacApp_CheckedChanged(sender As Object, e As EventArgs) Handles FacApp.CheckedChanged
        AppLbl.Enabled = FacApp.Checked
        FacOpt.Enabled = FacApp.Checked
        ValLbl.Enabled = FacApp.Checked
        FacVal.Enabled = FacApp.Checked
    End Sub

    Private Sub IntApp_CheckedChanged(sender As Object, e As EventArgs) Handles IntApp.CheckedChanged
        IntLb2.Enabled = IntApp.Checked
        IntVal.Enabled = IntApp.Checked
        TolLbl.Enabled = IntApp.Checked
        IntTol.Enabled = IntApp.Checked
    End Sub

    ''' <summary>
    ''' Each output's own inputs are usable only while it is chosen; the grid cell size serves a
    ''' grid file too.
    ''' </summary>
    Private Sub OutOpt_CheckedChanged(sender As Object, e As EventArgs) Handles OutPts.CheckedChanged, OutFil.CheckedChanged, OutTin.CheckedChanged, OutGrd.CheckedChanged
        PntLay.Enabled = OutPts.Checked
        ExtFil.Enabled = OutFil.Checked
        ExtSel.Enabled = OutFil.Checked
        TinNam.Enabled = OutTin.Checked
        TinBrk.Enabled = OutTin.Checked
        GrdNam.Enabled = OutGrd.Checked
        GrdSiz.Enabled = OutGrd.Checked OrElse OutFil.Checked
    End Sub

    Private Sub BndSel_Click(sender As Object, e As EventArgs) Handles BndSel.Click
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        Dim Opts As New PromptEntityOptions(vbCrLf & "DS> Select Closed Boundary: ")
        Opts.SetRejectMessage(vbCrLf & "DS> Must be a Curve!")
        Opts.AddAllowedClass(GetType(Curve), False)
        Dim Rslt As PromptEntityResult = SupExtEditor.ActEdt.GetEntity(Opts)
        If Rslt.Status = PromptStatus.OK Then
            Using Trans As Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                Dim Ent As Entity = Rslt.ObjectId.GetObject(OpenMode.ForRead)
                If SupExtEntity.IsClosed(Ent) Then
                    ' Arcs are divided at the interval, so the boundary test sees their shape.
                    BndPts = SupExtEntity.Points(Ent, CDbl(BndSeg.Value))
                    BndExt = SupExtPoint3d.Extents(BndPts)
                    StaLab.Text = "Boundary: (" & BndPts.Count & ") Points"
                Else
                    MsgBox("Boundary Must be Closed!", MsgBoxStyle.Exclamation, Me.Text)
                End If
                Trans.Commit()
            End Using
        End If
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
    End Sub

    Private Sub TinBrk_Click(sender As Object, e As EventArgs) Handles TinBrk.Click
        SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        Dim Fltr As New List(Of TypedValue)
        Fltr.Add(New TypedValue(DxfCode.Start, "LINE,LWPOLYLINE,POLYLINE,FEATURELINE"))
        Dim Rslt As PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(New SelectionFilter(Fltr.ToArray))
        If Rslt.Status = PromptStatus.OK Then
            BrkLst.Clear()
            BrkLst.AddRange(Rslt.Value.GetObjectIds)
            StaLab.Text = "Breaklines: (" & BrkLst.Count & ") Objects"
        End If
        SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
    End Sub

    Private Sub ExtSel_Click(sender As Object, e As EventArgs) Handles ExtSel.Click
        Dim FltLst As New List(Of String)
        FltLst.AddRange(CloudSupport.CldExportFilters)
        FltLst.AddRange(TinSupport.TinExportFilters)
        FltLst.AddRange(GridSupport.GrdExportFilters)
        Dim Dlg As New SaveFileDialog With {.Filter = GenSystem.ExtFilters(FltLst), .Title = "Specify Output File"}
        If Dlg.ShowDialog = Windows.Forms.DialogResult.OK Then SetOutputFile(Dlg.FileName, GenForms.FilterString(Dlg))
    End Sub

    ''' <summary>
    ''' Sets the output file and its format by extension: a cloud format is written as points
    ''' (CLD), a TIN format as a triangulation (TIN), a grid format as a grid (GRD).
    ''' </summary>
    Friend Sub SetOutputFile(ByVal FilNam As String, ByVal FltStr As String)
        Dim FilExt As String = System.IO.Path.GetExtension(FilNam)
        ExtFil.Text = FilNam
        If GenSystem.ExtContains(CloudSupport.CldExportFilters, FilExt) Then
            OutFmt = "CLD"
        ElseIf GenSystem.ExtContains(TinSupport.TinExportFilters, FilExt) Then
            OutFmt = "TIN"
        ElseIf GenSystem.ExtContains(GridSupport.GrdExportFilters, FilExt) Then
            OutFmt = "GRD"
            FilOpt = GridSupport.GrdOutputOption(FltStr)
        Else
            OutFmt = ""
        End If
    End Sub

    Private Sub TbrNew_Click(sender As Object, e As EventArgs) Handles TbrNew.Click
        PrcGrd.Rows.Clear()
    End Sub

    Private Sub TbrOpn_Click(sender As Object, e As EventArgs) Handles TbrOpn.Click
        Dim FltLst As New List(Of String)
        FltLst.AddRange(CloudSupport.CldImportFilters)
        FltLst.AddRange(GridSupport.GrdImportFilters)
        FltLst.AddRange(TinSupport.TinImportFilters)
        Dim Dlg As New OpenFileDialog With {.Filter = GenSystem.ExtFilters(FltLst), .Title = "Select Mass Point Files", .Multiselect = True}
        If Dlg.ShowDialog = Windows.Forms.DialogResult.OK Then AddFiles(Dlg.FileNames)
    End Sub

    ''' <summary>
    ''' One row a file: name, folder (DoProcess joins them with a backslash), the file's own
    ''' coordinate system where one is found, and the point count once read.
    ''' </summary>
    Friend Sub AddFiles(ByVal FilNms As IEnumerable(Of String))
        For Each FilNme As String In FilNms
            PrcGrd.Rows.Add(System.IO.Path.GetFileName(FilNme), System.IO.Path.GetDirectoryName(FilNme), Project.FindProjection(FilNme), "")
        Next
    End Sub

    Private Sub TbrSys_Click(sender As Object, e As EventArgs) Handles TbrSys.Click
        ' A cancelled choice leaves the grid as it was; only the selected rows take the system.
        Dim PrjCod As String = Project.SelectSystem("")
        If PrjCod.Length > 0 Then
            For Each CurRow As DataGridViewRow In PrcGrd.SelectedRows
                CurRow.Cells("CrdSys").Value = PrjCod
            Next
        End If
    End Sub

    Private Sub TbrHlp_Click(sender As Object, e As EventArgs) Handles TbrHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, ObjKey)
    End Sub

    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
        SupExtDataGrid.SendToClipboard(PrcGrd)
    End Sub

    Private Sub TbrBro_Click(sender As Object, e As EventArgs) Handles TbrBro.Click
        SupExtDataGrid.SendToBrowser(PrcGrd)
    End Sub

    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
        SupExtDataGrid.SendToExcel(PrcGrd, True)
    End Sub

    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(PrcGrd, True)
    End Sub

    Private Sub ClaAll_Click(sender As Object, e As EventArgs) Handles ClaAll.Click
        For Each CurRow As DataGridViewRow In ClaGrd.Rows
            CurRow.Cells(0).Value = True
        Next
    End Sub

    Private Sub ClaNon_Click(sender As Object, e As EventArgs) Handles ClaNon.Click
        For Each CurRow As DataGridViewRow In ClaGrd.Rows
            CurRow.Cells(0).Value = False
        Next
    End Sub

    Private Sub ClaInv_Click(sender As Object, e As EventArgs) Handles ClaInv.Click
        For Each CurRow As DataGridViewRow In ClaGrd.Rows
            CurRow.Cells(0).Value = Not CBool(If(CurRow.Cells(0).Value, False))
        Next
    End Sub

    ''' <summary>
    ''' One row a class code, in code order (DoProcess takes the row index as the code): all
    ''' checked, a layer and a colour of their own.
    ''' </summary>
    Private Sub ClaRes_Click(sender As Object, e As EventArgs) Handles ClaRes.Click
        ClaGrd.Rows.Clear()
        For ClaNum As Integer = 0 To 18
            ClaGrd.Rows.Add(True, CloudSupport.CldClassString(ClaNum), "MASSPOINTS-" & ClaNum.ToString("00"), (ClaNum + 1).ToString)
        Next
    End Sub

    Private Sub ClaGrd_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles ClaGrd.CurrentCellDirtyStateChanged
        ' The check box value is committed at once, so DoProcess reads what is shown.
        If ClaGrd.IsCurrentCellDirty Then ClaGrd.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End Sub

#End Region

#Region "Filters"

    ''' <summary>
    ''' The current file's progress bar, moved only when the whole percent changes.
    ''' </summary>
    Private Sub UpdatePerc(ByVal PerVal As Double)
        Dim NewPer As Integer = CInt(Math.Floor(PerVal))
        If NewPer <> CurPro.Value Then GenForms.SetValue(CurPro, NewPer)
    End Sub

    ''' <summary>
    ''' The temp file's records as a cloud, each marked kept (S = 1).
    ''' </summary>
    Private Function ReadRecords(ByVal LasFil As String, ByVal OutTot As UInteger) As CloudFile
        Dim CldFil As New CloudFile
        Using BR As New System.IO.BinaryReader(System.IO.File.Open(LasFil, System.IO.FileMode.Open, System.IO.FileAccess.Read))
            For i As Long = 0 To CLng(OutTot) - 1
                Dim CP As New CloudSupport.CloudPoint
                CP.S = 1
                CP.C = BR.ReadByte
                CP.X = BR.ReadDouble
                CP.Y = BR.ReadDouble
                CP.Z = BR.ReadDouble
                CldFil.Add(CP)
            Next
        End Using
        Return CldFil
    End Function

    ''' <summary>
    ''' Writes the kept records back over the temp file and sets OutTot to their count.
    ''' </summary>
    Private Sub WriteRecords(ByVal CldFil As CloudFile, ByVal LasFil As String, ByRef OutTot As UInteger)
        Dim NewTot As UInteger = 0
        Using BW As New System.IO.BinaryWriter(System.IO.File.Open(LasFil, System.IO.FileMode.Create))
            For Each CP As CloudSupport.CloudPoint In CldFil.Records
                If CP.S = 1 Then
                    GenBinary.WriteByte(BW, CByte(CP.C), 1)
                    GenBinary.WriteDouble(BW, CP.X, 1)
                    GenBinary.WriteDouble(BW, CP.Y, 1)
                    GenBinary.WriteDouble(BW, CP.Z, 1)
                    NewTot += 1UI
                End If
            Next
        End Using
        OutTot = NewTot
        CldFil.Dispose()
    End Sub

    ''' <summary>
    ''' Keeps the points inside the boundary polygon.
    ''' </summary>
    Private Sub FilterBoundary(ByVal LasFil As String, ByRef OutTot As UInteger)
        Dim CldFil As CloudFile = ReadRecords(LasFil, OutTot)
        CldFil.ApplyBoundary(BndPts)
        WriteRecords(CldFil, LasFil, OutTot)
    End Sub

    ''' <summary>
    ''' Drops a point closer than the tolerance to a kept point: to any kept point ("Any") or to
    ''' the last kept one ("Last"), measured in plan ("2D") or in space ("3D").
    ''' </summary>
    Private Sub FilterDistance(ByVal LasFil As String, ByRef OutTot As UInteger)
        Dim TolVal As Double = CDbl(DisTol.Value)
        If TolVal <= 0 Then Exit Sub
        Dim Use3d As Boolean = (DisMod.Text = "3D")
        Dim UseLst As Boolean = (DisRel.Text = "Last")
        Dim CldFil As CloudFile = ReadRecords(LasFil, OutTot)
        ' Kept points by plan cell of the tolerance's size; a point is compared with the kept
        ' points of its own and the eight neighbouring cells.
        Dim CelDic As New Dictionary(Of String, List(Of Point3d))
        Dim LstPnt As Point3d = Point3d.Origin
        Dim HasLst As Boolean = False
        For Ind As Integer = 0 To CldFil.Records.Count - 1
            Dim CP As CloudSupport.CloudPoint = CldFil.Records(Ind)
            Dim CurPnt As New Point3d(CP.X, CP.Y, If(Use3d, CP.Z, 0.0))
            Dim TooNear As Boolean = False
            If UseLst Then
                TooNear = HasLst AndAlso CurPnt.DistanceTo(LstPnt) < TolVal
            Else
                Dim CelX As Long = CLng(Math.Floor(CP.X / TolVal))
                Dim CelY As Long = CLng(Math.Floor(CP.Y / TolVal))
                For DX As Long = -1 To 1
                    For DY As Long = -1 To 1
                        Dim CelKey As String = (CelX + DX).ToString & "," & (CelY + DY).ToString
                        If CelDic.ContainsKey(CelKey) Then
                            For Each KepPnt As Point3d In CelDic(CelKey)
                                If CurPnt.DistanceTo(KepPnt) < TolVal Then TooNear = True : Exit For
                            Next
                        End If
                        If TooNear Then Exit For
                    Next
                    If TooNear Then Exit For
                Next
                If Not TooNear Then
                    Dim OwnKey As String = CelX.ToString & "," & CelY.ToString
                    If Not CelDic.ContainsKey(OwnKey) Then CelDic.Add(OwnKey, New List(Of Point3d))
                    CelDic(OwnKey).Add(CurPnt)
                End If
            End If
            If TooNear Then
                CP.S = 0 : CldFil.Records(Ind) = CP
            Else
                LstPnt = CurPnt : HasLst = True
            End If
        Next
        WriteRecords(CldFil, LasFil, OutTot)
    End Sub

    ''' <summary>
    ''' Keeps the points from the minimum to the maximum elevation, both included.
    ''' </summary>
    Private Sub FilterElevations(ByVal LasFil As String, ByRef OutTot As UInteger)
        Dim CldFil As CloudFile = ReadRecords(LasFil, OutTot)
        CldFil.ApplyAboveBelow(CDbl(ElvMin.Value), CDbl(ElvMax.Value))
        WriteRecords(CldFil, LasFil, OutTot)
    End Sub

    ''' <summary>
    ''' Applies the chosen factor (the FacOpt index is the FactorMode) to every elevation.
    ''' </summary>
    Private Sub FilterFactor(ByVal LasFil As String, ByRef OutTot As UInteger)
        Dim CldFil As CloudFile = ReadRecords(LasFil, OutTot)
        CldFil.ApplyFactor(0.0, CType(FacOpt.SelectedIndex, CloudSupport.FactorMode), CDbl(FacVal.Value))
        WriteRecords(CldFil, LasFil, OutTot)
    End Sub

    ''' <summary>
    ''' Keeps the points whose elevation lies within the tolerance of a multiple of the interval.
    ''' </summary>
    Private Sub FilterThrowout(ByVal LasFil As String, ByRef OutTot As UInteger)
        Dim CldFil As CloudFile = ReadRecords(LasFil, OutTot)
        CldFil.ApplyThrowOut(CDbl(IntVal.Value), CDbl(IntTol.Value))
        WriteRecords(CldFil, LasFil, OutTot)
    End Sub

#End Region

End Class
