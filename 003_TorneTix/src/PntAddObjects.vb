' Creates Civil 3D survey points from drawing objects the user picks: vertices, curve endpoints,
' extents centers or spaced points along each object, and intersections between pairs of linear
' objects. ObjSel_Click fills the shared id list and enables Accept. Accept_Click reads that list
' inside one transaction, drops duplicates and candidates too close to existing or newly kept
' points, then numbers, describes and posts the rest to a point group. Form options persist in the
' registry under one key, read on Load and written on closing.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

Imports Autodesk.AutoCAD.EditorInput

Imports Autodesk.Civil.DataShortcuts
Imports Autodesk.Civil.ApplicationServices

Imports DotNetSupp

Public Class PntAddObjects

    ''' <summary>
    ''' Ids from the last successful selection; replaced on each pick and read by Accept_Click.
    ''' </summary>
    Dim OidLst As New List(Of ObjectId)
    ''' <summary>
    ''' Registry subkey for saved options and help topic name, shared by load, save and help.
    ''' </summary>
    Dim ObjKey As String = "PntAddObj"

    Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click

        Dim Bgn As Date = Now
        Dim ErrMsg As String = String.Empty

        ' Comma-separated values, with spaces stripped, that the description suffix must skip; "3,
        ' 5" becomes the entries "3" and "5".
        Dim DesExcLst As New List(Of String)

        If GenStrings.IsValid(DesExc.Text) Then
            DesExc.Text = StripSpaces(DesExc.Text)
            DesExcLst = New List(Of String)(DesExc.Text.Split(CChar(",")))
        End If

        EchoString(ActEdt, "DS> Processing Specifications ... ", False)
        DoEvents()

        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction

            Dim NumLst = Points.GetNumbers()

            ' If the starting number is already used, nothing is created and the error below keeps
            ' the form open.
            If Not NumLst.Contains(GenStrings.ToInteger(BegNum.Text)) Then

                Dim PntLoc As New List(Of Point3d)
                Dim PntExs As New List(Of Point3d)
                Dim PntAll = Points.GetAll()
                For Each stPnt In PntAll
                    PntExs.Add(stPnt.Location)
                Next

                ' A value of zero or less turns off the spacing check further down.
                Dim MinDis As Double = ToDouble(DisDis.Text)

                If PtsAlo.Checked = True Then
                    For Each ObjOid In OidLst

                        Dim ObjEnt = TryCast(ObjOid.GetObject(OpenMode.ForRead), Entity)

                        ' The options are tested in order, so only the first checked one applies
                        ' to each object.
                        If PrcVtx.Checked Then

                            Dim LinLst = SupExtEntity.Points(ObjEnt, 0)
                            PntLoc.AddRange(LinLst.ToArray)

                        ElseIf PrcEnd.Checked Then

                            Dim ObjCrv = TryCast(ObjEnt, Curve)

                            If ObjCrv IsNot Nothing Then
                                PntLoc.Add(ObjCrv.StartPoint)
                                PntLoc.Add(ObjCrv.EndPoint)
                            End If

                        ElseIf PrcGeo.Checked Then

                            ' This is the center of the bounding box, which need not lie on the
                            ' object.
                            Dim GeoCtr = ObjEnt.GeometricExtents.Center
                            PntLoc.Add(GeoCtr)

                        ElseIf PrcInt.Checked Then
                            ' Same helper as vertex mode, but given the interval distance from
                            ' IntDis where vertex mode passes zero.
                            Dim LinLst = SupExtEntity.Points(ObjEnt, ToDouble(IntDis.Text))
                            PntLoc.AddRange(LinLst.ToArray)
                        End If

                    Next
                End If

                If PtsInt.Checked Then
                    ' Every ordered pair is visited, so each pair of objects is intersected twice,
                    ' as (A,B) and (B,A), and identical points enter the list before the purge.
                    For Each ObjOid1 In OidLst
                        For Each ObjOid2 In OidLst
                            If Not ObjOid2.Equals(ObjOid1) Then
                                Dim ObjEn1 As Entity = CType(ObjOid1.GetObject(OpenMode.ForRead), Entity)
                                Dim ObjEn2 As Entity = CType(ObjOid2.GetObject(OpenMode.ForRead), Entity)
                                ' Only entities that IsLinear accepts are intersected; other pairs
                                ' add nothing.
                                If IsLinear(ObjEn1) AndAlso IsLinear(ObjEn2) Then
                                    Dim IntLst = IntersectPoints(ObjEn1, ObjEn2)
                                    PntLoc.AddRange(IntLst.ToArray)
                                End If
                            End If
                        Next
                    Next
                End If

                SetStatus(ActEdt, "Purging Duplicates")
                DoEvents()
                SupExtPoint3d.PurgeDups(PntLoc, True)
                SetStatus(ActEdt, "")

                Dim PntFin As New List(Of Point3d)
                ' A candidate is skipped if it matches an existing location exactly or, with
                ' MinDis above zero, lies closer than MinDis to any existing or already kept
                ' point. Kept points join PntExs so later candidates are spaced from them too.
                ' With MinDis 1.0 and a point at (0,0,0): (0.6,0,0) is rejected, (1.5,0,0) is
                ' kept, then (2.2,0,0) is rejected at 0.7 from the kept one.
                If PntExs.Count > 0 Then
                    For Each stLoc In PntLoc
                        If Not PntExs.Contains(stLoc) Then
                            Dim Excede As Boolean = False
                            If MinDis > 0 Then
                                For Each stLurk In PntExs
                                    If Distance(stLoc, stLurk, False) < MinDis Then
                                        Excede = True
                                        Exit For
                                    End If
                                Next
                            End If
                            If Not Excede Then
                                PntFin.Add(stLoc)
                                PntExs.Add(stLoc)
                            End If
                        End If
                    Next
                Else
                    ' With no points in the drawing, all purged candidates are used and no spacing
                    ' check is applied between them.
                    PntFin = PntLoc
                End If

                Dim stPnts As New List(Of SurveyPoint)

                Dim Incrmt As Integer = GenStrings.ToInteger(BegNum.Text)
                Dim PntBas As String = PntDes.Text
                ' A trailing "+" turns on auto-advance of the description's last word; the "+"
                ' itself is removed and never written.
                Dim ClnTriv As Boolean = PntDes.Text.EndsWith("+")
                If ClnTriv Then PntBas = PntBas.Substring(0, PntBas.Length - 1)

                For Each stLoc In PntFin

                    Dim stPnt As New SurveyPoint
                    stPnt.Point = Incrmt.ToString
                    stPnt.Location = stLoc

                    ' Numeric text is used as the elevation; other text is taken as a surface name
                    ' sampled at the point; blank leaves the elevation unset.
                    If GenStrings.IsValid(PntElv.Text) Then
                        If IsNumeric(PntElv.Text) Then
                            stPnt.Elevation = CDbl(PntElv.Text)
                        Else
                            stPnt.Elevation = Surfaces.ElevAtPoint(stPnt.Location, PntElv.Text)
                        End If
                    End If

                    stPnt.RawDescription = PntBas
                    stPnt.FullDescription = PntBas

                    stPnts.Add(stPnt)

                    ' Numbers step by IntNum; starting at 100 with step 2 gives 100, 102, 104.
                    Incrmt += GenStrings.ToInteger(IntNum.Text)

                    If ClnTriv Then
                        Dim DesArr As New List(Of String)(PntBas.Split(CChar(" ")))
                        ' A one-word description is never advanced; only the last of two or more
                        ' space-separated words changes.
                        If DesArr.Count > 1 Then
                            Dim Lst As String = DesArr.Item(DesArr.Count - 1)
                            ' A numeric suffix rises by one, repeating while the result is
                            ' excluded; "MH 3" with exclusion "4" becomes "MH 5".
                            If IsNumeric(Lst) Then
                                Do : Lst = GenInteger.Add(GenStrings.ToInteger(Lst), 1).ToString
                                Loop While DesExcLst.Contains(Lst)
                                DesArr.Item(DesArr.Count - 1) = Lst
                            Else
                                ' A non-numeric suffix gets "99" appended so ExcelRowCol can parse
                                ' it as a cell reference. Item2 is incremented and turned back
                                ' into letters by ColumnLetter, repeating while the result is
                                ' excluded.
                                Do : Lst = ColumnLetter(CInt(GenInteger.Add(ExcelRowCol(Lst & "99").Item2, 1).ToString))
                                Loop While DesExcLst.Contains(Lst)
                                DesArr.Item(DesArr.Count - 1) = Lst
                            End If
                        End If
                        ' Words are rejoined with single spaces, so runs of spaces in the original
                        ' collapse.
                        PntBas = Joined(DesArr, " ")
                    End If

                Next

                If stPnts.Count > 0 Then
                    SetStatus(ActEdt, "Posting Points")
                    DoEvents()
                    ' All points are posted in one call into the group named in PntGrp.
                    Points.Add(stPnts, False, PntGrp.Text)
                    SetStatus(ActEdt, "")
                Else
                    EchoString(ActEdt, "DS> No Qualifying Points Found !!!", True)
                    DoEvents()
                End If

            Else
                ErrMsg = "Specified Starting Point Exists"
            End If

            ' Commits on both paths, including when the starting number was rejected.
            Trans.Commit()

        End Using

        EchoString(ActEdt, "DS> Processing Specifications ... " & Now.Subtract(Bgn).TotalSeconds.ToString("0.0000 Seconds"), True)
        DoEvents()

        ' The form closes only on success; on a number conflict it stays open so another start can
        ' be entered.
        If GenStrings.IsValid(ErrMsg) Then
            MsgBox(ErrMsg, MsgBoxStyle.Exclamation, Me.Text)
        Else
            Me.Close()
        End If

    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub ObjSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObjSel.Click

        ' The form is hidden so the user can pick in the drawing.
        FormHide(ActEdt, Me, False)
        ActEdt.WriteMessage(vbLf & "DS> Select Objects ...")

        Dim ObjFil As New List(Of TypedValue)
        ' The DXF type filter limits the selection to these object kinds.
        ObjFil.Add(New TypedValue(DxfCode.Start, "ARC,3DFACE,INSERT,LINE,LWPOLYLINE,MLINE,POINT,POLYLINE,SPLINE,AECC_PARCEL_SEGMENT"))
        Dim ObjSfl As New SelectionFilter(ObjFil.ToArray)

        Dim ObjQry = ActEdt.GetSelection(ObjSfl)
        ' A cancelled selection keeps the previous list and the current Accept state.
        If ObjQry.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            OidLst = New List(Of ObjectId)(ObjQry.Value.GetObjectIds)
            ObjRes.Text = "(" & Format(OidLst.Count, "") & ") Objects Selected"
            Accept.Enabled = True
        End If

        FormShow(ActEdt, Me, False)
        Accept.Focus()

    End Sub

    ''' <summary>
    ''' BegNum, PntElv and PntGrp are not saved, because Load fills them from the drawing.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        RegPutValue("C3DTools", ObjKey, "PtsAlo", PtsAlo.Checked)
        RegPutValue("C3DTools", ObjKey, "PrcVtx", PrcVtx.Checked)
        RegPutValue("C3DTools", ObjKey, "PrcEnd", PrcEnd.Checked)
        RegPutValue("C3DTools", ObjKey, "PrcGeo", PrcGeo.Checked)
        RegPutValue("C3DTools", ObjKey, "PrcInt", PrcInt.Checked)
        RegPutValue("C3DTools", ObjKey, "PtsInt", PtsInt.Checked)

        RegPutValue("C3DTools", ObjKey, "PntDes", PntDes.Text)
        RegPutValue("C3DTools", ObjKey, "DesExc", DesExc.Text)
        RegPutValue("C3DTools", ObjKey, "IntDis", IntDis.Text)
        RegPutValue("C3DTools", ObjKey, "DisDis", DisDis.Text)
        RegPutValue("C3DTools", ObjKey, "IntNum", IntNum.Text)

    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text

        ' The fallbacks give first-run defaults: points along objects by vertices, interval 10.0,
        ' spacing 1.0 and step 1.
        PtsAlo.Checked = CBool(RegGetValue("C3DTools", ObjKey, "PtsAlo", True))
        PrcEnd.Checked = CBool(RegGetValue("C3DTools", ObjKey, "PrcEnd", False))
        PrcVtx.Checked = CBool(RegGetValue("C3DTools", ObjKey, "PrcVtx", True))
        PrcGeo.Checked = CBool(RegGetValue("C3DTools", ObjKey, "PrcGeo", False))
        PrcInt.Checked = CBool(RegGetValue("C3DTools", ObjKey, "PrcInt", False))
        PtsInt.Checked = CBool(RegGetValue("C3DTools", ObjKey, "PtsInt", False))

        PntDes.Text = CStr(RegGetValue("C3DTools", ObjKey, "PntDes", ""))
        DesExc.Text = CStr(RegGetValue("C3DTools", ObjKey, "DesExc", ""))
        IntDis.Text = CStr(RegGetValue("C3DTools", ObjKey, "IntDis", "10.0"))
        DisDis.Text = CStr(RegGetValue("C3DTools", ObjKey, "DisDis", "1.0"))
        IntNum.Text = CStr(RegGetValue("C3DTools", ObjKey, "IntNum", "1"))

        Using Trans As Transaction = ActDbs.TransactionManager.StartTransaction

            ' The next free point number, the surface names and the group names come from the
            ' drawing, and the first group is preselected.
            BegNum.Text = Points.GetNext.ToString

            PntElv.Items.AddRange(Surfaces.GetNameDict.KeyArray)

            Dim PntGrpNam = Points.GroupNames
            If PntGrpNam.Count > 0 Then
                PntGrp.Items.AddRange(PntGrpNam.ToArray)
                PntGrp.Text = CStr(PntGrp.Items.Item(0))
            End If

            Trans.Commit()

        End Using

        ' Accept stays off until ObjSel_Click gets a selection.
        Accept.Enabled = False

    End Sub

    ''' <summary>
    ''' The per-object options follow PtsAlo only; toggling PtsInt re-runs this but does not change
    ''' their state.
    ''' </summary>
    Private Sub PtsOpt_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles PtsAlo.CheckedChanged, PtsInt.CheckedChanged
        PrcVtx.Enabled = PtsAlo.Checked
        PrcEnd.Enabled = PtsAlo.Checked
        PrcGeo.Enabled = PtsAlo.Checked
        PrcInt.Enabled = PtsAlo.Checked
        IntDis.Enabled = PtsAlo.Checked
        IntLbl.Enabled = PtsAlo.Checked
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

End Class
