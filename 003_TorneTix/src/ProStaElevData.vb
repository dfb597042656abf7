' Builds a Civil 3D alignment, up to two layout profiles and a profile view from a picked drawing
' figure and two station/elevation grids. On load the form fills its style, label-set and layer
' lists from the active Civil document and restores earlier choices read with RegGetValue;
' FormClosing writes the same choices back with RegPutValue. The design pick samples a 3D polyline
' or feature line into ProGrd and records it in SelOid, while the existing pick samples any
' supported linear figure into ExiGrd and records it in SelOid only when nothing is recorded yet.
' Accept uses SelOid as the plan path and the grids as profiles, creating everything in one
' transaction after a view insertion point is picked. The toolbar buttons load, save and export
' ProGrd only.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.OpenMode
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DatabaseServices.Styles
Imports DotNetSupp

''' <summary>
''' Form whose controls are filled in MainForm_Load and read by Accept_Click; the grids are the only
''' data passed from the pick handlers to Accept apart from SelOid.
''' </summary>
Public Class ProStaElevData

#Region "Global Declarations"
    '-----------------------------------------------------------------------------------------------------------------------------------------
    'DECLARED
    '-----------------------------------------------------------------------------------------------------------------------------------------
    Dim IsInit As Boolean = True
    ''' <summary>
    ''' Figure whose plan geometry becomes the alignment; set by DesPik on every successful pick and
    ''' by ExiPik only while still null, so a design figure always wins when both are picked.
    ''' </summary>
    Dim SelOid As ObjectId = ObjectId.Null
    ''' <summary>
    ''' Used both as the registry section name for every saved setting and as the help key passed to
    ''' ShowHelp.
    ''' </summary>
    Dim ObjKey As String = "ProStaElv"

#End Region

