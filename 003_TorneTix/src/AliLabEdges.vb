Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp

''' <summary>
''' Labels the edges (segments) of the alignment picked in the list: each line with its bearing
''' and distance, each curve with its radius and arc length, as text at the segment's middle,
''' along the segment and set off to its left by the text offset, on the given layer.
''' </summary>
Public Class AliLabEdges

    Private ObjKey As String = "AliLabEdg"

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' One text per labelled segment. A line's text sits at its midpoint; a curve's at the arc's
    ''' middle (the chord midpoint moved by the sagitta), in both cases read along the chord.
    ''' </summary>
    Private Sub LabAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabAdd.Click
        If AliLst.SelectedIndex < 0 Then Exit Sub
        If Not (IsNumeric(TxtHgt.Text) AndAlso IsNumeric(TxtOfs.Text)) OrElse GenStrings.ToDouble(TxtHgt.Text) <= 0 Then
            MsgBox("Text height and offset must be numbers (height above zero).", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If
        Dim HgtVal As Double = GenStrings.ToDouble(TxtHgt.Text)
        Dim OfsVal As Double = GenStrings.ToDouble(TxtOfs.Text)
        Dim LabCnt As Integer = 0
        Using CurTrs As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim AliInf As Alignments.AlignInfo = Alignments.GetInfo(AliLst.Text)
            If Not AliInf.ValAli Then Exit Sub
            Dim LayOid As ObjectId = SupExtDatabase.LayerAdd(ActDbs, IIf(IsInvalid(LayNam.Text), "0", LayNam.Text))
            Dim BtrObj As BlockTableRecord = SupExtDatabase.ModelSpace(ActDbs, OpenMode.ForWrite)
            Dim AliPly As Polyline = Alignments.GetPolyLine(AliInf.HorOid)
            Dim SegPts As List(Of Point3d) = Nothing
            Dim BulLst As List(Of Double) = Nothing
            SupExtPolyline.GetData(AliPly, SegPts, BulLst)
            For SegCnt As Integer = 0 To SegPts.Count - 2
                Dim BegPnt As Point3d = SegPts(SegCnt), EndPnt As Point3d = SegPts(SegCnt + 1)
                Dim SegBul As Double = BulLst(SegCnt)
                Dim ChdLen As Double = SupExtMath.Distance(BegPnt, EndPnt, False)
                If ChdLen <= 0 Then Continue For
                Dim TxtStr As String
                Dim ChdDir As Vector3d = (EndPnt - BegPnt).GetNormal
                Dim LftDir As New Vector3d(-ChdDir.Y, ChdDir.X, 0)
                Dim MidPnt As New Point3d((BegPnt.X + EndPnt.X) / 2, (BegPnt.Y + EndPnt.Y) / 2, 0)
                If SegBul = 0 Then
                    If Not LabLin.Checked Then Continue For
                    TxtStr = FmtBearing(SupExtMath.Azimuth(BegPnt, EndPnt), 0, 0) & " " & ChdLen.ToString("0.00")
                Else
                    If Not LabArc.Checked Then Continue For
                    ' A bulge b spans 4·atan(b); its sagitta is b·chord/2, to the right for b > 0.
                    Dim IncAng As Double = 4.0 * Math.Atan(Math.Abs(SegBul))
                    Dim CrvRad As Double = ChdLen / (2.0 * Math.Sin(IncAng / 2.0))
                    MidPnt = MidPnt - LftDir * (SegBul * ChdLen / 2.0)
                    TxtStr = "R=" & CrvRad.ToString("0.00") & " L=" & (CrvRad * IncAng).ToString("0.00")
                End If
                ' Text reads left to right: a chord pointing west is turned round.
                Dim TxtRot As Double = Math.Atan2(ChdDir.Y, ChdDir.X)
                If ChdDir.X < 0 Then TxtRot += Math.PI
                Dim NewTxt As New DBText
                NewTxt.SetDatabaseDefaults()
                NewTxt.TextString = TxtStr
                NewTxt.Height = HgtVal
                NewTxt.Rotation = TxtRot
                NewTxt.LayerId = LayOid
                NewTxt.HorizontalMode = TextHorizontalMode.TextCenter
                NewTxt.VerticalMode = TextVerticalMode.TextBottom
                NewTxt.AlignmentPoint = MidPnt + LftDir * OfsVal
                NewTxt.Position = NewTxt.AlignmentPoint
                BtrObj.AppendEntity(NewTxt)
                CurTrs.AddNewlyCreatedDBObject(NewTxt, True)
                LabCnt += 1
            Next
            AliPly.Dispose()
            CurTrs.Commit()
        End Using
        StaLbl.Text = LabCnt & " labels added."
        EchoString(ActEdt, "DS> " & StaLbl.Text, True)
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If DarkTheme(ActEdt) Then SetDark(Me, AppUseBlu)
        If Not Debugger.IsAttached Then Me.Text = "C3DTools " & Me.Text
        Using TmTrs As Transaction = ActDbs.TransactionManager.StartTransaction
            Dim AliNam As List(Of String) = Alignments.GetList()
            If AliNam.Count > 0 Then AliLst.Items.AddRange(AliNam.ToArray)
        End Using
        If AliLst.Items.Count > 0 Then AliLst.SelectedIndex = 0
        LayNam.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "LayNam", LayNam.Text)
        TxtHgt.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "TxtHgt", TxtHgt.Text)
        TxtOfs.Text = GenRegistry.RegGetValue("C3DTools", ObjKey, "TxtOfs", TxtOfs.Text)
    End Sub

    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        GenRegistry.RegPutValue("C3DTools", ObjKey, "LayNam", LayNam.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "TxtHgt", TxtHgt.Text)
        GenRegistry.RegPutValue("C3DTools", ObjKey, "TxtOfs", TxtOfs.Text)
    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, ObjKey)
    End Sub

End Class
