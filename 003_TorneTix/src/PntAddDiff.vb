' Compares the points of a chosen point group with a chosen surface and lists each point's
' vertical difference in a grid, then writes the results back to the drawing or to outside files.
' CalGrd_Click fills the grid and RefDic, and it tags each row with the point's ObjectId.
' Accept_Click then reads those rows and either stores the surface name, the difference and the
' surface elevation as user-defined properties on the existing points, or creates new points whose
' elevation is the difference. The form's option settings are saved to the registry under ObjKey
' when the form closes and restored when it loads.
Imports System.Environment
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices
Imports DotNetSupp

Public Class PntAddDiff

    ''' <summary>
    ''' Stays True while MainForm_Load fills the alignment list, so that setting SelectedIndex there
    ''' does not run the alignment lookup early. MainForm_Load clears it and then calls the handler
    ''' once itself.
    ''' </summary>
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Holds the alignment chosen in the list or picked in the drawing. CalGrd_Click fills the
    ''' station and offset cells only when its HorOid is valid.
    ''' </summary>
    Private AliInf As Alignments.AlignInfo = Nothing
    Private ReadOnly ObjKey As String = "PntAddDif"
    Private ReadOnly WrkPts As New List(Of SurveyPoint)
    ''' <summary>
    ''' Maps each point name to the surface elevation found for it in CalGrd_Click. Accept_Click
    ''' reads it back by the name shown in the grid. If two points share a name, the first elevation
    ''' found is kept.
    ''' </summary>
    Private ReadOnly RefDic As New Dictionary(Of String, Double)

    ''' <summary>
    ''' Writes out the grid in one of two ways, chosen by the output option buttons. The form closes
    ''' at the end in every case, including when the grid is empty.
    ''' </summary>
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

        If WrkGrd.Rows.Count > 0 Then

            If OutPrp.Checked Then

                Using T = ActDbs.TransactionManager.StartTransaction

                    'Get empty data

                    Const udpPntCls As String = "C3DTools.PointDiff"
                    Dim udpCls As UDPClassification = Nothing
                    Dim udpClsCol As UDPClassificationCollection = UDPClassificationCollection.GetPointUDPClassifications(ActDbs)
                    If udpClsCol.Contains(udpPntCls) = False Then udpClsCol.Add(udpPntCls)
                    udpCls = udpClsCol.Item(udpPntCls)

                    Dim udpSurNam As UDPString = Nothing
                    Dim udpPntDif As UDPDouble = Nothing
                    Dim udpPntElv As UDPDouble = Nothing

                    For tIdx = 0 To udpCls.UDPs.Count - 1
                        Dim tUDP As UDP = udpCls.UDPs(tIdx)
                        If tUDP.Name = "Surface" Then
                            udpSurNam = CType(tUDP, UDPString)
                        ElseIf tUDP.Name = DifFld.Text Then
                            udpPntDif = CType(tUDP, UDPDouble)
                        ElseIf tUDP.Name = ElvFld.Text Then
                            udpPntElv = CType(tUDP, UDPDouble)
                        End If
                    Next

                    ' Any of the three properties that was not found is created with an empty or
                    ' zero default, so every SetUDPValue call below has a target.
                    If udpSurNam Is Nothing Then
                        Using udpEmpSur As New Autodesk.Civil.DatabaseServices.AttributeTypeInfoString("Surface")
                            With udpEmpSur
                                .Description = ""
                                .DefaultValue = String.Empty
                                .UseDefaultValue = True
                            End With
                            udpSurNam = udpCls.CreateUDP(udpEmpSur)
                        End Using
                    End If

                    If udpPntDif Is Nothing Then
                        Using udpEmpDiff As New Autodesk.Civil.DatabaseServices.AttributeTypeInfoDouble(DifFld.Text)
                            With udpEmpDiff
                                .Description = ""
                                .DefaultValue = 0.0
                                .UseDefaultValue = True
                            End With
                            udpPntDif = udpCls.CreateUDP(udpEmpDiff)
                        End Using
                    End If

                    If udpPntElv Is Nothing Then
                        Using udpEmpElev As New Autodesk.Civil.DatabaseServices.AttributeTypeInfoDouble(ElvFld.Text)
                            With udpEmpElev
                                .Description = ""
                                .DefaultValue = 0.0
                                .UseDefaultValue = True
                            End With
                            udpPntElv = udpCls.CreateUDP(udpEmpElev)
                        End Using
                    End If

                    'Populate data

                    For tRow = 0 To WrkGrd.Rows.Count - 1
                        ' The row Tag holds the CogoPoint ObjectId that CalGrd_Click stored, so
                        ' this step updates the original point and does not create a copy. The
                        ' surface elevation comes from RefDic, not from the grid cell.
                        Dim tObjId As ObjectId = CType(WrkGrd.Rows(tRow).Tag, ObjectId)
                        Dim tPntNam As String = CType(WrkGrd.Item("ColPnt", tRow).Value, String)
                        Dim tPntDif As Double = CType(WrkGrd.Item("ColDif", tRow).Value, Double)
                        Dim tPntElv As Double = RefDic.Item(tPntNam)
                        Dim tCPT = CType(tObjId.GetObject(OpenMode.ForWrite), CogoPoint)
                        tCPT.SetUDPValue(udpSurNam, SurNam.Text)
                        tCPT.SetUDPValue(udpPntDif, tPntDif)
                        tCPT.SetUDPValue(udpPntElv, tPntElv)
                    Next tRow

                    T.Commit()

                End Using

            ElseIf OutPts.Checked Then

                ' Builds new points at the same northing and easting, with the difference as their
                ' elevation. For example, a difference of 2.5 gives a new point at elevation 2.5.
                ' The point number is left as "<Auto>".
                Dim NewPts As New List(Of SurveyPoint)

                For ptCnt = 0 To WrkGrd.Rows.Count - 1

                    Dim tNewPt As New SurveyPoint
                    tNewPt.Point = "<Auto>"
                    tNewPt.Northing = CDbl(WrkGrd.Item("ColNor", ptCnt).Value)
                    tNewPt.Easting = CDbl(WrkGrd.Item("ColEas", ptCnt).Value)
                    tNewPt.Elevation = CDbl(WrkGrd.Item("ColDif", ptCnt).Value)
                    ' The placeholder "<PntDes>" keeps each source point's own description. Any
                    ' other text becomes the description of every new point.
                    If DesFld.Text = "<PntDes>" Then
                        tNewPt.RawDescription = CStr(WrkGrd.Item("ColDes", ptCnt).Value)
                    Else
                        tNewPt.RawDescription = DesFld.Text
                    End If
                    ' New points go on the drawing's current layer, read from CLAYER.
                    tNewPt.Layer = CStr(GetSystemVariable("CLAYER"))
                    NewPts.Add(tNewPt)

                Next ptCnt

                Using T = ActDbs.TransactionManager.StartTransaction

                    ' Adds the points to the group named in GrpFld, which CalGrd_Click prefills as
                    ' "<group> (DIFF)". A returned count smaller than the input count means that
                    ' some points were not created.
                    If Points.Add(NewPts, True, GrpFld.Text).Count < NewPts.Count Then
                        MsgBox("Error Creating One or More Points",
                           MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation,
                           Text)
                    End If

                    T.Commit()

                End Using

            End If

        Else

            MsgBox("Nothing to Process",
               MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation,
               Text)
        End If

        Me.Close()

    End Sub

    ''' <summary>
    ''' When a real alignment is selected, loads its info, uses that alignment's station format for
    ''' the station column and shows the station and offset columns. Choosing "(none)" or an invalid
    ''' name hides both columns but leaves AliInf as it was.
    ''' </summary>
    Private Sub AliLst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AliLst.SelectedIndexChanged

        If Not IsInit Then
            If GenStrings.IsValid(AliLst.Text) _
      And AliLst.Text <> "(none)" Then

                Using T = ActDbs.TransactionManager.StartTransaction

                    AliInf = Alignments.GetInfo(AliLst.Text)
                    WrkGrd.Columns("ColSta").DefaultCellStyle.Format = Alignments.StationFormat(AliInf.HorOid)

                End Using

                ColSta.Visible = True
                ColOfs.Visible = True
            Else
                ColSta.Visible = False
                ColOfs.Visible = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Lets the user pick an alignment in the drawing instead of choosing one from the list.
    ''' </summary>
    Private Sub AliPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AliPik.Click

        Dim tEntOpt As New PromptEntityOptions(vbLf & "DS> Select Alignment: ")
        tEntOpt.SetRejectMessage(vbLf & "DS> Selection Error !")
        Dim tEntRes As PromptEntityResult = ActEdt.GetEntity(tEntOpt)
        ' Setting AliLst.Text to the picked alignment's item changes the selection, which runs the handler
        ' that shows the station columns.
        If tEntRes.Status = PromptStatus.OK Then
            Dim tAliOid As ObjectId = tEntRes.ObjectId
            Using T = ActDbs.TransactionManager.StartTransaction
                AliInf = Alignments.GetInfo(tAliOid)
                If AliInf.HorOid.IsValid Then
                    ' Finds the list name whose dictionary value matches the picked alignment's
                    ' ObjectId.
                    AliLst.Text = Alignments.GetDictionary.First(Function(Kvp) Kvp.Value = AliInf.HorOid).Key
                    EchoString(ActEdt, "DS> Alignment: " & _
                           AliInf.AliNam & _
                           " (" & AliInf.BegSta.ToString("0.00") & _
                           " > " & AliInf.EndSta.ToString("0.00") & ")", True)
                End If
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch: it clears RefDic and the rows, reads the selected group's
    ''' points, gets surface elevations for their locations and adds one row for each point that
    ''' lies on the surface.
    ''' </summary>
    Private Sub CalGrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalGrd.Click

        RefDic.Clear()

        Using T = ActDbs.TransactionManager.StartTransaction

            WrkGrd.Rows.Clear()
            WrkGrd.SuspendLayout()

            Dim bOutMark As Boolean = False

            Me.Cursor = Cursors.WaitCursor

            'Setup Work Array

            Dim WrkSPts As List(Of SurveyPoint) = Points.GetGroup(GrpLst.Text)

            'Convert to Geoposition and add original elevation

            Dim tPts As New List(Of Point3d)(WrkSPts.Count)

            ' tPts keeps the same order as WrkSPts, so index tRow links each surface elevation
            ' below to its source point.
            For Each tPt In WrkSPts
                tPts.Add(tPt.Location)
            Next

            'Get the elevation points from Surface Number in the
            'Geoposition

            If Diagnostics.Debugger.IsAttached Then
                Dim time1 As Date = Now
                EchoString(ActEdt, "DS> Obtaining Elevations ... ", False)
                DoEvents()
                Surfaces.ElevatePoints(tPts, SurNam.Text)
                EchoString(ActEdt, "DS> Obtaining Elevations ... " & _
                       Now.Subtract(time1).TotalSeconds.ToString("0.0000 Seconds"), True)
                DoEvents()
            Else
                Surfaces.ElevatePoints(tPts, SurNam.Text)
            End If

            'Add results to grid

            For tRow = 0 To WrkSPts.Count - 1

                Dim tRawDif As Double = 0.0
                Dim tSurElv As Double = tPts(tRow).Z
                Dim tPntElv As SurveyPoint = WrkSPts(tRow)

                ' A surface elevation at or below -32767 is reported as a point outside the
                ' surface, and that point gets no grid row.
                If tSurElv > -32767.0 Then

                    ' OptSmp gives surface minus point. The other option gives point minus
                    ' surface. For example, a surface at 102.5 and a point at 100.0 give 2.5 or
                    ' -2.5.
                    If OptSmp.Checked Then

                        tRawDif = tSurElv - tPntElv.Elevation

                    Else

                        tRawDif = tPntElv.Elevation - tSurElv

                    End If

                    Dim NewRow As Integer = WrkGrd.Rows.Add()

                    WrkGrd.Item("ColPnt", NewRow).Value = tPntElv.Point
                    WrkGrd.Item("ColNor", NewRow).Value = tPntElv.Northing
                    WrkGrd.Item("ColEas", NewRow).Value = tPntElv.Easting
                    WrkGrd.Item("ColDif", NewRow).Value = tRawDif
                    WrkGrd.Item("ColPel", NewRow).Value = tPntElv.Elevation
                    WrkGrd.Item("ColSel", NewRow).Value = tSurElv
                    WrkGrd.Item("ColDes", NewRow).Value = tPntElv.RawDescription

                    ' The station and offset cells stay empty when no valid alignment is set or
                    ' when StationOffset returns False for the point.
                    If AliInf.HorOid.IsValid Then

                        Dim tSta As Double
                        Dim tOfs As Double

                        If Alignments.StationOffset(AliInf.HorOid,
                                                    tPntElv.Northing, tPntElv.Easting,
                                                    tSta, tOfs) Then

                            WrkGrd.Item("ColSta", NewRow).Value = tSta
                            WrkGrd.Item("ColOfs", NewRow).Value = tOfs

                        End If

                    End If

                    ' Accept_Click reads this ObjectId to open the point for writing.
                    WrkGrd.Rows(NewRow).Tag = tPntElv.ObjectId

                    If Not RefDic.ContainsKey(tPntElv.Point) Then
                        RefDic.Add(tPntElv.Point, tSurElv)
                    End If

                Else

                    EchoString(ActEdt, "DS> Error: " & _
                           tPntElv.Point & " Point Outside Surface !!!", True)

                    bOutMark = True

                End If

            Next tRow

            If bOutMark Then

                MsgBox("One or more points outside surface.",
                   MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation,
                   Text)

            End If

            ' Suggests an output group name taken from the source group, for use when new points
            ' are created.
            GrpFld.Text = GrpLst.Text & " (DIFF)"

            WrkGrd.CurrentCell = Nothing
            WrkGrd.AutoResizeColumns()

            WrkGrd.ResumeLayout()

            T.Commit()
            DoEvents()

            Me.Cursor = Cursors.Default

        End Using

    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Hides the form while Points.GroupMakeTemp runs. When that call returns True, adds
    ''' "TempPointGroup" to the group list if it is not there yet and selects it.
    ''' </summary>
    Private Sub GrpTmp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles GrpTmp.Click

        FormHide(ActEdt, Me, False)

        Using T = ActDbs.TransactionManager.StartTransaction

            If Points.GroupMakeTemp() Then

                GenForms.CheckAdd(GrpLst, "TempPointGroup")
                GrpLst.Text = "TempPointGroup"

            End If

            T.Commit()

        End Using

        FormShow(ActEdt, Me, False)

    End Sub

    ''' <summary>
    ''' Saves the output choice, the column toggles and the two property names under ObjKey.
    ''' MainForm_Load reads the same keys back.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        RegPutValue("C3DTools", ObjKey, "OutPrp", OutPrp.Checked)
        RegPutValue("C3DTools", ObjKey, "OutPts", OutPts.Checked)

        RegPutValue("C3DTools", ObjKey, "PntTog", PntTog.Checked)
        RegPutValue("C3DTools", ObjKey, "SurTog", SurTog.Checked)

        RegPutValue("C3DTools", ObjKey, "DifFld", DifFld.Text)
        RegPutValue("C3DTools", ObjKey, "ElvFld", ElvFld.Text)

    End Sub

    ''' <summary>
    ''' Restores the saved settings (new points by default, "VertDiff" and "SurfElev" as the
    ''' property names), fills the alignment, surface and group lists and sets the enabled state of
    ''' the controls.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

        If DarkTheme(ActEdt) Then
            SetDark(Me, AppUseBlu)
        End If

        If Not Diagnostics.Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text

        OutPrp.Checked = CBool(RegGetValue("C3DTools", ObjKey, "OutPrp", False))
        OutPts.Checked = CBool(RegGetValue("C3DTools", ObjKey, "OutPts", True))

        PntTog.Checked = CBool(RegGetValue("C3DTools", ObjKey, "PntTog", False))
        SurTog.Checked = CBool(RegGetValue("C3DTools", ObjKey, "SurTog", False))

        DifFld.Text = CStr(RegGetValue("C3DTools", ObjKey, "DifFld", "VertDiff"))
        ElvFld.Text = CStr(RegGetValue("C3DTools", ObjKey, "ElvFld", "SurfElev"))

        ColSta.DefaultCellStyle.Format = MapDefault.AliStaFmt

        Using T = ActDbs.TransactionManager.StartTransaction

            Dim AliNamAry As List(Of String) = Alignments.GetList
            ' "(none)" is added after the real alignment names. Index 0 therefore selects the
            ' first alignment when one exists, and "(none)" when there are none.
            AliNamAry.Add("(none)")
            If AliNamAry.Count > 0 Then
                AliLst.Items.AddRange(AliNamAry.ToArray)
                AliLst.SelectedIndex = 0
            Else
                Accept.Enabled = False
            End If

            SurNam.Items.AddRange(KeyArray(Surfaces.GetNameDict))
            If SurNam.Items.Count > 0 Then SurNam.Text = CStr(SurNam.Items.Item(0))

            'Fill the Groups combo box

            Dim GrpNamAry As List(Of String) = Points.GroupNames()
            If GrpNamAry.Count > 0 Then
                GrpLst.Items.AddRange(GrpNamAry.ToArray)
                GrpFld.Items.AddRange(GrpNamAry.ToArray)
                ' Selects the last group in the list by default, and the output group list gets
                ' the same names.
                GrpLst.Text = GrpNamAry.Item(GrpNamAry.Count - 1)
            End If

            ' Called directly so the enabled state of the fields matches the output option just
            ' restored.
            OutOpt_CheckedChanged(Nothing, Nothing)

            DesFld.Text = "<PntDes>"

            T.Commit()

        End Using

        ' The alignment handler is now allowed to run, and it is called once so the station
        ' columns match the item selected above.
        IsInit = False
        AliLst_SelectedIndexChanged(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Shown runs after Load, so the list of surfaces is already filled. With no surfaces, the
    ''' warning appears and Accept stays disabled.
    ''' </summary>
    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown

        If SurNam.Items.Count = 0 Then
            MsgBox("No Surfaces Defined",
               MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation,
               Text)
            Accept.Enabled = False
        End If

    End Sub

    Private Sub PntTog_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PntTog.CheckedChanged

        WrkGrd.Columns("ColPel").Visible = PntTog.Checked

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click

        ShowHelp(ActEdt, ObjKey)

    End Sub

    Private Sub SurTog_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SurTog.CheckedChanged

        WrkGrd.Columns("ColSel").Visible = SurTog.Checked

    End Sub

    Private Sub TbrBro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrBro.Click
        SupExtDataGrid.SendToBrowser(WrkGrd)
    End Sub

    Private Sub TbrCpy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
        SupExtDataGrid.SendToClipboard(WrkGrd)
    End Sub

    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
        SupExtDataGrid.SendToExcel(WrkGrd, False)
    End Sub

    ''' <summary>
    ''' Writes the grid rows to a coordinate file in the format chosen in the dialog. As with new
    ''' points, each point's elevation is its difference, and the raw description is copied to the
    ''' full description.
    ''' </summary>
    Private Sub TbrExp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExp.Click

        If WrkGrd.Rows.Count > 0 Then

            Dim SFD As New SaveFileDialog
            SFD.Filter = ExtFilters(PointSupport.PntExportFilters)
            SFD.Title = "Save Coordinate File"

            If SFD.ShowDialog() = Windows.Forms.DialogResult.OK Then

                Dim tPF As String = SFD.FileName

                ProgressInit(ActEdt, "Processing: ", WrkGrd.Rows.Count)

                Dim AllPnt As New List(Of SurveyPoint)

                For tRow = 0 To WrkGrd.Rows.Count - 1

                    Dim tNewPnt As New SurveyPoint
                    tNewPnt.Point = CStr(WrkGrd.Item("ColPnt", tRow).Value)
                    tNewPnt.Northing = CDbl(WrkGrd.Item("ColNor", tRow).Value)
                    tNewPnt.Easting = CDbl(WrkGrd.Item("ColEas", tRow).Value)
                    tNewPnt.Elevation = CDbl(WrkGrd.Item("ColDif", tRow).Value)
                    tNewPnt.RawDescription = CStr(WrkGrd.Item("ColDes", tRow).Value)
                    tNewPnt.FullDescription = tNewPnt.RawDescription
                    AllPnt.Add(tNewPnt)

                    ProgressBump(ActEdt)

                Next tRow

                ProgressStop(ActEdt)

                If Not PointSupport.PntFileWrite(tPF, AllPnt) Then

                    MsgBox("Error Creating File:" & vbCrLf & tPF,
                       MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation,
                       Text)

                End If

            End If

        Else

            MsgBox("Nothing in Grid to Save",
               MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation,
               Text)

        End If

    End Sub

    Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click
        SendToFile(WrkGrd)
    End Sub

    Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
        SendToTable(WrkGrd)
    End Sub

    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(WrkGrd, False)
    End Sub

    ''' <summary>
    ''' Enables the property-name fields only for the property output, and the description and group
    ''' fields only for the new-points output.
    ''' </summary>
    Private Sub OutOpt_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles OutPrp.CheckedChanged, OutPrp.CheckedChanged

        DifLbl.Enabled = OutPrp.Checked
        DifFld.Enabled = OutPrp.Checked
        ElvLbl.Enabled = OutPrp.Checked
        ElvFld.Enabled = OutPrp.Checked

        DesLbl.Enabled = OutPts.Checked
        DesFld.Enabled = OutPts.Checked
        GrpLbl.Enabled = OutPts.Checked
        GrpFld.Enabled = OutPts.Checked

    End Sub

End Class