#Region "Button Events"
    '-----------------------------------------------------------------------------------------------------------------------------------------
    'BUTTON EVENTS
    '-----------------------------------------------------------------------------------------------------------------------------------------
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        ' With no figure recorded the click does nothing at all; the "Insufficent Data" message
        ' appears only when a figure exists but neither grid has more than two rows.
        If SelOid.IsValid Then
            If ProGrd.RowCount > 2 Or ExiGrd.RowCount > 2 Then
                FormHide(ActEdt, Me, False)

                ' Cancelling this prompt skips all creation and shows the form again, leaving the
                ' grids and SelOid as they were.
                Dim InsOpt As New PromptPointOptions(vbCrLf & "DS> Profile Insertion:")
                Dim InsPtg As PromptPointResult = ActEdt.GetPoint(InsOpt)
                If InsPtg.Status = PromptStatus.OK Then
                    ' Every object below is created inside this one transaction, so an exception
                    ' before Commit discards the alignment, profiles and view together.
                    Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                        Dim Docm As CivilDocument = CivilApplication.ActiveDocument
                        ' LayerAdd is called with the same layer name that Alignment.Create then
                        ' receives by name.
                        Dim AliOid As ObjectId = LayerAdd(ActDbs, AliLay.Text, -1)

                        Dim AliIoD As ObjectId = Autodesk.Civil.DatabaseServices.Alignment.Create(Docm, AliNam.Text, "", AliLay.Text, AliSty.Text, AliSet.Text)
                        Dim AliCiv As Alignment = AliIoD.GetObject(ForWrite)

                        Dim SelCrv As Curve = SelOid.GetObject(ForRead)
                        Dim AliVrt As List(Of Vertex3d) = GenFigures.GetData(SelCrv)
                        Dim AliMds As List(Of Point3d) = MidPoints(SelCrv)

                        ' For a closed figure the first vertex is appended again so the loop also
                        ' emits the segment from the last vertex back to the start.
                        If SupExtEntity.IsClosed(SelCrv) Then
                            AliVrt.Add(AliVrt.Item(0))
                        End If

                        ' Each pair of neighbouring vertices gives one alignment entity; for
                        ' example four vertices give three entities, or four when the figure is
                        ' closed.
                        For Idx As Integer = 0 To AliVrt.Count - 2
                            Dim VrtBeg As Vertex3d = AliVrt.Item(Idx + 0)
                            Dim VrtEnd As Vertex3d = AliVrt.Item(Idx + 1)
                            ' A zero bulge marks a straight segment; any other bulge is rebuilt as
                            ' an arc through the start, the segment midpoint and the end.
                            If VrtBeg.Bulge = 0 Then
                                AliCiv.Entities.AddFixedLine(VrtBeg.Point, VrtEnd.Point)
                            Else
                                ' All three points are flattened so the arc lies in plan; AliMds
                                ' is indexed by segment, so it needs one midpoint per vertex pair.
                                Using Crc3d As New CircularArc3d(SupExtPoint3d.Flattened(VrtBeg.Point), SupExtPoint3d.Flattened(AliMds.Item(Idx)), SupExtPoint3d.Flattened(VrtEnd.Point))
                                    ' The arc's own start, end and radius are passed together with
                                    ' its direction, so the fixed curve turns the same way as the
                                    ' source segment.
                                    AliCiv.Entities.AddFixedCurve(Crc3d.StartPoint, Crc3d.EndPoint, Crc3d.Radius, ExtCircularArc.Clockwise(Crc3d))
                                End Using
                            End If
                        Next

                        ' Requires at least three rows; with exactly three, a single tangent is
                        ' made from the first two rows.
                        If ProGrd.RowCount > 2 Then
                            Dim ProLyo As ObjectId = LayerAdd(ActDbs, ProLay.Text, -1)
                            Dim ProOid As ObjectId = Profile.CreateByLayout(ProNam.Text, Docm, AliNam.Text, ProLay.Text, ProSty.Text, ProSet.Text)
                            Dim ProCiv As Profile = ProOid.GetObject(ForWrite)

                            ' Idx runs to RowCount - 3 and pairs row Idx with row Idx + 1, so the
                            ' last grid row is never used; with RowCount 5 the tangents join rows
                            ' 0-1, 1-2 and 2-3.
                            For Idx As Integer = 0 To ProGrd.RowCount - 3
                                ' Column 0 is station and column 1 elevation; CDbl raises an
                                ' exception on non-numeric text, which abandons the whole
                                ' transaction.
                                Dim XBeg As Double = CDbl(ProGrd.Item(0, Idx + 0).Value)
                                Dim YBeg As Double = CDbl(ProGrd.Item(1, Idx + 0).Value)
                                Dim P2dB As New Point2d(XBeg, YBeg)
                                Dim XEnd As Double = CDbl(ProGrd.Item(0, Idx + 1).Value)
                                Dim YEnd As Double = CDbl(ProGrd.Item(1, Idx + 1).Value)
                                Dim P2dE As New Point2d(XEnd, YEnd)
                                ProCiv.Entities.AddFixedTangent(P2dB, P2dE)
                            Next
                        End If

                        If ExiGrd.RowCount > 2 Then
                            Dim ExiLyo As ObjectId = LayerAdd(ActDbs, ExiLay.Text, -1)
                            ' Both profiles are attached to the new alignment through AliNam.Text,
                            ' so its name must already be set on the alignment created above.
                            Dim ExiOid As ObjectId = Profile.CreateByLayout(ExiNam.Text, Docm, AliNam.Text, ExiLay.Text, ExiSty.Text, ExiSet.Text)
                            Dim ExiCiv As Profile = ExiOid.GetObject(ForWrite)

                            ' Unlike the design loop, Idx runs to RowCount - 2, so the pairs reach
                            ' the final grid row; with RowCount 4 the tangents join rows 0-1, 1-2
                            ' and 2-3.
                            For Idx As Integer = 0 To ExiGrd.RowCount - 2
                                Dim XBeg As Double = CDbl(ExiGrd.Item(0, Idx + 0).Value)
                                Dim YBeg As Double = CDbl(ExiGrd.Item(1, Idx + 0).Value)
                                Dim P2dB As New Point2d(XBeg, YBeg)
                                Dim XEnd As Double = CDbl(ExiGrd.Item(0, Idx + 1).Value)
                                Dim YEnd As Double = CDbl(ExiGrd.Item(1, Idx + 1).Value)
                                Dim P2dE As New Point2d(XEnd, YEnd)
                                ExiCiv.Entities.AddFixedTangent(P2dB, P2dE)
                            Next
                        End If

                        ' Styles are looked up by the names shown in the combo boxes, so a name
                        ' not in the drawing's collection cannot be resolved here.
                        Dim VueSte As ObjectId = Docm.Styles.ProfileViewStyles(VueSty.Text)
                        Dim BndOid As ObjectId = Docm.Styles.ProfileViewBandSetStyles(VueSet.Text)
                        Dim BndSty As ProfileViewBandSetStyle = BndOid.GetObject(ForRead)
                        ' The view is placed at the picked point and its layer is assigned
                        ' afterwards from LayerAdd's result rather than passed to Create.
                        Dim VueOid As ObjectId = ProfileView.Create(AliIoD, InsPtg.Value, VueNam.Text, BndOid, VueSte, Nothing)
                        Dim ProVue As ProfileView = VueOid.GetObject(ForWrite)
                        ProVue.LayerId = LayerAdd(ActDbs, VueLay.Text, -1)
                        ProVue.Description = "Profile view of alignment '" & AliCiv.Name & "'"

                        Trans.Commit()
                    End Using
                    ' The form closes only after a successful commit; on a cancelled point prompt
                    ' it is shown again instead.
                    Me.Close()
                Else
                    FormShow(ActEdt, Me, False)
                End If
            Else
                MsgBox("Insufficent Data", vbExclamation, Me.Text)
            End If
        End If
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub DesPik_Click(sender As Object, e As EventArgs) Handles DesPik.Click
        FormHide(ActEdt, Me, False)
        Dim EntOpt As New PromptEntityOptions(vbLf & "DS> Select 3D Linear Figure")
        EntOpt.SetRejectMessage(vbLf & "Selected is not a supported linear figure !")
        ' Only 3D polylines and feature lines are accepted here, since elevations come from the
        ' figure's own Z values.
        EntOpt.AddAllowedClass(GetType(Polyline3d), True)
        EntOpt.AddAllowedClass(GetType(FeatureLine), True)
        Dim EntRes As PromptEntityResult = ActEdt.GetEntity(EntOpt)

        If EntRes.Status = PromptStatus.OK Then
            ' SelOid is replaced on every successful pick, so the latest design figure becomes the
            ' alignment source.
            SelOid = EntRes.ObjectId
            Dim LenEle As New List(Of Point2d)
            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim SelCrv As Curve = EntRes.ObjectId.GetObject(ForRead)
                Dim PntEnd As Double = SelCrv.EndParam
                Dim Offset As Double
                Dim ElvTyp As Double
                ' The curve is sampled at whole parameter values 0, 1, 2 up to EndParam, giving
                ' one row per step. Example: EndParam 3 gives four rows. Station is the distance
                ' along the curve in plan and elevation is the point's Z.
                Dim FltCrv As Curve = SupExtCurve.Flattened(SelCrv)
                For PntPar As Double = 0 To PntEnd
                    Dim PntAt As Point3d = SelCrv.GetPointAtParameter(PntPar)
                    Offset = FltCrv.GetDistAtPoint(SupExtPoint3d.Flattened(PntAt))
                    ElvTyp = PntAt.Z
                    LenEle.Add(New Point2d(Offset, ElvTyp))
                Next
                Trans.Commit()
            End Using

            ' The grid is cleared only when samples exist, so an empty result keeps the rows
            ' already shown.
            If LenEle.Count > 0 Then
                ProGrd.Rows.Clear()
                For Each Len2d As Point2d In LenEle
                    ' Columns 2 and 3 are filled with zero and an empty string so every row has
                    ' the four values that TbrSav writes.
                    ProGrd.Rows.Add(Len2d.X, Len2d.Y, 0#, "")
                Next
                ' Clearing the current cell leaves no row selected after the refill.
                ProGrd.CurrentCell = Nothing
            End If
        End If
        FormShow(ActEdt, Me, False)
    End Sub

    Private Sub ExiPik_Click(sender As Object, e As EventArgs) Handles ExiPik.Click
        FormHide(ActEdt, Me, False)
        Dim EntOpt As New PromptEntityOptions(vbLf & "DS> Select Linear Figure")
        EntOpt.SetRejectMessage(vbLf & "Selected is not a supported linear figure !")
        ' A wider range of figures is allowed than for the design pick, including 2D ones.
        EntOpt.AddAllowedClass(GetType(Line), True)
        EntOpt.AddAllowedClass(GetType(Polyline), True)
        EntOpt.AddAllowedClass(GetType(Polyline2d), True)
        EntOpt.AddAllowedClass(GetType(Polyline3d), True)
        EntOpt.AddAllowedClass(GetType(Spline), True)
        EntOpt.AddAllowedClass(GetType(FeatureLine), True)

        Dim EntRes As PromptEntityResult = ActEdt.GetEntity(EntOpt)

        If EntRes.Status = PromptStatus.OK Then
            Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
                Dim SelCrv As Curve = EntRes.ObjectId.GetObject(ForRead)
                Dim UsrPts As List(Of Point3d) = DeCurved(SelCrv)
                ' The sample points depend on the entry chosen in ExiLst, which Load fills from
                ' GetNameDict.
                Dim CrvPts As List(Of Point3d) = Samples(ExiLst.Text, UsrPts)
                If CrvPts.Count > 0 Then
                    ExiGrd.Rows.Clear()
                    Dim RunDst As Double = 0
                    ' The first sample is fixed at station 0; each later station adds the Distance
                    ' to the previous sample, so samples 3 and 4 apart give stations 0, 3 and 7.
                    ExiGrd.Rows.Add(0#, CrvPts.Item(0).Z)
                    For Idx As Integer = 1 To CrvPts.Count - 1
                        RunDst += Distance(CrvPts.Item(Idx - 1), CrvPts.Item(Idx - 0), False)
                        ExiGrd.Rows.Add(RunDst, CrvPts.Item(Idx).Z)
                    Next
                    ExiGrd.CurrentCell = Nothing
                End If
                Trans.Commit()
            End Using
            ' The existing figure supplies the alignment only when no design figure was picked
            ' before it.
            If SelOid.IsNull Then SelOid = EntRes.ObjectId
        End If

        FormShow(ActEdt, Me, False)
    End Sub

    ''' <summary>
    ''' Saves all twelve layer, style and label-set names under ObjKey so the next Load can restore
    ''' them.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        RegPutValue("C3DTools", ObjKey, "AliLay", AliLay.Text)
        RegPutValue("C3DTools", ObjKey, "AliSty", AliSty.Text)
        RegPutValue("C3DTools", ObjKey, "AliSet", AliSet.Text)
        RegPutValue("C3DTools", ObjKey, "ExiLay", ExiLay.Text)
        RegPutValue("C3DTools", ObjKey, "ExiSty", ExiSty.Text)
        RegPutValue("C3DTools", ObjKey, "ExiSet", ExiSet.Text)
        RegPutValue("C3DTools", ObjKey, "ProLay", ProLay.Text)
        RegPutValue("C3DTools", ObjKey, "ProSty", ProSty.Text)
        RegPutValue("C3DTools", ObjKey, "ProSet", ProSet.Text)
        RegPutValue("C3DTools", ObjKey, "VueLay", VueLay.Text)
        RegPutValue("C3DTools", ObjKey, "VueSty", VueSty.Text)
        RegPutValue("C3DTools", ObjKey, "VueSet", VueSet.Text)
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        If DarkTheme(ActEdt) Then
            SetDark(Me, AppUseBlu)
        End If

        ' The product prefix is added to the caption only when no debugger is attached.
        If Not System.Diagnostics.Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text

        'Specified Settings
        AliLay.Text = RegGetValue("C3DTools", ObjKey, "AliLay", "C-MISC-ALIN")
        ExiLay.Text = RegGetValue("C3DTools", ObjKey, "ExiLay", "C-MISC-PROF")
        ProLay.Text = RegGetValue("C3DTools", ObjKey, "ProLay", "C-MISC-PROF")
        VueLay.Text = RegGetValue("C3DTools", ObjKey, "VueLay", "C-MISC-PROF-GRID")

        ' All four object names share one DateTimeKey suffix and differ only in their prefix.
        Dim DatTim As String = DateTimeKey(Nothing)
        AliNam.Text = "ALI" & DatTim
        ExiNam.Text = "EXI" & DatTim
        ProNam.Text = "PRO" & DatTim
        VueNam.Text = "VUE" & DatTim
        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim Docm As CivilDocument = CivilApplication.ActiveDocument

            'EXISTING DATA

            ExiLst.Items.AddRange(KeyArray(GetNameDict))
            ' The existing-data frame is enabled only when ExiLst has at least one entry, which is
            ' then preselected.
            If ExiLst.Items.Count > 0 Then
                ExiFrm.Enabled = True
                ExiLst.SelectedIndex = 0
            End If

            'ALIGNMENT DATA

            Dim AliSte As AlignmentStyleCollection = Docm.Styles.AlignmentStyles
            For Each AliOid As ObjectId In AliSte
                Dim AlySty As AlignmentStyle = AliOid.GetObject(ForRead)
                AliSty.Items.Add(AlySty.Name)
            Next
            Dim AliSet As AlignmentLabelSetStyleCollection = Docm.Styles.LabelSetStyles.AlignmentLabelSetStyles
            For Each ArlOid As ObjectId In AliSet
                Dim Arlsty As AlignmentLabelSetStyle = ArlOid.GetObject(ForRead)
                Me.AliSet.Items.Add(Arlsty.Name)
            Next

            'PROFILE DATA
            Dim ProSte As ProfileStyleCollection = Docm.Styles.ProfileStyles
            ' Profile styles fill both the design and existing style lists, so the two profiles
            ' choose from the same names.
            For Each ProOid As ObjectId In ProSte
                Dim PlySty As ProfileStyle = ProOid.GetObject(ForRead)
                Me.ProSty.Items.Add(PlySty.Name)
                Me.ExiSty.Items.Add(PlySty.Name)
            Next
            Dim ProSet As ProfileLabelSetStyleCollection = Docm.Styles.LabelSetStyles.ProfileLabelSetStyles
            ' Label-set styles are likewise shared by the design and existing profile lists.
            For Each ProOid As ObjectId In ProSet
                Dim PrlSty As ProfileLabelSetStyle = ProOid.GetObject(ForRead)
                Me.ProSet.Items.Add(PrlSty.Name)
                Me.ExiSet.Items.Add(PrlSty.Name)
            Next

            'PROFILE VIEW DATA

            For Each VueOid As ObjectId In Docm.Styles.ProfileViewStyles
                Dim VueSty As ProfileViewStyle = VueOid.GetObject(ForRead)
                Me.VueSty.Items.Add(VueSty.Name)
            Next
            For Each VueOid As ObjectId In Docm.Styles.ProfileViewBandSetStyles
                Dim VueSty As ProfileViewBandSetStyle = VueOid.GetObject(ForRead)
                Me.VueSet.Items.Add(VueSty.Name)
            Next

            'LAYER DATA

            Dim LyoLst As List(Of String) = LayerList(ActDbs, False)
            AliLay.Items.AddRange(LyoLst.ToArray)
            ProLay.Items.AddRange(LyoLst.ToArray)
            ExiLay.Items.AddRange(LyoLst.ToArray)
            VueLay.Items.AddRange(LyoLst.ToArray)

            Trans.Commit()
        End Using

        'Settings
        Dim StyNam As String = ""
        ' Setting SelectedIndex to 0 raises an exception on an empty list, so every style
        ' collection must hold at least one entry.
        AliSty.SelectedIndex = 0
        AliSet.SelectedIndex = 0
        ProSty.SelectedIndex = 0
        ProSet.SelectedIndex = 0
        ExiSty.SelectedIndex = 0
        ExiSet.SelectedIndex = 0
        VueSty.SelectedIndex = 0
        VueSet.SelectedIndex = 0

        StyNam = RegGetValue("C3DTools", ObjKey, "AliSty", "")
        ' A saved style replaces the first entry only when it is still in the drawing's list;
        ' otherwise the first entry stays selected.
        If StyNam.IsValid And AliSty.Items.Contains(StyNam) Then AliSty.Text = StyNam
        StyNam = RegGetValue("C3DTools", ObjKey, "AliSet", "")
        If StyNam.IsValid And AliSet.Items.Contains(StyNam) Then AliSet.Text = StyNam
        StyNam = RegGetValue("C3DTools", ObjKey, "ProSty", "")
        If StyNam.IsValid And ProSty.Items.Contains(StyNam) Then ProSty.Text = StyNam
        StyNam = RegGetValue("C3DTools", ObjKey, "ProSet", "")
        If StyNam.IsValid And ProSet.Items.Contains(StyNam) Then ProSet.Text = StyNam
        StyNam = RegGetValue("C3DTools", ObjKey, "ExiSty", "")
        If StyNam.IsValid And ExiSty.Items.Contains(StyNam) Then ExiSty.Text = StyNam
        StyNam = RegGetValue("C3DTools", ObjKey, "ExiSet", "")
        If StyNam.IsValid And ExiSet.Items.Contains(StyNam) Then ExiSet.Text = StyNam
        StyNam = RegGetValue("C3DTools", ObjKey, "VueSty", "")
        If StyNam.IsValid And VueSty.Items.Contains(StyNam) Then VueSty.Text = StyNam
        StyNam = RegGetValue("C3DTools", ObjKey, "VueSet", "")
        If StyNam.IsValid And VueSet.Items.Contains(StyNam) Then VueSet.Text = StyNam

        ' IsInit stays True until all lists and saved choices are in place.
        IsInit = False
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

    ''' <summary>
    ''' This and the other export buttons send ProGrd only; ExiGrd has no export path in this form.
    ''' </summary>
    Private Sub TbrCpy_Click(sender As Object, e As EventArgs) Handles TbrCpy.Click
        SupExtDataGrid.SendToClipboard(ProGrd)
    End Sub

    Private Sub TbrExl_Click(sender As Object, e As EventArgs) Handles TbrExl.Click
        SupExtDataGrid.SendToExcel(ProGrd, False)
    End Sub

    Private Sub TbrExp_Click(sender As Object, e As EventArgs) Handles TbrExp.Click
        SendToFile(ProGrd)
    End Sub

    Private Sub TbrLod_Click(sender As Object, e As EventArgs) Handles TbrLod.Click
        Using dlg As New OpenFileDialog
            dlg.Filter = "Carlson Profile Files (*.pro)|*.pro"
            dlg.Title = "Select Data File"
            If dlg.ShowDialog = DialogResult.OK Then
                Using Strm As New IO.StreamReader(dlg.FileName, System.Text.Encoding.Default)
                    Dim ParPnt As String
                    Dim StrArr As List(Of String)
                    Dim RowInx As Integer

                    ' Lines are read until Peek reports no more characters.
                    Do While Not Strm.Peek < 0
                        ParPnt = Strm.ReadLine
                        StrArr = New List(Of String)(ParPnt.Split(","c))
                        ' Lines whose station or elevation is not numeric, or whose station is
                        ' negative, are skipped, so a row at station 0 is loaded. Each kept line must
                        ' have at least four comma-separated fields, otherwise Item raises an exception.
                        If IsNumeric(StrArr.Item(0).Trim) AndAlso ToDouble(StrArr.Item(0).Trim) >= 0 AndAlso IsNumeric(StrArr.Item(1).Trim) Then
                            ' Kept lines are appended after any existing rows; the grid is not
                            ' cleared before loading.
                            RowInx = ProGrd.Rows.Add()
                            ProGrd.Item(0, RowInx).Value = ToDouble(StrArr.Item(0).Trim)
                            ProGrd.Item(1, RowInx).Value = ToDouble(StrArr.Item(1).Trim)
                            ProGrd.Item(2, RowInx).Value = ToDouble(StrArr.Item(2).Trim)
                            ProGrd.Item(3, RowInx).Value = StrArr.Item(3).Trim
                        End If
                    Loop
                    Strm.Close()
                End Using
            End If
        End Using
    End Sub

    Private Sub TbrPrt_Click(sender As Object, e As EventArgs) Handles TbrPrt.Click
        SupExtDataGrid.SendToBrowser(ProGrd)
    End Sub

    Private Sub TbrSav_Click(sender As Object, e As EventArgs) Handles TbrSav.Click
        Using dlg As New SaveFileDialog
            dlg.Filter = "Carlson Profile Files (*.pro)|*.pro"
            dlg.Title = "Specify Data File"
            If dlg.ShowDialog = DialogResult.OK Then
                Using Strm As New IO.StreamWriter(dlg.FileName, False, System.Text.Encoding.Default)
                    ' The loop stops at RowCount - 2, so the grid's last row is not written; each
                    ' line holds four comma-separated values in the layout TbrLod reads.
                    For Row As Integer = 0 To ProGrd.RowCount - 2
                        Strm.WriteLine("{0},{1},{2},{3}", ProGrd.Item(0, Row).Value, ProGrd.Item(1, Row).Value, ProGrd.Item(2, Row).Value, ProGrd.Item(3, Row).Value)
                    Next
                    Strm.Close()
                End Using
            End If
        End Using
    End Sub

    Private Sub TbrTbl_Click(sender As Object, e As EventArgs) Handles TbrTbl.Click
        ' The Tag is assigned before SendToTable receives the grid.
        ProGrd.Tag = "Station/Elevation Data"
        SendToTable(ProGrd)
    End Sub

    Private Sub TbrWrd_Click(sender As Object, e As EventArgs) Handles TbrWrd.Click
        SupExtDataGrid.SendToWord(ProGrd, False)
    End Sub

#End Region

End Class
